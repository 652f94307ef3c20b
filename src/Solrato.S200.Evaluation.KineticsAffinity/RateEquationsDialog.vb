''' <summary>
''' Shows a block of text in a read-only modal window centred over a parent form. The close button
''' dismisses the window, and the help button opens the rate-equations help topic. Exceptions raised
''' by either button are shown through the exception manager instead of propagating.
''' </summary>
Friend Class RateEquationsDialog

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public Functions"

    Friend Sub DoModal(ByVal parent As System.Windows.Forms.Form, ByVal title As String, _
                       ByVal text As String)
        Me.Icon = parent.Icon
        Me.Text = title
        Me.StartPosition = FormStartPosition.CenterParent
        _textBox.Text = text
        ' Zeroing the selection puts the caret at the start, so the text is not shown highlighted
        ' when the dialog opens.
        _textBox.SelectionStart = 0
        _textBox.SelectionLength = 0
        _textBox.ReadOnly = True
        ' A read-only text box otherwise takes the grey control colour, so the background is
        ' forced back to white.
        _textBox.BackColor = System.Drawing.Color.White
        ShowDialog(parent)
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Setting DialogResult on a form shown with ShowDialog closes it and makes ShowDialog
            ' return Cancel.
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.RateEquations)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
