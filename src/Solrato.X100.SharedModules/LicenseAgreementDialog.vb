Namespace Global.Solrato.S200.SharedModules

    ''' <summary>
    ''' The EULA dialog as the S200 programs open it: New(showAcceptGui, applicationName), then
    ''' ShowDialog. It uses the running program's settings (EulaSettings.ForCurrentApplication) and
    ''' records the answer on closing, as EulaDialog.ShowModalDialog does.
    ''' </summary>
    Public Class LicenseAgreementDialog
        Inherits Solrato.X100.SharedModules.EulaDialog

        Private _showAcceptGui As Boolean

        Public Sub New(ByVal showAcceptGui As Boolean, ByVal applicationName As String)
            _eulaSettings = Solrato.X100.SharedModules.EulaSettings.ForCurrentApplication
            _showAcceptGui = showAcceptGui
            InitDialog(applicationName, showAcceptGui)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            If DialogResult = System.Windows.Forms.DialogResult.OK Then
                _eulaSettings.AcceptEula(Application.ProductVersion)
                _eulaSettings.HideEulaAtStartup = _dontShowAtStartupCheckBox.Checked
            ElseIf _showAcceptGui = False Then
                _eulaSettings.HideEulaAtStartup = _dontShowAtStartupCheckBox.Checked
            End If
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace
