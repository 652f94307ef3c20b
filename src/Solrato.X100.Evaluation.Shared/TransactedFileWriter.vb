' Holds a destination file open for reading and writing while other processes may only read it,
' and keeps a temporary working copy beside it. BeginTransaction closes the temp stream and
' returns the temp file name so other code can edit that file. EndTransaction then does one of
' three things: it commits the edits into the destination under a byte-range lock, rolls them back
' by recopying the destination, or just reopens the temp file. _transactionActive enforces that
' Begin and End alternate. Close releases both streams and disposes the temp file.
Imports System.IO
Imports System.Threading

''' <exclude />
Public Class TransactedFileWriter
    Protected _destinationFileName As String
    Protected _tempFile As TempFile
    Protected _destinationStream As FileStream
    Protected _tempStream As FileStream
    ''' <summary>
    ''' True between BeginTransaction and a successful EndTransaction, and it stays true after a
    ''' failed commit.
    ''' </summary>
    Protected _transactionActive As Boolean = False

    Private Const _BUFFER_SIZE As Integer = 4096

    Public ReadOnly Property DestinationFile() As String
        Get
            Return _destinationFileName
        End Get
    End Property

    Public ReadOnly Property TempFileName() As String
        Get
            Return _tempFile.TempFileName
        End Get
    End Property

    Public ReadOnly Property TransactionActive() As Boolean
        Get
            Return _transactionActive
        End Get
    End Property

    Public Sub New(ByVal destinationFileName As String, ByVal mode As TransactedFileWriterModes)
        MyBase.new()

        _tempFile = New TempFile("btf")

        Me._destinationFileName = destinationFileName

        ' CreateAlways creates or truncates the destination and leaves the temp file empty.
        ' OpenExisting requires the file to exist and copies it into the temp file. The Read
        ' share lets others read but never write while the writer is open.
        If (mode = TransactedFileWriterModes.CreateAlways) Then
            _destinationStream = _
              New FileStream( _
                destinationFileName, FileMode.Create, FileAccess.ReadWrite, FileShare.Read, _BUFFER_SIZE)
        Else
            _destinationStream = _
              New FileStream( _
                destinationFileName, FileMode.Open, FileAccess.ReadWrite, FileShare.Read, _BUFFER_SIZE)
        End If

        Try
            _tempStream = _
              New FileStream( _
                _tempFile.TempFileName, FileMode.Create, FileAccess.Write, FileShare.Read, _BUFFER_SIZE)

        Catch exception As System.Exception

            Try
                _destinationStream.Close()
                _tempStream.Close()
            Catch
            End Try
            Throw New TransactedFileException(TransactedFileExceptionTypes.TemporaryFileAccessFailure, exception)
        End Try

        If (mode = TransactedFileWriterModes.OpenExisting) Then
            UpdateTempFile()
        End If
    End Sub

    ''' <summary>
    ''' Fails if a transaction is already open; closing the temp stream frees the temp file so its
    ''' returned name can be opened and changed by the caller.
    ''' </summary>
    Public Function BeginTransaction() As String
        If (_transactionActive) Then
            Throw New TransactedFileException(TransactedFileExceptionTypes.TransactionAlreadyActive)
        End If

        If Not _tempStream Is Nothing Then
            _tempStream.Close()
            _tempStream = Nothing
        End If

        _transactionActive = True

        Return _tempFile.TempFileName
    End Function

    ''' <summary>
    ''' Commit reopens the temp file with OpenOrCreate so the edited bytes are kept, then copies
    ''' them into the destination. Rollback reopens with Create and recopies the destination,
    ''' discarding the edits. Release reopens with OpenOrCreate and copies nothing, so the edits
    ''' stay in the temp file but do not reach the destination.
    ''' </summary>
    Public Sub EndTransaction(ByVal action As TransactionEndTypes)
        If Not (_transactionActive) Then
            Throw New TransactedFileException(TransactedFileExceptionTypes.NoTransactionIsActive)
        End If

        Try
            If (action = TransactionEndTypes.Commit) Then
                _tempStream _
                  = New FileStream( _
                      _tempFile.TempFileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read, _
                      _BUFFER_SIZE)
                UpdateDestinationFile()
            ElseIf (action = TransactionEndTypes.Rollback) Then
                _tempStream = _
                  New FileStream( _
                    _tempFile.TempFileName, FileMode.Create, FileAccess.Write, FileShare.Read, _BUFFER_SIZE)
                UpdateTempFile()
            ElseIf (action = TransactionEndTypes.Release) Then
                _tempStream = _
                    New FileStream( _
                      _tempFile.TempFileName, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read, _
                      _BUFFER_SIZE)
            End If

            _transactionActive = False

        Catch exception As System.Exception
            ' A failed commit leaves the transaction active, so the caller can end it again, for
            ' example with Rollback; a failed rollback or release still ends it.
            ' TransactedFileExceptions pass through unchanged, and other exceptions are wrapped as
            ' TransactionEndFailure.
            If (action = TransactionEndTypes.Commit) Then
                If Not _tempStream Is Nothing Then
                    _tempStream.Close()
                    _tempStream = Nothing
                End If
            Else
                _transactionActive = False
            End If

            If TypeOf exception Is TransactedFileException Then
                Throw exception
            Else
                Throw New TransactedFileException(TransactedFileExceptionTypes.TransactionEndFailure, exception)
            End If
        End Try

    End Sub

    Public Sub Close()
        If Not _destinationStream Is Nothing Then
            _destinationStream.Close()
            _destinationStream = Nothing
            _destinationFileName = ""
        End If

        If Not _tempStream Is Nothing Then
            _tempStream.Close()
            _tempStream = Nothing
        End If

        If Not _tempFile Is Nothing Then
            _tempFile.Dispose()
            _tempFile = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Works like TransactedFileReader.UpdateTempFile but reads from the destination stream. It
    ''' needs an open, writable temp stream and closes it afterwards, which is why Rollback opens
    ''' one first.
    ''' </summary>
    Public Sub UpdateTempFile()
        Dim buffer(_BUFFER_SIZE) As Byte

        _destinationStream.Seek(0, SeekOrigin.Begin)
        _tempStream.Seek(0, SeekOrigin.Begin)

        ' Truncates or extends the temp file to the destination's length before the copy
        ' overwrites it from the start.
        _tempStream.SetLength(_destinationStream.Length)

        Try
            Dim numRead As Int32 = _destinationStream.Read(buffer, 0, _BUFFER_SIZE)

            While Not numRead = 0
                _tempStream.Write(buffer, 0, numRead)
                numRead = _destinationStream.Read(buffer, 0, _BUFFER_SIZE)
            End While

            _tempStream.Flush()
        Catch exception As System.Exception
            Throw New TransactedFileException(TransactedFileExceptionTypes.UpdateTempFileFailure, exception)
        Finally
            _tempStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the temp stream into the destination while holding a lock on the destination's
    ''' original byte range. That same length is kept for Unlock, which must match the locked range
    ''' even after SetLength has changed the file's size.
    ''' </summary>
    Private Sub UpdateDestinationFile()
        Dim lockTimeOut As Integer = 120
        Dim buffer(_BUFFER_SIZE) As Byte
        Dim length As Int64 = _destinationStream.Length
        Dim locked As Boolean = False

        Try
            ' The destination file shall be locked. One must wait if the file is locked by another thread.
            While True
                Try
                    _destinationStream.Lock(0, length)
                    locked = True
                    Exit While
                Catch dflex As System.IO.IOException
                    ' Starting at 120, each failed lock sleeps 500 ms and counts down, so the
                    ' 121st failure, after about 60 seconds, throws DestinationFileLockTimeout.
                    If lockTimeOut <= 0 Then
                        Throw New TransactedFileException(TransactedFileExceptionTypes.DestinationFileLockTimeout, dflex)
                    End If
                    Thread.Sleep(500)
                    lockTimeOut = lockTimeOut - 1
                End Try
            End While

            _destinationStream.Seek(0, SeekOrigin.Begin)

            Try
                ' An IOException while resizing the destination is reported as NotEnoughDiscSpace;
                ' otherwise the copy then overwrites the destination from offset 0.
                _destinationStream.SetLength(_tempStream.Length)
            Catch noSpaceEx As System.IO.IOException
                Throw New TransactedFileException(TransactedFileExceptionTypes.NotEnoughDiscSpace, noSpaceEx)
            End Try

            _tempStream.Seek(0, SeekOrigin.Begin)

            Dim numRead As Int32 = _tempStream.Read(buffer, 0, _BUFFER_SIZE)

            While Not numRead = 0
                _destinationStream.Write(buffer, 0, numRead)
                numRead = _tempStream.Read(buffer, 0, _BUFFER_SIZE)
            End While

            _destinationStream.Flush()
        Catch bfaex As TransactedFileException
            Throw bfaex
        Catch exception As System.Exception
            Throw New TransactedFileException(TransactedFileExceptionTypes.UpdateDestinationFileFailure, exception)
        Finally
            If locked Then
                _destinationStream.Unlock(0, length)
                locked = False
            End If
        End Try
    End Sub
End Class
