Imports System.IO
Imports System.Text
''' <summary>
''' Creates an empty, uniquely named file in the temp folder on construction. Dispose deletes it.
''' </summary>
Public Class TempFile
    Implements IDisposable

    ' Procedure to create a temporary file name.
    ' The fileNamePrefix must not be longer than eight characters.

    Public Shared Function GetTempFileName(ByVal fileNamePrefix As String) As String
        Dim r As New Random()
        Dim count As Integer = 0
        Dim sb As StringBuilder
        Dim fiTemp As FileInfo
        Do
            sb = New StringBuilder(20) ' filename shouldn't be longer than 8 chars
            sb.Append(fileNamePrefix)
            ' The value is 0 to 65534 in unpadded hex, so names look like prefix + "A" or prefix +
            ' "FFFE" + ".tmp".
            sb.Append(r.Next(0, &HFFFF).ToString("X")) ' number in hex
            sb.Append(".tmp")
            fiTemp = New FileInfo(Path.Combine(Path.GetTempPath(), sb.ToString))
            If Not fiTemp.Exists Then
                Try
                    ' CreateNew fails if the name was taken since the Exists check. The error is
                    ' swallowed and another name is tried.
                    fiTemp.Open(FileMode.CreateNew).Close()
                    Return fiTemp.FullName
                Catch ex As Exception
                End Try
            End If
            ' There are 101 attempts in all. After that the system-named file is used, and the
            ' prefix is ignored.
            count += 1
        Loop While count <= 100
        ' no temp files could be created. Propbably low disk space
        ' Let API handle that situation.
        Return Path.GetTempFileName
    End Function

    Private _tempFileName As String = ""
    Public ReadOnly Property TempFileName() As String
        Get
            Return Me._tempFileName
        End Get
    End Property
    Public Sub New(ByVal fileNamePrefix As String)
        Me._tempFileName = GetTempFileName(fileNamePrefix)
    End Sub
    ' delete temp file
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _tempFileName Is Nothing Then
            Try
                If System.IO.File.Exists(_tempFileName) Then System.IO.File.Delete(_tempFileName)
                ' This is cleared only after a successful delete, so a failed delete can be
                ' retried by calling Dispose again.
                _tempFileName = Nothing
            Catch
            End Try
        End If
    End Sub
End Class
