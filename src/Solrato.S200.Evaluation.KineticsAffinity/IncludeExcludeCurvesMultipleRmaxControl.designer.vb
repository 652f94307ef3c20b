<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IncludeExcludeCurvesMultipleRmaxControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me._gridExcludeIncludeCurves = New Solrato.S200.Evaluation.KineticsAffinity.WizardGridControl
        Me.SuspendLayout()
        '
        '_gridExcludeIncludeCurves
        '
        Me._gridExcludeIncludeCurves.Dock = System.Windows.Forms.DockStyle.Fill
        Me._gridExcludeIncludeCurves.Location = New System.Drawing.Point(0, 0)
        Me._gridExcludeIncludeCurves.Name = "_gridExcludeIncludeCurves"
        Me._gridExcludeIncludeCurves.Size = New System.Drawing.Size(685, 193)
        Me._gridExcludeIncludeCurves.TabIndex = 2
        '
        'IncludeEcludeCurvesControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._gridExcludeIncludeCurves)
        Me.Name = "IncludeEcludeCurvesControl"
        Me.Size = New System.Drawing.Size(685, 193)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _gridExcludeIncludeCurves As Solrato.S200.Evaluation.KineticsAffinity.WizardGridControl
End Class
