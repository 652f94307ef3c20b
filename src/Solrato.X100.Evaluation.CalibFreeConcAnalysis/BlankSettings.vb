' Presents a modal dialog in which the user picks which blank curves of a CalibrationFreeConc
' instance are included, with a grid of curves beside a chart of them. DoModal stores the
' instance, builds the form and grid, lets the instance fill the grid rows, selects every row and
' draws the chart before showing the dialog. Row selection decides which curves the chart
' displays, while the check column, the context menu and the space key change each curve's display
' state one row at a time. OK writes every row's check value back as the included state, and
' Cancel asks the instance to update its blank curve display. Each row keeps its curve index as
' text in the hidden index column and its ConcCurveItem in the Tag of the hidden column 0.
#Region "Option/Import directives"
Option Explicit On
Option Strict On

Imports Solrato.Windows.Forms
Imports Solrato.ExceptionManagement
Imports Solrato.X100
Imports Syncfusion.Windows.Forms.Grid

#End Region

Partial Friend Class BlankSettings

#Region "Static fields, variables and enumerations" '=======================================

    Friend Const BLANK_SETTING_COL_CURVE_TAG As Integer = 0
    Friend Const BLANK_SETTING_COL_INDEX As Integer = 1
    Friend Const BLANK_SETTING_COL_CHECK As Integer = 2
    Friend Const BLANK_SETTING_COL_FILE As Integer = 3
    Friend Const BLANK_SETTING_COL_CYCLE As Integer = 4
    Friend Const BLANK_SETTING_COL_CURVE As Integer = 5
    Friend Const BLANK_SETTING_COL_FLOW As Integer = 6
    Friend Const BLANK_SETTING_COL_TEMP As Integer = 7

    ''' <summary>
    ''' ColCount does not count header column 0, so 7 covers columns 1 through
    ''' BLANK_SETTING_COL_TEMP; column 0 is the hidden curve tag column.
    ''' </summary>
    Private Const NUMBER_OF_COLUMNS As Integer = 7
    Private Const _KEY_SEPARATOR As Char = ":"c

#End Region

#Region " Fields "

    Private _calibrationFreeConcInstance As CalibrationFreeConc

    Private _contextMenu As ContextMenu
    Private _includeMenuItem As MenuItem
    Private _excludeMenuItem As MenuItem
    Private _separatorMenuItem As MenuItem
    Private _gridWrapper As Solrato.X100.SharedModules.Grid.GridWrapper

    ''' <summary>
    ''' Space-key toggle: the first space press includes the selected rows, the next excludes them,
    ''' and so on, whatever the rows' current check values.
    ''' </summary>
    Private _include As Boolean = True

#End Region


#Region " Constructors/Destructors "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "public methods"

    ''' <summary>
    ''' The order matters: UpdateGrid needs the instance, SelectAll reads the rows UpdateGrid just
    ''' created, and UpdateChart runs last so the chart shows the curves SelectAll marked as
    ''' displayed.
    ''' </summary>
    Friend Function DoModal(ByVal owner As Form, ByVal calibrationFreeConcInstance As CalibrationFreeConc) As DialogResult

        _calibrationFreeConcInstance = calibrationFreeConcInstance
        InitForm(owner)
        UpdateGrid()
        SelectAll()
        UpdateChart()
        Return ShowDialog(owner)

    End Function

    ''' <summary>
    ''' Configures the grid between BeginUpdate and EndUpdate so it redraws once, then builds the
    ''' row context menu: include, exclude, a separator, then the wrapper's copy and paste items.
    ''' </summary>
    Friend Sub InitGrid()

        _gridWrapper = New X100.SharedModules.Grid.GridWrapper(_grid, Nothing)
        With _grid
            _gridWrapper.BeginUpdate()
            .BorderStyle = BorderStyle.FixedSingle
            .TableStyle.HorizontalAlignment = GridHorizontalAlignment.Right
            .Cols.Hidden(BLANK_SETTING_COL_CURVE_TAG) = True
            .Model.Properties.BackgroundColor = Color.White
            .HorizontalThumbTrack = True
            .VerticalThumbTrack = True

            ' this property is to set on spinning the mouse in the grid
            .ActivateCurrentCellBehavior = GridCellActivateAction.None

            ' this property allows selection of cells and whole tables
            .AllowSelection = GridSelectionFlags.Table Or GridSelectionFlags.Cell _
                 Or GridSelectionFlags.Multiple Or GridSelectionFlags.Alt

            ' With this property the highlightning of whole rows or columns when clicking
            ' on the corresponding label button or on a table cell is allowed
            .ListBoxSelectionMode = SelectionMode.MultiExtended

            ' move the selector on mouse click
            .SelectCellsMouseButtonsMask = MouseButtons.Left

            ' except OleDropTarget
            .ControllerOptions = .ControllerOptions And (Not Syncfusion.Windows.Forms.Grid.GridControllerOptions.OleDropTarget)
            .WantTabKey = True
            .CommandStack.Enabled = False

            ' Show the current cell border only while the grid is the active control
            .ShowCurrentCellBorderBehavior = GridShowCurrentCellBorder.WhenGridActive

            '  9379
            'when hiding columns are at the left, the scrollbar it is not well initialised => 
            'we loose the column on the left and want to start the horizontal scrollbar from the beginning left
            _gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
            _gridWrapper.EndUpdate(False)
        End With

        ' build up context menu for selected row
        _contextMenu = New ContextMenu()
        ' Both items share one handler, which tells them apart by their Text, so the two resource
        ' strings must differ.
        _includeMenuItem = New MenuItem(My.Resources.MENU_INCLUDE_CURVES, New EventHandler(AddressOf _contextMenu_IncludeExcludeCurves_Click))
        _excludeMenuItem = New MenuItem(My.Resources.MENU_EXCLUDE_CURVES, New EventHandler(AddressOf _contextMenu_IncludeExcludeCurves_Click))
        _separatorMenuItem = New MenuItem("-")
        _contextMenu.MenuItems.Add(_includeMenuItem)
        _contextMenu.MenuItems.Add(_excludeMenuItem)
        _contextMenu.MenuItems.Add(_separatorMenuItem)

        ' Copying carries both text and styles; pasting is refused separately in
        ' Grid_ClipboardCanPaste.
        _grid.Model.CutPaste.ClipboardFlags = _grid.Model.CutPaste.ClipboardFlags Or GridDragDropFlags.Text Or GridDragDropFlags.Styles
        _gridWrapper.AddCopyPasteMenu(_contextMenu, True, False, False, False, True)

    End Sub

    ''' <summary>
    ''' Starts at row 1 because row 0 is the header row, and marks every curve as displayed so the
    ''' first chart shows them all.
    ''' </summary>
    Friend Sub SelectAll()

        ' select all rows
        _grid.Selections.SelectRange(GridRangeInfo.Rows(1, _grid.RowCount), True)

        ' update calibrationFreeConc isinstance
        Dim curveIndex As Integer

        For rowIndex As Integer = 1 To _grid.RowCount
            ' CInt fails on a row whose index text is not numeric; with no rows the loop body
            ' never runs.
            curveIndex = CInt(_grid(rowIndex, BLANK_SETTING_COL_INDEX).Text)
            _calibrationFreeConcInstance.SetBlankCurveDisplayState(curveIndex, True)
        Next

    End Sub

    ''' <summary>
    ''' Writes the header row and column widths. The index column gets width 0 and is hidden, so it
    ''' only carries data for the handlers.
    ''' </summary>
    Friend Sub DisplayHeader()

        Dim grid As GridControl = _grid

        grid.RowStyles.Item(0).AutoSize = True
        grid.ColCount = NUMBER_OF_COLUMNS
        grid(0, BLANK_SETTING_COL_INDEX).Text = "Index"
        grid.ColWidths.Item(BLANK_SETTING_COL_INDEX) = 0
        grid.HideCols(BLANK_SETTING_COL_INDEX) = True
        grid(0, BLANK_SETTING_COL_CHECK).Text = My.Resources.HEADER_COL_CHECK
        grid.ColWidths.Item(BLANK_SETTING_COL_CHECK) = 50
        grid.ColStyles.Item(BLANK_SETTING_COL_CHECK).HorizontalAlignment = GridHorizontalAlignment.Center
        grid(0, BLANK_SETTING_COL_FILE).Text = My.Resources.HEADER_COL_FILE
        grid.ColWidths.Item(BLANK_SETTING_COL_FILE) = 50
        grid.ColStyles.Item(BLANK_SETTING_COL_FILE).HorizontalAlignment = GridHorizontalAlignment.Center
        grid(0, BLANK_SETTING_COL_CYCLE).Text = My.Resources.HEADER_COL_CYCLE
        grid.ColWidths.Item(BLANK_SETTING_COL_CYCLE) = 50
        grid.ColStyles.Item(BLANK_SETTING_COL_CYCLE).HorizontalAlignment = GridHorizontalAlignment.Center
        grid(0, BLANK_SETTING_COL_FLOW).Text = My.Resources.HEADER_COL_FLOW & " (" & CalibrationFreeConcSettings.FlowUnit & ")"
        grid.ColWidths.Item(BLANK_SETTING_COL_FLOW) = 90
        grid.ColStyles(BLANK_SETTING_COL_FLOW).HorizontalAlignment = GridHorizontalAlignment.Center
        grid(0, BLANK_SETTING_COL_CURVE).Text = My.Resources.HEADER_COL_CURVE
        grid.ColWidths.Item(BLANK_SETTING_COL_CURVE) = 80
        grid.ColStyles(BLANK_SETTING_COL_CURVE).HorizontalAlignment = GridHorizontalAlignment.Center
        grid(0, BLANK_SETTING_COL_TEMP).Text = My.Resources.HEADER_COL_TEMP & " (" & CalibrationFreeConcSettings.TemperatureUnit & ")"
        grid.ColWidths.Item(BLANK_SETTING_COL_TEMP) = 80
        grid.ColStyles(BLANK_SETTING_COL_TEMP).HorizontalAlignment = GridHorizontalAlignment.Center

        ' The file column is shown only when the settings report more than one result file.
        If Not CalibrationFreeConcSettings.MoreThanOneResultFile Then
            grid.HideCols(BLANK_SETTING_COL_FILE) = True
        End If
        ' Only releases the local alias; _grid itself is untouched.
        grid = Nothing

    End Sub

    ''' <summary>
    ''' Passes the caller's list by reference straight to the instance, which fills or replaces it.
    ''' </summary>
    Friend Sub GetExludedBlankCycles(ByRef blankCurveList As List(Of ConcCurveItem))

        _calibrationFreeConcInstance.GetExludedBlankCycles(blankCurveList)

    End Sub

#End Region

#Region " private methods "

    ''' <summary>
    ''' Needs a non-null owner because its icon is copied. The chart is set up with resource axis
    ''' titles and units, and no legend.
    ''' </summary>
    Private Sub InitForm(ByVal owner As Form)

        StartPosition = FormStartPosition.CenterParent
        Text = My.Resources.WINDOW_TITLE & " - " & My.Resources.MENU_TEXT_INCLUDED_BLANK_CYCLES
        Icon = owner.Icon
        InitGrid()
        _chart.Init(My.Resources.CHART_X_AXIS_HEADER, My.Resources.CHART_X_AXIS_UNIT, My.Resources.CHART_Y_AXIS_HEADER, My.Resources.CHART_Y_AXIS_UNIT, False, False)
        _chart.DisplayLegend(False)
        _chart.YAxisMargin = True

    End Sub

    ''' <summary>
    ''' Clears the chart and lets the instance redraw the blank curves whose display state is set,
    ''' inside BeginUpdate and EndUpdate so the chart repaints once.
    ''' </summary>
    Private Sub UpdateChart()

        _chart.BeginUpdate()
        _chart.Clear()

        _calibrationFreeConcInstance.DisplayBlankInChart(_chart)

        _chart.EndUpdate()

    End Sub

    ''' <summary>
    ''' The cleared range starts at 0,0, so header texts are wiped too; DisplayHeader must run again
    ''' afterwards, as UpdateGrid does.
    ''' </summary>
    Friend Sub Clear()

        If _grid.RowCount > 0 Then
            _grid.ClearCells(GridRangeInfo.Cells(0, 0, _grid.RowCount, _grid.ColCount), True)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the whole grid: wipe cells, write the header, let the instance add one row per
    ''' blank curve, then scroll to the first row and fit row heights.
    ''' </summary>
    Private Sub UpdateGrid()

        With _grid
            .BeginUpdate()
            Clear()
            DisplayHeader()

            _calibrationFreeConcInstance.DisplayBlankInGrid(_grid)

            .ScrollCellInView(1, BLANK_SETTING_COL_INDEX)
            .Model.RowHeights.ResizeToFit(GridRangeInfo.Table)
            .EndUpdate()
            .Refresh()
        End With

    End Sub

#End Region

#Region " context menu for rows "

    ''' <summary>
    ''' Right-click handler. A click inside the current selection offers include and exclude for
    ''' those rows; a click outside it clears the selection and offers only the copy and paste
    ''' items.
    ''' </summary>
    Private Sub _grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _grid.MouseDown
        Dim rowIndex As Integer, colIndex As Integer
        Dim selectionRangeList As New GridRangeInfoList
        Try

            If e.Button <> MouseButtons.Right Then
                Return
            End If
            _grid.PointToRowCol(New System.Drawing.Point(e.X, e.Y), rowIndex, colIndex)
            ' Row 0 is the header row.
            If rowIndex = 0 Then
                ' click er in title area, skip it
                Return
            End If

            _grid.Selections.GetSelectedRanges(selectionRangeList, False)
            _includeMenuItem.Visible = True
            _excludeMenuItem.Visible = True
            _separatorMenuItem.Visible = True
            ' if the already selected cells do not intersect with the current cells, then choose the new cells (by move current cell)
            If Not selectionRangeList.AnyRangeIntersects(SharedModules.Grid.GridWrapper.CreateCellRange(rowIndex, colIndex, rowIndex, colIndex)) Then
                ' clear all selected ranges and select the clicked cell
                _gridWrapper.ClearSelections()
                ' Moves the current cell to the hidden tag column of the clicked row, not to the
                ' clicked column.
                _grid.CurrentCell.MoveTo(rowIndex, BLANK_SETTING_COL_CURVE_TAG)
                _includeMenuItem.Visible = False
                _excludeMenuItem.Visible = False
                _separatorMenuItem.Visible = False
            End If
            _contextMenu.Show(_grid, New System.Drawing.Point(e.X, e.Y))

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    'user pressed <space> when cell is currently checked then toggle 
    Private Sub _grid_CurrentCellKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _grid.CurrentCellKeyPress
        Try
            ' Marks every character typed into the current cell as handled, so typing never edits
            ' grid cells.
            e.Handled = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _grid.CurrentCellKeyDown
        Try

            ' Space acts through PerformClick, so it goes through the same path as the context
            ' menu and works on all selected rows.
            If e.KeyCode = Keys.Space Then
                If _include Then
                    _includeMenuItem.PerformClick()
                Else
                    _excludeMenuItem.PerformClick()
                End If
                _include = Not _include
            End If

            ' Comparison binds tighter than And in VB, so this reads as Control and (KeyCode = A);
            ' it selects all data rows, leaving out the header.
            If e.Control And e.KeyCode = Keys.A Then
                _grid.Selections.SelectRange(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Rows(1, _grid.RowCount), True)
            End If

            ' Every key except Up, Down and Return is suppressed, so only those three still move
            ' or act in the grid.
            If e.KeyCode <> Keys.Up And e.KeyCode <> Keys.Down And e.KeyCode <> Keys.Return Then
                e.SuppressKeyPress = True ' prevent any beep sound
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub _grid_SelectionChanging(ByVal sender As Object, ByVal e As GridSelectionChangingEventArgs) Handles _grid.SelectionChanging
        Try
            ' if the selection starts in the header row and does not come from a mouse down or up then prevent it
            If e.Reason <> GridSelectionReason.MouseUp AndAlso e.Reason <> GridSelectionReason.MouseDown AndAlso e.ClickRange.Top = 0 Then
                e.Cancel = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the chart follow the row selection. It gathers the ConcCurveItem tags of the selected
    ''' rows, hides every row's curve, shows the selected ones, then redraws. For example, with rows
    ''' 2 and 3 of 5 selected, the curves in rows 1, 4 and 5 are hidden and rows 2 and 3 are shown.
    ''' </summary>
    Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As GridSelectionChangedEventArgs) Handles _grid.SelectionChanged
        Try
            If _grid.RowCount <= 0 Then Return
            If e.Range.IsEmpty Then Return

            Dim selectedRow As Integer, to_row As Integer
            Dim selectedCurveItems As New ArrayList

            For Each rangeInfo As GridRangeInfo In _grid.Selections.GetSelectedRows(True, False)
                For selectedRow = rangeInfo.Top To rangeInfo.Bottom
                    ' Row 0 is the header and has no curve tag.
                    If selectedRow > 0 Then
                        selectedCurveItems.Add(_grid(selectedRow, BLANK_SETTING_COL_CURVE_TAG).Tag)
                    End If
                Next
            Next

            ' An empty selection leaves the display states as they are, instead of hiding all
            ' curves.
            If selectedCurveItems.Count > 0 Then
                Dim curveItem As ConcCurveItem
                ' set all curve ''doNotDisplay
                to_row = _grid.RowCount
                For selectedRow = 1 To to_row
                    curveItem = DirectCast(_grid(selectedRow, BLANK_SETTING_COL_CURVE_TAG).Tag, ConcCurveItem)
                    _calibrationFreeConcInstance.SetBlankCurveDisplayState(curveItem.Index, False)
                Next

                ' set For selected curve(s) ''doNotDisplay
                For Each curveItem In selectedCurveItems
                    _calibrationFreeConcInstance.SetBlankCurveDisplayState(curveItem.Index, True)
                Next
                UpdateChart()
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' When the current cell is in the check column, passes that row's check value to the instance
    ''' as the curve's display state and redraws the chart.
    ''' </summary>
    Private Sub _grid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _grid.CurrentCellChanged
        Try
            Dim currentCell As GridCurrentCell = _grid.CurrentCell

            If currentCell.ColIndex = BLANK_SETTING_COL_CHECK Then
                Dim curveIndex As Integer = CInt(_grid(currentCell.RowIndex, BLANK_SETTING_COL_INDEX).Text)
                ' CBool fails if the check cell holds a value that cannot convert to Boolean.
                Dim doDisplay As Boolean = CBool(_grid(currentCell.RowIndex, currentCell.ColIndex).CellValue)

                _calibrationFreeConcInstance.BlankCurveDisplayChanged(curveIndex, doDisplay)
                UpdateChart()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' whenever a cell is drawn, check if this is the currently selected cell. if so, then render it by
    ''' using alpha blending. This is done to render the current and possible selected cell possesses
    ''' the same background color.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _grid_CellDrawn(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellEventArgs) Handles _grid.CellDrawn
        Dim currentCell As GridCurrentCell = _grid.CurrentCell
        Dim cellBrush As System.Drawing.SolidBrush

        Try

            If e.ColIndex = currentCell.ColIndex AndAlso e.RowIndex = currentCell.RowIndex Then

                cellBrush = New System.Drawing.SolidBrush(_grid.AlphaBlendSelectionColor)
                ' Finally disposes the brush even when FillRectangle throws.
                Try
                    e.Graphics.FillRectangle(cellBrush, e.Bounds)
                Finally
                    cellBrush.Dispose()
                End Try

            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Refuses every paste: the event is marked handled with a False result, so the grid can only
    ''' be copied from.
    ''' </summary>
    Private Sub Grid_ClipboardCanPaste(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCutPasteEventArgs) Handles _grid.ClipboardCanPaste
        Try
            e.Handled = True
            e.Result = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared handler for both menu items. The menu text chooses include or exclude, and a text
    ''' matching neither leaves doInclude at its default of False.
    ''' </summary>
    Private Sub _contextMenu_IncludeExcludeCurves_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim menuItemTest As String
        Dim doInclude As Boolean
        Dim selectedCurves As ArrayList
        Dim curveIndex As Integer

        Try
            menuItemTest = CType(sender, MenuItem).Text
            If menuItemTest = My.Resources.MENU_INCLUDE_CURVES Then
                doInclude = True
            ElseIf menuItemTest = My.Resources.MENU_EXCLUDE_CURVES Then
                doInclude = False
            End If

            selectedCurves = New ArrayList
            For Each rangeInfo As GridRangeInfo In _grid.Selections.GetSelectedRows(True, False)
                ' Max with 1 skips the header row when a selected range starts at row 0.
                For i As Integer = System.Math.Max(rangeInfo.Top, 1) To rangeInfo.Bottom
                    curveIndex = CInt(_grid(i, BLANK_SETTING_COL_INDEX).Text)
                    ' Packs the curve index and grid row as "index|row", so the next method can
                    ' update both the instance and the check cell.
                    selectedCurves.Add(CStr(curveIndex) & "|" & CStr(i))
                Next
            Next

            MultipleBlankCurvesIncludeStateChanged(selectedCurves, doInclude)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub MultipleBlankCurvesIncludeStateChanged(ByVal selectedCurves As ArrayList, ByVal includeState As Boolean)
        Dim curveIndex As Integer
        Dim rowIndex As Integer
        For Each curveIndexAndRowIndex As String In selectedCurves
            ' VB's And does not short-circuit, so both TryParse calls always run; the entry is
            ' skipped unless both parts parse.
            If Integer.TryParse(curveIndexAndRowIndex.Split("|"c)(0), curveIndex) And Integer.TryParse(curveIndexAndRowIndex.Split("|"c)(1), rowIndex) Then
                _grid(rowIndex, BLANK_SETTING_COL_CHECK).CellValue = includeState
                _calibrationFreeConcInstance.BlankCurveDisplayChanged(curveIndex, includeState)
            End If
        Next
        ' The chart is redrawn once after all rows are updated, not once per row.
        UpdateChart()
    End Sub

    ''' <summary>
    ''' Commits the dialog: for each row, the check value becomes both the curve's included state
    ''' and its display state in the instance.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            Dim curveIndex As Integer
            Dim doDisplay As Boolean

            For rowIndex As Integer = 1 To _grid.RowCount
                curveIndex = CInt(_grid(rowIndex, BLANK_SETTING_COL_INDEX).Text)
                doDisplay = CBool(_grid(rowIndex, BLANK_SETTING_COL_CHECK).CellValue)
                _calibrationFreeConcInstance.SetBlankCurveIncludedState(curveIndex, doDisplay)
                _calibrationFreeConcInstance.BlankCurveDisplayChanged(curveIndex, doDisplay)
            Next

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            ' The instance updates its blank curve display before the dialog closes; setting
            ' DialogResult closes the modal form.
            _calibrationFreeConcInstance.UpdateBlankCurvesDisplay()
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Opens the help topic for included blanks with this dialog as the parent.
            CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.IncludedBlanks, True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

End Class
