''' <summary>
''' Shows the error text for one named custom report point in a modal box centred on its parent.
''' Close sets a Cancel result, which ends ShowDialog, and resizing the button panel keeps the
''' button horizontally centred.
''' </summary>
Friend Class CustomRptErrorDialog

	Friend Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Friend Sub DoModal(ByVal parent As Form, ByVal rptName As String, ByVal errorMessage As String)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Icon = parent.Icon
		Me.Text = "Custom Report Point [" & rptName & "]"
		Me._textBox.Text = errorMessage
		' A zero start and zero length leave no text selected and put the caret at the beginning.
		Me._textBox.SelectionStart = 0
		Me._textBox.SelectionLength = 0
		Me.ShowDialog(parent)
	End Sub

	Private Sub _closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _closeButton.Click
		Try
			Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Catch x As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, x)
		End Try
	End Sub

	Private Sub _buttonPanel_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles _buttonPanel.Resize
		Try
			' For example, a 300-pixel panel and an 80-pixel button give Left = 150 - 40 = 110.
			Me._closeButton.Left = CInt(Me._buttonPanel.Width / 2 - Me._closeButton.Width / 2)
		Catch x As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, x)
		End Try
	End Sub
End Class
