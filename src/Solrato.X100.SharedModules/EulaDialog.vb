Imports System.IO
Imports System.Reflection
''' <summary>
''' Shows the "software license agreement" GUI.
''' </summary>
''' <remarks>
''' - .NET bug: The dialog may be launched from a background thread. The application will still exit,
'''   just as if the dialog did not exist, when the main GUI is closed. Don't know how to resolve this without 
'''   implementing our own MessageLoop instance.
''' - This GUI is also used as a GUI for just reading the license, then there is no need for the accept/do-not-accept
'''   feature. This may be confusing when displaying this GUI during application start-up. If so, then change the 
'''   startup-procedure or add a second GUI (then there is redundancy between these two GUIs...).
''' - The task of checking if EULA needs to be displayed or not, has been moved to a separate class - NOT TO THIS GUI.
'''   This to follow the principle; separate modules for separate things.
''' </remarks>
Public Class EulaDialog

    ''' <summary>
    ''' The settings for this form.
    ''' </summary>
    ''' <remarks>
    ''' This field is not "private" so another form may access it.
    ''' OK, a little ugly but more than enough.
    ''' </remarks>
    Public _eulaSettings As EulaSettings

    ''' <summary>
    ''' Global method for launching the EULA dialog.
    ''' </summary>
    ''' <param name="applicationVersion">The current aplication/release version</param>
    ''' <returns>The DialogResult - OK or Cancel</returns>
    ''' <remarks>
    ''' Always call this method when Eula dialog is to be launched.
    ''' Let the method handle the settings - updates the settings if dialog result is OK (accepted).
    ''' </remarks>
    Public Shared Function ShowModalDialog(ByVal icon As System.Drawing.Icon, ByVal applicationName As String, ByVal applicationVersion As String, ByVal eulaSettings As EulaSettings, ByVal showAcceptGui As Boolean) As System.Windows.Forms.DialogResult

        ' Settings change only after the modal dialog closes. Only the accept button returns OK;
        ' Close and the title-bar close return Cancel.
        Dim eulaDlg As New EulaDialog()
        eulaDlg._eulaSettings = eulaSettings
        eulaDlg.Icon = icon

        eulaDlg.InitDialog(applicationName, showAcceptGui)
        eulaDlg.ShowDialog()

        'OK to settings if accepted
        'Cancel the settings if not amcepted, unless the GUI has only the READ agreement function
        If eulaDlg.DialogResult = System.Windows.Forms.DialogResult.OK Then
            'Accept the eula
            eulaDlg._eulaSettings.AcceptEula(applicationVersion)
            ' On acceptance the version and timestamp are written before the start-up preference.
            eulaDlg._eulaSettings.HideEulaAtStartup = eulaDlg._dontShowAtStartupCheckBox.Checked
        ElseIf showAcceptGui = False Then
            'In READ GUI the cancel button is used as a finished-read engough-signal button
            'So keep the user options for showing this GUI at launch. But beware; the action must be
            'handled somewhere else...
            eulaDlg._eulaSettings.HideEulaAtStartup = eulaDlg._dontShowAtStartupCheckBox.Checked
        End If

        ' A Cancel in accept mode writes nothing, so the stored acceptance is left unchanged.
        Return eulaDlg.DialogResult()
    End Function



    ''' <summary>
    ''' Initializes the dialog GUI
    ''' </summary>
    Protected Sub InitDialog(ByVal applicationName As String, ByVal showAcceptGui As Boolean)
        'Using the file solution = all based on one format (rtf). 
        'New positions added to the EULA will be automatically added.
        _licenseTextbox.LoadFile(GetLicensFileStream, System.Windows.Forms.RichTextBoxStreamType.RichText)
        ' Appends to the designer text "License agreement for ".
        _licenseAgreementLabel.Text += applicationName

        ' In accept mode this checkbox stays disabled until the accept box is ticked. Its loaded
        ' value is still saved on OK.
        _dontShowAtStartupCheckBox.Checked = _eulaSettings.HideEulaAtStartup
        _acceptCheckBox.Checked = False

        'Modify the GUI to show/hide gui parts for handling EULA; read and/or accept
        _acceptCheckBox.Visible = showAcceptGui
        ' Called directly because setting Checked to False raises no change event when it is
        ' already False. Without this, the button and checkbox could keep their designer enabled
        ' state.
        _acceptCheckBox_CheckStateChanged(Nothing, Nothing)
        _acceptButton.Visible = showAcceptGui
        ' Ticking the hidden box raises CheckedChanged, which enables the start-up checkbox in
        ' read-only mode.
        If showAcceptGui = False Then
            'The state "Accept/not accept" is forced to TRUE to enable the reading/not-read eula functionality
            _acceptCheckBox.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Enables/disables the accept button and the do-not-show-again-checkbox
    ''' </summary>
    Private Sub _acceptCheckBox_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _acceptCheckBox.CheckedChanged
        _acceptButton.Enabled = _acceptCheckBox.Checked
        _dontShowAtStartupCheckBox.Enabled = _acceptCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Re-load the EULA-file. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Should be OK to re-load each time, since this dialog is loaded rarely.
    ''' Instead of adding 2 files into project, this solution is evaluated as OK.
    ''' </remarks>
    Private Function GetLicensFileStream() As Stream
        ' The caller is InitDialog in this class, so the RTF must be embedded in this library.
        Dim thisAssembly As System.Reflection.Assembly = Reflection.Assembly.GetCallingAssembly()
        ' The resource name is the assembly name plus ".EULA.rtf" and must match exactly; a
        ' missing resource makes this return Nothing.
        Dim fileName As String = thisAssembly.GetName().Name & ".EULA.rtf"

        Return thisAssembly.GetManifestResourceStream(fileName)
    End Function

End Class
