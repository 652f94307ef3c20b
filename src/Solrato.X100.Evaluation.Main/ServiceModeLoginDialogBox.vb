''' <summary>
''' Lets the user enter a password that switches the application to a service mode level. DoModal
''' builds and shows the dialog, owned by the main form when one is registered. OK runs
''' ServiceModeLogin, which sets the global level in X100EvalGlobal, and then the main form
''' refreshes its UI.
''' </summary>
Public Class ServiceModeLoginDialogBox

#Region " Constructor "

    Public Sub New()
        InitializeComponent()
        Return
    End Sub

#End Region ' Constructor

#Region " Static methods "

    Public Shared Sub DoModal()
        Using dlg As New ServiceModeLoginDialogBox

        If X100EvalGlobal.MainForm Is Nothing Then
            dlg.ShowInTaskbar = True
            dlg.ShowDialog()
        Else
            dlg.ShowInTaskbar = False
            dlg.Icon = X100EvalGlobal.MainForm.Icon
            dlg.ShowDialog(X100EvalGlobal.MainForm)
        End If
        End Using

        Return
    End Sub

    Public Shared Function ServiceModeLogin(ByVal password As String) As Boolean

        ' The password is matched only by its String.GetHashCode value against four fixed numbers,
        ' each of which sets one level. Any other value returns False and leaves the current level
        ' unchanged.
        Select Case password.GetHashCode
        Case -661849721
            X100EvalGlobal.ServiceModeLevel = ServiceModeLevels.Service
        Case 1118802572
            X100EvalGlobal.ServiceModeLevel = ServiceModeLevels.Internal
        Case 1250166587
            X100EvalGlobal.ServiceModeLevel = ServiceModeLevels.Advanced
        Case 1986449471
            X100EvalGlobal.ServiceModeLevel = ServiceModeLevels.User
        Case Else
            Return False
        End Select

        Return True
    End Function

#End Region ' Static methods

#Region " Event handlers "

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        Try
            If (ServiceModeLogin(_passwordTextBox.Text)) AndAlso X100EvalGlobal.MainForm IsNot Nothing Then
                X100EvalGlobal.MainForm.UpdateUI()
            End If
            ' The dialog closes with OK even when no level matched.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception

        End Try
    End Sub

#End Region ' Event handlers

End Class
