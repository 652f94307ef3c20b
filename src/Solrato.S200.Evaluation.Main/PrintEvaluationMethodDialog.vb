''' <summary>
''' Runs a modal printer-choice dialog. DoModal centres the form over its owner, takes the owner's
''' icon, initialises the embedded printer selection control and shows the form. Only when it closes
''' with OK does it copy the chosen printer into the ByRef argument; otherwise the caller's value is
''' left as it was. The OK handler sets DialogResult, which closes the modal form, only when the
''' control's Verify call passes, so a failed check keeps the dialog open. Exceptions in either
''' button handler go to the shared exception dialog instead of escaping the event.
''' </summary>
Friend Class PrintEvaluationMethodDialog

#Region "Initialisation"

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region "Public Members"

    Friend Function DoModal(ByVal owner As Form, ByRef printer As String) As DialogResult
        ' Control form properties
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Icon = owner.Icon

        ' Initialize
        Me._selectPrinterControl.Initialize("Solrato S200 Evaluation Software", False)

        ' Execute modal dialog and cleanup
        If Me.ShowDialog(owner) = DialogResult.OK Then
            printer = Me._selectPrinterControl.SelectedPrinter
        End If

        Return Me.DialogResult
    End Function

#End Region

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            If Me._selectPrinterControl.Verify Then
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
