' Uses a CloseableBaseForm as the owner window of a standard CommonDialog and registers that form
' with DialogBoxManager while the dialog runs. ShowCommonDialog builds the host form, disables the
' parent, shows the dialog modally over the host, then unregisters and closes the host and
' restores the parent's saved enabled state. OnCloseDialog ends the host with Abort. OnClosed
' again restores the parent and detaches the host from its owner.
Imports Solrato.Windows.Forms
Imports Solrato.ExceptionManagement

Public Class CloseableCommonDialog
    Inherits CloseableBaseForm
    Private _parent As System.Windows.Forms.Form
    Private _originalEnabledState As Boolean

    Public Shared Function ShowCommonDialog(ByVal parent As System.Windows.Forms.Form, ByVal dialog As System.Windows.Forms.CommonDialog) As System.Windows.Forms.DialogResult
        Dim res As System.Windows.Forms.DialogResult
        Dim dlg As New CloseableCommonDialog()
        dlg._parent = parent
        dlg._originalEnabledState = parent.Enabled
        dlg.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        dlg.Owner = parent
        DialogBoxManager.Instance.FormsCollection.Add(dlg)
        Try
            parent.Enabled = False
            ' If ShowDialog throws, res keeps its default value, DialogResult.None, and the error
            ' is reported over the parent instead.
            res = dialog.ShowDialog(dlg)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(parent, ex)
        Finally
            DialogBoxManager.Instance.FormsCollection.Remove(dlg)
            dlg.Close()
            ' Restores the state saved before disabling, so a parent that was already disabled
            ' stays disabled.
            parent.Enabled = dlg._originalEnabledState
        End Try
        Return res
    End Function


    Public Overrides Sub OnCloseDialog()
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        Try
            _parent.Enabled = _originalEnabledState
            If Not Owner Is Nothing Then
                ' Form.ActiveForm is Nothing when this application is not active, so the owner is
                ' only reactivated when focus is already in this application.
                If System.Windows.Forms.Form.ActiveForm IsNot Nothing Then
                    Owner.Activate()
                End If
                Owner.RemoveOwnedForm(Me)
                Owner = Nothing
            End If
            MyBase.OnClosed(e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_parent, ex)
        End Try
    End Sub
End Class
