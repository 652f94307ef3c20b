Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.[Shared]

Partial Friend Class ThermodynamicsForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    ''' <summary>
    ''' Releases unmanaged resources and performs other cleanup operations before the
    ''' <see cref="ThermodynamicsForm"/> is reclaimed by garbage collection.
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form Designer generated code"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._prevNextCancelPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._nextButton = New System.Windows.Forms.Button
        Me._backButton = New System.Windows.Forms.Button
        Me._importEvaluationsGroupBox = New System.Windows.Forms.GroupBox
        Me._importEvaluationsUserControl = New ImportEvaluationsUserControl
        Me._overViewUserControl = New OverViewUserControl
        Me._thermodynamicsUserControl = New ThermodynamicsUserControl
        Me._buttonPanel.SuspendLayout()
        Me._prevNextCancelPanel.SuspendLayout()
        Me._importEvaluationsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Controls.Add(Me._prevNextCancelPanel)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(0, 469)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(744, 40)
        Me._buttonPanel.TabIndex = 0
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(8, 8)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "Help"
        '
        '_prevNextCancelPanel
        '
        Me._prevNextCancelPanel.Controls.Add(Me._cancelButton)
        Me._prevNextCancelPanel.Controls.Add(Me._nextButton)
        Me._prevNextCancelPanel.Controls.Add(Me._backButton)
        Me._prevNextCancelPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._prevNextCancelPanel.Location = New System.Drawing.Point(488, 0)
        Me._prevNextCancelPanel.Name = "_prevNextCancelPanel"
        Me._prevNextCancelPanel.Size = New System.Drawing.Size(256, 40)
        Me._prevNextCancelPanel.TabIndex = 1
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(172, 8)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        '_nextButton
        '
        Me._nextButton.Location = New System.Drawing.Point(76, 8)
        Me._nextButton.Name = "_nextButton"
        Me._nextButton.TabIndex = 1
        Me._nextButton.Text = _NEXT
        '
        '_backButton
        '
        Me._backButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._backButton.Location = New System.Drawing.Point(4, 8)
        Me._backButton.Name = "_backButton"
        Me._backButton.TabIndex = 0
        Me._backButton.Text = "< &Back"
        '
        '_importEvaluationsGroupBox
        '
        Me._importEvaluationsGroupBox.Controls.Add(Me._importEvaluationsUserControl)
        Me._importEvaluationsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._importEvaluationsGroupBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._importEvaluationsGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._importEvaluationsGroupBox.Name = "_importEvaluationsGroupBox"
        Me._importEvaluationsGroupBox.Size = New System.Drawing.Size(744, 469)
        Me._importEvaluationsGroupBox.TabIndex = 4
        Me._importEvaluationsGroupBox.TabStop = False
        Me._importEvaluationsGroupBox.Text = "Import Kinetic and Affinity Evaluations"
        '
        '_importEvaluationsUserControl
        '
        Me._importEvaluationsUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._importEvaluationsUserControl.Location = New System.Drawing.Point(3, 16)
        Me._importEvaluationsUserControl.Name = "_importEvaluationsUserControl"
        Me._importEvaluationsUserControl.Size = New System.Drawing.Size(738, 450)
        Me._importEvaluationsUserControl.TabIndex = 0
        '
        '_overViewUserControl
        '
        Me._overViewUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._overViewUserControl.Location = New System.Drawing.Point(0, 0)
        Me._overViewUserControl.Name = "_overViewUserControl"
        Me._overViewUserControl.Size = New System.Drawing.Size(744, 469)
        Me._overViewUserControl.TabIndex = 1
        '
        '_thermodynamicsUserControl
        '
        Me._thermodynamicsUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._thermodynamicsUserControl.DockPadding.All = 5
        Me._thermodynamicsUserControl.Location = New System.Drawing.Point(0, 0)
        Me._thermodynamicsUserControl.Name = "_thermodynamicsUserControl"
        Me._thermodynamicsUserControl.Size = New System.Drawing.Size(744, 469)
        Me._thermodynamicsUserControl.TabIndex = 1
        '
        'ThermodynamicsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(744, 509)
        Me.Controls.Add(Me._importEvaluationsGroupBox)
        Me.Controls.Add(Me._overViewUserControl)
        Me.Controls.Add(Me._thermodynamicsUserControl)
        Me.Controls.Add(Me._buttonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ThermodynamicsForm"
        Me.ShowInTaskbar = False
        Me.Text = "ThermodynamicsForm"
        Me._buttonPanel.ResumeLayout(False)
        Me._prevNextCancelPanel.ResumeLayout(False)
        Me._importEvaluationsGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _prevNextCancelPanel As System.Windows.Forms.Panel
    Friend WithEvents _nextButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _backButton As System.Windows.Forms.Button
    Friend WithEvents _importEvaluationsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _importEvaluationsUserControl As ImportEvaluationsUserControl
    Friend WithEvents _overViewUserControl As OverViewUserControl
    Friend WithEvents _thermodynamicsUserControl As ThermodynamicsUserControl

#End Region

End Class
