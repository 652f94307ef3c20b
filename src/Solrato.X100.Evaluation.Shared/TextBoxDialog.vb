' Shows a block of text in a read-only modal dialog with one close button, which is kept
' horizontally centred in its panel.
Imports System.Windows.Forms

Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms

Public Class TextBoxDialog
	Inherits CloseableBaseForm

    Public Function DoModal(ByVal owner As Form, ByVal title As String, _
                    ByVal text As String) As System.Windows.Forms.DialogResult
        Me.Icon = owner.Icon
        Me.Text = title
        Me.StartPosition = FormStartPosition.CenterParent

        _textBox.Text = text
        _textBox.SelectionLength = 0
        ' The read-only box is given the normal window background so it does not look disabled.
        _textBox.ReadOnly = True
        _textBox.BackColor = System.Drawing.SystemColors.Window
        ' Centring example: a 300-wide panel and a 75-wide button give 150 − 37.5 = 112.5, which
        ' is converted to an Integer for Left.
        _closeButton.Left = (Me._buttonPanel.Width / 2.0) - (Me._closeButton.Width / 2.0)

        Return Me.ShowDialog(owner)
    End Function

    Private Sub _buttonPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _buttonPanel.Resize
        Try
            ' Recomputed on every panel resize so the button stays centred.
            _closeButton.Left = (Me._buttonPanel.Width / 2.0) - (Me._closeButton.Width / 2.0)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        ' Setting DialogResult closes the modal form, and DoModal then returns Cancel.
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
