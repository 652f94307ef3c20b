' Keeps a source file open for reading, with read and write sharing, and copies its contents into
' a temporary file that callers can open by TempFileName. The temp stream is closed after each
' copy, and UpdateTempFile reopens it when needed. This lets the snapshot be refreshed any number
' of times until Close releases both streams and the temp file. The constructor makes the first
' copy and closes what it opened if that copy fails.
Imports System.IO

''' <exclude />
Public Class TransactedFileReader

    Protected _sourceFileName As String
    Protected _tempFile As TempFile
    Protected _sourceStream As FileStream
    Protected _tempStream As FileStream

    Private Const _BUFFER_SIZE As Integer = 4096

    ''' <summary>
    ''' Reports whether the file can be opened with the given access and sharing by opening and
    ''' closing it; any exception, including a missing file or a sharing conflict, yields False.
    ''' </summary>
    Public Shared Function TestFileAccess(ByVal fileName As String, _
                                          ByVal desiredAccess As FileAccess, _
                                          ByVal share As FileShare) As Boolean
        Try
            Dim fs As FileStream = New FileStream(fileName, FileMode.Open, desiredAccess, share)
            fs.Close()
        Catch
            Return False
        End Try

        Return True
    End Function

    Public Shared Function IsExclusiveFileReadAccessPossible(ByVal fileName As String) As Boolean
        Return TestFileAccess(fileName, FileAccess.Read, FileShare.None)
    End Function

    Public Shared Function IsSharedFileReadAccessPossible(ByVal fileName As String) As Boolean
        Return TestFileAccess(fileName, FileAccess.Read, FileShare.ReadWrite)
    End Function

    Public ReadOnly Property SourceFile() As String
        Get
            Return _sourceFileName
        End Get
    End Property

    Public ReadOnly Property TempFileName() As String
        Get
            Return _tempFile.TempFileName
        End Get
    End Property

    Public Sub New(ByVal sourceFileName As String)
        MyBase.new()

        _tempFile = New TempFile("btr")

        _sourceFileName = sourceFileName

        _sourceStream = _
          New FileStream( _
            sourceFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, _BUFFER_SIZE)

        Try
            _tempStream = _
              New FileStream( _
                _tempFile.TempFileName, FileMode.Create, FileAccess.Write, FileShare.Read, _BUFFER_SIZE)

        Catch exception As System.Exception

            Try
                _sourceStream.Close()
                _tempStream.Close()
            Catch
            End Try
            Throw New TransactedFileException(TransactedFileExceptionTypes.TemporaryFileAccessFailure, exception)
        End Try

        Try
            UpdateTempFile()
        Catch
            Try
                Close()
            Catch
            End Try
            Throw
        End Try
    End Sub

    Public Sub Close()
        If Not _sourceStream Is Nothing Then
            _sourceStream.Close()
            _sourceStream = Nothing
            _sourceFileName = ""
        End If

        If Not _tempStream Is Nothing Then
            _tempStream.Close()
            _tempStream = Nothing
            _tempFile.Dispose()
            _tempFile = Nothing
        End If
    End Sub

    Public Sub UpdateTempFile()
        Dim buffer(_BUFFER_SIZE) As Byte

        ' A FileStream reports CanWrite False once closed, which is the normal state after an
        ' earlier copy, so a new stream truncates and reopens the temp file.
        If Not _tempStream.CanWrite Then
            _tempStream = _
              New FileStream( _
                _tempFile.TempFileName, FileMode.Create, FileAccess.Write, FileShare.Read, _BUFFER_SIZE)
        End If

        _sourceStream.Seek(0, SeekOrigin.Begin)
        _tempStream.Seek(0, SeekOrigin.Begin)

        ' Setting the length first cuts off any bytes left from an earlier, longer copy. A
        ' 10000-byte source is copied in reads of 4096, 4096 and 1808 bytes, and the fourth read
        ' returns 0, ending the loop.
        _tempStream.SetLength(_sourceStream.Length)

        Try
            Dim numRead As Int32 = _sourceStream.Read(buffer, 0, _BUFFER_SIZE)

            While Not numRead = 0
                _tempStream.Write(buffer, 0, numRead)
                numRead = _sourceStream.Read(buffer, 0, _BUFFER_SIZE)
            End While

            _tempStream.Flush()
        Catch exception As System.Exception
            Throw New TransactedFileException(TransactedFileExceptionTypes.UpdateTempFileFailure, exception)
        Finally
            _tempStream.Close()
        End Try
    End Sub
End Class
