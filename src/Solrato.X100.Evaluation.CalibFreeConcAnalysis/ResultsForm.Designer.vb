Partial Class ResultsForm
    Inherits Evaluation.EvaluationManagement.MDIChildBaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._concentrationFitControl = New Solrato.X100.Evaluation.CalibFreeConcAnalysis.ConcentrationFitControl()
        Me.SuspendLayout()
        '
        '_concentrationFitControl
        '
        Me._concentrationFitControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._concentrationFitControl.Location = New System.Drawing.Point(0, 0)
        Me._concentrationFitControl.Name = "_concentrationFitControl"
        Me._concentrationFitControl.Size = New System.Drawing.Size(832, 566)
        Me._concentrationFitControl.TabIndex = 0
        '
        'ResultsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(832, 566)
        Me.Controls.Add(Me._concentrationFitControl)
        Me.Name = "ResultsForm"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _concentrationFitControl As ConcentrationFitControl

End Class
