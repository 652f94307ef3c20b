' Turns the form's grouped bar items into Syncfusion column series, a y-axis with hand-placed
' labels and a result grid, and keeps them in step with the selection grids.
' UpdateSettingsAndChart drives a refresh. It copies the grid selections into the settings and has
' the bar chart instance rebuild its bar items. UpdateChart then regroups those items through
' ConvertBasicStructureToDisplayStructure into _seriesCol and _listOfColumnLables before plotting,
' and UpdateTable lists the same items row by row. SetColumnColor colours each point when the
' chart prepares its style, finding the series' columns in _seriesCol by series name, while
' ResizeYAxis with GetMajorUnit, ModifyMax and ModifyMin snaps the y range to round steps and
' pushes the resulting zoom state onto _zoomStack, which UpdateChart clears first.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Chart
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Drawing
Imports System.ComponentModel
Imports System.Globalization

Partial Class BarChartForm

    Inherits Solrato.X100.Evaluation.EvaluationManagement.MDIChildBaseForm

#Region " Member variables "
    ''' <summary>
    ''' Key in _resultMappingTable for the response column of the result grid; UpdateTable uses it
    ''' for both the header text and each row's response value.
    ''' </summary>
    Private Const _RESPONSE As String = "Response"

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Sets the titletext and displays it in the chart.
    ''' </summary>
    Private Sub SetChartLabel(ByVal labelPosition As ChartTextPosition, ByVal labelText As String, ByVal chart As ChartControl)

        chart.TextPosition = labelPosition
        chart.Text = labelText
        chart.Font = New Font("Arial", 12, FontStyle.Bold)

    End Sub

    ''' <summary>
    ''' Sets the color of the curve
    ''' </summary>
    Private Sub SetColumnColor(ByVal sender As Object, ByVal args As Syncfusion.Windows.Forms.Chart.ChartPrepareStyleInfoEventArgs)
        Dim columnColor As Color
        Dim series As ChartSeries
        Dim columnList As List(Of ColumnItem)
        Dim index As Integer

        ' Raised through PrepareStyle for each point of a series built in UpdateChart. The column
        ' list is found by the series name, which UpdateChart gives as "seriesN" to match the keys
        ' used when _seriesCol was filled; if no list is found, Handled stays False and the chart
        ' keeps its default style.
        series = DirectCast(sender, ChartSeries)
        If series IsNot Nothing Then
            columnList = _seriesCol(series.Name)

            If columnList IsNot Nothing Then
                ' A point's X value is the 1-based group position stored in ColumnItem.Index, not
                ' the point's place in the series. Example: in a series holding only groups 1 and
                ' 3, point 1 has X = 3 and takes the colour of the column whose Index is 3.
                index = CInt(series.Points(args.Index).X)
                columnColor = GetColorFromIndex(columnList, index)

                ' Solid fill without gradient in the bar's own colour; Handled tells the chart to
                ' use this style.
                args.Style.Interior = New BrushInfo(GradientStyle.None, Color.Black, columnColor)
                args.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gets the color of a specific point
    ''' </summary>
    Private Function GetColorFromIndex(ByVal columnList As List(Of ColumnItem), ByVal pointIndex As Integer) As Color
        ' Aqua is returned when no column has the given index. The whole list is scanned without
        ' stopping, so if several columns share an index the last one's colour wins.
        Dim pointColor As Color = Color.Aqua
        For Each currentColumn As ColumnItem In columnList
            If currentColumn.Index = pointIndex Then
                pointColor = currentColumn.Color
            End If
        Next
        Return pointColor
    End Function
    ''' <summary>
    ''' Sets the format of the tooltip
    ''' </summary>
    Private Sub SetToolTipFormat()
        Dim series As ChartSeries

        ' One tooltip format per series; the tooltip text of each point is set in UpdateChart
        ' through Styles(index).ToolTip. The assignment sits inside the point loop, so it runs
        ' once per point and not at all for a series with no points.
        For Each series In _barChart.Series
            For index As Integer = 0 To series.Points.Count - 1
                series.PointsToolTipFormat = "{2}"
            Next
        Next

    End Sub

    ''' <summary>
    ''' Converts the basic items created from the WrappedItemCollection to the structure
    ''' used for displaying the bar chart.
    ''' </summary>
    Friend Sub ConvertBasicStructureToDisplayStructure()
        ' First pass: maxBars becomes the length of the longest bar list over all groups, which is
        ' the number of series built below. Example: group A with 3 bars and group B with 1 bar
        ' give maxBars = 3.
        Dim maxBars As Integer = 0
        Dim groupByKey As GroupByKeyItem
        Dim barItems As List(Of BarItem)
        Dim curveIndex, count, barIndex As Integer
        Dim currentColumn As ColumnItem = Nothing
        _listOfColumnLables = New List(Of String)

        Dim listOfSeriesNames As List(Of GroupByKeyItem) = _barChartInstance.BarItemsCol.GetSortedKeyList()
        For Each groupByKey In listOfSeriesNames
            barItems = _barChartInstance.BarItemsCol(groupByKey)

            If Not barItems Is Nothing AndAlso barItems.Count > maxBars Then
                maxBars = barItems.Count
            End If
        Next

        ' Second pass: series N (curveIndex) holds the (N-1)th bar of every group that has one.
        ' count is the group's 1-based position in the sorted key list and advances even for
        ' groups that are missing or too short, so a group keeps the same X position in every
        ' series. In the example, series1 gets A at 1 and B at 2, while series2 and series3 get
        ' only A at 1.
        _seriesCol = New ColumnItemCollection()
        curveIndex = 1
        For barIndex = 0 To maxBars - 1
            count = 1
            For Each groupByKey In listOfSeriesNames
                If _barChartInstance.BarItemsCol.ContainsKey(groupByKey) Then
                    barItems = _barChartInstance.BarItemsCol(groupByKey)
                    Dim numberOfBars As Integer = barItems.Count
                    If barIndex < numberOfBars Then
                        Dim currentBar As BarItem = barItems(barIndex)
                        currentColumn = New ColumnItem()
                        currentColumn.Index = count
                        currentColumn.Response = currentBar.Response
                        currentColumn.Color = currentBar.Color

                        ' Tooltips and labels name the file only when bars come from more than one
                        ' file; responses are shown with two decimals.
                        If _barChartInstance.MultipleFiles Then
                            currentColumn.ToolTip = "File: " & currentBar.File & " Cycle: " & currentBar.Cycle & ": " & _
                                                 currentBar.Curve & " Report point: " & currentBar.ReportPoint & ": " & _
                                                 Format(currentBar.Response, "F2") & " RU"
                        Else
                            currentColumn.ToolTip = "Cycle: " & currentBar.Cycle & ": " & currentBar.Curve & " Report point: " & currentBar.ReportPoint & ": " & Format(currentBar.Response, "F2") & " RU"
                        End If

                        ' The x-axis text of a column comes from the group key, chosen by the
                        ' current GroupBy, e.g. "2-5" for file 2 and cycle 5; a GroupBy value not
                        ' listed here leaves GroupDisplayText unset.
                        If _barChartInstance.Settings.GroupBy = GroupBy.Curve Then
                            currentColumn.GroupDisplayText = groupByKey.Curve
                        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.FileAndCycle Then
                            currentColumn.GroupDisplayText = groupByKey.File.ToString() + "-" + groupByKey.Cycle.ToString()
                        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.File Then
                            currentColumn.GroupDisplayText = groupByKey.File.ToString()
                        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.Cycle Then
                            currentColumn.GroupDisplayText = groupByKey.Cycle.ToString()
                        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.ReportPoint Then
                            currentColumn.GroupDisplayText = groupByKey.ReportPoint
                        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.SampleName Then
                            currentColumn.GroupDisplayText = groupByKey.SampleName
                        End If

                        If _barChartInstance.MultipleFiles Then
                            currentColumn.ColumnLabel = "#" & currentBar.File.ToString() & "-" & currentBar.Cycle.ToString() & _
                                                     ": " & currentBar.Curve & ": " & currentBar.ReportPoint
                        Else
                            currentColumn.ColumnLabel = "#" & currentBar.Cycle.ToString() & ": " & currentBar.Curve & ": " & currentBar.ReportPoint
                        End If

                        ' Columns are stored under "series" plus bar index + 1; UpdateChart
                        ' recreates series with these names and SetColumnColor looks them up
                        ' again. _listOfColumnLables keeps every label in this same order and is
                        ' what ResizeYAxis measures.
                        _seriesCol.Add("series" & curveIndex.ToString(), currentColumn)
                        'List is used for sending information about the barchart to the report.
                        _listOfColumnLables.Add(currentColumn.ColumnLabel)

                    End If
                End If
                count += 1
            Next
            curveIndex += 1
        Next
    End Sub

    Private Sub UpdateChart()
        Dim barSeries As ChartSeries
        Dim columnList As New List(Of ColumnItem)
        Dim currentColumn As ColumnItem
        Dim index, count As Integer

        Dim maxcyclenumber As Integer
        Dim mincyclenumber As Integer
        Dim xaxisvalue As String

        Dim first As Boolean = True
        Dim firstseries As Boolean = False

        Dim maxscale, minscale As Double

        ' Rebuilds _seriesCol and _listOfColumnLables from the current bar items before anything
        ' is drawn; the series loop below reads only _seriesCol.
        ConvertBasicStructureToDisplayStructure()

        ' BeginUpdate here and EndUpdate after the series loop batch all series and label changes
        ' into one redraw.
        _barChart.BeginUpdate()

        _barChart.Series.Clear()
        _barChart.PrimaryYAxis.Labels.Clear()
        _barChart.PrimaryXAxis.Labels.Clear()

        ' reset zoom
        _barChart.ZoomFactorX = 1
        _barChart.ZoomFactorY = 1
        _barChart.ZoomPositionX = 0.0
        _barChart.ZoomPositionY = 0.0
        ' The zoom history starts empty on every refresh; ResizeYAxis pushes the new base state
        ' onto it afterwards.
        _zoomStack.Clear()

        ' With a single report point its name goes into the title; that branch reads element 0, so
        ' at least one report point must be selected.
        If _barChartInstance.Settings.SelectedReportPoints.Count > 1 Then
            _barChart.PrimaryYAxis.Title = _barChartInstance.Settings.ResponseType & " (RU) - Multiple Report Points"
        Else
            _barChart.PrimaryYAxis.Title = _barChartInstance.Settings.ResponseType & " (RU) - " & _barChartInstance.Settings.SelectedReportPoints(0).ToString()
        End If

        If _barChartInstance.Settings.GroupBy = GroupBy.FileAndCycle Then
            _barChart.PrimaryXAxis.Title = "File and Cycle Number"
        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.File Then
            _barChart.PrimaryXAxis.Title = "File Number"
        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.Cycle Then
            _barChart.PrimaryXAxis.Title = "Cycle Number"
        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.ReportPoint Then
            _barChart.PrimaryXAxis.Title = _REPORT_POINT
        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.SampleName Then
            _barChart.PrimaryXAxis.Title = "Sample Name"
        ElseIf _barChartInstance.Settings.GroupBy = GroupBy.Curve Then
            _barChart.PrimaryXAxis.Title = "Curve"
        End If

        _barChart.PrimaryYAxis.Font = New Font("Arial", 8, FontStyle.Bold)
        _barChart.PrimaryXAxis.Font = New Font("Arial", 8, FontStyle.Bold)

        Dim seriescounter As Integer = 1

        ' Series are created in the order of _seriesCol.ColumnItems.Values and named series1,
        ' series2 and so on; SetColumnColor finds a series' columns by that name, so the Nth value
        ' here has to be the list stored under "seriesN".
        For Each columnList In _seriesCol.ColumnItems.Values

            barSeries = _barChart.Model.NewSeries("series" & seriescounter.ToString(), ChartSeriesType.Column)
            barSeries.Text = barSeries.Name
            barSeries.DrawColumnSeparatingLines = True

            index = 0
            For Each currentColumn In columnList
                count = currentColumn.Index
                ' X is the group position and Y the response; index counts points within this
                ' series and addresses Styles(index) below.
                barSeries.Points.Add(count, currentColumn.Response)


                xaxisvalue = currentColumn.GroupDisplayText
                ' The first point of the first series seeds the x and y ranges. The y range always
                ' contains 0: a first response of -5 gives min -5 and max 0, one of 12 gives min 0
                ' and max 12. Later points only widen it, so responses 12, 30 and -5 end with min
                ' -5 and max 30.
                If first Then
                    maxcyclenumber = count
                    mincyclenumber = count

                    'Find maximum and minimum response to set correct scale on y-axis
                    If currentColumn.Response < 0 Then
                        maxscale = 0
                        minscale = currentColumn.Response
                    Else
                        maxscale = currentColumn.Response
                        minscale = 0
                    End If
                    first = False
                End If
                If count < mincyclenumber Then
                    mincyclenumber = count
                End If
                If count > maxcyclenumber Then
                    maxcyclenumber = count
                End If
                If currentColumn.Response < minscale Then
                    minscale = currentColumn.Response
                End If
                If currentColumn.Response > maxscale Then
                    maxscale = currentColumn.Response
                End If

                ' Axis labels come only from the first series: every group with at least one bar
                ' has its bar 0 there, so series1 already has a point at each labelled group
                ' position and later series would add duplicates.
                If Not firstseries Then
                    'This function does automatic gridlines for all columns in a series.
                    _barChart.PrimaryXAxis.Labels.Add(New ChartAxisLabel(xaxisvalue, System.Drawing.Color.Black, New Font("Arial", 8, FontStyle.Regular), count, "", ChartValueType.Custom))
                End If
                barSeries.Styles(index).Text = currentColumn.ColumnLabel
                barSeries.Styles(index).ToolTip = currentColumn.ToolTip

                ' Label text reads upward for positive columns and up-left for zero or negative
                ' ones.
                If _barChartInstance.Settings.ShowColumnLabels Then
                    If currentColumn.Response > 0 Then
                        barSeries.Styles(index).TextOrientation = Syncfusion.Windows.Forms.Chart.ChartTextOrientation.Up
                    Else
                        barSeries.Styles(index).TextOrientation = Syncfusion.Windows.Forms.Chart.ChartTextOrientation.UpLeft
                    End If
                End If

                index = index + 1
            Next
            ' Colours are applied per point when the chart prepares styles, not stored in the
            ' series.
            AddHandler barSeries.PrepareStyle, AddressOf SetColumnColor

            ' A 270-degree font orientation draws labels vertically, which is why ResizeYAxis
            ' treats a label's text width as vertical extent.
            If _barChartInstance.Settings.ShowColumnLabels Then
                barSeries.Style.DisplayText = True
                barSeries.Style.Font.Orientation = 270
            End If

            _barChart.Series.Add(barSeries)

            firstseries = True
            seriescounter = seriescounter + 1
        Next

        ' With no columns at all, one empty series is added so the chart still has a series.
        If _seriesCol.ColumnItems.Values.Count = 0 Then
            Dim series As ChartSeries
            series = _barChart.Model.NewSeries()
            _barChart.Series.Add(series)
        End If

        SetToolTipFormat()

        _barChart.EndUpdate()

        ' The y-axis is resized only when there are columns and the y range is not 0 to 0; an
        ' all-zero range would make GetMajorUnit take Log10 of 0.
        If _seriesCol.ColumnItems.Values.Count <> 0 Then
            If maxscale <> 0 Or minscale <> 0 Then
                ResizeYAxis(maxscale, minscale, _barChartInstance.Settings.ShowColumnLabels)
            End If

            ' Half a unit of padding on each side keeps the outer columns whole: group positions 1
            ' to 4 give an x range of 0.5 to 4.5.
            _barChart.PrimaryXAxis.Range.Max = maxcyclenumber + 0.5
            _barChart.PrimaryXAxis.Range.Min = mincyclenumber - 0.5
        End If


    End Sub

    Private Sub UpdateTable()
        Dim concentration As Double
        Dim groupFileCycle As GroupByKeyItem
        Dim currentBar As BarItem
        Dim listOfBars As List(Of GroupByKeyItem) = _barChartInstance.BarItemsCol.GetSortedKeyList
        Dim rowCount As Integer = 1
        ' IgnoreReadOnly is lifted only while cells are written, then restored before EndUpdate.
        _resultGrid.BeginUpdate()

        _resultGrid.IgnoreReadOnly = True

        ' Only the two known response types rename the header; any other value leaves its text as
        ' it was.
        Select Case _barChartInstance.Settings.ResponseType

            Case "Absolute Response"
                _resultGrid(0, _resultMappingTable(_RESPONSE)).Text = "AbsResp (RU)"

            Case "Relative Response"
                _resultGrid(0, _resultMappingTable(_RESPONSE)).Text = "RelResp (RU)"

        End Select
        ' Rows are rebuilt from scratch: RowCount drops to 0 and then grows one row per bar, row 0
        ' being the header, so rows follow the sorted group order and each group's bar order.
        _resultGrid.RowCount = 0
        For Each groupFileCycle In listOfBars

            For Each currentBar In _barChartInstance.BarItemsCol(groupFileCycle)
                _resultGrid.RowCount = rowCount

                _resultGrid(rowCount, _RESULT_FILE_COL).CellValue = currentBar.File
                _resultGrid(rowCount, _RESULT_CYCLE_COL).CellValue = currentBar.Cycle
                _resultGrid(rowCount, _RESULT_CURVE_COL).CellValue = currentBar.Curve
                _resultGrid(rowCount, _RESULT_CYCLE_PURPOSE_COL).CellValue = _barChartInstance.GetCyclePurposeDisplayName(currentBar.Purpose)
                _resultGrid(rowCount, _RESULT_SAMPLE_COL).CellValue = currentBar.SampleName
                ' Concentrations are stored as strings and parsed with the invariant culture, so
                ' "1.5" reads the same under every locale; when parsing fails no value is written
                ' to that cell.
                If Double.TryParse(currentBar.Concentration, NumberStyles.Float, NumberFormatInfo.InvariantInfo, concentration) Then
                    _resultGrid(rowCount, _RESULT_CONC_COL).CellValue = concentration
                End If

                ' titration columns (concentrations)
                For Each columnKey As String In currentBar.TitrationConc.Keys
                    ' Each titration column is found through _resultMappingTable by its key; the
                    ' parse only decides whether to write, and the cell receives the original
                    ' string, not the parsed number.
                    If Double.TryParse(currentBar.TitrationConc(columnKey), NumberStyles.Float, NumberFormatInfo.InvariantInfo, concentration) Then
                        _resultGrid(rowCount, _resultMappingTable(columnKey)).CellValue = currentBar.TitrationConc(columnKey)
                    End If
                Next

                _resultGrid(rowCount, _resultMappingTable(_REPORT_POINT)).CellValue = currentBar.ReportPoint
                _resultGrid(rowCount, _resultMappingTable(_RESPONSE)).CellValue = currentBar.Response
                rowCount = rowCount + 1
            Next

        Next

        ' Column widths are fitted to the new contents, from row 1 and column 1 to the grid's last
        ' row and column.
        _resultGridWrapper.ResizeColumnsToFitContents(1, 1, _resultGridWrapper.Grid.Model.RowCount, _resultGridWrapper.Grid.Model.ColCount, True, True)

        _resultGrid.IgnoreReadOnly = False
        _resultGrid.EndUpdate()
        _resultGrid.Refresh()

    End Sub

    Private Sub UpdatebarChartSettings()
        Try
            ' Unless the settings were opened from a method, the selection lists held now are
            ' emptied first. OpenedFromMethod is cleared at the end, so only the first update
            ' after opening skips the clearing.
            If Not _barChartInstance.Settings.OpenedFromMethod Then
                _barChartInstance.Settings.SelectedCurves.Clear()
                _barChartInstance.Settings.SelectedReportPoints.Clear()
                _barChartInstance.Settings.SelectedCycles.Clear()
            End If

            ' In every case the selections are then read back from the grids.
            _barChartInstance.Settings.ResponseType = CStr(_responseTypeComboBox.SelectedItem)
            _barChartInstance.Settings.SelectedCurves = GetSelection(_curveGrid, _CURVE_COL)
            _barChartInstance.Settings.SelectedReportPoints = GetSelection(_reportPointGrid, _REPORT_POINT_COL)
            _barChartInstance.Settings.SelectedCycles = GetSelectedCycles(_cycleGrid)
            _barChartInstance.Settings.OpenedFromMethod = False
        Catch ex As Exception
            ' The error is shown in a dialog and swallowed, so UpdateSettingsAndChart goes on with
            ' whatever settings were set before the failure.
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub UpdateSettingsAndChart()

        ' Nothing happens until initialisation has finished, so events raised while the form is
        ' being set up do not trigger a refresh.
        If _initialisationFinished Then
            UpdatebarChartSettings()

            ' Bar items are rebuilt from the updated settings here; UpdateChart and UpdateTable
            ' read BarItemsCol, so they must stay after this call.
            _barChartInstance.CreateBarItems()

            ResizeCurveGrid()
            ResizeCycleGrid()
            ResizeReportPointGrid()
            UpdateChart()
            UpdateTable()


        End If


    End Sub

    Friend Sub UpdateChartName()
        'Sets the title of the chart
        SetTitleLabel(_barChartInstance.Settings.BarChartName)
    End Sub

    ''' <summary>
    ''' Sets the range, interval and labels of the y-axis.
    ''' </summary>
    ''' <param name="max">Maximum response.</param>
    ''' <param name="min">Minimum response.</param>
    ''' <param name="showColumnLabels">True if column labels are shown.</param>
    ''' <remarks></remarks>
    Private Sub ResizeYAxis(ByVal max As Double, ByVal min As Double, ByVal showColumnLabels As Boolean)

        Dim majorUnit As Double
        Dim newYMax, newYMin As Double
        Dim resultYMax As Double
        Dim TitlesizeTest As New Drawing.Size(0, 0)
        Dim labelSizeTest As New Drawing.Size(0, 0)
        Dim labelSize As New Drawing.Size(0, 0)
        Dim beforeCallZoomParameters As ZoomParameters

        ' In UserMode only the labels added here appear on the y-axis, so every path below adds
        ' its own labels.
        _barChart.PrimaryYAxis.TickLabelsDrawingMode = ChartAxisTickLabelDrawingMode.UserMode
        _barChart.PrimaryYAxis.Labels.Clear()

        If showColumnLabels Then

            ' The widest column label, measured in the chart font, decides how much room is added
            ' above the tallest column.
            For Each label As String In _listOfColumnLables

                Using g As Drawing.Graphics = CreateGraphics()
                    TitlesizeTest = g.MeasureString(label, _barChart.Font).ToSize()
                End Using

                If TitlesizeTest.Width > labelSizeTest.Width Then
                    labelSizeTest = TitlesizeTest

                End If
            Next

            ' First layout: the range is snapped outward to multiples of a round step, with one
            ' label per step. Example: min 0 and max 30 give step 5 and labels 0, 5, ..., 30.
            majorUnit = GetMajorUnit(min, max)
            newYMax = ModifyMax(max, majorUnit)
            newYMin = ModifyMin(min, majorUnit)

            _barChart.PrimaryYAxis.Range.Max = newYMax
            _barChart.PrimaryYAxis.Range.Min = newYMin
            _barChart.PrimaryYAxis.Range.Interval = majorUnit

            Dim pos As Double = newYMin
            While pos <= newYMax

                _barChart.PrimaryYAxis.Labels.Add(New ChartAxisLabel(pos.ToString(), System.Drawing.Color.Black, _yAxisLabelFont, pos, "", ChartValueType.Custom))
                pos = pos + majorUnit

            End While

            labelSize = labelSizeTest

            'Iterates to check the difference between highest display value and the number indicated by
            'the highest label.
            For i As Integer = 1 To 1
                resultYMax = newYMax

                Dim p1 As New System.Drawing.Point(0, 0)
                ' The label is drawn turned by 270 degrees, so its width runs along the y-axis.
                ' The point (height, width) from the top-left corner is mapped to chart values;
                ' their y difference is the value span the label covers, enlarged by 1.4 for a
                ' margin.
                Dim p2 As New System.Drawing.Point(labelSize.Height, labelSize.Width)
                Dim p1Value As ChartPoint = _barChart.ChartArea.GetValueByPoint(p1)
                Dim p2Value As ChartPoint = _barChart.ChartArea.GetValueByPoint(p2)
                Dim deltaYinPoints As Double = 1.4 * System.Math.Abs(p1Value.YValues(0) - p2Value.YValues(0))

                'Resizes the length of y axis, but only if this value has increases
                If newYMax + deltaYinPoints > resultYMax Then

                    ' Example: a label spanning 6 RU gives deltaYinPoints 8.4, so a top of 30
                    ' becomes 38.4.
                    newYMax = newYMax + deltaYinPoints
                End If


                ' The step is recomputed for the taller range and the axis snapped again: 0 to
                ' 38.4 gives step 5 and a top of 40, so labels run 0 to 40.
                majorUnit = GetMajorUnit(min, newYMax)
                newYMax = ModifyMax(newYMax, majorUnit)
                newYMin = ModifyMin(min, majorUnit)

                _barChart.PrimaryYAxis.Range.Max = newYMax
                _barChart.PrimaryYAxis.Range.Min = newYMin
                _barChart.PrimaryYAxis.Range.Interval = majorUnit

                ' Labels from the first layout are dropped before the final set is added.
                _barChart.PrimaryYAxis.Labels.Clear()
                pos = newYMin
                While pos <= newYMax

                    _barChart.PrimaryYAxis.Labels.Add(New ChartAxisLabel(pos.ToString(), System.Drawing.Color.Black, _yAxisLabelFont, pos, "", ChartValueType.Custom))
                    pos = pos + majorUnit
                End While

            Next
        Else
            ' Without column labels the range is snapped once, with no extra headroom.
            majorUnit = GetMajorUnit(min, max)
            newYMax = ModifyMax(max, majorUnit)
            newYMin = ModifyMin(min, majorUnit)

            _barChart.PrimaryYAxis.Range.Max = newYMax
            _barChart.PrimaryYAxis.Range.Min = newYMin
            _barChart.PrimaryYAxis.Range.Interval = majorUnit

            ' Labels are placed at newYMin + k * majorUnit for k = 0 to nbrMajors.
            ' Example: 0 to 40 with step 5 gives nine labels, 0 to 40.
            Dim nbrMajors As Integer = CInt((newYMax - newYMin) / majorUnit)
            Dim pos As Double = newYMin
            For i As Integer = 0 To nbrMajors

                _barChart.PrimaryYAxis.Labels.Add(New ChartAxisLabel(pos.ToString(), System.Drawing.Color.Black, _yAxisLabelFont, pos, "", ChartValueType.Custom))
                ' CDec rounds each sum to at most 15 significant digits before it goes back into
                ' the Double, so binary error such as 0.1 + 0.2 does not show in later label text.
                pos = CDec(pos + majorUnit)

            Next

        End If


        ' The zoom factors and positions of both axes are saved after the new range is set; since
        ' UpdateChart clears _zoomStack beforehand, this entry is the base state of a fresh chart.
        beforeCallZoomParameters = New ZoomParameters(_barChart.PrimaryXAxis.ZoomFactor, _
                                                    _barChart.PrimaryXAxis.ZoomPosition, _
                                                    _barChart.PrimaryYAxis.ZoomFactor, _
                                                    _barChart.PrimaryYAxis.ZoomPosition)
        _zoomStack.Push(beforeCallZoomParameters)

    End Sub

    Private Function GetMajorUnit(ByVal min As Double, ByVal max As Double) As Double

        ' Picks a step of 1, 2 or 5 times a power of ten so the range splits into more than 4 and
        ' at most 10 intervals. order is the power of ten of the range and menti its leading value
        ' in [1, 10). Example: range 30 gives order 1 and menti 3, so step 5 (6 intervals); range
        ' 0.8 gives step 0.1. max must exceed min, since a range of 0 makes Log10 return negative
        ' infinity.
        Dim currentRange As Double = max - min
        Dim majorUnit As Double
        Dim order, menti As Double
        order = System.Math.Floor(System.Math.Log10(currentRange))
        menti = currentRange / System.Math.Pow(10, order)
        If menti <= 1 Then
            majorUnit = System.Math.Pow(10, order - 1)
        ElseIf menti <= 2 Then
            majorUnit = 2 * System.Math.Pow(10, order - 1)
        ElseIf menti <= 5 Then
            majorUnit = 5 * System.Math.Pow(10, order - 1)
        Else
            majorUnit = System.Math.Pow(10, order)
        End If

        Return majorUnit
    End Function

    ''' <summary>
    ''' Gets the the next value larger than max that is dividable by stepValue.
    ''' </summary>
    ''' <param name="stepValue">Distance between tick labels. </param>
    ''' <returns>Returns the biggest value on the y scale.</returns>
    ''' <remarks></remarks>
    Private Function ModifyMax(ByVal max As Double, ByVal stepValue As Double) As Double
        Dim newMaxValue, remainder As Double

        ' IEEERemainder rounds max / stepValue to the nearest integer n and returns max -
        ' n*stepValue, between -step/2 and step/2. Zero or negative means n*stepValue is at or
        ' above max and is taken; positive means the next multiple up is used. So the result is
        ' the smallest multiple not below max: 38.4 with step 5 gives remainder -1.6 and 40; 32
        ' gives remainder 2 and 35.
        remainder = System.Math.IEEERemainder(max, stepValue)
        If remainder <= 0.0 Then
            newMaxValue = max - remainder

        Else
            newMaxValue = max + (stepValue - remainder)

        End If
        Return newMaxValue
    End Function

    Private Function ModifyMin(ByVal min As Double, ByVal stepValue As Double) As Double
        Dim newMinValue, remainder As Double

        ' Mirror of ModifyMax, giving the largest multiple of stepValue not above min. A negative
        ' remainder means the nearest multiple lies above min, so one step further down is taken:
        ' -7 with step 5 gives remainder -2 and -10; 7 gives remainder 2 and 5.
        remainder = System.Math.IEEERemainder(min, stepValue)
        If remainder < 0.0 Then
            newMinValue = min - (stepValue + remainder)
        Else
            newMinValue = min - remainder
        End If
        Return newMinValue
    End Function

#End Region

#Region "Event handlers"

    Private Sub _cycleGrid_CellClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles _cycleGrid.CellClick
        Try
            ' BeginUpdate is paired with EndUpdate in Finally, so the grid leaves update mode even
            ' when sorting fails.
            _cycleGrid.BeginUpdate()
            ' Only header clicks on columns right of the colour column sort. Sorting reorders
            ' rows, so the stored cycle selection is then reapplied from the settings by matching
            ' the file and cycle columns.
            If e.RowIndex = 0 AndAlso e.ColIndex > _COLOR_COL Then
                _cyclegridWrapper.MultiColumnSort(False, e.ColIndex, ListSortDirection.Ascending)
                SetSelection(_cycleGrid, _barChartInstance.Settings.SelectedCycles, _FILE_COL, _CYCLE_COL)

            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        Finally
            _cycleGrid.EndUpdate()
        End Try

    End Sub

    Private Sub Grid_ClipboardCanPaste(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCutPasteEventArgs) Handles _curveGrid.ClipboardCanPaste, _reportPointGrid.ClipboardCanPaste, _cycleGrid.ClipboardCanPaste
        Try
            ' All three selection grids refuse clipboard pastes: the event is marked handled and
            ' its result set to False.
            e.Handled = True
            e.Result = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _curveGrid_DrawCell(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellEventArgs) Handles _curveGrid.DrawCell
        Try

            ' Only body cells of the colour column are painted here; other cells and the header
            ' keep the grid's normal drawing.
            If e.ColIndex <> _COLOR_COL OrElse e.RowIndex = 0 Then
                Return ' color not shown
            End If
            Dim fillColor As Color = Drawing.SystemColors.Window
            ' The cell's Tag holds the colour; a Tag that is not a Color makes the cast fail and
            ' the cell keeps the window background.
            Dim cellColor As Object = DirectCast(sender, GridControl)(e.RowIndex, e.ColIndex).Tag
            If Not cellColor Is Nothing Then
                Try
                    fillColor = DirectCast(cellColor, Color)
                Catch
                End Try
            End If

            e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
            ' The swatch is inset 2 pixels on each side and 1 more on the right and bottom, so 60
            ' by 20 bounds give a 55 by 15 swatch.
            Dim br As Rectangle = e.Bounds
            br.Inflate(-2, -2)
            br.Width -= 1
            br.Height -= 1
            Using br1 As New SolidBrush(fillColor)
                e.Graphics.FillRectangle(br1, br)
                ControlPaint.DrawBorder(e.Graphics, br, SystemColors.WindowFrame, ButtonBorderStyle.Inset)
            End Using
            ' Cancel stops the grid from drawing the cell itself over the swatch.
            e.Cancel = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _cycleGrid_DrawCell(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellEventArgs) Handles _cycleGrid.DrawCell
        Try

            ' Same colour swatch drawing as _curveGrid_DrawCell, for the cycle grid.
            If e.ColIndex <> _COLOR_COL OrElse e.RowIndex = 0 Then
                Return ' color not shown
            End If
            Dim fillColor As Color = Drawing.SystemColors.Window
            Dim cellColor As Object = DirectCast(sender, GridControl)(e.RowIndex, e.ColIndex).Tag
            If Not cellColor Is Nothing Then
                Try
                    fillColor = DirectCast(cellColor, Color)
                Catch
                End Try
            End If

            e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
            Dim br As Rectangle = e.Bounds
            br.Inflate(-2, -2)
            br.Width -= 1
            br.Height -= 1
            Using br1 As New SolidBrush(fillColor)
                e.Graphics.FillRectangle(br1, br)
                ControlPaint.DrawBorder(e.Graphics, br, SystemColors.WindowFrame, ButtonBorderStyle.Inset)
            End Using
            e.Cancel = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _reportPointGrid_DrawCell(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellEventArgs) Handles _reportPointGrid.DrawCell
        Try

            ' Same colour swatch drawing as _curveGrid_DrawCell, for the report point grid.
            If e.ColIndex <> _COLOR_COL OrElse e.RowIndex = 0 Then
                Return ' color not shown
            End If
            Dim fillColor As Color = Drawing.SystemColors.Window
            Dim cellColor As Object = DirectCast(sender, GridControl)(e.RowIndex, e.ColIndex).Tag
            If Not cellColor Is Nothing Then
                Try
                    fillColor = DirectCast(cellColor, Color)
                Catch
                End Try
            End If

            e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
            Dim br As Rectangle = e.Bounds
            br.Inflate(-2, -2)
            br.Width -= 1
            br.Height -= 1
            Using br1 As New SolidBrush(fillColor)
                e.Graphics.FillRectangle(br1, br)
                ControlPaint.DrawBorder(e.Graphics, br, SystemColors.WindowFrame, ButtonBorderStyle.Inset)
            End Using
            e.Cancel = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub
#End Region

End Class
