' Shows a modal dialog for editing one single-precision value, Response0. The caller sets
' Response0 and NumberFormat, then calls DoModal, which formats the value into the text box and
' shows the dialog. The OK button, or Enter in the text box, parses the text back with the current
' culture. A valid number is stored and closes the dialog with OK; otherwise the dialog stays
' open. Exceptions in handlers go to the shared exception dialog.
Imports System.Globalization
Imports System.Windows.Forms

Friend Class AdjustmentEditSettingsForm

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

    Private Const _HELP_TOPIC_ENTRY As String = "Shared_AdjustmentForControlsEditSettings"

    ''' <summary>
    ''' Holds both the value shown on open and the result; it is replaced only when OK parses
    ''' successfully.
    ''' </summary>
    Private _Response0 As Single
	Public Property Response0() As Single
		Get
			Return _Response0
		End Get
		Set(ByVal value As Single)
			_Response0 = value
		End Set
	End Property

	''' <summary>
	''' Passed to Single.ToString, so for example "F2" shows 1.5 as "1.50".
	''' </summary>
	Private _NumberFormat As String
	Public Property NumberFormat() As String
		Get
			Return _NumberFormat
		End Get
		Set(ByVal value As String)
			_NumberFormat = value
		End Set
	End Property

    ''' <summary>
    ''' Owner must not be Nothing, since its Icon is read first.
    ''' </summary>
    Public Function DoModal(ByVal owner As Form) As DialogResult

        Me.Icon = owner.Icon

        Me._response0TextBox.Text = Me.Response0.ToString(Me.NumberFormat, NumberFormatInfo.CurrentInfo)

        Return Me.ShowDialog(owner)

    End Function

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        Try
            Dim tmpResponse0 As Single = 0
            ' NumberStyles.Float allows whitespace, a sign, a decimal point and an exponent but
            ' not group separators, so "1,234.5" fails under an en-US culture.
            If Single.TryParse(Me._response0TextBox.Text, _
                NumberStyles.Float, NumberFormatInfo.CurrentInfo, tmpResponse0) Then

                Me.Response0 = tmpResponse0
                Me.DialogResult = DialogResult.OK

            Else
                Me._response0TextBox.Focus()
                Me._response0TextBox.SelectAll()
                Util.EvalMessageBox("The value must be a number", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' None keeps the modal dialog open so the user can correct the entry.
                Me.DialogResult = DialogResult.None
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _helpButton.Click
        Try
            Solrato.Help.HelpManager.Instance.ShowHelp(Me, HelpNavigator.Topic, _HELP_TOPIC_ENTRY)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _response0TextBox_PreviewKeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles _response0TextBox.PreviewKeyDown
        Try
            ' Marking Enter as an input key sends it to the text box KeyDown instead of letting
            ' the form treat it as a dialog key.
            If e.KeyCode = Keys.Enter Then
                e.IsInputKey = True
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _response0TextBox_KeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles _response0TextBox.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' Enter runs the same validation and close logic as clicking OK.
                _okButton_Click(_okButton, EventArgs.Empty)
                e.Handled = True
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
