' Runs when the application starts and passes it through ordered checks: the runtime version, the
' regional number-format settings, report registry setup and an optional license agreement dialog.
' Each check that fails shows an error message box, sets e.Cancel and exits, so the application
' closes before its main form appears. Unexpected exceptions fall through to a single outer
' handler that reports their message.
Imports System.Reflection
Imports Solrato.S200.SharedModules
Imports Solrato.S200.SharedModules.Reporting

Namespace My
    Partial Friend Class MyApplication

        ''' <summary>
        ''' Each step stops startup by setting e.Cancel and exiting, so later steps run only when
        ''' earlier ones pass.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, _
            ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try
                'Make sure that .Net 3.5 is being used
                If Environment.Version.Major < 2 Then
                    ' .NET 3.5 runs on CLR 2.0, so Environment.Version.Major must be at least 2.
                    MessageBox.Show( _
                        "Solrato S200 Kinetics Summary Software requires .NET Framework 3.5." & Environment.NewLine & _
                        "Microsoft .NET Framework 3.5 is not installed on this computer." & _
                        Environment.NewLine & Environment.NewLine & _
                        "Please reinstall Solrato S200 Kinetics Summary Software to correct the problem.", _
                        "Solrato S200 Kinetics Summary Software", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    e.Cancel = True
                    Exit Sub
                End If

                Try
                    ' Only a NumberConversionException from this check counts as bad regional
                    ' settings; any other exception is rethrown to the outer handler.
                    NumberConverter.VerifyRegionalSettings()
                Catch cnfex As NumberConversionException
                    MessageBox.Show("The regional settings are not correct. " & _
 "The following rules must be fulfilled:" & vbNewLine & vbNewLine & _
 "Numbers decimal symbol must be same as currency decimal symbol." & vbNewLine & _
 "Numbers decimal symbol must not be same as numbers digit grouping symbol." & vbNewLine & _
 "Numbers digit grouping symbol must not be same as currency decimal symbol." & vbNewLine & _
 "Currency decimal symbol must not be same as currency digit grouping symbol." & vbNewLine & _
 "Currency digit grouping symbol must not be same as numbers decimal symbol." & vbNewLine & _
 vbNewLine & "Change the regional settings and restart the application.", _
                        "Solrato S200 Kinetics Summary Software", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Cancel = True
                    Exit Sub
                Catch ex As Exception
                    Throw
                End Try

                ' This runs only after both environment checks pass, so nothing is written for a
                ' run that will be cancelled.
                ReportManagerHelper.AddRegistryKeys()

                ' The dialog appears only when EULASettings allows it; otherwise startup goes
                ' straight on.
                If EULASettings.CanShowEULA Then
                    ' Check the license compliance
                    Using diaLicenseAgreement As New Solrato.S200.SharedModules.LicenseAgreementDialog(True, "Solrato S200 Kinetics Summary Software")
                        ' The manifest resource name joins the root namespace and the icon file
                        ' name, so the lookup depends on both staying exactly as written.
                        diaLicenseAgreement.Icon = _
                              New Icon(GetType(MyApplication).Assembly. _
                                 GetManifestResourceStream( _
                                    "Solrato.S200.Evaluation.KinSummary.kineticsSummaryProduct_256x256.ico"))
                        ' Any result other than OK, including closing the dialog, cancels startup.
                        If diaLicenseAgreement.ShowDialog <> DialogResult.OK Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End Using
                End If

            Catch ex As Exception
                ' e.Cancel is not set here, so startup goes on after the message.
                MessageBox.Show("Error: " & vbNewLine & ex.Message, _
                "Solrato S200 Kinetics Summary Software", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

    End Class
End Namespace
