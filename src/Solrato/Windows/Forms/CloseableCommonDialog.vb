Imports Solrato.ExceptionManagement

Namespace Windows.Forms
''' <summary>
''' This is a supporting class for closing and showing common dialogs.
''' If using the <c>CommonDialog.ShowDialog()</c><c>CloseableCommonDialog</c> 
''' gets created.
''' </summary>
''' <remarks></remarks>
Public Class CloseableCommonDialog
	Inherits CloseableBaseForm


	''' <summary>
	''' Overrides <c>OnCloseDialog()</c> method specifically for the 
	''' <c>CloseableCommonDialogs</c>.
	''' </summary>
    ''' <remarks></remarks>
    Public  Overrides Overloads Sub OnCloseDialog()

        Me.DialogResult = DialogResult.Abort

        Me.Close()

	End Sub

	''' <summary>
	''' Calls the ShowDialog method for the CommonDialog passed as a parameter.
	''' Uses this.ShowDialog(IWin32 owner) and passes <c>CloseableCommonDialog</c>
	''' instance as owner.
	''' </summary>
    ''' <remarks></remarks>
    Public  Shared Function ShowCommonDialog(ByVal parent As Form, ByVal dialog As CommonDialog) As DialogResult

		' A CloseableBaseForm acts as the common dialog's owner, so CloseAllDialogBoxes can find
		' and close it through the forms collection.
		Dim closeableCommonDialog As New CloseableCommonDialog
		' A null parent throws here, before anything is registered. The parent's previous Enabled
		' value is restored in Finally rather than forced to True.
		Dim parentFormEnabled As Boolean = parent.Enabled

		closeableCommonDialog.StartPosition = FormStartPosition.CenterParent
		closeableCommonDialog.Owner = parent
		closeableCommonDialog.Icon = parent.Icon

		DialogBoxManager.Instance.FormsCollection.Add(closeableCommonDialog)

		Try
			' Disabling the parent blocks input to it while the common dialog is open.
			parent.Enabled = False

			Dim dr As DialogResult = dialog.ShowDialog(closeableCommonDialog)

            parent.RemoveOwnedForm(closeableCommonDialog)
            closeableCommonDialog.Owner = Nothing

            Return dr

        Catch ex As Exception
            ' The exception is shown, not rethrown. The function then returns DialogResult.None,
            ' the default value.
            ExceptionManager.Instance.ShowDialog(parent, ex)
        Finally
            DialogBoxManager.Instance.FormsCollection.Remove(closeableCommonDialog)
            ' Closing runs OnClosed, whose second Remove does nothing.
            closeableCommonDialog.Close()
            parent.Enabled = parentFormEnabled
        End Try

	End Function

End Class
End Namespace
