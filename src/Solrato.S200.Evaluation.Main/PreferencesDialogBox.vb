' Shows a modal preferences dialog. It loads evaluation settings from S200EvalSettings into its
' controls, checks the user's entries when OK is pressed, and writes them back only after the
' dialog closes with OK. DoModal is the entry point: it runs InitializeDialog, shows the form, and
' calls SaveChanges on OK. The folders, backup and export tabs are filled only when the GxP
' package is installed and the user has exactly the expert access level; otherwise those pages are
' removed. The checkbox handlers enable or disable dependent controls, and InitializeDialog calls
' them directly so the loaded values and enabled states agree.
Imports System.IO
Imports Solrato.Framework
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.[Shared]
Imports Solrato.S200.SharedModules

Partial Friend Class PreferencesDialogBox

	''' <summary>
	''' Private, so instances come only from DoModal, which pairs construction with initialization
	''' and saving.
	''' </summary>
	Private Sub New()
		InitializeComponent()
	End Sub

#Region "Public shared methods"

	''' <summary>
	''' Shows the dialog over parent, borrowing its icon, and returns the final DialogResult. The OK
	''' button sets OK only after Verify passes, so settings are stored only for entries that passed
	''' or that the user chose to accept.
	''' </summary>
	Public Shared Function DoModal(parent As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
		Using dialogBox As New PreferencesDialogBox
		' Must run before ShowDialog so the controls hold the stored values and the unused tab
		' pages are gone before the form appears.
		dialogBox.InitializeDialog()
		dialogBox.Icon = parent.Icon
		dialogBox.StartPosition = FormStartPosition.CenterParent
		dialogBox.ShowDialog(parent)
		If dialogBox.DialogResult = DialogResult.OK Then
			' The controls are still readable here because the form is not disposed until the
			' Using block ends.
			dialogBox.SaveChanges()
		End If
		Return dialogBox.DialogResult
		End Using
	End Function

#End Region

#Region "Private methods"

	''' <summary>
	''' The folders, backup and export blocks use the same condition. When it fails, the matching
	''' tab page is removed and its controls are never loaded.
	''' </summary>
	Private Sub InitializeDialog()

		If S200EvalSettings.GxpPackageInstalled And CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.SolratoExpert) Then
			Me._forceEvaluationFilesDirCheckBox.Checked = S200EvalSettings.ForceEvaluationFilesToDirectory
			' Setting Checked raises CheckStateChanged only when the value actually changes, so
			' the handler is called directly to sync enabled state even if the stored value
			' matches the designer default.
			Me._forceEvaluationFilesDirCheckBox_CheckStateChanged(Nothing, Nothing)
			Me._evaluationFilesFolderTextBox.Text = S200EvalSettings.ForcedEvaluationFilesDirectory
			Me._forceEvaluationMethodsDirCheckBox.Checked = S200EvalSettings.ForceEvaluationMethodsToDirectory
			Me._forceEvaluationMethodsDirCheckBox_CheckStateChanged(Nothing, Nothing)
			Me._evaluationMethodsFolderTextBox.Text = S200EvalSettings.ForcedEvaluationMethodsDirectory
			Me._publishedProceduresFolderTextBox.Text = S200EvalSettings.PublishedProceduresDirectory
			' Inside this branch GxpPackageInstalled is already true, so these three controls
			' become visible.
			Me._publishedProceduresFolderLabel.Visible = S200EvalSettings.GxpPackageInstalled
			Me._publishedProceduresFolderTextBox.Visible = S200EvalSettings.GxpPackageInstalled
			Me._browse4PublishedProceduresFolderButton.Visible = S200EvalSettings.GxpPackageInstalled
		Else
			Me._tabControl.TabPages.Remove(Me._foldersTabPage)
		End If

		If S200EvalSettings.GxpPackageInstalled And CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.SolratoExpert) Then
			Me._backupCheckBox.Checked = S200EvalSettings.EvaluationFileBackupEnabled
			Me._backupCheckBox_CheckedChanged(Nothing, Nothing)
			Me._backupFolderTextBox.Text = S200EvalSettings.EvaluationFileBackupDirectory
		Else
			Me._tabControl.TabPages.Remove(Me._backupTabPage)
		End If

		If S200EvalSettings.GxpPackageInstalled And CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.SolratoExpert) Then
			Me._enableExportCheckBox.Checked = S200EvalSettings.ExportEnabled
			Me._startProgramOnExportCheckBox.Checked = S200EvalSettings.StartExportProgramOnDataExport
			Me._exportProgramTextBox.Text = S200EvalSettings.ExportProgram
			' The export handler sets the start-program checkbox's Enabled and then calls the
			' start-program handler itself, because that handler depends on both Checked and
			' Enabled of that checkbox.
			Me._enableExportCheckBox_CheckStateChanged(Nothing, Nothing)
			Me._startProgramOnExportCheckBox_CheckStateChanged(Nothing, Nothing)
			' The items are the Util.Export values themselves, so SaveChanges can cast
			' SelectedItem straight back.
			Me._exportFormatComboBox.Items.Clear()
			Me._exportFormatComboBox.Items.Add(Util.Export.Excel)
			Me._exportFormatComboBox.Items.Add(Util.Export.XML)
			' Any exception from this assignment falls back to index 0, which is Excel given the
			' order added above.
			Try
				Me._exportFormatComboBox.SelectedItem = S200EvalSettings.ExportFormat
			Catch ex As Exception
				Me._exportFormatComboBox.SelectedIndex = 0
			End Try
		Else
			Me._tabControl.TabPages.Remove(Me._exportTabPage)
		End If

		' Only the radio button that matches the stored statistic is checked; for any other value
		' both keep their designer state.
		If S200EvalSettings.FitStatistics = FitStatistics.StandardError Then
			Me._standardErrorRadioButton.Checked = True
		End If
		If S200EvalSettings.FitStatistics = FitStatistics.TValue Then
			Me._TValueRadioButton.Checked = True
		End If
		Me._qcCheckBox.Checked = S200EvalSettings.ShowQualityControl
	End Sub

	''' <summary>
	''' Copies control values back into S200EvalSettings. Unlike InitializeDialog, the GxP block
	''' here tests only the package flag and not the access level.
	''' </summary>
	Private Sub SaveChanges()

		If S200EvalSettings.GxpPackageInstalled Then

			S200EvalSettings.ForceEvaluationFilesToDirectory = Me._forceEvaluationFilesDirCheckBox.Checked
			S200EvalSettings.ForcedEvaluationFilesDirectory = Me._evaluationFilesFolderTextBox.Text
			S200EvalSettings.ForceEvaluationMethodsToDirectory = Me._forceEvaluationMethodsDirCheckBox.Checked
			S200EvalSettings.ForcedEvaluationMethodsDirectory = Me._evaluationMethodsFolderTextBox.Text
			S200EvalSettings.PublishedProceduresDirectory = Me._publishedProceduresFolderTextBox.Text

			S200EvalSettings.EvaluationFileBackupEnabled = Me._backupCheckBox.Checked
			S200EvalSettings.EvaluationFileBackupDirectory = Me._backupFolderTextBox.Text

			S200EvalSettings.ExportEnabled = Me._enableExportCheckBox.Checked
			' If the cast fails, XML is stored as the export format.
			Try
				S200EvalSettings.ExportFormat = CType(
					Me._exportFormatComboBox.SelectedItem, Util.Export)
			Catch ex As Exception
				S200EvalSettings.ExportFormat = Util.Export.XML
			End Try
			S200EvalSettings.StartExportProgramOnDataExport = Me._startProgramOnExportCheckBox.Checked
			S200EvalSettings.ExportProgram = Me._exportProgramTextBox.Text

		End If
		' If neither radio button is checked, FitStatistics keeps its previous stored value.
		If Me._standardErrorRadioButton.Checked Then
			S200EvalSettings.FitStatistics = FitStatistics.StandardError
		End If
		If Me._TValueRadioButton.Checked Then
			S200EvalSettings.FitStatistics = FitStatistics.TValue
		End If
		S200EvalSettings.ShowQualityControl = Me._qcCheckBox.Checked
	End Sub

	''' <summary>
	''' Opens a folder browser preset to path. On OK it writes the selection back through the ByRef
	''' path and returns OK; otherwise path is unchanged and Cancel is returned, so callers update
	''' their text box only on OK.
	''' </summary>
	Private Function BrowseForFolder(description As String, ByRef path As String) As DialogResult
		Dim folderBrowser As New FolderBrowserDialog()
		Using folderBrowser
		folderBrowser.Description = description
		folderBrowser.SelectedPath = path
		If folderBrowser.ShowDialog(Me) = DialogResult.OK Then
			path = folderBrowser.SelectedPath
			Return DialogResult.OK
		End If
		folderBrowser = Nothing
		Return DialogResult.Cancel
		End Using
	End Function

	''' <summary>
	''' Runs the checks in order and stops at the first failure. It selects the failing entry's tab,
	''' focuses its text box and selects the text so the user can correct it. Because
	''' VerifyDirectory takes its path ByRef and the text boxes' Text properties are passed, VB
	''' copies the value back into the text box when the call returns.
	''' </summary>
	Private Function Verify() As Boolean
		If S200EvalSettings.GxpPackageInstalled AndAlso _forceEvaluationFilesDirCheckBox.Checked AndAlso
			Not VerifyDirectory(_evaluationFilesFolderTextBox.Text, "Evaluation Files directory") Then
			_tabControl.SelectedTab = _foldersTabPage
			_evaluationFilesFolderTextBox.Focus()
			_evaluationFilesFolderTextBox.SelectAll()
			Return False
		End If
		If S200EvalSettings.GxpPackageInstalled AndAlso _forceEvaluationMethodsDirCheckBox.Checked AndAlso
			Not VerifyDirectory(_evaluationMethodsFolderTextBox.Text, "Evaluation Methods directory") Then
			_tabControl.SelectedTab = _foldersTabPage
			_evaluationMethodsFolderTextBox.Focus()
			_evaluationMethodsFolderTextBox.SelectAll()
			Return False
		End If

		' The published procedures folder is validated whenever the GxP package is installed
		' and the user has exactly the expert access level, with no checkbox to turn it off.
		If S200EvalSettings.GxpPackageInstalled And CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.SolratoExpert) AndAlso Not VerifyDirectory(_publishedProceduresFolderTextBox.Text, "Published Procedures directory") Then
			_tabControl.SelectedTab = _foldersTabPage
			_publishedProceduresFolderTextBox.Focus()
			_publishedProceduresFolderTextBox.SelectAll()
			Return False
		End If
		If S200EvalSettings.GxpPackageInstalled And CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.SolratoExpert) AndAlso _backupCheckBox.Checked AndAlso
			Not VerifyDirectory(_backupFolderTextBox.Text, "Evaluation Files Backup directory",
				255 - "\ABCDEFG_b1234.blr".Length) Then
			_tabControl.SelectedTab = _backupTabPage
			_backupFolderTextBox.Focus()
			_backupFolderTextBox.SelectAll()
			Return False
		End If
		' The export program is checked only when both the export and the start-program checkboxes
		' are ticked.
		If S200EvalSettings.GxpPackageInstalled AndAlso _enableExportCheckBox.Checked And _startProgramOnExportCheckBox.Checked AndAlso
			Not VerifyFile(_exportProgramTextBox.Text, "Export Program") Then
			_tabControl.SelectedTab = _exportTabPage
			_exportProgramTextBox.Focus()
			_exportProgramTextBox.SelectAll()
			Return False
		End If
		Return True
	End Function

	''' <summary>
	''' Checks run in this order: blank input, forbidden characters, normalization with
	''' Path.GetFullPath, an existence prompt the user may override, then length. For example, a
	''' relative entry "backup" becomes an absolute path under the current directory and is written
	''' back to the caller. Any exception, such as GetFullPath rejecting a malformed path, shows a
	''' generic message and returns False.
	''' </summary>
	Private Function VerifyDirectory(ByRef directoryPath As String, entryName As String, Optional maxPathLength As Integer = 255) As Boolean
		' Backslash and colon are not in the list, so drive paths such as C:\Data pass this test.
		Dim invalidCharacters As String = "/*?""<>|"

		Try
			If directoryPath.Trim().Length = 0 Then
				Util.EvalMessageBox("A folder name is required.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Return False
			End If
			If directoryPath.IndexOfAny(invalidCharacters.ToCharArray) <> -1 Then
				Util.EvalMessageBox("A path cannot contain any of the following characters:" + vbCrLf + invalidCharacters, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Return False
			End If
			directoryPath = Path.GetFullPath(directoryPath)
			If Not Directory.Exists(directoryPath) Then
				If Util.EvalMessageBox("The folder '" & entryName & "' does not exist. Do you want to continue anyway?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
					Return False
				End If
			End If
			' Length is measured on the full path after the existence prompt. A missing
			' 240-character backup folder first asks whether to continue, then still fails against
			' the 237 limit.
			If (directoryPath.Length > maxPathLength) Then
				Util.EvalMessageBox("Folder name is to long, the folder name cannot exceed " & maxPathLength.ToString() & " characters.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Return False
			End If
		Catch ex As Exception
			Util.EvalMessageBox("The path isn't valid. Verify that the path exists and that you have permission to access this directory.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Return False
		End Try
		Return True
	End Function

	''' <summary>
	''' The name is passed by value and there is no local Try, so an exception from GetFullPath
	''' reaches the handler in _okButton_Click.
	''' </summary>
	Private Function VerifyFile(fileName As String, entryName As String) As Boolean
		If fileName.Trim().Length = 0 Then
			Util.EvalMessageBox("A file name is needed.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Return False
		ElseIf Not File.Exists(Path.GetFullPath(fileName)) Then
			If Util.EvalMessageBox("The file '" + entryName + "' does not exist. Do you want to continue anyway?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
				Return False
			End If
		End If
		Return True
	End Function

#End Region

#Region "Event handlers"

	''' <summary>
	''' Setting DialogResult on a modal form closes it; DoModal then sees Cancel and skips
	''' SaveChanges.
	''' </summary>
	Private Sub _cancelButton_Click(sender As Object, e As EventArgs) Handles _cancelButton.Click
		Try
			Me.DialogResult = DialogResult.Cancel
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' When validation fails, DialogResult is left unset, so the dialog stays open for corrections.
	''' </summary>
	Private Sub _okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
		Try
			If Not Verify() Then
				Return
			End If
			Me.DialogResult = DialogResult.OK
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	Private Sub _helpButton_Click(sender As Object, e As EventArgs) Handles _helpButton.Click
		Try
			Util.ShowHelpTopic(Me, Util.HelpTopic.Preferences)
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' The folder label, text box and browse button are usable only while forcing is ticked.
	''' InitializeDialog also calls this with Nothing arguments, which are ignored.
	''' </summary>
	Private Sub _forceEvaluationFilesDirCheckBox_CheckStateChanged(sender As Object, e As EventArgs) Handles _forceEvaluationFilesDirCheckBox.CheckStateChanged
		Try
			Me._evaluationFilesFolderLabel.Enabled = _forceEvaluationFilesDirCheckBox.Checked
			Me._evaluationFilesFolderTextBox.Enabled = _forceEvaluationFilesDirCheckBox.Checked
			Me._browse4EvaluationFilesFolderButton.Enabled = _forceEvaluationFilesDirCheckBox.Checked
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Same pattern as the evaluation files checkbox, applied to the methods folder controls.
	''' </summary>
	Private Sub _forceEvaluationMethodsDirCheckBox_CheckStateChanged(sender As Object, e As EventArgs) Handles _forceEvaluationMethodsDirCheckBox.CheckStateChanged
		Try
			Me._evaluationMethodsFolderLabel.Enabled = _forceEvaluationMethodsDirCheckBox.Checked
			Me._evaluationMethodsFolderTextBox.Enabled = _forceEvaluationMethodsDirCheckBox.Checked
			Me._browse4EvaluationMethodsFolderButton.Enabled = _forceEvaluationMethodsDirCheckBox.Checked
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Starts the browser at the current text and replaces it only when the user confirms a folder.
	''' </summary>
	Private Sub _browse4EvaluationFilesFolderButton_Click(sender As Object, e As EventArgs) Handles _browse4EvaluationFilesFolderButton.Click
		Try
			Dim path As String = Me._evaluationFilesFolderTextBox.Text
			If BrowseForFolder("Select the folder where the evaluation files should be stored", path) = DialogResult.OK Then
				Me._evaluationFilesFolderTextBox.Text = path
			End If
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	Private Sub _browse4EvaluationMethodsFolderButton_Click(sender As Object, e As EventArgs) Handles _browse4EvaluationMethodsFolderButton.Click
		Try
			Dim path As String = Me._evaluationMethodsFolderTextBox.Text
			If BrowseForFolder("Select the folder where the evaluation methods should be stored", path) = DialogResult.OK Then
				Me._evaluationMethodsFolderTextBox.Text = path
			End If
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub


	''' <summary>
	''' Like the other browse handlers; this button is visible only in the expert GxP branch of
	''' InitializeDialog.
	''' </summary>
	Private Sub _browse4PublishedProceduresFolderButton_Click(sender As Object, e As EventArgs) Handles _browse4PublishedProceduresFolderButton.Click
		Try
			Dim path As String = Me._publishedProceduresFolderTextBox.Text
			If BrowseForFolder("Select the folder where the published procedures should be stored", path) = DialogResult.OK Then
				Me._publishedProceduresFolderTextBox.Text = path
			End If
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	Private Sub _browse4BackupFolderButton_Click(sender As Object, e As EventArgs) Handles _browse4BackupFolderButton.Click
		Try
			Dim path As String = Me._backupFolderTextBox.Text
			If BrowseForFolder("Select Backup Folder", path) = DialogResult.OK Then
				Me._backupFolderTextBox.Text = path
			End If
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Backup folder controls follow the backup checkbox; also called directly by InitializeDialog
	''' after loading.
	''' </summary>
	Private Sub _backupCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _backupCheckBox.CheckedChanged
		Try
			Me._backupFolderLabel.Enabled = Me._backupCheckBox.Checked
			Me._backupFolderTextBox.Enabled = Me._backupCheckBox.Checked
			Me._browse4BackupFolderButton.Enabled = Me._backupCheckBox.Checked
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Export enables the start-program checkbox and the format combo. The start-program handler is
	''' called next so the program path controls grey out as soon as export is turned off.
	''' </summary>
	Private Sub _enableExportCheckBox_CheckStateChanged(sender As Object, e As EventArgs) Handles _enableExportCheckBox.CheckStateChanged
		Try
			Me._startProgramOnExportCheckBox.Enabled = Me._enableExportCheckBox.Checked
			Me._startProgramOnExportCheckBox_CheckStateChanged(Nothing, Nothing)

			Me._exportFormatLabel.Enabled = Me._enableExportCheckBox.Checked
			Me._exportFormatComboBox.Enabled = Me._enableExportCheckBox.Checked
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' The program controls are enabled only when the start checkbox is both checked and enabled. A
	''' ticked box therefore stays inert while export is off.
	''' </summary>
	Private Sub _startProgramOnExportCheckBox_CheckStateChanged(sender As Object, e As EventArgs) Handles _startProgramOnExportCheckBox.CheckStateChanged
		Try
			Me._exportProgramLabel.Enabled = Me._startProgramOnExportCheckBox.Checked And Me._startProgramOnExportCheckBox.Enabled
			Me._exportProgramTextBox.Enabled = Me._startProgramOnExportCheckBox.Checked And Me._startProgramOnExportCheckBox.Enabled
			Me._browseForExportProgramButton.Enabled = Me._startProgramOnExportCheckBox.Checked And Me._startProgramOnExportCheckBox.Enabled
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Limits the picker to .exe and .com files, requires the file and path to exist, and starts at
	''' the current text box contents. The chosen full file name replaces the text only on OK.
	''' </summary>
	Private Sub _browseForExportProgramButton_Click(sender As Object, e As EventArgs) Handles _browseForExportProgramButton.Click
		Try
			Using openFileDialog As New OpenFileDialog()
			openFileDialog.CheckFileExists = True
			openFileDialog.CheckPathExists = True
			openFileDialog.InitialDirectory = Me._exportProgramTextBox.Text
			openFileDialog.Multiselect = False
			openFileDialog.Filter = "Executable Files (*.exe,*.com)|*.exe;*.com"
			If openFileDialog.ShowDialog() = DialogResult.OK Then
				Me._exportProgramTextBox.Text = openFileDialog.FileName
			End If
			End Using
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

#End Region


End Class
