Partial Class EditingModeDialog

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

    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _groupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _categoryLabel As System.Windows.Forms.Label
    Friend WithEvents _editModeComboBox As System.Windows.Forms.ComboBox


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._buttonPanel = New System.Windows.Forms.Panel()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._groupBox = New System.Windows.Forms.GroupBox()
        Me._editModeComboBox = New System.Windows.Forms.ComboBox()
        Me._categoryLabel = New System.Windows.Forms.Label()
        Me._buttonPanel.SuspendLayout()
        Me._groupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._cancelButton)
        Me._buttonPanel.Controls.Add(Me._okButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 52)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(286, 30)
        Me._buttonPanel.TabIndex = 2
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(205, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 25)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"

        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(122, 5)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 25)
        Me._okButton.TabIndex = 1
        Me._okButton.Text = "OK"

        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 25)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "Help"

        '
        '_groupBox
        '
        Me._groupBox.Controls.Add(Me._editModeComboBox)
        Me._groupBox.Controls.Add(Me._categoryLabel)
        Me._groupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._groupBox.Location = New System.Drawing.Point(3, 3)
        Me._groupBox.Name = "_groupBox"
        Me._groupBox.Size = New System.Drawing.Size(286, 49)
        Me._groupBox.TabIndex = 3
        Me._groupBox.TabStop = False
        Me._groupBox.Text = "New Kinetics Model"
        '
        '_editModeComboBox
        '
        Me._editModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._editModeComboBox.Location = New System.Drawing.Point(80, 20)
        Me._editModeComboBox.Name = "_editModeComboBox"
        Me._editModeComboBox.Size = New System.Drawing.Size(200, 21)
        Me._editModeComboBox.TabIndex = 2
        '
        '_categoryLabel
        '
        Me._categoryLabel.Location = New System.Drawing.Point(8, 24)
        Me._categoryLabel.Name = "_categoryLabel"
        Me._categoryLabel.Size = New System.Drawing.Size(64, 16)
        Me._categoryLabel.TabIndex = 0
        Me._categoryLabel.Text = "Edit mode:"
        '
        'EditingModeDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(292, 85)
        Me.Controls.Add(Me._groupBox)
        Me.Controls.Add(Me._buttonPanel)
        Me.DockPadding.All = 3
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditingModeDialog"
        Me.ShowInTaskbar = False
        Me.Text = "EditingModeDialog"
        Me._buttonPanel.ResumeLayout(False)
        Me._groupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
