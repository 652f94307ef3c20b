' Runs startup checks for the evaluation application and handles unhandled exceptions. Startup
' cancels when the runtime is too old, the regional number settings fail verification, or the user
' rejects the license agreement; otherwise it registers report keys first. Unhandled exceptions go
' to the shared exception manager, with logging and a plain message box as fallbacks.
Imports Solrato.S200.SharedModules

Namespace My

  Partial Class MyApplication

    'Show exception in messagebox
    Protected Overrides Function OnUnhandledException(ByVal e As Microsoft.VisualBasic.ApplicationServices. _
      UnhandledExceptionEventArgs) As Boolean
      ' The base implementation is not called, so the UnhandledException event is not raised from
      ' this override.
      Try
        Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, e.Exception)
      Catch
        ' Each fallback has its own Try, so a failed log still lets the message box appear.
        Try
          Solrato.ExceptionManagement.ExceptionManager.Instance.LogException(e.Exception)
        Catch
        End Try
        Try
          MessageBox.Show(e.Exception.ToString())
        Catch
        End Try
      End Try

      Return False
    End Function

    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
      Try

        ' .NET 3.5 runs on CLR 2.0, so the major runtime version must be at least 2.
        If Environment.Version.Major < 2 Then
          MessageBox.Show("Solrato S200 Evaluation Software requires .NET Framework 3.5" &
               Environment.NewLine & "Microsoft .NET Framework 3.5 is not installed on this computer." &
               Environment.NewLine & Environment.NewLine &
               "Please reinstall Solrato S200 Evaluation Software to correct the problem.",
               "Solrato S200 Evaluation Software", MessageBoxButtons.OK, MessageBoxIcon.Error)

          ' Cancelling startup ends the application before the main form opens.
          e.Cancel = True
          Exit Sub
        End If

        'Checks region setting
        Try
          NumberConverter.VerifyRegionalSettings()
        Catch ex As NumberConversionException
          ' The listed rules are the user's guide to which separators conflict.
          MessageBox.Show("The regional settings are not correct. The following rules must be fulfilled:" + ControlChars.NewLine + ControlChars.NewLine + _
            "Numbers decimal symbol must be same as currency decimal symbol." + ControlChars.NewLine + _
            "Numbers decimal symbol must not be same as numbers digit grouping symbol." + ControlChars.NewLine + _
            "Numbers digit grouping symbol must not be same as currency decimal symbol." + ControlChars.NewLine + _
            "Currency decimal symbol must not be same as currency digit grouping symbol." + ControlChars.NewLine + _
            "Currency digit grouping symbol must not be same as numbers decimal symbol." + ControlChars.NewLine + ControlChars.NewLine + _
            "Change the regional settings and restart the application.", "Solrato S200 Evaluation Software", MessageBoxButtons.OK, MessageBoxIcon.Error)
          e.Cancel = True
          Exit Sub
        Catch ex As Exception
          ' Other errors propagate to the outer Catch, which reports them.
          Throw
        End Try

        ' Runs only once both environment checks have passed, before the license dialog.
        ReportManagerHelper.AddRegistryKeys()

        Dim canShow As Boolean = EULASettings.CanShowEULA()
        If canShow Then
          Using EULADlg As New LicenseAgreementDialog(True, "Solrato S200 Evaluation Software")
            EULADlg.Icon = New Icon(Me.GetType.Assembly.GetManifestResourceStream( _
                                    "Solrato.S200.Evaluation.Main.evalProduct_256x256.ico"))
            Dim result As DialogResult = EULADlg.ShowDialog()
            ' Any result other than OK, including closing the dialog, cancels startup.
            If result <> DialogResult.OK Then
              e.Cancel = True
              Exit Sub
            End If
          End Using
        End If
      Catch ex As Exception
        ' This handler does not set e.Cancel, so startup continues after the error is shown.
        MessageBox.Show("Error: " + ControlChars.NewLine + ex.Message, "Solrato S200 Evaluation Software", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try
    End Sub
  End Class
End Namespace
