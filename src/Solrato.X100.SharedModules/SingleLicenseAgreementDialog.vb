Imports System.Windows.Forms

Public Class SingleLicenseAgreementDialog


    ''' <summary>
    '''     Shows a licence agreement dialog. 
    ''' </summary>
    ''' <param name="parent">
    '''     The parent from that the dialog is called.
    ''' </param>
    ''' <param name="eulaName">Eula name.</param>
    ''' <param name="eulaStream">Eula stream.</param>
    ''' <remarks>
    ''' </remarks>
    Public Shared Sub ShowModalDialog(ByVal parent As Form, ByVal eulaName As String, ByVal eulaStream As System.IO.Stream)
        ' The parent supplies only the icon, and a Nothing parent throws. The stream must hold
        ' RTF, or LoadFile throws ArgumentException.
        Dim dialog As New SingleLicenseAgreementDialog
        dialog.Icon = parent.Icon
        dialog.Text = eulaName

        dialog._licenseTextbox.LoadFile(eulaStream, RichTextBoxStreamType.RichText)

        ' Blocks until the close button or Escape ends the dialog.
        dialog.ShowDialog()
    End Sub

End Class
