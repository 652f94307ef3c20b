''' <summary>
''' Shows a text read-only in a modal dialog. DoModal takes the owner's icon, sets the title and
''' text, centres on the owner and blocks until the dialog closes. The close button is centred when
''' the dialog opens and on every panel resize, and it ends the dialog with Cancel.
''' </summary>
Public Class TextBoxDialog
    Inherits Windows.Forms.CloseableBaseForm

    'Create and show a resizable modal dialog box with a text box
    Public Function DoModal(ByVal owner As System.Windows.Forms.Form, ByVal title As String, ByVal text As String) As DialogResult
        Me.Icon = owner.Icon
        Me.Text = title
        Me.StartPosition = FormStartPosition.CenterParent
        _textBox.Text = text
        _textBox.SelectionStart = text.Length
        _textBox.ReadOnly = True
        ' Read-only text boxes otherwise draw in the grey control colour; this keeps the normal
        ' window background.
        _textBox.BackColor = System.Drawing.SystemColors.Window
        _closeButton.Left = _buttonPanel.Width / 2 - _closeButton.Width / 2

        Return Me.ShowDialog(owner)
    End Function

    Private Sub _buttonPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _buttonPanel.Resize
        _closeButton.Left = _buttonPanel.Width / 2 - _closeButton.Width / 2
    End Sub

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
