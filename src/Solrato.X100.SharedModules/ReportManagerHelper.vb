' Sets two DWORD flags to 1 under a per-process message-box key in the current user's registry.
' The key name is built from the running executable's file name in upper case.
Imports Microsoft.Win32
Imports System.IO

Public Module ReportManagerHelper
    Private Const _KEY_FORMAT As String = "HKEY_CURRENT_USER\Software\combit\CMBTCTL\{0}\MessageBox.Default"
    Private Const _VALUE_OS_NAME As String = "MissingOSSupportSignaled"
    Private Const _VALUE_FRAMEWORK_NAME As String = "MissingFrameworkSupportSignaled"

    Public Sub AddRegistryKeys()
        Dim processName As String = System.IO.Path.GetFileNameWithoutExtension(Diagnostics.Process.GetCurrentProcess().MainModule.FileName)
        Dim keyName As String = String.Format(_KEY_FORMAT, processName.ToUpperInvariant())

        SetValueTo1(keyName, _VALUE_OS_NAME)
        SetValueTo1(keyName, _VALUE_FRAMEWORK_NAME)
    End Sub

    ''' <summary>
    ''' Writes only when the value is missing, is not an Integer, or is not 1. A failed write is
    ''' swallowed, so the caller never sees registry errors.
    ''' </summary>
    Private Sub SetValueTo1(keyName As String, valueName As String)
        Dim value As Object
        value = Registry.GetValue(keyName, valueName, Nothing)
        If ((value Is Nothing) OrElse (Not (TypeOf (value) Is Integer)) OrElse (CInt(value) <> 1)) Then
            Try
                Registry.SetValue(keyName, valueName, 1, RegistryValueKind.DWord)
            Catch
            End Try
        End If
    End Sub
End Module
