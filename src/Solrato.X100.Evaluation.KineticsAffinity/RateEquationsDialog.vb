' Shows the given text in a read-only dialog centred on its parent, with Close and Help buttons
' tied to the rate-equations help topic.
Partial Friend Class RateEquationsDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Friend Overloads Sub DoModal(ByVal parent As Form, ByVal title As String, ByVal text As String)
        Me.Icon = parent.Icon
        Me.Text = title
        Me.StartPosition = FormStartPosition.CenterParent
        _textBox.Text = text
        ' Puts the caret at the start with nothing selected.
        _textBox.SelectionStart = 0
        _textBox.SelectionLength = 0
        _textBox.ReadOnly = True
        ' A read-only text box otherwise takes the grey control colour; white keeps it looking
        ' like ordinary text.
        _textBox.BackColor = Color.White
        KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.RateEquations, False)
        ' ShowDialog blocks, so DoModal returns only after the user closes the dialog.
        Me.ShowDialog(parent)
    End Sub

    Private Sub _closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' On a modal form, setting DialogResult closes it and makes ShowDialog return Cancel.
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.RateEquations, True)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
