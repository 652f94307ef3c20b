' Drives a modal settings dialog for a solvent correction. A grid lists the correction curves and
' a chart plots the rows selected in it. DoModal builds the form, fills and selects the grid,
' draws once and then shows the dialog. After that, grid selection, sorting, the include check
' column, chart right-click menus and the extrapolation button change the SolventCorrection object
' and redraw through UpdateForm or UpdateChart. The mouse-up handler records the clicked curve and
' point in shared fields, and the custom-menu handler reads them afterwards, so the two must run
' in that order.
Option Explicit On 

Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Drawing

Imports Solrato.UserInterface
Imports Solrato.Platform.UserInterface
Imports Solrato.Windows.Forms
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.X100.Evaluation.Shared

''' <summary>
''' Holds no curve data of its own: every include, exclude and range change goes to the
''' SolventCorrection passed to DoModal, and the grid and chart are redrawn from it.
''' </summary>
Friend Class SolventCorrectionDialog
    Inherits CloseableBaseForm
    Private _solventCorrection As SolventCorrection
    Private _gridWrapper As GridWrapper
    ''' <summary>
    ''' Curve index (the value stored in chart point tags and in _chartCurveMapping) of the last
    ''' right-click, set in the mouse-up handler and used by the custom-menu handler.
    ''' </summary>
    Private _curveClicked As Integer
    ''' <summary>
    ''' Point index (the ItemData of the chart point) of the last right-click on a point; it keeps
    ''' its old value when the click hit only a curve.
    ''' </summary>
    Private _pointClicked As Integer
    ''' <summary>
    ''' Both mappings start empty in InitForm and are passed to UpdateChart; the mouse handlers read
    ''' them to turn a chart curve number or cursor number into a curve index or a tooltip text.
    ''' </summary>
    Private _chartCurveMapping As Hashtable
    Private _chartCursorMapping As Hashtable
    Private _toolTip As ToolTip
    ''' <summary>
    ''' True from a left mouse-down until the next mouse-up; while set, the move handler skips
    ''' tooltips so dragging on the chart shows none.
    ''' </summary>
    Private _leftMouseButtonDown As Boolean
    ''' <summary>
    ''' Raised while DoModal sets up the grid and check box, so that SelectionChanged and
    ''' CheckedChanged do not redraw the chart before the single UpdateForm call.
    ''' </summary>
    Private _ignoreEvents As Boolean

#Region "Public Methods and Properties"
    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ' Windows keeps a dialog centred on a narrower owner on the screen; Mono puts its left part (the Included column) off the screen.
    Private Sub SolventCorrectionDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Each edge is clamped to the screen's working area, e.g. Left = -120 with a working area
        ' starting at 0 moves the dialog to Left = 0, while a dialog already on screen keeps its
        ' position.
        Location = New Point(System.Math.Max(Left, Screen.FromControl(Me).WorkingArea.Left), System.Math.Max(Top, Screen.FromControl(Me).WorkingArea.Top))
    End Sub

    ''' <summary>
    ''' The order matters: InitForm creates the grid wrapper that FillGrid needs, all data rows are
    ''' then selected so every curve is plotted, and the check box is set while events are ignored
    ''' so the chart is drawn only once, by UpdateForm.
    ''' </summary>
    Friend Overloads Function DoModal(ByVal parent As Form, ByVal solventCorrectionInstance As SolventCorrection) As DialogResult
        _solventCorrection = solventCorrectionInstance
        _ignoreEvents = True
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Icon = solventCorrectionInstance.Icon

        InitForm()
        _solventCorrection.FillGrid(_gridWrapper)
        ' Rows start at 1 because row 0 is the header row.
        _grid.Selections.SelectRange(GridRangeInfo.Rows(1, _grid.RowCount), True)
        _reportPointRangeCheckBox.Checked = True
        UpdateForm()
        _ignoreEvents = False

        SolventCorrection.ShowHelpTopic(Me, HelpTopic.Settings, False) 'Enable F1 key for general help

        Return ShowDialog(parent)
    End Function

#End Region
#Region "Private Methods'n'Properties"
    ''' <summary>
    ''' Called once per DoModal, before the grid is filled.
    ''' </summary>
    Private Sub InitForm()
        Me.Text = "Solvent Correction"

        _solventCorrection.InitChart(_chart, WindowMode.Settings)

        _gridWrapper = New GridWrapper(_grid, Nothing)
        _solventCorrection.InitGrid(_gridWrapper, WindowMode.Settings)

        _chartCurveMapping = New Hashtable
        _chartCursorMapping = New Hashtable

        ' In published mode the extrapolation range cannot be changed from this dialog.
        _extrapolateButton.Enabled = Not _solventCorrection.PublishedMode

        _toolTip = New ToolTip
        ' Tooltip delays are in milliseconds: shown after 1 s, kept for 5 s, reshown after 0.5 s
        ' when moving to another item.
        _toolTip.AutoPopDelay = 5000
        _toolTip.InitialDelay = 1000
        _toolTip.ReshowDelay = 500
        _leftMouseButtonDown = False
    End Sub

    ''' <summary>
    ''' Redraws the grid and then the chart from the current SolventCorrection state, and refreshes
    ''' the extrapolation label; every handler that changes curve state calls this afterwards.
    ''' </summary>
    Private Sub UpdateForm()
        _solventCorrection.UpdateGrid(_gridWrapper)
        _solventCorrection.UpdateChart(_chart, GetSelectedCurvesFromGrid, _
                                      _reportPointRangeCheckBox.Checked, _chartCurveMapping, _chartCursorMapping, _zoomLockCheckBox.Checked)
        ' A range of 0 or less reads as "None"; for example 5 shows as "5 (RU)".
        If SolventCorrection.ExtrapolationRange > 0 Then
            _extrapolationLabel.Text = SolventCorrection.ExtrapolationRange & " (RU)"
        Else
            _extrapolationLabel.Text = "None"
        End If
    End Sub

    ''' <summary>
    ''' Collects the Tag of the curve column for each selected row. A selected range with Top 0 and
    ''' Bottom 3 yields the tags of rows 1 to 3, because the header row is skipped.
    ''' </summary>
    Private Function GetSelectedCurvesFromGrid() As ArrayList
        Dim curves As New ArrayList
        For Each rangeInfo As GridRangeInfo In _grid.Selections.GetSelectedRows(True, False)
            For rowIndex As Integer = rangeInfo.Top To rangeInfo.Bottom
                If rowIndex > 0 Then      'top row is the "click to select all" row
                    curves.Add(_grid(rowIndex, COL_CURVE_TAG).Tag)
                End If
            Next
        Next
        Return curves
    End Function

#Region "Chart events"
    ''' <summary>
    ''' Only the left button sets the drag flag; any other button clears it.
    ''' </summary>
    Private Sub _chart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _chart.MouseDownEvent
        Try
            If e.button = BchartLib.Buttons.LeftButton Then
                _leftMouseButtonDown = True
            Else
                _leftMouseButtonDown = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the tooltip by what lies under the mouse, in this order: a data point, then a curve,
    ''' then a cursor tip, and otherwise an empty tooltip.
    ''' </summary>
    Private Sub _chart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _chart.MouseMoveEvent
        Dim point As BchartLib.IbcPointItem = Nothing
        Dim cursor, curveIndex As Integer
        Dim chartCurveIndex, pointIndex As Integer
        Dim solventCorrectionCurve As SolventCorrectionCurveItem
        Try
            'suppress for drag
            If _leftMouseButtonDown Then Exit Sub

            ' cPt2Point leaves point as Nothing when no data point is under the mouse.
            BChart5.cPt2Point(_chart.LChart, e.x, e.y, point)
            ' The last position is kept across calls, so the tooltip text is only set again when
            ' the mouse has actually moved to a new position.
            Static x As Integer = Integer.MinValue
            Static y As Integer = Integer.MinValue
            If Not point Is Nothing Then    'over a point in the curve
                ' A point carries its point index in ItemData and its curve index as text in Tag.
                pointIndex = point.ItemData
                curveIndex = Integer.Parse(point.Tag)

                solventCorrectionCurve = _solventCorrection.GetSolventCorrectionCurve(curveIndex)
                If Not (x = e.x AndAlso y = e.y) Then
                    _toolTip.SetToolTip(_chart, solventCorrectionCurve.PointToolTip(pointIndex))
                    x = e.x
                    y = e.y
                End If
            Else
                ' A result above 0 is the chart's own curve number, which is translated through
                ' _chartCurveMapping into the index GetSolventCorrectionCurve expects.
                chartCurveIndex = BChart5.cPt2Crv(_chart.LChart, e.x, e.y, 0)
                If chartCurveIndex > 0 Then
                    curveIndex = CInt(_chartCurveMapping(chartCurveIndex))
                    solventCorrectionCurve = _solventCorrection.GetSolventCorrectionCurve(curveIndex)
                    If Not (x = e.x AndAlso y = e.y) Then
                        _toolTip.SetToolTip(_chart, solventCorrectionCurve.ToolTip)
                        x = e.x
                        y = e.y
                    End If
                Else
                    'over cursor tip?
                    cursor = BChart5.cPt2Cursor(_chart.LChart, e.x, e.y)
                    If cursor > 0 Then
                        Dim cursorCurveName As String = CStr(_chartCursorMapping(cursor))
                        If Not (x = e.x AndAlso y = e.y) Then
                            _toolTip.SetToolTip(_chart, CStr(_chartCursorMapping(cursor)))
                            x = e.x
                            y = e.y
                        End If
                    Else
                        If Not (x = e.x AndAlso y = e.y) Then
                            _toolTip.SetToolTip(_chart, "")
                            x = e.x
                            y = e.y
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles only right-button releases. It records what was clicked for the custom-menu handler
    ''' and sets which menu items are visible: point and curve items on a point, curve items only on
    ''' a curve, and none elsewhere.
    ''' </summary>
    Private Sub _chart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _chart.MouseUpEvent
        Dim isAtPoint, isOverCurve, isPointIncluded, isCurveIncluded As Boolean
        Dim chartCurveIndex, pointIndex As Integer
        Dim ispAtPoint As BchartLib.IbcPointItem = Nothing
        Try
            'suppress for drag
            _leftMouseButtonDown = False

            ' The drag flag is cleared above for every button, so a left drag ends here even
            ' though nothing else is done for it.
            If e.button <> BchartLib.Buttons.RightButton Then Exit Sub

            'First check for custom menu on point (when right-clicking on point only the point enabled items show)
            BChart5.cPt2Point(_chart.LChart, e.x, e.y, ispAtPoint)
            If Not ispAtPoint Is Nothing Then
                isAtPoint = True
                _pointClicked = ispAtPoint.ItemData
                _curveClicked = CInt(ispAtPoint.Tag)
                isOverCurve = True
                Dim solventCorrectionCurve As SolventCorrectionCurveItem = _solventCorrection.GetSolventCorrectionCurve(_curveClicked)
                isCurveIncluded = solventCorrectionCurve.Included
                isPointIncluded = solventCorrectionCurve.IsPointIncluded(_pointClicked)
            Else
                'Now check for custom curve menu (if right-clicking on curve, only the curve enabled items show)
                chartCurveIndex = BChart5.cPt2Crv(_chart.LChart, e.x, e.y, 0)
                If chartCurveIndex > 0 Then
                    _curveClicked = CInt(_chartCurveMapping(chartCurveIndex))
                    isOverCurve = True
                    isCurveIncluded = _solventCorrection.GetSolventCorrectionCurve(_curveClicked).Included
                End If
            End If

            'Enable/disable menu items
            With _chart
                If isAtPoint Then
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuIncludeCurve) = isCurveIncluded
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuExcludeCurve) = Not isCurveIncluded
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuIncludePoint) = isPointIncluded
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuExcludePoint) = Not isPointIncluded
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuReadXY) = True
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuSensorgramsVisible) = True
                ElseIf isOverCurve Then
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuIncludeCurve) = isCurveIncluded
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuExcludeCurve) = Not isCurveIncluded
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuIncludePoint) = False
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuExcludePoint) = False
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuReadXY) = True
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuSensorgramsVisible) = True
                Else
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuIncludeCurve) = False
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuExcludeCurve) = False
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuIncludePoint) = False
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuExcludePoint) = False
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuReadXY) = False
                    .CustomMenuVisible(BchartLib.CustomMenuIds.cMenuSensorgramsVisible) = False
                End If
            End With
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' For the include and exclude ids, the id that the mouse-up handler shows for an included
    ''' curve or point excludes it here, and the other id includes it. Failed exclusions and
    ''' unhandled ids, among them ReadXY, return without refreshing the form.
    ''' </summary>
    Private Sub _chart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _chart.CustomMenu
        Dim reason As String = ""   'can be populated with diag Message
        Dim solventCorrectionCurve As SolventCorrectionCurveItem
        Try
            Select Case e.nID
                Case BchartLib.CustomMenuIds.cMenuIncludeCurve
                    solventCorrectionCurve = _solventCorrection.GetSolventCorrectionCurve(_curveClicked)
                    ' TryExclude returns False when the curve may not be excluded, and the curve
                    ' is then left as it was.
                    If Not solventCorrectionCurve.TryExclude() Then
                        Dim message As String = "At least one solvent correction curve must be included for <VAR>."
                        Util.EvalMessageBox(message.Replace("<VAR>", solventCorrectionCurve.CurveName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Case BchartLib.CustomMenuIds.cMenuExcludeCurve
                    solventCorrectionCurve = _solventCorrection.GetSolventCorrectionCurve(_curveClicked)
                    solventCorrectionCurve.Include()
                Case BchartLib.CustomMenuIds.cMenuIncludePoint
                    solventCorrectionCurve = _solventCorrection.GetSolventCorrectionCurve(_curveClicked)
                    ' On failure TryExcludePoint fills reason with the message shown to the user.
                    If Not solventCorrectionCurve.TryExcludePoint(_pointClicked, reason) Then
                        Util.EvalMessageBox(reason, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Case BchartLib.CustomMenuIds.cMenuExcludePoint
                    solventCorrectionCurve = _solventCorrection.GetSolventCorrectionCurve(_curveClicked)
                    solventCorrectionCurve.IncludePoint(_pointClicked)
                Case BchartLib.CustomMenuIds.cMenuSensorgramsVisible
                    solventCorrectionCurve = _solventCorrection.GetSolventCorrectionCurve(_curveClicked)
                    _solventCorrection.ShowSensorgram(Me, solventCorrectionCurve)
                Case Else
                    Exit Sub
            End Select
            ' Runs after every successful menu action, including after the sensorgram view
            ' returns.
            UpdateForm()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub
#End Region
#Region "Grid events"
    ''' <summary>
    ''' Only the chart is redrawn here, because selecting rows changes which curves are plotted and
    ''' not the curve data shown in the grid.
    ''' </summary>
    Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As GridSelectionChangedEventArgs) Handles _grid.SelectionChanged
        If _ignoreEvents Then Exit Sub
        Try
            If e.Range.IsEmpty Then Exit Sub
            _solventCorrection.UpdateChart(_chart, GetSelectedCurvesFromGrid, _
                                      _reportPointRangeCheckBox.Checked, _chartCurveMapping, _chartCursorMapping, _zoomLockCheckBox.Checked)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A click on the header row sorts by the clicked column. Selection is stored per row in the
    ''' sort-tag column before the sort and read back after it, because sorting reorders the rows
    ''' and the flag travels with its row.
    ''' </summary>
    Private Sub _grid_CellClick(ByVal sender As Object, ByVal e As GridCellClickEventArgs) Handles _grid.CellClick

        ' Handle header cell clicked case: select/unselect all rows
        ' and column header sorting
        If e.RowIndex = 0 Then ' allow column header sort

            Try
                _gridWrapper.BeginUpdate()
                ' Change events stay suspended while the selection is cleared and rebuilt, so the
                ' selection handler does not redraw the chart for each intermediate state.
                _grid.Model.SuspendChangeEvents()

                ' Save selected row data 
                Dim row As Integer
                For row = 1 To _grid.RowCount
                    ' Every flag is reset first so that rows no longer selected are not reselected
                    ' from an earlier sort.
                    _grid(row, COL_SORT_TAG).Tag = False
                Next
                For Each rangeInfo As GridRangeInfo In _grid.Selections.GetSelectedRows(True, False)
                    For rowSelected As Integer = rangeInfo.Top To rangeInfo.Bottom
                        _grid(rowSelected, COL_SORT_TAG).Tag = True
                    Next
                Next
                ' Selection is cleared before sorting; otherwise it would stay on the old row
                ' numbers and cover different curves once the rows are reordered.
                _grid.Selections.Clear()

                '  Sorting
                _gridWrapper.MultiColumnSort(False, e.ColIndex, System.ComponentModel.ListSortDirection.Ascending)

                ' Restore row selection
                For row = 1 To _grid.RowCount
                    If CBool(_grid(row, COL_SORT_TAG).Tag) Then
                        _grid.Selections.SelectRange(GridRangeInfo.Rows(row, row), True)
                    End If
                Next


                _grid.Model.ResumeChangeEvents()
                _gridWrapper.EndUpdate(True)
            Catch ex As Exception
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
                Exit Sub
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Treats a move of the current cell as a possible toggle of the check column. The row's curve
    ''' is included when the check cell holds GRID_CHECKED and otherwise is excluded if TryExclude
    ''' allows it, and the form is redrawn in both outcomes.
    ''' </summary>
    Private Sub _grid_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _grid.CurrentCellChanged
        Try
            Dim row As Integer
            Dim solventCorrectionItem As SolventCorrectionCurveItem
            row = _grid.CurrentCell.RowIndex
            ' The curve column Tag holds the SolventCorrectionCurveItem of the row.
            solventCorrectionItem = CType(_grid(row, COL_CURVE_TAG).Tag, SolventCorrectionCurveItem)

            If _grid(row, COL_CHECK).CellValue.ToString = GRID_CHECKED Then
                solventCorrectionItem.Include()
            Else
                If Not solventCorrectionItem.TryExclude() Then
                    Dim message As String = "At least one solvent correction curve must be included for <VAR>."
                    Util.EvalMessageBox(message.Replace("<VAR>", solventCorrectionItem.CurveName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
            UpdateForm()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the selection's alpha-blended colour over the current cell after the grid has drawn
    ''' it, so the current cell stands out.
    ''' </summary>
    Private Sub _grid_CellDrawn(ByVal sender As Object, ByVal e As GridDrawCellEventArgs) Handles _grid.CellDrawn
        Try
            Dim curCell As GridCurrentCell = _grid.CurrentCell
            ' If moving on cell, show its value in cell editor
            If e.ColIndex = curCell.ColIndex AndAlso _
            e.RowIndex = curCell.RowIndex Then
                Using alphaBrush As New SolidBrush(_grid.AlphaBlendSelectionColor)
                    e.Graphics.FillRectangle(alphaBrush, e.Bounds)
                End Using
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region
#Region "Dialog/Buttons events"

    ''' <summary>
    ''' Toggling the report-point range option only redraws the chart.
    ''' </summary>
    Private Sub _reportPointRangeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _reportPointRangeCheckBox.CheckedChanged
        If _ignoreEvents Then Exit Sub
        Try
            _solventCorrection.UpdateChart(_chart, GetSelectedCurvesFromGrid, _
                                 _reportPointRangeCheckBox.Checked, _chartCurveMapping, _chartCursorMapping, _zoomLockCheckBox.Checked)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _extrapolateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _extrapolateButton.Click
        Try
            Using extrapolationRangeDlg As ExtrapolationRangeDialog = New ExtrapolationRangeDialog
                ' er starts as the current range and is handed to the range dialog; its value
                ' after OK is applied to the correction and the form redrawn, while a cancel
                ' leaves the range unchanged.
                Dim er As Integer = SolventCorrection.ExtrapolationRange
                If (extrapolationRangeDlg.DoModal(Me, er) = DialogResult.OK) Then
                    _solventCorrection.SetExtrapolationRange = er
                    UpdateForm()
                End If
            End Using
            SolventCorrection.ShowHelpTopic(Me, HelpTopic.Settings, False) 'Enable F1 key for general help once dialog is closed.
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' DialogResult is set only after CalculateCorrection succeeds; if it throws, the error is
    ''' shown and the dialog stays open.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        Try
            _solventCorrection.CalculateCorrection()
            DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passing True opens the help topic now, whereas the other calls pass False and only enable
    ''' F1.
    ''' </summary>
    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _helpButton.Click
        Try
            SolventCorrection.ShowHelpTopic(Me, HelpTopic.Settings, True)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region
#End Region

End Class
