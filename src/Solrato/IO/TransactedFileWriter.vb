Imports System.IO

Namespace IO
	''' -----------------------------------------------------------------------------
	''' <summary>
	'''   Class that implements a transacted file update process with ACID properties.
	''' </summary>
	''' <remarks>
	'''   The destination file is primarly updated on transaction end with commit. This
	'''   is done by first updating a temporary copy of the destination file, and then
	'''   copying the contents of the temporary file back to the destination file. The
	'''   destination file is locked during the copy process.
	''' </remarks>
	''' -----------------------------------------------------------------------------
	Public Class TransactedFileWriter

#Region "Declarations"

		'Member fields
		Protected myDestinationFileName As String
		''' <summary>
		''' Each instance owns its own temporary file, created with the prefix "btf" as passed to
		''' TempFile.
		''' </summary>
		Protected myTempFile As TempFile = New TempFile("btf")
		Protected myDestinationStream As FileStream
		Protected myTempStream As FileStream
		''' <summary>
		''' True between BeginTransaction and a successful EndTransaction. It blocks a second
		''' BeginTransaction and an EndTransaction without a matching begin.
		''' </summary>
		Protected myTransactionActive As Boolean = False
		''' <summary>
		''' Set only when EndTransaction fails because the destination could not be reopened or
		''' locked. It is cleared at the start of every EndTransaction, so it reflects the latest
		''' call only.
		''' </summary>
		Protected myDestinationFileOffline As Boolean = False

		'Constants
		Private Const _BUFFER_SIZE As Integer = 4096

#End Region

#Region "Properties"

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Gets the destination file
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public ReadOnly Property DestinationFile() As String
			Get
				Return myDestinationFileName
			End Get
		End Property

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Gets the temp file
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public ReadOnly Property TempFileName() As String
			Get
				Return myTempFile.TempFileName
			End Get
		End Property

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Query the active state of the transaction.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public ReadOnly Property TransactionActive() As Boolean
			Get
				Return myTransactionActive
			End Get
		End Property

#End Region

#Region "Constructors"

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Create a new instance.
		''' </summary>
		''' <param name="destinationFileName">Name of the destination file.</param>
		''' <param name="mode">Specifies wether the destination file shall be truncated.</param>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Sub New(ByVal destinationFileName As String, ByVal mode As TransactedFileWriterModes)
			Dim excp As Exception

			'Save file name
			myDestinationFileName = destinationFileName

			'Open destination file
			If (mode = TransactedFileWriterModes.CreateNew) Then
				' CreateNew creates or truncates the destination. FileShare.Read lets other
				' processes read it while this instance holds it open for writing until Close.
				myDestinationStream = New FileStream(destinationFileName, FileMode.Create, FileAccess.ReadWrite, FileShare.Read, _BUFFER_SIZE)
			Else
				myDestinationStream = New FileStream(destinationFileName, FileMode.Open, FileAccess.ReadWrite, FileShare.Read, _BUFFER_SIZE)
			End If

			'Open temp file
			Try
				' FileMode.Create truncates anything left in the temporary file.
				myTempStream = New FileStream(myTempFile.TempFileName, FileMode.Create, FileAccess.Write, FileShare.Read, _BUFFER_SIZE)
			Catch ex As Exception
				excp = ex

				'As the temporary file failed to open, try to close the opened destination file
				Try
					myDestinationStream.Close()
					myTempStream.Close()
				Catch
					'Suppress exceptions during cleanup
				End Try

				Throw New TransactedFileException(TransactedFileExceptionTypes.TemporaryFileAccessFailure, excp)
			End Try

			'Load destination file content to temp file
			If (mode = TransactedFileWriterModes.OpenExisting) Then
				' Only needed for OpenExisting, because a new destination is empty and already
				' matches the truncated temp file. UpdateTempFile closes the temp stream when
				' done.
				Try
					UpdateTempFile()
				Catch
					myDestinationStream.Close()
					myTempFile.Dispose()
					Throw
				End Try
			End If
		End Sub

#End Region

#Region "Methods"

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Starts a new transaction.
		''' </summary>
		''' <returns>Name of the temporary file.</returns>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Function BeginTransaction() As String
			'Check file status
			If myTransactionActive = True Then
				Throw New TransactedFileException(TransactedFileExceptionTypes.TransactionAlreadyActive)
			End If

			'Close temp file
			If myTempStream IsNot Nothing Then
				' Closing the temp stream lets the caller open the temp file by name during the
				' transaction. EndTransaction reopens it.
				myTempStream.Close()
				myTempStream = Nothing
			End If

			'Set new file status
			myTransactionActive = True

			Return myTempFile.TempFileName
		End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Ends the active transaction according to the requested disposition action.
		''' </summary>
		''' <param name="action">End disposition action to perform.</param>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Sub EndTransaction(ByVal action As TransactionEndTypes)
			Dim excp As Exception

			myDestinationFileOffline = False

			'Check file status
			If Not (myTransactionActive) Then
				Throw New TransactedFileException(TransactedFileExceptionTypes.NoTransactionIsActive)
			End If

			Try
				' Commit writes the temp content to the destination. Rollback reloads the
				' destination into temp, discarding the caller's edits. Release keeps the temp
				' content and leaves the destination untouched. Any other value just ends the
				' transaction.
				If (action = TransactionEndTypes.Commit) Then
					'Open temp file in read/write mode
					myTempStream = New FileStream(myTempFile.TempFileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read, _BUFFER_SIZE)

					'Update the destination file
					UpdateDestinationFile()
				ElseIf (action = TransactionEndTypes.Rollback) Then
					'Open temp file (truncate it)
					myTempStream = New FileStream(myTempFile.TempFileName, FileMode.Create, FileAccess.Write, FileShare.Read, _BUFFER_SIZE)

					'Load destination file content
					UpdateTempFile()
				ElseIf (action = TransactionEndTypes.Release) Then
					'Open temp file (resource content)
					myTempStream = New FileStream(myTempFile.TempFileName, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read, _BUFFER_SIZE)
				End If

				'Set new status
				myTransactionActive = False
			Catch ex As Exception
				excp = ex

				' A failed commit leaves the transaction active, so the caller can retry the
				' commit or roll back. Rollback and Release end the transaction even on failure.
				If (action = TransactionEndTypes.Commit) Then
					'Failed to open temporary file, close and release resource
					If Not (myTempStream Is Nothing) Then
						myTempStream.Close()
						myTempStream = Nothing
					End If
				Else
					'Set new status
					myTransactionActive = False
				End If

				'Indicate that the destination file is unavailable
				If (TypeOf (excp) Is TransactedFileException) Then
					' Only DestinationNotAvailable and DestinationFileLockTimeout mark the
					' destination offline. The original exception is rethrown unchanged.
					myDestinationFileOffline = CType(excp, TransactedFileException).IsDestinationFileOffline
					Throw
				Else
					' Any other failure is wrapped as TransactionEndFailure, with the cause as
					' inner exception.
					Throw New TransactedFileException(TransactedFileExceptionTypes.TransactionEndFailure, excp)
				End If
			End Try
		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Close the transacted file writer object.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Sub Close()
			'Close destination file and release object reference
			If Not (myDestinationStream Is Nothing) Then
				myDestinationStream.Close()
				myDestinationStream = Nothing
				' An empty name marks the writer as closed.
				myDestinationFileName = ""
			End If

			'Close temp file, delete it and release object reference
			If Not (myTempStream Is Nothing) Then
				myTempStream.Close()
				myTempStream = Nothing
			End If

			If Not (myTempFile Is Nothing) Then
				myTempFile.Dispose()
				myTempFile = Nothing
			End If
		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Updates the temp file by coping the contents from the destination file.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Sub UpdateTempFile()
			' VB array bounds are inclusive, so this holds 4097 bytes. Each read uses at most 4096
			' of them.
			Dim chunk(_BUFFER_SIZE) As Byte
			Dim size As Integer

			'Reopen the temp file if a previous update closed it
			If Not myTempStream.CanWrite Then
				myTempStream = New FileStream(myTempFile.TempFileName, FileMode.Create, FileAccess.Write, FileShare.Read, _BUFFER_SIZE)
			End If

			'Move to the starting point of both files
			myDestinationStream.Seek(0, SeekOrigin.Begin)
			myTempStream.Seek(0, SeekOrigin.Begin)

			'Truncate temporary file
			myTempStream.SetLength(myDestinationStream.Length)

			Try
				'Read from the destination stream and write data to the temp stream
				size = myDestinationStream.Read(chunk, 0, _BUFFER_SIZE)
				' Read returns 0 only at end of stream. A short read still writes exactly size
				' bytes.
				While (size <> 0)
					myTempStream.Write(chunk, 0, size)
					size = myDestinationStream.Read(chunk, 0, _BUFFER_SIZE)
				End While

				myTempStream.Flush()
			Catch ex As Exception
				Throw New TransactedFileException(TransactedFileExceptionTypes.UpdateTempFileFailure, ex)
			Finally
				' The temp stream is closed here even on success, so it must be reopened before it
				' is used again.
				myTempStream.Close()
			End Try
		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Updates the destination file.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Private Sub UpdateDestinationFile()
			Dim chunk(_BUFFER_SIZE) As Byte
			Dim size As Integer
			Dim lockEnabled As Boolean = False
			Dim destinationLength As Long
			' This is a count of retries, not seconds: 120 attempts with a 500 ms sleep give about
			' 60 seconds before DestinationFileLockTimeout.
			Dim lockTimeout As Integer = 120

			Try
				destinationLength = myDestinationStream.Length
			Catch ex As Exception
				'Destination file previously closed due to lock failure, try re-open it
				Try
					' Reopens the destination by the old stream's name. If that fails, the first
					' exception is reported as DestinationNotAvailable, which marks the
					' destination offline.
					myDestinationStream = New FileStream(myDestinationStream.Name, FileMode.Open, FileAccess.ReadWrite, FileShare.Read, _BUFFER_SIZE)
					destinationLength = myDestinationStream.Length
				Catch
					Throw New TransactedFileException(TransactedFileExceptionTypes.DestinationNotAvailable, ex)
				End Try
			End Try

			Try
				'Lock the destination file
				While True
					Try
						' The lock covers the destination's length before truncation. Other
						' processes cannot access that range while it is held.
						myDestinationStream.Lock(0, destinationLength)
						lockEnabled = True
						Exit While
					Catch ioexcp As System.IO.IOException
						If (lockTimeout > 0) Then
							'Assume that another process is doing a copy operation
							System.Threading.Thread.Sleep(500)
							lockTimeout -= 1
						Else
							'Destination file is locked by another process
							Throw New TransactedFileException(TransactedFileExceptionTypes.DestinationFileLockTimeout, ioexcp)
						End If
					End Try
				End While

				'Move to the starting point of both files
				myDestinationStream.Seek(0, SeekOrigin.Begin)

				'Truncate the destination file
				Try
					' Resizes the destination to the temp length before copying, so no old tail
					' remains. An IOException here is reported as NotEnoughDiscSpace.
					myDestinationStream.SetLength(myTempStream.Length)
				Catch ioexcp As System.IO.IOException
					Throw New TransactedFileException(TransactedFileExceptionTypes.NotEnoughDiscSpace, ioexcp)
				End Try
				myTempStream.Seek(0, SeekOrigin.Begin)

				'Read from the temp stream and write data to the destination stream
				size = myTempStream.Read(chunk, 0, _BUFFER_SIZE)
				While (size <> 0)
					myDestinationStream.Write(chunk, 0, size)
					size = myTempStream.Read(chunk, 0, _BUFFER_SIZE)
				End While

				myDestinationStream.Flush()
			Catch fexcp As TransactedFileException
				' Exceptions of this library pass through so their kind survives, such as a lock
				' timeout or lack of disk space. Everything else becomes
				' UpdateDestinationFileFailure.
				Throw
			Catch ex As Exception
				Throw New TransactedFileException(TransactedFileExceptionTypes.UpdateDestinationFileFailure, ex)
			Finally
				'Unlock the destination file
				If (lockEnabled = True) Then
					' Unlock must use the same offset and length as Lock, which is why the
					' pre-truncation destinationLength is kept.
					myDestinationStream.Unlock(0, destinationLength)
					lockEnabled = False
				End If
			End Try
		End Sub

#End Region

	End Class
End Namespace
