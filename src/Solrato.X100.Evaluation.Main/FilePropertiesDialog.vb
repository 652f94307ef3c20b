' Shows the properties of an evaluation file in a modal dialog and lets the user edit its notebook
' text. DoModal fills the dialog from an EvaluationManager before showing it: one read-only
' rich-text tab per result file, the evaluation file's own RTF properties, and the notebook text.
' After the dialog closes, only an OK result writes the notebook back to the manager. The button
' handlers just set DialogResult, which ends ShowDialog. The help handlers send the
' file-properties topic to the main form's help navigator.
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.ExceptionManagement

Friend Class FilePropertiesDialog

	#Region "Constructors"
		Private Sub New() 
			MyBase.New() 
			
			' This call is required by the Windows Form Designer.
			InitializeComponent()
			
			' Add any initialization after the InitializeComponent() call.  
		End Sub
	#End Region ' "Constructors"

	#Region "construction and destruction"
	Friend Shared Function DoModal(ByVal parent As Form, ByVal evaluationManager As EvaluationManager) As DialogResult

		Debug.Assert(Not parent Is Nothing)
		Debug.Assert(Not evaluationManager Is Nothing)
		Dim result As DialogResult
		Dim newDialog As New FilePropertiesDialog

		' Adds one tab for each RTF string the manager returns, before the dialog is shown.
		newDialog.CreateResultFilePropertiesTabs(evaluationManager.GetResultFileProperties)
		newDialog._evaluationFilePropertiesRTFTextBox.Rtf = evaluationManager.GetEvaluationFileProperties
		newDialog._notebookTextBox.Text = evaluationManager.EvaluationFileNotebook

		newDialog.Icon = parent.Icon
		newDialog.StartPosition = FormStartPosition.CenterParent
		newDialog.Text = "Properties"
		Dim dialogResult_ As DialogResult = newDialog.ShowDialog(parent)
		If dialogResult_ = DialogResult.OK Then
			' Only OK writes the notebook back, so Cancel or closing the window discards any
			' edits.
			evaluationManager.EvaluationFileNotebook = newDialog._notebookTextBox.Text
		End If
		result = newDialog.DialogResult
		' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
		' after its result and text have been read.
		newDialog.Dispose()

		Return result
	End Function
	#End Region ' "construction and destruction"

	#Region "private methods"
	Private Sub CreateResultFilePropertiesTabs(ByVal propertiesAsRTF As System.Collections.Specialized.StringCollection)
		' Layout stays suspended while the pages are added and resumes once after the loop.
		_tabControl.SuspendLayout()

		Dim tabPage As TabPage
		Dim resultPropertiesRichTextBox As RichTextBox
		Dim i As Integer
		' The counter runs from 1 to give tab captions, and i - 1 indexes the zero-based
		' collection. Three strings give "Result 1" to "Result 3", one string gives "Result", and
		' an empty collection adds no tabs.
		For i = 1 To propertiesAsRTF.Count
			resultPropertiesRichTextBox = New RichTextBox
			resultPropertiesRichTextBox.Dock = DockStyle.Fill
			resultPropertiesRichTextBox.Rtf = propertiesAsRTF.Item(i - 1)
			resultPropertiesRichTextBox.ReadOnly = True

			tabPage = New TabPage
			tabPage.Controls.Add(resultPropertiesRichTextBox)

			If propertiesAsRTF.Count = 1 Then
				tabPage.Text = "Result"
			Else
				tabPage.Text = "Result " + CType(i, String)
			End If
			_tabControl.TabPages.Add(tabPage)
		Next

		_tabControl.ResumeLayout()
	End Sub
	#End Region ' "private methods"

	#Region "eventHandlers"
	''' <summary>
	''' Wired to _cancelButton despite its name. Setting DialogResult closes the modal dialog, so
	''' DoModal skips the notebook write-back.
	''' </summary>
	Private Sub _closeButton_Click(ByVal sender As Object, _
		ByVal e As System.EventArgs) Handles _cancelButton.Click
		Try
			DialogResult = DialogResult.Cancel
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub
	Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click

		Try
			DialogResult = DialogResult.OK
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub
	Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
		Try
			' Help button request: the topic key is "Main_" plus the enum member name, with an
			' empty second argument and a final True, unlike the Activated call.
			X100EvalGlobal.MainForm.ShowHelpNavigator(Me, "Main_" & Util.HelpTopic.FileProperties.ToString, "", False, True)
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Each time the dialog is activated, the help navigator is pointed at this dialog's topic.
	''' </summary>
	Private Sub FilePropertiesDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		Try
			X100EvalGlobal.MainForm.ShowHelpNavigator(Me, "Main_" & Util.HelpTopic.FileProperties.ToString, "Main_" & Util.HelpTopic.FileProperties.ToString, False, False)
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	#End Region ' "eventHandlers"

End Class
