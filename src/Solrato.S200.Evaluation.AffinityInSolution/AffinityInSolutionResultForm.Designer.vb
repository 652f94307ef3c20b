Partial Public Class AffinityInSolutionResultForm
    Inherits Solrato.S200.Evaluation.EvaluationManagement.MDIChildBaseForm

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents _affinityInSolutionResultTabControl As System.Windows.Forms.TabControl
    Friend WithEvents _calibrationTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _affinityInSolutionTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _concentrationStepUserControl As Solrato.S200.Evaluation.AffinityInSolution.ConcentrationStepUserControl
    Friend WithEvents _affinityStepUserControl As Solrato.S200.Evaluation.AffinityInSolution.AffinityStepUserControl

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._affinityInSolutionResultTabControl = New System.Windows.Forms.TabControl
        Me._calibrationTabPage = New System.Windows.Forms.TabPage
        Me._concentrationStepUserControl = New Solrato.S200.Evaluation.AffinityInSolution.ConcentrationStepUserControl
        Me._affinityInSolutionTabPage = New System.Windows.Forms.TabPage
        Me._affinityStepUserControl = New Solrato.S200.Evaluation.AffinityInSolution.AffinityStepUserControl
        Me._affinityInSolutionResultTabControl.SuspendLayout()
        Me._calibrationTabPage.SuspendLayout()
        Me._affinityInSolutionTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        '_affinityInSolutionResultTabControl
        '
        Me._affinityInSolutionResultTabControl.Controls.Add(Me._calibrationTabPage)
        Me._affinityInSolutionResultTabControl.Controls.Add(Me._affinityInSolutionTabPage)
        Me._affinityInSolutionResultTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._affinityInSolutionResultTabControl.Location = New System.Drawing.Point(0, 0)
        Me._affinityInSolutionResultTabControl.Name = "_affinityInSolutionResultTabControl"
        Me._affinityInSolutionResultTabControl.SelectedIndex = 0
        Me._affinityInSolutionResultTabControl.Size = New System.Drawing.Size(794, 568)
        Me._affinityInSolutionResultTabControl.TabIndex = 0
        '
        '_calibrationTabPage
        '
        Me._calibrationTabPage.Controls.Add(Me._concentrationStepUserControl)
        Me._calibrationTabPage.Location = New System.Drawing.Point(4, 22)
        Me._calibrationTabPage.Name = "_calibrationTabPage"
        Me._calibrationTabPage.Size = New System.Drawing.Size(786, 542)
        Me._calibrationTabPage.TabIndex = 0
        Me._calibrationTabPage.Text = "Calibration"
        '
        '_concentrationStepUserControl
        '
        Me._concentrationStepUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._concentrationStepUserControl.Location = New System.Drawing.Point(0, 0)
        Me._concentrationStepUserControl.Name = "_concentrationStepUserControl"
        Me._concentrationStepUserControl.Size = New System.Drawing.Size(786, 542)
        Me._concentrationStepUserControl.TabIndex = 0
        '
        '_affinityInSolutionTabPage
        '
        Me._affinityInSolutionTabPage.Controls.Add(Me._affinityStepUserControl)
        Me._affinityInSolutionTabPage.Location = New System.Drawing.Point(4, 22)
        Me._affinityInSolutionTabPage.Name = "_affinityInSolutionTabPage"
        Me._affinityInSolutionTabPage.Size = New System.Drawing.Size(786, 542)
        Me._affinityInSolutionTabPage.TabIndex = 1
        Me._affinityInSolutionTabPage.Text = AFFINITY_DIALOG_TITLE
        '
        '_affinityStepUserControl
        '
        Me._affinityStepUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._affinityStepUserControl.Location = New System.Drawing.Point(0, 0)
        Me._affinityStepUserControl.Name = "_affinityStepUserControl"
        Me._affinityStepUserControl.Size = New System.Drawing.Size(786, 542)
        Me._affinityStepUserControl.TabIndex = 0
        '
        'AffinityInSolutionResultForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(794, 568)
        Me.Controls.Add(Me._affinityInSolutionResultTabControl)
        Me.Name = "AffinityInSolutionResultForm"
        Me.ShowInTaskbar = False
        Me.Text = "AffinityInSolutionResultForm"
        Me._affinityInSolutionResultTabControl.ResumeLayout(False)
        Me._calibrationTabPage.ResumeLayout(False)
        Me._affinityInSolutionTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
