' Draws the concentration analysis charts through the BChart5 control. The charts are the sample
' chart's points and fitted curve, and the calibration chart's points and fitted curves for every
' selected calibration curve. PlotCurvesInSampleChart runs PlotControlSamples when control samples
' are enabled, then PlotSamples, then draws the current curve. PlotCurvesInCalibrationChart plots
' each selected curve's items through AddPointInPlot and its fitted expression through DrawCurve.
' DrawCurve fills _calibrationChartCurveMap or _sampleChartCurveMap with curve handle to curve
' number, and both maps are cleared before each redraw. Each routine turns AutoRedraw off while it
' changes the chart, then rescales with 28-unit margins.
#Region "  Imports "

Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.SharedModules
Imports AxBchartLib
Imports BchartLib
Imports System.Drawing
Imports System.Collections
Imports System.Collections.Specialized



#End Region

Partial Public Class ConcentrationAnalysis
    Inherits EvaluationItemBase

#Region " Member Variables "

#End Region

#Region " Constants "
    ' Constants for chart text labeling

    ' BChart5 Constants
#End Region

#Region " Chart Drawing methods "

    ''' <summary>
    ''' Removes every point, then plots each sample item of the current curve (_currentCalibCurve)
    ''' with x as the calculated concentration and y as the relative response or slope. Points
    ''' outside the curve's range are skipped. If there are no sample groups, a message label is
    ''' shown instead. AutoRedraw is left off here, and PlotCurvesInSampleChart switches it back on
    ''' after drawing the curve.
    ''' </summary>
    Friend Sub PlotSamples(ByVal chart As AxBChart, ByVal theCalibrationData As CalibrationData)
        'Do not include control samples in the Sample Chart
        Dim uncontrolledSampleGroups As Hashtable = theCalibrationData.SampleGroupCollection
        Dim uncontrolledCalibrationGroups As Hashtable = theCalibrationData.CalibrationGroupCollection

        Dim currentCalibrationGroup As CalibrationCurveItem
        Dim calibrationItems As ArrayList
        Dim colorIndex As Integer = 0
        Dim theCalibrationItem As CalibrationItem

        chart.AutoRedraw = False
        Call BChart5.cPointRemoveAll(chart.lChart)


        Dim newPointItem As bcPointItem
        Dim labelText As String
        Dim noDataMarkerStyleValue As psMarkerStyle


        Dim sampleText As String

        Dim calibrationCurveNumber As Integer = Me._currentCalibCurve
        Dim Key As String

        If uncontrolledSampleGroups.Count > 0 Then
            ' colorIndex only goes from 0 to 1 and is not changed inside the loops, so every
            ' sample point uses colour entry 1. PlotCurvesInSampleChart also uses entry 1 for the
            ' curve.
            colorIndex += 1
            If colorIndex > MENU_EXCLUDECURVE_INDEX Then colorIndex = 1
            ' Each key is converted with CInt to look up its group, and its text is reused in the
            ' point's Data.Tag.
            For Each Key In uncontrolledSampleGroups.Keys()

                Dim uncontrolledSamples As CalibrationCurveItem = DirectCast(uncontrolledSampleGroups(CInt(Key)), CalibrationCurveItem)
                ' Precondition: _currentCalibCurve must be a key of CalibrationGroupCollection,
                ' because this group's MinValue and MaxValue bound every plotted point below.
                currentCalibrationGroup = DirectCast(uncontrolledCalibrationGroups(calibrationCurveNumber), CalibrationCurveItem)
                calibrationItems = uncontrolledSamples.CalibrationItemSet.Items

                For Each theCalibrationItem In calibrationItems
                    ' Any concentration other than "N/A" must parse with invariant culture, since
                    ' both Double.Parse and Single.Parse below would throw otherwise.
                    If theCalibrationItem.CalibrationCurve = calibrationCurveNumber AndAlso theCalibrationItem.CalculatedConcentration <> "N/A" Then
                        ' A triangle marks an included item and a square an excluded one, the same
                        ' convention as on the calibration chart.
                        If theCalibrationItem.Included Then
                            noDataMarkerStyleValue = psMarkerStyle.psMarkerTriangle
                        Else
                            noDataMarkerStyleValue = psMarkerStyle.psMarkerSquare
                        End If

                        ' Cycle stored in external file
                        'Problem with tooltips in Sample graph when stored in external file
                        labelText = "#"
                        ' With several result files the file number prefixes the cycle. For
                        ' example, file 2 cycle 15 gives "#2-15: Sample=...", and with one file it
                        ' gives "#15: Sample=...".
                        If _dataReader.NumberOfResultFiles > 1 Then
                            labelText &= theCalibrationItem.FileNumber & "-"
                        End If
                        labelText &= theCalibrationItem.CycleNumber
                        labelText &= ": Sample="
                        labelText &= theCalibrationItem.SampleId
                        ' Only the wording changes with _dilutionFactorIncluded; the value shown
                        ' is CalculatedConcentration either way.
                        If _dilutionFactorIncluded Then
                            labelText &= ", Meas. Conc="
                        Else
                            labelText &= ", Calc. Conc="
                        End If
                        labelText &= DblToStr(Double.Parse(theCalibrationItem.CalculatedConcentration, System.Globalization.NumberFormatInfo.InvariantInfo))
                        labelText &= " "
                        labelText &= theCalibrationData.ConcentrationUnit
                        newPointItem = New bcPointItem
                        ' The x value is a Single parsed from the same string, and the range check
                        ' below compares this Single.
                        newPointItem.x = Single.Parse(theCalibrationItem.CalculatedConcentration, System.Globalization.NumberFormatInfo.InvariantInfo)


                        ' Relative response takes priority over slope. When both are zero, y is
                        ' left unset on the new point.
                        If theCalibrationItem.RelativeResponse <> 0 Then
                            newPointItem.y = CSng(theCalibrationItem.RelativeResponse)
                        ElseIf theCalibrationItem.Slope <> 0 Then
                            newPointItem.y = CSng(theCalibrationItem.Slope)
                        End If

                        newPointItem.Style.MarkerStyle = noDataMarkerStyleValue

                        ' The stored Color is packed with RGB and converted to the UInt32 colour
                        ' value the point style takes.
                        newPointItem.Style.Color = System.Convert.ToUInt32(RGB(_chartColorArray(colorIndex).R, _chartColorArray(colorIndex).G, _chartColorArray(colorIndex).B))

                        ' The tag has the form "groupKey:cycle:file", so group 3, cycle 12, file 1
                        ' gives "3:12:1". AddPointInPlot uses the same shape with the calibration
                        ' curve number first.
                        newPointItem.Data.Tag = (Key & ":" & theCalibrationItem.CycleNumber & ":" & theCalibrationItem.FileNumber)
                        newPointItem.Tag = labelText
                        newPointItem.Data.Label = labelText




                        newPointItem.LabelOrientation = psLabelOrientation.psVertical
                        newPointItem.LabelPlacement = psLabelPlacement.psCenterTop
                        newPointItem.Style.Size = MARKER_SIZE
                        ' -1 is the COM value for True.
                        newPointItem.AllowExport = -1 ' True


                        ' Label visibility follows the sample-chart setting as 1 or 0.
                        If Me._isPointLabelsIncludedSampleChart Then
                            newPointItem.LabelVisible = 1
                        Else
                            newPointItem.LabelVisible = 0
                        End If
                        Dim minFromCalGrp As Double
                        minFromCalGrp = currentCalibrationGroup.MinValue
                        Dim maxFromCalGrp As Double
                        maxFromCalGrp = currentCalibrationGroup.MaxValue
                        'Restrict samples out of range(of conc.) being drawn on Sample graph
                        If newPointItem.x > minFromCalGrp And newPointItem.x < maxFromCalGrp Then
                            ' The range comparisons are strict, so a point exactly at MinValue or
                            ' MaxValue is dropped. For example, with a range of 0 to 10, a point
                            ' at x = 10 is not plotted.
                            Call BChart5.cPointAdd(chart.lChart, newPointItem)
                        End If
                    End If
                Next
            Next

        Else ' No uncontrolled sample in to be displayed in sample chart.

            ' If the file holds control samples, the label is cleared; otherwise the "no control
            ' samples" text is shown.
            If AnySamplesInFile(CycleASP.ControlSample) Then


                sampleText = ""

            Else

                sampleText = "No control samples are available."

            End If
            ' Label slot 8 receives the message, then LabelId goes back to slot 1, which the other
            ' routines use for the chart title.
            chart.LabelId = CShort(8)
            chart.LabelFont = New Font("Arial", 12)
            chart.LabelText = sampleText
            chart.LabelId = CShort(1)

        End If
        ' Concentration should be displayed in samples chart.
        SetXAxisUnitAndLabel(Me._currentCalibrationData.ConcentrationUnit, Me._CHART_X_AXIS_CALIBRATION, chart)

        ' The Y label and unit follow the response type; for any other type the axis label is left
        ' unchanged.
        If Me._currentCalibrationData.CalibResponseType = Me.RELATIVE_RESPONSE_TYPE Then
            SetYAxisUnitAndLabel(Me._RELATIVE_RESPONSE_UNIT, Me.RELATIVE_RESPONSE_TYPE, chart)
        ElseIf Me._currentCalibrationData.CalibResponseType = Me.SLOPE_TYPE Then
            SetYAxisUnitAndLabel(Me._SLOPE_UNIT, Me.SLOPE_TYPE, chart)
        End If

        Dim verticalMargin = 28
        Dim horizontalMargin = 28

        Call BChart5Util.BChartRescale(chart, False, verticalMargin, horizontalMargin)


    End Sub
    ' The concentration label should be on both the Conc. Cal. & Conc. Samples graphs
    ' Fix axis labels misplacement
    ' Draw curves in calibration chart.
    Friend Sub PlotCurvesInCalibrationChart(ByVal theCalibrationData As CalibrationData)

        ' Clears the calibration chart and plots every item of each curve chosen in
        ' _calibCurveSelectBox. Each curve gets the next colour entry, and its fitted expression
        ' is drawn when fitting succeeded. After the loop AddParameters receives the last curve
        ' visited, its number and the selection count.
        Dim chart As AxBchartLib.AxBchart = Me._concAnalysisUserContol.CalibrationChart


        Dim verticalMargin As Integer = 28
        Dim horizontalMargin As Integer = 28

        Dim j As Integer
        Dim currentPsMarkerStyle As psMarkerStyle
        ' This is the line style passed to DrawCurve: 6 for an included curve with included items,
        ' 2 for an excluded curve.
        Dim curLineStylevalue As Integer = 6
        Dim colorIndex As Integer

        Dim minimum As Double = Double.MaxValue
        Dim maximum As Double = Double.MinValue
        Dim response As Double
        Dim selectedCalCurve As ArrayList
        Dim labelText As String
        Dim calibrationGroups As Hashtable = theCalibrationData.CalibrationGroupCollection
        Dim theCalibration As CalibrationCurveItem = Nothing
        Dim calibrationItems As ArrayList
        Dim calibrationCurveNumber As Integer
        Dim maxMinInfo As String

        Dim XArray(1000) As Double
        Dim YArray(1000) As Double

        chart.AutoRedraw = False

        chart.LabelId = CShort(1)
        chart.LabelText = ""
        ' Finish button should be disabled when no curves are drawn.
        Me._concAnalysisUserContol.FinishButton.Enabled = True

        Call BChart5.cPointRemoveAll(chart.lChart)

        ' Points and curves are both removed and the handle map is cleared. DrawCurve only adds
        ' handles that are missing, so stale entries from an earlier draw would otherwise map
        ' handles to the wrong curve numbers.
        Call BChart5.cCrvDeleteAll(chart.lChart)

        'Wrong Calibration curve comes when one curve is de selected and older med selected from Calibration Curve menu
        Me._calibrationChartCurveMap.Clear()

        If calibrationGroups.Count > 0 Then


            ' The selection is a list of curve numbers, and its order decides the colours. The
            ' first curve gets entry 1, the next entry 2, and after MENU_EXCLUDECURVE_INDEX curves
            ' the entries start again at 1.
            selectedCalCurve = Me._calibCurveSelectBox.GetSelection()


            ' Maintain consistency betweens spin caption and spin text.
            ' Spincaption should show sampleId instead of m or d for control samples

            Me._concAnalysisUserContol.CurveNamesCalibrationChart = selectedCalCurve

            If selectedCalCurve.Count > 0 Then
                ' Spin captions are set only when at least one curve is selected.
                Call SetSpinSelectCaptions(selectedCalCurve, Me._concAnalysisUserContol._calibrationSpinSelector)

            End If

            For Each calibrationCurveNumber In selectedCalCurve

                ' Precondition: every selected number must be a key of calibrationGroups.
                theCalibration = CType(calibrationGroups(calibrationCurveNumber), CalibrationCurveItem)
                calibrationItems = theCalibration.CalibrationItemSet.Items
                colorIndex = colorIndex + 1
                If colorIndex > MENU_EXCLUDECURVE_INDEX Then
                    colorIndex = 1
                End If
                Dim item As CalibrationItem
                For Each item In calibrationItems

                    ' Response takes relative response first, then slope, else 0.
                    If item.RelativeResponse <> 0 Then
                        response = item.RelativeResponse
                    ElseIf item.Slope <> 0 Then
                        response = item.Slope
                    Else
                        response = 0
                    End If

                    ' If the curve is excluded, all its items are squares and it gets line style
                    ' 2. If it is included, each item's own flag picks triangle or square.
                    If theCalibration.Included Then

                        If item.Included Then
                            currentPsMarkerStyle = psMarkerStyle.psMarkerTriangle
                            curLineStylevalue = 6
                            minimum = System.Math.Min(minimum, item.SampleConcentration)
                            maximum = System.Math.Max(maximum, item.SampleConcentration)
                            XArray(j) = item.SampleConcentration
                            YArray(j) = response
                        Else
                            currentPsMarkerStyle = psMarkerStyle.psMarkerSquare
                        End If

                    Else
                        curLineStylevalue = 2
                        currentPsMarkerStyle = psMarkerStyle.psMarkerSquare

                    End If

                    ' Cycle stored in external file
                    'Problem with tooltips in Sample graph when stored in external file
                    labelText = "#"
                    If _dataReader.NumberOfResultFiles > 1 Then
                        labelText &= item.FileNumber & "-"
                    End If
                    labelText &= item.CycleNumber & ": " & "Conc=" & DblToStr(item.SampleConcentration) _
                        & " " & theCalibrationData.ConcentrationUnit

                    j = j + 1
                    ' Every item is plotted, included or not, and tagged with its curve number so
                    ' a clicked point can be traced back to its curve.
                    Call AddPointInPlot(calibrationCurveNumber, item.SampleConcentration, response, item.CycleNumber, item.FileNumber, _chartColorArray(colorIndex), currentPsMarkerStyle, labelText, chart)


                Next

                ReDim Preserve XArray(j - 1)
                ReDim Preserve YArray(j - 1)

                ' Points of a failed fit stay on the chart, but no curve is drawn for it.
                If theCalibration.FittingSuccessful Then

                    ' Draw notation in the calibration chart showing the number of samples.
                    maxMinInfo = GetChartTitle(calibrationGroups, calibrationItems, selectedCalCurve.Count)

                    ' The curve is drawn only between the fitted group's MinValue and MaxValue, in
                    ' the same colour as its points.
                    DrawCurve(calibrationCurveNumber, "Calibration curve " & CStr(calibrationCurveNumber), chart, theCalibration.BChart5Expression, theCalibration.MaxValue, theCalibration.MinValue, _chartColorArray(colorIndex), curLineStylevalue, maxMinInfo)

                End If

                ' The collectors and the j counter are reset for the next curve.
                XArray = New Double(1000) {}
                YArray = New Double(1000) {}
                j = 0
                minimum = Double.MaxValue
                maximum = Double.MinValue

            Next

            ' Add variable parameters column in result grid
            AddParameters(theCalibrationData.FittingFunction, theCalibration, selectedCalCurve.Count, calibrationCurveNumber)


        Else ' there is no Calibration curve.
            ' With no curves, AddParameters gets an empty CalibrationCurveItem and zero counts,
            ' and Finish is disabled.
            AddParameters(theCalibrationData.FittingFunction, New CalibrationCurveItem, 0, 0)
            Me._concAnalysisUserContol.FinishButton.Enabled = False

        End If

        ' Redraw is restored before rescaling, so the chart repaints once with all points and
        ' curves in place.
        chart.AutoRedraw = True
        Call BChart5Util.BChartRescale(chart, False, verticalMargin, horizontalMargin)

    End Sub


    ''' <summary>
    ''' Builds the title text: the one SampleId shared by calibCurve's items, "Mixed analytes" if
    ''' they differ, or "" if the list is empty. For several curves with a single analyte, every
    ''' selected curve is rescanned. uniqueSampleIdColl is not cleared between curves, so two curves
    ''' "Cu" and "Zn" leave it with two IDs and return "Mixed analytes". Two curves both "Cu" return
    ''' "Cu".
    ''' </summary>
    Private Function GetChartTitle(ByVal calibGroupCollection As Hashtable, ByVal calibCurve As ArrayList, ByVal noOfCurves As Integer) As String
        Dim singleSampleId As String = ""
        Dim calibrationItems As ArrayList
        Dim uniqueSampleIdColl As New StringCollection
        Dim uniqueSampleIdColl2 As New StringCollection
        Dim maxMinInfo As String = ""
        Dim item As CalibrationItem = Nothing
        For Each item In calibCurve
            If uniqueSampleIdColl.Contains(item.SampleId) = False Then
                uniqueSampleIdColl.Add(item.SampleId)
            End If
        Next

        If uniqueSampleIdColl.Count > 0 Then

            If uniqueSampleIdColl.Count > 1 Then
                singleSampleId = "Mixed analytes"
            Else
                ' After the For Each, item holds the last element, whose SampleId is the single
                ' unique one.
                singleSampleId = item.SampleId

            End If
        End If


        ' Graph should contain all the samples name for overlaid curve instead of showing mixed analyte

        If noOfCurves > 1 Then
            If singleSampleId = "Mixed analytes" Then

                maxMinInfo = singleSampleId


            Else
                uniqueSampleIdColl.Clear()
                singleSampleId = ""
                Dim calibrationCurveNumber As Integer
                ' The curves are re-read from the select box, not from the caller, so the result
                ' follows the current selection.
                Dim listOfCalibCurve As ArrayList = Me._calibCurveSelectBox.GetSelection()

                For Each calibrationCurveNumber In listOfCalibCurve
                    calibrationItems = CType(calibGroupCollection(calibrationCurveNumber), CalibrationCurveItem).CalibrationItemSet.Items
                    For Each item In calibrationItems
                        If uniqueSampleIdColl.Contains(item.SampleId) = False Then
                            uniqueSampleIdColl.Add(item.SampleId)
                        End If

                        singleSampleId = item.SampleId
                    Next
                    If uniqueSampleIdColl.Count > 0 Then

                        If uniqueSampleIdColl.Count > 1 Then
                            maxMinInfo = "Mixed analytes"
                            Return maxMinInfo
                        Else
                            ' Here item is the last item of the curve just scanned.
                            If uniqueSampleIdColl2.Contains(item.SampleId) = False Then
                                uniqueSampleIdColl2.Add(item.SampleId)
                            End If

                        End If
                    End If
                Next

                If uniqueSampleIdColl2.Count > 0 Then
                    If uniqueSampleIdColl2.Count > 1 Then
                        maxMinInfo = "Mixed analytes"

                    Else
                        maxMinInfo = uniqueSampleIdColl2.Item(0)
                    End If
                End If

            End If

        Else
            maxMinInfo = singleSampleId

        End If

        Return maxMinInfo
    End Function

    ''' <summary>
    ''' Draws the sample chart. Control samples come first when enabled, then PlotSamples, then the
    ''' current curve in colour 1 with line style 6. GetChartTitle gets noOfCurves = 1, so only that
    ''' curve's sample IDs decide the title. When _currentCalibCurve is 0 or less, no curve is
    ''' drawn.
    ''' </summary>
    Friend Sub PlotCurvesInSampleChart(ByVal theCalibrationData As CalibrationData)


        Dim counter As Integer = 6 'lineStyle
        Dim theCalibration As CalibrationCurveItem
        Dim colorIndex As Integer = 0
        Dim calibrationGroups As Hashtable = theCalibrationData.CalibrationGroupCollection
        Dim sampleChart As AxBchartLib.AxBchart = Me._concAnalysisUserContol.SampleChart
        Dim controlSampleChart As AxBchartLib.AxBchart

        If Me._X100ConfigSettings.UseControlSamples = True Then
            controlSampleChart = Me._concAnalysisUserContol.ControlSampleChart
            '  Plot control samples in different color in Control Sample chart.
            Me.PlotControlSamples(controlSampleChart, theCalibrationData)
        End If


        Me.PlotSamples(sampleChart, theCalibrationData)

        sampleChart.AutoRedraw = False

        sampleChart.LabelId = CShort(1)

        sampleChart.LabelText = ""

        ' Only curves are deleted, so the points just added by PlotSamples stay on the chart.
        Call BChart5.cCrvDeleteAll(sampleChart.lChart)

        'Wrong Calibration curve comes when one curve is de selected and older med selected from Calibration Curve menu
        Me._sampleChartCurveMap.Clear()

        If (calibrationGroups.Count > 0) And (Me._currentCalibCurve > 0) Then
            Dim calibrationCurveNumber As Integer = Me._currentCalibCurve
            colorIndex = 1
            theCalibration = CType(calibrationGroups(calibrationCurveNumber), CalibrationCurveItem)
            Dim calibrationItems As ArrayList = theCalibration.CalibrationItemSet.Items

            If theCalibration.FittingSuccessful Then

                Dim maxMinInfo As String = GetChartTitle(calibrationGroups, calibrationItems, 1)
                DrawCurve(calibrationCurveNumber, "Calibration curve " & CStr(calibrationCurveNumber), sampleChart, theCalibration.BChart5Expression, theCalibration.MaxValue, theCalibration.MinValue, _chartColorArray(colorIndex), counter, maxMinInfo)
            End If
        End If

        sampleChart.AutoRedraw = True

        Dim verticalMargin As Integer = 28
        Dim horizontalMargin As Integer = 28
        Call BChart5Util.BChartRescale(sampleChart, False, verticalMargin, horizontalMargin)


    End Sub

    ''' <summary>
    ''' Adds one calibration point and returns the index from cPointAdd. If an exception is shown in
    ''' the dialog, it returns 0. Its tag is "curve:cycle:file"; for example, curve 2, cycle "14",
    ''' file 1 gives "2:14:1".
    ''' </summary>
    Private Function AddPointInPlot(ByVal calibrationCurve As Integer, ByVal concentration As Double, ByVal response As Double, ByVal cycleNumber As String, ByVal fileNumber As Integer, ByVal color As Color, ByVal markerStyle As psMarkerStyle, ByVal labelText As String, _
    ByVal chart As AxBChartLib.AxBChart) As Integer
        Dim itemIndex As Integer
        Try
            Dim newPointItem As New bcPointItem
            newPointItem.x = CSng(concentration)
            newPointItem.y = CSng(response)

            newPointItem.Style.MarkerStyle = markerStyle
            newPointItem.Style.Size = MARKER_SIZE
            newPointItem.Style.Color = System.Convert.ToUInt32(RGB(color.R, color.G, color.B))
            newPointItem.Tag = labelText
            'Save labels in Calibration curve chart
            newPointItem.Data.Label = labelText
            ' To fix the misplacement of points.
            newPointItem.LabelOrientation = psLabelOrientation.psVertical
            newPointItem.LabelPlacement = psLabelPlacement.psCenterTop
            ' Related the cal curve fitting to the proper point clicked in the concentration analysis graph.
            newPointItem.Data.Tag = calibrationCurve.ToString & ":" & cycleNumber & ":" & fileNumber.ToString
            newPointItem.AllowExport = -1 'True
            ' Label visibility uses the calibration-chart setting, separate from the sample
            ' chart's.
            If Me._isPointLabelsIncludedCalibChart Then
                newPointItem.LabelVisible = 1
            Else
                newPointItem.LabelVisible = 0
            End If

            itemIndex = bchart5.cPointAdd(chart.lChart, newPointItem)

        Catch exp As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, exp)
        End Try
        Return itemIndex
    End Function

    ''' <summary>
    ''' Creates an expression curve over the range from minValue to maxValue with width 1; note the
    ''' library call takes min before max. A negative return is reported in a message box, and the
    ''' rest still runs. The axis labels are set and the handle is recorded in the map of whichever
    ''' chart was passed, matched by reference. For other charts only the Y label and the title are
    ''' set.
    ''' </summary>
    Private Sub DrawCurve(ByVal calibrationCurveNumber As Integer, ByVal curveName As String, ByVal chart As AxBchartLib.AxBchart, ByVal expression As String, ByVal maxValue As Double, ByVal minValue As Double, ByVal color As Color, ByVal lineStyle As Integer, ByVal chartTitle As String)

        Dim retVal As Integer
        Dim WIDTH As Integer = 1
        Try
            retVal = bchart5.cCrvExprCreate(chart.lChart, curveName, expression, minValue, maxValue, lineStyle, WIDTH, RGB(color.R, color.G, color.B))
            If retVal < 0 Then
                Util.EvalMessageBox("ConcentrationAnalysis: DrawCurve: returned BCE: " & retVal.ToString, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If Me._currentCalibrationData.CalibResponseType = Me.RELATIVE_RESPONSE_TYPE Then
                SetYAxisUnitAndLabel(Me._RELATIVE_RESPONSE_UNIT, Me.RELATIVE_RESPONSE_TYPE, chart)
            ElseIf Me._currentCalibrationData.CalibResponseType = Me.SLOPE_TYPE Then
                SetYAxisUnitAndLabel(Me._SLOPE_UNIT, Me.SLOPE_TYPE, chart)
            End If
            ' On the calibration chart the first curve number recorded for a handle is kept.
            If chart Is Me._concAnalysisUserContol.CalibrationChart Then
                SetXAxisUnitAndLabel(Me._currentCalibrationData.ConcentrationUnit, Me._CHART_X_AXIS_CALIBRATION, chart)
                If Me._calibrationChartCurveMap.Contains(retVal) = False Then
                    Me._calibrationChartCurveMap.Add(retVal, calibrationCurveNumber)
                End If
            ElseIf chart Is Me._concAnalysisUserContol.SampleChart Then
                ' The sample chart's X label depends on whether the dilution factor is included;
                ' the unit is the same.
                If _dilutionFactorIncluded = True Then
                    SetXAxisUnitAndLabel(Me._currentCalibrationData.ConcentrationUnit, Me._CHART_X_AXIS_SAMPLES_WITH_DILUTION, chart)
                Else
                    SetXAxisUnitAndLabel(Me._currentCalibrationData.ConcentrationUnit, Me._CHART_X_AXIS_SAMPLES_NO_DILUTION, chart)
                End If

                If Me._sampleChartCurveMap.Contains(retVal) = False Then
                    Me._sampleChartCurveMap.Add(retVal, calibrationCurveNumber)
                End If
            End If

            ' Slot 1 is selected again because SetChartUnitAndLabel leaves LabelId on the unit
            ' position.
            chart.LabelId = CShort(1)
            chart.LabelText = chartTitle
        Catch exp As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, exp)
        End Try

    End Sub

    ''' <summary>
    ''' The X unit sits at the right-bottom and the label at the centre-bottom, both horizontal.
    ''' </summary>
    Public Sub SetXAxisUnitAndLabel(ByVal axisUnit As String, ByVal labelText As String, ByVal chart As AxBchartLib.AxBchart)
        SetChartUnitAndLabel(LabelPosition.RightBottom, LabelPosition.CenterBottom, LabelOrientation.Horizontal, LabelOrientation.Horizontal, axisUnit, labelText, chart)
    End Sub

    ''' <summary>
    ''' The Y unit sits at the left-top horizontally, and the label at the left-centre reading
    ''' bottom-up.
    ''' </summary>
    Public Sub SetYAxisUnitAndLabel(ByVal axisUnit As String, ByVal labelText As String, ByVal chart As AxBchartLib.AxBchart)
        SetChartUnitAndLabel(LabelPosition.LeftTop, LabelPosition.LeftCenter, LabelOrientation.Horizontal, LabelOrientation.VerticalBottomUp, axisUnit, labelText, chart)
    End Sub

    ''' <summary>
    ''' LabelId selects which label slot the next orientation and text writes affect, so it must be
    ''' set before them. The label is written first and then the unit, which leaves LabelId on the
    ''' unit position for the caller.
    ''' </summary>
    Public Sub SetChartUnitAndLabel(ByVal unitPosition As LabelPosition, ByVal labelPosition As LabelPosition, ByVal unitOrientation As LabelOrientation, ByVal labelOrientation As LabelOrientation, ByVal unitText As String, ByVal labelText As String, ByVal chart As AxBchartLib.AxBchart)
        'Set label of the chart
        chart.LabelId = CShort(labelPosition)
        chart.LabelOrientation = CShort(labelOrientation)
        chart.LabelText = labelText

        'Set the unit of the chart
        chart.LabelId = CShort(unitPosition)
        ' The unit slot gets its own orientation, so the horizontal unit is unaffected by a
        ' vertical label.
        chart.LabelOrientation = CShort(unitOrientation)
        chart.LabelText = unitText
    End Sub

#End Region

End Class
