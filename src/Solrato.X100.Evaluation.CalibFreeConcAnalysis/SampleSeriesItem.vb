' Holds one sample series: a group of concentration curves plus its fitting and display state. Raw
' curves come in through AddCurves. PerformBlankSubtraction turns them into a blank-subtracted
' working list and keeps a before-cut snapshot. Cut, AdjustFitRange and the initial-rate methods
' then work only on the working list, and ClearCuts restores it from the snapshot. Open and Save
' move the series through XmlSection nodes. After Open, only the working list is filled. CompareTo
' and Equals order and match series by file number, lowest cycle number and flow cell number.
Imports Solrato.Math.ModelFit
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.XmlManagement
Imports Solrato.Framework
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.X100.Evaluation.SharedModules
Imports Solrato.X100.Evaluation.SharedModules.Controls

Public Class SampleSeriesItem
    Implements IDisposable, IComparable


#Region " Declarations "

    ''' <summary>
    ''' Raw sample curves from AddCurves, keyed by each curve's SortKey, so enumeration follows that
    ''' key's order. A duplicate key makes SortedList.Add throw.
    ''' </summary>
    Private _originalSampleCurves As SortedList(Of String, ConcCurveItem)
    ''' <summary>
    ''' Working (after-cut) list. Cut, QC ratio, initial rates, fit range, grid display and Save all
    ''' read or change this list, and it is disposed and refilled by PerformBlankSubtraction and
    ''' ClearCuts.
    ''' </summary>
    Private _blankSubtractedSampleCurves As SortedList(Of String, ConcCurveItem)
    ''' <summary>
    ''' Snapshot of the subtraction result taken by PerformBlankSubtraction, from which ClearCuts
    ''' rebuilds the working list.
    ''' </summary>
    Private _blankSubtractedSampleCurvesBeforeCut As SortedList(Of String, ConcCurveItem)
    ''' <summary>
    ''' Supplies the subtraction and the matching blank curves. It is Nothing after the
    ''' parameterless constructor, so PerformBlankSubtraction and DisplayInChart with blanks need
    ''' the other constructor.
    ''' </summary>
    Private _blankSubSet As BlankSubSetItem
    ''' <summary>
    ''' True only when the last PerformSubtraction call reported success, or when Open read it from
    ''' the saved section. DisplayInChart draws blank curves only when it is set.
    ''' </summary>
    Private _blankSubtracted As Boolean
    Private _fit As Math.ModelFit.ModelBase
    Private _included As Boolean

    Private _sampleSeriesInformation As SampleSeriesInformation
    ''' <summary>
    ''' Set to -1 by both constructors and not assigned elsewhere in this class, so SubsetNumber
    ''' yields 0 unless a value is set.
    ''' </summary>
    Private _seriesIndex As Integer
    ''' <summary>
    ''' Starts at Integer.MaxValue and is lowered by AddCurves and Open.
    ''' </summary>
    Friend _lowestCycleNumber As Integer = Integer.MaxValue
    Private _fitIndex As Integer
    Private _includedIndex As Integer
    ''' <summary>
    ''' NaN means "not determined". CalculateQCRatio and Open produce it, and DisplayInGrid shows it
    ''' as "nd".
    ''' </summary>
    Private _QCRatio As Double
    ''' <summary>
    ''' NaN marks "not yet set". The FitStopAdjusted getter then derives the value from the curves.
    ''' </summary>
    Private _fitStopAdjusted As Double = Double.NaN
    Private _fitStartAdjusted As Double = Double.NaN

    'Attribute names when saving
    Private Const _SECTION_CURVE_NAME As String = "CurveName"
    ''' <summary>
    ''' XML node names shared by Save and Open. Renaming one breaks reading of earlier saved
    ''' calculations. Curve sections are numbered by appending 0, 1, 2 and so on to the Curve name.
    ''' </summary>
    Private Const _SECTION_CURVE As String = "Curve"
    Private Const _SECTION_SAMPLE_NAME As String = "SampleName"
    Private Const _SECTION_TEMPERATURE As String = "Temperature"
    Private Const _SECTION_DIFFUSION_CONSTANT As String = "DiffusionConstant"
    Private Const _SECTION_FILE_NUMBER As String = "FileNumber"
    Private Const _SECTION_FLOWCELL_NUMBER As String = "FlowCellNumber"
    Private Const _SECTION_LIGAND As String = "Ligand"
    Private Const _SECTION_MOLECULAR_WEIGHT As String = "MolecularWeight"
    Private Const _SECTION_QC_RATIO As String = "QCRatio"
    Private Const _SECTION_IFC_TYPE As String = "IfcType"
    Private Const _SECTION_INCLUDED As String = "Included"
    Private Const _SECTION_INDEX As String = "Index"
    Private Const _SECTION_FIT_INDEX As String = "FitIndex"
    Private Const _SECTION_BLANK_SUBTRACTED As String = "BlankSubtracted"
    Private Const _INCLUDED_INDEX As String = "IncludedIndex"
    Private Const _SECTION_SAMPLE_DILUTION As String = "SampleDilution"
    Private Const _SECTION_FIT_START_ADJ As String = "FitStartAdjusted"
    Private Const _SECTION_FIT_END_ADJ As String = "FitEndAdjusted"

    Friend ReadOnly Property SampleSeriesInfo() As SampleSeriesInformation
        Get
            Return _sampleSeriesInformation
        End Get
    End Property

#End Region

    Friend ReadOnly Property BlankSubtracted() As Boolean
        Get
            Return _blankSubtracted
        End Get
    End Property

    Friend ReadOnly Property Included() As Boolean
        Get
            Return _included
        End Get
    End Property

    Friend ReadOnly Property SubsetNumber() As Integer
        Get
            Return _seriesIndex + 1
        End Get
    End Property

    Friend ReadOnly Property MaxNoInjections() As Integer
        Get
            ' Starts at -1, so a series with no curves reports -1.
            Dim noInj As Integer = -1
            For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
                If curve.NoInjections > noInj Then
                    noInj = curve.NoInjections
                End If
            Next
            Return noInj
        End Get

    End Property

    Friend ReadOnly Property Count() As Integer
        Get
            Return _blankSubtractedSampleCurves.Count
        End Get
    End Property

    Friend ReadOnly Property SortKey() As String
        Get
            ' Plain concatenation with no separators or padding. For example, cycle 12 with curve
            ' "A", ligand "L", sample "S", temp 25 gives "12ALS25".
            Return CStr(_lowestCycleNumber) + _sampleSeriesInformation.Curve + _sampleSeriesInformation.Ligand + _sampleSeriesInformation.Sample + _sampleSeriesInformation.Temp.ToString
        End Get
    End Property

    Friend Property FitIndex() As Integer
        Get
            Return _fitIndex
        End Get
        Set(ByVal Value As Integer)
            _fitIndex = Value
        End Set
    End Property

    Friend Property IncludedIndex() As Integer
        Get
            Return _includedIndex
        End Get
        Set(ByVal Value As Integer)
            _includedIndex = Value
        End Set
    End Property

    Friend Property QCRatio() As Double
        Get
            Return _QCRatio
        End Get
        Set(ByVal value As Double)
            _QCRatio = value
        End Set
    End Property

    Friend Property FitStopAdjusted() As Double
        Get
            ' Lazy default: while unset (NaN), the latest common fit end is taken from the curves.
            ' If no curves exist, the value stays NaN and is recomputed on the next get.
            If (Double.IsNaN(_fitStopAdjusted)) Then
                _fitStopAdjusted = GetFitEnd()
            End If
            Return _fitStopAdjusted
        End Get
        Set(ByVal Value As Double)
            _fitStopAdjusted = Value
        End Set
    End Property

    Friend Property FitStartAdjusted() As Double
        Get
            ' Same lazy scheme as FitStopAdjusted, using GetFitStart.
            If (Double.IsNaN(_fitStartAdjusted)) Then
                _fitStartAdjusted = GetFitStart()
            End If
            Return _fitStartAdjusted

        End Get
        Set(ByVal Value As Double)
            _fitStartAdjusted = Value
        End Set
    End Property

    ''' <summary>
    ''' The indices start at -1 to mark "not yet assigned". The three curve lists are created empty,
    ''' and blanks is kept for later subtraction and blank display.
    ''' </summary>
    Friend Sub New(ByVal sampleSeriesInformation As SampleSeriesInformation, ByRef blanks As BlankSubSetItem)
        MyBase.New()
        _blankSubSet = blanks
        _blankSubtracted = False
        _seriesIndex = -1
        _fitIndex = -1
        _includedIndex = -1

        _sampleSeriesInformation = sampleSeriesInformation
        _included = True
        _originalSampleCurves = New SortedList(Of String, ConcCurveItem)
        _blankSubtractedSampleCurves = New SortedList(Of String, ConcCurveItem)
        _blankSubtractedSampleCurvesBeforeCut = New SortedList(Of String, ConcCurveItem)
    End Sub

    ''' <summary>
    ''' Used before Open, which fills the series information and curves. The blank subset stays
    ''' Nothing.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        _blankSubSet = Nothing
        _blankSubtracted = False
        _seriesIndex = -1
        _fitIndex = -1
        _included = True
        _includedIndex = -1

        _sampleSeriesInformation = Nothing
        _originalSampleCurves = New SortedList(Of String, ConcCurveItem)
        _blankSubtractedSampleCurves = New SortedList(Of String, ConcCurveItem)
        _blankSubtractedSampleCurvesBeforeCut = New SortedList(Of String, ConcCurveItem)
    End Sub

    ''' <summary>
    ''' Builds a compact range text of included cycle numbers from the working list, such as "1 - 3,
    ''' 5" for cycles 1, 2, 3 and 5. It returns an empty string when no curve is included.
    ''' </summary>
    Friend Function GetIncludedCyclesString() As String

        Dim includedCycles As String = String.Empty
        Dim l As String

        Dim l2 As New ArrayList
        Dim start As String
        start = ""

        ' Cycle numbers are stored as strings, so the later Contains check compares CStr(i) with
        ' the same text form.
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            If curve.Included = True Then
                l2.Add(curve.CycleNumber.ToString())
            End If
        Next
        ' The highest included cycle number. Cycles of 0 or below are never listed because the
        ' scan starts at 1.
        Dim last As Integer = 0
        Dim c As Integer
        For c = 0 To l2.Count - 1
            If CInt(l2(c)) > last Then
                last = CInt(l2(c))
            End If
        Next
        Dim start3 As Integer = 0
        ' VB evaluates the For limit once, so the loop runs to the original maximum + 1 even
        ' though last is reused below as the end of the current run. The extra step past the
        ' maximum flushes the final run.
        For i As Integer = 1 To last + 1
            c = i
            l = ""
            If l2.Contains(CStr(i)) = False Then
                ' A missing number right after the current run closes it. Trace for {1,2,3,5}: at
                ' 4 it appends "1 - 3", and at 6 it appends "5". A run of one number is written
                ' without a dash.
                If start3 <> 0 And c = last + 1 Then
                    If start3 = last Then
                        l = CStr(start3)
                    Else
                        l = CStr(start3) & " - " & CStr(last)
                    End If
                    start += l
                End If
            Else
                ' A present number that does not extend the run starts a new run. A ", " separator
                ' is added when an earlier run exists. Consecutive numbers only move the run end.
                If start3 = 0 Or c <> last + 1 Then
                    If start3 <> 0 Then
                        start += ", "
                    End If
                    start3 = c
                    last = c
                Else
                    last = c
                End If
            End If
        Next
        Return start
    End Function

    ''' <summary>
    ''' Throws away the current cuts and rebuilds the working list from Clone results of the
    ''' before-cut snapshot. This requires PerformBlankSubtraction to have filled the snapshot,
    ''' otherwise the working list ends up empty.
    ''' </summary>
    Friend Sub ClearCuts()

        'Dispose old cuts
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            curve.Dispose()
        Next

        _blankSubtractedSampleCurves.Clear()

        'Create new cuts
        For Each pair As KeyValuePair(Of String, ConcCurveItem) In _blankSubtractedSampleCurvesBeforeCut
            _blankSubtractedSampleCurves.Add(pair.Key, pair.Value.Clone)
        Next


    End Sub

    ''' <summary>
    ''' Recomputes subtraction from the raw curves, then refreshes the before-cut snapshot with
    ''' Clone results of the new working list. Any earlier cuts are lost, and ClearCuts later
    ''' restores this state.
    ''' </summary>
    Friend Sub PerformBlankSubtraction()

        'Dispose old results
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            curve.Dispose()
        Next

        _blankSubtractedSampleCurves.Clear()

        ' PerformSubtraction fills the emptied working list and reports success. That result
        ' controls blank display in DisplayInChart.
        _blankSubtracted = _blankSubSet.PerformSubtraction(_originalSampleCurves.Values, _blankSubtractedSampleCurves)

        'Dispose old results
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurvesBeforeCut.Values
            curve.Dispose()
        Next

        _blankSubtractedSampleCurvesBeforeCut.Clear()

        'Copy imported blank subtraction to new cut curve list
        For Each pair As KeyValuePair(Of String, ConcCurveItem) In _blankSubtractedSampleCurves
            _blankSubtractedSampleCurvesBeforeCut.Add(pair.Key, pair.Value.Clone)
        Next
    End Sub

    ''' <summary>
    ''' Each curve of the working list computes its own initial rate. CalculateQCRatio reads those
    ''' rates, so this must run first.
    ''' </summary>
    Friend Sub CalculateInitalRate()

        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            curve.CalculateInitalRate()
        Next


    End Sub

    ''' <summary>
    ''' Same per-curve pass as CalculateInitalRate, but each curve receives the given fit model.
    ''' </summary>
    Friend Sub CalculatefinalInitalRate(ByVal fit As Math.ModelFit.ModelBase)
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            curve.CalculateFinalInitalRate(fit)
        Next
    End Sub

    ''' <summary>
    ''' Compares the mean initial rate of included curves at the lowest flow with the mean at the
    ''' highest flow, corrected by a cube-root flow factor. NaN results when there are fewer than
    ''' two curves, when the lowest-flow group has a NaN rate, or when all included curves share one
    ''' flow.
    ''' </summary>
    Friend Sub CalculateQCRatio()

        Dim tmpCurve As ConcCurveItem = Nothing

        'Find the Khigh and Klow values by looking for the lowest and highest flow, in the included curves.
        Dim lowestFlow As Integer = Integer.MaxValue
        Dim lowestFlowInitialRateSum As Double = 0
        Dim numberOfCurvesWithLowestFlow As Integer = 0
        Dim highestFlow As Integer = Integer.MinValue
        Dim highestFlowInitialRateSum As Double = 0
        Dim numberOfCurvesWithHighestFlow As Integer = 0

        ' Counts all curves here, included or not.
        If (_blankSubtractedSampleCurves.Count < 2) Then
            _QCRatio = Double.NaN
            Exit Sub
        End If

        For Each tmpCurve In _blankSubtractedSampleCurves.Values
            If tmpCurve.Included Then
                If tmpCurve.Flow < lowestFlow Then
                    lowestFlow = tmpCurve.Flow
                End If
            End If
        Next

        For Each tmpCurve In _blankSubtractedSampleCurves.Values
            If tmpCurve.Included Then
                If tmpCurve.Flow = lowestFlow Then
                    numberOfCurvesWithLowestFlow += 1
                    ' Double.Equals treats NaN as equal to NaN, so this test does catch a missing
                    ' rate, unlike the = operator.
                    If tmpCurve.InitialRate.Equals(Double.NaN) Then
                        _QCRatio = Double.NaN
                        Exit Sub
                    Else
                        lowestFlowInitialRateSum += tmpCurve.InitialRate
                    End If
                End If
            End If
        Next

        Dim avarageLowestFlowInitialRate As Double
        avarageLowestFlowInitialRate = lowestFlowInitialRateSum / numberOfCurvesWithLowestFlow


        For Each tmpCurve In _blankSubtractedSampleCurves.Values
            If tmpCurve.Included Then
                If tmpCurve.Flow > highestFlow Then
                    highestFlow = tmpCurve.Flow
                End If
            End If
        Next

        For Each tmpCurve In _blankSubtractedSampleCurves.Values
            If tmpCurve.Included Then
                If tmpCurve.Flow = highestFlow Then
                    numberOfCurvesWithHighestFlow += 1
                    highestFlowInitialRateSum += tmpCurve.InitialRate
                End If
            End If
        Next


        Dim averageHighestFlowInitialRate As Double

        averageHighestFlowInitialRate = highestFlowInitialRateSum / numberOfCurvesWithHighestFlow


        ' Checked after both means are computed. Equal flows would make mtcRatio 1 and the final
        ' denominator zero.
        If highestFlow = lowestFlow Then
            _QCRatio = Double.NaN
            Exit Sub

        End If

        Dim estimatedRateConstantRatio As Double = averageHighestFlowInitialRate / avarageLowestFlowInitialRate
        ' mtcRatio = (low/high)^(1/3). For example, flows 8 and 64 give 2/4 = 0.5.
        Dim mtcRatio As Double = (lowestFlow) ^ (1 / 3) / (highestFlow) ^ (1 / 3)
        Dim estimatedMTCRelationShipCorrectedRateConstantRatio As Double = estimatedRateConstantRatio * mtcRatio
        ' With mtcRatio 0.5, a rate ratio of 2 gives (1.0 - 0.5)/0.5 = 1, and a rate ratio of 1
        ' gives (0.5 - 0.5)/0.5 = 0. So the value is 0 when the rate does not change with flow and
        ' 1 when it grows with the cube root of flow.
        _QCRatio = (estimatedMTCRelationShipCorrectedRateConstantRatio - mtcRatio) / ((1 - mtcRatio))
    End Sub

    ''' <summary>
    ''' Each element must be a ConcCurveItem. Curves go into the raw list only, so
    ''' PerformBlankSubtraction is needed before the working list has content.
    ''' </summary>
    Friend Sub AddCurves(ByVal curveArrayList As ArrayList)
        For Each concCurve As ConcCurveItem In curveArrayList
            _originalSampleCurves.Add(concCurve.SortKey, concCurve)
            If concCurve.CycleNumber < _lowestCycleNumber Then
                _lowestCycleNumber = concCurve.CycleNumber
            End If
        Next
    End Sub

    ''' <summary>
    ''' Set after the first Dispose call so that repeated calls do not dispose the curves again.
    ''' </summary>
    Dim disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose of managed and unmanaged resources.
        Dispose(True)

        ' This object will be cleaned up by the Dispose method.
        ' Take yourself off the Finalization queue to prevent finalization code for this object from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Disposes the curves of all three lists when called from Dispose. With disposing False, only
    ''' the flag is set.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                For Each curve As ConcCurveItem In _originalSampleCurves.Values
                    curve.Dispose()
                Next

                For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
                    curve.Dispose()
                Next

                For Each curve As ConcCurveItem In _blankSubtractedSampleCurvesBeforeCut.Values
                    curve.Dispose()
                Next
            End If

        End If
        Me.disposedValue = True
    End Sub


    ''' <summary>
    ''' Keeps the local flag and the shared series information in step. It needs
    ''' _sampleSeriesInformation to be set.
    ''' </summary>
    Friend Sub SetIncludeState(ByVal newIncludeState As Boolean)
        _included = newIncludeState
        _sampleSeriesInformation.Included = newIncludeState
    End Sub

    ''' <summary>
    ''' Only the working list is cut. The before-cut snapshot is left as is, so ClearCuts can undo
    ''' the cut.
    ''' </summary>
    Friend Sub Cut(ByVal fromX As Double, ByVal toX As Double)

        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            curve.XCut(fromX, toX)
        Next
    End Sub

    ''' <summary>
    ''' curveIndex is a position in each SortedList's key order, not a cycle number. Each list is
    ''' updated only when its count exceeds the index.
    ''' </summary>
    Friend Sub SetCurveIncludeState(ByVal curveIndex As Integer, ByVal newIncludeState As Boolean)
        If _blankSubtractedSampleCurvesBeforeCut.Count > curveIndex Then
            _originalSampleCurves.Values.Item(curveIndex).Included = newIncludeState
        End If
        If _blankSubtractedSampleCurves.Count > curveIndex Then
            _blankSubtractedSampleCurves.Values.Item(curveIndex).Included = newIncludeState
        End If
        If _blankSubtractedSampleCurvesBeforeCut.Count > curveIndex Then
            _blankSubtractedSampleCurvesBeforeCut.Values.Item(curveIndex).Included = newIncludeState
        End If
    End Sub

    ''' <summary>
    ''' Matches cycleName against each working curve's CycleNumber as text and returns that curve's
    ''' restart times. It returns Nothing when no curve matches.
    ''' </summary>
    Friend Function GetCurveRestartTimes(ByVal cycleName As String) As List(Of Double)
        'calculate restart times for curve (if curve deleted) 
        For Each curve As ConcCurveItem In Me._blankSubtractedSampleCurves.Values
            If curve.CycleNumber.ToString = cycleName Then
                Return curve.RestartTimes()
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a new ArrayList holding the snapshot's curve objects themselves, so changes to them
    ''' affect the snapshot.
    ''' </summary>
    Friend Function GetCurvesBeforeCut() As ArrayList
        Dim curveArray As New ArrayList
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurvesBeforeCut.Values
            curveArray.Add(curve)
        Next

        Return curveArray
    End Function

    ''' <summary>
    ''' Same as GetCurvesBeforeCut but for the working list.
    ''' </summary>
    Friend Function GetCurvesAfterCut() As ArrayList
        Dim curveArray As New ArrayList
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            curveArray.Add(curve)
        Next

        Return curveArray
    End Function

    ''' <summary>
    ''' The loop does not stop early, so curve ends up as the last included curve in key order. It
    ''' returns False with curve Nothing when none is included.
    ''' </summary>
    Friend Function GetAnyInlcudedCurveAfterCut(ByRef curve As ConcCurveItem) As Boolean
        curve = Nothing
        For Each tmpCurve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            If tmpCurve.Included Then
                curve = tmpCurve
            End If
        Next

        Return Not IsNothing(curve)
    End Function

    ''' <summary>
    ''' Draws the series' included curves. With showBlanks it draws the raw curves plus the matching
    ''' blank curves. Otherwise it draws the after-cut or before-cut blank-subtracted curves.
    ''' </summary>
    Friend Sub DisplayInChart( _
        ByVal chart As ConcChartControl, _
        ByVal afterCut As Boolean, _
        ByVal showBlanks As Boolean, _
        ByVal sameColor As Boolean, _
        ByVal color As Color, _
        ByVal displayTitle As Boolean)

        ' Keyed Visual Basic Collection used to draw each blank curve once, keyed by
        ' "CycleName:CurveName", even when several sample curves share a blank.
        Dim colColorString As New Collection
        Dim toolTip As String
        Dim color1 As Color
        Dim sortedlist As SortedList(Of String, ConcCurveItem)
        Dim Id As Integer = 0
        Dim tmpBlankCurve As ConcCurveItem = Nothing

        'CurveList to diusplay, depending on showBlanks and afterCut
        If displayTitle Then
            chart.Title = _sampleSeriesInformation.Sample + "    " + _sampleSeriesInformation.Curve
        End If

        ' showBlanks takes priority over afterCut when choosing the list.
        If showBlanks Then
            sortedlist = _originalSampleCurves
        ElseIf afterCut Then
            sortedlist = _blankSubtractedSampleCurves
        Else
            sortedlist = _blankSubtractedSampleCurvesBeforeCut
        End If

        For Each curve As ConcCurveItem In sortedlist.Values

            toolTip = curve.ToolTip
            If sameColor Then
                color1 = color
            Else
                ' Id counts every curve, including excluded ones, so each curve keeps the same
                ' palette color whether or not others are hidden.
                color1 = CalibrationFreeConc.GetColor(Id)

            End If

            If curve.Included = True Then
                curve.DisplayInChart(chart, toolTip, color1)
            End If
            Id = Id + 1
        Next

        'Display Blank curves
        If _blankSubtracted And showBlanks = True Then

            'Get all blank curves to display
            For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
                ' The blank matching each subtracted curve is looked up through tmpBlankCurve.
                ' Only curves that get a blank are collected.
                _blankSubSet.GetBlankCurve(curve, tmpBlankCurve)
                If Not IsNothing(tmpBlankCurve) Then
                    If colColorString.Contains(tmpBlankCurve.CycleName & ":" & tmpBlankCurve.CurveName) = False Then
                        colColorString.Add(tmpBlankCurve, tmpBlankCurve.CycleName & ":" & tmpBlankCurve.CurveName, Nothing, Nothing)

                    End If
                End If

            Next

            color1 = CalibrationFreeConc.GetBlankColor()

            For Each tmpBlankCurve In colColorString
                If CalibrationFreeConcSettings.MoreThanOneResultFile = True Then
                    ' The file number is prefixed only when several result files are loaded. For
                    ' example, file 2, cycle 15, flow 10 gives "#2-15  Flow: 10(unit)".
                    toolTip = "#" & tmpBlankCurve.FileNumber.ToString & "-" & tmpBlankCurve.CycleNumber.ToString()
                Else
                    toolTip = "#" & tmpBlankCurve.CycleNumber.ToString()
                End If

                toolTip = toolTip & "  Flow: " & tmpBlankCurve.Flow.ToString() & "(" & CalibrationFreeConcSettings.FlowUnit & ")"
                tmpBlankCurve.DisplayInChart(chart, toolTip, color1)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes one summary row for the series, followed by one sub-row per working curve starting at
    ''' rowIndex. It returns the number of rows written, which is the curve count + 1: 3 curves
    ''' return 4.
    ''' </summary>
    Friend Function DisplayInGrid(ByVal grid As WizardGridControl, ByVal seriesIndex As Integer, ByVal rowIndex As Integer, ByVal cyclesExpanded As Boolean) As Integer
        'display sample series in grid
        Dim cyclenumer As Integer
        Dim number As Integer
        Dim g As GridControl
        cyclenumer = 1

        g = grid.Grid
        g(rowIndex, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SAMPLE_SERIES
        g(rowIndex, GRID_COL_CHECK).CellType = "CheckBox"
        g(rowIndex, GRID_COL_CHECK).CheckBoxOptions = New GridCheckBoxCellInfo(True.ToString, False.ToString, "Indeterminate", True)
        number = GetNumberOfIncludedCurves()
        ' The check box shows the series flag when no curve or every curve is included. A mix of
        ' included and excluded curves gives the Indeterminate state.
        If number = 0 Or number = _blankSubtractedSampleCurves.Count Then
            g(rowIndex, GRID_COL_CHECK).CellValue = _included
        Else
            g(rowIndex, GRID_COL_CHECK).TriState = True
            g(rowIndex, GRID_COL_CHECK).CellValue = "Indeterminate"
        End If
        g(rowIndex, GRID_COL_FILE).Text = CStr(_sampleSeriesInformation.FileNumber)
        g(rowIndex, GRID_COL_SERIES_INDEX).Text = seriesIndex.ToString
        g(rowIndex, GRID_COL_LIGAND).Text = _sampleSeriesInformation.Ligand
        g(rowIndex, GRID_COL_CURVE).Text = _sampleSeriesInformation.Curve
        g(rowIndex, GRID_COL_SAMPLE).Text = _sampleSeriesInformation.Sample

        g(rowIndex, GRID_COL_DILUTION_FACTOR).CellValue = _sampleSeriesInformation.DilutionFactor
        g(rowIndex, GRID_COL_TEMP).CellValue = _sampleSeriesInformation.Temp
        ' A NaN QC ratio appears as "nd" instead of a number.
        g(rowIndex, GRID_COL_QC_RATIO).CellValue = IIf(Double.IsNaN(_QCRatio), "nd", _QCRatio)
        g(rowIndex, GRID_COL_MOLECULAR_WEIGHT).CellValue = _sampleSeriesInformation.MolecularWeight
        g(rowIndex, GRID_COL_DIFFUSION).CellValue = _sampleSeriesInformation.DiffusionConstant
        g.RowStyles(rowIndex).BackColor = grid.SAMPLE_SERIES_ROW_COLOR

        ' The summary row is always visible, and sub-rows are visible only when cyclesExpanded is
        ' True.
        g.HideRows(rowIndex) = False
        rowIndex += 1

        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            ' Sub-rows carry a zero-based index within the series. Their summary columns are
            ' blanked so that only the curve's own DisplayInGrid values show.
            g(rowIndex, GRID_COL_SUB_SERIES_INDEX).Text = (cyclenumer - 1).ToString
            g(rowIndex, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SUB_ROW
            g(rowIndex, GRID_COL_CHECK).Text = ""
            g(rowIndex, GRID_COL_FILE).Text = ""
            g(rowIndex, GRID_COL_SERIES_INDEX).Text = seriesIndex.ToString
            g(rowIndex, GRID_COL_LIGAND).Text = ""
            g(rowIndex, GRID_COL_CURVE).Text = ""
            g(rowIndex, GRID_COL_SAMPLE).Text = ""
            g(rowIndex, GRID_COL_TEMP).Text = ""
            g(rowIndex, GRID_COL_MOLECULAR_WEIGHT).Text = ""
            g(rowIndex, GRID_COL_DIFFUSION).Text = ""
            curve.DisplayInGrid(grid.Grid, rowIndex)
            g.HideRows(rowIndex) = (Not cyclesExpanded)
            g.RowStyles(rowIndex).BackColor = grid.SAMPLE_SERIES_SUBROW_COLOR
            rowIndex += 1
            cyclenumer += 1
        Next

        g = Nothing

        Return cyclenumer
    End Function

    Friend Function GetNumberOfCurves() As Integer
        Return _blankSubtractedSampleCurves.Count
    End Function

    Friend Function GetNumberOfIncludedCurves() As Integer
        Dim count As Integer
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            If curve.Included Then
                count += 1
            End If
        Next

        Return count
    End Function

    Friend ReadOnly Property Fit() As Math.ModelFit.ModelBase
        Get
            Return _fit
        End Get
    End Property
    Friend Sub AddFit(ByVal myFit As Math.ModelFit.ModelBase)
        _fit = myFit
    End Sub

    ''' <summary>
    ''' Restores the series information, indices, fit range and working curves from a saved section.
    ''' Curves are loaded only into the working list, so the raw list and before-cut snapshot stay
    ''' empty until other methods fill them.
    ''' </summary>
    Friend Sub Open(ByVal seriesSection As XmlSection, ByVal dataReader As DataReader)
        Dim cncCurveSection As XmlSection
        Dim count As Integer
        Dim curve As ConcCurveItem
        Dim flowCell As FlowCellInformation = Nothing

        Dim fileNumber As Integer
        Dim sampleName As String
        Dim ligand As String
        Dim curveName As String
        Dim temp As Integer
        Dim molecularWeight As Double
        Dim diffusionConstant As Double
        Dim flowCellNumber As Integer
        Dim ifcName As String

        fileNumber = seriesSection.GetInteger(_SECTION_FILE_NUMBER)
        sampleName = seriesSection.GetString(_SECTION_SAMPLE_NAME)
        ligand = seriesSection.GetString(_SECTION_LIGAND)
        curveName = seriesSection.GetString(_SECTION_CURVE_NAME)
        temp = seriesSection.GetInteger(_SECTION_TEMPERATURE)
        molecularWeight = seriesSection.GetDouble(_SECTION_MOLECULAR_WEIGHT)
        diffusionConstant = seriesSection.GetDouble(_SECTION_DIFFUSION_CONSTANT)
        flowCellNumber = seriesSection.GetInteger(_SECTION_FLOWCELL_NUMBER)
        ifcName = seriesSection.GetString(_SECTION_IFC_TYPE)
        ' A missing IfcType node yields Nothing and falls back to the "TYPE105" flow cell type.
        If ifcName Is Nothing Then
            ifcName = "TYPE105"
        End If
        Dim dilution As Double = CDbl(seriesSection.GetString(_SECTION_SAMPLE_DILUTION))
        ' A dilution below 1 is raised to 1, so the factor never shrinks concentrations.
        If dilution < 1 Then
            dilution = 1
        End If
        CalibrationFreeConcSettings.GetFlowCellInformation(ifcName, flowCell)
        _sampleSeriesInformation = New SampleSeriesInformation(fileNumber, sampleName, temp, ligand, curveName, molecularWeight, diffusionConstant, flowCellNumber, flowCell, dilution)
        'QCRatio can be nothing becouse earlier version of savecalculation may not exist so need to be backwards compatible
        If seriesSection.GetNode(_SECTION_QC_RATIO) Is Nothing Then
            _QCRatio = Double.NaN
        Else
            _QCRatio = seriesSection.GetDouble(_SECTION_QC_RATIO)
        End If
        _sampleSeriesInformation.Index = seriesSection.GetInteger(_SECTION_INDEX)
        _fitIndex = seriesSection.GetInteger(_SECTION_FIT_INDEX)
        _blankSubtracted = seriesSection.GetBoolean(_SECTION_BLANK_SUBTRACTED)
        _includedIndex = seriesSection.GetInteger(_INCLUDED_INDEX)
        ' The inclusion state is always reset to True here, whatever Save wrote under Included.
        _sampleSeriesInformation.Included = True
        _included = True
        ' If the saved values are NaN, the lazy getters derive the range from the curves loaded
        ' below.
        Me.FitStartAdjusted = seriesSection.GetDouble(_SECTION_FIT_START_ADJ)
        Me.FitStopAdjusted = seriesSection.GetDouble(_SECTION_FIT_END_ADJ)

        count = 0
        ' Reads Curve0, Curve1 and so on until the first missing number, matching the numbering
        ' Save writes. A gap ends loading there.
        Do
            cncCurveSection = seriesSection.GetSection(_SECTION_CURVE & count.ToString)
            If (cncCurveSection Is Nothing) Then
                Exit Do
            End If

            curve = New ConcCurveItem
            'File number and sample name are passed in order to be able to retrieve the raw curve for blank subtraction.
            curve.Open(cncCurveSection, dataReader, curveName, fileNumber, sampleName)
            _blankSubtractedSampleCurves.Add(curve.SortKey, curve)
            ' The lowest cycle number is updated as in AddCurves, which CompareTo, Equals and
            ' SortKey rely on.
            If curve.CycleNumber < _lowestCycleNumber Then
                _lowestCycleNumber = curve.CycleNumber
            End If

            count += 1
        Loop

    End Sub

    ''' <summary>
    ''' Writes the series information and state as child nodes, then one numbered section per
    ''' working curve in key order. Open reads these back by the same names.
    ''' </summary>
    Friend Sub Save(ByVal seriesSection As XmlSection)
        Dim name As String
        Dim cncCurveSection As XmlSection
        Dim count As Integer
        seriesSection.AddChildNode(_SECTION_CURVE_NAME, _sampleSeriesInformation.Curve, XmlSectionValueNodeType.CData)
        seriesSection.AddChildNode(_SECTION_SAMPLE_NAME, _sampleSeriesInformation.Sample, XmlSectionValueNodeType.CData)
        seriesSection.AddChildNode(_SECTION_TEMPERATURE, _sampleSeriesInformation.Temp)
        seriesSection.AddChildNode(_SECTION_DIFFUSION_CONSTANT, _sampleSeriesInformation.DiffusionConstant)
        seriesSection.AddChildNode(_SECTION_FILE_NUMBER, _sampleSeriesInformation.FileNumber)
        seriesSection.AddChildNode(_SECTION_FLOWCELL_NUMBER, _sampleSeriesInformation.FlowCellNumber)
        seriesSection.AddChildNode(_SECTION_LIGAND, _sampleSeriesInformation.Ligand, XmlSectionValueNodeType.CData)
        seriesSection.AddChildNode(_SECTION_MOLECULAR_WEIGHT, _sampleSeriesInformation.MolecularWeight)
        seriesSection.AddChildNode(_SECTION_QC_RATIO, _QCRatio)
        seriesSection.AddChildNode(_SECTION_SAMPLE_DILUTION, _sampleSeriesInformation.DilutionFactor)
        seriesSection.AddChildNode(_SECTION_IFC_TYPE, _sampleSeriesInformation.FlowCellInfo.IFCName, XmlSectionValueNodeType.CData)
        seriesSection.AddChildNode(_SECTION_INCLUDED, _sampleSeriesInformation.Included)
        seriesSection.AddChildNode(_SECTION_INDEX, _fitIndex)
        seriesSection.AddChildNode(_SECTION_FIT_INDEX, _fitIndex)
        seriesSection.AddChildNode(_SECTION_BLANK_SUBTRACTED, _blankSubtracted)
        seriesSection.AddChildNode(_INCLUDED_INDEX, _includedIndex)
        ' Reading through the properties stores the derived range when none was set, so Open gets
        ' a concrete range back.
        seriesSection.AddChildNode(_SECTION_FIT_START_ADJ, FitStartAdjusted)
        seriesSection.AddChildNode(_SECTION_FIT_END_ADJ, FitStopAdjusted)

        count = 0
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            name = _SECTION_CURVE & count.ToString()
            cncCurveSection = New XmlSection("<" & name & "></" & name & ">")
            curve.Save(cncCurveSection)
            seriesSection.AddChildSection(cncCurveSection)

            count += 1
        Next
    End Sub

    ''' <summary>
    ''' Latest FitStart over all working curves, which is the start of the range every curve covers.
    ''' For example, starts 10 and 20 give 20. It returns NaN with no curves.
    ''' </summary>
    Friend Function GetFitStart() As Double
        Dim result As Double = Double.NaN
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            If result.Equals(Double.NaN) Then
                result = curve.FitStart
            Else
                result = System.Math.Max(result, curve.FitStart)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Earliest FitEnd over all working curves. For example, ends 100 and 80 give 80, so with the
    ''' starts above the common range is 20 to 80.
    ''' </summary>
    Private Function GetFitEnd() As Double
        Dim result As Double = Double.NaN
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            If result.Equals(Double.NaN) Then
                result = curve.FitEnd
            Else
                result = System.Math.Min(result, curve.FitEnd)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Applies the adjusted range, or the derived common range when none is set, to each working
    ''' curve.
    ''' </summary>
    Friend Sub AdjustFitRange()
        For Each curve As ConcCurveItem In _blankSubtractedSampleCurves.Values
            curve.XAdjust(FitStartAdjusted, FitStopAdjusted)
        Next
    End Sub

    ''' <summary>
    ''' Compares fixed-width strings of file number, lowest cycle number and flow cell number, each
    ''' left-padded with zeros to 5 digits. String order then matches numeric order for non-negative
    ''' values up to 5 digits: file 2, cycle 17, cell 3 gives "000020001700003".
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim SampleSeriesOne As SampleSeriesItem = CType(obj, SampleSeriesItem)
        Dim stringOne As String
        Dim stringTwo As String

        stringOne = Me._sampleSeriesInformation.FileNumber.ToString.PadLeft(5, "0"c) + _
        Me._lowestCycleNumber.ToString.PadLeft(5, "0"c) + Me._sampleSeriesInformation.FlowCellNumber.ToString.PadLeft(5, "0"c)
        stringTwo = SampleSeriesOne.SampleSeriesInfo.FileNumber.ToString.PadLeft(5, "0"c) + _
        SampleSeriesOne._lowestCycleNumber.ToString.PadLeft(5, "0"c) + SampleSeriesOne.SampleSeriesInfo.FlowCellNumber.ToString.PadLeft(5, "0"c)
        Return stringOne.CompareTo(stringTwo)
    End Function
    ''' <summary>
    ''' Uses the same key as CompareTo, so two series are equal exactly when CompareTo returns 0.
    ''' obj must be a SampleSeriesItem for the cast to succeed.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim SampleSeriesOne As SampleSeriesItem = CType(obj, SampleSeriesItem)
        Dim stringOne As String
        Dim stringTwo As String

        stringOne = Me._sampleSeriesInformation.FileNumber.ToString.PadLeft(5, "0"c) + _
        Me._lowestCycleNumber.ToString.PadLeft(5, "0"c) + Me._sampleSeriesInformation.FlowCellNumber.ToString.PadLeft(5, "0"c)
        stringTwo = SampleSeriesOne.SampleSeriesInfo.FileNumber.ToString.PadLeft(5, "0"c) + _
        SampleSeriesOne._lowestCycleNumber.ToString.PadLeft(5, "0"c) + SampleSeriesOne.SampleSeriesInfo.FlowCellNumber.ToString.PadLeft(5, "0"c)
        Return stringOne.Equals(stringTwo)
    End Function

End Class
