Partial Class ParameterSettingsDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._kineticsInitialValueGroupBox = New System.Windows.Forms.GroupBox()
        Me._attachToCombo = New System.Windows.Forms.ComboBox()
        Me._kineticsInitialValueCombo = New System.Windows.Forms.ComboBox()
        Me._attachToRadioButton = New System.Windows.Forms.RadioButton()
        Me._valueRadioButton = New System.Windows.Forms.RadioButton()
        Me._buttonPanel = New System.Windows.Forms.Panel()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._defaultTypeLabel = New System.Windows.Forms.Label()
        Me._nameLabel = New System.Windows.Forms.Label()
        Me._defaultTypeCombo = New System.Windows.Forms.ComboBox()
        Me._nameTextBox = New System.Windows.Forms.TextBox()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._descriptionTextBox = New System.Windows.Forms.TextBox()
        Me._descriptionLabel = New System.Windows.Forms.Label()
        Me._allowNegativeCheckBox = New System.Windows.Forms.CheckBox()
        Me._affinityInitialValuePanel = New System.Windows.Forms.Panel()
        Me._affinityInitialValueCombo = New System.Windows.Forms.ComboBox()
        Me._affinityInitialValueLabel = New System.Windows.Forms.Label()
        Me._kineticsInitialValueGroupBox.SuspendLayout()
        Me._buttonPanel.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._affinityInitialValuePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_kineticsInitialValueGroupBox
        '
        Me._kineticsInitialValueGroupBox.Controls.Add(Me._attachToCombo)
        Me._kineticsInitialValueGroupBox.Controls.Add(Me._kineticsInitialValueCombo)
        Me._kineticsInitialValueGroupBox.Controls.Add(Me._attachToRadioButton)
        Me._kineticsInitialValueGroupBox.Controls.Add(Me._valueRadioButton)
        Me._kineticsInitialValueGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._kineticsInitialValueGroupBox.Location = New System.Drawing.Point(3, 67)
        Me._kineticsInitialValueGroupBox.Name = "_kineticsInitialValueGroupBox"
        Me._kineticsInitialValueGroupBox.Size = New System.Drawing.Size(284, 85)
        Me._kineticsInitialValueGroupBox.TabIndex = 1
        Me._kineticsInitialValueGroupBox.TabStop = False
        Me._kineticsInitialValueGroupBox.Text = "Initial Value"
        '
        '_attachToCombo
        '
        Me._attachToCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._attachToCombo.Location = New System.Drawing.Point(84, 52)
        Me._attachToCombo.Name = "_attachToCombo"
        Me._attachToCombo.Size = New System.Drawing.Size(188, 21)
        Me._attachToCombo.TabIndex = 3
        '
        '_kineticsInitialValueCombo
        '
        Me._kineticsInitialValueCombo.Location = New System.Drawing.Point(84, 20)
        Me._kineticsInitialValueCombo.Name = "_kineticsInitialValueCombo"
        Me._kineticsInitialValueCombo.Size = New System.Drawing.Size(188, 21)
        Me._kineticsInitialValueCombo.TabIndex = 2
        Me._kineticsInitialValueCombo.Text = "_kineticsInitialValueCombo"
        '
        '_attachToRadioButton
        '
        Me._attachToRadioButton.Location = New System.Drawing.Point(8, 52)
        Me._attachToRadioButton.Name = "_attachToRadioButton"
        Me._attachToRadioButton.Size = New System.Drawing.Size(72, 16)
        Me._attachToRadioButton.TabIndex = 1
        Me._attachToRadioButton.Text = "Attach to:"
        '
        '_valueRadioButton
        '
        Me._valueRadioButton.Location = New System.Drawing.Point(8, 20)
        Me._valueRadioButton.Name = "_valueRadioButton"
        Me._valueRadioButton.Size = New System.Drawing.Size(56, 16)
        Me._valueRadioButton.TabIndex = 0
        Me._valueRadioButton.Text = "Value:"
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._cancelButton)
        Me._buttonPanel.Controls.Add(Me._okButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 318)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(284, 30)
        Me._buttonPanel.TabIndex = 4
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.Location = New System.Drawing.Point(204, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 25)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(120, 5)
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
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._defaultTypeLabel)
        Me._topPanel.Controls.Add(Me._nameLabel)
        Me._topPanel.Controls.Add(Me._defaultTypeCombo)
        Me._topPanel.Controls.Add(Me._nameTextBox)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(3, 3)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(284, 64)
        Me._topPanel.TabIndex = 0
        '
        '_defaultTypeLabel
        '
        Me._defaultTypeLabel.Location = New System.Drawing.Point(8, 40)
        Me._defaultTypeLabel.Name = "_defaultTypeLabel"
        Me._defaultTypeLabel.Size = New System.Drawing.Size(72, 16)
        Me._defaultTypeLabel.TabIndex = 2
        Me._defaultTypeLabel.Text = "Default &Type:"
        '
        '_nameLabel
        '
        Me._nameLabel.Location = New System.Drawing.Point(8, 8)
        Me._nameLabel.Name = "_nameLabel"
        Me._nameLabel.Size = New System.Drawing.Size(40, 16)
        Me._nameLabel.TabIndex = 0
        Me._nameLabel.Text = "&Name:"
        '
        '_defaultTypeCombo
        '
        Me._defaultTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._defaultTypeCombo.Location = New System.Drawing.Point(88, 36)
        Me._defaultTypeCombo.Name = "_defaultTypeCombo"
        Me._defaultTypeCombo.Size = New System.Drawing.Size(184, 21)
        Me._defaultTypeCombo.TabIndex = 3
        '
        '_nameTextBox
        '
        Me._nameTextBox.Location = New System.Drawing.Point(88, 8)
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(184, 20)
        Me._nameTextBox.TabIndex = 1
        Me._nameTextBox.Text = "_nameTextBox"
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._descriptionTextBox)
        Me._bottomPanel.Controls.Add(Me._descriptionLabel)
        Me._bottomPanel.Controls.Add(Me._allowNegativeCheckBox)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bottomPanel.Location = New System.Drawing.Point(3, 192)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(284, 126)
        Me._bottomPanel.TabIndex = 3
        '
        '_descriptionTextBox
        '
        Me._descriptionTextBox.Location = New System.Drawing.Point(8, 56)
        Me._descriptionTextBox.Multiline = True
        Me._descriptionTextBox.Name = "_descriptionTextBox"
        Me._descriptionTextBox.Size = New System.Drawing.Size(264, 56)
        Me._descriptionTextBox.TabIndex = 2
        Me._descriptionTextBox.Text = "_descriptionTextBox"
        '
        '_descriptionLabel
        '
        Me._descriptionLabel.Location = New System.Drawing.Point(8, 40)
        Me._descriptionLabel.Name = "_descriptionLabel"
        Me._descriptionLabel.Size = New System.Drawing.Size(64, 16)
        Me._descriptionLabel.TabIndex = 1
        Me._descriptionLabel.Text = "Description:"
        '
        '_allowNegativeCheckBox
        '
        Me._allowNegativeCheckBox.Location = New System.Drawing.Point(8, 8)
        Me._allowNegativeCheckBox.Name = "_allowNegativeCheckBox"
        Me._allowNegativeCheckBox.Size = New System.Drawing.Size(136, 24)
        Me._allowNegativeCheckBox.TabIndex = 0
        Me._allowNegativeCheckBox.Text = "&Allow negative value"
        '
        '_affinityInitialValuePanel
        '
        Me._affinityInitialValuePanel.Controls.Add(Me._affinityInitialValueCombo)
        Me._affinityInitialValuePanel.Controls.Add(Me._affinityInitialValueLabel)
        Me._affinityInitialValuePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._affinityInitialValuePanel.Location = New System.Drawing.Point(3, 152)
        Me._affinityInitialValuePanel.Name = "_affinityInitialValuePanel"
        Me._affinityInitialValuePanel.Size = New System.Drawing.Size(284, 40)
        Me._affinityInitialValuePanel.TabIndex = 2
        '
        '_affinityInitialValueCombo
        '
        Me._affinityInitialValueCombo.Location = New System.Drawing.Point(88, 8)
        Me._affinityInitialValueCombo.Name = "_affinityInitialValueCombo"
        Me._affinityInitialValueCombo.Size = New System.Drawing.Size(184, 21)
        Me._affinityInitialValueCombo.TabIndex = 1
        Me._affinityInitialValueCombo.Text = "_affinityInitialValueCombo"
        '
        '_affinityInitialValueLabel
        '
        Me._affinityInitialValueLabel.Location = New System.Drawing.Point(8, 8)
        Me._affinityInitialValueLabel.Name = "_affinityInitialValueLabel"
        Me._affinityInitialValueLabel.Size = New System.Drawing.Size(64, 16)
        Me._affinityInitialValueLabel.TabIndex = 0
        Me._affinityInitialValueLabel.Text = "Initial value:"
        '
        'ParameterSettingsDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(290, 351)
        Me.Controls.Add(Me._bottomPanel)
        Me.Controls.Add(Me._affinityInitialValuePanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.Controls.Add(Me._kineticsInitialValueGroupBox)
        Me.Controls.Add(Me._topPanel)
        Me.DockPadding.All = 3
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParameterSettingsDialog"
        Me.ShowInTaskbar = False
        Me.Text = "ParameterSettingsDialog"
        Me._kineticsInitialValueGroupBox.ResumeLayout(False)
        Me._buttonPanel.ResumeLayout(False)
        Me._topPanel.ResumeLayout(False)
        Me._bottomPanel.ResumeLayout(False)
        Me._affinityInitialValuePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _valueRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _attachToRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _attachToCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _nameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _defaultTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _nameLabel As System.Windows.Forms.Label
    Friend WithEvents _defaultTypeLabel As System.Windows.Forms.Label
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _allowNegativeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _descriptionLabel As System.Windows.Forms.Label
    Friend WithEvents _descriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _kineticsInitialValueGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _kineticsInitialValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _affinityInitialValuePanel As System.Windows.Forms.Panel
    Friend WithEvents _affinityInitialValueLabel As System.Windows.Forms.Label
    Friend WithEvents _affinityInitialValueCombo As System.Windows.Forms.ComboBox
End Class
