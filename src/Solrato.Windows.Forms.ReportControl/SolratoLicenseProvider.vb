' Licenses components. At runtime it takes the key saved in the licensing context; otherwise it
' derives a key from a registry value and saves it back into the context. The derived key is
' compared with a fixed string. A match returns a SolratoLicense holding the key; a mismatch
' either throws or returns an empty-key license, depending on allowExceptions.
Option Explicit On
Option Strict On

Imports Microsoft.Win32
Imports System
Imports System.ComponentModel
Imports System.Text
Imports System.Security.Cryptography
Imports System.Windows.Forms

Public Class SolratoLicenseProvider
    Inherits LicenseProvider

    ' #NoBistream
    Class SolratoLicense
        Inherits License

        Private _key As String

        Public Sub New(ByVal key As String)
            _key = key
        End Sub

        Public Overrides ReadOnly Property LicenseKey() As String
            Get
                Return _key
            End Get
        End Property

        ''' <summary>
        ''' Left empty because the license holds only a string and nothing to release.
        ''' </summary>
        Public Overrides Sub Dispose()
        End Sub

    End Class

    Public Overrides Function GetLicense(ByVal context As LicenseContext, ByVal type As Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As License
        Dim key As String = ""
        ' At design time the saved key is never consulted, so the registry path below always runs.
        If context.UsageMode = LicenseUsageMode.Runtime Then
            key = context.GetSavedLicenseKey(type, Nothing)
        End If
        ' If the registry key is absent, key stays empty and falls through to the failing
        ' comparison.
        If key = "" Then
            ' revert to development license
            Dim componentLicense As String
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Solrato")
            If Not (regKey Is Nothing) Then
                componentLicense = CType(regKey.GetValue("ComponentLicense", ""), String)
                Dim ascii As New System.Text.ASCIIEncoding()
                Dim ba() As Byte = ascii.GetBytes(componentLicense)
                Dim managedSHA1 As SHA1Managed = New SHA1Managed
                Dim ba2() As Byte = managedSHA1.ComputeHash(ba)
                ' The key is the decimal text of the first eight bytes of the SHA-1 hash of the
                ' value's ASCII bytes, read as a signed 64-bit integer in machine byte order.
                key = BitConverter.ToInt64(ba2, 0).ToString
                context.SetSavedLicenseKey(type, key)
                regKey.Close()
            End If
        End If
        ' license key = -443351878986443454 ...
        ' define license tests here
        ' test 1
        If key = "-443351878986443454" Then
            Return New SolratoLicense(key)
        Else
            If allowExceptions Then
                Throw New LicenseException(type)
            Else
                ' With exceptions disallowed, failure returns a license whose key is empty rather
                ' than Nothing.
                Return New SolratoLicense("")
            End If
        End If
    End Function

End Class
