Imports Microsoft.Win32

Namespace Global.Solrato.S200.SharedModules

    ''' <summary>
    ''' Add-on packages installed with the S200 software, each found in HKEY_LOCAL_MACHINE under
    ''' Software\Solrato\&lt;package&gt; with its "Version" value, as the X100 Plus Package is found.
    ''' </summary>
    Public NotInheritable Class InstalledAddonPackages

        Private Const _GXP_PACKAGE_KEY As String = "Software\Solrato\Solrato S200 GxP Package"
        Private Const _INTERNAL_TOOLS_PACKAGE_KEY As String = "Software\Solrato\Solrato S200 Internal Tools Package"

        ''' <summary>
        ''' The installed GxP package's version, or "" when it is not installed.
        ''' </summary>
        Public Shared ReadOnly Property GxpPackageVersion() As String
            Get
                Return GetVersion(_GXP_PACKAGE_KEY)
            End Get
        End Property

        Public Shared Function GxpPackagedInstalled() As Boolean
            Return GxpPackageVersion <> ""
        End Function

        Public Shared Function InternalToolsPackagedInstalled() As Boolean
            Return GetVersion(_INTERNAL_TOOLS_PACKAGE_KEY) <> ""
        End Function

        Private Shared Function GetVersion(ByVal keyName As String) As String
            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(keyName)
                If regKey Is Nothing Then Return ""
                Return regKey.GetValue("Version", "").ToString
            End Using
        End Function

    End Class

End Namespace
