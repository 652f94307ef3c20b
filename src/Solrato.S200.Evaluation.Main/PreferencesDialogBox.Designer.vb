Partial Class PreferencesDialogBox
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

    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _tabControl As System.Windows.Forms.TabControl
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _foldersTabPage As System.Windows.Forms.TabPage
    Private WithEvents _browse4PublishedProceduresFolderButton As System.Windows.Forms.Button
    Private WithEvents _publishedProceduresFolderTextBox As System.Windows.Forms.TextBox
    Private WithEvents _publishedProceduresFolderLabel As System.Windows.Forms.Label
    Private WithEvents _backupTabPage As System.Windows.Forms.TabPage
    Private WithEvents _browse4BackupFolderButton As System.Windows.Forms.Button
    Private WithEvents _backupFolderTextBox As System.Windows.Forms.TextBox
    Private WithEvents _backupFolderLabel As System.Windows.Forms.Label
    Private WithEvents _exportTabPage As System.Windows.Forms.TabPage
    Private WithEvents _browseForExportProgramButton As System.Windows.Forms.Button
    Private WithEvents _exportProgramTextBox As System.Windows.Forms.TextBox
    Private WithEvents _enableExportCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _startProgramOnExportCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _exportProgramLabel As System.Windows.Forms.Label
    Private WithEvents _backupCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _browse4EvaluationFilesFolderButton As System.Windows.Forms.Button
    Private WithEvents _evaluationFilesFolderTextBox As System.Windows.Forms.TextBox
    Private WithEvents _evaluationFilesFolderLabel As System.Windows.Forms.Label
    Private WithEvents _forceEvaluationFilesDirCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _exportGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _browse4EvaluationMethodsFolderButton As System.Windows.Forms.Button
    Friend WithEvents _evaluationMethodsFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _forceEvaluationMethodsDirCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _evaluationMethodsFolderLabel As System.Windows.Forms.Label
    Friend WithEvents _fitTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _parameterStatisticsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _TValueRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _standardErrorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _exportFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents _qcCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _exportFormatLabel As System.Windows.Forms.Label

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me._okButton = New System.Windows.Forms.Button
		Me._cancelButton = New System.Windows.Forms.Button
		Me._tabControl = New System.Windows.Forms.TabControl
		Me._foldersTabPage = New System.Windows.Forms.TabPage
		Me._forceEvaluationMethodsDirCheckBox = New System.Windows.Forms.CheckBox
		Me._browse4EvaluationMethodsFolderButton = New System.Windows.Forms.Button
		Me._evaluationMethodsFolderTextBox = New System.Windows.Forms.TextBox
		Me._evaluationMethodsFolderLabel = New System.Windows.Forms.Label
		Me._browse4PublishedProceduresFolderButton = New System.Windows.Forms.Button
		Me._publishedProceduresFolderTextBox = New System.Windows.Forms.TextBox
		Me._publishedProceduresFolderLabel = New System.Windows.Forms.Label
		Me._forceEvaluationFilesDirCheckBox = New System.Windows.Forms.CheckBox
		Me._browse4EvaluationFilesFolderButton = New System.Windows.Forms.Button
		Me._evaluationFilesFolderTextBox = New System.Windows.Forms.TextBox
		Me._evaluationFilesFolderLabel = New System.Windows.Forms.Label
		Me._exportTabPage = New System.Windows.Forms.TabPage
		Me._exportFormatComboBox = New System.Windows.Forms.ComboBox
		Me._exportFormatLabel = New System.Windows.Forms.Label
		Me._exportGroupBox = New System.Windows.Forms.GroupBox
		Me._exportProgramLabel = New System.Windows.Forms.Label
		Me._startProgramOnExportCheckBox = New System.Windows.Forms.CheckBox
		Me._exportProgramTextBox = New System.Windows.Forms.TextBox
		Me._browseForExportProgramButton = New System.Windows.Forms.Button
		Me._enableExportCheckBox = New System.Windows.Forms.CheckBox
		Me._backupTabPage = New System.Windows.Forms.TabPage
		Me._backupCheckBox = New System.Windows.Forms.CheckBox
		Me._browse4BackupFolderButton = New System.Windows.Forms.Button
		Me._backupFolderTextBox = New System.Windows.Forms.TextBox
		Me._backupFolderLabel = New System.Windows.Forms.Label
		Me._fitTabPage = New System.Windows.Forms.TabPage
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me._qcCheckBox = New System.Windows.Forms.CheckBox
		Me._parameterStatisticsGroupBox = New System.Windows.Forms.GroupBox
		Me._TValueRadioButton = New System.Windows.Forms.RadioButton
		Me._standardErrorRadioButton = New System.Windows.Forms.RadioButton
		Me._helpButton = New System.Windows.Forms.Button
		Me._tabControl.SuspendLayout()
		Me._foldersTabPage.SuspendLayout()
		Me._exportTabPage.SuspendLayout()
		Me._exportGroupBox.SuspendLayout()
		Me._backupTabPage.SuspendLayout()
		Me._fitTabPage.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me._parameterStatisticsGroupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'_okButton
		'
		Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._okButton.Location = New System.Drawing.Point(424, 288)
		Me._okButton.Name = "_okButton"
		Me._okButton.Size = New System.Drawing.Size(75, 23)
		Me._okButton.TabIndex = 2
		Me._okButton.Text = "OK"
		'
		'_cancelButton
		'
		Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelButton.Location = New System.Drawing.Point(504, 288)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.Size = New System.Drawing.Size(75, 23)
		Me._cancelButton.TabIndex = 3
		Me._cancelButton.Text = "Cancel"
		'
		'_tabControl
		'
		Me._tabControl.Controls.Add(Me._foldersTabPage)
		Me._tabControl.Controls.Add(Me._exportTabPage)
		Me._tabControl.Controls.Add(Me._backupTabPage)
		Me._tabControl.Controls.Add(Me._fitTabPage)
		Me._tabControl.Location = New System.Drawing.Point(8, 10)
		Me._tabControl.Name = "_tabControl"
		Me._tabControl.SelectedIndex = 0
		Me._tabControl.Size = New System.Drawing.Size(568, 272)
		Me._tabControl.TabIndex = 0
		'
		'_foldersTabPage
		'
		Me._foldersTabPage.Controls.Add(Me._forceEvaluationMethodsDirCheckBox)
		Me._foldersTabPage.Controls.Add(Me._browse4EvaluationMethodsFolderButton)
		Me._foldersTabPage.Controls.Add(Me._evaluationMethodsFolderTextBox)
		Me._foldersTabPage.Controls.Add(Me._evaluationMethodsFolderLabel)
		Me._foldersTabPage.Controls.Add(Me._browse4PublishedProceduresFolderButton)
		Me._foldersTabPage.Controls.Add(Me._publishedProceduresFolderTextBox)
		Me._foldersTabPage.Controls.Add(Me._publishedProceduresFolderLabel)
		Me._foldersTabPage.Controls.Add(Me._forceEvaluationFilesDirCheckBox)
		Me._foldersTabPage.Controls.Add(Me._browse4EvaluationFilesFolderButton)
		Me._foldersTabPage.Controls.Add(Me._evaluationFilesFolderTextBox)
		Me._foldersTabPage.Controls.Add(Me._evaluationFilesFolderLabel)
		Me._foldersTabPage.Location = New System.Drawing.Point(4, 22)
		Me._foldersTabPage.Name = "_foldersTabPage"
		Me._foldersTabPage.Size = New System.Drawing.Size(560, 246)
		Me._foldersTabPage.TabIndex = 0
		Me._foldersTabPage.Text = "Folders"
		'
		'_forceEvaluationMethodsDirCheckBox
		'
		Me._forceEvaluationMethodsDirCheckBox.Location = New System.Drawing.Point(8, 88)
		Me._forceEvaluationMethodsDirCheckBox.Name = "_forceEvaluationMethodsDirCheckBox"
		Me._forceEvaluationMethodsDirCheckBox.Size = New System.Drawing.Size(536, 16)
		Me._forceEvaluationMethodsDirCheckBox.TabIndex = 10
		Me._forceEvaluationMethodsDirCheckBox.Text = "&Define an evaluation methods folder (this will force the evaluation methods to b" & _
		"e saved in this folder)"
		'
		'_browse4EvaluationMethodsFolderButton
		'
		Me._browse4EvaluationMethodsFolderButton.Location = New System.Drawing.Point(528, 112)
		Me._browse4EvaluationMethodsFolderButton.Name = "_browse4EvaluationMethodsFolderButton"
		Me._browse4EvaluationMethodsFolderButton.Size = New System.Drawing.Size(24, 20)
		Me._browse4EvaluationMethodsFolderButton.TabIndex = 13
		Me._browse4EvaluationMethodsFolderButton.Text = "..."
		'
		'_evaluationMethodsFolderTextBox
		'
		Me._evaluationMethodsFolderTextBox.Location = New System.Drawing.Point(176, 112)
		Me._evaluationMethodsFolderTextBox.Name = "_evaluationMethodsFolderTextBox"
		Me._evaluationMethodsFolderTextBox.Size = New System.Drawing.Size(352, 20)
		Me._evaluationMethodsFolderTextBox.TabIndex = 12
		'
		'_evaluationMethodsFolderLabel
		'
		Me._evaluationMethodsFolderLabel.Location = New System.Drawing.Point(24, 120)
		Me._evaluationMethodsFolderLabel.Name = "_evaluationMethodsFolderLabel"
		Me._evaluationMethodsFolderLabel.Size = New System.Drawing.Size(144, 16)
		Me._evaluationMethodsFolderLabel.TabIndex = 11
		Me._evaluationMethodsFolderLabel.Text = "&Evaluation Methods Folder:"
		'
		'_browse4PublishedProceduresFolderButton
		'
		Me._browse4PublishedProceduresFolderButton.Location = New System.Drawing.Point(528, 176)
		Me._browse4PublishedProceduresFolderButton.Name = "_browse4PublishedProceduresFolderButton"
		Me._browse4PublishedProceduresFolderButton.Size = New System.Drawing.Size(24, 20)
		Me._browse4PublishedProceduresFolderButton.TabIndex = 9
		Me._browse4PublishedProceduresFolderButton.Text = "..."
		'
		'_publishedProceduresFolderTextBox
		'
		Me._publishedProceduresFolderTextBox.Location = New System.Drawing.Point(176, 176)
		Me._publishedProceduresFolderTextBox.Name = "_publishedProceduresFolderTextBox"
		Me._publishedProceduresFolderTextBox.Size = New System.Drawing.Size(352, 20)
		Me._publishedProceduresFolderTextBox.TabIndex = 8
		'
		'_publishedProceduresFolderLabel
		'
		Me._publishedProceduresFolderLabel.Location = New System.Drawing.Point(8, 176)
		Me._publishedProceduresFolderLabel.Name = "_publishedProceduresFolderLabel"
		Me._publishedProceduresFolderLabel.Size = New System.Drawing.Size(160, 16)
		Me._publishedProceduresFolderLabel.TabIndex = 7
		Me._publishedProceduresFolderLabel.Text = "&Published Procedures Folder:"
		'
		'_forceEvaluationFilesDirCheckBox
		'
		Me._forceEvaluationFilesDirCheckBox.Location = New System.Drawing.Point(8, 16)
		Me._forceEvaluationFilesDirCheckBox.Name = "_forceEvaluationFilesDirCheckBox"
		Me._forceEvaluationFilesDirCheckBox.Size = New System.Drawing.Size(480, 16)
		Me._forceEvaluationFilesDirCheckBox.TabIndex = 0
		Me._forceEvaluationFilesDirCheckBox.Text = "&Define an evaluation files folder (this will force the evaluation files to be sav" & _
		"ed in this folder)"
		'
		'_browse4EvaluationFilesFolderButton
		'
		Me._browse4EvaluationFilesFolderButton.Location = New System.Drawing.Point(528, 40)
		Me._browse4EvaluationFilesFolderButton.Name = "_browse4EvaluationFilesFolderButton"
		Me._browse4EvaluationFilesFolderButton.Size = New System.Drawing.Size(24, 20)
		Me._browse4EvaluationFilesFolderButton.TabIndex = 3
		Me._browse4EvaluationFilesFolderButton.Text = "..."
		'
		'_evaluationFilesFolderTextBox
		'
		Me._evaluationFilesFolderTextBox.Location = New System.Drawing.Point(176, 40)
		Me._evaluationFilesFolderTextBox.Name = "_evaluationFilesFolderTextBox"
		Me._evaluationFilesFolderTextBox.Size = New System.Drawing.Size(352, 20)
		Me._evaluationFilesFolderTextBox.TabIndex = 2
		'
		'_evaluationFilesFolderLabel
		'
		Me._evaluationFilesFolderLabel.Location = New System.Drawing.Point(24, 44)
		Me._evaluationFilesFolderLabel.Name = "_evaluationFilesFolderLabel"
		Me._evaluationFilesFolderLabel.Size = New System.Drawing.Size(128, 16)
		Me._evaluationFilesFolderLabel.TabIndex = 1
		Me._evaluationFilesFolderLabel.Text = "&Evaluation Files Folder:"
		'
		'_exportTabPage
		'
		Me._exportTabPage.Controls.Add(Me._exportFormatComboBox)
		Me._exportTabPage.Controls.Add(Me._exportFormatLabel)
		Me._exportTabPage.Controls.Add(Me._exportGroupBox)
		Me._exportTabPage.Controls.Add(Me._enableExportCheckBox)
		Me._exportTabPage.Location = New System.Drawing.Point(4, 22)
		Me._exportTabPage.Name = "_exportTabPage"
		Me._exportTabPage.Size = New System.Drawing.Size(560, 246)
		Me._exportTabPage.TabIndex = 2
		Me._exportTabPage.Text = "Export"
		'
		'_exportFormatComboBox
		'
		Me._exportFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me._exportFormatComboBox.Location = New System.Drawing.Point(104, 40)
		Me._exportFormatComboBox.Name = "_exportFormatComboBox"
		Me._exportFormatComboBox.Size = New System.Drawing.Size(136, 21)
		Me._exportFormatComboBox.TabIndex = 13
		'
		'_exportFormatLabel
		'
		Me._exportFormatLabel.Location = New System.Drawing.Point(24, 42)
		Me._exportFormatLabel.Name = "_exportFormatLabel"
		Me._exportFormatLabel.Size = New System.Drawing.Size(56, 16)
		Me._exportFormatLabel.TabIndex = 12
		Me._exportFormatLabel.Text = "&Format:"
		'
		'_exportGroupBox
		'
		Me._exportGroupBox.Controls.Add(Me._exportProgramLabel)
		Me._exportGroupBox.Controls.Add(Me._startProgramOnExportCheckBox)
		Me._exportGroupBox.Controls.Add(Me._exportProgramTextBox)
		Me._exportGroupBox.Controls.Add(Me._browseForExportProgramButton)
		Me._exportGroupBox.Location = New System.Drawing.Point(8, 80)
		Me._exportGroupBox.Name = "_exportGroupBox"
		Me._exportGroupBox.Size = New System.Drawing.Size(544, 96)
		Me._exportGroupBox.TabIndex = 9
		Me._exportGroupBox.TabStop = False
		Me._exportGroupBox.Text = "Export Program"
		'
		'_exportProgramLabel
		'
		Me._exportProgramLabel.Location = New System.Drawing.Point(16, 56)
		Me._exportProgramLabel.Name = "_exportProgramLabel"
		Me._exportProgramLabel.Size = New System.Drawing.Size(64, 16)
		Me._exportProgramLabel.TabIndex = 1
		Me._exportProgramLabel.Text = "Program:"
		'
		'_startProgramOnExportCheckBox
		'
		Me._startProgramOnExportCheckBox.Location = New System.Drawing.Point(16, 24)
		Me._startProgramOnExportCheckBox.Name = "_startProgramOnExportCheckBox"
		Me._startProgramOnExportCheckBox.Size = New System.Drawing.Size(400, 24)
		Me._startProgramOnExportCheckBox.TabIndex = 0
		Me._startProgramOnExportCheckBox.Text = "Start export program when a new result file is available"
		'
		'_exportProgramTextBox
		'
		Me._exportProgramTextBox.Location = New System.Drawing.Point(96, 56)
		Me._exportProgramTextBox.Name = "_exportProgramTextBox"
		Me._exportProgramTextBox.Size = New System.Drawing.Size(408, 20)
		Me._exportProgramTextBox.TabIndex = 5
		'
		'_browseForExportProgramButton
		'
		Me._browseForExportProgramButton.Location = New System.Drawing.Point(504, 56)
		Me._browseForExportProgramButton.Name = "_browseForExportProgramButton"
		Me._browseForExportProgramButton.Size = New System.Drawing.Size(25, 20)
		Me._browseForExportProgramButton.TabIndex = 6
		Me._browseForExportProgramButton.Text = "..."
		'
		'_enableExportCheckBox
		'
		Me._enableExportCheckBox.Location = New System.Drawing.Point(8, 16)
		Me._enableExportCheckBox.Name = "_enableExportCheckBox"
		Me._enableExportCheckBox.Size = New System.Drawing.Size(384, 16)
		Me._enableExportCheckBox.TabIndex = 8
		Me._enableExportCheckBox.Text = "Automatically export data when an evaluation file is saved"
		'
		'_backupTabPage
		'
		Me._backupTabPage.Controls.Add(Me._backupCheckBox)
		Me._backupTabPage.Controls.Add(Me._browse4BackupFolderButton)
		Me._backupTabPage.Controls.Add(Me._backupFolderTextBox)
		Me._backupTabPage.Controls.Add(Me._backupFolderLabel)
		Me._backupTabPage.Location = New System.Drawing.Point(4, 22)
		Me._backupTabPage.Name = "_backupTabPage"
		Me._backupTabPage.Size = New System.Drawing.Size(560, 246)
		Me._backupTabPage.TabIndex = 1
		Me._backupTabPage.Text = "Backup"
		'
		'_backupCheckBox
		'
		Me._backupCheckBox.Location = New System.Drawing.Point(8, 16)
		Me._backupCheckBox.Name = "_backupCheckBox"
		Me._backupCheckBox.Size = New System.Drawing.Size(232, 16)
		Me._backupCheckBox.TabIndex = 0
		Me._backupCheckBox.Text = "&Enable evaluation file backups"
		'
		'_browse4BackupFolderButton
		'
		Me._browse4BackupFolderButton.Location = New System.Drawing.Point(528, 40)
		Me._browse4BackupFolderButton.Name = "_browse4BackupFolderButton"
		Me._browse4BackupFolderButton.Size = New System.Drawing.Size(25, 20)
		Me._browse4BackupFolderButton.TabIndex = 4
		Me._browse4BackupFolderButton.Text = "..."
		'
		'_backupFolderTextBox
		'
		Me._backupFolderTextBox.Location = New System.Drawing.Point(136, 40)
		Me._backupFolderTextBox.Name = "_backupFolderTextBox"
		Me._backupFolderTextBox.Size = New System.Drawing.Size(392, 20)
		Me._backupFolderTextBox.TabIndex = 3
		'
		'_backupFolderLabel
		'
		Me._backupFolderLabel.Location = New System.Drawing.Point(24, 44)
		Me._backupFolderLabel.Name = "_backupFolderLabel"
		Me._backupFolderLabel.Size = New System.Drawing.Size(104, 16)
		Me._backupFolderLabel.TabIndex = 2
		Me._backupFolderLabel.Text = "&Backup to folder:"
		'
		'_fitTabPage
		'
		Me._fitTabPage.Controls.Add(Me.GroupBox1)
		Me._fitTabPage.Controls.Add(Me._parameterStatisticsGroupBox)
		Me._fitTabPage.Location = New System.Drawing.Point(4, 22)
		Me._fitTabPage.Name = "_fitTabPage"
		Me._fitTabPage.Size = New System.Drawing.Size(560, 246)
		Me._fitTabPage.TabIndex = 3
		Me._fitTabPage.Text = "Fit"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me._qcCheckBox)
		Me.GroupBox1.Location = New System.Drawing.Point(8, 88)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(544, 48)
		Me.GroupBox1.TabIndex = 5
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Quality Control"
		'
		'_qcCheckBox
		'
		Me._qcCheckBox.AutoSize = True
		Me._qcCheckBox.Location = New System.Drawing.Point(16, 22)
		Me._qcCheckBox.Name = "_qcCheckBox"
		Me._qcCheckBox.Size = New System.Drawing.Size(179, 17)
		Me._qcCheckBox.TabIndex = 4
		Me._qcCheckBox.Text = "Show Quality Control for Kinetics"
		Me._qcCheckBox.UseVisualStyleBackColor = True
		'
		'_parameterStatisticsGroupBox
		'
		Me._parameterStatisticsGroupBox.Controls.Add(Me._TValueRadioButton)
		Me._parameterStatisticsGroupBox.Controls.Add(Me._standardErrorRadioButton)
		Me._parameterStatisticsGroupBox.Location = New System.Drawing.Point(8, 8)
		Me._parameterStatisticsGroupBox.Name = "_parameterStatisticsGroupBox"
		Me._parameterStatisticsGroupBox.Size = New System.Drawing.Size(544, 64)
		Me._parameterStatisticsGroupBox.TabIndex = 3
		Me._parameterStatisticsGroupBox.TabStop = False
		Me._parameterStatisticsGroupBox.Text = "Parameter statistics"
		'
		'_TValueRadioButton
		'
		Me._TValueRadioButton.Location = New System.Drawing.Point(16, 38)
		Me._TValueRadioButton.Name = "_TValueRadioButton"
		Me._TValueRadioButton.Size = New System.Drawing.Size(64, 16)
		Me._TValueRadioButton.TabIndex = 4
		Me._TValueRadioButton.Text = "T-value"
		'
		'_standardErrorRadioButton
		'
		Me._standardErrorRadioButton.Location = New System.Drawing.Point(16, 22)
		Me._standardErrorRadioButton.Name = "_standardErrorRadioButton"
		Me._standardErrorRadioButton.Size = New System.Drawing.Size(128, 16)
		Me._standardErrorRadioButton.TabIndex = 3
		Me._standardErrorRadioButton.Text = "Standard error (SE)"
		'
		'_helpButton
		'
		Me._helpButton.Location = New System.Drawing.Point(8, 288)
		Me._helpButton.Name = "_helpButton"
		Me._helpButton.Size = New System.Drawing.Size(75, 23)
		Me._helpButton.TabIndex = 1
		Me._helpButton.Text = "&Help"
		'
		'PreferencesDialogBox
		'
		Me.AcceptButton = Me._okButton
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me._cancelButton
		Me.ClientSize = New System.Drawing.Size(586, 320)
		Me.Controls.Add(Me._helpButton)
		Me.Controls.Add(Me._tabControl)
		Me.Controls.Add(Me._cancelButton)
		Me.Controls.Add(Me._okButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "PreferencesDialogBox"
		Me.ShowInTaskbar = False
		Me.Text = "Preferences"
		Me._tabControl.ResumeLayout(False)
		Me._foldersTabPage.ResumeLayout(False)
		Me._foldersTabPage.PerformLayout()
		Me._exportTabPage.ResumeLayout(False)
		Me._exportGroupBox.ResumeLayout(False)
		Me._exportGroupBox.PerformLayout()
		Me._backupTabPage.ResumeLayout(False)
		Me._backupTabPage.PerformLayout()
		Me._fitTabPage.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me._parameterStatisticsGroupBox.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
