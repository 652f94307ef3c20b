' Keeps one DataManagerItem per result file and builds shared state from them: numerical and text
' keyword names, curve names grouped by curve type, a total cycle count and a dirty flag.
' OpenResultFile adds one item at a time and rebuilds that state. OpenEvaluationFile and
' OpenEvaluationOldT100File first read keyword lists from the DataManager stream. They then load
' numbered sub-storages until the storage open reports -42. SaveEvaluationFile writes each item to
' "_DataManager n" and then writes the key=value DataManager stream. During load and save, each
' cycle-ready event from an item is turned into a FileIOProgress percentage against
' _totalNumberOfCycles, so that total is set before any item loads.
Imports System.Runtime.InteropServices
Imports Solrato.Data.DataManagementBase
Imports System.Collections.Generic

'-----------------------------------------------------------------------
Public Class EvaluationDataManager : Implements IDisposable
    ''' <summary>
    ''' The percentage comes from one of two places: it is forwarded from the item's own percentage
    ''' during OpenResultFile, or it is computed from cycles ready against the total during an
    ''' evaluation load or save.
    ''' </summary>
    Public Event FileIOProgress(ByVal percentProgress As Integer)
    ''' <summary>
    ''' Raised only through RaiseCycleIncludeStateChanged, which other Friend code calls.
    ''' </summary>
    Public Event CycleIncludeStateChanged(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal newIncludeState As Boolean)

    ''' <summary>
    ''' OpenResultFile gives each new item the number Count + 1 and then reads it back with
    ''' Item(Count).
    ''' </summary>
    Private _dataManagers As New DataManagerItemCollection
    ''' <summary>
    ''' Assigned the integers 0 and 1, which convert to False and True.
    ''' </summary>
    Private _dirty As Boolean

    ''' <summary>
    ''' AddTextKeyword removes a name from the numerical list, and AddNumericalKeyword skips names
    ''' already in this list, so through those helpers text classification wins over numerical.
    ''' </summary>
    Private _textKeywordNames As New List(Of String)
    Private _numericalKeywordNames As New List(Of String)

    Private _updatePending As Boolean
    Private _autoUpdate As Boolean

    ''' <summary>
    ''' Denominator of the progress percentage in FileProgressCycleReadyHandler, and written to the
    ''' DataManager stream as TotalNumberOfCycles.
    ''' </summary>
    Private _totalNumberOfCycles As Integer
    ''' <summary>
    ''' Reset to 0 at the start of each evaluation load or save, so progress restarts from zero.
    ''' </summary>
    Private _numberOfCyclesReady As Integer

    ''' <summary>
    ''' Always stored trimmed, and written only when it is not empty.
    ''' </summary>
    Private _customRptSettings As String = ""

    Private Const _VERSION As String = "Version"
    ''' <summary>
    ''' Keys of the key=value lines in the DataManager stream, matched by the open methods and
    ''' written by SaveEvaluationFile.
    ''' </summary>
    Private Const _TEXT_KEYWORD_NAMES As String = "TextKeywordNames"
    Private Const _NUMERICAL_KEYWORD_NAMES As String = "NumericalKeywordNames"
    Private Const _TOTAL_NUMBER_OF_CYCLES As String = "TotalNumberOfCycles"

#Region "Public sub routines"

    ''' <summary>
    ''' Disposes the items and sets the collection and keyword lists to Nothing, so the instance is
    ''' not usable for loading afterwards. A later Dispose skips the collection because of the null
    ''' check.
    ''' </summary>
    Public Sub Close()
        If _dataManagers IsNot Nothing Then _dataManagers.Dispose()
        _dataManagers = Nothing
        _textKeywordNames = Nothing
        _numericalKeywordNames = Nothing
        _dirty = 0
    End Sub

    ''' <summary>
    ''' The progress handler is attached only while the item opens, and Finally removes it even if
    ''' the open throws. The item joins the collection only when its open returns normally.
    ''' </summary>
    Public Sub OpenResultFile(ByVal fileName As String, Optional ByVal projectFileName As String = "", Optional ByVal projectFilePath As String = "")
        Dim newDataManager As New DataManagerItem(Me.NumberOfResultFiles + 1)
        AddHandler newDataManager.FileProgressPercentage, AddressOf FileProgressPercentageHandler
        Try
            newDataManager.OpenResultFile(fileName, projectFileName, projectFilePath)
        Finally
            RemoveHandler newDataManager.FileProgressPercentage, AddressOf FileProgressPercentageHandler
        End Try

        _dataManagers.Add(newDataManager)

        'recalculate total number of cycles
        _totalNumberOfCycles = 0
        ' The total is summed again over every item rather than adding only the new one. For
        ' example, items with 4 and 6 cycles give 10.
        Dim dataManagerItem As DataManagerItem
        For Each dataManagerItem In _dataManagers
            _totalNumberOfCycles += dataManagerItem.Cycles.Count
        Next

        ' Count now equals the new item's number, so only the newly added file's keywords are
        ' classified.
        UpdateListOfNumericalKeywords(_dataManagers.Count)
        UpdateListOfCurveNames()
        If Me.NumberOfResultFiles = 1 Then
            _dirty = 0
        Else
            _dirty = 0
        End If
    End Sub

    ''' <summary>
    ''' Opens FileInfo_1, FileInfo_2 and so on in turn, and returns the sum of the cycle counts
    ''' parsed from their FileInfo streams. The loop ends at the first number whose open
    ''' fails with -42. Any other failure raises BDataException. If no storage holds the stream,
    ''' the result is 0.
    ''' </summary>
    Private Function GetNumberOfCyclesForAllFiles(ByVal rootStorageHandle As Integer) As Integer
        Dim eventLogStorageHandle As Integer
        Dim sBuffer As String = ""
        Dim fileNumber As Integer
        Dim lengthEventLog As Integer

        fileNumber = 1
        Do
            ' Storage names are "FileInfo_" followed by the number, for example "FileInfo_1".
            eventLogStorageHandle = Bdata2.dStgOpen(rootStorageHandle, "FileInfo_" & fileNumber, Bdata2.OpenModes.CFstgRead)
            If eventLogStorageHandle = 0 Then
                If Bdata2.dGetLastErr() = -42 Then
                    Exit Do
                Else
                    Throw New BDataException(Bdata2.dGetLastErr(), "dStgOpen")
                End If
            End If
            Try
                sBuffer = ""
                If Util.LoadStream(eventLogStorageHandle, FileHandlingsConstants.STREAM_FILEINFO, sBuffer) Then
                    ParseFileInfoStream(lengthEventLog, sBuffer)
                End If
            Finally
                ' Closed in Finally, so a parse error in the stream still releases the storage
                ' handle.
                Bdata2.dStgClose(eventLogStorageHandle)
            End Try
            fileNumber = fileNumber + 1
        Loop
        Return lengthEventLog
    End Function

    ''' <summary>
    ''' Each LF-separated line is split at its first "=". Lines with no key (the "=" at position 0
    ''' or absent) are skipped. Keys matching NoCycles, ignoring case, add their value to the ByRef
    ''' total. For example, "NoCycles=5" with a running total of 3 gives 8. A value that is not an
    ''' integer makes Integer.Parse throw.
    ''' </summary>
    Private Sub ParseFileInfoStream(ByRef numberOfCycles As Integer, ByVal stream As String)
        Dim streamRow As String
        Dim splitPoint As Integer
        Dim data As String
        Dim id As String
        For Each streamRow In stream.Split(Chr(10))
            splitPoint = streamRow.IndexOf("=")
            If splitPoint > 0 Then
                id = streamRow.Substring(0, splitPoint)
                data = streamRow.Substring(splitPoint + 1)
                If StrComp(id, "NoCycles", CompareMethod.Text) = 0 Then
                    numberOfCycles += Integer.Parse(data)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keyword names are appended to the lists without clearing them first. The cycle total comes
    ''' from the FileInfo streams, not from a TotalNumberOfCycles key.
    ''' </summary>
    Public Sub OpenEvaluationOldT100File(ByVal rootStorageHandle As Integer)
        Dim newDataManager As DataManagerItem
        Dim fileStorageHandle As Integer
        Dim fileNumber As Integer
        Dim streamKey As String
        Dim buffer As String = ""
        Dim streamData As String
        Dim index As Integer
        Dim line As String
        _numberOfCyclesReady = 0

        Util.LoadStream(rootStorageHandle, FileHandlingsConstants.STREAM_DATA_MANAGER, buffer)
        For Each line In buffer.Split(Chr(10))
            index = line.IndexOf("=")
            If index > 0 Then
                streamKey = line.Substring(0, index)
                streamData = line.Substring(index + 1)
                Select Case streamKey
                    Case _NUMERICAL_KEYWORD_NAMES
                        'Read default numerical keywords
                        _numericalKeywordNames.AddRange(streamData.Split(";"))

                    Case _TEXT_KEYWORD_NAMES
                        'Read default text keywords
                        _textKeywordNames.AddRange(streamData.Split(";"))

                End Select
            End If
        Next

        'calculate total number of cycles
        _totalNumberOfCycles = GetNumberOfCyclesForAllFiles(rootStorageHandle)

        'Read data files
        fileNumber = 1
        Do
            ' Each FileInfo_n storage is opened a second time here, now to load the item rather
            ' than to count its cycles.
            fileStorageHandle = Bdata2.dStgOpen(rootStorageHandle, "FileInfo_" & fileNumber, Bdata2.OpenModes.CFstgRead)
            If fileStorageHandle = 0 Then
                If Bdata2.dGetLastErr() = -42 Then
                    Exit Do
                Else
                    Throw New BDataException(Bdata2.dGetLastErr(), "dStgOpen")
                End If
            End If
            Try
                ' Each item takes its FileInfo_n index as its number. It is added only if its
                ' open returns without throwing.
                newDataManager = New DataManagerItem(fileNumber)
                AddHandler newDataManager.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
                Try
                    ' The item gets both the root handle and its own FileInfo_n handle.
                    newDataManager.OpenEvaluationOldT100File(rootStorageHandle, fileStorageHandle)
                    _dataManagers.Add(newDataManager)
                Finally
                    RemoveHandler newDataManager.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
                End Try
            Finally
                Bdata2.dStgClose(fileStorageHandle)
            End Try
            fileNumber = fileNumber + 1
        Loop

        UpdateListOfCurveNames()
        ' The buffer is reused from the DataManager read, so the LoadStream result alone decides
        ' which branch runs.
        If Util.LoadStream(rootStorageHandle, FileHandlingsConstants.STREAM_CUSTOM_REPORT_POINTS, buffer) Then
            _customRptSettings = buffer.Trim()
        Else
            _customRptSettings = ""
        End If
        _dirty = 0
    End Sub

    ''' <summary>
    ''' Same flow as the old format, except that the total comes from the TotalNumberOfCycles key
    ''' and items come from "_DataManager n" storages. If that key is missing, the total keeps its
    ''' previous value.
    ''' </summary>
    Public Sub OpenEvaluationFile(ByVal rootStorageHandle As Integer)
        Dim newDataManager As DataManagerItem
        Dim dataManagerStorageHandle As Integer
        Dim dataManagerNumber As Integer
        Dim streamKey As String
        Dim buffer As String = ""
        Dim streamData As String
        Dim index As Integer
        Dim line As String

        _numberOfCyclesReady = 0

        Util.LoadStream(rootStorageHandle, FileHandlingsConstants.STREAM_DATA_MANAGER, buffer)
        For Each line In buffer.Split(Chr(10))
            index = line.IndexOf("=")
            If index > 0 Then
                streamKey = line.Substring(0, index)
                streamData = line.Substring(index + 1)
                Select Case streamKey
                    Case _NUMERICAL_KEYWORD_NAMES
                        'Read default numerical keywords
                        _numericalKeywordNames.AddRange(streamData.Split(";"))

                    Case _TEXT_KEYWORD_NAMES
                        'Read default text keywords
                        _textKeywordNames.AddRange(streamData.Split(";"))

                    Case _TOTAL_NUMBER_OF_CYCLES
                        ' Integer.Parse throws if the stored value is not an integer.
                        _totalNumberOfCycles = Integer.Parse(streamData)
                End Select
            End If
        Next

        dataManagerNumber = 1
        Do
            ' Matches the "_DataManager " & n names that SaveEvaluationFile writes, so items
            ' reload in the order they were saved.
            dataManagerStorageHandle = Bdata2.dStgOpen(rootStorageHandle, "_DataManager " & dataManagerNumber, Bdata2.OpenModes.CFstgRead)
            If dataManagerStorageHandle = 0 Then
                If Bdata2.dGetLastErr() = -42 Then
                    Exit Do
                Else
                    Throw New BDataException(Bdata2.dGetLastErr(), "dStgOpen")
                End If
            End If
            Try
                newDataManager = New DataManagerItem(dataManagerNumber)
                AddHandler newDataManager.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
                Try
                    newDataManager.OpenEvaluationFile(dataManagerStorageHandle)
                    _dataManagers.Add(newDataManager)
                Finally
                    RemoveHandler newDataManager.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
                End Try
            Finally
                Bdata2.dStgClose(dataManagerStorageHandle)
            End Try
            dataManagerNumber = dataManagerNumber + 1
        Loop

        UpdateListOfCurveNames()
        If Util.LoadStream(rootStorageHandle, FileHandlingsConstants.STREAM_CUSTOM_REPORT_POINTS, buffer) Then
            _customRptSettings = buffer.Trim()
        Else
            _customRptSettings = ""
        End If
        _dirty = 0
    End Sub

    ''' <summary>
    ''' Items are written to "_DataManager 1" through "_DataManager n" in collection order. Unlike
    ''' loading, any open failure here throws.
    ''' </summary>
    Public Sub SaveEvaluationFile(ByVal rootStorageHandle As Integer)
        _numberOfCyclesReady = 0
        Dim i As Integer = 1
        Dim dataManagerItem As DataManagerItem
        For Each dataManagerItem In _dataManagers
            Dim dataManagerStorageHandle As Integer

            dataManagerStorageHandle = Bdata2.dStgOpen(rootStorageHandle, "_DataManager " & i, Bdata2.OpenModes.cFStgWrite Or Bdata2.OpenModes.cFStgReadWrite)
            If dataManagerStorageHandle = 0 Then
                Throw New BDataException(Bdata2.dGetLastErr(), "dStgOpen")
            End If
            Try
                AddHandler dataManagerItem.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
                Try
                    dataManagerItem.SaveEvaluationFile(dataManagerStorageHandle)
                Finally
                    RemoveHandler dataManagerItem.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
                End Try
            Finally
                Bdata2.dStgClose(dataManagerStorageHandle)
            End Try
            i = i + 1
        Next

        'Create table text
        Dim datamanagerTableText As New Text.StringBuilder
        ' With numerical keywords Temp and Flow, no text keywords and 12 cycles, the stream
        ' becomes "Version=1", LF, "NumericalKeywordNames=Temp;Flow", LF,
        ' "TotalNumberOfCycles=12".
        datamanagerTableText.Append("Version=1")
        If _numericalKeywordNames.Count > 0 Then
            datamanagerTableText.Append(Chr(10))
            datamanagerTableText.Append("NumericalKeywordNames=")
            Dim keywordName As String
            For Each keywordName In _numericalKeywordNames
                datamanagerTableText.Append(keywordName & ";")
            Next
            ' Drops the trailing ";" left by the loop. The Count check above ensures at least one
            ' character was appended.
            datamanagerTableText.Remove(datamanagerTableText.Length - 1, 1)
        End If
        If _textKeywordNames.Count > 0 Then
            datamanagerTableText.Append(Chr(10))
            datamanagerTableText.Append("TextKeywordNames=")
            Dim keywordName As String
            For Each keywordName In _textKeywordNames
                datamanagerTableText.Append(keywordName & ";")
            Next
            datamanagerTableText.Remove(datamanagerTableText.Length - 1, 1)
        End If
        datamanagerTableText.Append(Chr(10))
        datamanagerTableText.Append(_TOTAL_NUMBER_OF_CYCLES)
        datamanagerTableText.Append("=")
        ' The integer is appended in decimal form, which the open path parses back with
        ' Integer.Parse.
        datamanagerTableText.Append(_totalNumberOfCycles)

        Util.SaveStream(rootStorageHandle, FileHandlingsConstants.STREAM_DATA_MANAGER, datamanagerTableText.ToString)

        If Not String.IsNullOrEmpty(_customRptSettings) Then
            Util.SaveStream(rootStorageHandle, FileHandlingsConstants.STREAM_CUSTOM_REPORT_POINTS, _customRptSettings)
        End If

        _dirty = 0
    End Sub

    '-----------------------------------------------------------------------
    Public Property CustomReportPoints() As String
        Get
            Return _customRptSettings
        End Get
        Set(ByVal value As String)
            _customRptSettings = value.Trim()
        End Set
    End Property

    '-----------------------------------------------------------------------
    Friend Sub SetNumericalKeywordNames(ByVal newList As List(Of String))
        _numericalKeywordNames.Clear()
        _numericalKeywordNames.AddRange(newList)
        _textKeywordNames.Clear()
        Dim allKeywordNames As List(Of String) = GetAllKeywordNames()
        Dim keywordName As String
        For Each keywordName In allKeywordNames
            If Not _numericalKeywordNames.Contains(keywordName) Then
                _textKeywordNames.Add(keywordName)
            End If
        Next

    End Sub

    '-----------------------------------------------------------------------
    Private Sub UpdateListOfNumericalKeywords(ByVal newFileNumber As Integer)
        ' Only the first curve of each cycle classifies keywords: a key ending in "#" is
        ' numerical, with the "#" removed, and any other key is text. For example, "Temp#" adds
        ' Temp as numerical. Afterwards the "#" is stripped from every curve's keys so that the
        ' stored keys match the names in the lists.
        Dim newDataManager As DataManagerItem = _dataManagers.Item(newFileNumber)
        Dim first As Boolean
        For Each newCycle As CycleItem In newDataManager.Cycles
            first = True
            For Each curveItem As CurveItem In newCycle.Curves
                If first Then
                    For Each newKeyword As KeywordItem In curveItem.KeyWords
                        If newKeyword.Key.EndsWith("#") Then
                            AddNumericalKeyword(newKeyword.Key.Substring(0, newKeyword.Key.Length - 1))
                        Else
                            AddTextKeyword(newKeyword.Key)
                        End If
                    Next
                    first = False
                End If
                For Each newKeyword As KeywordItem In curveItem.KeyWords
                    If newKeyword.Key.EndsWith("#") Then
                        newKeyword.SetKey(newKeyword.Key.Substring(0, newKeyword.Key.Length - 1))
                    End If
                Next
                ' Called after each curve's keys may have been renamed by SetKey.
                curveItem.KeyWords.UpdateKeys()
            Next
        Next
    End Sub

    Private Sub AddTextKeyword(ByVal keywordKey As String)
        If _numericalKeywordNames.Contains(keywordKey) Then
            _numericalKeywordNames.Remove(keywordKey)
        End If
        If Not _textKeywordNames.Contains(keywordKey) Then
            _textKeywordNames.Add(keywordKey)
        End If
    End Sub

    Private Sub AddNumericalKeyword(ByVal keywordKey As String)
        If Not _numericalKeywordNames.Contains(keywordKey) And Not _textKeywordNames.Contains(keywordKey) Then
            _numericalKeywordNames.Add(keywordKey)
        End If
    End Sub

    ''' <summary>
    ''' Collects distinct keys in first-seen order, reading one curve per cycle through AnyCurve.
    ''' </summary>
    Private Function GetAllKeywordNames() As List(Of String)
        Dim allKeywordNames As New List(Of String)
        For Each dataManagerItem As DataManagerItem In _dataManagers
            For Each newCycle As CycleItem In dataManagerItem.Cycles
                For Each newKeyword As KeywordItem In newCycle.Curves.AnyCurve.KeyWords
                    If Not allKeywordNames.Contains(newKeyword.Key) Then
                        allKeywordNames.Add(newKeyword.Key)
                    End If
                Next
            Next
        Next
        Return allKeywordNames
    End Function

    Private _activeCurveNames As New List(Of String)
    Private _referenceCurveNames As New List(Of String)
    Private _referenceSubtractedCurveNames As New List(Of String)
    Private _correctedCurveNames As New List(Of String)
    Private _undefinedCurveNames As New List(Of String)

    '-----------------------------------------------------------------------
    Friend Sub UpdateListOfCurveNames()
        _activeCurveNames.Clear()
        _referenceCurveNames.Clear()
        _referenceSubtractedCurveNames.Clear()
        _correctedCurveNames.Clear()
        _undefinedCurveNames.Clear()

        For Each dataManagerItem As DataManagerItem In _dataManagers
            For Each cycleItem As CycleItem In dataManagerItem.Cycles
                For Each curveItem As CurveItem In cycleItem.Curves
                    Select Case curveItem.Type
                        Case CurveType.Active
                            If Not _referenceCurveNames.Contains(curveItem.Name) Then
                                If Not _activeCurveNames.Contains(curveItem.Name) Then
                                    _activeCurveNames.Add(curveItem.Name)
                                End If
                            End If
                        Case CurveType.Reference
                            If Not _activeCurveNames.Contains(curveItem.Name) Then
                                If Not _referenceCurveNames.Contains(curveItem.Name) Then
                                    _referenceCurveNames.Add(curveItem.Name)
                                End If
                            End If
                        Case CurveType.ReferenceSubtracted
                            If Not _referenceSubtractedCurveNames.Contains(curveItem.Name) Then
                                _referenceSubtractedCurveNames.Add(curveItem.Name)
                            End If
                        Case CurveType.Corrected
                            If Not _correctedCurveNames.Contains(curveItem.Name) Then
                                _correctedCurveNames.Add(curveItem.Name)
                            End If
                        Case Else
                            If Not _undefinedCurveNames.Contains(curveItem.Name) Then
                                _undefinedCurveNames.Add(curveItem.Name)
                            End If
                    End Select
                Next
            Next
        Next

        _activeCurveNames.Sort()
        _referenceCurveNames.Sort()
        _referenceSubtractedCurveNames.Sort()
        _correctedCurveNames.Sort()
        _undefinedCurveNames.Sort()
    End Sub

#End Region 'Public sub routines

#Region "Public properties"

    Public ReadOnly Property NumberOfResultFiles() As Integer
        Get
            Return _dataManagers.Count
        End Get
    End Property

    Public ReadOnly Property Dirty() As Boolean
        Get
            Return _dirty
        End Get
    End Property

    ''' <summary>
    ''' Returns the live collection, unlike the Friend name lists, which return copies.
    ''' </summary>
    Public ReadOnly Property DataManagers() As DataManagerItemCollection
        Get
            Return _dataManagers
        End Get
    End Property

#End Region 'Public properties

#Region "Friend properties"
    Friend ReadOnly Property NumericalKeywordNames() As List(Of String)
        Get
            ' A copy, so callers cannot change the internal list.
            Return New List(Of String)(_numericalKeywordNames)
        End Get
    End Property
    Friend ReadOnly Property ActiveCurveNames() As List(Of String)
        Get
            Return New List(Of String)(_activeCurveNames)
        End Get
    End Property
    Friend ReadOnly Property ReferenceCurveNames() As List(Of String)
        Get
            Return New List(Of String)(_referenceCurveNames)
        End Get
    End Property
    Friend ReadOnly Property ReferenceSubtractedCurveNames() As List(Of String)
        Get
            Return New List(Of String)(_referenceSubtractedCurveNames)
        End Get
    End Property
    Friend ReadOnly Property CorrectedCurveNames() As List(Of String)
        Get
            Return New List(Of String)(_correctedCurveNames)
        End Get
    End Property
    Friend ReadOnly Property UndefinedCurveNames() As List(Of String)
        Get
            Return New List(Of String)(_undefinedCurveNames)
        End Get
    End Property

#End Region 'Friend properties

#Region "Public functions"
    ''' <summary>
    ''' Each reader and modifier is built around this instance and so works on its live state.
    ''' </summary>
    Public Function GetDataReader() As DataReader
        Return New DataReader(Me)
    End Function

    '-----------------------------------------------------------------------
    Public Function GetDataModifier() As DataModifier
        Return New DataModifier(Me)
    End Function

    '-----------------------------------------------------------------------
    Public Function GetCustomRptDataModifier() As CustomRptDataModifier
        Return New CustomRptDataModifier(Me)
    End Function

    '-----------------------------------------------------------------------
    Public Function GetKeywordTableDataModifier() As KeywordTableDataModifier
        Return New KeywordTableDataModifier(Me)
    End Function

#End Region 'Public functions

#Region "Friend subroutines"

    '-----------------------------------------------------------------------
    Friend Sub MakeDirty()
        ' Cleared again by the open and save methods.
        _dirty = 1
    End Sub

#End Region 'Friend subroutines

#Region "Private sub-routines"

    '-----------------------------------------------------------------------
    Private Sub FileProgressPercentageHandler(ByVal percentage As Double)
        ' The Double is converted to the Integer event argument by rounding to the nearest whole
        ' number.
        RaiseEvent FileIOProgress(percentage)
    End Sub

    Private Sub FileProgressCycleReadyHandler()
        _numberOfCyclesReady += 1
        ' For example, 3 of 12 cycles ready gives 100 * 3 / 12 = 25.
        RaiseEvent FileIOProgress(100 * _numberOfCyclesReady / _totalNumberOfCycles)
    End Sub

    '-----------------------------------------------------------------------
    Friend Sub RaiseCycleIncludeStateChanged(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal newIncludeState As Boolean)
        RaiseEvent CycleIncludeStateChanged(fileNumber, cycleNumber, newIncludeState)
    End Sub

#End Region 'Private sub-routines

#Region "IDisposable Support"
    ''' <summary>
    ''' Disposes the items but, unlike Close, keeps the collection and keyword list references.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _dataManagers IsNot Nothing Then _dataManagers.Dispose()
    End Sub
#End Region

End Class
