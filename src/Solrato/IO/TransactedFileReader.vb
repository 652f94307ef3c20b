Imports System.IO

Namespace IO
	''' <summary>
	'''   Class that implements a transacted file data retrieval process with ACID properties.
	''' </summary>
	''' <remarks>
	'''   Data is getting from the source file to a temporary file. This is done without
	'''   any locking of the source file. The temp file is then exposed to the application
	'''   for data retrieval. Data in the temp file can be update by the client, but such
	'''   changes will never get back to the source file.
	''' </remarks>
	Public Class TransactedFileReader

#Region "Declarations"

		'Member fields
		Protected mySourceFileName As String
		''' <summary>
		''' Created per instance in the constructor with the prefix "btr".
		''' </summary>
		Protected myTempFile As TempFile
		Protected mySourceStream As FileStream
		Protected myTempStream As FileStream

		'Constants
		Private Const _BUFFER_SIZE As Integer = 4096

#End Region

#Region "Methods"

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Test if file access is possible.
		''' </summary>
		''' <param name="fileName">Name of file to be tested.</param>
		''' <param name="desiredAccess">Desired access to tested file.</param>
		''' <param name="share">Desired share mode of tested file.</param>
		''' <remarks>
		'''   This method returns <b>True</b> if access is possible or
		'''   <b>False</b> otherwise.
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Shared Function TestFileAccess(ByVal fileName As String, ByVal desiredAccess As FileAccess, ByVal share As FileShare) As Boolean
			Try
				' The stream is opened and closed at once. Any exception, including a missing file
				' or a bad path, counts as no access.
				Dim fs As New FileStream(fileName, FileMode.Open, desiredAccess, share)
				fs.Close()
			Catch
				Return False
			End Try

			Return True
		End Function

		''' <summary>
		'''   Test if Read-Only File Access is possible.
		''' </summary>
		''' <param name="fileName">Name of the file to be tested.</param>
		''' <returns><b>True</b> if access is possible, otherwise <b>False</b></returns>
		Public Shared Function IsExclusiveFileReadAccessPossible(ByVal fileName As String) As Boolean
			' With FileShare.None the open succeeds only if no other open handle conflicts with
			' exclusive read access.
			Return TestFileAccess(fileName, FileAccess.Read, FileShare.None)
		End Function

		Public Shared Function IsSharedFileReadAccessPossible(ByVal fileName As String) As Boolean
			' FileShare.ReadWrite tolerates other readers and writers. The open fails only if
			' another handle denies read sharing or the file cannot be opened.
			Return TestFileAccess(fileName, FileAccess.Read, FileShare.ReadWrite)
		End Function

#End Region

#Region "Properties"

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Gets the source file.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public ReadOnly Property SourceFile() As String
			Get
				Return mySourceFileName
			End Get
		End Property

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Gets the temp file.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public ReadOnly Property TempFileName() As String
			Get
				Return myTempFile.TempFileName
			End Get
		End Property


#End Region

#Region "Constructors"

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Create a new instance.
		''' </summary>
		''' <param name="sourceFileName">Name of the source file.</param>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Sub New(ByVal sourceFileName As String)
			Dim excp As Exception

			'Open source file
			myTempFile = New TempFile("btr")
			mySourceFileName = sourceFileName
			' Read-only access with FileShare.ReadWrite never locks the source. Other processes
			' can keep reading and writing it for the lifetime of this reader.
			mySourceStream = New FileStream(sourceFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, _BUFFER_SIZE)

			'Open temp file
			Try
				myTempStream = New FileStream(myTempFile.TempFileName, FileMode.Create, FileAccess.Write, FileShare.Read, _BUFFER_SIZE)
			Catch ex As Exception
				excp = ex

				'As the temporary file failed to open, try to close the opened source file
				Try
					mySourceStream.Close()
					myTempStream.Close()
				Catch
					'Suppress exceptions during cleanup
				End Try

				' The original exception is kept as inner exception.
				Throw New TransactedFileException(TransactedFileExceptionTypes.TemporaryFileAccessFailure, excp)
			End Try

			'Load source file content to temp file
			Try
				UpdateTempFile()
			Catch
				Close()
				Throw
			End Try
		End Sub

#End Region

#Region "Methods"

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Close the transacted file reader object.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Sub Close()
			'Close source file and release object reference
			If Not (mySourceStream Is Nothing) Then
				mySourceStream.Close()
				mySourceStream = Nothing
				' An empty name marks the reader as closed.
				mySourceFileName = ""
			End If

			'Close temp file, delete it and release object reference
			If Not (myTempStream Is Nothing) Then
				myTempStream.Close()
				myTempStream = Nothing

				myTempFile.Dispose()
				myTempFile = Nothing
			End If
		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Updates the temp file by coping the contents from the source file.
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
			mySourceStream.Seek(0, SeekOrigin.Begin)
			myTempStream.Seek(0, SeekOrigin.Begin)

			'Truncate temporary file
			myTempStream.SetLength(mySourceStream.Length)

			Try
				'Read from the source stream and write data to the temp stream
				size = mySourceStream.Read(chunk, 0, _BUFFER_SIZE)
				While (size <> 0)
					myTempStream.Write(chunk, 0, size)
					size = mySourceStream.Read(chunk, 0, _BUFFER_SIZE)
				End While

				myTempStream.Flush()
			Catch ex As Exception
				Throw New TransactedFileException(TransactedFileExceptionTypes.UpdateTempFileFailure, ex)
			Finally
				' The temp stream is always closed here, even on success. The caller reads the
				' snapshot through TempFileName.
				myTempStream.Close()
			End Try
		End Sub

#End Region

	End Class
End Namespace
