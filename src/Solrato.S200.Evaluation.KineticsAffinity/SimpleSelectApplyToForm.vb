''' <summary>
''' Modal dialog whose ApplyTo passes straight through to the embedded apply-to control. The
''' footer's OK and Cancel buttons answer Enter and Escape. When the footer raises CloseForm, the
''' form takes its DialogResult from the event and closes. Any error during closing is shown through
''' the exception manager dialog.
''' </summary>
Public Class SimpleSelectApplyToForm

  Public Property ApplyTo As ApplyTo
    Get

      Return _applyToControl.ApplyTo
    End Get
    Set(value As ApplyTo)
      _applyToControl.ApplyTo = value
    End Set
  End Property

  Public Sub New()
    InitializeComponent()
    AcceptButton = _modalFormFooterControl.OKButton
    CancelButton = _modalFormFooterControl.CancelButton
    _modalFormFooterControl.HelpTopic = EnumsAndHelp.HelpTopic.ScreeningFit
  End Sub

  Private Sub footer_closeForm(ByVal sender As Object, ByVal e As CloseFormEventArgs) Handles _modalFormFooterControl.CloseForm
    Try
      If _applyToControl.ApplyTo = ApplyTo.Selected Then
        DialogResult = System.Windows.Forms.DialogResult.Cancel
      End If
      DialogResult = e.DialogResult
      Close()
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

End Class
