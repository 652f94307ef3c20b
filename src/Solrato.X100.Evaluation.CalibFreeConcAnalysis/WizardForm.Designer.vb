Partial Class WizardForm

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

    Friend WithEvents _includedBlanksButton As System.Windows.Forms.Button
    Friend WithEvents _advancedButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _wizPanel As System.Windows.Forms.Panel
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _backButton As System.Windows.Forms.Button
    Friend WithEvents _backButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _nextButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _nextButton As System.Windows.Forms.Button
    Friend WithEvents _finishButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _finishButton As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._wizPanel = New System.Windows.Forms.Panel
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._includedBlanksButton = New System.Windows.Forms.Button
        Me._advancedButton = New System.Windows.Forms.Button
        Me._backButtonPanel = New System.Windows.Forms.Panel
        Me._backButton = New System.Windows.Forms.Button
        Me._nextButtonPanel = New System.Windows.Forms.Panel
        Me._nextButton = New System.Windows.Forms.Button
        Me._finishButtonPanel = New System.Windows.Forms.Panel
        Me._finishButton = New System.Windows.Forms.Button
        Me._cancelButtonPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._buttonPanel.SuspendLayout()
        Me._backButtonPanel.SuspendLayout()
        Me._nextButtonPanel.SuspendLayout()
        Me._finishButtonPanel.SuspendLayout()
        Me._cancelButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_wizPanel
        '
        Me._wizPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._wizPanel.Location = New System.Drawing.Point(3, 3)
        Me._wizPanel.Name = "_wizPanel"
        Me._wizPanel.Size = New System.Drawing.Size(1058, 570)
        Me._wizPanel.TabIndex = 1
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Controls.Add(Me._includedBlanksButton)
        Me._buttonPanel.Controls.Add(Me._advancedButton)
        Me._buttonPanel.Controls.Add(Me._backButtonPanel)
        Me._buttonPanel.Controls.Add(Me._nextButtonPanel)
        Me._buttonPanel.Controls.Add(Me._finishButtonPanel)
        Me._buttonPanel.Controls.Add(Me._cancelButtonPanel)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 573)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(1058, 29)
        Me._buttonPanel.TabIndex = 0
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 1
        Me._helpButton.Text = "&Help"
        '
        '_includedBlanksButton
        '
        Me._includedBlanksButton.Location = New System.Drawing.Point(115, 5)
        Me._includedBlanksButton.Name = "_includedBlanksButton"
        Me._includedBlanksButton.Size = New System.Drawing.Size(100, 24)
        Me._includedBlanksButton.TabIndex = 1
        Me._includedBlanksButton.Text = "&Included blanks..."
        '
        '_advancedButton
        '
        Me._advancedButton.Location = New System.Drawing.Point(221, 5)
        Me._advancedButton.Name = "_advancedButton"
        Me._advancedButton.Size = New System.Drawing.Size(130, 24)
        Me._advancedButton.TabIndex = 6
        Me._advancedButton.Text = "&Advanced settings..."
        '
        '_backButtonPanel
        '
        Me._backButtonPanel.Controls.Add(Me._backButton)
        Me._backButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._backButtonPanel.Location = New System.Drawing.Point(691, 0)
        Me._backButtonPanel.Name = "_backButtonPanel"
        Me._backButtonPanel.Size = New System.Drawing.Size(80, 29)
        Me._backButtonPanel.TabIndex = 3
        '
        '_backButton
        '
        Me._backButton.Enabled = False
        Me._backButton.Location = New System.Drawing.Point(0, 5)
        Me._backButton.Name = "_backButton"
        Me._backButton.Size = New System.Drawing.Size(80, 24)
        Me._backButton.TabIndex = 0
        Me._backButton.Text = "< &Back"
        '
        '_nextButtonPanel
        '
        Me._nextButtonPanel.Controls.Add(Me._nextButton)
        Me._nextButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._nextButtonPanel.Location = New System.Drawing.Point(771, 0)
        Me._nextButtonPanel.Name = "_nextButtonPanel"
        Me._nextButtonPanel.Padding = New System.Windows.Forms.Padding(5, 8, 5, 0)
        Me._nextButtonPanel.Size = New System.Drawing.Size(90, 29)
        Me._nextButtonPanel.TabIndex = 4
        '
        '_nextButton
        '
        Me._nextButton.Location = New System.Drawing.Point(5, 5)
        Me._nextButton.Name = "_nextButton"
        Me._nextButton.Size = New System.Drawing.Size(80, 24)
        Me._nextButton.TabIndex = 0
        Me._nextButton.Text = "&Next >"
        '
        '_finishButtonPanel
        '
        Me._finishButtonPanel.Controls.Add(Me._finishButton)
        Me._finishButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._finishButtonPanel.Location = New System.Drawing.Point(861, 0)
        Me._finishButtonPanel.Name = "_finishButtonPanel"
        Me._finishButtonPanel.Size = New System.Drawing.Size(90, 29)
        Me._finishButtonPanel.TabIndex = 5
        '
        '_finishButton
        '
        Me._finishButton.Location = New System.Drawing.Point(5, 5)
        Me._finishButton.Name = "_finishButton"
        Me._finishButton.Size = New System.Drawing.Size(80, 24)
        Me._finishButton.TabIndex = 0
        Me._finishButton.Text = "&Finish"
        '
        '_cancelButtonPanel
        '
        Me._cancelButtonPanel.Controls.Add(Me._cancelButton)
        Me._cancelButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._cancelButtonPanel.Location = New System.Drawing.Point(951, 0)
        Me._cancelButtonPanel.Name = "_cancelButtonPanel"
        Me._cancelButtonPanel.Size = New System.Drawing.Size(107, 29)
        Me._cancelButtonPanel.TabIndex = 5
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(27, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 0
        Me._cancelButton.Text = "&Cancel"
        '
        'WizardForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1064, 605)
        Me.Controls.Add(Me._wizPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "WizardForm"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "WizardForm"
        Me._buttonPanel.ResumeLayout(False)
        Me._backButtonPanel.ResumeLayout(False)
        Me._nextButtonPanel.ResumeLayout(False)
        Me._finishButtonPanel.ResumeLayout(False)
        Me._cancelButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
