' Lets the user choose between standard error and t-value fit statistics, stored in
' X100EvalSettings.FitStatistics. DoModal checks the radio button that matches the current
' setting, shows the dialog, and copies the selection back to the settings only when the result is
' OK. The Using block disposes the dialog even though it returns from inside the block. The OK and
' Cancel handlers only set DialogResult, and the help handlers route the Preferences topic to the
' main form's help navigator.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.EvaluationManagement

Public Class PreferencesDialog

	#Region "Constructors"
	Public Sub New() 
		MyBase.New() 
		
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		
		' Add any initialization after the InitializeComponent() call.  
	End Sub
	#End Region ' "Constructors"

	#Region "public methods"
	Public Shared Function DoModal(ByVal parent As Form) As DialogResult

		Debug.Assert(Not parent Is Nothing)
		' Using disposes the dialog after the Return below has captured the result.
		Using newDialog As New PreferencesDialog

		newDialog.InitializeDialog()
		newDialog.Icon = parent.Icon
		newDialog.StartPosition = FormStartPosition.CenterParent

		Dim result As DialogResult = newDialog.ShowDialog(parent)
		If result.Equals(DialogResult.OK) Then
			' Settings change only on OK, and a cancelled dialog leaves them untouched.
			newDialog.SaveChanges()
		End If
		Return result
		End Using
	End Function
	#End Region ' "public methods"

	#Region "private methods"
	Private Sub InitializeDialog()
		' If the stored value is neither option, no radio button is checked. SaveChanges then
		' keeps the old value unless the user picks one.
		If X100EvalSettings.FitStatistics = Solrato.X100.Evaluation.EvaluationManagement.FitStatistics.StandardError Then
			_standardErrorRadioButton.Checked = True
		End If

		If X100EvalSettings.FitStatistics = Solrato.X100.Evaluation.EvaluationManagement.FitStatistics.TValue Then
			_TValueRadioButton.Checked = True
		End If
	End Sub
	Private Sub SaveChanges()
		' Each option is tested separately, so if neither button is checked no assignment happens.
		If _standardErrorRadioButton.Checked Then
			X100EvalSettings.FitStatistics = Solrato.X100.Evaluation.EvaluationManagement.FitStatistics.StandardError
		End If

		If _TValueRadioButton.Checked Then
			X100EvalSettings.FitStatistics = Solrato.X100.Evaluation.EvaluationManagement.FitStatistics.TValue
		End If
	End Sub
	#End Region ' "private methods"

	#Region "event handlers"
	Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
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
			' The topic key is "Main_" plus the Preferences enum name, passed with the same flags
			' as in the file-properties dialog.
			X100EvalGlobal.MainForm.ShowHelpNavigator(Me, "Main_" & Util.HelpTopic.Preferences.ToString, "", False, True)
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Refreshes the help navigator to this dialog's topic each time the dialog is activated.
	''' </summary>
	Private Sub PreferencesDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		Try
			X100EvalGlobal.MainForm.ShowHelpNavigator(Me, "Main_" & Util.HelpTopic.Preferences.ToString, "Main_" & Util.HelpTopic.Preferences.ToString, False, False)
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	#End Region ' "event handlers"

End Class
