Partial Friend Class AffinityInSolutionForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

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

    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _prevNextCancelPanel As System.Windows.Forms.Panel
    Friend WithEvents _nextButton As System.Windows.Forms.Button
    Friend WithEvents _backButton As System.Windows.Forms.Button
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _concentrationStepUserControl As Solrato.S200.Evaluation.AffinityInSolution.ConcentrationStepUserControl
    Friend WithEvents _affinityStepUserControl As Solrato.S200.Evaluation.AffinityInSolution.AffinityStepUserControl

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._prevNextCancelPanel = New System.Windows.Forms.Panel
        Me._closeButton = New System.Windows.Forms.Button
        Me._nextButton = New System.Windows.Forms.Button
        Me._backButton = New System.Windows.Forms.Button
        Me._concentrationStepUserControl = New Solrato.S200.Evaluation.AffinityInSolution.ConcentrationStepUserControl
        Me._affinityStepUserControl = New Solrato.S200.Evaluation.AffinityInSolution.AffinityStepUserControl
        Me._buttonPanel.SuspendLayout()
        Me._prevNextCancelPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Controls.Add(Me._prevNextCancelPanel)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(5, 533)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(784, 30)
        Me._buttonPanel.TabIndex = 1
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 6)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 1
        Me._helpButton.Text = "&Help"
        '
        '_prevNextCancelPanel
        '
        Me._prevNextCancelPanel.Controls.Add(Me._closeButton)
        Me._prevNextCancelPanel.Controls.Add(Me._nextButton)
        Me._prevNextCancelPanel.Controls.Add(Me._backButton)
        Me._prevNextCancelPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._prevNextCancelPanel.Location = New System.Drawing.Point(528, 0)
        Me._prevNextCancelPanel.Name = "_prevNextCancelPanel"
        Me._prevNextCancelPanel.Size = New System.Drawing.Size(256, 30)
        Me._prevNextCancelPanel.TabIndex = 0
        '
        '_closeButton
        '
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(176, 6)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(80, 24)
        Me._closeButton.TabIndex = 2
        Me._closeButton.Text = "Cancel"
        '
        '_nextButton
        '
        Me._nextButton.Location = New System.Drawing.Point(80, 6)
        Me._nextButton.Name = "_nextButton"
        Me._nextButton.Size = New System.Drawing.Size(80, 24)
        Me._nextButton.TabIndex = 1
        Me._nextButton.Text = _NEXT
        '
        '_backButton
        '
        Me._backButton.Location = New System.Drawing.Point(0, 6)
        Me._backButton.Name = "_backButton"
        Me._backButton.Size = New System.Drawing.Size(80, 24)
        Me._backButton.TabIndex = 0
        Me._backButton.Text = "< &Back"
        '
        '_concentrationStepUserControl
        '
        Me._concentrationStepUserControl.Location = New System.Drawing.Point(-8, 0)
        Me._concentrationStepUserControl.Name = "_concentrationStepUserControl"
        Me._concentrationStepUserControl.Size = New System.Drawing.Size(780, 520)
        Me._concentrationStepUserControl.TabIndex = 4
        '
        '_affinityStepUserControl
        '
        Me._affinityStepUserControl.Location = New System.Drawing.Point(15, 0)
        Me._affinityStepUserControl.Name = "_affinityStepUserControl"
        Me._affinityStepUserControl.Size = New System.Drawing.Size(780, 520)
        Me._affinityStepUserControl.TabIndex = 5
        '
        'AffinityInSolutionForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(794, 568)
        Me.Controls.Add(Me._affinityStepUserControl)
        Me.Controls.Add(Me._concentrationStepUserControl)
        Me.Controls.Add(Me._buttonPanel)
        Me.DockPadding.All = 5
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AffinityInSolutionForm"
        Me.ShowInTaskbar = False
        Me.Text = "AffinityInSolutionForm"
        Me._buttonPanel.ResumeLayout(False)
        Me._prevNextCancelPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
