' Modal dialog for editing a fit description: DoModal seeds the text box, shows the dialog and
' copies the text back through name only when the OK handler trims, validates and accepts it.
Imports System.Windows.Forms
Imports System.Drawing
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared

Friend Class FitDescriptionDialog
	Inherits Solrato.Windows.Forms.CloseableBaseForm

	''' <summary>
	''' Length limit passed to Util.IsNameValid together with the _ENTRY_NAME label.
	''' </summary>
	Private Const _MAX_NAME_LENGTH As Int32 = 30
	Private Const _ENTRY_NAME As String = "Model description"

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Puts up the dialog and gets the result.
	''' </summary>
	''' <returns>Cancel if the user cancels the dialog or OK otherwise.</returns>
	Friend Function DoModal(ByVal parent As Form, ByRef name As String) As DialogResult
		Text = "Fit Description"
		Icon = parent.Icon
		StartPosition = FormStartPosition.CenterParent

		_descriptionTextBox.Text = name
		' Preselecting the current text lets typing replace it outright.
		_descriptionTextBox.SelectAll()

		If ShowDialog(parent) = DialogResult.OK Then
			' Only an OK result overwrites name; any other result leaves the caller's value
			' untouched.
			name = _descriptionTextBox.Text
			Return DialogResult.OK
		Else
			Return DialogResult.Cancel
		End If
	End Function

	Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _helpButton.Click
	End Sub

	Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
		Try
			' The trimmed text is written back so the value validated is the value returned.
			_descriptionTextBox.Text = _descriptionTextBox.Text.Trim()
			If Not Util.IsNameValid(_ENTRY_NAME, _descriptionTextBox.Text, _MAX_NAME_LENGTH) Then
				' Invalid input keeps the dialog open with the text selected for correction.
				_descriptionTextBox.SelectAll()
				_descriptionTextBox.Focus()
				Return
			End If

			' Setting DialogResult closes the dialog, making ShowDialog in DoModal return OK.
			DialogResult = DialogResult.OK
		Catch ex As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
		Try
			DialogResult = DialogResult.Cancel
		Catch ex As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

End Class
