' Event handlers and helpers for the concentration analysis view, which connect chart and grid
' input to the calibration data in _currentCalibrationData. Chart mouse moves set tooltips, and
' chart menu commands include or exclude whole curves or single cycles, show a sensorgram, or
' toggle point labels. A grid right-click reads the cycle type, group, file and cycle number from
' the clicked row into shared fields, and the grid menu click handlers read those same fields, so
' the right-click must come first. Changes to calibration data run UpdateCalculation and then
' PopulateGridsandCharts, while control-sample and sample changes only refill their own grid and
' the sample chart. Smaller helpers pick a default report point, style rich text, format doubles
' and average mixed string/double lists.
#Region " Imports "
Imports Solrato.Data.EvaluationDataManagement.ReportWrapper
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.DataManagementBase.CommonCalculations
Imports Solrato.Data.DataManagementBase.CommonEnums
Imports Solrato.Data.DataManagementBase.EvaluationResultConstants
Imports Solrato.Data.DataManagementBase.EvaluationResultUtil
Imports Solrato.Data.DataManagementBase.ReportWrapperBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.EvaluationDataManagement.EvaluationResultUtil
Imports Solrato.X100.Evaluation.EvaluationManagement.EvaluationData
Imports Solrato.X100.Evaluation.EvaluationManagement.EvaluationItem
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Evaluation.DataTableHandler
Imports Solrato.X100.SharedModules.Grid
Imports BchartLib
Imports System.Globalization
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid

#End Region


Partial Public Class ConcentrationAnalysis
    Inherits EvaluationItemBase

#Region "Declarations"

#End Region

#Region "Event Handlers"

    Private Sub _concAnalysisUserContol_ChartMouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent, ByVal theCycleType As CycleASP, ByVal leftMouseButtonDown As Boolean) Handles _concAnalysisUserContol.ChartMouseMoveEvent
        Dim nCurve As Integer
        Dim nGroup As Integer
        Dim ptItem As IbcPointItem = Nothing
        Dim nPoint As Integer
        Dim chart As AxBchartLib.AxBchart
        Dim text As String = ""
        chart = CType(sender, AxBchartLib.AxBchart)
        ' Returns while the left button is held, so no tooltip is computed or shown during a drag
        ' on the chart.
        If leftMouseButtonDown Then Return
        Try
            ' A return value above zero means a data point lies under the cursor, and ptItem then
            ' holds that point.
            Dim retval As Integer = BChart5.cPt2Point(chart.lChart, e.x, e.y, ptItem)
            ' A curve number above zero means the cursor is over a curve; nPoint receives the
            ' point index on that curve and is not used afterwards.
            nCurve = BChart5.cPt2Crv(chart.lChart, e.x, e.y, nPoint)

            ' Curve numbers are chart-local, so the calibration and sample charts each translate
            ' them to a calibration group number through their own map. For any other chart nGroup
            ' stays 0.
            If nCurve > 0 Then
                If sender Is _concAnalysisUserContol.CalibrationChart Then
                    nGroup = CInt(_calibrationChartCurveMap.Item(nCurve))
                ElseIf sender Is _concAnalysisUserContol.SampleChart Then
                    nGroup = CInt(_sampleChartCurveMap.Item(nCurve))
                End If
                ' Gives the curve-level tooltip text. A point hit further down replaces it, so a
                ' point tooltip wins over a curve tooltip when both apply.
                If (_currentCalibrationData.CalibrationGroupCollection.Contains(nGroup)) Then
                    Dim curveData As CalibrationCurveItem
                    curveData = CType(_currentCalibrationData.CalibrationGroupCollection.Item(nGroup), CalibrationCurveItem)
                    text = "Calibration curve: " & nGroup.ToString()
                End If
            End If

            If retval > 0 Then
                Dim point As IbcPointItem = ptItem
                ' The point's tag is split into fields: cycle index first, then curve name, then
                ' flow cell name. The item inside a group is looked up with the key
                ' "flowCellName:curveName".
                Dim fields As ArrayList = GetPointInformation(point.Data.Tag)
                Dim cycleIndex As Integer = CInt(fields(0))
                Dim curveName As String = CType(fields(1), String)
                Dim flowCellName As String = CType(fields(2), String)
                Dim item As CalibrationItem
                Dim caliCurve As CalibrationCurveItem
                ' The same lookup runs against the group collection that matches the chart's cycle
                ' type. A point whose cycle index is not in that collection leaves the text
                ' unchanged.
                Select Case theCycleType
                    Case CycleASP.ControlSampleCycle
                        If _
                            _currentCalibrationData.ControlSampleGroupCollection.Contains(cycleIndex) Then
                            caliCurve = _
                                CType(_currentCalibrationData.ControlSampleGroupCollection.Item(cycleIndex),  _
                                        CalibrationCurveItem)
                            item = _
                                CType(caliCurve.CalibrationItemSet.Item(flowCellName & ":" & curveName),  _
                                        CalibrationItem)
                            text = point.Tag
                        End If
                    Case CycleASP.CalibrationCycle
                        If _currentCalibrationData.CalibrationGroupCollection.Contains(cycleIndex) Then
                            caliCurve = _
                                CType(_currentCalibrationData.CalibrationGroupCollection.Item(cycleIndex),  _
                                        CalibrationCurveItem)
                            item = _
                                CType(caliCurve.CalibrationItemSet.Item(flowCellName & ":" & curveName),  _
                                        CalibrationItem)
                            text = point.Tag
                        End If
                    Case CycleASP.SampleCycle
                        If _currentCalibrationData.SampleGroupCollection.Contains(cycleIndex) Then
                            caliCurve = _
                                CType(_currentCalibrationData.SampleGroupCollection.Item(cycleIndex),  _
                                        CalibrationCurveItem)
                            item = _
                                CType(caliCurve.CalibrationItemSet.Item(flowCellName & ":" & curveName),  _
                                        CalibrationItem)
                            text = point.Tag

                        End If
                End Select
            End If

            ' Static locals keep their values between calls, and here they hold one value per
            ' class instance. The Integer.MinValue start makes sure the first move always sets the
            ' tooltip.
            Static previousX As Integer = Integer.MinValue
            Static previousY As Integer = Integer.MinValue

            ' The tooltip is reassigned only when the cursor has actually moved. Without this
            ' check, repeated events at one position would keep resetting the tooltip.
            If (previousX <> e.x OrElse previousY <> e.y) Then
                _toolTip.SetToolTip(chart, text)
                previousX = e.x
                previousY = e.y
            End If
        Catch ex As Exception
            [Shared].Util.EvalMessageBox("ConcentrationAnalysis:_concAnalysisUserContol_MouseMoveEvent " & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Handles chart context-menu commands. It resolves the right-clicked point from _selectedPoint
    ''' and the right-clicked curve from _selectedCurve, then acts on the menu id in e.nID. Any
    ''' exception, including a command used with no matching item, is shown in a message box.
    ''' </summary>
    Private Sub _concAnalysisUserContol_ChartCustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent, ByVal theCycleType As CycleASP) Handles _concAnalysisUserContol.ChartCustomMenu
        Dim nCurve As Integer
        Dim currentCycleNumber As Integer
        Dim text As String = ""
        Dim fields As ArrayList = Nothing
        Dim curveName As String
        Dim cycleIndex As Integer
        Dim flowCellName As String

        Dim vCurves As Hashtable = Nothing
        Dim item As CalibrationCurveItem = Nothing
        Dim calItem As CalibrationItem = Nothing

        If Not _selectedPoint Is Nothing Then
            ' Reads the same tag layout as the mouse-move handler. Both the string and the integer
            ' forms of fields(1) and fields(2) are taken, for the item lookup and for the
            ' sensorgram call.
            fields = GetPointInformation(_selectedPoint.Data.Tag)
            cycleIndex = CInt(fields(0))
            curveName = CType(fields(1), String)
            currentCycleNumber = CInt(fields(1))
            nCurve = CInt(fields(2))
            flowCellName = CType(fields(2), String)

            Select Case theCycleType
                Case CycleASP.ControlSampleCycle
                    If _currentCalibrationData.ControlSampleGroupCollection.Contains(cycleIndex) Then
                        item = CType(_currentCalibrationData.ControlSampleGroupCollection.Item(cycleIndex), CalibrationCurveItem)
                        calItem = CType(item.CalibrationItemSet.Item(flowCellName & ":" & curveName), CalibrationItem)
                    End If
                Case CycleASP.CalibrationCycle
                    If _currentCalibrationData.CalibrationGroupCollection.Contains(cycleIndex) Then
                        item = CType(_currentCalibrationData.CalibrationGroupCollection.Item(cycleIndex), CalibrationCurveItem)
                        calItem = CType(item.CalibrationItemSet.Item(flowCellName & ":" & curveName), CalibrationItem)
                    End If
                Case CycleASP.SampleCycle
                    If _currentCalibrationData.SampleGroupCollection.Contains(cycleIndex) Then
                        item = CType(_currentCalibrationData.SampleGroupCollection.Item(cycleIndex), CalibrationCurveItem)
                        calItem = CType(item.CalibrationItemSet.Item(flowCellName & ":" & curveName), CalibrationItem)
                    End If
            End Select
        End If

        ' A selected curve replaces any group found through the point. Only calibration groups are
        ' considered here, and vCurves is set only in this case, so CanCurveBeExcluded receives
        ' Nothing otherwise.
        If (_selectedCurve <> 0 AndAlso _currentCalibrationData.CalibrationGroupCollection.Contains(_selectedCurve)) Then
            vCurves = _currentCalibrationData.CalibrationGroupCollection
            item = CType(_currentCalibrationData.CalibrationGroupCollection.Item(_selectedCurve), CalibrationCurveItem)
        End If

        Try
            Select Case e.nID
                Case MENU_EXCLUDECURVE_INDEX
                    ' CanCurveBeExcluded returns an empty string when exclusion is allowed; any
                    ' other text is the reason it is refused, and that text is shown to the user.
                    text = CanCurveBeExcluded(vCurves)
                    If text = "" Then
                        item.Included = False
                        ' The results are recalculated before the grids and charts are redrawn, so
                        ' the display reflects the new Included state.
                        UpdateCalculation(_currentCalibrationData)
                        PopulateGridsandCharts(_currentCalibrationData)
                    Else
                        [Shared].Util.EvalMessageBox(text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Case MENU_INCLUDECURVE_INDEX
                    item.Included = True
                    UpdateCalculation(_currentCalibrationData)
                    PopulateGridsandCharts(_currentCalibrationData)

                Case MENU_EXCLUDECYCLE_INDEX
                    ' Only calibration cycles go through the CanPointBeExcluded check. For
                    ' control-sample and sample cycles text stays empty, so the exclusion always
                    ' goes ahead.
                    If theCycleType = CycleASP.CalibrationCycle Then
                        text = CanPointBeExcluded(CInt(fields(0)), _currentCalibrationData, calItem.SampleConcentration)
                    End If
                    If text = "" Then
                        ' TrackSelectedRowAllGrids is called with True before the recalculation
                        ' and redraw and with False after it, so the two calls bracket the grid
                        ' refresh.
                        TrackSelectedRowAllGrids(True)
                        calItem.Included = False
                        UpdateCalculation(_currentCalibrationData)
                        PopulateGridsandCharts(_currentCalibrationData)
                        TrackSelectedRowAllGrids(False)
                    Else
                        [Shared].Util.EvalMessageBox(text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Case MENU_INCLUDECYCLE_INDEX
                    TrackSelectedRowAllGrids(True)
                    calItem.Included = True
                    UpdateCalculation(_currentCalibrationData)
                    PopulateGridsandCharts(_currentCalibrationData)
                    TrackSelectedRowAllGrids(False)

                Case MENU_SHOWSENSORGRAM_INDEX
                    ShowSensorgram(currentCycleNumber, nCurve, _currentCalibrationData)

                ' Toggles the point-label flag and the menu check mark for the chart of the given
                ' cycle type only. Both charts are then replotted so the label setting takes
                ' effect.
                Case MENU_POINT_LABELS_INDEX
                    Select Case theCycleType
                        Case CycleASP.ControlSampleCycle
                            If _isPointLabelsIncludedControlSampleChart Then
                                _isPointLabelsIncludedControlSampleChart = False
                                SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _concAnalysisUserContol.ControlSampleChart)
                            Else
                                _isPointLabelsIncludedControlSampleChart = True
                                SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _concAnalysisUserContol.ControlSampleChart)
                            End If
                        Case CycleASP.CalibrationCycle
                            If _isPointLabelsIncludedCalibChart Then
                                _isPointLabelsIncludedCalibChart = False
                                SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _concAnalysisUserContol.CalibrationChart)
                            Else
                                _isPointLabelsIncludedCalibChart = True
                                SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _concAnalysisUserContol.CalibrationChart)
                            End If

                        Case CycleASP.SampleCycle
                            If _isPointLabelsIncludedSampleChart Then
                                _isPointLabelsIncludedSampleChart = False
                                SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _concAnalysisUserContol.SampleChart)
                            Else
                                _isPointLabelsIncludedSampleChart = True
                                SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _concAnalysisUserContol.SampleChart)
                            End If
                    End Select

                    PlotCurvesInCalibrationChart(_currentCalibrationData)

                    PlotCurvesInSampleChart(_currentCalibrationData)

            End Select
        Catch ex As Exception
            [Shared].Util.EvalMessageBox("ConcentrationAnalysis:_concAnalysisUserContol_CalibChartCustomMenu " & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Sets or clears the check mark of one custom menu entry, identified by its id, on the given
    ''' chart.
    ''' </summary>
    Public Sub SetChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal checked As Boolean, ByVal chart As AxBchartLib.AxBchart)
        chart.CustomMenuChecked(menuItemId) = checked
    End Sub


    ''' <summary>
    ''' Handles right-clicks only. It stores the clicked row's identifiers in the shared _current*
    ''' fields used by the grid menu click handlers, then builds the context menu: the local menu in
    ''' edit mode, or the wrapper's menu in result mode.
    ''' </summary>
    Private Sub _concAnalysisUserContol_GridMouseDown(ByVal sender As Object, ByVal wrapper As GridWrapper, ByVal e As MouseEventArgs) Handles _concAnalysisUserContol.GridMouseDown
        Dim items As Hashtable = Nothing
        Dim group As CalibrationCurveItem
        Dim point As CalibrationItem
        Dim theRanges As New GridRangeInfoList
        Dim currentCell As GridCurrentCell = wrapper.Grid.CurrentCell
        Dim location As New System.Drawing.Point(e.X, e.Y)
        Dim control As Control
        Dim row As Integer
        Dim col As Integer
        Dim theGrid As GridControlBase
        theGrid = CType(sender, GridControlBase)

        If (e.Button = MouseButtons.Right) Then
            ' With no sending grid, the row and column come from the grid's current cell.
            ' Otherwise they come from a hit test at the mouse position.
            If (theGrid Is Nothing) Then
                control = currentCell.Renderer.Control
                row = currentCell.RowIndex
                col = currentCell.ColIndex
            Else
                control = wrapper.Grid
                wrapper.Grid.PointToRowCol(location, row, col, -1)
            End If

            ' Rows with a tag in column 1 carry their identity in the tags of columns 1 to 4:
            ' cycle number, cycle type, group number and file number. Rows without it, such as
            ' header rows, skip the local menu.
            If wrapper.Grid.Item(row, 1).Tag IsNot Nothing Then
                _currentCycleNumber = CInt(wrapper.Grid.Item(row, 1).Tag)
                _currentCycleType = CType(CInt(wrapper.Grid.Item(row, 2).Tag), CycleASP)
                _currentGroupNumber = CInt(wrapper.Grid.Item(row, 3).Tag)
                _currentFileNumber = CInt(wrapper.Grid.Item(row, 4).Tag)

                Select Case _currentCycleType
                    Case CycleASP.ControlSampleCycle
                        items = _currentCalibrationData.ControlSampleGroupCollection
                    Case CycleASP.CalibrationCycle
                        items = _currentCalibrationData.CalibrationGroupCollection
                    Case CycleASP.SampleCycle
                        items = _currentCalibrationData.SampleGroupCollection
                End Select

                group = CType(items.Item(_currentGroupNumber), CalibrationCurveItem)
                ' Items inside a group are keyed "fileNumber:cycleNumber". For example, file 2 and
                ' cycle 14 give the key "2:14".
                point = CType(group.CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem)

                If Not _resultMode Then
                    ' Exactly one of the three menu entries is shown. Entry 0 appears when the
                    ' whole group is excluded, entry 1 when the group and the point are included,
                    ' and entry 2 when the group is included but the point is excluded.
                    If Not group.Included Then
                        Me._gridContextMenu.MenuItems(0).Visible = True
                        Me._gridContextMenu.MenuItems(1).Visible = False
                        Me._gridContextMenu.MenuItems(2).Visible = False
                    Else
                        If point.Included Then
                            Me._gridContextMenu.MenuItems(0).Visible = False
                            Me._gridContextMenu.MenuItems(1).Visible = True
                            Me._gridContextMenu.MenuItems(2).Visible = False
                        Else
                            Me._gridContextMenu.MenuItems(0).Visible = False
                            Me._gridContextMenu.MenuItems(1).Visible = False
                            Me._gridContextMenu.MenuItems(2).Visible = True
                        End If

                    End If
                    _gridContextMenu.Show(control, location)
                End If
            End If

            ' This runs whether or not the row had tags. All local entries are hidden first so
            ' that only what the wrapper enables is visible.
            If (_resultMode) Then

                ' Turn off all options. Options are activated if applicable
                For Each item As MenuItem In _gridContextMenu.MenuItems
                    item.Visible = False
                Next

                wrapper.Grid.Selections.GetSelectedRanges(theRanges, True)

                'If the actual cell where the right-click occured is not in
                ' the range of selected cells we clear the selection
                If Not theRanges.AnyRangeIntersects(GridWrapper.CreateCellRange(row, col, row, col)) Then
                    wrapper.Grid.Selections.Clear()

                End If

                ' Allow others to configure context menu and show it
                wrapper.ShowContextMenu(sender, e)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Excludes the cycle last stored by the grid right-click. Control-sample and sample cycles
    ''' only refill their grid and the sample chart. Calibration cycles must pass CanPointBeExcluded
    ''' and then trigger a full recalculation and redraw.
    ''' </summary>
    Private Sub ExcludeCycle_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim theMessage As String
            Dim point As CalibrationItem
            Select Case _currentCycleType
                Case CycleASP.ControlSampleCycle
                    TrackSelectedRowAllGrids(True)
                    point = _
                        CType(CType(_currentCalibrationData.ControlSampleGroupCollection.Item(_currentGroupNumber), CalibrationCurveItem).CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem)
                    ' Chart cursors are removed before the point changes, so no cursor stays
                    ' attached to a point that is about to be replotted.
                    BChart5.cCursorDeleteAll(_concAnalysisUserContol.ControlSampleChart.lChart)
                    point.Included = False
                    FillSampleGrid(_concAnalysisUserContol.ControlSampleGridWrapper, CycleASP.ControlSampleCycle, _currentCalibrationData)
                    PlotCurvesInSampleChart(_currentCalibrationData)
                    TrackSelectedRowAllGrids(False)
                Case CycleASP.CalibrationCycle
                    TrackSelectedRowAllGrids(True)
                    point = _
                        CType(CType(_currentCalibrationData.CalibrationGroupCollection.Item(_currentGroupNumber), CalibrationCurveItem).CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem)
                    ' An empty message means the calibration point may be excluded. Otherwise
                    ' nothing is changed and the message is shown.
                    theMessage = CanPointBeExcluded(_currentGroupNumber, _currentCalibrationData, point.SampleConcentration)
                    If theMessage = "" Then
                        BChart5.cCursorDeleteAll(_concAnalysisUserContol.CalibrationChart.lChart)
                        point.Included = False
                        UpdateCalculation(_currentCalibrationData)
                        PopulateGridsandCharts(_currentCalibrationData)
                        TrackSelectedRowAllGrids(False)
                    Else
                        [Shared].Util.EvalMessageBox(theMessage, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Case CycleASP.SampleCycle
                    TrackSelectedRowAllGrids(True)
                    point = _
                        CType(CType(_currentCalibrationData.SampleGroupCollection.Item(_currentGroupNumber), CalibrationCurveItem).CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem)
                    BChart5.cCursorDeleteAll(_concAnalysisUserContol.SampleChart.lChart)
                    point.Included = False
                    FillSampleGrid(_concAnalysisUserContol.SampleGridWrapper, CycleASP.SampleCycle, _currentCalibrationData)
                    PlotCurvesInSampleChart(_currentCalibrationData)
                    TrackSelectedRowAllGrids(False)
            End Select
        Catch ex As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ExcludeCycle_Click without any permission check. Only calibration cycles trigger
    ''' UpdateCalculation and a full redraw; the other cycle types refresh only their own grid and
    ''' the sample chart.
    ''' </summary>
    Private Sub IncludeCycle_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Select Case _currentCycleType
                Case CycleASP.ControlSampleCycle
                    TrackSelectedRowAllGrids(True)
                    CType(CType(_currentCalibrationData.ControlSampleGroupCollection.Item(_currentGroupNumber), CalibrationCurveItem).CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem).Included = True
                    FillSampleGrid(_concAnalysisUserContol.ControlSampleGridWrapper, CycleASP.ControlSampleCycle, _currentCalibrationData)
                    PlotCurvesInSampleChart(_currentCalibrationData)
                    TrackSelectedRowAllGrids(False)
                Case CycleASP.CalibrationCycle
                    TrackSelectedRowAllGrids(True)
                    CType(CType(_currentCalibrationData.CalibrationGroupCollection.Item(_currentGroupNumber), CalibrationCurveItem).CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem).Included = True
                    UpdateCalculation(_currentCalibrationData)
                    PopulateGridsandCharts(_currentCalibrationData)
                    TrackSelectedRowAllGrids(False)
                Case CycleASP.SampleCycle
                    TrackSelectedRowAllGrids(True)
                    CType(CType(_currentCalibrationData.SampleGroupCollection.Item(_currentGroupNumber), CalibrationCurveItem).CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem).Included = True
                    FillSampleGrid(_concAnalysisUserContol.SampleGridWrapper, CycleASP.SampleCycle, _currentCalibrationData)
                    PlotCurvesInSampleChart(_currentCalibrationData)
                    TrackSelectedRowAllGrids(False)
            End Select
        Catch ex As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Re-includes a whole group, and only for calibration cycles. The control-sample and sample
    ''' branches are empty, so those cycle types leave the data unchanged.
    ''' </summary>
    Private Sub IncludeCurve_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Select Case _currentCycleType
                Case CycleASP.ControlSampleCycle

                Case CycleASP.CalibrationCycle
                    CType(_currentCalibrationData.CalibrationGroupCollection.Item(_currentGroupNumber), CalibrationCurveItem).Included = True
                    UpdateCalculation(_currentCalibrationData)
                    PopulateGridsandCharts(_currentCalibrationData)
                Case CycleASP.SampleCycle

            End Select
        Catch ex As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub
    Private Sub ShowSensorgramItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Uses the cycle and file numbers stored by the last grid right-click.
        ShowSensorgram(_currentCycleNumber, _currentFileNumber, _currentCalibrationData)
    End Sub
    Private Sub _concAnalysisUserContol_FinishButtonClick() Handles _concAnalysisUserContol.FinishButtonClick
        ' Setting DialogResult on a form shown modally closes it and returns OK to the caller.
        _concentrationAnalysisWindow.DialogResult = DialogResult.OK
    End Sub
    Private Sub _concAnalysisUserContol_CancelButtonClick() Handles _concAnalysisUserContol.CancelButtonClick
        _concAnalysisUserContol.ParentForm.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub _concAnalysisUserContol_SelectionChanged(ByVal sender As Object, ByVal wrapper As GridWrapper, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _concAnalysisUserContol.SelectionChanged
        ' Empty selection ranges are ignored, so only real selections reach
        ' HandleSelectionChanged.
        If Not e.Range.IsEmpty Then
            HandleSelectionChanged(wrapper.Grid)
        End If
    End Sub


    ''' <summary>
    ''' Walks the cycles and uses the first flow cell in the combo box. The first matching
    ''' report point returns its combo item. With no match, it returns the first combo item.
    ''' </summary>
    Private Function SetDefaultReportPoint() As Object
        ' Trying each index also changes the combo box's SelectedIndex. It is left at the matched
        ' index, or at the last index tried when nothing matches.
        Dim Index As Integer = 0

        Dim cycle As CycleItem
        Dim curve As CurveItem
        Dim reportPoint As ReportPointItem
        For Each cycle In _dataReader.Cycles
            ' Only included cycles of type CycleASP.Calibration are searched, and each one only on
            ' the flow cell that is first in the combo box. Cycles without that curve are skipped.
            If cycle.CycleASP = CycleASP.Calibration And cycle.IsIncluded = True Then

                curve = CType(cycle.Curves.Item(CStr(_concAnalysisUserContol.FlowCellComboBox.Items(0))), CurveItem)

                If curve Is Nothing Then Continue For

                For Index = 0 To _concAnalysisUserContol.ReportPointComboBox.Items.Count - 1
                    _concAnalysisUserContol.ReportPointComboBox.SelectedIndex = Index


                    reportPoint = CType(curve.ReportPoints.Item(CStr(_concAnalysisUserContol.ReportPointComboBox.SelectedItem)), ReportPointItem)

                    If reportPoint Is Nothing Then Continue For


                    ' The name check ignores case, so "Stability" and "stability_1" also match.
                    ' The report point must also have a valid relative response.
                    If ((reportPoint.Name.ToUpper() = "STABILITY") Or (reportPoint.Name.ToUpper() = "STABILITY_1")) And (reportPoint.IsRelativeResponseValid) Then
                        Return _concAnalysisUserContol.ReportPointComboBox.Items(Index)
                    End If
                Next
            End If
        Next

        ' The fallback reads Items(0), so it throws when the report point combo box is empty.
        Return _concAnalysisUserContol.ReportPointComboBox.Items(0)
    End Function

    Private Sub SetTextProperties(ByVal startPos As Integer, ByVal endPos As Integer, ByVal rtfBox As System.Windows.Forms.RichTextBox, ByVal bold As Boolean, ByVal color As System.Drawing.Color)

        ' RichTextBox.Select takes a start position and a length, so endPos is used as the number
        ' of characters to select.
        rtfBox.Select(startPos, endPos)
        ' Bold is only ever added, never removed. The color is applied in either case.
        If (bold = True) Then rtfBox.SelectionFont = New Font(rtfBox.Font, FontStyle.Bold)
        rtfBox.SelectionColor = color
    End Sub

    ''' <summary>
    ''' Shows the message only when defaultTemplate is False; with True the call does nothing.
    ''' </summary>
    Private Sub DisplayErrorMessage(ByVal message As String, ByVal defaultTemplate As Boolean)
        If (defaultTemplate = False) Then
            Solrato.X100.Evaluation.Shared.Util.EvalMessageBox(message, _
             MessageBoxButtons.OK, _
             MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Formats with four significant digits in the current culture. For example, 1234.5678 gives
    ''' "1235", 0.000123456 gives "0.0001235", and 123456 gives "1.235E+05".
    ''' </summary>
    Protected Function DblToStr(ByVal value As Double) As String
        Try
            Return value.ToString("G4")
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Uses the general format without a precision limit, for full-precision display in the current
    ''' culture.
    ''' </summary>
    Protected Function DblToStrFull(ByVal value As Double) As String
        Try
            Return value.ToString("G")
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Averages a list whose entries may be numeric strings in invariant culture or Doubles.
    ''' Entries of other types add nothing but still count in the divisor. The list is always
    ''' emptied, even on the "N/A" early exit.
    ''' </summary>
    Private Function CalculateAverage(ByRef items As ArrayList) As Double
        Dim avg As Double = 0
        Try
            For i As Integer = 0 To items.Count - 1
                ' Is compares references, so this matches only an entry that is the same string
                ' instance as the "N/A" literal. On a match the method returns NaN without
                ' averaging.
                If items(i) Is "N/A" Then
                    items.Clear()
                    Return Double.NaN
                ElseIf TypeOf items(i) Is String Then
                    avg += Double.Parse(items(i).ToString(), NumberFormatInfo.InvariantInfo)
                ElseIf TypeOf items(i) Is Double Then
                    avg += CType(items(i), Double)
                End If
            Next
            ' Example: {"1.5", 2.5} sums to 4.0 and divides by 2 to give 2.0. An empty list gives
            ' 0/0, which is NaN for Double.
            avg /= items.Count
            items.Clear()
        Catch ex As Exception
            ' A parse failure is shown in a message box, and the method then returns the partial
            ' sum built so far. The list is not cleared in this case.
            [Shared].Util.EvalMessageBox("ConcentrationAnalysis:CalculateAverage " & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return avg
    End Function

#End Region



End Class
