' Shows one sample's affinity step: a five-column grid of sample points next to a BChart plot
' labelled with concentration A and calculated concentration Beq, plus a parameters text box. Call
' Init and set SampleCurve before any user input arrives, because every handler uses _sampleCurve
' and the menus that Init builds. Chart clicks, grid clicks, grid selection and Ctrl shortcuts
' each fetch a SamplePointItem into the shared _selectedPoint, and the include, exclude and
' sensorgram commands then act on it. Including or excluding refits the curve, redraws this
' control through the curve and raises UpdateCalibrationChart. In Result mode points cannot be
' included or excluded, and the grid offers only copy and paste.
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.ExceptionManagement
Imports Solrato.S200.SharedModules
Imports Solrato.Data.DataManagementBase.BChart5
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.X100.SharedModules.Grid
Imports BchartLib


''' -----------------------------------------------------------------------------
''' <summary>
''' Summary of AffinityStepUserControl.
''' </summary>
''' -----------------------------------------------------------------------------
Friend Class AffinityStepUserControl
    Inherits UserControl


#Region " Windows Controls code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region


#Region " Admin "
    ''' <summary>
    ''' Must run before chart or grid events arrive: it creates the grid wrapper, formats grid
    ''' and chart, and builds the context menu for the given mode. Create and Edit get
    ''' include, exclude and sensorgram items; Result gets copy and paste only.
    ''' </summary>
    Friend Overloads Sub Init(ByVal currentEvaluationMode As EvaluationMode)
        ' Store the mode first, because InitiateSampleGrid and the menu switch below both read
        ' _evaluationMode.
        _evaluationMode = currentEvaluationMode
        _affinitySplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        _gridWrapper = New GridWrapper(_grid, Nothing)

        InitiateSampleGrid()
        CommonUserControlFunctions.InitCharts(True, _chart, _CONCENTRATION_LABEL, _CONCENTRATION_EQUILIBRIUM_LABEL)

        _gridContextMenu = New ContextMenu
        Select Case _evaluationMode
            Case EvaluationMode.Create, EvaluationMode.Edit
                ' Each item is inserted at its constant's index, so MenuItem.Index in
                ' _gridContextMenu_Click matches the _GRID_MENU_*_INDEX constants; changing the
                ' order or inserting an item breaks that dispatch.
                _gridContextMenu.MenuItems.Add(_GRID_MENU_INCLUDE_INDEX, New MenuItem(_GRID_MENU_INCLUDE_TEXT, AddressOf _gridContextMenu_Click, Shortcut.CtrlI))
                _gridContextMenu.MenuItems.Add(_GRID_MENU_EXCLUDE_INDEX, New MenuItem(_GRID_MENU_EXCLUDE_TEXT, AddressOf _gridContextMenu_Click, Shortcut.CtrlE))
                _gridContextMenu.MenuItems.Add(_GRID_MENU_SEPARATOR_INDEX, New MenuItem(_GRID_MENU_SEPARATOR_TEXT))
                _gridContextMenu.MenuItems.Add(_GRID_MENU_SHOW_SENSORGRAM_INDEX, New MenuItem(_GRID_MENU_SHOW_SENSORGRAM_TEXT, AddressOf _gridContextMenu_Click, Shortcut.CtrlS))
            Case EvaluationMode.Result
                _gridWrapper.AddCopyPasteMenu(_gridContextMenu, True, False, False, False, True)
        End Select

        _toolTip = New System.Windows.Forms.ToolTip()
        ' All tooltip delays are in milliseconds: the tooltip shows 1 second after hovering a
        ' marker, stays 5 seconds and reappears after 0.5 seconds when moving between points.
        _toolTip.AutoPopDelay = 5000
        _toolTip.InitialDelay = 1000
        _toolTip.ReshowDelay = 500

    End Sub

    ''' <summary>
    ''' Builds three parallel lists with one entry per column, in display order File #, Cycle #,
    ''' Conc. A, Response, Calc. Conc. Beq, and passes them to FormatGrid; keep the three Add calls
    ''' for a column together so the lists stay aligned.
    ''' </summary>
    Private Sub InitiateSampleGrid()
        Dim colTexts As New ArrayList
        Dim colWidths As New ArrayList
        Dim colAlignments As New ArrayList

        colTexts.Clear()
        colWidths.Clear()
        colAlignments.Clear()

        colTexts.Add(_FILE_NUM_COL_TEXT)
        colWidths.Add(_FILE_NUM_COL_WIDTH)
        colAlignments.Add(_COL_ALIGN_RIGHT)

        colTexts.Add(_CYCLE_COL_TEXT)
        colWidths.Add(_CYCLE_COL_WIDTH)
        colAlignments.Add(_COL_ALIGN_RIGHT)

        colTexts.Add(_CONC_COL_TEXT)
        colWidths.Add(_CONC_COL_WIDTH)
        colAlignments.Add(_COL_ALIGN_RIGHT)

        colTexts.Add(_RESPONSE_COL_TEXT)
        colWidths.Add(_RESPONSE_COL_WIDTH)
        colAlignments.Add(_COL_ALIGN_RIGHT)

        colTexts.Add(_CALC_CONC_COL_TEXT)
        colWidths.Add(_CALC_CONC_COL_WIDTH)
        colAlignments.Add(_COL_ALIGN_RIGHT)

        CommonUserControlFunctions.FormatGrid(_grid, colTexts, colWidths, colAlignments, _evaluationMode)
    End Sub

    ''' <summary>
    ''' Shared by the chart menu, the grid menu and the Ctrl+I/Ctrl+E keys, and it acts on whatever
    ''' point the last selection event stored in _selectedPoint.
    ''' </summary>
    Private Sub UpdatePointIncludeState(ByVal newIncludeState As Boolean)
        If _selectedPoint.Valid Then
            ' Only exclusion can drop the fit below its minimum, so only that direction is
            ' checked; on refusal the method returns before anything changes or redraws.
            If newIncludeState = False AndAlso _
               Not _sampleCurve.IsItPossibleToExcludeOneMorePoint Then
                Util.EvalMessageBox(_EM_NOT_POSSIBE_TO_EXCLUDE_POINT, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            _selectedPoint.Included = newIncludeState
            ' Only a valid point changes the fit, so the curve is refitted for valid points only;
            ' an invalid point just gets its flag stored.
            _sampleCurve.UpdateFit()
        Else
            _selectedPoint.Included = newIncludeState
        End If

        ' Redraws this control from the curve and passes whether the chart's Labels menu item is
        ' checked, so labels survive the redraw.
        _sampleCurve.UpdateAffinityControl(Me, _chart.CustomMenuChecked( _
                            _MENU_POINT_LABELS_INDEX))

        RaiseEvent UpdateCalibrationChart()
    End Sub

    ''' <summary>
    ''' Set by the owning code; this control never reads these label texts back.
    ''' </summary>
    Friend WriteOnly Property SampleNameLabelText() As String
        Set(ByVal Value As String)
            _sampleNameLabel.Text = Value
        End Set
    End Property

    Friend WriteOnly Property ConcBLabelText() As String
        Set(ByVal Value As String)
            _concBValueLabel.Text = Value
        End Set
    End Property

    ' --------------------------------------------------------------
    ' Element access
    ' --------------------------------------------------------------
    Friend ReadOnly Property Grid() As GridControl
        Get
            ' The grid, chart, text box and splitter are exposed so the sample curve and the
            ' owning form can fill and lay them out.
            Return _grid
        End Get
    End Property

    Friend ReadOnly Property Chart() As AxBchartLib.AxBchart
        Get
            Return _chart
        End Get
    End Property

    Friend ReadOnly Property ParametersRichTextBox() As RichTextBox
        Get
            Return _parameterRichTextBox
        End Get
    End Property

    Friend ReadOnly Property Splitter() As Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Get
            Return _affinitySplitter
        End Get
    End Property

    ''' <summary>
    ''' Must be set before the first mouse, key or selection event, because every handler calls
    ''' methods on _sampleCurve without a null check.
    ''' </summary>
    Friend WriteOnly Property SampleCurve() As SampleCurveItem
        Set(ByVal Value As SampleCurveItem)
            _sampleCurve = Value
        End Set
    End Property

    ' --------------------------------------------------------------
    ' Variables
    ' --------------------------------------------------------------
    Private _evaluationMode As EvaluationMode
    Private _previousConstantConcentration As String
    Private _sampleCurve As SampleCurveItem
    ''' <summary>
    ''' The point that the latest chart click, grid right-click, Ctrl key or grid selection resolved
    ''' to; the menu click handlers act on it later, so it must be set before a menu appears.
    ''' </summary>
    Private _selectedPoint As SamplePointItem

    ' --------------------------------------------------------------
    ' Grid
    ' --------------------------------------------------------------
    Private _gridContextMenu As ContextMenu
    Private _gridWrapper As GridWrapper

    ''' <summary>
    ''' True only between a left-button press and the next button release on the chart; while it is
    ''' set, MouseMove suppresses tooltips.
    ''' </summary>
    Private _leftMouseButtonPressed As Boolean
    Private _toolTip As System.Windows.Forms.ToolTip
    ' --------------------------------------------------------------
    ' Variables that can be used at other places
    ' --------------------------------------------------------------

    Friend Const _CYCLE_COL_TEXT As String = "Cycle #"
    ''' <summary>
    ''' The widths below are passed to FormatGrid together with their column texts in
    ''' InitiateSampleGrid.
    ''' </summary>
    Private Const _CYCLE_COL_WIDTH As Integer = 40
    Friend Const _RESPONSE_COL_TEXT As String = "Response (RU)"
    Private Const _RESPONSE_COL_WIDTH As Integer = 65
    Friend Const _CONC_COL_TEXT As String = "Conc. A"
    Private Const _CONC_COL_WIDTH As Integer = 60
    Friend Const _CALC_CONC_COL_TEXT As String = "Calc. Conc. Beq"
    Private Const _CALC_CONC_COL_WIDTH As Integer = 100
    Friend Const _FILE_NUM_COL_TEXT As String = "File #"
    Private Const _FILE_NUM_COL_WIDTH As Integer = 30

    ''' <summary>
    ''' Alignment codes passed to FormatGrid; every column currently uses right alignment.
    ''' </summary>
    Private Const _COL_ALIGN_LEFT As Integer = 0
    Private Const _COL_ALIGN_RIGHT As Integer = 1

    ' Equilibrium Chart labels
    Friend Const _CONCENTRATION_EQUILIBRIUM_LABEL As String = "Calculated concentration Beq"
    ''' <summary>
    ''' These two labels go to InitCharts and match the two values ConcAVariable and ConcBCalculated
    ''' that the selection cursor is moved to.
    ''' </summary>
    Friend Const _CONCENTRATION_LABEL As String = "Concentration A"

    Private Const _DEFAULT_COLUMN_WIDTH As Integer = 50
    Private Const _DEFAULT_ROW_HEIGHT As Integer = 20

    Private Const _ROW_HEIGHT As Integer = 35


    ' ----------------------------------------------
    ' UserControl Menu items in results mode
    ' ----------------------------------------------
    Private Const _MENU_EXCLUDECYCLE_INDEX As Integer = 10
    ''' <summary>
    ''' Chart custom menu IDs: _chart_CustomMenu matches them against e.nID, _chart_MouseUpEvent
    ''' toggles their visibility, and UpdatePointIncludeState reads the checked state of the Labels
    ''' ID.
    ''' </summary>
    Private Const _MENU_EXCLUDECYCLE_TEXT As String = "Exclude Cycle"
    Private Const _MENU_INCLUDECYCLE_INDEX As Integer = 11
    Private Const _MENU_INCLUDECYCLE_TEXT As String = "Include Cycle"
    Private Const _MENU_SEPARATOR1_INDEX As Integer = 12
    Private Const _MENU_SHOWSENSORGRAM_INDEX As Integer = 13
    Private Const _MENU_SHOWSENSORGRAM_TEXT As String = "Show Sensorgram"
    Private Const _MENU_SEPARATOR2_INDEX As Integer = 14
    Private Const _MENU_POINT_LABELS_INDEX As Integer = 15
    Private Const _MENU_POINT_LABELS_TEXT As String = "Labels"

    ' -----------------------------------
    ' GridWrapper Menu items in simple mode
    ' -----------------------------------
    Private Const _GRID_MENU_INCLUDE_TEXT As String = "&Include Cycle"
    ''' <summary>
    ''' These indexes must equal the insertion positions used in Init, because the click handler
    ''' dispatches on MenuItem.Index.
    ''' </summary>
    Private Const _GRID_MENU_INCLUDE_INDEX As Integer = 0
    Private Const _GRID_MENU_EXCLUDE_TEXT As String = "&Exclude Cycle"
    Private Const _GRID_MENU_EXCLUDE_INDEX As Integer = 1
    Private Const _GRID_MENU_SEPARATOR_TEXT As String = "-"
    Private Const _GRID_MENU_SEPARATOR_INDEX As Integer = 2
    Private Const _GRID_MENU_SHOW_SENSORGRAM_TEXT As String = "&Show Sensorgram"
    Private Const _GRID_MENU_SHOW_SENSORGRAM_INDEX As Integer = 3

    ''' <summary>
    ''' Shown by UpdatePointIncludeState when the curve reports that removing another point would
    ''' leave too few unique concentrations to fit.
    ''' </summary>
    Private Const _EM_NOT_POSSIBE_TO_EXCLUDE_POINT As String = "It is not possible to exclude point. At least three unique concentrations are necessary for fit."

    ' -----------------------------------
    ' Events
    ' -----------------------------------
    Friend Event ShowSensorgram(ByVal sender As Object, ByVal fileNumber As Integer, ByVal cycleNumber As Integer)
    ''' <summary>
    ''' Raised with no further state change; the handler decides how to toggle labels.
    ''' </summary>
    Friend Event PointLabels(ByVal sender As Object)
    ''' <summary>
    ''' Raised after every include or exclude change so that dependent calibration views can
    ''' refresh.
    ''' </summary>
    Friend Event UpdateCalibrationChart()

#End Region


#Region " Private Form Controls Functions "

    ''' <summary>
    ''' The menu IDs are shown or hidden per right-click in _chart_MouseUpEvent, so include and
    ''' exclude can only arrive for a valid point outside Result mode.
    ''' </summary>
    Private Sub _chart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) _
        Handles _chart.CustomMenu
        Try
            Select Case e.nID
                Case _MENU_EXCLUDECYCLE_INDEX
                    UpdatePointIncludeState(False)

                Case _MENU_INCLUDECYCLE_INDEX
                    UpdatePointIncludeState(True)

                Case _MENU_SHOWSENSORGRAM_INDEX
                    RaiseEvent ShowSensorgram(Me, _selectedPoint.FileNumber, _selectedPoint.CycleNumber)

                Case _MENU_POINT_LABELS_INDEX
                    RaiseEvent PointLabels(Me)
            End Select

        Catch exp As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), exp)
        End Try
    End Sub

    ''' <summary>
    ''' A left click on a point makes it the selected point and selects its grid row; right clicks
    ''' and all clicks in Result mode only update the button flag.
    ''' </summary>
    Private Sub _chart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) _
        Handles _chart.MouseDownEvent

        Dim cPointItem As BchartLib.IbcPointItem = Nothing

        Try
            ' BChart reports the button as a number, and 1 is treated as the left button here.
            _leftMouseButtonPressed = e.button = 1

            If Not _leftMouseButtonPressed Or _
               _evaluationMode = EvaluationMode.Result Then
                Exit Sub
            End If

            ' cPt2Point returns a positive hit type when a chart object is under the cursor and
            ' zero or less otherwise, so clicks on empty chart area change nothing.
            If cPt2Point(_chart.lChart, e.x, e.y, cPointItem) <= 0 Then
                Exit Sub
            End If

            ' ItemData on the chart point is the key the curve uses to find the matching
            ' SamplePointItem.
            _selectedPoint = _sampleCurve.GetSamplePoint(cPointItem.ItemData)

            _sampleCurve.SelectRowInGrid(_grid, _selectedPoint)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles right-button releases only (button 2): it resolves the point under the cursor and
    ''' sets the custom menu items' visibility just before the chart shows its menu.
    ''' </summary>
    Private Sub _chart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) _
        Handles _chart.MouseUpEvent

        Dim cPointItem As BchartLib.IbcPointItem = Nothing
        Dim pointIsValid As Boolean
        Dim pointIsIncluded As Boolean

        Try
            _leftMouseButtonPressed = False

            If e.button <> 2 Then Exit Sub

            pointIsValid = cPt2Point(_chart.lChart, e.x, e.y, cPointItem) > 0
            If pointIsValid Then
                _selectedPoint = _sampleCurve.GetSamplePoint(cPointItem.ItemData)
                pointIsIncluded = _selectedPoint.Included
            Else
                ' A right-click on empty area clears the selection, so the hidden menu items
                ' cannot act on an old point.
                _selectedPoint = Nothing
                pointIsIncluded = False
            End If

            With _chart
                ' Example: right-clicking an included point in Edit mode shows Exclude, the first
                ' separator, Show Sensorgram and the second separator, and hides Include; in
                ' Result mode only Show Sensorgram and the second separator remain.
                .CustomMenuVisible(_MENU_EXCLUDECYCLE_INDEX) = pointIsValid And pointIsIncluded And _
                                                    Not _evaluationMode = EvaluationMode.Result
                .CustomMenuVisible(_MENU_INCLUDECYCLE_INDEX) = pointIsValid And Not pointIsIncluded And _
                                                    Not _evaluationMode = EvaluationMode.Result
                .CustomMenuVisible(_MENU_SEPARATOR1_INDEX) = pointIsValid And _
                                                    Not _evaluationMode = EvaluationMode.Result
                .CustomMenuVisible(_MENU_SHOWSENSORGRAM_INDEX) = pointIsValid
                .CustomMenuVisible(_MENU_SEPARATOR2_INDEX) = pointIsValid
            End With
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _chart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) _
        Handles _chart.MouseMoveEvent
        ' Static locals keep the last position at which a tooltip was set; starting at
        ' Integer.MinValue ensures the first marker hover always sets one.
        Static oldX As Integer = Integer.MinValue, oldY As Integer = Integer.MinValue
        Dim pointType As Integer
        Dim cPointItem As BchartLib.IbcPointItem = Nothing

        Try
            ' While the left button is down after a click, tooltips are cleared so they do not
            ' cover the chart.
            If _leftMouseButtonPressed Then
                _toolTip.RemoveAll()
                Exit Sub
            End If

            pointType = cPt2Point(_chart.lChart, e.x, e.y, cPointItem)
            Select Case pointType
                Case BCO_NONE
                    _toolTip.RemoveAll()
                Case BCO_PI_MARKER
                    ' The tooltip is only reassigned when the mouse position changes, which avoids
                    ' resetting its delay timer on repeated events at the same spot.
                    If oldX <> e.x OrElse oldY <> e.y Then
                        _toolTip.SetToolTip(Chart, CType(cPointItem.Data, BchartLib.IbcPointData).Label)
                        oldX = e.x
                        oldY = e.y
                    End If
                Case BCO_PI_LABEL
                    _toolTip.RemoveAll()
                Case Else
                    ' Other non-negative hit types are ignored; values below BCE_OK are BChart
                    ' error codes and go to the exception dialog.
                    If pointType < BCE_OK Then
                        Throw (New BChartException("cPt2Point", pointType))
                    End If
            End Select
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' A right click in Create or Edit mode resolves the grid's current row and shows the
    ''' include/exclude/sensorgram menu; in Result mode it shows the wrapper's copy and paste menu.
    ''' </summary>
    Private Sub _grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _grid.MouseUp
        Try
            If e.Button = MouseButtons.Right Then
                Select Case _evaluationMode
                    Case EvaluationMode.Create, EvaluationMode.Edit
                        ' Row 0 is the header row and has no sample point behind it.
                        If _grid.CurrentCell.RowIndex = 0 Then
                            Exit Sub
                        End If
                        _selectedPoint = _sampleCurve.GetSamplePoint(_grid)
                        ' Only the action that changes the point's state is shown: Include for an
                        ' excluded point and Exclude for an included one.
                        _gridContextMenu.MenuItems(_GRID_MENU_INCLUDE_INDEX).Visible = Not _selectedPoint.Included
                        _gridContextMenu.MenuItems(_GRID_MENU_EXCLUDE_INDEX).Visible = _selectedPoint.Included
                        _gridContextMenu.Show(_grid, New Point(e.X, e.Y))
                    Case EvaluationMode.Result
                        _gridWrapper.ShowContextMenu(sender, e)
                End Select
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _gridContextMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Dispatch relies on the item's position in the menu, which Init keeps equal to the
            ' index constants.
            Select Case CType(sender, MenuItem).Index
                Case _GRID_MENU_INCLUDE_INDEX
                    UpdatePointIncludeState(True)

                Case _GRID_MENU_EXCLUDE_INDEX
                    UpdatePointIncludeState(False)

                Case _GRID_MENU_SHOW_SENSORGRAM_INDEX
                    RaiseEvent ShowSensorgram(Me, _selectedPoint.FileNumber, _selectedPoint.CycleNumber)
            End Select
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellActivating(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellActivatingEventArgs) _
            Handles _grid.CurrentCellActivating
        Try
            If Not _evaluationMode = EvaluationMode.Result Then
                ' Outside Result mode the current cell is always forced into column 0, so only the
                ' row changes when the user clicks or moves.
                e.ColIndex = 0
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellMoving(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs) _
            Handles _grid.CurrentCellMoving
        Try
            If Not _evaluationMode = EvaluationMode.Result Then
                e.ColIndex = 0
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Allow user to include/exclude points with keyboard shortcuts.
    ''' </summary>
    ''' <param name="sender">Grid control.</param>
    ''' <param name="e">Defines the keys currently being pressed.</param>
    Private Sub _grid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _grid.KeyDown
        Try
            If Not e.Control Then Exit Sub
            If _evaluationMode = EvaluationMode.Result And e.KeyCode <> Keys.S Then Exit Sub

            ' The point is read from the grid's current row, so the keys act on the row the user
            ' is on even when no chart click preceded them.
            _selectedPoint = _sampleCurve.GetSamplePoint(_grid)

            Select Case e.KeyCode
                Case Keys.I
                    If Not _selectedPoint.Included Then
                        UpdatePointIncludeState(True)
                    End If

                Case Keys.E
                    If _selectedPoint.Included Then
                        UpdatePointIncludeState(False)
                    End If

                Case Keys.S
                    RaiseEvent ShowSensorgram(Me, _selectedPoint.FileNumber, _selectedPoint.CycleNumber)
            End Select

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises when grid selection is changed.
    ''' </summary>
    ''' <param name="sender">Evaluation grid.</param>
    ''' <param name="e">Current cell range.</param>
    Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) _
        Handles _grid.SelectionChanged
        ' Marks the selected row's point on the chart with a single cursor: red for included
        ' points and blue for excluded ones, per the comments below.
        Dim cursorID As Integer
        Dim cursorColor As Integer
        Dim state As Integer

        Try
            ' Result mode shows no selection cursor.
            If _evaluationMode = EvaluationMode.Result Then Exit Sub

            ' Activated cell group is changed or whole activated group has been deleted
            If e.Range.IsEmpty Then Exit Sub

            ' Ignore multiply selected grid cells
            If e.Range.Top <> e.Range.Bottom Then Exit Sub

            ' The inner Try/Finally turns AutoRedraw back on on every path, including the early
            ' Exit Sub and thrown BChart errors, so the chart cannot be left frozen.
            Try
                ' Redraw cursor with in correct color (red - included, blue - excluded)
                _chart.AutoRedraw = False

                ' Remove all existing cursors as we shell user at most one cursor only 
                ' (cursor without label).
                state = cCursorDeleteAll(_chart.lChart)
                ' BChart calls return 0 on success; any other value is turned into a
                ' BChartException carrying the call name and the code.
                If state <> 0 Then
                    Throw New BChartException("cCursorDeleteAll", state)
                End If

                _selectedPoint = _sampleCurve.GetSamplePoint(_grid)

                ' State is set as OK by GetSamplePoint in case of header or empty row 
                ' presence (with true valid parameter).
                ' As deleting of all cursors has been executed before - nothing is to 
                ' happen and method is to be exited here.
                If Not _selectedPoint.Valid Then
                    Exit Sub
                End If

                ' Select appropriate cursor color regarding the inclusive state 
                ' (red - included, blue - excluded)
                If _selectedPoint.Included Then
                    cursorColor = &HFF0000
                Else
                    cursorColor = &HFF
                End If

                ' Add cursor of appropriate color and move it to selected point location.
                cursorID = cCursorCreate(_chart.lChart, 1216, cursorColor)
                ' Negative value indicates an error
                If cursorID < 0 Then
                    Throw New BChartException("cCursorCreate", cursorID)
                End If

                ' Places the cursor at the point's plotted coordinates, concentration A and
                ' calculated concentration Beq, the same pair of quantities named by the chart
                ' labels.
                state = cCursorMove(_chart.lChart, cursorID, _selectedPoint.ConcAVariable, _selectedPoint.ConcBCalculated)
                If state <> 0 Then
                    Throw New BChartException("cCursorMove", state)
                End If
            Finally
                _chart.AutoRedraw = True
            End Try
        Catch exp As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), exp)
        End Try
    End Sub

#End Region

End Class
