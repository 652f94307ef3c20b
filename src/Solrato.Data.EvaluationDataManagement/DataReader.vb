' Answers read-only queries about the result files held by an EvaluationDataManager. Each file is
' a DataManagerItem whose cycles hold curves and injections, and each curve holds keywords and
' report points. The selection queries form a chain: GetCycles filters cycles by a DataSelection,
' GetCurves and GetInjections filter within those cycles, and GetReportPoints filters within the
' selected curves, so every cycle-level rule applies further down too. Name lists, per-file
' accessors, a tooltip builder and a tab-separated report point table all use the same traversal.
' File numbers are 1-based; the result file, environment variable, app data stream and chip
' accessors throw DataManagementException outside 1 to NumberOfResultFiles, while GetCycle,
' GetCurve and GetConcentrationUnit return Nothing instead.
Option Strict On
Option Explicit On

Imports System.Text
Imports System.Globalization

Imports Solrato.Data

''' <summary>
''' Holds no data of its own; every query walks the manager at call time, so results reflect
''' whatever the manager contains at that moment.
''' </summary>
Public Class DataReader

#Region " Private members "

    ''' <summary>
    ''' The manager whose DataManagers collection, result file count and curve name lists every
    ''' query below reads.
    ''' </summary>
    Private _data As EvaluationDataManager

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Only code in the same assembly can create a reader, always bound to one manager for its
    ''' lifetime.
    ''' </summary>
    Friend Sub New(ByVal data As EvaluationDataManager)
        Me._data = data
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Builds a new flat list on each call, file by file in DataManagers order and cycle by cycle
    ''' within each file; adding to or removing from the returned list leaves the manager untouched.
    ''' </summary>
    Public ReadOnly Property Cycles() As List(Of CycleItem)
        Get
            Dim allCycles As New List(Of CycleItem)

            For Each dm As DataManagerItem In Me._data.DataManagers
                For Each c As CycleItem In dm.Cycles
                    allCycles.Add(c)
                Next c
            Next dm

            Return allCycles
        End Get
    End Property

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Collects distinct curve names over every cycle of every file. The dictionary compares
    ''' without regard to case, so 'Fc=1' and 'FC=1' count once and the first spelling met is kept;
    ''' the result is then sorted with the default string comparison.
    ''' </summary>
    Public Function CurveNames() As List(Of String)
        Dim names As List(Of String)

        Dim dic As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)

        For Each dm As DataManagerItem In Me._data.DataManagers
            For Each cycle As CycleItem In dm.Cycles
                For Each curve As CurveItem In cycle.Curves
                    If Not dic.ContainsKey(curve.Name) Then
                        dic.Add(curve.Name, curve.Name)
                    End If
                Next curve
            Next cycle
        Next dm

        names = New List(Of String)(dic.Values)
        names.Sort()

        Return names
    End Function

    ''' <summary>
    ''' Unlike the parameterless overload, duplicates are found with case-sensitive List.Contains,
    ''' and names keep the order GetCurves returns them in, unsorted.
    ''' </summary>
    Public Function CurveNames(ByVal selection As DataSelection) As List(Of String)
        Dim names As New List(Of String)

        For Each curve As CurveItem In GetCurves(selection)
            If Not names.Contains(curve.Name) Then
                names.Add(curve.Name)
            End If
        Next curve

        Return names
    End Function

    Public Function ReportPointNames() As List(Of String)
        ' Passes a freshly constructed DataSelection, so which report points are covered depends
        ' on that selection's defaults.
        Return ReportPointNames(New DataSelection)
    End Function

    ''' <summary>
    ''' Distinct report point names in first-seen order across the report points GetReportPoints
    ''' selects; the duplicate test is case-sensitive.
    ''' </summary>
    Public Function ReportPointNames(ByVal selection As DataSelection) As List(Of String)
        Dim names As New List(Of String)

        For Each reportPoint As ReportPointItem In GetReportPoints(selection)
            If Not names.Contains(reportPoint.Name) Then
                names.Add(reportPoint.Name)
            End If
        Next reportPoint

        Return names
    End Function

    ''' <summary>
    ''' Same approach as the parameterless CurveNames: case-insensitive de-duplication over the
    ''' injections of all cycles of all files, followed by a sort.
    ''' </summary>
    Public Function InjectionNames() As List(Of String)
        Dim names As New List(Of String)
        Dim dic As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)

        For Each dm As DataManagerItem In Me._data.DataManagers
            For Each cycle As CycleItem In dm.Cycles
                For Each inj As InjectionItem In cycle.Injections
                    If Not dic.ContainsKey(inj.Name) Then
                        dic.Add(inj.Name, inj.Name)
                    End If
                Next inj
            Next cycle
        Next dm

        names.AddRange(dic.Values)
        names.Sort()

        Return names
    End Function

    ''' <summary>
    ''' Gathers keyword keys from every curve of every cycle. Unlike the curve and injection name
    ''' lists, matching is case-sensitive and the result keeps first-seen order without sorting.
    ''' </summary>
    Public Function KeywordNames() As List(Of String)
        Dim names As New List(Of String)

        For Each dm As DataManagerItem In Me._data.DataManagers
            For Each c As CycleItem In dm.Cycles
                For Each cv As CurveItem In c.Curves
                    For Each kw As KeywordItem In cv.KeyWords
                        If Not names.Contains(kw.Key) Then
                            names.Add(kw.Key)
                        End If
                    Next kw
                Next cv
            Next c
        Next dm

        Return names
    End Function

    ''' <summary>
    ''' GetReportPointTable uses this list to decide which keyword values are reformatted as
    ''' numbers.
    ''' </summary>
    Public Function NumericalKeywordNames() As List(Of String)
        Return Me._data.NumericalKeywordNames
    End Function

    ''' <summary>
    ''' Takes one of three paths depending on the selection: all files and cycles, all cycles of the
    ''' listed file numbers, or only the listed cycle ids. On every path a cycle is kept only if all
    ''' cycle ASPs are selected or its CycleASP shares at least one bit with selection.CycleASPs.
    ''' For example, 4 And 6 gives 4 &gt; 0 and keeps the cycle, while 1 And 6 gives 0 and drops it.
    ''' </summary>
    Public Function GetCycles(ByVal selection As DataSelection) As List(Of CycleItem)
        Dim selectedCycles As New List(Of CycleItem)
        Dim cycleIds As New List(Of CycleId)

        ' The full scan needs both flags; all cycles combined with specific file numbers takes the
        ' second branch.
        If selection.AllCyclesSelected And selection.AllFileNumbersSelected Then
            ' All cycles of all datamanagers
            For Each dm As DataManagerItem In Me._data.DataManagers
                For Each c As CycleItem In dm.Cycles
                    If selection.AllCycleASPsSelected Or (c.CycleASP And selection.CycleASPs) > 0 Then
                        selectedCycles.Add(c)
                    End If
                Next c
            Next dm
        ElseIf selection.AllCyclesSelected Then
            ' All cycles of some datamanagers
            For Each fn As Integer In selection.FileNumbers
                ' File numbers are looked up in the order of selection.FileNumbers, so cycles come
                ' out grouped in that order.
                Dim dm As DataManagerItem = Me._data.DataManagers.Item(fn)
                For Each c As CycleItem In dm.Cycles
                    If selection.AllCycleASPsSelected Or (c.CycleASP And selection.CycleASPs) > 0 Then
                        selectedCycles.Add(c)
                    End If
                Next c
            Next fn
        Else
            ' Specific cycles of specific datamanagers
            cycleIds = selection.CycleIds
            ' The file lookup below reruns only when the file number changes between consecutive
            ' ids. An ordering that keeps the ids of one file together therefore means one lookup
            ' per file.
            cycleIds.Sort()
            ' Starting from Integer.MaxValue makes the first id differ from the remembered file
            ' number, which forces the initial lookup.
            Dim fileNumber As Integer = Integer.MaxValue
            Dim dm As DataManagerItem = Nothing
            For Each id As CycleId In cycleIds
                If Not (fileNumber = id.FileNumber) Then
                    fileNumber = id.FileNumber
                    dm = Me._data.DataManagers.Item(fileNumber)
                End If
                ' When the file or cycle lookup yields Nothing, that id is skipped rather than
                ' ending the whole query.
                If dm IsNot Nothing Then
                    Dim c As CycleItem = dm.Cycles.Item(id.CycleNumber)
                    If c IsNot Nothing Then
                        If selection.AllCycleASPsSelected Or (c.CycleASP And selection.CycleASPs) > 0 Then
                            selectedCycles.Add(c)
                        End If
                    End If
                End If
            Next id
        End If

        Return selectedCycles
    End Function

    ''' <summary>
    ''' Works on the cycles from GetCycles. With all curves selected, each cycle's curves are taken
    ''' in the cycle's own order. Otherwise curves are looked up for each name in
    ''' selection.CurveNames, so output follows that list and names absent from a cycle are skipped.
    ''' CurveTypes of 0 means no type filter; any other value keeps curves whose Type shares a bit
    ''' with it.
    ''' </summary>
    Public Function GetCurves(ByVal selection As DataSelection) As List(Of CurveItem)
        Dim curves As New List(Of CurveItem)

        For Each cycle As CycleItem In Me.GetCycles(selection)
            If selection.AllCurvesSelected Then
                For Each curve As CurveItem In cycle.Curves
                    If selection.CurveTypes = 0 Or (curve.Type And selection.CurveTypes) > 0 Then
                        curves.Add(curve)
                    End If
                Next curve
            Else
                For Each curveName As String In selection.CurveNames
                    Dim curve As CurveItem = cycle.Curves.Item(curveName)
                    If curve IsNot Nothing Then
                        If selection.CurveTypes = 0 Or (curve.Type And selection.CurveTypes) > 0 Then
                            curves.Add(curve)
                        End If
                    End If
                Next curveName
            End If
        Next cycle

        Return curves
    End Function

    ''' <summary>
    ''' Same pattern one level down: the report points of every curve GetCurves selects, either all
    ''' of them or those named in selection.ReportPointNames in that list's order, skipping names a
    ''' curve lacks.
    ''' </summary>
    Public Function GetReportPoints(ByVal selection As DataSelection) As List(Of ReportPointItem)
        Dim reportPoints As New List(Of ReportPointItem)

        For Each curve As CurveItem In Me.GetCurves(selection)
            If selection.AllReportPointsSelected Then
                For Each reportPoint As ReportPointItem In curve.ReportPoints
                    reportPoints.Add(reportPoint)
                Next reportPoint
            Else
                For Each reportPointName As String In selection.ReportPointNames
                    Dim reportPoint As ReportPointItem = Nothing
                    reportPoint = curve.ReportPoints.Item(reportPointName)
                    If reportPoint IsNot Nothing Then
                        reportPoints.Add(reportPoint)
                    End If
                Next reportPointName
            End If
        Next curve

        Return reportPoints
    End Function

    ''' <summary>
    ''' Mirrors GetCurves for injections but never consults the curve part of the selection, only
    ''' the cycle filter and the injection names.
    ''' </summary>
    Public Function GetInjections(ByVal selection As DataSelection) As List(Of InjectionItem)
        Dim injections As New List(Of InjectionItem)

        For Each c As CycleItem In Me.GetCycles(selection)
            If selection.AllInjectionsSelected Then
                For Each i As InjectionItem In c.Injections
                    injections.Add(i)
                Next i
            Else
                For Each injName As String In selection.InjectionNames
                    Dim i As InjectionItem = c.Injections.Item(injName)
                    If i IsNot Nothing Then
                        injections.Add(i)
                    End If
                Next injName
            End If
        Next c

        Return injections
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a List(Of String) containing the concentration units for each file number. 
    ''' Blank unit for file numbers with no unit. 
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function GetConcentrationUnits() As List(Of String)
        ' Entry i - 1 holds the unit of file i, so the list has exactly NumberOfResultFiles
        ' entries and is empty when no files are loaded.
        Dim units As String
        Dim concentrationUnits As New List(Of String)

        For i As Integer = 1 To Me.NumberOfResultFiles
            units = Me.GetConcentrationUnit(i)
            ' Nothing becomes an empty string, so callers can index and concatenate without null
            ' checks.
            If units Is Nothing Then
                concentrationUnits.Add("")
            Else
                concentrationUnits.Add(units)
            End If
        Next i
        Return concentrationUnits
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the concentration unit of the file specified by the fileNumber.
    ''' </summary>
    ''' <param name="fileNumber"></param>
    ''' <param name="curveName"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' The curveName is not used.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetConcentrationUnit(ByVal fileNumber As Integer, Optional ByVal curveName As String = Nothing) As String
        ' Unlike the accessors that call TestFileNumber, a file lookup that yields Nothing returns
        ' Nothing here; so does a file without a ConcUnit file tag.
        Dim dataManager As DataManagerItem = _data.DataManagers.Item(fileNumber)

        If dataManager Is Nothing Then
            Return Nothing
        End If

        Dim result As FileTagItem = dataManager.FileTags.Item(FileTagType.ConcUnit)

        If result Is Nothing Then
            Return Nothing
        End If

        Return result.Value
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the tooltip information for the sensogram control to use.
    ''' </summary>
    ''' <param name="fileNumber">File Number</param>
    ''' <param name="cycleNumber"> Cycle Number</param>
    ''' <param name="curveName"> Curve Name</param>
    ''' <returns>states cycle type</returns>
    ''' -----------------------------------------------------------------------------
    Public Function GetTooltipText(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String) As String
        ' Builds a tooltip for one curve: a header line, then for sample-like cycles optional
        ' capture and sample lines with a concentration, or a fixed label for conditioning and
        ' solvent correction cycles.
        Dim text As String

        ' Setting file number (if more than one file!)
        Dim sFile As String
        ' The file number appears only when several files are loaded: file 2, cycle 5, curve
        ' 'Fc=1' gives '#2-5: Fc=1', while with one file it is '#5: Fc=1'.
        If NumberOfResultFiles > 1 Then
            sFile = "#" & CStr(fileNumber) & "-" & CStr(cycleNumber) & ": " & curveName
        Else
            sFile = "#" & CStr(cycleNumber) & ": " & curveName
        End If

        ' Get cycle type and act appropriately
        Dim cycle As CycleItem = Me._data.DataManagers.Item(fileNumber).Cycles.Item(cycleNumber)

        ' The cycle was looked up without range checks, so the file and cycle numbers must name an
        ' existing cycle.
        Select Case cycle.CycleASP
            Case CycleASP.Sample, CycleASP.ControlSample, CycleASP.StartUp, CycleASP.Calibration
                ' List sample name and concentration (and unit) in tooltip
                Dim curve As CurveItem
                Dim keyword As KeywordItem
                Dim sConc As String
                Dim sUnit As String
                Dim sSample As String

                ' get capture information if available
                Try
                    curve = cycle.Curves.Item(curveName)
                    ' The sample name is read at the curve's first sample injection; when no such
                    ' keyword is returned, the tooltip is the header line alone.
                    keyword = curve.GetKeyword(KeywordType.SampleName, curve.FirstSampleInjectionName)
                    If Not keyword Is Nothing Then
                        ' Only the first keyword shaped like 'Capture...Solution' that belongs to
                        ' the curve's first capture injection is shown, so a curve with several
                        ' capture steps reports a single solution.
                        For Each k As KeywordItem In curve.KeyWords
                            ' only take the solution which is active during the sample name keyword
                            If k.Key.StartsWith("Capture") AndAlso k.Key.EndsWith("Solution") AndAlso VerifyKeywordIsInFirstCaptureInjection(k.Key, curve) Then
                                sFile = sFile & vbLf & "Capture=" & k.Value.Trim
                                Exit For
                            End If
                        Next
                        sSample = keyword.Value.Trim

                        ' get concentration information if available
                        keyword = curve.GetKeyword(KeywordType.SampleConc, curve.FirstSampleInjectionName)
                        If Not keyword Is Nothing Then
                            sConc = keyword.Value
                            If sConc.Length > 0 Then
                                ' Val reads the leading number and ToString drops trailing zeros,
                                ' so '0.0100' becomes 0.01 and is printed in the current culture's
                                ' format. An empty value skips the concentration part entirely.
                                sConc = Val(sConc).ToString
                                ' The unit may be Nothing, which the & operator renders as empty
                                ' text.
                                sUnit = Me.GetConcentrationUnit(fileNumber)
                                text = sFile & vbLf & "Sample=" & sSample & ", Conc=" & sConc & " " & sUnit
                            Else
                                text = sFile & vbLf & "Sample=" & sSample
                            End If
                        Else
                            text = sFile & vbLf & "Sample=" & sSample
                        End If
                    Else
                        text = sFile
                    End If
                Catch ex As DataManagementException
                    ' A missing keyword falls back to the header alone; any other data management
                    ' error goes on to the caller.
                    If ex.Type = DataManagementExceptionType.KeywordItemNotFound Then
                        text = sFile
                    Else
                        Throw ex
                    End If
                End Try

            Case CycleASP.Conditioning
                text = sFile & vbLf + " Conditioning"

            Case CycleASP.SolventCorrection
                text = sFile & vbLf + " Solvent correction"

            Case Else
                text = sFile
        End Select

        Return text
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the first Capture Injection Name found in the given curve.
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    ''' -----------------------------------------------------------------------------
    Private Function GetFirstCaptureInjectionName(ByVal curve As CurveItem) As String

        ' Narrows a selection to the curve's own cycle. Returns the first injection name starting
        ' with 'Capture', in the order GetInjections yields them, or an empty string when none
        ' does.
        Dim selection = New DataSelection
        selection.AddCycle(curve.Cycle.FileNumber, curve.Cycle.CycleNumber)

        For Each injection As InjectionItem In Me.GetInjections(selection)
            If injection.Name.StartsWith("Capture") Then
                Return injection.Name
            End If
        Next

        Return ""

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Verifies whether the provided keyword is a child of the first capture injection in the given curve.
    ''' </summary>
    ''' <param name="keyword"></param>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    ''' -----------------------------------------------------------------------------
    Private Function VerifyKeywordIsInFirstCaptureInjection(ByVal keyword As String, ByVal curve As CurveItem) As Boolean

        ' A cycle without capture injections means no capture keyword can qualify.
        Dim firstCaptureInjectionName As String = GetFirstCaptureInjectionName(curve)

        If firstCaptureInjectionName Is Nothing OrElse firstCaptureInjectionName = "" Then Return False

        ' The match is made against the underscore form of the name: injection 'Capture 1' becomes
        ' 'Capture_1', which is found inside a key such as 'Capture_1_Solution'.
        firstCaptureInjectionName = firstCaptureInjectionName.Replace(" ", "_")

        ' String.Contains is an ordinal, case-sensitive substring test.
        If keyword.Contains(firstCaptureInjectionName) Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Delegates to the manager; TestFileNumber, GetChipInformation and GetConcentrationUnits use
    ''' it as the upper bound for file numbers.
    ''' </summary>
    Public ReadOnly Property NumberOfResultFiles() As Integer
        Get
            Return Me._data.NumberOfResultFiles
        End Get
    End Property

    Public Function NumberOfCyclesInResultFile(ByVal fileNumber As Integer) As Integer
        ' Throws DataManagementException with InvalidFileNumber for numbers outside 1 to
        ' NumberOfResultFiles before any lookup; the same guard precedes each result file accessor
        ' below.
        TestFileNumber(fileNumber)
        Return Me._data.DataManagers.Item(fileNumber).NumberOfCycles
    End Function

    Public Function ResultFileName(ByVal fileNumber As Integer) As String
        TestFileNumber(fileNumber)
        Return Me._data.DataManagers.Item(fileNumber).ResultFileInformation.ResultFileName
    End Function

    Public Function ResultFilePath(ByVal fileNumber As Integer) As String
        TestFileNumber(fileNumber)
        Return Me._data.DataManagers.Item(fileNumber).ResultFileInformation.ResultFilePath
    End Function

    Public Function ResultFileSize(ByVal fileNumber As Integer) As Integer
        TestFileNumber(fileNumber)
        Return Me._data.DataManagers.Item(fileNumber).ResultFileInformation.ResultFileSize
    End Function

    Public Function ResultFileProjectFileName(ByVal fileNumber As Integer) As String
        TestFileNumber(fileNumber)
        Return Me._data.DataManagers.Item(fileNumber).ResultFileInformation.ProjectFileName
    End Function

    Public Function ResultFileProjectFileFolder(ByVal fileNumber As Integer) As String
        TestFileNumber(fileNumber)
        Return Me._data.DataManagers.Item(fileNumber).ResultFileInformation.ProjectFileFolder
    End Function

    Public Function ResultFileNotebook(ByVal fileNumber As Integer) As String
        TestFileNumber(fileNumber)
        Return Me._data.DataManagers.Item(fileNumber).ResultFileInformation.Notebook
    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty string when GetValue reports failure, so callers can
    ''' tell a missing variable from an empty one; value receives the result through GetValue's
    ''' ByRef argument.
    ''' </summary>
    Public Function GetEnvironmentVariableValue(ByVal fileNumber As Integer, ByVal key As Solrato.Data.DataManagementBase.EnvironmentVariableKeys) As String
        TestFileNumber(fileNumber)
        Dim value As String = ""
        Dim dm As DataManagerItem = Me._data.DataManagers.Item(fileNumber)
        If dm.EnvironmentVariables.GetValue(key, value) Then
            Return value
        Else
            Return Nothing
        End If
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the value of the environment variable found at the specified key and index.
    ''' If the key was not found, Nothing is returned.
    ''' </summary>
    ''' <param name="fileNumber">The number of the result file from where the value should be read</param>
    ''' <param name="key">The key that identifies the environment variable</param>
    ''' <param name="index">The zero-based index that identifies the environment variable</param>
    ''' <returns></returns>
    ''' -----------------------------------------------------------------------------
    Public Function GetEnvironmentVariableValue(ByVal fileNumber As Integer, ByVal key As Solrato.Data.DataManagementBase.EnvironmentVariableKeys, ByVal index As Integer) As String
        ' Same contract as the overload above, for keys that occur several times and are told
        ' apart by a zero-based index.
        TestFileNumber(fileNumber)
        Dim value As String = ""
        Dim dm As DataManagerItem = Me._data.DataManagers.Item(fileNumber)
        If dm.EnvironmentVariables.GetValue(key, index, value) Then
            Return value
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Looks up the stream by its enumerated identifier; returns Nothing when the lookup yields no
    ''' item.
    ''' </summary>
    Public Function GetAppDataStream(ByVal fileNumber As Integer, ByVal stream As Solrato.Data.DataManagementBase.AppDataStreams) As String
        TestFileNumber(fileNumber)
        Dim sdsi As AppDataStreamItem = Me._data.DataManagers.Item(fileNumber).AppDataStreams.Item(stream)
        If sdsi Is Nothing Then
            Return Nothing
        Else
            Return sdsi.StreamData
        End If
    End Function

    ''' <summary>
    ''' Name-based variant of the lookup above, with the same Nothing result for an absent stream.
    ''' </summary>
    Public Function GetAppDataStream(ByVal fileNumber As Integer, ByVal streamName As String) As String
        TestFileNumber(fileNumber)
        Dim sdsi As AppDataStreamItem = Me._data.DataManagers.Item(fileNumber).AppDataStreams.Item(streamName)
        If sdsi Is Nothing Then
            Return Nothing
        Else
            Return sdsi.StreamData
        End If
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="fileNumber"></param>
    ''' <returns>The ChipInformation object.</returns>
    ''' -----------------------------------------------------------------------------
    Public Function GetChipInformation(ByVal fileNumber As Integer) As ChipInformation
        ' Repeats TestFileNumber's range check inline and throws the same exception.
        If fileNumber < 1 Or fileNumber > Me.NumberOfResultFiles Then Throw New DataManagementException(DataManagementExceptionType.InvalidFileNumber)
        Dim dm As DataManagerItem = Me._data.DataManagers.Item(fileNumber)
        Return dm.ResultFileInformation.ChipInformation
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the report point table produced by the evaluation software as a string list separated by tabs. 
    ''' The tabs can be replaced by for example commas if you replace them manually.
    ''' If the Numberformatinfo is NumberFormatInfo.InvariantInfo, the numbers are written in US.EN format,  
    ''' else the result depends on the culture of the numberformat.
    ''' </summary>
    ''' <param name="numberFormat">the numberformat to be used for writing the numerical data</param>
    ''' <returns></returns>
    ''' -----------------------------------------------------------------------------
    Public Function GetReportPointTable(ByVal numberFormat As NumberFormatInfo) As String

        ' Builds tab-separated text: a header line, then one line per report point of every curve
        ' of every cycle, each ending in a line feed. The File column appears only when more than
        ' one result file is loaded.
        Dim multifile As Boolean = (Me._data.NumberOfResultFiles > 1)

        ' Keywords whose Type has any bit in common with this mask are left out of the keyword
        ' columns.
        Dim noSampleName As Integer = 46

        ' Collect keywords
        Dim sk As New ArrayList  ' The specific keywords
        Dim gk As New ArrayList  ' The general keywords
        Dim smk As New ArrayList ' The sample keywords

        Dim number As Double

        ' Keyword columns are discovered from a single curve per cycle, so a keyword carried only
        ' by other curves of that cycle gets no column.
        For Each c As CycleItem In Cycles
            Dim cv As CurveItem = c.Curves.AnyCurve
            For Each kw As KeywordItem In cv.KeyWords
                If (kw.Type And noSampleName) = 0 Then
                    ' Keys are split by prefix: 'Sample_' and 'General_' keys go to their own
                    ' groups, and everything else counts as specific. Each group holds a key once,
                    ' in first-seen order.
                    If kw.Key.StartsWith("Sample_") Then
                        ' Sample keyword
                        If smk.IndexOf(kw.Key) < 0 Then
                            smk.Add(kw.Key)
                        End If
                    ElseIf kw.Key.StartsWith("General_") Then
                        ' General keyword
                        If gk.IndexOf(kw.Key) < 0 Then
                            gk.Add(kw.Key)
                        End If
                    ElseIf sk.IndexOf(kw.Key) < 0 Then
                        sk.Add(kw.Key)
                    End If
                End If
            Next kw
        Next c

        Dim allKeywords As New ArrayList

        ' Only the specific keywords are sorted. Sample and general keywords keep the order in
        ' which they were first met, and the columns run specific, then sample, then general.
        sk.Sort()
        allKeywords.AddRange(sk) ' Add the specific keywords first 
        allKeywords.AddRange(smk) ' then the sample keywords
        allKeywords.AddRange(gk) ' and then the general keywords

        ' Create table starting with column headers
        Dim table As New StringBuilder
        ' Header columns must stay in the same order as the cells written for each row below.
        If multifile Then
            table.Append("File")
            table.Append(vbTab)
        End If
        table.Append("Cycle")
        table.Append(vbTab)
        table.Append("Fc")
        table.Append(vbTab)
        table.Append("Time")
        table.Append(vbTab)
        table.Append("Window")
        table.Append(vbTab)
        table.Append("AbsResp")
        table.Append(vbTab)
        table.Append("SD")
        table.Append(vbTab)
        table.Append("Slope")
        table.Append(vbTab)
        table.Append("LRSD")
        table.Append(vbTab)
        table.Append("Quality")
        table.Append(vbTab)
        table.Append("Baseline")
        table.Append(vbTab)
        table.Append("RelResp")
        table.Append(vbTab)
        table.Append("Report Point")
        For Each k As String In allKeywords
            table.Append(vbTab)
            table.Append(k)
        Next k
        table.Append(vbLf)

        ' Then the rows
        For Each cycle As CycleItem In Cycles
            For Each curve As CurveItem In cycle.Curves
                ' Keyword cells depend only on the curve, so they are built once per curve and
                ' appended to every report point row of that curve, together with the line feed
                ' that ends each row.
                Dim keywordText As New StringBuilder
                For Each k As String In allKeywords
                    ' The tab is written even when the curve lacks the keyword, leaving an empty
                    ' cell so later columns stay aligned with the header.
                    keywordText.Append(vbTab)
                    Dim kw As KeywordItem = curve.KeyWords.Item(k)
                    If kw IsNot Nothing Then
                        ' Numeric keyword values are parsed as invariant-culture numbers and
                        ' rewritten in the requested format. For example, '1.5' becomes '1,5' with
                        ' a format whose decimal separator is a comma. With
                        ' NumberFormatInfo.InvariantInfo itself (compared by reference), values
                        ' are copied unchanged, and text that fails to parse is copied as is.
                        If _
                        (Me.NumericalKeywordNames().IndexOf(kw.Key) >= 0) And _
                        (numberFormat IsNot NumberFormatInfo.InvariantInfo) Then
                            If Double.TryParse(kw.Value, _
                            System.Globalization.NumberStyles.Float, _
                            NumberFormatInfo.InvariantInfo, _
                            number) Then
                                keywordText.Append(number.ToString(numberFormat))
                            Else
                                keywordText.Append(kw.Value)
                            End If
                        Else
                            keywordText.Append(kw.Value)
                        End If

                    End If
                Next

                keywordText.Append(vbLf)

                For Each reportPoint As ReportPointItem In curve.ReportPoints
                    ' File number and cycle number
                    If multifile Then
                        ' The file and cycle numbers are written with the current culture's
                        ' integer formatting, not numberFormat.
                        table.Append(cycle.DataManager.FileNumber.ToString())
                        table.Append(vbTab)
                    End If
                    table.Append(cycle.CycleNumber.ToString())
                    table.Append(vbTab)

                    ' Take the flow cell from the curve name if the name is "Fc=*",
                    ' otherwise use the flow cell of the curve
                    If curve.Name.ToUpper().StartsWith("FC=") Then
                        ' A curve named 'Fc=2' yields '2'; the prefix test ignores case, so 'fc=2'
                        ' gives the same.
                        table.Append(curve.Name.Substring(3, curve.Name.Length - 3))
                    Else
                        table.Append(curve.FlowCell)
                    End If
                    table.Append(vbTab)

                    ' Time and window size
                    table.Append(reportPoint.Time.ToString("F1", numberFormat))
                    table.Append(vbTab)
                    ' Time was written with one decimal, so 12.34 appears as '12.3'; the window
                    ' uses the format's general representation.
                    table.Append(reportPoint.Window.ToString(numberFormat))
                    table.Append(vbTab)

                    ' Report point data
                    If reportPoint.IsValid Then
                        ' Response, SD, slope, LRSD and quality each show 'N/A' for an invalid
                        ' report point, so the column count never changes.
                        table.Append(reportPoint.AbsoluteResponse.ToString(numberFormat))
                    Else
                        table.Append("N/A")
                    End If
                    table.Append(vbTab)
                    If reportPoint.IsValid Then
                        table.Append(reportPoint.SD.ToString(numberFormat))
                    Else
                        table.Append("N/A")
                    End If

                    table.Append(vbTab)
                    If reportPoint.IsValid Then
                        table.Append(reportPoint.Slope.ToString(numberFormat))
                    Else
                        table.Append("N/A")
                    End If
                    table.Append(vbTab)
                    If reportPoint.IsValid Then
                        table.Append(reportPoint.LRSD.ToString(numberFormat))
                    Else
                        table.Append("N/A")
                    End If
                    table.Append(vbTab)
                    If reportPoint.IsValid Then
                        ' Quality is printed as 'Ok' or 'Bad' from the SignalQuality flag.
                        If reportPoint.SignalQuality Then
                            table.Append("Ok")
                        Else
                            table.Append("Bad")
                        End If
                    Else
                        table.Append("N/A")
                    End If
                    table.Append(vbTab)
                    ' Baseline is written as Yes or No whether or not the report point is valid.
                    If reportPoint.IsBaseline Then
                        table.Append("Yes")
                    Else
                        table.Append("No")
                    End If
                    table.Append(vbTab)
                    ' Relative response has its own validity flag, separate from IsValid.
                    If reportPoint.IsRelativeResponseValid Then
                        table.Append(reportPoint.RelativeResponse.ToString(numberFormat))
                    Else
                        table.Append("N/A")
                    End If

                    table.Append(vbTab)
                    table.Append(reportPoint.Name)
                    ' Appends the curve's keyword cells and the row-ending line feed built
                    ' earlier.
                    table.Append(keywordText)
                Next reportPoint
            Next curve
        Next cycle
        Return table.ToString
    End Function

    ''' <summary>
    ''' Discards the index that GetCurveTypeAndIndex also computes.
    ''' </summary>
    Public Function GetCurveTypeFromCurveName(ByVal curveName As String) As CurveType
        Dim curveIndex As Integer
        Dim foundType As CurveType
        GetCurveTypeAndIndex(curveName, foundType, curveIndex)
        Return foundType
    End Function

    ''' <summary>
    ''' Searches the manager's name lists in a fixed order: active, reference, reference subtracted,
    ''' corrected, then undefined. The first list containing the name decides the type, and
    ''' curveIndex is the position within that list. A name found in none of the lists ends as
    ''' Undefined with the undefined list's lookup result, which the checks above treat as not found
    ''' when negative.
    ''' </summary>
    Public Sub GetCurveTypeAndIndex(ByVal curveName As String, ByRef curveType As CurveType, ByRef curveIndex As Integer)
        curveIndex = _data.ActiveCurveNames.IndexOf(curveName)
        If curveIndex >= 0 Then
            curveType = CurveType.Active
        Else
            ' Compare the curvename to the names of the reference curves.
            curveIndex = _data.ReferenceCurveNames.IndexOf(curveName)
            If curveIndex >= 0 Then
                curveType = CurveType.Reference
            Else
                ' Compare the curvename to the names of the reference subtracted curves.
                curveIndex = _data.ReferenceSubtractedCurveNames.IndexOf(curveName)
                If curveIndex >= 0 Then
                    curveType = CurveType.ReferenceSubtracted
                Else
                    curveIndex = _data.CorrectedCurveNames.IndexOf(curveName)
                    If curveIndex >= 0 Then
                        curveType = CurveType.Corrected
                    Else
                        curveIndex = _data.UndefinedCurveNames.IndexOf(curveName)
                        curveType = CurveType.Undefined
                    End If
                End If
            End If
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Get a descriptive curve name string (from a full curve name)
    ''' </summary>
    ''' <param name="curveName">The full curve name</param>
    ''' <returns>The descriptive curve name</returns>
    ''' <remarks>
    ''' The actual results depend on the contents of the datamanager object.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetDescriptiveCurveName(ByVal curveName As String) As String
        ' Combines an ordinal from the index with a type label: index 1 in the reference list
        ' gives 'Second reference curve'. Only indexes 0 to 3 get an ordinal; any other index
        ' leaves it empty, so the text starts with a space, as in ' active curve'.
        Dim descriptiveName As String = ""
        Dim curveIndex As Integer
        Dim foundType As CurveType
        GetCurveTypeAndIndex(curveName, foundType, curveIndex)

        Select Case curveIndex
            Case 0
                descriptiveName = "First"
            Case 1
                descriptiveName = "Second"
            Case 2
                descriptiveName = "Third"
            Case 3
                descriptiveName = "Fourth"
        End Select
        descriptiveName = descriptiveName & " "
        Select Case foundType
            Case CurveType.Active
                descriptiveName = descriptiveName & "active"
            Case CurveType.Reference
                descriptiveName = descriptiveName & "reference"
            Case CurveType.ReferenceSubtracted
                descriptiveName = descriptiveName & "reference subtracted"
            Case CurveType.Corrected
                ' Corrected curves are described as both reference subtracted and corrected.
                descriptiveName = descriptiveName & "reference subtracted and corrected"
            Case CurveType.Undefined
                descriptiveName = descriptiveName & "undefined"
        End Select
        descriptiveName = descriptiveName & " curve"
        Return descriptiveName
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Get a full curve name from the curve type and index
    ''' </summary>
    ''' <param name="curveType">The curve type</param>
    ''' <param name="curveIndex">The curve index</param>
    ''' <param name="curveName">Return paramater holding the full curve name</param>
    ''' <returns>true if the curve name was found, false if not.</returns>
    ''' -----------------------------------------------------------------------------
    Public Function GetCurveName(ByVal curveType As CurveType, ByVal curveIndex As Integer, ByRef curveName As String) As Boolean
        'Returns curve name
        Select Case curveType
            ' Each branch returns False for an index at or past the end of its list, leaving
            ' curveName unchanged; otherwise curveName is set and the function returns True.
            Case CurveType.Active
                If curveIndex >= Me._data.ActiveCurveNames.Count Then
                    Return False
                End If
                curveName = Me._data.ActiveCurveNames(curveIndex)
            Case CurveType.Reference
                If curveIndex >= Me._data.ReferenceCurveNames.Count Then
                    Return False
                End If
                curveName = Me._data.ReferenceCurveNames(curveIndex)
            Case CurveType.ReferenceSubtracted
                If curveIndex >= Me._data.ReferenceSubtractedCurveNames.Count Then
                    Return False
                End If
                curveName = Me._data.ReferenceSubtractedCurveNames(curveIndex)
            Case CurveType.Corrected
                If curveIndex >= Me._data.CorrectedCurveNames.Count Then
                    Return False
                End If
                curveName = Me._data.CorrectedCurveNames(curveIndex)
            ' Undefined and any other type value read from the undefined names.
            Case Else
                If curveIndex >= Me._data.UndefinedCurveNames.Count Then
                    Return False
                End If
                curveName = Me._data.UndefinedCurveNames(curveIndex)
        End Select
        Return True
    End Function

    Public Function GetCycle(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As CycleItem
        ' Unlike TestFileNumber, this bounds by DataManagers.Count and returns Nothing instead of
        ' throwing. Cycle numbers are likewise 1-based, valid from 1 to the file's cycle count.
        If fileNumber < 1 Or fileNumber > Me._data.DataManagers.Count Then
            Return Nothing
        End If

        Dim dm As DataManagerItem = Me._data.DataManagers.Item(fileNumber)
        If cycleNumber < 1 Or cycleNumber > dm.Cycles.Count Then
            Return Nothing
        Else
            Return dm.Cycles.Item(cycleNumber)
        End If
    End Function

    Public Function GetCurve(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String) As CurveItem
        Dim cycle As CycleItem

        ' Nothing when the file or cycle number is out of range; otherwise whatever the cycle's
        ' curve lookup gives for the name.
        cycle = Me.GetCycle(fileNumber, cycleNumber)
        If cycle Is Nothing Then
            Return Nothing
        Else
            Return cycle.Curves.Item(curveName)
        End If
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the name of the injection that contains the report point.
    ''' If no sample injection is found, empty string is returned.
    ''' </summary>
    ''' <param name="reportPoint"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' If multiple sample injections are found in the Cycle, find the one that contains the 
    ''' center of the Reportpoint. The search is selected to cover the case where several sample
    ''' injections contain the reportpoint.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetSampleInjection(ByVal reportPoint As ReportPointItem) As String
        ' The selection narrows GetInjections to the report point's own file and cycle. The report
        ' point and curve entries do not change which injections come back, since GetInjections
        ' only uses the cycle filter and injection names.
        Dim selection As New DataSelection
        Dim sampleInjections As New ArrayList
        Dim sampleInjectionName As String = ""

        selection.AddReportPoint(reportPoint.Name)
        selection.AddCurve(reportPoint.Curve.Name)
        selection.AddCycle(reportPoint.Curve.Cycle.FileNumber, reportPoint.Curve.Cycle.CycleNumber)

        ' Get a list of all the sample injections in the Cycle
        For Each inj As InjectionItem In Me.GetInjections(selection)
            ' General injections count as sample injections here.
            If inj.Type = InjectionType.Sample Or inj.Type = InjectionType.General Then
                sampleInjections.Add(inj)
            End If
        Next

        If sampleInjections.Count = 0 Then
            ' If no sample injection can be found in the cycle, return empty string.
            Return sampleInjectionName
        End If

        ' The report point is placed at its window centre: Time 100 with Window 10 gives 105.
        Dim rpx As Double = reportPoint.Time + reportPoint.Window / 2

        ' If just one sample injection exist or 
        ' if the reportpoint is before the beginning of the first sample injection 
        ' or after the start of the last sample injection in the cycle
        ' return the first or last sample injection name.
        If sampleInjections.Count = 1 Then
            sampleInjectionName = DirectCast(sampleInjections(0), InjectionItem).Name
        ElseIf rpx <= DirectCast(sampleInjections(0), InjectionItem).StartTime Then
            sampleInjectionName = DirectCast(sampleInjections(0), InjectionItem).Name
        ElseIf rpx > DirectCast(sampleInjections(sampleInjections.Count - 1), InjectionItem).StartTime Then
            sampleInjectionName = DirectCast(sampleInjections(sampleInjections.Count - 1), InjectionItem).Name
        Else
            ' If the reportpoint is within a sample injection, return that one.
            For i As Integer = 0 To sampleInjections.Count - 1
                ' Finds the injection whose start lies before the centre while the next one starts
                ' at or after it. With starts 50, 120 and 200 and centre 105, i = 0 matches
                ' because 105 > 50 and 105 <= 120. A centre equal to a start time belongs to the
                ' preceding injection.
                If rpx > DirectCast(sampleInjections(i), InjectionItem).StartTime AndAlso _
                   rpx <= DirectCast(sampleInjections(i + 1), InjectionItem).StartTime Then
                    sampleInjectionName = DirectCast(sampleInjections(i), InjectionItem).Name
                    Exit For
                End If
            Next
        End If

        Return sampleInjectionName
    End Function
#End Region

#Region " Private methods "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Throws an DataManagementException exception, if the file number is invalid
    ''' </summary>
    ''' <param name="fileNumber"></param>
    ''' -----------------------------------------------------------------------------
    Private Sub TestFileNumber(ByVal fileNumber As Integer)
        ' File numbers are 1-based; 0, negatives and anything above NumberOfResultFiles are
        ' rejected.
        If fileNumber < 1 Or fileNumber > NumberOfResultFiles Then
            Throw New DataManagementException(DataManagementExceptionType.InvalidFileNumber)
        End If
    End Sub

#End Region

End Class
