Imports BchartLib
Imports System.Collections.Specialized

Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Framework
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.X100.SharedModules.Grid

Imports Syncfusion.Windows.Forms.Grid

Partial Friend Class PlotWindow
    Inherits EvaluationManagement.MDIChildBaseForm

#Region " Windows Form Designer generated code "

#Region " Member variables "

    ' --- Constants : Tools menu  ---
    Private Const _TOOLS_MENU_SORT_AS_DEFINED As String = "As defined"
    Private Const _TOOLS_MENU_SORT_ASCENDING As String = "Ascending"
    Private Const _TOOLS_MENU_SORT_DESCENDING As String = "Descending"
    Private Const _CURVE_FITTING_OFF As String = "Off"

#End Region 'Member variables

#End Region 'Windows Form Designer generated code

#Region " Methods "

#Region " Menu Handlers"
    '---------------------------------------------------------------------
    ' Form .NET Events
    '---------------------------------------------------------------------

#Region " General tools menu handlers"

    Private Sub TableColumnsToolsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            ' Get all columns which are selected in the settings
            Dim tempColumnList As New ArrayList

            For Each columnName As String In _plotInstance.PlotSettings.ValueGridColumnListFull
                tempColumnList.Add(PlotConfigSettings.GetDisplayName(columnName))
            Next

            ' Annotation columns and annotation menus are offered only outside a curve
            ' overlay.
            If _plotInstance.EvaluationPlotType <> EvaluationPlotType.CurveOverlay Then

                For Each annotationItem As Annotation In _plotInstance.Annotations
                    ' Annotation columns get the Annot: prefix. A value that is already
                    ' listed, or that repeats across annotations, is added only once.
                    If Not tempColumnList.Contains("Annot:" & annotationItem.Value) Then
                        tempColumnList.Add("Annot:" & annotationItem.Value)
                    End If
                Next annotationItem
            End If

            If _plotInstance.EvaluationPlotType <> EvaluationPlotType.CurveOverlay Then
                _tableColumnsDialog = New TableColumnsDialog(IsResultView)
            Else
                _tableColumnsDialog = New TableColumnsDialog(_plotInstance.CreatedByPublishedMethod)
            End If
            _tableColumnsDialog.ColumnListFull = tempColumnList
            _tableColumnsDialog.ColumnListChecked = _plotInstance.PlotSettings.ValueGridColumnListChecked

            Dim columnToSelect As String = ""
            ' SortedColumn is a grid column index, and column 0 is the row header, so grid
            ' column n is checked column n - 1. For example, SortedColumn = 3 with five
            ' checked columns selects element 2. A value of 0, or one past the end of the
            ' list, leaves columnToSelect empty. The name is read before the dialog opens,
            ' because the dialog can change the checked list.
            If _plotInstance.PlotSettings.ValueGridColumnListChecked.Count >= _plotInstance.PlotSettings.SortedColumn AndAlso _plotInstance.PlotSettings.SortedColumn > 0 Then
                columnToSelect = CType(_plotInstance.PlotSettings.ValueGridColumnListChecked(_plotInstance.PlotSettings.SortedColumn - 1), String)
            End If

            ' Ask the user to add/remove columns
            If (_tableColumnsDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel) Then
                Return
            Else
                ' The wait cursor is restored in Finally, even if the grid update throws. The
                ' outer Catch then reports the error.
                Dim saveCursor As Cursor = Me.Cursor
                Me.Cursor = Cursors.WaitCursor
                Try
                    _plotInstance.PlotSettings.ValueGridColumnListFull.Clear()
                    ' The dialog was filled from tempColumnList, a new list, so the list
                    ' cleared above is a different object from the one assigned here.
                    _plotInstance.PlotSettings.ValueGridColumnListFull = _tableColumnsDialog.ColumnListFull
                    UpdateValueGridColumns(columnToSelect)
                    UpdateValueGrid()
                Finally
                    Me.Cursor = saveCursor
                End Try
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try

    End Sub

    Private Sub ToolsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' This starts as an empty item whose Text is "", so the comparisons below match
        ' nothing when no color item was checked.
        Dim selectedMenuItem As New MenuItem
        Dim selectedText As String

        ' List of variables to display in the dropdown menu
        Dim variablesList As New List(Of String)

        ' ------------------------- Values tab -------------------------   
        ' Find out which menu item which is checked if any
        If _colorByMenuItem.MenuItems.Count > 0 Then
            For Each colorItem As MenuItem In _colorByMenuItem.MenuItems
                If colorItem.Checked Then
                    ' A clone is kept because the original items are destroyed by Clear below.
                    ' If several items are checked, the last one wins.
                    selectedMenuItem = colorItem.CloneMenu
                End If
            Next
        End If

        ' Fill in items in menu
        ' Clear the menu
        _colorByMenuItem.MenuItems.Clear()
        ' The variable list is rebuilt every time the menu opens, so it follows the current
        ' curve selection and the number of joined files.
        _plotInstance.PlotSettings.Variables.Clear()
        ' First this list which is always present
        _plotInstance.PlotSettings.Variables.AddVariable(_CURVE_NAME_TEXT, _CURVE_NAME_TEXT, KeywordType.Variable)
        ' File is offered only when more than one file is joined. With a single file it would
        ' not tell curves apart.
        If _plotInstance.NumberOfJoinedFiles > 1 Then
            _plotInstance.PlotSettings.Variables.AddVariable("File", "File", KeywordType.Variable)
        End If
        _plotInstance.PlotSettings.Variables.AddVariable("Cycle", "Cycle", KeywordType.Variable)
        If (_plotInstance.PlotSettings.EvaluationPlotType = EvaluationPlotType.CleanScreen) Then
            _plotInstance.PlotSettings.Variables.AddVariable("Residual Binding", "Residual Binding", KeywordType.Variable)
        End If
        If (_plotInstance.PlotSettings.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen) Then
            _plotInstance.PlotSettings.Variables.AddVariable("Binding Behavior", "Binding Behavior", KeywordType.Variable)
        End If
        If (_plotInstance.PlotSettings.EvaluationPlotType = EvaluationPlotType.ResultPlot) Then
            _plotInstance.PlotSettings.Variables.AddVariable("Ranking", "Ranking", KeywordType.Variable)
            _plotInstance.PlotSettings.Variables.AddVariable("Ranking value", "Ranking value", KeywordType.Variable)
        End If
        _plotInstance.PlotSettings.Variables.PopulateVariablesForSelectedCurves(_plotInstance.PlotSettings.SelectedCurveNamesAsListOfString, _plotInstance.DataReader)

        For Each variable As String In _plotInstance.PlotSettings.Variables.GetDisplayNames
            If Not PlotConfigSettings.HideKeyword(variable) Then
                variablesList.Add(PlotConfigSettings.GetDisplayName(variable))
            End If
        Next

        Dim newMenuItem As MenuItem
        For Each value As String In variablesList
            ' The previously checked item is re-added in place of a new one, so its check mark
            ' survives the rebuild.
            If (value = selectedMenuItem.Text) Then
                selectedMenuItem.Enabled = GetEnableStateForMenuItem()
                _colorByMenuItem.MenuItems.Add(selectedMenuItem)
                selectedMenuItem.Checked = True
                AddHandler selectedMenuItem.Click, AddressOf ColorBy_Click
            Else
                newMenuItem = New MenuItem
                newMenuItem.Text = value
                newMenuItem.Enabled = GetEnableStateForMenuItem()
                _colorByMenuItem.MenuItems.Add(newMenuItem)
                AddHandler newMenuItem.Click, AddressOf ColorBy_Click
            End If
        Next

        ' ------------------------- Curves tab -------------------------
        For Each sortItem As MenuItem In _sortMenuItem.MenuItems
            sortItem.Enabled = GetEnableStateForMenuItem()
        Next

        '  Disable the Fit Tabs correctly
        _fitTabPage.Enabled = _plotInstance.PlotSettings.SortOrder = SortOrder.AsDefined

        ' Find out which menu item is marked as selected, and if any, mark that item as selected
        selectedText = PlotConfigSettings.GetDisplayName(_plotInstance.PlotSettings.ColorBy)
        ' This runs only when nothing was checked before, for example on the first opening.
        ' The check then comes from the ColorBy stored in the settings, compared by display
        ' name.
        If selectedMenuItem.Text = "" Then
            For Each item As MenuItem In _colorByMenuItem.MenuItems
                If item.Text = selectedText Then
                    item.Checked = True
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Outside a curve overlay, items are disabled for published-method plots and for result
    ''' views. In a curve overlay, only a published method disables them.
    ''' </summary>
    Private Function GetEnableStateForMenuItem() As Boolean

        Dim enabled As Boolean

        If _plotInstance.EvaluationPlotType <> EvaluationPlotType.CurveOverlay Then
            If _plotInstance.CreatedByPublishedMethod Or (Me.IsResultView) Then
                enabled = False
            Else
                enabled = True
            End If
        Else
            If _plotInstance.CreatedByPublishedMethod Then
                enabled = False
            Else
                enabled = True
            End If
        End If

        Return enabled

    End Function

    'Changes the view according to the menu option clicked by the user
    Private Sub ColorBy_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            ' Only one item stays checked. The menu text itself becomes the ColorBy setting.
            If (_colorByMenuItem.MenuItems.Count > 0) Then
                For Each item As MenuItem In _colorByMenuItem.MenuItems
                    If item.Checked Then
                        item.Checked = False
                    End If
                Next
            End If
            Dim selectedItem As MenuItem = CType(sender, MenuItem)
            selectedItem.Checked = True

            _plotInstance.PlotSettings.ColorBy = selectedItem.Text

            _bchart.LegendVisible = True
            ' The plot points must be recreated before UpdateChart so that the chart draws
            ' them with the new coloring.
            _plotInstance.CreatePlotPoints()
            UpdateChart()
            UpdateParameterGrid()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

#End Region 'general tools menu handlers

#Region " Curves tab handlers"

    Private Sub Sort_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            For Each item As MenuItem In _sortMenuItem.MenuItems
                If item.Checked Then
                    item.Checked = False
                End If
            Next

            Dim selectedItem As MenuItem = CType(sender, MenuItem)
            selectedItem.Checked = True

            'save the sort order
            If selectedItem.Text = _TOOLS_MENU_SORT_AS_DEFINED Then
                _plotInstance.PlotSettings.SortOrder = SortOrder.AsDefined
            ElseIf selectedItem.Text = _TOOLS_MENU_SORT_ASCENDING Then
                _plotInstance.PlotSettings.SortOrder = SortOrder.Ascending
                _valueGridWrapper.MultiColumnSort(False, GetColumnIndex("Y-Value"), System.ComponentModel.ListSortDirection.Ascending)
                ' The check box is set before the setting is updated, so that the box and the
                ' stored fitting mode agree.
                _turnOffCurveFitCb.Checked = True
                UpdateCurveFittingSettingFromCheckBoxes(_CURVE_FITTING_OFF)
            ElseIf selectedItem.Text = _TOOLS_MENU_SORT_DESCENDING Then
                _plotInstance.PlotSettings.SortOrder = SortOrder.Descending
                _valueGridWrapper.MultiColumnSort(False, GetColumnIndex("Y-Value"), System.ComponentModel.ListSortDirection.Descending)
                _turnOffCurveFitCb.Checked = True
                UpdateCurveFittingSettingFromCheckBoxes(_CURVE_FITTING_OFF)
            End If

            _plotInstance.CreatePlotPoints()
            UpdateChart()

            ' Disable the Fit Tabs correctly
            _fitTabPage.Enabled = _plotInstance.PlotSettings.SortOrder = SortOrder.AsDefined

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub
#End Region 'curves tab handlers 

#End Region 'Menu Handlers

#Region " Grid Handlers"

#Region " edit columns in popup"

    Private Sub _tableColumnsDialog_ShowTableColumnsHelpTopic(ByVal helpTopic As [Shared].HelpTopic) Handles _tableColumnsDialog.ShowTableColumnsHelpTopic
        ' The helpTopic argument is ignored. The table-columns topic is always shown.
        Plot.ShowHelpTopic(Me, Global.Solrato.S200.Evaluation.Plot.HelpTopic.TableColumns)
    End Sub

#End Region 'edit columns in popup

#Region " value grid contextmenu and cellclick handlers"

    ''' ---------------------------------------------------------------------
    ''' <exclude/> 
    ''' <summary> The context menu is opened, enable/disable menu items, and all other tasks before displaying the menu</summary>
    ''' ---------------------------------------------------------------------
    Private Sub _valueGridContextMenu_Opening(ByVal sender As Object, ByVal e As EventArgs) Handles _valueGridContextMenu.Opening
        Try
            _valueGridContextMenu.SuspendLayout()
            Try
                ' A QC plot keeps no annotations (Nothing), so it gets no annotation menu.
                If (_plotInstance.EvaluationPlotType <> EvaluationPlotType.CurveOverlay) AndAlso (Not Me.IsResultView) AndAlso _plotInstance.Annotations IsNot Nothing Then
                    ' The previous handler is disposed on each opening so that annotation
                    ' items and OnAnnotationSelected handlers do not pile up.
                    If Not Me.AnnotationPopUpMenuHandler Is Nothing Then
                        Me.AnnotationPopUpMenuHandler.Dispose()
                        Me.AnnotationPopUpMenuHandler = Nothing
                    End If
                    Dim annotationMapping As New List(Of Dictionary(Of Annotation, Comment))
                    ' _selectedRowsTag was filled by the right-click in
                    ' _valueGridControl_MouseDown before the menu opened. Curves are matched
                    ' by CurveId against the row tags, and an empty selection gives an empty
                    ' mapping list.
                    For Each selectedCurve As ResultPlotCurve In From plotCurve As ResultPlotCurve In _plotInstance.PlotSettings.ResultPlotCurves
                                  Where Me._selectedRowsTag.Contains(plotCurve.CurveId)
                                    Select plotCurve
                        annotationMapping.Add(selectedCurve.AnnotationMappings)
                    Next
                    Me.AnnotationPopUpMenuHandler = New AnnotationHandlerContextMenuStrip(Me._valueGridContextMenu, Me._plotInstance.Annotations, annotationMapping)
                    Me.AnnotationPopUpMenuHandler.AddAnnotationMenu()
                    AddHandler Me.AnnotationPopUpMenuHandler.OnAnnotationSelected, AddressOf OnAnnotationSelected
                End If

            Finally
                _valueGridContextMenu.ResumeLayout()
            End Try
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)  ' Me.ParentForm = PlotWindowS200 not MDIForm (Me = PlotWindow)
        End Try
    End Sub

    Private Sub OnAnnotationSelected(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' UpdateValueGrid rebuilds the grid, so the current cell is captured first and the
            ' cursor is moved back afterwards.
            Dim currentRowIndex As Integer = Me._valueGridControl.CurrentCell.RowIndex
            Dim currentColIndex As Integer = Me._valueGridControl.CurrentCell.ColIndex
            Me.UpdateValueGrid()
            Me._valueGridControl.CurrentCell.MoveTo(currentRowIndex, currentColIndex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    ''' ---------------------------------------------------------------------
    ''' <exclude/> 
    ''' <summary> When a header cell is clicked, the grid is sorted by that column </summary>
    ''' ---------------------------------------------------------------------
    Private Sub _valueGridControl_CellClick(ByVal sender As Object, ByVal e As GridCellClickEventArgs) Handles _valueGridControl.CellClick
        Try
            ' Check so that it is a header cell
            Dim myRow As Integer
            Dim myCol As Integer

            ' The position comes from Cursor.Position mapped to client coordinates, not from
            ' the event arguments. Row 0 is the header row and column 0 is the row-header
            ' column, so only real column headers sort.
            If (_valueGridControl.PointToRowCol(_valueGridControl.PointToClient(Cursor.Position), myRow, myCol, 0)) Then

                If (myRow = 0 AndAlso myCol > 0) Then
                    ' Sorting moves rows, so the selection is saved by name rather than by row
                    ' index and restored after the sort and resize.
                    Dim selectedNames As StringCollection = StoreSelections()
                    _valueGridWrapper.MultiColumnSort(False, myCol, System.ComponentModel.ListSortDirection.Ascending)
                    ' This stores the grid column index, which includes the row-header column.
                    ' TableColumnsToolsMenuItem_Click reads it back as a 1-based index into
                    ' ValueGridColumnListChecked.
                    _plotInstance.PlotSettings.SortedColumn = myCol
                    _valueGridWrapper.ResizeColumnsToFitContents(0, 0, _valueGridControl.RowCount, _valueGridControl.ColCount, True, False)
                    SetSelection(selectedNames)
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)  ' Me.ParentForm = PlotWindowS200 not MDIForm (Me = PlotWindow)
        End Try
    End Sub

#End Region 'value grid contextmenu and cellclick handlers

#Region " Value grid current cell moved handler"

    ' If the cursor changes from ctrl-selection to a single current cell
    Private Sub _valueGridControl_CurrentCellMoved(ByVal sender As Object, ByVal e As GridCurrentCellMovedEventArgs) Handles _valueGridControl.CurrentCellMoved

        Try

            ' Redraw is off while the cursors are rebuilt. Finally turns it back on, including
            ' after the early Exit Sub below.
            _bchart.AutoRedraw = False
            Dim pointItem As PlotPoint
            ' Deleting all cursors also removes the ranking and cut-off lines, so both are
            ' drawn again right away.
            BChart5.cCursorDeleteAll(_bchart.lChart)
            DrawRankingLines()
            DrawCutOFfLine()
            Dim cellNumber As Integer = _valueGridControl.CurrentCell.RowIndex
            ' Check if something is selected
            If cellNumber = -1 Then Exit Sub

            ' Loop through all the plotpoints until we find the one that has been selected
            For Each pointItem In _plotInstance.PlotPoints
                ' Column 1 of each row holds the tag that links the row to its plot point.
                If pointItem.Tag = _valueGridControl.Item(cellNumber, _TAG_COLUMN).Tag.ToString Then
                    ' The corresponding plotpoint has been found
                    Dim curveColor As Integer
                    If pointItem.Visible = 0 Then
                        curveColor = 255 ' red
                    Else
                        curveColor = 16711680 ' blue
                    End If

                    Dim cursorId As Integer
                    ' The 1216 style is the one also used for a single selected point in
                    ' _valueGridControl_SelectionChanged.
                    cursorId = BChart5.cCursorCreate(_bchart.lChart, 1216, curveColor)

                    BChart5.cCursorMove(_bchart.lChart, cursorId, pointItem.x, pointItem.y)
                    BChart5.cCursorShow(_bchart.lChart, cursorId, -1)

                End If
            Next

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        Finally
            _bchart.AutoRedraw = True
        End Try
    End Sub

#End Region 'Value grid current cell moved handler

#Region " Parameter grid"
    Private Sub _valueGridControl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _valueGridControl.MouseDown
        Dim row, column As Integer
        ' Check if the right button was pressed
        Dim currentRanges As New GridRangeInfoList
        Try
            If e.Button = MouseButtons.Right Then
                ' Find out which cell the right mouse button was pressed on
                _valueGridControl.PointToRowCol(New Point(e.X, e.Y), row, column)

                ' Check if the cell the user just right clicked on is selected. If not, than move there
                _valueGridControl.Selections.GetSelectedRanges(currentRanges, True)
                ' A right-click outside the current selection replaces the selection with the
                ' clicked cell. A right-click inside it keeps a multi-row selection for the
                ' menu.
                If Not currentRanges.AnyRangeIntersects(GridWrapper.CreateCellRange(row, column, row, column)) Then
                    _valueGridControl.Selections.Clear()
                    _valueGridControl.CurrentCell.MoveTo(row, column)
                End If

                ' This list is rebuilt on every right-click and read by
                ' _valueGridContextMenu_Opening to find the annotated curves.
                _selectedRowsTag.Clear()
                currentRanges = _valueGridControl.Selections.GetSelectedRows(False, True)
                For i As Integer = 0 To currentRanges.Count - 1
                    Dim range As GridRangeInfo = currentRanges(i)
                    For j As Integer = range.Top To range.Bottom
                        _selectedRowsTag.Add(_valueGridControl.Item(j, _TAG_COLUMN).Tag)
                    Next
                Next

                ' Show the menu only if any row is selected (Not on headerrow or any other row)
                If row <> 0 And row <> -1 Then
                    _valueGridWrapper.ShowContextMenu(sender, e)
                End If

            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _parameterGridControl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _parameterGridControl.MouseDown
        Dim row, column As Integer

        ' Check if the right button was pressed
        Dim currentRanges As New GridRangeInfoList
        Try
            If e.Button = MouseButtons.Right Then
                ' Find out which cell the right mouse button was pressed on
                _parameterGridControl.PointToRowCol(New Point(e.X, e.Y), row, column)

                ' Check if the cell the user just right clicked on is selected. If not, than move there
                _parameterGridControl.Selections.GetSelectedRanges(currentRanges, True)
                If Not currentRanges.AnyRangeIntersects(GridWrapper.CreateCellRange(row, column, row, column)) Then
                    _parameterGridControl.Selections.Clear()
                    _parameterGridControl.CurrentCell.MoveTo(row, column)
                End If

                _parameterGridWrapper.ShowContextMenu(sender, e)

            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _valueGridControl_SelectionChanged(ByVal sender As Object, ByVal e As GridSelectionChangedEventArgs) Handles _valueGridControl.SelectionChanged
        Try
            _bchart.AutoRedraw = False
            ' This is done several times because it is much faster this way...

            Dim grid As GridControl = _valueGridControl

            ' Remove cursors that were set
            BChart5.cCursorDeleteAll(_bchart.lChart)
            DrawRankingLines()
            DrawCutOFfLine()
            ' e.Range is used only to detect an empty change. The markers themselves come from
            ' the grid's full current row selection.
            If Not e.Range.IsEmpty Then
                ' Get the selected rows
                ' Find how many plotrows that are selected
                ' If there is only one, than draw a cross that is not a crosshair

                ' Loop through all the plotpoints until we find the one that has been selected
                ' Repeat for all the selected rows

                Dim pointItem As PlotPoint
                ' The count is the number of matched points. x, y, curveColor and cursorId keep the
                ' last match, for the single-point case below.
                Dim count As Integer = 0


                Dim x, y As Single
                Dim curveColor As Integer
                Dim cursorId As Integer
                Dim i, index1, index2 As Integer
                For Each rangeInfo As GridRangeInfo In grid.Selections.GetSelectedRows(False, True)

                    index1 = rangeInfo.Top
                    index2 = rangeInfo.Bottom
                    For i = index1 To index2
                        For Each pointItem In _plotInstance.PlotPoints

                            If pointItem.Tag = grid.Item(i, _TAG_COLUMN).Tag.ToString Then
                                ' The corresponding plotpoint has been found
                                count = count + 1
                                x = pointItem.X
                                y = pointItem.Y

                                If pointItem.Visible = 0 Then
                                    curveColor = 255 ' red
                                Else
                                    curveColor = 16711680 ' blue
                                End If

                                cursorId = BChart5.cCursorCreate(_bchart.lChart, 1024, curveColor)

                                BChart5.cCursorMove(_bchart.lChart, cursorId, x, y)
                                BChart5.cCursorShow(_bchart.lChart, cursorId, -1)

                            End If
                        Next
                    Next
                Next

                ' With exactly one matched point, its multi-selection marker is replaced by
                ' the 1216 single-point style used in _valueGridControl_CurrentCellMoved.
                If count = 1 Then
                    BChart5.cCursorDelete(_bchart.lChart, cursorId)
                    cursorId = BChart5.cCursorCreate(_bchart.lChart, 1216, curveColor)
                    BChart5.cCursorMove(_bchart.lChart, cursorId, x, y)
                    BChart5.cCursorShow(_bchart.lChart, cursorId, -1)
                End If

            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        Finally
            _bchart.AutoRedraw = True
        End Try

    End Sub

#End Region 'Parameter grid

#Region " Charthandler "

    Private Sub _bchart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _bchart.MouseUpEvent
        Try
            ' Released the left mouse button, so you are not dragging anything anymore
            If _currentMovingRankingLine IsNot Nothing OrElse _currentMovingCutOffLine IsNot Nothing Then

                ' Remove cursors that were set
                BChart5.cCursorDeleteAll(_bchart.lChart)

                ' The chart is rebuilt only when the dragged line drives the current coloring:
                ' a cut-off line while coloring by Residual Binding, or a ranking line while
                ' coloring by Ranking or Ranking value. These literals must match the display
                ' text that ColorBy_Click stores in ColorBy.
                Dim residualBindingChart As Boolean = (_currentMovingCutOffLine IsNot Nothing AndAlso _plotInstance.PlotSettings.ColorBy = "Residual Binding")
                Dim rankingChart As Boolean = (_currentMovingRankingLine IsNot Nothing AndAlso (_plotInstance.PlotSettings.ColorBy = "Ranking" OrElse _plotInstance.PlotSettings.ColorBy = "Ranking value"))

                If residualBindingChart OrElse rankingChart Then
                    _plotInstance.CreatePlotPoints()
                    UpdateChart()
                End If

                ' The value grid is refreshed after every drag, whatever the coloring, because
                ' moving a line can reclassify rows.
                UpdateValueGrid()

                ' Draw or redraw the ranking line only if something has actually been moved along the X-axis
                If _currentMovingRankingLine IsNot Nothing Then
                    ' The cursors were deleted above and UpdateChart may have run, so the
                    ' moved line must be drawn again here.
                    DrawRankingLines()
                End If

                ' Draw or redraw the cutoff line only if something has actually been moved along the Y-axis
                If _currentMovingCutOffLine IsNot Nothing Then
                    DrawCutOFfLine()
                End If

            End If

            ' Make sure you don't think that anything is being dragged
            Me._leftMouseButtonDown = False
            ' Make sure you don't think that you have anything
            Me._currentMovingRankingLine = Nothing
            Me._currentMovingCutOffLine = Nothing
            Me._bchart.AutoZoom = True

            ' The cursor is reset only if it is still the resize cursor. Any other cursor is
            ' left as it is.
            If Me.Cursor = Cursors.SizeNS Then
                Me.Cursor = Cursors.Default
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#End Region 'grid handlers

#End Region 'methods

End Class 'PlotWindow
