' Builds and manages the set of sample series for calibration-free concentration analysis from the
' curves a DataReader supplies. Init reads the sample curves and sorts out the blanks, groups the
' rest by series key into two hashtables, and checks that some series has at least two flows. It
' then turns each group into a SampleSeriesItem, which shares one BlankSubSetItem, and performs
' blank subtraction, cuts and QC ratio calculation. User cuts are kept on a stack as
' "keys:min:max" strings and are reapplied in their original order whenever the data changes,
' followed by a fixed default cut. Open and Save write the series to and from numbered XML
' sections, and the class also feeds the charts, the grid and the wizard settings.
Option Explicit On

Imports System.Drawing
Imports System.Globalization
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Evaluation.CalibFreeConcAnalysis.EnumsAndHelp
Imports Syncfusion.Windows.Forms.Grid

Public Class CurveSetItem
    Implements IEnumerable, IDisposable


#Region "Member variables"
    ' List of sample series
    Private _sampleSeries As New List(Of SampleSeriesItem)

    ' Hash of blank curves and the corresponding series key
    Private _blankSubSet As BlankSubSetItem

    ' Hash of curves and the corresponding series key
    Private _seriesCurveHash As New Hashtable()

    ' Hash of series information and the corresponding series key
    Private _seriesInfoHash As New Hashtable()

    ' the cuts
    Private _cuts As Stack

#End Region 'Member variables 

#Region " Private constant variables"
    ''' <summary>
    ''' Name of the XML section that holds all series, used by both Open and Save.
    ''' </summary>
    Private Const _SECTION_CURVE_SET As String = "CurveSet"
    ''' <summary>
    ''' Prefix for the per-series XML sections; a zero-based index is appended, e.g. "Series0",
    ''' "Series1".
    ''' </summary>
    Private Const _SECTION_SERIES As String = "Series"
#End Region

#Region "Cunstroctor"
    ''' <summary>
    ''' The blank subset and the cut stack must exist before Init or Open; the series list and the
    ''' hashtables are created with their field declarations.
    ''' </summary>
    Public Sub New()
        _blankSubSet = New BlankSubSetItem()
        _cuts = New Stack()
    End Sub
#End Region 'Cunstroctor 

#Region "Constructor Helper"
    ''' <summary>
    ''' Collects the information objects in current list order, so the result follows the sorted
    ''' series order.
    ''' </summary>
    Friend Function GetSampleSeriesInfoList() As ArrayList
        Dim list As New ArrayList()
        For Each series As SampleSeriesItem In _sampleSeries
            list.Add(series.SampleSeriesInfo)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Looks up by the hashtable key; a missing key gives Nothing rather than an exception.
    ''' </summary>
    Friend Function GetSampleSeriesInfo(ByVal seriesKey As String) As SampleSeriesInformation
        Return CType(_seriesInfoHash.Item(seriesKey), SampleSeriesInformation)
    End Function

    ''' <summary>
    ''' Passes the caller's list straight to the blank subset, which fills it with the excluded
    ''' blank cycles.
    ''' </summary>
    Friend Sub GetExludedBlankCycles(ByRef blankCurveList As List(Of ConcCurveItem))
        _blankSubSet.GetExludedBlankCycles(blankCurveList)
    End Sub
#End Region 'Constructor Helper 


#Region "Public"
    ''' <summary>
    ''' Steps run in a fixed order: read curves, report failures, then check the precondition and
    ''' build the series. referenceSubtracted is ByRef because ReadCurves may switch to the other
    ''' curve type when the requested one has no data, and the caller then sees the type actually
    ''' used. The failure text goes into message first, but a later failure overwrites it with its
    ''' own text.
    ''' </summary>
    Friend Function Init(ByRef referenceSubtracted As Boolean, ByVal dataReader As DataReader, ByRef message As String) As Boolean

        Dim failedCurveList As List(Of FailedCurveItem) = Nothing
        ' ReadCurves always assigns a new list to failedCurveList before it returns, so the Count
        ' check below is reached with a list.
        Dim curvesExist As Boolean = ReadCurves(referenceSubtracted, dataReader, failedCurveList)
        If failedCurveList.Count > 0 Then
            ' Lists at most about 20 failed cycles, one per cycle number, before a "more exist"
            ' note is added.
            BuildFailedMessage(failedCurveList, message, 20, False)
        End If

        ' Curves that all turned out to be blanks also give False, since only non-blank curves
        ' count.
        If curvesExist = False Then
            message = "There are no curves that meet the requirements for CFCA evaluation."
            Return False
        End If

        If CheckPrecondition(message) = False Then Return False

        If Not CreateSampleSeries() Then
            message = "Could not create sample series"
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks only sample cycles; Init can use this to choose the curve type before ReadCurves
    ''' runs.
    ''' </summary>
    Friend Shared Function ReferenceSubtractedDataExist(ByVal dataReader As DataReader) As Boolean

        Dim dataSelection As New DataSelection()
        dataSelection.AddCycleASP(CycleASP.Sample)
        dataSelection.AddCurveType(CurveType.Reference_Subtracted)
        Return dataReader.GetCurves(dataSelection).Count > 0
    End Function

    ''' <summary>
    ''' Cuts are reapplied after subtraction so that they act on the newly subtracted data. The
    ''' default cut comes last, after the user cuts.
    ''' </summary>
    Friend Sub PerformBlankSubtraction()

        For Each sampleSeries As SampleSeriesItem In _sampleSeries
            sampleSeries.PerformBlankSubtraction()
        Next

        Cut()       ' Reapply cuts
        PerformDefaultCut()

    End Sub

    ''' <summary>
    ''' Initial rate is calculated before the QC ratio for each series; excluded series keep their
    ''' old values.
    ''' </summary>
    Friend Sub CalculateQCRatio()
        For Each seriesItem As SampleSeriesItem In _sampleSeries
            If seriesItem.Included = True Then
                seriesItem.CalculateInitalRate()
                seriesItem.CalculateQCRatio()
            End If
        Next
    End Sub

    ''' <summary>
    ''' seriesIndex is a position in the sorted list and must be in range when any series exist. An
    ''' excluded series clears the chart instead of drawing, and an empty list leaves the chart as
    ''' it is.
    ''' </summary>
    Friend Sub DisplayInChart(ByVal chart As ConcChartControl, ByVal seriesIndex As Integer, ByVal afterCut As Boolean, _
                                                                                                   ByVal showBlanks As Boolean)

        If Not IsNothing(_sampleSeries) AndAlso _sampleSeries.Count > 0 Then
            Dim series As SampleSeriesItem = _sampleSeries.Item(seriesIndex)
            If series.Included Then
                series.DisplayInChart(chart, afterCut, showBlanks, False, Nothing, True)
            Else
                chart.Clear()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The color comes from the list position, excluded series included, so each series keeps the
    ''' same color whether or not its neighbours are shown.
    ''' </summary>
    Friend Sub DisplayAllInChart(ByVal chart As ConcChartControl, ByVal afterCut As Boolean, ByVal showBlanks As Boolean)
        Dim seriesIndex As Integer = 0
        For Each series As SampleSeriesItem In _sampleSeries
            Dim color As Color = CalibrationFreeConc.GetColor(seriesIndex)
            If series.Included Then
                series.DisplayInChart(chart, afterCut, showBlanks, True, color, False)
            End If
            seriesIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Each series takes one header row plus one row per curve. For two series with 3 and 4 curves,
    ''' numberOfSampleRows = (1+3)+(1+4) = 9. The row count is only forced when resizeGrid is set;
    ''' otherwise the grid's own sizing applies after the header is drawn.
    ''' </summary>
    Friend Sub DisplayInGrid(ByVal mode As WizardGridMode, ByVal grid As WizardGridControl, ByVal resizeGrid As Boolean, _
                                                                                       ByVal cyclesExpanded As Boolean)

        Dim numberOfBlankrows As Integer = 0
        Dim numberOfSampleRows As Integer = 0
        Dim SeriesIndex As Integer = numberOfSampleRows
        Dim currentRow As Integer = 0
        Dim rowsInSeries As Integer = 0
        For Each ss As SampleSeriesItem In _sampleSeries
            numberOfSampleRows += 1
            numberOfSampleRows += ss.GetNumberOfCurves()
        Next

        ' BeginUpdate and EndUpdate enclose the rebuild so the grid repaints once at the end.
        With grid.Grid
            .BeginUpdate()
            grid.Clear()

            .ColCount = 0
            .RowCount = 0

            grid.DisplayHeader(mode, cyclesExpanded)

            If resizeGrid Then
                .RowCount = numberOfSampleRows
            End If

            ' Data starts at row 1; row 0 holds the header drawn above.
            currentRow = 1

            SeriesIndex = 0

            For Each ss As SampleSeriesItem In _sampleSeries
                ' Each series reports how many rows it used, which moves the start row for the
                ' next series.
                rowsInSeries = ss.DisplayInGrid(grid, SeriesIndex, currentRow, cyclesExpanded)
                currentRow += rowsInSeries
                SeriesIndex += 1
            Next

            ' Only columns 8 to 9 are fitted, and only after the content is written, because their
            ' width depends on whether the cycles are expanded.
            .Model.ColWidths.ResizeToFit(GridRangeInfo.Cells(0, 8, .RowCount, 9), _
              GridResizeToFitOptions.None) 'set after display either cycles is expanded or collapsed

            .Model.RowHeights.ResizeToFit(GridRangeInfo.Table())

            .EndUpdate()
            .Refresh()
        End With
    End Sub
    Friend Sub DisplayBlankInChart(ByVal chart As ConcChartControl)
        _blankSubSet.DisplayInChart(chart)
    End Sub

    Friend Sub DisplayBlankInGrid(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl)
        _blankSubSet.DisplayInGrid(grid)
    End Sub

    ''' <summary>
    ''' Index-based overload; it goes straight to the blank subset, and the new state has no effect
    ''' on the samples until blank subtraction runs again.
    ''' </summary>
    Friend Sub SetBlankCurveIncludedState(ByVal index As Integer, ByVal includeState As Boolean)
        _blankSubSet.SetCurveIncludeState(index, includeState)
    End Sub

    ''' <summary>
    ''' Identifies the blank curve by file, cycle and curve name instead of by position.
    ''' </summary>
    Friend Sub SetBlankCurveIncludedState(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, _
                                                                         ByVal includeState As Boolean)
        _blankSubSet.SetCurveIncludeState(fileNumber, cycleNumber, curveName, includeState)
    End Sub

    Friend Sub SetBlankCurveDisplayState(ByVal index As Integer, ByVal displayState As Boolean)
        _blankSubSet.SetBlankCurveDisplayState(index, displayState)
    End Sub

    ''' <summary>
    ''' Forwards to the blank subset; nothing in this class changes.
    ''' </summary>
    Friend Sub BlankCurveDisplayChanged(ByVal curveIndex As Integer, ByVal includeState As Boolean)
        _blankSubSet.BlankCurveDisplayChanged(curveIndex, includeState)
    End Sub

    Friend Sub UpdateBlankCurvesDisplay()
        _blankSubSet.UpdateBlankCurvesDisplay()
    End Sub

    ''' <summary>
    ''' With includeCurves set, every curve of the series takes the same state, and the QC ratio is
    ''' recalculated after each curve. The included indices are then renumbered so that the included
    ''' series stay numbered without gaps.
    ''' </summary>
    Friend Sub SetSampleSeriesIncludedState(ByVal seriesIndex As Integer, ByVal includeState As Boolean, ByVal includeCurves As Boolean)
        Dim i As Integer = 0
        Dim cycles As New ArrayList
        _sampleSeries.Item(seriesIndex).SetIncludeState(includeState)
        If includeCurves = True Then
            For i = 0 To _sampleSeries.Item(seriesIndex).GetNumberOfCurves - 1
                SetSampleSubSeriesIncludedState(seriesIndex, i, includeState)
            Next
        End If
        UpdateIncludedIndices()
    End Sub

    ''' <summary>
    ''' Only the QC ratio is recalculated here, not the initial rate, and the included indices are
    ''' not renumbered.
    ''' </summary>
    Friend Sub SetSampleSubSeriesIncludedState(ByVal seriesIndex As Integer, ByVal subSeriesIndex As Integer, ByVal includeState As Boolean)
        _sampleSeries.Item(seriesIndex).SetCurveIncludeState(subSeriesIndex, includeState)
        _sampleSeries.Item(seriesIndex).CalculateQCRatio()
    End Sub

    ''' <summary>
    ''' Numbers the included series in list order. For included flags [True, False, True] the
    ''' indices are 0, unchanged, 1; an excluded series keeps its previous IncludedIndex.
    ''' </summary>
    Friend Sub UpdateIncludedIndices()
        Dim index As Integer = 0
        For Each sample As SampleSeriesItem In _sampleSeries
            If sample.Included Then
                sample.IncludedIndex = index
                index += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Position-based lookup; an index out of range throws from the List indexer.
    ''' </summary>
    Friend Function GetSeries(ByVal SeriesIndex As Integer) As SampleSeriesItem
        Return _sampleSeries.Item(SeriesIndex)
    End Function

    ''' <summary>
    ''' Returns the live list, so changes by the caller affect this set. SeriesList returns a copy
    ''' instead.
    ''' </summary>
    Friend Function GetSeriesList() As List(Of SampleSeriesItem)
        Return _sampleSeries
    End Function


    ''' <summary>
    ''' Matches XMLKey, not the hashtable Key, and returns the first match or Nothing. Cut relies on
    ''' the Nothing result to skip keys that are not present.
    ''' </summary>
    Friend Function GetSeries(ByVal seriesKey As String) As SampleSeriesItem

        For Each sampleSeries As SampleSeriesItem In _sampleSeries
            If sampleSeries.SampleSeriesInfo.XMLKey = seriesKey Then Return sampleSeries
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads "Series0", "Series1" and so on until the first missing index, so the numbering must
    ''' have no gaps; Save keeps it that way. Cuts are not restored here; they are restored through
    ''' CutStack or SetCutsFromArray.
    ''' </summary>
    Friend Sub Open(ByVal section As XmlManagement.XmlSection, ByVal dataReader As DataReader)
        Dim currentSection As XmlManagement.XmlSection = section.GetSection(_SECTION_CURVE_SET)

        _sampleSeries.Clear()

        Dim sectionIndex As Integer = 0
        Dim seriesSection As XmlManagement.XmlSection
        Do
            seriesSection = currentSection.GetSection(_SECTION_SERIES & sectionIndex.ToString)
            If seriesSection Is Nothing Then Exit Do

            Dim sampleSeries As New SampleSeriesItem()
            sampleSeries.Open(seriesSection, dataReader)
            ' Hashtable.Add throws if two loaded series have the same Key.
            _seriesInfoHash.Add(sampleSeries.SampleSeriesInfo.Key, sampleSeries.SampleSeriesInfo)
            _sampleSeries.Add(sampleSeries)

            'check if QCRatio is saved in result file
            '(if not that means that CFCA wizard should be read using old method with NRMS tolerance)
            If Double.IsNaN(sampleSeries.QCRatio) Then  'read using old method
                ' A missing QC ratio means the file holds no saved value, so the initial rate and
                ' QC ratio are calculated from the loaded curves.
                sampleSeries.CalculateInitalRate()
                sampleSeries.CalculateQCRatio()
            End If

            sectionIndex += 1

        Loop

    End Sub

    ''' <summary>
    ''' Only included series are written. They are numbered one after another, so if series 0 is
    ''' excluded and series 1 included, series 1 is saved as "Series0" and Open reads it back
    ''' without a gap.
    ''' </summary>
    Friend Sub Save(ByVal section As XmlManagement.XmlSection)

        Dim currentSection As New XmlManagement.XmlSection("<" + _SECTION_CURVE_SET + "></" + _SECTION_CURVE_SET + ">")

        Dim seriesSection As XmlManagement.XmlSection
        Dim sectionIndex As Integer = 0
        For Each sampleSeries As SampleSeriesItem In _sampleSeries
            If sampleSeries.Included Then
                Dim sectionIdentifier As String = _SECTION_SERIES & sectionIndex.ToString
                seriesSection = New XmlManagement.XmlSection("<" & sectionIdentifier & "></" & sectionIdentifier & ">")
                sampleSeries.Save(seriesSection)
                currentSection.AddChildSection(seriesSection)
                sectionIndex += 1
            End If
        Next
        section.AddChildSection(currentSection)
    End Sub

    ''' <summary>
    ''' Returns True when any series has at least two distinct included flows after its cut. Series
    ''' with exactly one flow are returned in nonValidSeriesList; series with no included curve left
    ''' are in neither group.
    ''' </summary>
    Friend Function AtLeastTwoFlows(ByRef nonValidSeriesList As ArrayList) As Boolean

        Dim hasAtLeastTwoFlows As Boolean = False
        Dim flows As New ArrayList
        Dim invalidSeriesList As New ArrayList
        For Each series As SampleSeriesItem In _sampleSeries
            flows.Clear()
            Dim curves As ArrayList = series.GetCurvesAfterCut()
            For Each curve As ConcCurveItem In curves
                If curve.Included AndAlso Not flows.Contains(curve.Flow) Then
                    flows.Add(curve.Flow)
                End If
            Next
            If flows.Count > 1 Then
                hasAtLeastTwoFlows = True
            ElseIf flows.Count = 1 Then
                invalidSeriesList.Add(series)
            End If
        Next
        nonValidSeriesList = invalidSeriesList
        Return hasAtLeastTwoFlows
    End Function

    ''' <summary>
    ''' Joins the XMLKeys of the included series with ';' and drops the trailing separator, e.g.
    ''' "A;B"; returns an empty string when none is included.
    ''' </summary>
    Friend Function AllIncludedSeriesNames() As String
        Dim allSeriesNames As String = ""
        For Each seriesItem As SampleSeriesItem In _sampleSeries
            If seriesItem.Included Then
                allSeriesNames += seriesItem.SampleSeriesInfo.XMLKey & ";"
            End If
        Next
        If allSeriesNames = "" Then
            Return "" 'no separator if empty
        Else
            allSeriesNames = allSeriesNames.Substring(0, allSeriesNames.Length - 1)
            Return allSeriesNames
        End If
    End Function

    ''' <summary>
    ''' Same as AllIncludedSeriesNames but over all series; PerformDefaultCut uses it so the default
    ''' cut reaches every series.
    ''' </summary>
    Friend Function AllSeriesNames() As String
        Dim seriesNames As String = ""
        For Each seriesItem As SampleSeriesItem In _sampleSeries
            seriesNames += seriesItem.SampleSeriesInfo.XMLKey & ";"
        Next
        If seriesNames = "" Then
            Return "" 'no separator if empty
        Else
            seriesNames = seriesNames.Substring(0, seriesNames.Length - 1)
            Return seriesNames
        End If

    End Function


    ''' <summary>
    ''' Applies the cut first and records it afterwards, so it becomes the newest entry replayed by
    ''' Cut().
    ''' </summary>
    Friend Sub CutAndPush(ByVal cutString As String)
        Cut(cutString)
        _cuts.Push(cutString)
    End Sub

    ''' <summary>
    ''' Pops every cut (newest first) and replays them from the end of that list, i.e. oldest first,
    ''' pushing each back. With pushes A, B, C, the pops give [C, B, A], the loop applies A, B, C,
    ''' and the stack ends in its original order.
    ''' </summary>
    Friend Sub Cut()
        Dim cuts As New ArrayList()

        Do While _cuts.Count > 0
            cuts.Add(_cuts.Pop())
        Loop
        For i As Integer = cuts.Count - 1 To 0 Step -1
            Dim cutString As String = CStr(cuts(i))
            Cut(cutString)
            _cuts.Push(cutString)
        Next i
    End Sub

    ''' <summary>
    ''' Drops only the newest cut, clears all series cuts, replays the remaining ones in order and
    ''' then applies the default cut. Does nothing when no cuts are stored.
    ''' </summary>
    Friend Sub UndoCut()
        If _cuts.Count > 0 Then
            _cuts.Pop()

            ' Clear exsisting cuts
            For Each sampleSeries As SampleSeriesItem In _sampleSeries
                sampleSeries.ClearCuts()
            Next

            Cut() ' Apply cuts

            PerformDefaultCut()
        End If
    End Sub

    ''' <summary>
    ''' Returns the cuts oldest first and leaves the stack as it was. With no cuts, New String(-1)
    ''' {} gives an empty array.
    ''' </summary>
    Friend Function GetCutsAsArray() As String()

        Dim cutsArray As String() = New String(_cuts.Count - 1) {}
        Dim items As New ArrayList()
        Do While _cuts.Count > 0
            items.Add(_cuts.Pop())
        Loop

        Dim newIndex As Integer = 0
        For i As Integer = items.Count - 1 To 0 Step -1
            Dim currentItem As String = CStr(items(i))
            cutsArray(newIndex) = currentItem
            _cuts.Push(currentItem)
            newIndex += 1
        Next

        Return cutsArray
    End Function

    ''' <summary>
    ''' Pushes in array order, so the last element ends on top; this matches the order
    ''' GetCutsAsArray produces. A Nothing or empty array keeps the existing stack and applies
    ''' nothing.
    ''' </summary>
    Friend Sub SetCutsFromArray(ByVal cuts As String())
        If cuts Is Nothing OrElse cuts.Length = 0 Then
            Exit Sub
        End If
        _cuts = New Stack()
        For Each cut As String In cuts
            _cuts.Push(cut)
        Next
        Cut()


    End Sub

    ' Exclude the series for which at least 2 flow cells are not included
    Friend Sub ExcludeNonValidSeries(ByVal wizardSettings As WizardSettingsItem)
        ' Keyed by flow, so duplicate flows are counted once; only the key count matters.
        Dim seriesIndexDic As New SortedList(Of Integer, String)
        Dim invalidSeriesList As New List(Of String)
        Dim flows As ArrayList
        Dim seriesIndex As Integer
        Dim curves As ArrayList


        ' Works on the raw curve lists from ReadCurves, so the check covers curves before any cut.
        Dim seriesCurvesEnumerator As IDictionaryEnumerator = _seriesCurveHash.GetEnumerator()
        Do While seriesCurvesEnumerator.MoveNext()
            Dim curvesSeriesEntry As DictionaryEntry = CType(seriesCurvesEnumerator.Current, DictionaryEntry)
            flows = DirectCast(curvesSeriesEntry.Value, ArrayList)
            seriesIndexDic.Clear()
            For Each curve As ConcCurveItem In flows
                If curve.Included AndAlso Not seriesIndexDic.ContainsKey(curve.Flow) Then
                    seriesIndexDic.Add(curve.Flow, CStr(curvesSeriesEntry.Key))
                End If
            Next

            'only one flow or no flow exists for seriers
            If seriesIndexDic.Count < 2 Then
                invalidSeriesList.Add(CStr(curvesSeriesEntry.Key))
            End If
        Loop
        ' The key is matched against SampleSeriesInfo.Key to find the list position, and the
        ' series is then excluded together with all its curves.
        For Each seriesKey As String In invalidSeriesList
            seriesIndex = 0
            For Each sample As SampleSeriesItem In _sampleSeries
                If sample.SampleSeriesInfo.Key = seriesKey Then
                    SetSampleSeriesIncludedState(seriesIndex, False, True)
                    Exit For
                End If
                seriesIndex += 1
            Next
        Next

        'exclude invalid curves from included curves list and included cycles list
        wizardSettings.ClearSampleSeries()
        For Each sample As SampleSeriesItem In _sampleSeries
            If sample.Included Then

                flows = sample.GetCurvesBeforeCut()
                curves = New ArrayList

                For Each curve As ConcCurveItem In flows
                    If curve.Included Then
                        curves.Add(curve.CycleNumber)
                    End If
                Next
                wizardSettings.SetIncludedCycles(sample.SampleSeriesInfo.XMLKey, curves)
            End If
        Next

    End Sub
#End Region 'Public

#Region "Private"
    ' Check that at least two different flows exists
    Private Function CheckPrecondition(ByRef message As String) As Boolean

        ' Returns True as soon as one series key has at least two distinct included flows.
        ' Otherwise it sets the precondition message from the resources and returns False,
        ' including when there are no series.
        Dim flowList As New List(Of Integer)

        For Each curveList As ArrayList In _seriesCurveHash.Values()

            flowList.Clear()
            For Each curve As ConcCurveItem In curveList

                If curve.Included Then
                    If Not flowList.Contains(curve.Flow) Then flowList.Add(curve.Flow)
                End If
            Next

            If flowList.Count > 1 Then Return True

        Next

        message = My.Resources.MESSAGE_CFC_PRECONDITION
        Return False

    End Function


    ''' <summary>
    ''' Hashtable key order is unspecified, so the list is sorted after the calculations and Index
    ''' and IncludedIndex are reassigned in the sorted order. Blank subtraction, which also applies
    ''' the cuts, has to come before the QC ratio calculation because the ratio uses the subtracted
    ''' data.
    ''' </summary>
    Private Function CreateSampleSeries()

        'get the information of each curve

        Dim curveList As ArrayList
        Dim series As SampleSeriesItem
        Dim i As Integer = 0
        Dim seriesKey As String
        Dim curveInfo As SampleSeriesInformation

        _sampleSeries.Clear()

        For Each seriesKey In _seriesCurveHash.Keys

            curveList = CType(_seriesCurveHash.Item(seriesKey), ArrayList)
            curveInfo = CType(_seriesInfoHash.Item(seriesKey), SampleSeriesInformation)

            series = New SampleSeriesItem(curveInfo, _blankSubSet)
            series.AddCurves(curveList)
            _sampleSeries.Add(series)

            i += 1
        Next

        PerformBlankSubtraction()


        'initial rate and qc ratio  calculation
        CalculateQCRatio()

        ' Sort uses the SampleSeriesItem comparison; every index set after this point follows the
        ' sorted order.
        _sampleSeries.Sort()

        'reset index after ordering
        i = 0
        For Each seriesItem As SampleSeriesItem In _sampleSeries
            seriesItem.SampleSeriesInfo.Index = i
            seriesItem.IncludedIndex = i
            i += 1
        Next

        Return True

    End Function

    ''' <summary>
    ''' Selects sample curves of the requested type and falls back to the other type when none
    ''' exist, flipping referenceSubtracted to match. Only curves from included cycles are used.
    ''' Blank curves go to the blank subset, the others are grouped by series key, and failures are
    ''' recorded together with their status.
    ''' </summary>
    Private Function ReadCurves(ByRef referenceSubtracted As Boolean, ByVal dataReader As DataReader, ByRef failedCurveList As List(Of FailedCurveItem)) As Boolean
        Dim curveList As ArrayList
        Dim curve As CurveItem
        Dim conc As ConcCurveItem = Nothing
        Dim sampleInfo As SampleSeriesInformation = Nothing
        Dim sampleInfoStatus As SampleInformationStatus
        Dim seriesKey As String = String.Empty
        Dim sampleName As String = String.Empty
        Dim ifcType As String = String.Empty

        'get all curves
        Dim dataSelection As New DataSelection
        dataSelection.AddCycleASP(CycleASP.Sample)
        If referenceSubtracted Then
            dataSelection.AddCurveType(CurveType.Reference_Subtracted)
        Else
            dataSelection.AddCurveType(CurveType.Active)
        End If

        ' GetCurves is called again below with the final selection, so the first call only serves
        ' as the existence test.
        If dataReader.GetCurves(dataSelection).Count = 0 Then
            'try another curve type
            dataSelection.Clear()
            dataSelection.AddCycleASP(CycleASP.Sample)
            referenceSubtracted = Not referenceSubtracted
            If referenceSubtracted Then
                dataSelection.AddCurveType(CurveType.Reference_Subtracted)
            Else
                dataSelection.AddCurveType(CurveType.Active)
            End If

        End If

        failedCurveList = New List(Of FailedCurveItem)

        For Each curve In dataReader.GetCurves(dataSelection)
            'check if cycle is included
            If curve.Cycle.IsIncluded Then
                ' The flow cell type is read per result file, so curves from different files may
                ' use different flow cell information.
                ifcType = dataReader.GetEnvironmentVariableValue(curve.Cycle.FileNumber, EnvironmentVariableKeys.IFC_DefaultType)
                sampleInfoStatus = CreateSample(ifcType, curve, conc, sampleInfo)

                If sampleInfoStatus = SampleInformationStatus.Ok Then
                    If conc.IsBlank Then
                        _blankSubSet.AddBlankCurve(conc, sampleInfo)
                    Else

                        'assign sample information to sample series items
                        seriesKey = sampleInfo.Key

                        If _seriesCurveHash.ContainsKey(seriesKey) Then
                            'add curve to the curves list
                            curveList = CType(_seriesCurveHash(seriesKey), ArrayList)
                            curveList.Add(conc)
                        Else
                            curveList = New ArrayList()
                            curveList.Add(conc)
                            _seriesCurveHash.Add(seriesKey, curveList)
                        End If

                        If Not _seriesInfoHash.ContainsKey(seriesKey) Then
                            _seriesInfoHash.Add(seriesKey, sampleInfo)
                        End If
                    End If

                Else
                    failedCurveList.Add(New FailedCurveItem(curve, sampleInfoStatus))

                End If

            End If
        Next

        If _seriesCurveHash.Count > 0 Then
            Return True
        Else
            ' With no non-blank series the object disposes itself, which also disposes the blank
            ' subset that may already hold curves.
            Dispose()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Order of checks: flow cell information, then the sample name, then the series information,
    ''' then the curve status. Each early failure returns its own status, and the ConcCurveItem is
    ''' disposed when it was already created. A curve in Ok status is marked Included here; any
    ''' other status that is not IncompleteSampleInjection still returns Ok, with Included not set
    ''' here.
    ''' </summary>
    Friend Function CreateSample(ByVal ifcType As String, _
                        ByRef curve As CurveItem, ByRef concCurve As ConcCurveItem, ByRef sampleInfo As SampleSeriesInformation) _
                                                          As SampleInformationStatus
        Dim sampleInfoStatus As SampleInformationStatus
        Dim ifcId As String = String.Empty
        Dim ifcInfo As FlowCellInformation = Nothing

        Dim sampleName As String = String.Empty
        If ifcType.Length = 0 Or Not CalibrationFreeConcSettings.GetFlowCellInformation(ifcType, ifcInfo) Then
            Return SampleInformationStatus.FlowCellError
        End If

        'create concentration curve
        Dim isvalid As Boolean = IsSampleNameValid(curve, sampleName)
        If Not isvalid Then
            Return SampleInformationStatus.IncompleteSampleInjection
        End If
        concCurve = New ConcCurveItem(curve, sampleName)
        sampleInfoStatus = CreateSampleSeriesInformation(curve, ifcInfo, sampleInfo, concCurve.IsBlank)
        If sampleInfoStatus <> SampleInformationStatus.Ok Then
            concCurve.Dispose()
            Return sampleInfoStatus
        End If

        'check the curve status
        Select Case concCurve.Status
            Case CurveStatus.Ok
                concCurve.Included = True

            Case CurveStatus.IncompleteSampleInjection
                concCurve.Dispose()
                Return SampleInformationStatus.IncompleteSampleInjection
        End Select
        Return SampleInformationStatus.Ok
    End Function

    ''' <summary>
    ''' Without showCurveResoluation only the first failure per cycle number is listed. Once the
    ''' count passes maxFailedCount (for 20, after the 21st line), a "more" note is added and the
    ''' loop ends.
    ''' </summary>
    Private Sub BuildFailedMessage(ByRef failedCurveList As List(Of FailedCurveItem), ByRef message As String, ByVal maxFailedCount As Integer, ByVal showCurveResoluation As Boolean)
        Dim count As Integer
        Dim failedCycleList As New List(Of Integer)
        For Each failed As FailedCurveItem In failedCurveList

            'skip messages for individual failed cycles if multiple curves failed for the same cycle
            If showCurveResoluation Then
                message += failed.ToStringCurve(CalibrationFreeConcSettings.MoreThanOneResultFile) + ControlChars.CrLf
                count += 1

            ElseIf Not failedCycleList.Contains(failed.CycleNumber) Then
                message += failed.ToStringCycle(CalibrationFreeConcSettings.MoreThanOneResultFile) + ControlChars.CrLf
                failedCycleList.Add(failed.CycleNumber)
                count += 1
            End If

            'limit the number of failed cycles displayed in message
            If count > maxFailedCount Then
                If showCurveResoluation Then
                    message += ControlChars.CrLf + "More failed curves exist..."
                Else
                    message += ControlChars.CrLf + "More failed cycles exist..."
                End If

                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Holds the file, cycle, curve name and a readable reason for one rejected curve, used only to
    ''' build the failure message.
    ''' </summary>
    Private Class FailedCurveItem
        Private _fileIndex As Integer
        Private _cycleNumber As Integer
        Private _curveName As String
        Private _reason As String

        Friend Property CycleNumber() As Integer
            Get
                Return _cycleNumber
            End Get
            Set(ByVal value As Integer)
                _cycleNumber = value
            End Set
        End Property

        Friend Sub New(ByVal curve As CurveItem, ByVal sampleInfoStatus As SampleInformationStatus)
            _fileIndex = curve.Cycle.FileNumber
            _cycleNumber = curve.Cycle.CycleNumber
            _curveName = curve.Name


            ' FlowCellError and MissingFlowCellInfo share the same resource text.
            Select Case sampleInfoStatus
                Case SampleInformationStatus.Ok
                    _reason = ""
                Case SampleInformationStatus.MissingSampleKeyword
                    _reason = My.Resources.MESSAGE_MISSING_SAMPLE

                Case SampleInformationStatus.MissingMW
                    _reason = My.Resources.MESSAGE_MISSING_MW

                Case SampleInformationStatus.MissingLigandKeyword
                    _reason = My.Resources.MESSAGE_MISSING_LIGAND

                Case SampleInformationStatus.MissingFlowCellInfo
                    _reason = My.Resources.MESSAGE_FLOW_CELL_INFO_ERROR

                Case SampleInformationStatus.MissingDiffusionConst
                    _reason = My.Resources.MESSAGE_MISSING_D

                Case SampleInformationStatus.DiffusionConstCalculationError
                    _reason = My.Resources.MESSAGE_D_CALC_ERROR

                Case SampleInformationStatus.IncompleteSampleInjection
                    _reason = My.Resources.MESSAGE_INCOMPLETE_SAMPLE_INJECTION

                Case SampleInformationStatus.FlowCellError
                    _reason = My.Resources.MESSAGE_FLOW_CELL_INFO_ERROR

                Case Else
                    _reason = "Reason not specified"

            End Select

        End Sub

        ''' <summary>
        ''' Produces e.g. "Unable to evaluate File: 2 Cycle: 5 : &lt;reason&gt;"; the file part is
        ''' added only when displayFileIndex is set.
        ''' </summary>
        Friend Function ToStringCycle(ByVal displayFileIndex As Boolean) As String
            Dim failedMessage As String = "Unable to evaluate "
            If displayFileIndex Then
                failedMessage += "File: " & CStr(_fileIndex) & " "
            End If
            failedMessage += "Cycle: " + CStr(_cycleNumber) + " : " + _reason
            Return failedMessage
        End Function

        ''' <summary>
        ''' Like ToStringCycle but with " Curve: &lt;name&gt;" before the reason.
        ''' </summary>
        Friend Function ToStringCurve(ByVal displayFileIndex As Boolean) As String
            Dim failedMessage As String = "Unable to evaluate "
            If displayFileIndex Then
                failedMessage += "File: " & CStr(_fileIndex) & " "
            End If
            failedMessage += "Cycle: " + CStr(_cycleNumber) + " Curve: " + _curveName + " : " + _reason
            Return failedMessage
        End Function


    End Class

    ''' <summary>
    ''' The sample keyword is required for every curve. Molar weight and diffusion must parse as
    ''' positive invariant-culture numbers for non-blanks; blanks keep 0 for both. A value written
    ''' with a comma as decimal separator, such as "1,5", fails to parse, stays 0 and gives
    ''' MissingMW. The diffusion constant is adjusted to the curve temperature, and a negative
    ''' result is reported as a calculation error.
    ''' </summary>
    Private Shared Function CreateSampleSeriesInformation(ByVal curve As CurveItem, ByVal flowcellInfo As FlowCellInformation, _
                                ByRef sampleSeriesInfo As SampleSeriesInformation, ByVal isBlank As Boolean) As SampleInformationStatus

        Dim ligand As String = String.Empty
        Dim sampleName As String = String.Empty
        Dim sampleInfoStatus As SampleInformationStatus = SampleInformationStatus.Ok
        Dim kwItem As KeywordItem
        kwItem = curve.GetKeyword(KeywordType.Sample, curve.FirstSampleInjectionName)
        If Not IsNothing(kwItem) Then
            sampleName = kwItem.Value
        Else
            Return SampleInformationStatus.MissingSampleKeyword
        End If
        ' Takes the value of the first keyword whose key ends in "_Ligand"; the ligand stays empty
        ' if there is none.
        For Each keyword As KeywordItem In curve.KeyWords
            If Not IsNothing(kwItem) AndAlso keyword.Key.EndsWith("_Ligand") Then
                ligand = keyword.Value
                Exit For
            End If
        Next

        Dim molarWeight As Double
        Dim Diffusion As Double
        If Not isBlank Then
            'check sample information
            molarWeight = 0.0
            kwItem = curve.GetKeyword(KeywordType.MW, curve.FirstSampleInjectionName)
            If Not IsNothing(kwItem) AndAlso kwItem.Value.Trim <> "" Then
                Double.TryParse(kwItem.Value.Trim, NumberStyles.Float, NumberFormatInfo.InvariantInfo, molarWeight)
            End If
            If molarWeight <= 0.0 Then
                Return SampleInformationStatus.MissingMW
            End If

            kwItem = curve.GetKeyword(KeywordType.Diffusion, curve.FirstSampleInjectionName)
            If Not IsNothing(kwItem) AndAlso kwItem.Value.Trim <> "" Then
                Double.TryParse(kwItem.Value.Trim, NumberStyles.Float, NumberFormatInfo.InvariantInfo, Diffusion)
            End If
            If Diffusion <= 0.0 Then
                Return SampleInformationStatus.MissingDiffusionConst
            End If

            CalculateDiffusionConst(curve.Temperature, Diffusion)
            If Diffusion < 0 Then
                Return SampleInformationStatus.DiffusionConstCalculationError
            End If

        End If

        ' Get the flowcell id
        Dim cellId As Integer
        ' The cell id is the first character of the FlowCell text, e.g. "2-1" gives 2; a non-digit
        ' first character is reported as missing flow cell information.
        If Not Integer.TryParse(curve.FlowCell.Substring(0, 1), cellId) Then
            Return SampleInformationStatus.MissingFlowCellInfo
        End If

        Dim volumeFactor As Double
        ' A missing, non-numeric or non-positive volume factor falls back to 1.0. IsNumeric and
        ' CDbl parse with the current culture, unlike the invariant TryParse used above.
        kwItem = curve.GetKeyword(KeywordType.Coupling_VolumeFactor)
        If Not IsNothing(kwItem) AndAlso IsNumeric(kwItem.Value) AndAlso CDbl(kwItem.Value) > 0 Then
            volumeFactor = CDbl(kwItem.Value)
        Else
            volumeFactor = 1.0
        End If

        'create series information
        sampleSeriesInfo = New SampleSeriesInformation(curve.Cycle.FileNumber, sampleName, curve.Temperature, ligand, curve.Name, _
                                                       molarWeight, Diffusion, cellId, flowcellInfo, volumeFactor)

        Return sampleInfoStatus
    End Function ' CreateSampleSeriesInformation()


    ''' <summary>
    ''' The same variable is passed as both the input constant and the output, so diffConst is
    ''' replaced by the temperature-corrected value.
    ''' </summary>
    Private Shared Sub CalculateDiffusionConst(ByVal temperature As Double, ByRef diffConst As Double)

        ParameterCalculation.CalulateDiffusionAtTemperature(diffConst, temperature, diffConst)

    End Sub


    ''' <summary>
    ''' The name comes from the Sample keyword of the first sample injection, trimmed; a missing
    ''' injection name or an empty value returns False and leaves sampleName unchanged.
    ''' </summary>
    Private Shared Function IsSampleNameValid(ByVal curve As CurveItem, ByRef sampleName As String) As Boolean
        Dim curveName As String = curve.FirstSampleInjectionName
        If curveName Is Nothing OrElse curveName = "" Then
            Return False
        End If
        Dim kwItem As KeywordItem = curve.GetKeyword(KeywordType.Sample, curveName)
        If kwItem IsNot Nothing AndAlso kwItem.Value.Trim <> "" Then
            sampleName = kwItem.Value.Trim
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Applies a -1.00 to 9.00 window to every series. With keys A and B the string is
    ''' "A;B:-1.00:9.00". The invariant format keeps '.' as the separator, which Val in Cut expects.
    ''' </summary>
    Private Sub PerformDefaultCut()
        Dim cutString As String = AllSeriesNames() & ":" & ((-1.0).ToString("0.00", NumberFormatInfo.InvariantInfo) _
                                                            & ":" & (9.0).ToString("0.00", NumberFormatInfo.InvariantInfo))

        Cut(cutString)
    End Sub

    ''' <summary>
    ''' Splits "keys:min:max". The keys are split on ';' and each is matched by XMLKey; keys with no
    ''' matching series are skipped. Val reads the bounds with '.' as the decimal separator.
    ''' </summary>
    Private Function Cut(ByVal cutString As String) As String

        Dim sb As New System.Text.StringBuilder("")

        Dim cuts As String() = cutString.Split(":"c)
        Dim cutSeriesKeys As String = cuts(0)
        Dim cutMin As Double = Val(cuts(1))
        Dim cutMax As Double = Val(cuts(2))
        Dim seriesItem As SampleSeriesItem
        For Each seriesKey As String In cutSeriesKeys.Split(";"c)
            seriesItem = GetSeries(seriesKey)
            If seriesItem IsNot Nothing Then
                seriesItem.Cut(cutMin, cutMax)
            End If
        Next

        If sb.Length > 0 Then
            sb = sb.Remove(sb.Length - 1, 1)
        End If

        If sb.Length = 0 Then
            Return Nothing
        End If


        Return sb.ToString() + ":" + cuts(1) + ":" + cuts(2)

    End Function

    ''' <summary>
    ''' Enumerates the live series list, so changing the list during enumeration throws.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return CType(Me._sampleSeries.GetEnumerator(), IEnumerator)
    End Function
#End Region

#Region "Public Properties "
    <Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1002:DoNotExposeGenericLists")> _
    Public ReadOnly Property SeriesList() As ArrayList
        Get
            ' A new ArrayList holding the same series objects; adding or removing items does not
            ' affect this set.
            Return New ArrayList(Me._sampleSeries)
        End Get
    End Property

    Public ReadOnly Property NumberOfSeries() As Integer
        Get
            Return _sampleSeries.Count
        End Get
    End Property

    Public ReadOnly Property NumberOfIncludedSeries() As Integer
        Get
            Dim count As Integer = 0
            For Each s As SampleSeriesItem In _sampleSeries
                If s.Included Then count += 1
            Next
            Return count
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored Index of the first included series. With none included, the getter falls
    ''' through and returns the Integer default 0.
    ''' </summary>
    Public ReadOnly Property FirstIncludedSeriesIndex() As Integer
        Get
            For Each s As SampleSeriesItem In _sampleSeries
                If s.Included Then Return s.SampleSeriesInfo.Index
            Next
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when no series is included, the same value as a real index 0.
    ''' </summary>
    Public ReadOnly Property LastIncludedSeriesIndex() As Integer
        Get
            Dim index As Integer = 0
            For Each s As SampleSeriesItem In _sampleSeries
                If s.Included Then index = s.SampleSeriesInfo.Index
            Next
            Return index
        End Get
    End Property

    ''' <summary>
    ''' Adds up series.Count over all series, excluded ones included.
    ''' </summary>
    Public ReadOnly Property NoCurves() As Integer
        Get
            Dim c As Integer
            For Each series As SampleSeriesItem In _sampleSeries
                c += series.Count
            Next
            Return c
        End Get
    End Property

    ''' <summary>
    ''' Replaces the stack without replaying it; Cut() or a later blank subtraction applies the new
    ''' cuts.
    ''' </summary>
    Friend Property CutStack() As Stack
        Get
            Return _cuts
        End Get
        Set(ByVal value As Stack)
            _cuts = value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 when there are no series.
    ''' </summary>
    Friend ReadOnly Property MaxNoInjections() As Integer
        Get
            Dim max As Integer = -1
            For Each series As SampleSeriesItem In _sampleSeries
                max = System.Math.Max(max, series.MaxNoInjections)
            Next
            Return max
        End Get
    End Property
#End Region 'Public Properties 

#Region "IDisposable Members"


    ''' <summary>
    ''' Set on the first Dispose so that series and the blank subset are not disposed twice; the cut
    ''' stack is left as it is.
    ''' </summary>
    Private disposedValue As Boolean = False
    ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                For Each series As SampleSeriesItem In _sampleSeries
                    series.Dispose()
                Next
                _seriesInfoHash.Clear()
                _seriesCurveHash.Clear()
                _blankSubSet.Dispose()

            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared here, so this only affects finalizers that might be added
        ' elsewhere.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
