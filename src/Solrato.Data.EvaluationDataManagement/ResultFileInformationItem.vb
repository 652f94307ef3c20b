' Holds the descriptive information of one result file and moves it between three sources.
' OpenResultFile reads it from an open result block through BData2 calls, and SaveEvaluationFile
' writes it into an evaluation storage. OpenEvaluationFile and OpenEvaluationOldT100File read it
' back from such a storage. The notebook, file tags and chip information travel with it in each
' direction, while the evaluation readers take the software, instrument, run date and file type
' values from the environment variable collection. The project file name and folder live only
' here: GetEvaluationStream writes them into the Evaluation stream and ParseEvaluationStream
' restores them.
Option Explicit On 

Imports Solrato.Data.DataManagementBase

Public Class ResultFileInformationItem
    Inherits ResultFileInformationItemBase

    ''' <summary>
    ''' Both project fields are filled either by OpenResultFile from its arguments or by
    ''' ParseEvaluationStream from a saved stream.
    ''' </summary>
    Private _projectFileName As String = ""
    Private _projectFileFolder As String = ""

    ''' <summary>
    ''' Keys of the key=value lines in the Evaluation stream; GetEvaluationStream writes them and
    ''' ParseEvaluationStream matches them in its Select Case.
    ''' </summary>
    Private Const RESULTFILE_NAME As String = "FileName"
    Private Const RESULTFILE_PATH As String = "FilePath"
    Private Const RESULTFILE_SIZE As String = "FileSize"
    Private Const RESULTFILE_CREATE_DATE As String = "FileCreateDate"
    Private Const RESULTFILE_NO_CYCLES As String = "NoCycles"
    Private Const PROJECTFILE_NAME As String = "ProjectFileName"
    Private Const PROJECTFILE_FOLDER As String = "ProjectFileFolder"

#Region "Constructor"
    ''' <summary>
    ''' Creates empty tag and chip containers so that FileTags and ChipInformation can be filled by
    ''' whichever Open method runs next.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

        _fileTags = New FileTagItemCollection
        _chipInformation = New ChipInformation
    End Sub
#End Region

    ''' <summary>
    ''' Fills the fields from the result block in a fixed sequence: notebook, file tags, seven
    ''' description entries, cycle count and finally chip information. A BData error other than the
    ''' tolerated codes raises a BDataException and leaves the fields read so far in place.
    ''' </summary>
    Friend Sub OpenResultFile(ByVal resultBlockHandle As Integer, _
                              ByVal fileName As String, _
                              ByVal projectFileName As String, _
                              ByVal projectFilePath As String)
        Dim num As Integer
        Dim runDate As String

        SetFileName(fileName)

        _projectFileName = projectFileName
        _projectFileFolder = projectFilePath

        ' The first dRFLoadNotebook call passes a length of 0 and serves as a size query. A
        ' positive result sizes the buffer for the second call, -42 is treated as an empty
        ' notebook, and any other value throws.
        Dim notebookBuffer As String = New String(Chr(0), 32)
        num = BData2.dRFLoadNotebook(resultBlockHandle, notebookBuffer, 0)
        If num > 0 Then
            _notebook = New String(Chr(0), num)
            ' The notebook keeps the full length returned by the size query; it is not cut to the
            ' second call's result.
            num = BData2.dRFLoadNotebook(resultBlockHandle, _notebook, _notebook.Length)
            If num < 0 Then
                Throw New BDataException(num, "dRFLoadNotebook")
            End If
        ElseIf num = -42 Then
            _notebook = ""
        Else
            Throw New BDataException(num, "dRFLoadNotebook")
        End If

        Me.FileTags.OpenResultFile(resultBlockHandle)

        ' Description types 2 to 6 fill the software and instrument fields, type 7 holds the run
        ' date and type 1 the file type.
        _controlSoftwareName = ReadResultFileDescription(resultBlockHandle, 2)
        _controlSoftwareVersion = ReadResultFileDescription(resultBlockHandle, 3)
        _instrumentProcessingUnit = ReadResultFileDescription(resultBlockHandle, 4)
        _instrumentId = ReadResultFileDescription(resultBlockHandle, 5)
        _instrumentIFC = ReadResultFileDescription(resultBlockHandle, 6)
        runDate = ReadResultFileDescription(resultBlockHandle, 7)
        ' The run date text is an OLE Automation date number parsed with invariant culture, so a
        ' value such as 1.5 means one and a half days after the OA base date. An empty entry
        ' leaves the default Date value.
        If runDate.Length > 0 Then
            _runDate = Date.FromOADate(Double.Parse(runDate, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo))
        Else
            _runDate = New Date
        End If
        _fileType = ReadResultFileDescription(resultBlockHandle, 1)

        ' Info item 2 is written into _numberOfCycles by reference; -74 is tolerated and read as
        ' zero cycles.
        num = BData2.dRFGetInfo(resultBlockHandle, 2, _numberOfCycles)
        If num < 0 Then
            If num = -74 Then
                _numberOfCycles = 0
            Else
                Throw New BDataException(num, "dRFGetInfo")
            End If
        End If

        Me.ChipInformation.OpenResultFile(resultBlockHandle)
    End Sub

    ''' <summary>
    ''' Reads one description entry into a 100-character buffer and returns the first num
    ''' characters, where num is the count dRFGetDesc returns. Both -74 and a count of 0 give an
    ''' empty string, and any other negative count throws.
    ''' </summary>
    Private Function ReadResultFileDescription(ByVal resultBlockHandle As Integer, _
                             ByVal descriptionType As Integer) As String
        Dim num As Integer
        Dim chars As String

        chars = New String(Chr(0), 100)
        num = BData2.dRFGetDesc(resultBlockHandle, descriptionType, chars, chars.Length)
        If num < 0 Then
            If num = -74 Then
                Return ""
            Else
                Throw New BDataException(num, "dRFGetDesc")
            End If
        End If

        If num = 0 Then
            Return ""
        End If

        Return chars.Substring(0, num)
    End Function

    ''' <summary>
    ''' Writes the file tags, then the Notebook stream only when it is non-empty, then the
    ''' Evaluation stream and the chip information, all into one storage. OpenEvaluationFile reads
    ''' the same stream names and treats a missing Notebook as empty, so skipping an empty one still
    ''' round-trips.
    ''' </summary>
    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        Me.FileTags.SaveEvaluationFile(storageHandle)
        If _notebook.Length > 0 Then
            Util.SaveStream(storageHandle, "Notebook", _notebook)
        End If
        Util.SaveStream(storageHandle, "Evaluation", GetEvaluationStream)
        Me.ChipInformation.SaveEvaluationFile(storageHandle)
    End Sub

    ''' <summary>
    ''' Reads the older evaluation layout: the tags get both handles, while the notebook, the
    ''' "_FileInfo " stream (its name as written, with the trailing space) and the chip information
    ''' come from fileStorageHandle. The fields not held in that stream are taken from
    ''' environmentVariables.
    ''' </summary>
    Friend Sub OpenEvaluationOldT100File(ByVal storageHandle As Integer, _
                                         ByVal fileStorageHandle As Integer, _
                                         ByVal environmentVariables As EnvironmentVariableItemCollection)
        Dim stream As String
        Dim runDate As String = ""

        Me.FileTags.OpenEvaluationOldT100File(storageHandle, fileStorageHandle)

        'The file notebook is a string stream which is stored in the evaluation file 
        'directly under the name 'Notebook' in the file storage area.
        stream = ""
        If Util.LoadStream(fileStorageHandle, "Notebook", stream) = True Then
            _notebook = stream
        Else
            ' it should be possible to open a file without a notebook
            _notebook = ""
        End If

        stream = ""
        ' A missing info stream is not an error; the parsed fields then keep the values they
        ' already had.
        If Util.LoadStream(fileStorageHandle, "_FileInfo ", stream) = True Then
            ParseEvaluationStream(stream)
        End If

        Me.ChipInformation.OpenEvaluationFile(fileStorageHandle)

        environmentVariables.GetValue(EnvironmentVariableKeys.ControlSoftwareName, _controlSoftwareName)
        environmentVariables.GetValue(EnvironmentVariableKeys.ControlSoftwareVersion, _controlSoftwareVersion)
        environmentVariables.GetValue(EnvironmentVariableKeys.InstrumentProcessingUnit, _instrumentProcessingUnit)
        environmentVariables.GetValue(EnvironmentVariableKeys.InstrumentId, _instrumentId)
        environmentVariables.GetValue(EnvironmentVariableKeys.InstrumentIFC, _instrumentIFC)
        environmentVariables.GetValue(EnvironmentVariableKeys.ResulfFileTime, runDate)
        ' The run date from the environment variables is parsed as an invariant-culture OLE
        ' Automation date number.
        _runDate = Date.FromOADate(Double.Parse(runDate, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo))
        environmentVariables.GetValue(EnvironmentVariableKeys.ResultFileType, _fileType)
    End Sub

    ''' <summary>
    ''' Counterpart of SaveEvaluationFile. It reads FileTags, Notebook, Evaluation and the chip
    ''' information from one storage handle, then sets the software, instrument, run date and file
    ''' type fields from environmentVariables, because the storage does not hold them.
    ''' </summary>
    Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer, _
                                  ByVal environmentVariables As EnvironmentVariableItemCollection)
        Dim stream As String
        Dim runDate As String = ""

        Me.FileTags.OpenEvaluationFile(storageHandle)

        'The file notebook is a string stream which is stored in the evaluation file 
        'directly under the name 'Notebook' in the file storage area.
        stream = ""
        If Util.LoadStream(storageHandle, "Notebook", stream) = True Then
            _notebook = stream
        Else
            ' it should be possible to open a file without a notebook
            _notebook = ""
        End If

        stream = ""
        If Util.LoadStream(storageHandle, "Evaluation", stream) = True Then
            ParseEvaluationStream(stream)
        End If

        Me.ChipInformation.OpenEvaluationFile(storageHandle)

        environmentVariables.GetValue(EnvironmentVariableKeys.ControlSoftwareName, _controlSoftwareName)
        environmentVariables.GetValue(EnvironmentVariableKeys.ControlSoftwareVersion, _controlSoftwareVersion)
        environmentVariables.GetValue(EnvironmentVariableKeys.InstrumentProcessingUnit, _instrumentProcessingUnit)
        environmentVariables.GetValue(EnvironmentVariableKeys.InstrumentId, _instrumentId)
        environmentVariables.GetValue(EnvironmentVariableKeys.InstrumentIFC, _instrumentIFC)
        environmentVariables.GetValue(EnvironmentVariableKeys.ResulfFileTime, runDate)
        _runDate = Date.FromOADate(Double.Parse(runDate, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo))
        environmentVariables.GetValue(EnvironmentVariableKeys.ResultFileType, _fileType)
    End Sub


    ''' <summary>
    ''' Builds the Evaluation stream as LF-separated key=value lines, starting with Version=1 and
    ''' ending without a trailing LF; for example the cycle line reads NoCycles=12 when
    ''' _numberOfCycles is 12.
    ''' </summary>
    Private Function GetEvaluationStream() As String
        Dim sVal As New System.Text.StringBuilder
        'For version control
        sVal.Append("Version=1")
        sVal.Append(vbLf)
        sVal.Append(RESULTFILE_NAME)
        sVal.Append("=")
        sVal.Append(_resultFileName)
        sVal.Append(vbLf)
        sVal.Append(RESULTFILE_PATH)
        sVal.Append("=")
        sVal.Append(_resultFilePath)
        sVal.Append(vbLf)
        sVal.Append(RESULTFILE_SIZE)
        sVal.Append("=")
        sVal.Append(_resultFileSize)
        sVal.Append(vbLf)
        sVal.Append(RESULTFILE_NO_CYCLES)
        sVal.Append("=")
        sVal.Append(_numberOfCycles)
        sVal.Append(vbLf)
        sVal.Append(PROJECTFILE_NAME)
        sVal.Append("=")
        sVal.Append(_projectFileName)
        sVal.Append(vbLf)
        sVal.Append(PROJECTFILE_FOLDER)
        sVal.Append("=")
        sVal.Append(_projectFileFolder)

        Return sVal.ToString
    End Function

    ''' <summary>
    ''' Splits on LF and cuts each line at its first "=", so the value may itself contain "=":
    ''' "FileName=a=b" sets _resultFileName to "a=b". Because pos &gt; 0 is required, lines without
    ''' "=" or with an empty key are skipped. Unknown keys, including Version, are ignored, and keys
    ''' absent from the stream leave their fields unchanged.
    ''' </summary>
    Private Sub ParseEvaluationStream(ByVal stream As String)
        Dim pos As Integer
        Dim tag As String
        Dim value As String
        Dim currentLine As String

        For Each currentLine In stream.Split(vbLf)
            pos = currentLine.IndexOf("=")
            If pos > 0 Then
                tag = currentLine.Substring(0, pos)
                value = currentLine.Substring(pos + 1)
                Select Case tag
                    Case RESULTFILE_NAME
                        _resultFileName = value
                    Case RESULTFILE_PATH
                        _resultFilePath = value
                    Case RESULTFILE_SIZE
                        ' Integer.Parse throws on a non-numeric size or cycle value.
                        _resultFileSize = Integer.Parse(value)
                    Case RESULTFILE_NO_CYCLES
                        _numberOfCycles = Integer.Parse(value)
                    Case PROJECTFILE_NAME
                        _projectFileName = value
                    Case PROJECTFILE_FOLDER
                        _projectFileFolder = value
                End Select
            End If
        Next
    End Sub

#Region "Properties"
    Public ReadOnly Property FileTags() As FileTagItemCollection
        Get
            Return _fileTags
        End Get
    End Property

    Public ReadOnly Property ChipInformation() As ChipInformation
        Get
            Return _chipInformation
        End Get
    End Property

    Public ReadOnly Property ResultFileSize() As Integer
        Get
            Return _resultFileSize
        End Get
    End Property
    Public ReadOnly Property ProjectFileName() As String
        Get
            Return _projectFileName
        End Get
    End Property
    Public ReadOnly Property ProjectFileFolder() As String
        Get
            Return _projectFileFolder
        End Get
    End Property
#End Region
End Class
