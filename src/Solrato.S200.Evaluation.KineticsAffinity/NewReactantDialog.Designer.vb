Partial Class NewReactantDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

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

    Friend WithEvents _groupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _categoryLabel As System.Windows.Forms.Label
    Friend WithEvents _nameLabel As System.Windows.Forms.Label
    Friend WithEvents _typeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _nameTextBox As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._groupBox = New System.Windows.Forms.GroupBox
        Me._nameTextBox = New System.Windows.Forms.TextBox
        Me._typeComboBox = New System.Windows.Forms.ComboBox
        Me._nameLabel = New System.Windows.Forms.Label
        Me._categoryLabel = New System.Windows.Forms.Label
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._groupBox.SuspendLayout()
        Me._buttonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_groupBox
        '
        Me._groupBox.Controls.Add(Me._nameTextBox)
        Me._groupBox.Controls.Add(Me._typeComboBox)
        Me._groupBox.Controls.Add(Me._nameLabel)
        Me._groupBox.Controls.Add(Me._categoryLabel)
        Me._groupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._groupBox.Location = New System.Drawing.Point(2, 2)
        Me._groupBox.Name = "_groupBox"
        Me._groupBox.Size = New System.Drawing.Size(276, 85)
        Me._groupBox.TabIndex = 0
        Me._groupBox.TabStop = False
        Me._groupBox.Text = "Add New Reactant"
        '
        '_nameTextBox
        '
        Me._nameTextBox.Location = New System.Drawing.Point(104, 52)
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(112, 20)
        Me._nameTextBox.TabIndex = 3
        Me._nameTextBox.Text = ""
        '
        '_typeComboBox
        '
        Me._typeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._typeComboBox.Location = New System.Drawing.Point(104, 20)
        Me._typeComboBox.Name = "_typeComboBox"
        Me._typeComboBox.Size = New System.Drawing.Size(112, 21)
        Me._typeComboBox.TabIndex = 2
        '
        '_nameLabel
        '
        Me._nameLabel.Location = New System.Drawing.Point(8, 56)
        Me._nameLabel.Name = "_nameLabel"
        Me._nameLabel.Size = New System.Drawing.Size(80, 16)
        Me._nameLabel.TabIndex = 1
        Me._nameLabel.Text = "Name:"
        '
        '_categoryLabel
        '
        Me._categoryLabel.Location = New System.Drawing.Point(8, 24)
        Me._categoryLabel.Name = "_categoryLabel"
        Me._categoryLabel.Size = New System.Drawing.Size(80, 16)
        Me._categoryLabel.TabIndex = 0
        Me._categoryLabel.Text = "Category:"
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._cancelButton)
        Me._buttonPanel.Controls.Add(Me._okButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(2, 87)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(276, 30)
        Me._buttonPanel.TabIndex = 1
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(195, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 25)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(112, 5)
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
        'NewReactantDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(280, 119)
        Me.Controls.Add(Me._groupBox)
        Me.Controls.Add(Me._buttonPanel)
        Me.DockPadding.All = 2
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewReactantDialog"
        Me.ShowInTaskbar = False
        Me.Text = "NewReactantDialog"
        Me._groupBox.ResumeLayout(False)
        Me._buttonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
