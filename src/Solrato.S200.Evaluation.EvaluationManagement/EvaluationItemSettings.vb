' Pairs an XML settings section with an optional temporary file that is opened twice, once for
' writing and once for reading, so binary data written through Writer can be read back through
' Reader. Reader flushes the writer first, so buffered bytes are visible to reads. CloseFile
' releases both streams and the temp file, and Dispose calls it only once.
#Region "Imports"
Imports Solrato.ExceptionManagement
Imports Solrato.XmlManagement
Imports System.IO
Imports Solrato.IO
#End Region

Public Class EvaluationItemSettings
	Implements IDisposable
	' Public properties

#Region "New"

	Public Sub New(ByVal section As XmlSection, ByVal createFile As Boolean)
		_section = section
		If createFile Then
			_tempFile = New TempFile("eis")
			' Both opens use FileShare.ReadWrite, which lets the second handle open while the
			' first still holds the same file for writing.
			_writer = New BinaryWriter(File.Open(_tempFile.TempFileName, FileMode.OpenOrCreate, FileAccess.Write, FileShare.ReadWrite))
			_reader = New BinaryReader(File.Open(_tempFile.TempFileName, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite))
		Else
			_tempFile = Nothing
			_writer = Nothing
			_reader = Nothing
		End If
	End Sub

	Public Sub New(ByVal section As XmlSection)
		Me.New(section, True)
	End Sub

#End Region

	Public ReadOnly Property Section() As XmlSection
		Get
			Return _section
		End Get
	End Property

	Public ReadOnly Property Writer() As BinaryWriter
		Get
			Return _writer
		End Get
	End Property

	Public ReadOnly Property Reader() As BinaryReader
		Get
			If Not _writer Is Nothing Then
				_writer.Flush()
			End If
			Return _reader
		End Get
	End Property

	Public ReadOnly Property HasBinaryData() As Boolean
		Get
			' Goes through Reader, so the writer is flushed first. The result is False when no
			' file was created or after CloseFile.
			Return (Not Reader Is Nothing AndAlso Reader.BaseStream.Length > 0)
		End Get
	End Property

	Public ReadOnly Property FileName() As String
		Get
			If Not _tempFile Is Nothing Then
				Return _tempFile.TempFileName
			End If
			Return Nothing
		End Get
	End Property

	Private disposedValue As Boolean = False        ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Dispose(False) skips CloseFile but still drops the references.
		If Not Me.disposedValue Then
			If disposing Then
				CloseFile()
			End If

			' Do not free unmanaged resources because there are none
			_writer = Nothing
			_reader = Nothing
			_tempFile = Nothing

		End If
		Me.disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	''' <summary>
	''' Can be called repeatedly, because each field is set to Nothing once released. Afterwards
	''' Writer, Reader and FileName all return Nothing.
	''' </summary>
	Public Sub CloseFile()
		If Not _writer Is Nothing Then
			_writer.Close()
			_writer = Nothing
		End If
		If Not _reader Is Nothing Then
			_reader.Close()
			_reader = Nothing
		End If
		If Not _tempFile Is Nothing Then
			_tempFile.Dispose()
			_tempFile = Nothing
		End If
	End Sub

	' Private data

	Private _section As XmlSection
	Private _tempFile As TempFile
	Private _reader As BinaryReader
	Private _writer As BinaryWriter

End Class
