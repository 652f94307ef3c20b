' Holds metadata about one result file: its name and location, control software and instrument
' details, run date, cycle count, chip information, file tags and notebook text. Derived classes
' fill most fields directly. Only the file name, notebook and chip can be changed through the
' friend setters, and file tags are never assigned here. Creation time and size are read from disk
' on every access, while the stored size is captured once by SetFileName. Disposing releases the
' chip information and the file tags.
Option Strict On
Option Explicit On
Imports System
Imports System.IO

Public MustInherit Class ResultFileInformationItemBase
    Implements IDisposable

#Region " Member variables "

    Protected _resultFileName As String = ""
    Protected _resultFileFullName As String = ""
    Protected _resultFilePath As String = ""
    ''' <summary>
    ''' Captured once by SetFileName. ResultFileSize does not use this value and rereads the file
    ''' instead.
    ''' </summary>
    Protected _resultFileSize As Integer
    Protected _fileType As String = ""
    Protected _controlSoftwareName As String = ""
    Protected _controlSoftwareVersion As String = ""
    Protected _instrumentProcessingUnit As String = ""
    Protected _instrumentId As String = ""
    Protected _instrumentIFC As String = ""
    ''' <summary>
    ''' Assigning Nothing gives Date's default value, the minimum date, until a derived class sets
    ''' it.
    ''' </summary>
    Protected _runDate As Date = Nothing
    Protected _numberOfCycles As Integer
    Protected _chipInformation As ChipInformationBase
    Protected _fileTags As FileTagItemCollectionBase
    Protected _notebook As String = ""

#End Region

#Region " Constructor "

    Protected Friend Sub New()

        ' Nothing to do.

    End Sub

#End Region

#Region " Protected friend methods "

    Protected Friend Sub SetFileName(ByVal fileName As String)

        ' FileInfo resolves a relative name against the current directory. Reading Length throws
        ' FileNotFoundException if the file does not exist.
        Dim fileInfo As New FileInfo(fileName)

        _resultFileName = fileInfo.Name
        _resultFileFullName = fileInfo.FullName
        _resultFilePath = fileInfo.DirectoryName
        ' CInt throws OverflowException for files larger than Integer.MaxValue bytes, roughly 2
        ' GB.
        _resultFileSize = CInt(fileInfo.Length)

    End Sub

    Protected Friend Sub SetNotebook(ByVal notebookText As String)

        _notebook = notebookText

    End Sub

    Protected Friend Sub SetChipInformation(ByVal chip As ChipInformationBase)

        _chipInformation = chip

    End Sub

#End Region

#Region " Public properties "

    Public ReadOnly Property FileType() As String
        Get
            Return _fileType
        End Get
    End Property

    Public ReadOnly Property ResultFileName() As String
        Get
            Return _resultFileName
        End Get
    End Property

    Public ReadOnly Property ResultFileFullName() As String
        Get
            Return _resultFileFullName
        End Get
    End Property

    Public ReadOnly Property ResultFilePath() As String
        Get
            Return _resultFilePath
        End Get
    End Property

    Public ReadOnly Property ResultFileCreationTime() As DateTime
        Get
            ' A new FileInfo is created on every read, so the value reflects the file as it is on
            ' disk at call time.
            Dim file As New System.IO.FileInfo(_resultFileFullName)

            Return file.CreationTime
        End Get
    End Property

    Public ReadOnly Property NumberOfCycles() As Integer
        Get
            Return _numberOfCycles
        End Get
    End Property

    Public ReadOnly Property ResultFileSize() As Long
        Get
            ' Returns a Long read from disk at call time, so it can differ from the stored
            ' _resultFileSize. It throws FileNotFoundException if the file is gone.
            Dim file As New System.IO.FileInfo(_resultFileFullName)

            Return (file.Length)

        End Get
    End Property

    Public ReadOnly Property ControlSoftwareName() As String
        Get
            Return _controlSoftwareName
        End Get
    End Property

    Public ReadOnly Property ControlSoftwareVersion() As String
        Get
            Return _controlSoftwareVersion
        End Get
    End Property

    Public ReadOnly Property InstrumentProcessingUnit() As String
        Get
            Return _instrumentProcessingUnit
        End Get
    End Property

    Public ReadOnly Property InstrumentId() As String
        Get
            Return _instrumentId
        End Get
    End Property

    Public ReadOnly Property InstrumentIFC() As String
        Get
            Return _instrumentIFC
        End Get
    End Property

    Public ReadOnly Property RunDate() As Date
        Get

            Return _runDate

        End Get
    End Property

    Public ReadOnly Property ChipInformation() As ChipInformationBase
        Get
            Return _chipInformation
        End Get
    End Property

    Public ReadOnly Property FileTags() As FileTagItemCollectionBase

        Get
            Return _fileTags
        End Get
    End Property

    Public ReadOnly Property Notebook() As String
        Get
            Return _notebook
        End Get
    End Property

#End Region

#Region " IDisposable "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Chip information and file tags are owned by this object and are disposed here.
                ' Callers must not keep using them after this object is disposed.
                If Not _chipInformation Is Nothing Then
                    _chipInformation.Dispose()
                    _chipInformation = Nothing
                End If
                If Not _fileTags Is Nothing Then
                    _fileTags.Dispose()
                    _fileTags = Nothing
                End If
            End If
        End If
        ' The flag is set even when disposing is False, so a later Dispose(True) releases nothing.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
