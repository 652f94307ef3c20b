' Event handlers for a form that holds a bar chart and three grids. A result-grid header click
' sorts that grid while keeping its row selection, and a right-click on the cycle grid records the
' tags of the selected rows before it shows a context menu. A double-click on the chart resets the
' zoom: the zoom factor and position are turned into axis ranges, and the y-axis labels are
' rebuilt at an even interval. Each handler shows exceptions in the shared exception manager
' dialog so they do not propagate.
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Chart

Partial Friend Class BarChartForm
    Inherits Solrato.X100.Evaluation.EvaluationManagement.MDIChildBaseForm

    ''' <summary>
    ''' One font shared by all instances, used for every custom y-axis label so that no new font is
    ''' made per label.
    ''' </summary>
    Private Shared ReadOnly _yAxisLabelFont As New Font("Arial", 8, FontStyle.Regular)


    Private Sub _reportPointGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _reportPointGrid.MouseUp
        ' Not binds tighter than Or, so this runs when the chart was not created by the default
        ' method, or when it was created by the published method.
        If Not _barChartInstance.CreatedByDefaultMethod Or _barChartInstance.CreatedByPublishedMethod Then
            Try
                ' Repainting is paused during the update, and the Finally block turns it back on
                ' even when the update fails.
                _barChart.Redraw(False)

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                UpdateSettingsAndChart()

                System.Windows.Forms.Cursor.Current = Cursors.Default
            Catch ex As System.Exception
                Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            Finally
                _barChart.Redraw(True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Only a right-click does anything here, and the Finally block re-enables chart redraw even on
    ''' the early Exit Sub.
    ''' </summary>
    Private Sub _cycleGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _cycleGrid.MouseDown
        Dim gridrange As New GridRangeInfo
        Dim rowIndex As Integer
        Dim columnIndex As Integer
        Dim selectedRanges As New GridRangeInfoList

        Try
            If e.Button = MouseButtons.Right Then
                ' Calculate the row and column index of the mouse click
                _cycleGrid.PointToRowCol(New Point(e.X, e.Y), rowIndex, columnIndex)

                _cycleGrid.Selections.GetSelectedRanges(selectedRanges, True)

                ' Right-clicking a cell outside the current selection shows no menu and leaves
                ' _selectedRowsTag as it was.
                If (selectedRanges.AnyRangeIntersects(GridWrapper.CreateCellRange(rowIndex, columnIndex, rowIndex, columnIndex))) = False Then
                    Exit Sub
                End If

                ' Cleared and refilled from the tag column of every selected row, so it matches
                ' the selection at the moment the menu opens.
                _selectedRowsTag.Clear()
                ' Returns whole-row ranges; each range covers rows Top to Bottom inclusive, so a
                ' block of rows 2–4 adds three tags.
                selectedRanges = _cycleGrid.Selections.GetSelectedRows(False, True)

                For i As Integer = 0 To selectedRanges.Count - 1
                    Dim gr As GridRangeInfo = selectedRanges.Item(i)
                    For j As Integer = gr.Top To gr.Bottom
                        _selectedRowsTag.Add(_cycleGrid.Item(j, _TAG_COLUMN).Tag)
                    Next
                Next

                ' Row 0 is the header, so the menu appears only for a click below it while at
                ' least one row is selected.
                If rowIndex <> 0 And selectedRanges.Count <> 0 Then
                    _cyclegridWrapper.ShowContextMenu(sender, e)
                End If
            End If
        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            _barChart.Redraw(True)
        End Try
    End Sub

    Private Sub _resultGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _resultGrid.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                _resultGridWrapper.ShowContextMenu(sender, e)
            End If
        Catch exc As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _resultGrid_CellClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles _resultGrid.CellClick
        Dim grid As Syncfusion.Windows.Forms.Grid.GridControl
        Dim selectedItems As System.Collections.Specialized.StringCollection
        Dim rowIndex As Integer
        Dim colIndex As Integer

        grid = _resultGrid
        Try
            grid.BeginUpdate()
            ' Only do header as it is used for sorting
            If grid.PointToRowCol(grid.PointToClient(Cursor.Position), rowIndex, colIndex, 0) Then
                ' Only column header cells are handled, not the row header column (column 0).
                If rowIndex = 0 AndAlso colIndex > 0 Then
                    ' Sorting reorders rows, so selections kept by row index would point at the
                    ' wrong rows; they are saved by file-column value and restored after the sort.
                    selectedItems = StoreSelections()

                    ' Sort
                    _resultGridWrapper.MultiColumnSort(False, colIndex, System.ComponentModel.ListSortDirection.Ascending)
                    _resultGridsortedColumn = colIndex
                    _resultGridWrapper.ResizeColumnsToFitContents(0, 0, _resultGrid.RowCount, _resultGrid.ColCount, True, False)

                    SetSelection(selectedItems)
                End If
            End If
        Catch exc As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, exc)
        Finally
            grid.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' For each saved value, every body row whose file column matches exactly (case-sensitive) is
    ''' selected, so duplicate file values cause every matching row to be reselected.
    ''' </summary>
    Private Sub SetSelection(ByVal selectedItems As System.Collections.Specialized.StringCollection)
        'deselect the previously selected rows; 
        _resultGrid.Selections.Clear()
        Dim id As String

        For Each id In selectedItems
            For i As Integer = 1 To _resultGrid.RowCount
                If id.Equals(CStr(_resultGrid(i, _RESULT_FILE_COL).CellValue)) Then
                    _resultGrid.Selections.SelectRange(GridRangeInfo.Row(i), True)
                End If
            Next
        Next

        _resultGrid.Refresh()
    End Sub

    ''' <summary>
    ''' Collects the file-column text of each selected body row; the header is excluded and
    ''' duplicates are kept. For example, a selection of rows 2–3 and row 5 gives three entries.
    ''' </summary>
    Private Function StoreSelections() As System.Collections.Specialized.StringCollection
        Dim itemTable As New System.Collections.Specialized.StringCollection
        Dim list As GridRangeInfoList

        ' Body rows
        list = _resultGrid.Selections.GetSelectedRows(True, False)
        For Each gridRange As GridRangeInfo In list
            For i As Integer = gridRange.Top To gridRange.Bottom
                itemTable.Add(_resultGrid(i, _RESULT_FILE_COL).CellValue.ToString)
            Next
        Next
        Return itemTable

    End Function

    Private Sub _responseTypeComboBox_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _responseTypeComboBox.SelectedValueChanged
        Try
            UpdateSettingsAndChart()

        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _barChart_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles _barChart.Layout
        Try
            'Remove the scrollbar 
            _barChart.GetVScrollBar(_barChart.PrimaryYAxis).Visible = False
            _barChart.GetHScrollBar(_barChart.PrimaryXAxis).Visible = False
        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _barChart_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _barChart.MouseDoubleClick
        Try
            ' A factor of 1 at position 0 is the fully zoomed-out view, so the recalculated ranges
            ' cover the whole axis.
            _barChart.ZoomFactorX = 1
            _barChart.ZoomFactorY = 1
            _barChart.ZoomPositionX = 0
            _barChart.ZoomPositionY = 0

            CalculateNewMaxAndMinRangeValues(_barChart.ZoomFactorX, _barChart.ZoomPositionX, _barChart.ZoomFactorY, _barChart.ZoomPositionY)

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _tabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tabControl.SelectedIndexChanged
        Try
            If _tabControl.SelectedTab Is _tabPage1 Then
                _toolMenuButton.Enabled = True
                _barChartInstance.ShowHelpTopic(Me, Global.Solrato.X100.Evaluation.BindingAnalysis.HelpTopic.Binding_Analysis, "gs_bindinganalysis", False)
            Else
                _toolMenuButton.Enabled = False
                _barChartInstance.ShowHelpTopic(Me, Global.Solrato.X100.Evaluation.BindingAnalysis.HelpTopic.Binding_Analysis_Table, "gs_bindinganalysis_table", False)
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts zoom fractions into data ranges. X is measured from the minimum upward. For an X
    ''' range of 0..10 with factor 0.5 and position 0.2, this gives 2..7. Y is measured down from
    ''' the maximum. For a Y range of 0..100 with factor 0.5 and position 0.2, max = 100 − 20 = 80
    ''' and min = 80 − 50 = 30.
    ''' </summary>
    Private Sub CalculateNewMaxAndMinRangeValues(ByVal zoomFactorX As Double, ByVal zoomPositionX As Double, ByVal zoomFactorY As Double, ByVal zoomPositionY As Double)
        Dim newMinRangeValueX As Double
        Dim newMaxRangeValueX As Double

        Dim minRangeValueX As Double = _barChart.PrimaryXAxis.Range.Min
        Dim maxRangeValueX As Double = _barChart.PrimaryXAxis.Range.Max

        Dim maxRangeValueY As Double
        Dim minRangeValueY As Double

        Dim minRangeValue As Double = _barChart.PrimaryYAxis.Range.Min
        Dim maxRangeValue As Double = _barChart.PrimaryYAxis.Range.Max

        newMinRangeValueX = minRangeValueX + zoomPositionX * (maxRangeValueX - minRangeValueX)
        newMaxRangeValueX = newMinRangeValueX + zoomFactorX * (maxRangeValueX - minRangeValueX)

        maxRangeValueY = maxRangeValue - zoomPositionY * (maxRangeValue - minRangeValue)
        minRangeValueY = maxRangeValueY - zoomFactorY * (maxRangeValue - minRangeValue)
        RescaleAxisAfterZooming(newMinRangeValueX, newMaxRangeValueX, minRangeValueY, maxRangeValueY)
    End Sub

    Private Sub RescaleAxisAfterZooming(ByVal minX As Double, ByVal maxX As Double, ByVal minY As Double, ByVal maxY As Double)
        Dim minValueY As Double
        Dim maxValueY As Double
        Dim currentValue As Double

        Dim numberOfLabels As Integer

        'To set the min and max range and intervals of the y axis
        _barChart.PrimaryYAxis.TickLabelsDrawingMode = ChartAxisTickLabelDrawingMode.BothUserAndAutomaticMode
        _barChart.PrimaryYAxis.Labels.Clear()

        If minY = 0 And maxY = 0 Then
            Return
        End If
        Dim majorUnit As Double = GetMajorUnit(minY, maxY)

        ' A zero interval would make the label count below a division by zero.
        If majorUnit = 0 Then
            Return
        End If

        maxValueY = ModifyMax(maxY, majorUnit)
        minValueY = ModifyMin(minY, majorUnit)

        ' The adjusted bounds and the interval set here are the same values used to place the
        ' labels, which keeps the labels on the ticks.
        _barChart.PrimaryYAxis.VisibleRange.Max = maxValueY
        _barChart.PrimaryYAxis.VisibleRange.Min = minValueY
        _barChart.PrimaryYAxis.VisibleRange.Interval = majorUnit

        _barChart.PrimaryXAxis.VisibleRange.Max = maxX
        _barChart.PrimaryXAxis.VisibleRange.Min = minX

        'Calculate the no of labels
        numberOfLabels = CInt((maxValueY - minValueY) / majorUnit)

        'set the =labels for primary y axis
        currentValue = minValueY
        ' Labels start at the minimum and advance by one interval per step, so 0..100 with an
        ' interval of 20 labels 0, 20, 40, 60 and 80, but not the top value.
        For i As Integer = 1 To numberOfLabels
            _barChart.PrimaryYAxis.Labels.Add(New ChartAxisLabel(currentValue.ToString(), Color.Black, _yAxisLabelFont, currentValue, "", ChartValueType.Custom))
            ' Converting through Decimal rounds to 15 significant digits, so repeated additions
            ' such as 0.1 + 0.2 display as 0.3 and not as a long binary fraction.
            currentValue = CDec(currentValue + majorUnit)
        Next

    End Sub
End Class
