' Keeps the response and drift text boxes of the model editing dialog in step with the check boxes
' that switch them on. Ticking a box enables its text box only as far as the box itself is
' enabled. Unticking clears the text box and disables it. Any exception is shown through the
' shared exception dialog rather than leaving the event handler.
Partial Friend Class ModelEditingDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region " Refractive Index Controls "

    Private Sub _refractiveIndex1CheckBox_CheckedChanged( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles _refractiveIndex1CheckBox.CheckedChanged
        Try
            If _refractiveIndex1CheckBox.Checked Then
                ' Copying the check box's own Enabled state means a ticked but disabled check box
                ' still leaves its text box locked.
                _response1TextBox.Enabled = _refractiveIndex1CheckBox.Enabled
            Else
                ' The text is cleared before the box is disabled, so an unticked option keeps no
                ' value in a greyed-out box.
                _response1TextBox.Text = ""
                _response1TextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _refractiveIndex2CheckBox_CheckedChanged( _
     ByVal sender As Object, _
     ByVal e As System.EventArgs) _
     Handles _refractiveIndex2CheckBox.CheckedChanged
        Try
            If _refractiveIndex2CheckBox.Checked Then
                _response2TextBox.Enabled = _refractiveIndex2CheckBox.Enabled
            Else
                _response2TextBox.Text = ""
                _response2TextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region " Drift Controls "

    Private Sub _driftCheckBox_CheckedChanged( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles _driftCheckBox.CheckedChanged
        Try
            If _driftCheckBox.Checked Then
                _driftTextBox.Enabled = _driftCheckBox.Enabled
            Else
                _driftTextBox.Text = ""
                _driftTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
