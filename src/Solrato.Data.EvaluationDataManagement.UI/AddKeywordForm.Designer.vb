Partial Class AddKeywordForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._closeButton = New System.Windows.Forms.Button
        Me._keywordDataPanel = New System.Windows.Forms.Panel
        Me._keywordNameLabel = New System.Windows.Forms.Label
        Me._keywordNameTextBox = New System.Windows.Forms.TextBox
        Me._preDefinedKeywordsComboBox = New System.Windows.Forms.ComboBox
        Me._selectedKeywordPanel = New System.Windows.Forms.Panel
        Me._selectedKeywordComboBox = New System.Windows.Forms.ComboBox
        Me._selectedKeywordLabel = New System.Windows.Forms.Label
        Me._radioButtonPanel = New System.Windows.Forms.Panel
        Me._valueTypeGroupBox = New System.Windows.Forms.GroupBox
        Me._alphabeticalValues = New System.Windows.Forms.RadioButton
        Me._numericalValues = New System.Windows.Forms.RadioButton
        Me._sampleInjectionPanel = New System.Windows.Forms.Panel
        Me._sampleInjectionComboBox = New System.Windows.Forms.ComboBox
        Me._sampleInjectionLabel = New System.Windows.Forms.Label
        Me._keywordTypePanel = New System.Windows.Forms.Panel
        Me._KeywordTypeGroupBox = New System.Windows.Forms.GroupBox
        Me._customRadioButton = New System.Windows.Forms.RadioButton
        Me._preDefinedRadioButton = New System.Windows.Forms.RadioButton
        Me._buttonPanel.SuspendLayout()
        Me._keywordDataPanel.SuspendLayout()
        Me._selectedKeywordPanel.SuspendLayout()
        Me._radioButtonPanel.SuspendLayout()
        Me._valueTypeGroupBox.SuspendLayout()
        Me._sampleInjectionPanel.SuspendLayout()
        Me._keywordTypePanel.SuspendLayout()
        Me._KeywordTypeGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Controls.Add(Me._cancelButton)
        Me._buttonPanel.Controls.Add(Me._closeButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(0, 222)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(288, 32)
        Me._buttonPanel.TabIndex = 8
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(8, 0)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 10
        Me._helpButton.Text = "Help"
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(206, 0)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 9
        Me._cancelButton.Text = "Cancel"
        '
        '_closeButton
        '
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._closeButton.Location = New System.Drawing.Point(127, 0)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 8
        Me._closeButton.Text = "OK"
        '
        '_keywordDataPanel
        '
        Me._keywordDataPanel.Controls.Add(Me._keywordNameLabel)
        Me._keywordDataPanel.Controls.Add(Me._keywordNameTextBox)
        Me._keywordDataPanel.Controls.Add(Me._preDefinedKeywordsComboBox)
        Me._keywordDataPanel.Location = New System.Drawing.Point(8, 128)
        Me._keywordDataPanel.Name = "_keywordDataPanel"
        Me._keywordDataPanel.Size = New System.Drawing.Size(272, 24)
        Me._keywordDataPanel.TabIndex = 12
        '
        '_keywordNameLabel
        '
        Me._keywordNameLabel.Location = New System.Drawing.Point(-1, 2)
        Me._keywordNameLabel.Name = "_keywordNameLabel"
        Me._keywordNameLabel.Size = New System.Drawing.Size(121, 16)
        Me._keywordNameLabel.TabIndex = 12
        Me._keywordNameLabel.Text = "Keyword name:"
        '
        '_keywordNameTextBox
        '
        Me._keywordNameTextBox.Location = New System.Drawing.Point(124, 0)
        Me._keywordNameTextBox.Name = "_keywordNameTextBox"
        Me._keywordNameTextBox.Size = New System.Drawing.Size(148, 20)
        Me._keywordNameTextBox.TabIndex = 13
        '
        '_preDefinedKeywordsComboBox
        '
        Me._preDefinedKeywordsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._preDefinedKeywordsComboBox.Location = New System.Drawing.Point(124, 0)
        Me._preDefinedKeywordsComboBox.Name = "_preDefinedKeywordsComboBox"
        Me._preDefinedKeywordsComboBox.Size = New System.Drawing.Size(150, 21)
        Me._preDefinedKeywordsComboBox.TabIndex = 14
        '
        '_selectedKeywordPanel
        '
        Me._selectedKeywordPanel.Controls.Add(Me._selectedKeywordComboBox)
        Me._selectedKeywordPanel.Controls.Add(Me._selectedKeywordLabel)
        Me._selectedKeywordPanel.Location = New System.Drawing.Point(8, 96)
        Me._selectedKeywordPanel.Name = "_selectedKeywordPanel"
        Me._selectedKeywordPanel.Size = New System.Drawing.Size(272, 24)
        Me._selectedKeywordPanel.TabIndex = 15
        '
        '_selectedKeywordComboBox
        '
        Me._selectedKeywordComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._selectedKeywordComboBox.Location = New System.Drawing.Point(124, 0)
        Me._selectedKeywordComboBox.Name = "_selectedKeywordComboBox"
        Me._selectedKeywordComboBox.Size = New System.Drawing.Size(148, 21)
        Me._selectedKeywordComboBox.TabIndex = 15
        '
        '_selectedKeywordLabel
        '
        Me._selectedKeywordLabel.Location = New System.Drawing.Point(-2, 4)
        Me._selectedKeywordLabel.Name = "_selectedKeywordLabel"
        Me._selectedKeywordLabel.Size = New System.Drawing.Size(88, 12)
        Me._selectedKeywordLabel.TabIndex = 14
        Me._selectedKeywordLabel.Text = "Select keyword:"
        '
        '_radioButtonPanel
        '
        Me._radioButtonPanel.Controls.Add(Me._valueTypeGroupBox)
        Me._radioButtonPanel.Location = New System.Drawing.Point(131, 160)
        Me._radioButtonPanel.Name = "_radioButtonPanel"
        Me._radioButtonPanel.Size = New System.Drawing.Size(152, 48)
        Me._radioButtonPanel.TabIndex = 16
        '
        '_valueTypeGroupBox
        '
        Me._valueTypeGroupBox.Controls.Add(Me._alphabeticalValues)
        Me._valueTypeGroupBox.Controls.Add(Me._numericalValues)
        Me._valueTypeGroupBox.Location = New System.Drawing.Point(2, 0)
        Me._valueTypeGroupBox.Name = "_valueTypeGroupBox"
        Me._valueTypeGroupBox.Size = New System.Drawing.Size(144, 48)
        Me._valueTypeGroupBox.TabIndex = 8
        Me._valueTypeGroupBox.TabStop = False
        Me._valueTypeGroupBox.Text = "Value Type"
        '
        '_alphabeticalValues
        '
        Me._alphabeticalValues.Location = New System.Drawing.Point(8, 16)
        Me._alphabeticalValues.Name = "_alphabeticalValues"
        Me._alphabeticalValues.Size = New System.Drawing.Size(48, 24)
        Me._alphabeticalValues.TabIndex = 9
        Me._alphabeticalValues.Text = "Text"
        '
        '_numericalValues
        '
        Me._numericalValues.Location = New System.Drawing.Point(72, 16)
        Me._numericalValues.Name = "_numericalValues"
        Me._numericalValues.Size = New System.Drawing.Size(64, 24)
        Me._numericalValues.TabIndex = 8
        Me._numericalValues.Text = "Numeric"
        '
        '_sampleInjectionPanel
        '
        Me._sampleInjectionPanel.Controls.Add(Me._sampleInjectionComboBox)
        Me._sampleInjectionPanel.Controls.Add(Me._sampleInjectionLabel)
        Me._sampleInjectionPanel.Location = New System.Drawing.Point(8, 64)
        Me._sampleInjectionPanel.Name = "_sampleInjectionPanel"
        Me._sampleInjectionPanel.Size = New System.Drawing.Size(272, 24)
        Me._sampleInjectionPanel.TabIndex = 17
        '
        '_sampleInjectionComboBox
        '
        Me._sampleInjectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._sampleInjectionComboBox.ItemHeight = 13
        Me._sampleInjectionComboBox.Location = New System.Drawing.Point(124, 0)
        Me._sampleInjectionComboBox.Name = "_sampleInjectionComboBox"
        Me._sampleInjectionComboBox.Size = New System.Drawing.Size(148, 21)
        Me._sampleInjectionComboBox.TabIndex = 11
        '
        '_sampleInjectionLabel
        '
        Me._sampleInjectionLabel.Location = New System.Drawing.Point(0, 4)
        Me._sampleInjectionLabel.Name = "_sampleInjectionLabel"
        Me._sampleInjectionLabel.Size = New System.Drawing.Size(136, 13)
        Me._sampleInjectionLabel.TabIndex = 10
        Me._sampleInjectionLabel.Text = "Apply to command:"
        '
        '_keywordTypePanel
        '
        Me._keywordTypePanel.Controls.Add(Me._KeywordTypeGroupBox)
        Me._keywordTypePanel.Location = New System.Drawing.Point(8, 8)
        Me._keywordTypePanel.Name = "_keywordTypePanel"
        Me._keywordTypePanel.Size = New System.Drawing.Size(272, 48)
        Me._keywordTypePanel.TabIndex = 18
        '
        '_KeywordTypeGroupBox
        '
        Me._KeywordTypeGroupBox.Controls.Add(Me._customRadioButton)
        Me._KeywordTypeGroupBox.Controls.Add(Me._preDefinedRadioButton)
        Me._KeywordTypeGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._KeywordTypeGroupBox.Name = "_KeywordTypeGroupBox"
        Me._KeywordTypeGroupBox.Size = New System.Drawing.Size(272, 48)
        Me._KeywordTypeGroupBox.TabIndex = 0
        Me._KeywordTypeGroupBox.TabStop = False
        Me._KeywordTypeGroupBox.Text = "Keyword Type"
        '
        '_customRadioButton
        '
        Me._customRadioButton.Location = New System.Drawing.Point(112, 16)
        Me._customRadioButton.Name = "_customRadioButton"
        Me._customRadioButton.Size = New System.Drawing.Size(96, 24)
        Me._customRadioButton.TabIndex = 1
        Me._customRadioButton.Text = "User-defined"
        '
        '_preDefinedRadioButton
        '
        Me._preDefinedRadioButton.Checked = True
        Me._preDefinedRadioButton.Location = New System.Drawing.Point(16, 16)
        Me._preDefinedRadioButton.Name = "_preDefinedRadioButton"
        Me._preDefinedRadioButton.Size = New System.Drawing.Size(88, 24)
        Me._preDefinedRadioButton.TabIndex = 0
        Me._preDefinedRadioButton.TabStop = True
        Me._preDefinedRadioButton.Text = "Pre-defined"
        '
        'AddKeywordForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(288, 254)
        Me.Controls.Add(Me._sampleInjectionPanel)
        Me.Controls.Add(Me._radioButtonPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.Controls.Add(Me._keywordDataPanel)
        Me.Controls.Add(Me._selectedKeywordPanel)
        Me.Controls.Add(Me._keywordTypePanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(296, 100)
        Me.Name = "AddKeywordForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me._buttonPanel.ResumeLayout(False)
        Me._keywordDataPanel.ResumeLayout(False)
        Me._keywordDataPanel.PerformLayout()
        Me._selectedKeywordPanel.ResumeLayout(False)
        Me._radioButtonPanel.ResumeLayout(False)
        Me._valueTypeGroupBox.ResumeLayout(False)
        Me._sampleInjectionPanel.ResumeLayout(False)
        Me._keywordTypePanel.ResumeLayout(False)
        Me._KeywordTypeGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _keywordDataPanel As System.Windows.Forms.Panel
    Friend WithEvents _keywordNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _keywordNameLabel As System.Windows.Forms.Label
    Friend WithEvents _selectedKeywordPanel As System.Windows.Forms.Panel
    Friend WithEvents _selectedKeywordLabel As System.Windows.Forms.Label
    Friend WithEvents _selectedKeywordComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _radioButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _sampleInjectionPanel As System.Windows.Forms.Panel
    Friend WithEvents _sampleInjectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _sampleInjectionLabel As System.Windows.Forms.Label
    Friend WithEvents _alphabeticalValues As System.Windows.Forms.RadioButton
    Friend WithEvents _numericalValues As System.Windows.Forms.RadioButton
    Friend WithEvents _KeywordTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _preDefinedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _customRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _preDefinedKeywordsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _keywordTypePanel As System.Windows.Forms.Panel
    Friend WithEvents _valueTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _helpButton As System.Windows.Forms.Button
End Class
