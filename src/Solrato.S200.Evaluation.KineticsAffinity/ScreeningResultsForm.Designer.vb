Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScreeningResultsForm
  Inherits S200.Evaluation.EvaluationManagement.MDIChildBaseForm

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me._screeningControl = New Solrato.S200.Evaluation.KineticsAffinity.MainScreeningControl()
    Me.SuspendLayout()
    '
    '_screeningControl
    '
    Me._screeningControl.Dock = System.Windows.Forms.DockStyle.Fill
    Me._screeningControl.KinData = Nothing
    Me._screeningControl.Location = New System.Drawing.Point(0, 0)
    Me._screeningControl.Name = "_screeningControl"
    Me._screeningControl.Settings = Nothing
    Me._screeningControl.Size = New System.Drawing.Size(1008, 730)
    Me._screeningControl.TabIndex = 0
    '
    'ScreeningResultsForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1008, 730)
    Me.Controls.Add(Me._screeningControl)
    Me.Name = "ScreeningResultsForm"
    Me.Text = "ScreeningResultsForm"
    Me.ResumeLayout(False)

  End Sub

  Private WithEvents _screeningControl As Solrato.S200.Evaluation.KineticsAffinity.MainScreeningControl

End Class
