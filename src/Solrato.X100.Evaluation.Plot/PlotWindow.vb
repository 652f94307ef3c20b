' Hosts one Plot evaluation item in an MDI child window made of a chart, a value grid listing the
' plot points, and a grid of curve-fit parameters that can be hidden, and keeps all three in step
' with the item's PlotSettings. The constructor builds the selection boxes, grids, chart and
' menus, then calls UpdateGridsAndChart. That method copies the curve, cycle-type and variable
' selections into the settings, asks the Plot to rebuild its points, and redraws the chart, then
' the value grid, then the parameter grid. The Plot drives the window through its OnShow,
' OnUpdateData and OnCloseWindow events, while menu, grid and chart handlers write back into
' PlotSettings and rerun the parts of that sequence they affect. Grid rows and chart points are
' linked by the string Tag of each PlotPoint, which is stored on column 1 of its row and compared
' on clicks, selections and cursor drawing.
#Region " Imports "

Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Math
Imports Solrato.Windows.Forms
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Grid

Imports BchartLib

Imports Syncfusion.Windows.Forms.Grid

Imports System.ComponentModel
Imports System.Drawing.Imaging 'for metafiles for the reports
Imports Solrato.X100.Evaluation.Shared

#End Region

''' -----------------------------------------------------------------------------
'''   Project	 : Plot
'''   Class	 : PlotWindow
''' <summary>
''' Window showing a plot with its value grid and curve fitting parameter grid.
''' NOTE: Ranking lines does not support multiaxes, which should be addressed
''' in the code if BChart5.UpdateView starts to be used again.
''' </summary>
''' -----------------------------------------------------------------------------
Friend Class PlotWindow
    Inherits MDIChildBaseForm

#Region " Class Members "

    ''' <summary>
    ''' Starting width and alignment for every checked value-grid column, set by
    ''' InitializeValueGrid. The value 1 is the same as _COL_ALIGN_RIGHT below. UpdateValueGrid
    ''' later refits the widths to the cell contents.
    ''' </summary>
    Private Const VALUE_GRID_COLUMN_WIDTH As Integer = 65
    Private Const VALUE_GRID_ALIGN As Integer = 1

    ''' <summary>
    ''' The plot item this window shows. WithEvents lets the Plot's OnShow, OnUpdateData and
    ''' OnCloseWindow events drive the window. Nearly every method reads PlotSettings, PlotPoints or
    ''' the DataReader through this field, so it must be set before any initialization or update
    ''' method runs, as the constructor that takes a Plot does first.
    ''' </summary>
    Private WithEvents _plotInstance As Plot
    ''' <summary>
    ''' Set by _plotInstance_OnUpdateData when data changes while the window is not visible.
    ''' _plotInstance_OnShow clears it and replays one update after the window is shown, so repeated
    ''' updates while hidden cause a single redraw.
    ''' </summary>
    Private _pendingUpdate As Boolean
    Private _firstTime As Boolean = True

    ''' <summary>
    ''' Created on the first Ranking... click and reused on later clicks, so the dialog object and
    ''' its state outlive a single opening.
    ''' </summary>
    Private _rankingSettingsForm As RankingSettingsForm

    ''' <summary>
    ''' Multi-select pickers behind the three previous/next bars: curve names, cycle types, and
    ''' values of the x-axis variable. Their selections reach PlotSettings through
    ''' UpdateGridsAndChart and ItemPreviousNext_Click.
    ''' </summary>
    Private _curveNameSelectBox As ItemPreviousNextSelectBox = New ItemPreviousNextSelectBox(1)
    Private _cycleTypeSelectBox As ItemPreviousNextSelectBox = New ItemPreviousNextSelectBox(1)
    Private _variableValuesSelectBox As ItemPreviousNextSelectBox = New ItemPreviousNextSelectBox(1)
    ''' <summary>
    ''' Shows a point's label while the mouse hovers over it on the chart. Its delays are set by
    ''' InitiateToolTipDelays, and _bchart_MouseMoveEvent sets and clears its text.
    ''' </summary>
    Private _tooltip As New ToolTip
    Private _cursorVisible As Boolean
    ''' <summary>
    ''' The chart item under the last right-click, captured in _bchart_MouseDownEvent and reset to
    ''' Nothing on every chart mouse-down. The Exclude Cycle and Show Sensorgram chart menu items
    ''' act on its Tag.
    ''' </summary>
    Private _selectedPoint As bcPointItem
    ''' <summary>
    ''' Exposed through the ChartCurvesToSensorgramCurves property. This class stores the table and
    ''' hands it back, but does not read its entries itself.
    ''' </summary>
    Private _chartCurvesToSensorgramCurves As Hashtable = New Hashtable

    ''' <summary>
    ''' Menu of the tool button, holding Color by, Curve Fitting, Ranking... and Table Columns... It
    ''' is assembled once in InitializeToolMenuButton. Its Popup event rebuilds the Color by submenu
    ''' each time the menu opens.
    ''' </summary>
    Private _toolsMenu As New ContextMenu

    ''' <summary>
    ''' Kept as fields because their Checked and Enabled states are read or changed after
    ''' construction, by ToolButtonMenuConfig, CurveFittingMenuItem_Click, UpdateParameterGrid,
    ''' ToolsMenu_Click and ColorBy_Click.
    ''' </summary>
    Private _colorByMenuItem As New MenuItem
    Private _curveFittingMenuItem As New MenuItem
    Private _showParameterMenuItem As New MenuItem
    Private _offMenuItem As New MenuItem
    Private _linearMenuItem As New MenuItem
    Private _parameterMenuItem As New MenuItem
    Private _fitByColorMenuItem As New MenuItem
    Private _tableColumnsToolsMenuItem As New MenuItem

    ''' <summary>
    ''' Helpers around the two Syncfusion grids for copy menus, sorting, resizing, clearing and
    ''' metafile output. InitializeParameterGrid creates the parameter wrapper. InitializeValueGrid
    ''' creates a new value-grid wrapper on each call, including the calls made after ranking or
    ''' table-column changes.
    ''' </summary>
    Private _valueGridWrapper As GridWrapper 'SATCHR-1296
    Private _parameterGridWrapper As GridWrapper 'SATCHR-1296

    ''' <summary>
    ''' Tags from column 1 of the rows selected when the value grid was last right-clicked. The
    ''' grid's Show Sensorgram(s), Include Cycle(s) and Exclude Cycle(s) items pass this list to the
    ''' Plot, so _valueGridControl_MouseDown refills it before the menu opens.
    ''' </summary>
    Private _selectedRowsTag As ArrayList = New ArrayList 'ArrayList with the tags of the selected rows.

    Private _valuGridSorted As Boolean

    ''' <summary>
    ''' Copies of the last applied variable-value, curve and cycle-type selections.
    ''' ItemPreviousNext_Click compares a drop-down result against them with CompareArrayList and
    ''' skips the full redraw when nothing changed. They are separate lists made by CopyArraylist,
    ''' so later changes to the PlotSettings lists do not change the baseline.
    ''' </summary>
    Private _selectedVariablesValues As ArrayList = New ArrayList
    Private _selectedCurves As ArrayList = New ArrayList
    Private _selectedCycles As ArrayList = New ArrayList

    ''' <summary>
    ''' True between a left mouse-down and the next mouse-up on the chart. While it is set,
    ''' _bchart_MouseMoveEvent leaves the tooltip alone.
    ''' </summary>
    Private _leftMouseButtonDown As Boolean
    ''' <summary>
    ''' Maps each ranking cursor handle, stored as text by CStr, to its label point.
    ''' DrawRankingLines deletes both before drawing new ones, and _bchart_ScaleChange moves each
    ''' label horizontally when the scale changes.
    ''' </summary>
    Private _rankingLinesCollection As Hashtable = New Hashtable

    ''' <summary>
    ''' A new dialog is created for every Table Columns... click. WithEvents routes its help request
    ''' to _tableColumnsDialog_ShowTableColumnsHelpTopic.
    ''' </summary>
    Private WithEvents _tableColumnsDialog As TableColumnsDialog

#Region " Value GRID text constants "

    Private Const _TAG_COLUMN As Integer = 1
    Private Const _INIT_TAG_COLUMN As Integer = 2

    ''' <summary>
    ''' Horizontal alignment codes written to the parameter grid's column styles: 0 for the text
    ''' columns Curve and Function, 1 for the numeric parameter columns.
    ''' </summary>
    Private Const _COL_ALIGN_LEFT As Integer = 0
    Private Const _COL_ALIGN_RIGHT As Integer = 1

    ''' <summary>
    ''' Header texts of the parameter grid. UpdateParameterGrid picks the set that matches the
    ''' fitting function, and PrintChart reads them back from row 0 of that grid for the report
    ''' headers.
    ''' </summary>
    Private Const _CURVE_NAME_TEXT As String = "Curve"
    Private Const _CURVE_NAME_ROW_NUMBER As Integer = 1

    Private Const _FUNCTION_NAME_TEXT As String = "Function"
    Private Const _FUNCTION_NAME_ROW_NUMBER As Integer = 1

    ''' <summary>
    ''' Headers of the four-parameter fit, added in this order after Curve and Function: Rhi, Rlo,
    ''' A1, A2, then Chi², giving seven columns in all.
    ''' </summary>
    Private Const _RHI_TEXT As String = "Rhi"
    Private Const _RHI_COL_NUMBER As Integer = 1

    Private Const _RLO_TEXT As String = "Rlo"
    Private Const _RLO_COL_NUMBER As Integer = 1

    Private Const _A1_TEXT As String = "A1"
    Private Const _A1_COL_NUMBER As Integer = 1

    Private Const _A2_TEXT As String = "A2"
    Private Const _A2_COL_NUMBER As Integer = 1

    Private Const _CHI2_TEXT As String = "Chi²"
    Private Const _CHI2_COL_NUMBER As Integer = 1

    ''' <summary>
    ''' Headers of the linear fit. _SLOPE_TEXT is also compared with the x and y response types in
    ''' FillValueGridColumnXValue, FillValueGridColumnYValue and UpdateChart to choose the G4 format
    ''' and the RU/s unit.
    ''' </summary>
    Private Const _SLOPE_TEXT As String = "Slope"
    Private Const _SLOPE_COL_NUMBER As Integer = 1

    Private Const _INTERCEPT_TEXT As String = "Intercept"
    Private Const _INTERCEPT_COL_NUMBER As Integer = 1

    Private Const _R2_TEXT As String = "R²"
    Private Const _R2_COL_NUMBER As Integer = 1

    ''' <summary>
    ''' Item ids of the chart's custom popup menu. The chart returns the chosen id in e.nID to
    ''' _bchart_CustomMenu, which dispatches on it, so the ids must differ from one another.
    ''' </summary>
    Private Const _CUSTOM_MENU_CAPTION As Integer = 10

    Private Const _CUSTOM_MENU_LABELS As Integer = 11

    Private Const _CUSTOM_MENU_EXCLUDE_CYCLE As Integer = 12

    Private Const _CUSTOM_MENU_SENSORGRAM As Integer = 13

    Private Const _CUSTOM_MENU_EXPORT_POINTS As Integer = 14

    ''' <summary>
    ''' The first separator is shown or hidden together with Exclude Cycle and Show Sensorgram when
    ''' the chart is right-clicked.
    ''' </summary>
    Private Const _CUSTOM_MENU_SEPARATOR_1 As Integer = 21

    Private Const _CUSTOM_MENU_SEPARATOR_2 As Integer = 22

    'Callisto-5674, Show numerical format varible in 'Y' Varible for RR, RU/s and MW Adjusted Varibale in Plot
    'Problem
    Private Const _CUSTOM_FORMAT_VARIABLE_RR As String = "F1"
    ''' <summary>
    ''' .NET numeric format strings for value-grid columns. F1 gives one decimal, so 12.345 shows as
    ''' 12.3. G4 gives four significant digits, so 0.00123456 shows as 0.001235; it is used for
    ''' slope and MW adjusted responses.
    ''' </summary>
    Private Const _CUSTOM_FORMAT_VARIABLE_RURS_SLOPE As String = "G4"

    ''' <summary>
    ''' Tool menu captions. CurveFittingMenuItem_Click tells the clicked item apart by comparing its
    ''' Text with these constants, so each caption must stay unique. The Linear and 4 Parameter
    ''' captions are also written into the Function column of the parameter grid.
    ''' </summary>
    Private Const _TOOLS_MENU_COLOR_BY As String = "Color by"

    Private Const _TOOLS_MENU_CURVE_FITTING As String = "Curve Fitting"

    Private Const _CURVE_FITTING_OFF As String = "Off"

    Private Const _CURVE_FITTING_LINEAR As String = "Linear"

    Private Const _CURVE_FITTING_PARAMETER As String = "4 Parameter"

    Private Const _SHOW_CURVEFITTING_PARAMETERS As String = "Curve Parameters"

    Private Const _TOOLS_MENU_RANKING As String = "Ranking..."

    Private Const _FIT_BY_COLORS As String = "Fit By Color"

    ''' <summary>
    ''' Height in pixels given to the parameter grid when it is set up; its width is left unchanged.
    ''' </summary>
    Private Const _PARAMETER_MAX_HEIGHT As Integer = 100

#End Region

#End Region 'Class Members

#Region " Creation and Initialization "

    ''' <summary>
    ''' Runs only the designer setup. No plot item is attached, and none of the grids, chart or
    ''' menus are configured.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Attaches the plot item and builds the whole window. Column lists are seeded before the grids
    ''' are formatted because InitializeValueGrid reads ValueGridColumnListChecked. The chart menu
    ''' and tool menu exist before UpdateGridsAndChart draws for the first time.
    ''' </summary>
    Public Sub New(ByVal plotInstance As Plot)
        MyBase.New()

        InitializeComponent()

        Try
            _plotInstance = plotInstance

            ' Chart focus is passed to the base form's handler, which is declared in the base
            ' class.
            AddHandler _bchart.GotFocus, AddressOf MyBase._bChart_GotFocus

            ' ********************************************************
            'Adding the Value grid column variables
            ' ********************************************************
            Dim tempString As String
            ' Display names of the plot variables that PlotConfigSettings.HideKeyword does not
            ' hide. They become the optional extra columns of the value grid.
            Dim strList As List(Of String) = New List(Of String)

            For Each tempString In _plotInstance.PlotSettings.Variables.GetDisplayNames
                If Not PlotConfigSettings.HideKeyword(tempString) Then
                    strList.Add(tempString)
                End If
            Next

            ' Defaults are applied only when the settings have no list yet. The full list offers
            ' X-Value, Y-Value, Cycle Number and the visible variables, and only X-Value and
            ' Y-Value start checked. Saved lists are kept as they are.
            If plotInstance.PlotSettings.ValueGridColumnListFull Is Nothing Then
                plotInstance.PlotSettings.ValueGridColumnListFull = New ArrayList
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("X-Value")
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("Y-Value")
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("Cycle Number")
                plotInstance.PlotSettings.ValueGridColumnListFull.AddRange(strList.ToArray)
            End If

            If plotInstance.PlotSettings.ValueGridColumnListChecked Is Nothing Then
                plotInstance.PlotSettings.ValueGridColumnListChecked = New ArrayList
                plotInstance.PlotSettings.ValueGridColumnListChecked.Add("X-Value")
                plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Y-Value")
            End If

            ' Order matters here. The pickers must have items and selections before
            ' UpdateGridsAndChart reads them, and the grids and chart must be formatted before
            ' anything is drawn into them.
            InitializePreviousNextDialogs()
            InitializeParameterGrid()
            InitializeValueGrid()
            InitializeChart()

            InitializeChartCustomMenu()
            InitializeToolMenuButton()

            _bchart.LegendVisible = _plotInstance.PlotSettings.LegendVisible

            UpdateGridsAndChart()

            ' Snapshots taken after the first draw. Later drop-down results are compared with
            ' these copies, not with the live settings lists.
            _selectedCurves = CopyArraylist(_plotInstance.PlotSettings.SelectedCurveNames)
            _selectedVariablesValues = CopyArraylist(_plotInstance.PlotSettings.SelectedVariableValues)

            ' A plot created by a published method is shown read-only. The tool button, all three
            ' pickers and their previous/next buttons are disabled. The ranking item and the Color
            ' by entries check the same flag separately.
            Dim stepCreated As Boolean = _plotInstance.CreatedByPublishedMethod
            Dim methodCreated As Boolean = _plotInstance.CreatedByDefaultMethod

            _toolMenuButton.Enabled = Not (stepCreated)
            _curveNameSelectBox.Enabled = Not (stepCreated)
            _cycleTypeSelectBox.Enabled = Not (stepCreated)
            _variableValuesSelectBox.Enabled = Not (stepCreated)

            _curveNamesItemPreviousNext.EnablePreviousNextButtons(Not (stepCreated))
            _cycleTypesItemPreviousNext.EnablePreviousNextButtons(Not (stepCreated))
            _variableValuesItemPreviousNext.EnablePreviousNextButtons(Not (stepCreated))

        Catch ex As Exception
            ' Setup errors are shown in a dialog against the parent form rather than thrown, which
            ' can leave the window partly initialized.
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Sets up both the Cyle Type and the Sensogram Curve dialog
    ''' </summary>
    ''' <remarks>
    ''' This method is internal (for unit testing)
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub InitializePreviousNextDialogs()
        ' Rebuilds the three pickers from PlotSettings. Columns and items are cleared first, so
        ' calling this again replaces the contents instead of adding to them.
        Dim tempString As String
        Dim entry As Object
        Dim kw As Dictionary(Of String, Object)

        Dim cycleTypes As ArrayList = New ArrayList
        Dim groupByUnitName As String = ""

        ' ********************************************************
        ' Adding the Curves
        ' ********************************************************
        _curveNameSelectBox.ClearColumns()
        _curveNameSelectBox.ClearItems()

        _curveNameSelectBox.AllowMultiSelect = True
        _curveNameSelectBox.AddColumn("Curve Name", False)

        ' One picker row per available curve name, keyed by the same text as the single column
        ' title.
        For Each entry In _plotInstance.PlotSettings.AvailableCurveNames
            kw = New Dictionary(Of String, Object)

            ' This section will have to be expanded if/when additional
            ' columns are added to the ItemPreviousNextSelectBox
            kw.Add("Curve Name", entry)
            _curveNameSelectBox.AddItem(kw)
        Next

        ' Sorted on its only column before the selection is applied.
        _curveNameSelectBox.SortCol(1, False)

        ' Restores the saved curve selection. If none is saved, or SetSelection throws on the
        ' saved names, the first curve is selected instead.
        Try
            If _plotInstance.PlotSettings.SelectedCurveNames.Count > 0 Then
                _curveNameSelectBox.SetSelection(_plotInstance.PlotSettings.SelectedCurveNames)
            Else
                _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
            End If
        Catch ex As Exception
            _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
        End Try

        ' ********************************************************
        'adding cycle types
        ' ********************************************************
        _cycleTypeSelectBox.ClearColumns()
        _cycleTypeSelectBox.ClearItems()

        _cycleTypeSelectBox.AllowMultiSelect = True

        ' The column title is the display name of the AssayStepPurpose keyword. The same string is
        ' used as the key in each item dictionary, so every value lands under that column.
        groupByUnitName = PlotConfigSettings.GetDisplayName("AssayStepPurpose")
        _cycleTypeSelectBox.AddColumn(groupByUnitName, False)

        For Each tempString In _plotInstance.PlotSettings.AvailableCycleASPs
            kw = New Dictionary(Of String, Object)
            kw.Add(groupByUnitName, tempString)

            _cycleTypeSelectBox.AddItem(kw)
        Next

        'Get all selected cycle types: Both cycle types exists in the evaluation
        'step AND selected in the I/D Select Data
        cycleTypes = _plotInstance.GetCycleTypesAsArraylist()

        _cycleTypeSelectBox.SortCol(1, False)

        ' Selects the cycle types reported by the Plot. With none reported, the first entry is
        ' selected.
        If cycleTypes.Count > 0 Then
            _cycleTypeSelectBox.SetSelection(cycleTypes)
        Else
            _cycleTypeSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
        End If

        ' ********************************************************
        ' Adding variables
        ' ********************************************************
        If _plotInstance.PlotSettings.PlotType <> PlotType.ReportPointVsVariable Then
            ' The variable-value picker belongs only to report-point-versus-variable plots. Other
            ' plot types hide its bar and leave its contents as they were.
            _variableValuesItemPreviousNext.Visible = False
        Else
            _variableValuesItemPreviousNext.Visible = True

            _variableValuesSelectBox.ClearColumns()
            _variableValuesSelectBox.ClearItems()

            _variableValuesSelectBox.AllowMultiSelect = True

            ' addLegendBox becomes True when the x axis is Cycle Number, or when its name equals
            ' the display name of any numerical keyword of the reader. It is passed as the second
            ' AddColumn argument for the variable column.
            Dim addLegendBox As Boolean = False

            If (Not _plotInstance.DataReader.NumericalKeywordNames Is Nothing) Then
                For Each myVariable As String In _plotInstance.DataReader.NumericalKeywordNames
                    If ((_plotInstance.PlotSettings.XAxisVariableName.Trim = "Cycle Number") Or (_plotInstance.RetrieveKeyWordDisplayName(myVariable).Trim = _plotInstance.PlotSettings.XAxisVariableName)) Then
                        addLegendBox = True
                    End If
                Next
            End If

            ' Column titled with the display name of the x-axis variable. The saved
            ' SelectedVariableValues are reselected as they are, with no fallback to the first
            ' entry.
            groupByUnitName = PlotConfigSettings.GetDisplayName(_plotInstance.PlotSettings.XAxisVariableName)
            _variableValuesSelectBox.AddColumn(groupByUnitName, addLegendBox)

            For Each entry In _plotInstance.PlotSettings.AvailableVariableValues
                kw = New Dictionary(Of String, Object)

                kw.Add(groupByUnitName, entry)
                _variableValuesSelectBox.AddItem(kw)
            Next

            _variableValuesSelectBox.SortCol(1, False)
            _variableValuesSelectBox.SetSelection(_plotInstance.PlotSettings.SelectedVariableValues)
        End If
    End Sub

    ''' <summary>
    '''  Initializes the parameter grid, the grid that is showen in the top left of the screen
    ''' </summary>
    Private Sub InitializeParameterGrid()

        ' Gives the parameter grid a copy context menu and a fixed height, then formats it with no
        ' columns. UpdateParameterGrid sets the real headers once the fitting function is known.
        Dim gridMenu As ContextMenu
        gridMenu = New ContextMenu

        _parameterGridWrapper = New GridWrapper(_parameterGridControl, Nothing)
        _parameterGridWrapper.AddCopyPasteMenu(gridMenu, True, False, False, False, True)

        _parameterGridControl.Size = New System.Drawing.Size(_parameterGridControl.Size.Width, _PARAMETER_MAX_HEIGHT)

        FormatGrid(_parameterGridControl, New ArrayList, New ArrayList, New ArrayList, _parameterGridWrapper)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Populate the value grid, in the top right corner of the plot screen
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub InitializeValueGrid()

        ' A new wrapper is created on every call. Repeated calls after ranking or table-column
        ' changes therefore rebuild the value grid's menu, formatting and sorting from the current
        ' checked column list.
        _valueGridWrapper = New GridWrapper(_valueGridControl, Nothing)

        Dim gridMenu As ContextMenu
        gridMenu = New ContextMenu

        ' The grid menu first receives Show Sensorgram(s), Include Cycle(s) and Exclude Cycle(s),
        ' followed by the copy items the wrapper appends.
        AddGridCustomMenu(gridMenu)

        _valueGridWrapper.AddCopyPasteMenu(gridMenu, True, False, False, False, True)

        Dim ColumnWidthList As New ArrayList
        Dim ColumnAlignList As New ArrayList
        Dim i As Integer
        '
        'add the column widths and alignments
        For i = 0 To _plotInstance.PlotSettings.ValueGridColumnListChecked.Count - 1
            ' One width and one alignment entry per checked column. For three checked columns both
            ' lists hold three entries, which FormatGrid needs because it formats columns only
            ' when the name and width counts match.
            ColumnWidthList.Add(VALUE_GRID_COLUMN_WIDTH)
            ColumnAlignList.Add(VALUE_GRID_ALIGN)
        Next
        '
        'format the grid
        FormatGrid(_valueGridControl, _plotInstance.PlotSettings.ValueGridColumnListChecked, ColumnWidthList, ColumnAlignList, _valueGridWrapper)
        '
        'Make the X-Value column sort ascending
        If _plotInstance.PlotSettings.ValueGridColumnListChecked.Count = 0 Then
            _valueGridWrapper.SetMultiColumnSortEnabled(False)
        Else
            ' Multi-column sort is switched off and on again, then column 1 is tagged ascending.
            ' SortedColumn = 1 is the column UpdateValueGrid passes to MultiColumnSort, so the
            ' first checked column becomes the starting sort key.
            _valueGridWrapper.SetMultiColumnSortEnabled(False)
            _valueGridWrapper.SetMultiColumnSortEnabled(True)
            _valueGridControl(0, 1).Tag = ListSortDirection.Ascending
            _plotInstance.PlotSettings.GridSortOrder = ListSortDirection.Ascending
            _plotInstance.PlotSettings.SortedColumn = 1
        End If
        '
        'hide the valuegrid if it's empty
        If _valueGridControl.ColCount = 0 Then
            ' With no checked columns FormatGrid leaves ColCount at 0, so the grid and its
            ' splitter are hidden. UpdateValueGrid then skips drawing.
            _verticalSplitter.Visible = False
            _valueGridControl.Visible = False
        Else
            _verticalSplitter.Visible = True
            _valueGridControl.Visible = True
        End If

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set up cell properties and add column headers to the plot grids
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub FormatGrid(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl, _
                             ByVal colNames As ArrayList, _
                             ByVal colWidths As ArrayList, _
                             ByVal colAlignment As ArrayList, _
                             ByVal theGridWrapper As GridWrapper)
        'this prevents the scrollbar form flickering back to the position it was originally when the gridwrapper sets ReadOnly=TRUE
        grid.ReadOnly = False

        'empty all cells in the grid after turning on updating of this grid, this improves performance as they are empty during a sort
        theGridWrapper.ClearCellsInGrid(True)
        '
        'remove the yellow tone used by syncfusion in their grids
        theGridWrapper.RemoveYellowishColorToneInHeaders()
        '
        theGridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        ' Header clicks cannot show hidden columns by double-clicking, and users cannot drag row
        ' heights.
        theGridWrapper.PreventRowHeightResize = True
        '
        'only for syncfusion bug-work-around
        If Not grid.CellModels.ContainsKey("ColumnHeaderCell") Then
            ' Registers Syncfusion's sortable header cell model once per grid. The ContainsKey
            ' check lets FormatGrid run repeatedly on the same grid.
            grid.CellModels.Add("ColumnHeaderCell", New Syncfusion.Windows.Forms.Grid.GridSortColumnHeaderCellModel(grid.Model))
        End If
        'set background color & prevent a column that is too small from collapsing to the point of vanishing
        theGridWrapper.SetBackgroundColor(Drawing.Color.White)
        ' Column resizing cannot shrink a column to zero width.
        theGridWrapper.ColumnsResizePreventZeroSizeColumns = True
        '
        'freeze it to make it possible to right click on the header to Show/Hide columns
        theGridWrapper.FreezeHeaderRows()
        '
        'allow undo in the grid
        grid.CommandStack.Enabled = True
        ' Undo is enabled for the grid's commands.
        grid.BorderStyle = BorderStyle.FixedSingle
        '
        'Don't show the header with the column names in the grid
        theGridWrapper.HideDefaultHeaderColumn(True)
        '
        'Set column and row size to avoid getting the scroll bars visible when adding data
        grid.DefaultColWidth = 50
        ' Default sizes for new columns and rows. The header row is set separately to 15 below.
        grid.DefaultRowHeight = 20
        '
        'Remove the check-boxes from the grid and make it look more like old Winform
        grid.SelectCellsMouseButtonsMask = MouseButtons.Left
        ' Only the left mouse button starts a cell selection.
        grid.HScroll = True
        ' The flags are OR-ed into the existing clipboard flags, so copying carries both cell text
        ' and styles in addition to whatever was already enabled.
        grid.Model.CutPaste.ClipboardFlags = grid.Model.CutPaste.ClipboardFlags Or Syncfusion.Windows.Forms.Grid.GridClipboardFlags.CopyText Or Syncfusion.Windows.Forms.Grid.GridClipboardFlags.CopyStyles
        ' Cells become active only on double-click.
        grid.ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.DblClickOnCell 'the cell is no longer active when user clicks on something else, (if this doesn't work, try to use other method in GridWrapper "DisableCellActivationExceptYellowOnes()")
        ' Drag-and-drop is turned off through the wrapper.
        theGridWrapper.DisableDragNDrop()
        '
        grid.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend Or _
                              Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Keyboard Or _
                              Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Shift Or _
                              Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Multiple Or _
                              Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Cell Or _
                              Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Table Or _
                              Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row

        ' Stays 0 unless names and widths have the same count, so mismatched lists produce a grid
        ' with no columns. colAlignment is indexed the same way and must have at least length
        ' entries.
        Dim length As Integer
        If colNames.Count = colWidths.Count Then
            length = colNames.Count
        End If

        Dim totalWidth As Integer
        ' Read-only is lifted while the header cells and column styles are written. The method
        ' sets it back at the end.
        grid.ReadOnly = False

        'Use Gridwrapper.BeginUpdate method to speed up the time it takes to populate
        theGridWrapper.BeginUpdate()

        ' ********************************************************
        ' Set number of columns and the column headers
        ' ********************************************************
        grid.RowCount = 0
        ' All data rows are removed. Only row 0, holding the headers, remains until
        ' UpdateValueGrid or UpdateParameterGrid sets RowCount.
        grid.ColCount = length
        grid.RowHeights.Item(0) = 15

        ' Grid columns start at 1 and the lists at 0: entry 0 of each list configures grid column
        ' 1.
        For i As Integer = 1 To length
            grid.Item(0, i).Text = CStr(colNames(i - 1))
            grid.ColWidths.Item(i) = CInt(colWidths(i - 1))
            grid.ColStyles.Item(i).HorizontalAlignment = CInt(colAlignment(i - 1))
        Next i

        ' ********************************************************
        ' Set the length of the grid and the width of each column
        ' ********************************************************
        totalWidth = grid.ColWidths.GetTotal(0, grid.ColCount)
        ' move bottom of Grid
        totalWidth = totalWidth + 4 + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
        ' Example: three 65-pixel columns give 195, plus column 0's width, plus 4, plus the scroll
        ' bar width. On a 400-pixel-wide window any total of 200 or more is clamped to 200, half
        ' the window.
        If totalWidth >= (Me.Width / 2) Then
            totalWidth = CType(Me.Width / 2, Integer)
        End If

        ' The grid width is set from the clamped total, so the grid never takes more than half the
        ' window at this point.
        grid.Width = totalWidth

        ' ********************************************************
        ' don't tab-out of parameter grid
        ' ********************************************************
        grid.WantTabKey = False

        'End the update computations in a way that get the current cell rectangle recalculated
        theGridWrapper.EndUpdate(True)

        ' Left read-only so users can select and copy but not type. Each update method lifts this
        ' while it writes and restores it afterwards.
        grid.ReadOnly = True
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set up properties of the Bchart (namely: Gridlines, Scale, AxisId, Autozoom) and
    ''' and configure chart custom menu and tootip
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub InitializeChart()

        ' Auto-scale value 3 is applied to the bottom, left and right axes by setting AxisId
        ' before each AxisAutoScale assignment. AxisId is left on Bottom at the end.
        With _bchart
            .AutoZoom = True
            .DlgScale = 1
            .DlgGridlines = 1
            .DlgLegend = 1
            .AxisId = AxisPosition.Bottom
            .AxisAutoScale = 3
            .AxisId = AxisPosition.Left
            .AxisAutoScale = 3
            .AxisId = AxisPosition.Right
            .AxisAutoScale = 3
            .AxisId = AxisPosition.Bottom
            .TabStop = False
        End With

        'Initialize Custom Menu
        InitializeChartCustomMenu()

        'Initialize Tooltip
        InitiateToolTipDelays()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set up chart custom menu
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub InitializeChartCustomMenu()
        'Set the AllowPopupMenu property to TRUE to use custom chart popup menu
        _bchart.AllowPopupMenu = True

        ' The menu is cleared first so this method can run more than once without adding each item
        ' again. The constructor reaches it both through InitializeChart and directly.
        ClearChartCustomMenu(_bchart)

        AddChartCustomMenuItem("Show Sensorgram", _CUSTOM_MENU_SENSORGRAM, True, _bchart)
        ' Point-specific items start hidden. _bchart_MouseDownEvent shows them only when a
        ' right-click lands on an item whose Tag contains a colon.
        SetChartCustomMenuVisible(_CUSTOM_MENU_SENSORGRAM, False, _bchart)

        AddChartCustomMenuItem("Exclude Cycle", _CUSTOM_MENU_EXCLUDE_CYCLE, True, _bchart)
        SetChartCustomMenuVisible(_CUSTOM_MENU_EXCLUDE_CYCLE, False, _bchart)
        AddChartCustomMenuItem("-", _CUSTOM_MENU_SEPARATOR_1, True, _bchart)
        AddChartCustomMenuItem("Labels", _CUSTOM_MENU_LABELS, True, _bchart)
        ' The Labels and Caption check marks mirror LabelsVisible and ShowCaption.
        ' _bchart_CustomMenu toggles these settings and updates the marks.
        SetChartCustomMenuChecked(_CUSTOM_MENU_LABELS, _plotInstance.PlotSettings.LabelsVisible, _bchart)


        AddChartCustomMenuItem("Caption", _CUSTOM_MENU_CAPTION, True, _bchart)
        SetChartCustomMenuChecked(_CUSTOM_MENU_CAPTION, _plotInstance.PlotSettings.ShowCaption, _bchart)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Configure tool menu button and add submenus
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub InitializeToolMenuButton()
        ' The Ranking... item is a local variable because nothing changes it after creation. Its
        ' Enabled state is fixed here from CreatedByPublishedMethod.
        Dim rankingMenuItem As New MenuItem

        _colorByMenuItem.Text = _TOOLS_MENU_COLOR_BY

        _curveFittingMenuItem.Text = _TOOLS_MENU_CURVE_FITTING

        _offMenuItem.Text = _CURVE_FITTING_OFF
        _linearMenuItem.Text = _CURVE_FITTING_LINEAR
        _parameterMenuItem.Text = _CURVE_FITTING_PARAMETER
        _showParameterMenuItem.Text = _SHOW_CURVEFITTING_PARAMETERS
        _fitByColorMenuItem.Text = _FIT_BY_COLORS

        ' Check marks are restored from the saved settings. With fitting on, the matching fitting
        ' function, Curve Parameters and Fit By Color follow the settings. With fitting off, Off
        ' is checked and Curve Parameters is disabled.
        If _plotInstance.PlotSettings.PlotFittedCurves = True Then
            Select Case _plotInstance.PlotSettings.FittingFunction
                Case FittingFunction.Linear : _linearMenuItem.Checked = True
                Case FittingFunction.Parameter : _parameterMenuItem.Checked = True
            End Select

            If _plotInstance.PlotSettings.ShowParameterGrid Then
                _showParameterMenuItem.Checked = True
            End If
            If _plotInstance.PlotSettings.FitByColors = True Then
                _fitByColorMenuItem.Checked = True
            Else
                _fitByColorMenuItem.Checked = False
            End If

        Else
            'default
            _offMenuItem.Checked = True
            _showParameterMenuItem.Enabled = False
        End If

        ' All five Curve Fitting items share one handler, which tells them apart by their Text.
        AddHandler _offMenuItem.Click, AddressOf CurveFittingMenuItem_Click
        AddHandler _linearMenuItem.Click, AddressOf CurveFittingMenuItem_Click
        AddHandler _parameterMenuItem.Click, AddressOf CurveFittingMenuItem_Click
        AddHandler _showParameterMenuItem.Click, AddressOf CurveFittingMenuItem_Click
        AddHandler _fitByColorMenuItem.Click, AddressOf CurveFittingMenuItem_Click

        rankingMenuItem.Text = _TOOLS_MENU_RANKING
        rankingMenuItem.Enabled = Not (_plotInstance.CreatedByPublishedMethod)
        AddHandler rankingMenuItem.Click, AddressOf RankingMenuItem_Click

        'build curve fitting submenu
        _curveFittingMenuItem.MenuItems.Add(_offMenuItem)
        ' Separators split the submenu into Off, the two fitting functions, Curve Parameters and
        ' Fit By Color.
        _curveFittingMenuItem.MenuItems.Add("-")
        _curveFittingMenuItem.MenuItems.Add(_linearMenuItem)
        _curveFittingMenuItem.MenuItems.Add(_parameterMenuItem)
        _curveFittingMenuItem.MenuItems.Add("-")
        _curveFittingMenuItem.MenuItems.Add(_showParameterMenuItem)
        _curveFittingMenuItem.MenuItems.Add("-")
        _curveFittingMenuItem.MenuItems.Add(_fitByColorMenuItem)

        _tableColumnsToolsMenuItem.Text = "Table Columns..."
        AddHandler _tableColumnsToolsMenuItem.Click, AddressOf TableColumnsToolsMenuItem_Click

        'add menuitems
        _toolsMenu.MenuItems.Add(_colorByMenuItem)
        _toolsMenu.MenuItems.Add(_curveFittingMenuItem)
        _toolsMenu.MenuItems.Add(rankingMenuItem)
        _toolsMenu.MenuItems.Add(_tableColumnsToolsMenuItem)

        'Add the Tools menu to the ToolMenu
        _toolMenuButton.Menu = _toolsMenu

        ' The same menu serves as the button's drop-down menu and its right-click menu.
        _toolMenuButton.ContextMenu = _toolsMenu
        ' Popup fires every time the menu opens, so ToolsMenu_Click rebuilds Color by from the
        ' variables of the current curve selection.
        AddHandler _toolsMenu.Popup, AddressOf ToolsMenu_Click

    End Sub

    Private Sub ToolButtonMenuConfig(ByVal linear As Boolean, ByVal parameter As Boolean, ByVal off As Boolean, ByVal showParameter As Boolean, ByVal theFittingFunction As FittingFunction)
        ' Applies one choice from the Curve Fitting submenu. Exactly the flags passed in are
        ' checked, and Curve Parameters is checked and enabled together with any fitting function.
        ' Choosing Off also clears Fit By Color. FittingFunction is always written, and the Off
        ' call passes Linear.
        _linearMenuItem.Checked = linear
        _parameterMenuItem.Checked = parameter
        _offMenuItem.Checked = off
        _showParameterMenuItem.Checked = showParameter
        _showParameterMenuItem.Enabled = showParameter

        _plotInstance.PlotSettings.ShowParameterGrid = showParameter

        If off = True And _plotInstance.PlotSettings.FitByColors = True Then
            _fitByColorMenuItem.Checked = False
            _plotInstance.PlotSettings.FitByColors = False
        End If

        _plotInstance.PlotSettings.PlotFittedCurves = Not off
        _plotInstance.PlotSettings.FittingFunction = theFittingFunction

    End Sub

#End Region

#Region " Public Properties "

    Friend Property ChartCurvesToSensorgramCurves() As Hashtable
        Set(ByVal Value As Hashtable)
            _chartCurvesToSensorgramCurves = Value
        End Set
        Get
            Return _chartCurvesToSensorgramCurves

        End Get
    End Property

    ''' <summary>
    ''' Gives other classes in the assembly direct access to the value grid.
    ''' </summary>
    Friend ReadOnly Property Table() As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return _valueGridControl
        End Get
    End Property

#End Region

#Region " Private Methods "

    Private Sub EnableControls(ByVal enableValue As Boolean)
        ' On re-enable, pending window messages are processed before the panels are enabled again.
        ' On disable, both panels are repainted at once, so the greyed state is visible during the
        ' long Plot call that follows.
        If (enableValue) Then
            Application.DoEvents()
        End If
        _mainPanel.Enabled = enableValue
        _itemPreviousNextPanel.Enabled = enableValue

        If (enableValue = False) Then
            Me._mainPanel.Refresh()
            Me._itemPreviousNextPanel.Refresh()
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Allows you to change the tooltip delays. Autoppopup delay is 5000, initial 1000, reshow 500
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub InitiateToolTipDelays()
        InitiateToolTipDelays(5000, 1000, 500)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Change tool tip delays
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub InitiateToolTipDelays(ByVal autoPopDelay As Integer, ByVal initialDelay As Integer, ByVal reshowDelay As Integer)
        ' Applied to the shared tooltip, so the delays affect every tooltip this window shows.
        _tooltip.AutoPopDelay = autoPopDelay
        _tooltip.InitialDelay = initialDelay
        _tooltip.ReshowDelay = reshowDelay
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Add tooltip to a chart
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub SetTooltip(ByVal toolTipText As String, ByVal chart As AxBchartLib.AxBchart)
        ' Replaces the tooltip text of the chart. An empty string, as passed by
        ' _bchart_MouseMoveEvent when nothing is hit, leaves no visible tip.
        _tooltip.SetToolTip(chart, toolTipText)
    End Sub

    Public Sub removeTooltip()
        _tooltip.RemoveAll()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clear the chart custom menu
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ClearChartCustomMenu(ByVal chart As AxBchartLib.AxBchart)
        chart.CustomMenuClear()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Add a menu item to the custom menu
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub AddChartCustomMenuItem(ByVal menuItemText As String, ByVal menuItemId As Integer, ByVal addAtTop As Boolean, ByVal chart As AxBchartLib.AxBchart)
        ' Wraps the chart's custom-menu call. The id is what later arrives as e.nID in
        ' _bchart_CustomMenu.
        chart.CustomMenuAdd(menuItemText, menuItemId, addAtTop)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Add a separator to the custom menu
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub AddChartCustomMenuSeparator(ByVal menuItemId As Integer, ByVal addAtTop As Boolean, ByVal chart As AxBchartLib.AxBchart)
        chart.CustomMenuAdd("-", menuItemId, addAtTop)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set menu item of custom menu to either visible or not
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SetChartCustomMenuVisible(ByVal menuItemId As Integer, ByVal isVisible As Boolean, ByVal chart As AxBchartLib.AxBchart)
        chart.CustomMenuVisible(menuItemId) = isVisible
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set menu item of custom menu to either enabled or not
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SetChartCustomMenuEnabled(ByVal menuItemId As Integer, ByVal isEnabled As Boolean, ByVal chart As AxBchartLib.AxBchart)
        chart.CustomMenuVisible(menuItemId) = isEnabled
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set menu item of custom menu to either checked or not
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SetChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal isChecked As Boolean, ByVal chart As AxBchartLib.AxBchart)
        ' Sets the check mark of a chart custom menu item by its id.
        chart.CustomMenuChecked(menuItemId) = isChecked
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Determine if the menu item of the custom menu is checked
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function IsChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal chart As AxBchartLib.AxBchart) As Boolean
        Return chart.CustomMenuChecked(menuItemId)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Add items to the custom grid menu
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub AddGridCustomMenu(ByRef theContexMenu As ContextMenu)
        ' All three handlers act on _selectedRowsTag, which _valueGridControl_MouseDown fills just
        ' before the menu is shown. The trailing separator divides these items from the copy items
        ' the wrapper appends.
        Dim showSensorgramMenuItem As New MenuItem
        Dim includeCycleMenuItem As New MenuItem
        Dim excludeCycleMenuItem As New MenuItem

        showSensorgramMenuItem.Text = "Show Sensorgram(s)"
        includeCycleMenuItem.Text = "Include Cycle(s)"
        excludeCycleMenuItem.Text = "Exclude Cycle(s)"

        AddHandler showSensorgramMenuItem.Click, AddressOf ShowSensorgramGridMenuItem_Click
        theContexMenu.MenuItems.Add(showSensorgramMenuItem)

        theContexMenu.MenuItems.Add("-")

        AddHandler includeCycleMenuItem.Click, AddressOf IncludeCycleGridMenuItem_Click
        theContexMenu.MenuItems.Add(includeCycleMenuItem)

        AddHandler excludeCycleMenuItem.Click, AddressOf ExcludeCycleGridMenuItem_Click
        theContexMenu.MenuItems.Add(excludeCycleMenuItem)

        theContexMenu.MenuItems.Add("-")
    End Sub

    Private Sub ShowSensorgramGridMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The Plot opens sensorgrams for the row tags gathered at the last right-click. Errors
            ' are shown in a dialog instead of being thrown.
            _plotInstance.ShowSensorgram(Me, _selectedRowsTag)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub IncludeCycleGridMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Controls are disabled while the Plot changes the include state, and Finally
            ' re-enables them even when the call throws.
            EnableControls(False)
            _plotInstance.SetCurvesIncludeState(_selectedRowsTag, True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            EnableControls(True)
        End Try


    End Sub

    Private Sub ExcludeCycleGridMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Same as including, but marks the selected rows' cycles as excluded.
            EnableControls(False)
            _plotInstance.SetCurvesIncludeState(_selectedRowsTag, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            EnableControls(True)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This routine sets the label on the chart
    ''' </summary>
    ''' <param name="labelPosition"> Where: see the LabelPosition enumeration</param>
    ''' <param name="labelOrientation">What angle: see LabelOrientation enumeration</param>
    ''' <param name="labelText">the text to be displayed</param>
    ''' -----------------------------------------------------------------------------
    Private Sub SetChartLabel(ByVal labelPosition As LabelPosition, ByVal labelOrientation As LabelOrientation, ByVal labelText As String, ByVal chart As AxBchartLib.AxBchart)
        ' LabelId selects which label the next two assignments write to, so these three lines must
        ' stay in this order.
        chart.LabelId = labelPosition
        chart.LabelOrientation = labelOrientation
        chart.LabelText = labelText
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Sets up the label placement for the x-axis
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SetXAxisLabels(ByVal axisTitle As String, ByVal axisUnit As String)
        ' The axis title is centered below the axis and the unit sits at the bottom right.
        SetChartLabel(LabelPosition.CenterBottom, LabelOrientation.Horizontal, axisTitle, _bchart)
        SetChartLabel(LabelPosition.RightBottom, LabelOrientation.Horizontal, axisUnit, _bchart)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Sets up the label placement for the y-axis
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SetYAxisLabels(ByVal axisTitle As String, ByVal axisUnit As String)
        ' The y title runs bottom-up on the left side, and its unit sits horizontally at the top
        ' left.
        SetChartLabel(LabelPosition.LeftCenter, LabelOrientation.VerticalBottomUp, axisTitle, _bchart)
        SetChartLabel(LabelPosition.LeftTop, LabelOrientation.Horizontal, axisUnit, _bchart)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set the title label
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SetTitleLabel(ByVal title As String)
        ' Writes the title text at the top center. UpdateChart passes an empty string when
        ' ShowCaption is off.
        SetChartLabel(LabelPosition.CenterTop, LabelOrientation.Horizontal, title, _bchart)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clear all points in chart
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ClearChart()
        Dim rc As Integer

        ' Removes all curves, points and cursors in turn. A negative return code becomes a
        ' BChartException, which UpdateChart catches and reports.
        rc = BChart5.cCrvDeleteAll(_bchart.lChart)
        If rc < 0 Then Throw New BChartException("cCrvDeleteAll", rc)

        rc = BChart5.cPointRemoveAll(_bchart.lChart)
        If rc < 0 Then Throw New BChartException("cPointRemoveAll", rc)

        rc = BChart5.cCursorDeleteAll(_bchart.lChart)
        If rc < 0 Then Throw New BChartException("cCursorDeleteAll", rc)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Converts the point to an item on the chart 
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub CoordinatesToPoint(ByVal xCoordinate As Integer, ByVal yCoordinate As Integer, ByRef point As IbcPointItem, ByVal chart As AxBchartLib.AxBchart)
        Dim rc As Integer

        ' Asks the chart which item lies at the given screen position. The item comes back through
        ' the ByRef point, and callers test it for Nothing. Only negative return codes throw here.
        rc = BChart5.cPt2Point(chart.lChart, xCoordinate, yCoordinate, point)
        If rc < 0 Then Throw New BChartException("cPt2Point", rc)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Adds a point to the chart
    ''' </summary>
    ''' <param name="point"></param>
    ''' -----------------------------------------------------------------------------
    Public Sub AddPointToChart(ByVal point As IbcPointItem)
        Dim rc As Integer

        ' The PlotPoint object itself is handed to the chart. _bchart_MouseDownEvent casts a hit
        ' item back to PlotPoint, and UpdateChart sets visibility on the point after adding it.
        rc = BChart5.cPointAdd(_bchart.lChart, point)
        If rc < 0 Then Throw New BChartException("cPointAdd", rc)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	This Function creates a bullet marked point 
    '''   with lines that gets shown in the legend box
    ''' </summary>
    ''' <param name="curveName"> the text to be shown in the legend box</param>
    ''' <param name="markerStyle">the shape marker </param>
    ''' <param name="markerSize"> the size of the marker in screen units</param>
    ''' <param name="lineStyle"> the linestyle </param>
    ''' <param name="lineWidth">the width of the line in screen units </param>
    ''' <param name="markerColor">the color of the marker and the line</param>
    ''' <returns>The curve handle</returns>
    ''' -----------------------------------------------------------------------------
    Private Function CreateLegendCurve(ByVal curveName As String, ByVal markerStyle As MarkerStyle, ByVal markerSize As Integer, ByVal lineStyle As LineStyle, _
                                       ByVal lineWidth As Integer, ByVal markerColor As Drawing.Color, ByVal chart As AxBchartLib.AxBchart) As Integer
        Dim rc, hCurve As Integer

        ' A legend-only curve. UpdateChart creates it with no points, LineStyle.Null and width 0,
        ' so only the marker and name show in the legend. The color passes through RGB, so only
        ' red, green and blue are used and alpha is dropped.
        hCurve = BChart5.cCrvCreate(chart.lChart, curveName, markerStyle, _
                                              markerSize, lineStyle, lineWidth, RGB(markerColor.R, markerColor.G, markerColor.B))
        If hCurve < 0 Then Throw New BChartException("cCrvCreate", hCurve)

        rc = BChart5.cCrvSetMarker(chart.lChart, hCurve, markerStyle, markerSize, RGB(markerColor.R, markerColor.G, markerColor.B))
        If rc < 0 Then Throw New BChartException("cCrvSetMarker", rc)

        ' The curve is marked to appear in the legend.
        rc = BChart5.cCrvShowInLegend(chart.lChart, hCurve, True)
        If rc < 0 Then Throw New BChartException("cCrvShowInLegend", rc)

        ' Export is turned off for this dummy curve, so it carries no data into exports.
        rc = BChart5.cCrvSetAllowExport(chart.lChart, hCurve, False)
        If rc < 0 Then Throw New BChartException("cCrvSetAllowExport", rc)

        Return hCurve
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This Function creates a bullet marked point 
    ''' with lines .
    '''      This routine limits the range to be plotted to the minimum and maximum 
    '''      given values
    ''' </summary>
    ''' <param name="curveExpression">The function of the mathematical curve</param>
    ''' <param name="curveName">The text to be shown in the legend box;</param>
    ''' <param name="markerStyle">the shape marker</param>
    ''' <param name="markerSize">The size of the marker in screen units</param>
    ''' <param name="lineStyle">The linestyle</param>
    ''' <param name="lineWidth">The width of the line in screen units;</param>
    ''' <param name="minValue">The Minimum X value</param>
    ''' <param name="maxValue">The Maximum X value</param>
    ''' <param name="markerColor">The color of the marker and the line</param>
    ''' <returns>The curve handle</returns>
    ''' -----------------------------------------------------------------------------
    Private Function CreateExpressionCurve(ByVal curveExpression As String, ByVal curveName As String, _
                ByVal markerStyle As MarkerStyle, ByVal markerSize As Integer, _
                ByVal lineStyle As LineStyle, ByVal lineWidth As Integer, _
                ByVal minValue As Double, ByVal maxValue As Double, ByVal markerColor As Drawing.Color, _
                ByVal showInLegend As Boolean, ByVal chart As AxBchartLib.AxBchart) _
                As Integer
        Dim rc, hCurve As Integer

        ' Draws the fitted expression only between minValue and maxValue. A negative handle is an
        ' error code and raises a BChartException.
        hCurve = BChart5.cCrvExprCreate(chart.lChart, curveName, curveExpression, _
                minValue, maxValue, lineStyle, lineWidth, RGB(markerColor.R, markerColor.G, markerColor.B))
        If hCurve < 0 Then Throw New BChartException("cCrvExprCreate", hCurve)

        ' UpdateChart passes False here, so fitted curves stay out of the legend.
        rc = BChart5.cCrvShowInLegend(chart.lChart, hCurve, showInLegend)
        If rc < 0 Then Throw New BChartException("cCrvShowInLegend", rc)

        Return hCurve
    End Function

    Friend Sub UpdateChartName()
        ' Writes the plot name as the title whatever ShowCaption says. UpdateChart applies that
        ' flag on its next redraw.
        SetTitleLabel(_plotInstance.PlotSettings.PlotName)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Draws the ranking line. 
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function CreateRankingLine(ByVal yValue As Double, ByVal clr As Drawing.Color) As Integer
        Dim rc, hCursor As Integer

        ' Creates a cursor and moves it to x 0 and the given y, which forms the horizontal ranking
        ' line. The handle is returned so DrawRankingLines can delete it and key its label by it.
        hCursor = BChart5.cCursorCreate(_bchart.lChart, 2, RGB(System.Drawing.Color.Red.R, System.Drawing.Color.Red.G, System.Drawing.Color.Red.B))
        If hCursor < 0 Then Throw New BChartException("cCursorCreate", hCursor)

        rc = BChart5.cCursorMove(_bchart.lChart, hCursor, 0, yValue)
        If rc < 0 Then Throw New BChartException("cCursorMove", rc)

        Return hCursor
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Draws the ranking label (Value = xx)
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function CreateRankingLabel(ByVal yValue As Double, ByVal clr As Drawing.Color, ByVal rankingLineHandle As Integer) As bcPointItem
        Dim rc As Integer
        Dim point As bcPointItem = New bcPointItemClass

        ' The label's Tag is the cursor handle as invariant text, which ties it to its line in
        ' _rankingLinesCollection. Because it has no colon, right-clicking the label does not show
        ' the point menu items.
        point.Tag = rankingLineHandle.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
        ' The value uses the current culture: 12.5 shows as "Value = 12,5" where the culture uses
        ' a decimal comma.
        point.Data.Label = "Value = " & yValue.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
        ' ItemData 0 keeps the label out of the hover tooltips, which _bchart_MouseMoveEvent shows
        ' only for items with ItemData 1.
        point.ItemData = 0
        ' Only y is set here. _bchart_ScaleChange fills in x from the current x scale and the
        ' measured text width.
        point.y = yValue
        point.LabelPlacement = piLabelPlacement.piLblplaceRightTop
        point.LabelOrientation = piLabelOrientation.piLblorientHorizontal
        point.Data.Style.MarkerStyle = psMarkerStyle.psMsNone
        ' The font color is set from clr's red, green and blue, converted to the unsigned value
        ' the style expects.
        point.Data.Style.FontColor = Convert.ToUInt32(RGB(clr.R, clr.G, clr.B))

        rc = BChart5.cPointAdd(_bchart.lChart, point)
        If rc < 0 Then Throw New BChartException("cPointAdd", rc)

        Return point
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''  Updatates the dialog of the curve selection and the variables
    ''' </summary>
    ''' <remarks>W-2474: Changed the DataSelection setup parameters.</remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub UpdateCurveSelectionBox()
        ' Requeries the available curves for the current x and y report points, drops selected
        ' names that are no longer available, and refills the curve picker. The picker's column,
        ' sort and selection are not touched here; UpdateGridsAndChart applies the selection
        ' afterwards.
        Dim availableCurveName As String
        Dim kw As Dictionary(Of String, Object)
        Dim selection As DataSelection = New DataSelection
        Dim curveType As CurveType
        Dim curvesToRemove As Specialized.StringCollection = New Specialized.StringCollection
        Dim curveName As String

        'add the curve names which could be added
        selection.AddReportPoint(_plotInstance.PlotSettings.YAxisReportPointName)
        ' Both axis report points go into the selection that
        ' PopulateAvaliableCurvesAndReportPointsAndVariables uses to rebuild the available lists.
        selection.AddReportPoint(_plotInstance.PlotSettings.XAxisReportPointName)
        _plotInstance.PlotSettings.PopulateAvaliableCurvesAndReportPointsAndVariables(_plotInstance, selection, False)

        'update the curve selectionbox
        _curveNameSelectBox.ClearItems()

        'copy all selected curve names which isn't available anymore into seperate list
        For Each curveName In _plotInstance.PlotSettings.SelectedCurveNames
            ' Names are collected first and removed afterwards, because removing items from
            ' SelectedCurveNames while a For Each runs over it would throw.
            If Not _plotInstance.PlotSettings.AvailableCurveNames.Contains(curveName) Then
                curvesToRemove.Add(curveName)
            End If
        Next

        'remove all selected curve names which isn't available anymore
        If curvesToRemove.Count > 0 Then
            Dim enumerator As Specialized.StringEnumerator = curvesToRemove.GetEnumerator
            Dim curveToRemove As String

            While enumerator.MoveNext
                curveToRemove = enumerator.Current
                _plotInstance.PlotSettings.SelectedCurveNames.Remove(curveToRemove)
            End While
        End If

        'update the dialog box
        For Each availableCurveName In _plotInstance.PlotSettings.AvailableCurveNames
            ' With a non-empty FilteredCurveTypes, a curve is listed only when its curve type's
            ' enum name is in that list. With an empty filter every available name is listed.
            If _plotInstance.PlotSettings.FilteredCurveTypes.Count > 0 Then

                ' get curveType
                curveType = _plotInstance.DataReader.GetCurveTypeFromCurveName(availableCurveName)

                If _plotInstance.PlotSettings.FilteredCurveTypes.Contains(curveType.ToString) Then
                    kw = New Dictionary(Of String, Object)
                    kw.Add("Curve Name", availableCurveName)
                    _curveNameSelectBox.AddItem(kw)
                End If
            Else
                kw = New Dictionary(Of String, Object)
                kw.Add("Curve Name", availableCurveName)
                _curveNameSelectBox.AddItem(kw)
            End If
        Next


    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''Updates all Grids on the screen and redraws the chart.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Friend Sub UpdateGridsAndChart()
        ' Sequence: apply the saved curve selection to the picker, copy the picker selections into
        ' PlotSettings, set the bar captions, have the Plot rebuild its points, then draw the
        ' chart, the value grid and the parameter grid in that order.
        Dim CurveNames As ArrayList = New ArrayList
        Dim CycleTypes As ArrayList = New ArrayList

        Try
            ' Same restore-or-first rule as InitializePreviousNextDialogs, so a saved selection
            ' with names that cannot be set falls back to the first curve.
            If _plotInstance.PlotSettings.SelectedCurveNames.Count > 0 Then
                _curveNameSelectBox.SetSelection(_plotInstance.PlotSettings.SelectedCurveNames)
            Else
                _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
            End If
        Catch ex As Exception
            _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
        End Try

        ' In result mode the picker selections are not copied for this one call. The flag is
        ' reset, so the next call copies them again.
        If _plotInstance.PlotSettings.ResultMode = False Then
            CurveNames = _curveNameSelectBox.GetSelection
            CycleTypes = _cycleTypeSelectBox.GetSelection

            ' SelectedCycleTypes is a flag value rebuilt from zero. Each selected name is parsed
            ' as a CycleASP member and OR-ed in: if two selected types had the values 1 and 4, the
            ' setting becomes 5. A name that is not a CycleASP member makes Enum.Parse throw.
            _plotInstance.PlotSettings.SelectedCycleTypes = 0

            _plotInstance.PlotSettings.SelectedCurveNames.Clear()

            Dim CSElement As String
            Dim CA As CycleASP

            For Each CSElement In CycleTypes
                CA = CType(System.Enum.Parse(GetType(CycleASP), CSElement.Trim), CycleASP)
                _plotInstance.PlotSettings.SelectedCycleTypes = _plotInstance.PlotSettings.SelectedCycleTypes Or CA
            Next

            ' The picker's selection list becomes the setting's list of selected curve names.
            _plotInstance.PlotSettings.SelectedCurveNames = CurveNames

        Else
            _plotInstance.PlotSettings.ResultMode = False
        End If

        ' Captions use the cycle types reported by the Plot. If no curve or no cycle type is
        ' selected, the captions keep their previous text.
        CycleTypes = _plotInstance.GetCycleTypesAsArraylist

        If _plotInstance.PlotSettings.SelectedCurveNames.Count > 0 And CycleTypes.Count > 0 Then
            SetSpinSelectCaptions(_plotInstance.PlotSettings.SelectedCurveNames, CycleTypes, _
                    _plotInstance.PlotSettings.XAxisVariableName, _plotInstance.PlotSettings.SelectedVariableValues)
        End If

        'set up the plotpoints for the selected curvenames and variables
        _plotInstance.CreatePlotPoints()

        'update the gui
        UpdateChart()
        ' Draws the grid after the chart. Its Ranking column refills the Plot's ranked lists that
        ' PrintChart reads.
        UpdateValueGrid()
        UpdateParameterGrid()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' the ValueGrid object is inserted in the _plotInstance and is drawn 
    '''   here.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub UpdateValueGrid()
        ' setup grid and set initial dimensions
        If _plotInstance.PlotSettings.ValueGridColumnListChecked.Count <> 0 Then

            ' Nothing is drawn when no columns are checked, since InitializeValueGrid has hidden
            ' the grid then. Otherwise the grid is refilled between BeginUpdate and EndUpdate, and
            ' Finally restores read-only and ends the update even when a fill routine throws.
            With _valueGridControl
                'this prevents the scrollbar form flickering back to the position it was originally when the gridwrapper sets ReadOnly=TRUE
                .BeginUpdate()
                Try
                'performance improvements
                .ReadOnly = False
                ' The old rows are removed before one row per plot point is created. The fill
                ' routines below then write from row 1 downwards.
                .RowCount = 0
                .RowCount = _plotInstance.PlotPoints.Count

                Dim columnIndex As Integer
                Dim column As String
                columnIndex = 1

                ' ********************************************************
                ' Resizes the grid according to the fill that we will do
                ' below
                ' ********************************************************
                For Each column In _plotInstance.PlotSettings.ValueGridColumnListChecked
                    ' Each checked column name picks a fill routine. Any name other than the four
                    ' fixed ones is treated as a keyword. Columns are filled in checked-list order
                    ' starting at grid column 1, matching the header order FormatGrid wrote from
                    ' the same list.
                    Select Case column

                        Case "X-Value"
                            FillValueGridColumnXValue(columnIndex)

                        Case "Y-Value"
                            FillValueGridColumnYValue(columnIndex)

                        Case "Ranking"
                            FillValueGridColumnRanking(columnIndex)

                        Case "Cycle Number"
                            FillValueGridColumnCycleNumber(columnIndex)

                        Case Else
                            FillValueGridColumnKeyword(columnIndex, column)

                    End Select

                    columnIndex = columnIndex + 1
                Next

                Dim row As Integer
                Dim point As PlotPoint

                ' ********************************************************
                ' Set up the row tags and put strikethrough on any inactive 
                ' cycles.  This code has to be separated from the above
                ' code because the finalisation code below (such as
                ' sorting, setting table cell min width, setting row 
                ' properties) all have to be done AFTER you lay the
                ' tags in the cells and more importantly, any fonts in 
                ' the cells are grid fonts that are set by default. If any
                ' cells don't have font specified, all cells get the
                ' grid's default font
                ' ********************************************************
                row = 1
                ' The fixed-column fill routines write the plot points in order from row 1, so at
                ' this point row n holds point n. The Tag set on column 1 travels with the row
                ' through the sort below, and later code uses it to find the row's point.
                For Each point In _plotInstance.PlotPoints
                    .Item(row, 1).Tag = point.Tag
                    ' Rows whose cycle is excluded are struck out in red. UpdateChart hides the
                    ' same points on the chart.
                    If Not (_plotInstance.IsCycleIncluded(point.FileNumber, point.CycleNumber)) Then
                        .RowStyles.Item(row).Font.FontStyle = FontStyle.Strikeout
                        .RowStyles.Item(row).TextColor = Drawing.Color.Red
                    End If
                    row = row + 1
                Next

                ' Sorted ascending on SortedColumn only after the tags and row styles are in
                ' place.
                _valueGridWrapper.MultiColumnSort(True, _plotInstance.PlotSettings.SortedColumn, ListSortDirection.Ascending)

                ' Setting the width of the columns according to the content
                ' using the method in the GridWrapper
                _valueGridWrapper.ResizeColumnsToFitContents(0, 0, .RowCount, .ColCount, True, False)

                Dim totalWidth As Integer
                ' ********************************************************
                ' Set the length of the grid
                ' ********************************************************
                totalWidth = .ColWidths.GetTotal(0, .ColCount)
                ' move bottom of Grid
                totalWidth = totalWidth + 4 + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
                ' Same rule as FormatGrid: the grid is never wider than half the window.
                If totalWidth >= (Me.Width / 2) Then
                    totalWidth = CType(Me.Width / 2, Integer)
                End If

                .Width = totalWidth
                Finally
                ' Runs on success and on error, so the grid always ends read-only and the update
                ' is always closed.
                .ReadOnly = True

                'End the update computations in a way that get the current cell rectangle recalculated
                Me._valueGridControl.EndUpdate()
                End Try

                'somehow Refresh must be done not to lose the rect selection wrongly shown on screen
                _valueGridControl.Refresh()

            End With
        End If

    End Sub

#Region " FillValueGridColumnXXX-methods "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Extracts the X value from each point and populates the grid with it
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub FillValueGridColumnXValue(ByVal columnIndex As Integer)
        ' For report-point-versus-variable plots the x column shows the keyword value. Numerical
        ' keywords are parsed as Double with the invariant culture, so the text "2.5" becomes 2.5
        ' whatever the user's culture; other keywords stay text. Other plot types show point.x.
        Dim gridControl As Syncfusion.Windows.Forms.Grid.GridControl = _valueGridControl

        'Callisto-4496 Decimal separator in plot
        Dim point As PlotPoint
        Dim row As Integer = 1
        For Each point In _plotInstance.PlotPoints
            If _plotInstance.PlotSettings.PlotType = PlotType.ReportPointVsVariable Then
                If point.IsKeyWordNumerical Then
                    gridControl.Item(row, columnIndex).CellValue = Double.Parse(point.KeyWordValue, System.Globalization.NumberFormatInfo.InvariantInfo)
                Else
                    gridControl.Item(row, columnIndex).CellValue = point.KeyWordValue
                End If
            Else
                gridControl.Item(row, columnIndex).CellValue = CDbl(point.x)
            End If

            row = row + 1
        Next point

        ' For report-point-versus-report-point plots the format follows the x response type: G4
        ' for slope and MW adjusted responses, F1 otherwise. Variable plots get an empty format
        ' string.
        Select Case _plotInstance.PlotSettings.PlotType
            Case PlotType.ReportPointVsVariable
                'sets the format
                _valueGridWrapper.SetColumnNumericalFormat(columnIndex, "")

            Case PlotType.ReportPointVsReportPoint

                Select Case _plotInstance.PlotSettings.XAxisResponseType

                    Case _SLOPE_TEXT, "MW Adjusted Response"
                        _valueGridWrapper.SetColumnNumericalFormat(columnIndex, _CUSTOM_FORMAT_VARIABLE_RURS_SLOPE)

                    Case Else
                        _valueGridWrapper.SetColumnNumericalFormat(columnIndex, _CUSTOM_FORMAT_VARIABLE_RR)

                End Select
        End Select

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Extracts the Y value from each point and populates the grid with it
    ''' </summary>
    ''' <param name="columnIndex"></param>
    ''' -----------------------------------------------------------------------------
    Private Sub FillValueGridColumnYValue(ByVal columnIndex As Integer)
        ' y values are written from row 1 down, one per plot point. The column format then follows
        ' the y response type: G4 for slope and MW adjusted responses, F1 otherwise.
        Dim gridControl As Syncfusion.Windows.Forms.Grid.GridControl = _valueGridControl
        Dim row As Integer

        Dim point As PlotPoint
        row = 1
        For Each point In _plotInstance.PlotPoints
            gridControl.Item(row, columnIndex).CellValue = CDbl(point.y)
            row = row + 1
        Next point

        Select Case _plotInstance.PlotSettings.YAxisResponseType
            Case _SLOPE_TEXT, "MW Adjusted Response"
                _valueGridWrapper.SetColumnNumericalFormat(columnIndex, _CUSTOM_FORMAT_VARIABLE_RURS_SLOPE)

            Case Else
                _valueGridWrapper.SetColumnNumericalFormat(columnIndex, _CUSTOM_FORMAT_VARIABLE_RR)

        End Select

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Extracts the Ranking value from each point and populates the grid with it
    ''' </summary>
    ''' <param name="columnPosition"></param>
    ''' -----------------------------------------------------------------------------
    Private Sub FillValueGridColumnRanking(ByVal columnPosition As Integer)
        ' Classifies each point's y against the ranking limits, writes High, Medium or Low, and
        ' records the point's x text in the Plot's matching list.
        Dim gridControl As Syncfusion.Windows.Forms.Grid.GridControl = _valueGridControl
        Dim pt As PlotPoint
        Dim jj As Integer
        Dim x As String
        Dim y1, y2 As Double

        ' The Plot's three ranked lists are emptied and refilled here. PrintChart's ranking text
        ' therefore reflects the last time a Ranking column was filled.
        _plotInstance.RankedAsHigh.Clear()
        _plotInstance.RankedAsLow.Clear()
        _plotInstance.RankedAsMedium.Clear()

        jj = 1
        For Each pt In _plotInstance.PlotPoints
            ' The x value is used to keep track of the rankings in the parameter
            ' grid. the updateChart() function will look to the parameterGrid to
            ' get the points for setting and drawing the cursors.  
            If _plotInstance.PlotSettings.PlotType = PlotType.ReportPointVsVariable Then
                ' The x text recorded per point is the keyword value for variable plots and x as
                ' text otherwise. GetRankedVariables later joins or compresses these strings.
                x = pt.KeyWordValue
            Else
                x = pt.x.ToString
            End If

            'local validation
            y2 = _plotInstance.PlotSettings.HighRankingValue

            ' With one ranking line both limits equal the high value, so Medium cannot occur: y at
            ' or above it is High, and y below it is Low.
            If _plotInstance.PlotSettings.RankingType = RankingType.One Then
                y1 = y2
            Else
                y1 = _plotInstance.PlotSettings.LowRankingValue
            End If

            ' The limits are checked inside the loop. Invalid limits therefore throw on the first
            ' point, while an empty point list is not checked at all.
            If y1 > y2 Then
                Throw New Solrato.ExceptionManagement.SolratoException("(Plot grid) The ranking values are invalid : [ Low Limit > High Limit ]")
            End If

            ' With high 10 and low 5, y of 12 or 10 is High, 7 or 5 is Medium, and 4 is Low.
            ' Values at the low limit count as Medium because only values below it are Low.
            If pt.y >= y2 Then
                gridControl.Item(jj, columnPosition).CellValue = "High"
                _plotInstance.RankedAsHigh.Add(x)
            ElseIf pt.y < y1 Then
                gridControl.Item(jj, columnPosition).CellValue = "Low"
                _plotInstance.RankedAsLow.Add(x)
            Else
                gridControl.Item(jj, columnPosition).CellValue = "Medium"
                _plotInstance.RankedAsMedium.Add(x)
            End If

            jj = jj + 1
        Next pt

        _valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Extracts the CycleNumber from each point and populates the grid with it
    ''' </summary>
    ''' <param name="columnPosition"></param>
    ''' -----------------------------------------------------------------------------
    Private Sub FillValueGridColumnCycleNumber(ByVal columnPosition As Integer)
        ' Writes each point's cycle number, one per row from row 1, with an empty column format.
        Dim gridControl As Syncfusion.Windows.Forms.Grid.GridControl = _valueGridControl
        Dim pt As PlotPoint
        Dim jj As Integer

        jj = 1
        For Each pt In _plotInstance.PlotPoints
            gridControl.Item(jj, columnPosition).CellValue = pt.CycleNumber
            jj = jj + 1
        Next pt

        _valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Extracts any keywords for the point and insert the value of the keyword
    ''' in the value grid
    ''' </summary>
    ''' <param name="columnPosition"></param>
    ''' <param name="keyword"></param>
    ''' -----------------------------------------------------------------------------
    Public Sub FillValueGridColumnKeyword(ByVal columnPosition As Integer, ByVal keyword As String)
        ' Unlike the other fill routines, this walks the reader's report points instead of
        ' PlotPoints. The Plot's GetPointFor... helpers report through addedNewKeyword whether a
        ' report point produced a plot point. Only then is a cell written and gridRow advanced, so
        ' rows fill in the order the helpers produce points.
        Dim pt As PlotPoint = Nothing
        Dim i As Integer
        Dim addedNewKeyword As Boolean
        Dim gridRow As Integer
        Dim cycleNumberToKeywordHash As Hashtable
        Dim keywordName As String
        Dim keywordValue As String
        Dim keywordValueDouble As Double

        Dim keySel As DataSelection = New DataSelection
        Dim gridControl As Syncfusion.Windows.Forms.Grid.GridControl = _valueGridControl
        Dim plotSetting As PlotSettings = _plotInstance.PlotSettings
        Dim reader As DataReader = _plotInstance.DataReader

        'configure the data selection object so reading of keywords will become a lot faster
        keySel.AddCurve(plotSetting.ConvertArrayListToStringArrayList(plotSetting.SelectedCurveNames))
        ' Narrows the reader query to the selected curves and cycle types, and to the report
        ' points on the axes. For report-point-versus-report-point plots the same point on both
        ' axes is added once.
        keySel.AddCycleASP(plotSetting.SelectedCycleTypes)

        If (plotSetting.PlotType = PlotType.ReportPointVsVariable) Then
            keySel.AddReportPoint(plotSetting.YAxisReportPointName)
        ElseIf (plotSetting.PlotType = PlotType.ReportPointVsReportPoint) Then
            keySel.AddReportPoint(plotSetting.XAxisReportPointName)
            If (plotSetting.YAxisReportPointName <> plotSetting.XAxisReportPointName) Then
                keySel.AddReportPoint(plotSetting.YAxisReportPointName)
            End If
        End If

        'Loop which inserts the keyword of the point
        gridRow = 1
        i = 1
        ' i, pt and this table are passed to GetPointForReportPointVsVariable on every iteration,
        ' so any state the helper keeps in them carries over from one report point to the next.
        cycleNumberToKeywordHash = New Hashtable

        Dim listReportPoints As List(Of ReportPointItem) = reader.GetReportPoints(keySel)

        For Each repPoint As ReportPointItem In listReportPoints

            Select Case plotSetting.PlotType
                Case PlotType.ReportPointVsVariable
                    _plotInstance.GetPointForReportPointVsVariable(repPoint, pt, addedNewKeyword, i, cycleNumberToKeywordHash)

                Case PlotType.ReportPointVsReportPoint
                    _plotInstance.GetPointForReportPointVsReportPoint(repPoint, pt, addedNewKeyword)
            End Select

            If (addedNewKeyword) Then

                'W-3556 Keywords simply becomes missing for the keywords 
                'that only appeared in one of the result files (meaning that Sample_x_Ligand or Sample_Sample 
                'as well as N_Conc cannot be plotted when having multiple injections having different ligand names)
                If (_plotInstance.PlotSettings.Variables.MultipleSampleInjections(_plotInstance.PlotSettings.SelectedCurveNamesAsListOfString, reader)) Then
                    ' The keyword is renamed only when the selected curves have several sample
                    ' injections, and only for the names Sample and Ligand.
                    If (keyword = "Sample") Then
                        keyword = "Sample_1_Sample"
                    ElseIf (keyword = "Ligand") Then
                        keyword = "Sample_1_Ligand"
                    End If
                End If

                ' Converts the display name to the real keyword name. Names listed in
                ' KeywordsToRename skip the variable-level lookup and keep their configured name.
                keywordName = PlotConfigSettings.GetRealKeywordName(keyword)

                'JIRA-Callisto-7178, [Invalid].File, when using a MultipleEvaluationWatchDirectory
                'Forcing special treatment for keywords to rename
                If Not (PlotConfigSettings.KeywordsToRename.Contains(keywordName)) Then
                    keywordName = plotSetting.Variables.GetRealName(keywordName)
                End If

                Dim KWitem As KeywordItem = repPoint.Curve.KeyWords.Item(keywordName)

                ' A keyword missing from the curve leaves its cell empty but still takes its row.
                ' Numerical keywords are stored as Double when they parse with the invariant
                ' culture and left empty otherwise; other keywords are stored as text.
                If Not KWitem Is Nothing Then
                    keywordValue = KWitem.Value
                    If (reader.NumericalKeywordNames.Contains(keywordName)) Then
                        If (Double.TryParse(keywordValue, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, keywordValueDouble)) Then
                            gridControl.Item(gridRow, columnPosition).CellValue = keywordValueDouble
                        End If
                    Else
                        gridControl.Item(gridRow, columnPosition).CellValue = keywordValue
                    End If
                End If

                gridRow = gridRow + 1
            End If
        Next

        _valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")

    End Sub

#End Region 'FillValueGridColumnXXX-methods

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Updates the chart with the most current point and lines in _plotInstance.plotpoints
    '''     and _plotInstance.fittedCurves
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub UpdateChart()
        ' Redraws the chart from the Plot's current state. It clears the chart, sets the titles
        ' and axis units, adds the legend curves, points, fitted curves and ranking lines, then
        ' rescales. AutoRedraw stays off throughout and Finally turns it back on, including after
        ' the early Return.
        Dim xUnit As String
        Dim yUnit As String
        Dim AxisTitle As String
        Dim i, j As Integer
        Dim ptr As PlotPoint
        Dim fittedRecord As FittedCurveItem

        Try
            _bchart.AutoRedraw = False

            ' Clearing removes all curves, points and cursors, so every later step of this method
            ' starts from an empty chart.
            ClearChart()
            If _plotInstance.PlotSettings.ShowCaption = True Then
                SetTitleLabel(_plotInstance.PlotSettings.PlotName)
            Else
                SetTitleLabel("")
            End If

            ' For concentration x axes all result files must use file 1's unit. At the first file
            ' that differs, the chart shows only a message, the legend is hidden, and drawing
            ' stops right after the clear.
            Dim concUnit As String = _plotInstance.DataReader.GetConcentrationUnit(1, Nothing)

            If _plotInstance.PlotSettings.XAxisVariableName.ToUpper = "CONC" Then
                If _plotInstance.DataReader.NumberOfResultFiles > 1 Then

                    For i = 2 To _plotInstance.DataReader.NumberOfResultFiles
                        If concUnit <> _plotInstance.DataReader.GetConcentrationUnit(i, Nothing) Then
                            ' message "Concentration units don't agree"
                            _bchart.LabelId = 8
                            ' The message font is set before its text. The same label and font are
                            ' reused below for the no-points message.
                            _bchart.LabelFont = New Drawing.Font("Arial", 12)
                            _bchart.LabelText = "The result files have different concentration units."
                            _bchart.LegendVisible = False

                            ' abort any further attempts to draw the chart
                            Return
                        End If
                    Next
                End If
            End If

            ' *****************************************
            ' Set up the y units
            ' *****************************************
            Select Case _plotInstance.PlotSettings.YAxisResponseType

                ' y unit by response type: Slope gives RU/s, MW Adjusted Response gives 100*RU/Da,
                ' and anything else gives RU.
                Case _SLOPE_TEXT
                    yUnit = "RU/s"

                Case "MW Adjusted Response"
                    yUnit = "100*RU/Da"

                Case Else
                    yUnit = "RU"

            End Select

            ' The y title is the response type and the report point name joined by " - ".
            SetYAxisLabels(_plotInstance.PlotSettings.YAxisResponseType & " - " & _plotInstance.PlotSettings.YAxisReportPointName, yUnit)

            ' *****************************************
            ' Set up the x units
            ' *****************************************
            Select Case _plotInstance.PlotSettings.PlotType
                ' For variable plots only Conc and Temp, compared without regard to case, get a
                ' unit. The unit is file 1's concentration unit, which the check above has
                ' compared against every file.
                Case PlotType.ReportPointVsVariable
                    Select Case _plotInstance.PlotSettings.XAxisVariableName.ToUpper
                        Case "CONC"

                            xUnit = concUnit
                        Case "TEMP"
                            xUnit = "°C"
                        Case Else
                            ' don't give units if you don't know what they are
                            xUnit = ""
                    End Select

                    AxisTitle = PlotConfigSettings.GetDisplayName(_plotInstance.PlotSettings.XAxisVariableName)
                    SetXAxisLabels(AxisTitle, xUnit)

                Case PlotType.ReportPointVsReportPoint

                    ' Report-point-versus-report-point plots use the same unit rule for the x axis
                    ' as the y axis uses.
                    Select Case _plotInstance.PlotSettings.XAxisResponseType
                        Case _SLOPE_TEXT
                            xUnit = "RU/s"
                        Case "MW Adjusted Response"
                            xUnit = "100*RU/Da"
                        Case Else
                            xUnit = "RU"
                    End Select

                    SetXAxisLabels(_plotInstance.PlotSettings.XAxisResponseType & " - " & _plotInstance.PlotSettings.XAxisReportPointName, xUnit)
            End Select

            ' *****************************************
            ' Create dummy curves for legend
            ' *****************************************
            For i = 0 To _plotInstance.LegendNames.Count - 1
                ' One dummy legend curve per legend name. Colors cycle through the Plot's palette:
                ' with 8 colors, the ninth name (i = 8) gets color 0 again.
                Dim colorIndex As Integer

                colorIndex = i Mod _plotInstance.Colors.Length
                Dim curveName As String = _plotInstance.LegendNames.Item(i)

                CreateLegendCurve(curveName, MarkerStyle.SolidDiamond, 16, LineStyle.Null, 0, _plotInstance.Colors(colorIndex), _bchart)
            Next

            ' *****************************************
            ' Add the Points
            ' *****************************************
            Dim visiblePointInChart As Boolean = False

            ' Every point is added to the chart first, then its visibility is set. Points of
            ' excluded cycles, or of curves outside the selection, stay on the chart but hidden,
            ' and the grid handlers draw red cursors for them.
            For Each ptr In _plotInstance.PlotPoints
                AddPointToChart(ptr)

                ' Hide excluded cycles in case you are not showing overlay between different cycles
                ' or between different injections
                If (_plotInstance.IsCycleIncluded(ptr.FileNumber, ptr.CycleNumber) And _
                        _plotInstance.PlotSettings.IsInSelectedCurveNames(ptr.CurveName)) Then
                    ' Any visible point is enough to clear the no-points message below. Label
                    ' visibility follows the Labels menu setting only for visible points.
                    visiblePointInChart = True
                    ptr.Visible = BC_CONST.BC_CONST_TRUE
                    ptr.LabelVisible = _plotInstance.PlotSettings.LabelsVisible
                Else
                    ptr.Visible = BC_CONST.BC_CONST_FALSE
                End If

            Next ptr

            ' *****************************************
            ' Set up Label for no points to display
            ' *****************************************
            _bchart.LabelId = 8
            _bchart.LabelFont = New Drawing.Font("Arial", 12)
            ' The message is cleared when any point shows. Otherwise it states that nothing
            ' matches and hides the legend. The legend is not turned back on here; ColorBy_Click
            ' and the constructor set it.
            If visiblePointInChart Then
                _bchart.LabelText = ""
            Else
                _bchart.LabelText = "No points exist for these settings."
                _bchart.LegendVisible = False
            End If

            ' *****************************************
            ' Add the fitted curves
            ' *****************************************
            If _plotInstance.PlotSettings.PlotFittedCurves = True Then
                ' Fits are recalculated on every redraw while fitting is on. UpdateParameterGrid,
                ' which runs after this method, reads the same FittedCurves.
                _plotInstance.CalculateSplineFit()
                For Each fittedRecord In _plotInstance.FittedCurves
                    ' *****************************************
                    ' spline fit line curve
                    ' *****************************************
                    If (fittedRecord.Valid) Then
                        ' Only valid fits are drawn, between each fit's own minimum and maximum x.
                        ' Failed fits appear only in the parameter grid.
                        CreateExpressionCurve(fittedRecord.BChart5Expression, fittedRecord.Key, MarkerStyle.Diamond, _
                              16, LineStyle.Solid, 1, fittedRecord.MinXValue, fittedRecord.MaxXValue, fittedRecord.Color, False, _bchart)
                    End If
                Next
            End If

            ' *****************************************
            ' Draw Ranking Lines
            ' *****************************************
            DrawRankingLines()

            ' Set the x-axis label format so that the data is shown
            ' only in every 4th tick mark position
            If _plotInstance.PlotSettings.XAxisLabelFormat = XAxisScaleEnum.IsNothing Then
                _plotInstance.PlotSettings.XAxisLabelFormat = _plotInstance.SetXAxisLabelFormat(_plotInstance.PlotSettings.XAxisVariableName)
            End If

            ' The x axis gets 30 for integer labels and 28 otherwise, and the y axis always gets
            ' 28. Both have 512 OR-ed in before the rescale, giving 542 or 540 for x and 540 for
            ' y.
            If _plotInstance.PlotSettings.XAxisLabelFormat = XAxisScaleEnum.IntegerLabel Then
                i = 30
            Else
                ' Hidden and DoubleLabel also set the tick label format of the x axis.
                ' IntegerLabel leaves the tick label format as it is.
                If _plotInstance.PlotSettings.XAxisLabelFormat = XAxisScaleEnum.Hidden Then
                    ' The tick label format is set only for Hidden (1) and DoubleLabel (0). The
                    ' other formats keep the current tick label format.
                    BChart5.cTickSetLabelFormat(_bchart.lChart, PlotWindow.AxisPosition.XAxis, 1)
                ElseIf _plotInstance.PlotSettings.XAxisLabelFormat = XAxisScaleEnum.DoubleLabel Then
                    BChart5.cTickSetLabelFormat(_bchart.lChart, PlotWindow.AxisPosition.XAxis, 0)
                End If
                i = 28
            End If

            j = 28

            ' Rescale and update view

            BChart5Util.BChartRescale(_bchart, _zoomLockCheckBox.Checked, i Or 512, j Or 512)
            'changed to make sure that this code isn't part of the jira-7067 problem.
            _bchart_ScaleChange(_bchart, New EventArgs)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        Finally
            ' Runs after both the normal end and the early Return, so the chart never stays with
            ' redraw switched off.
            _bchart.AutoRedraw = True

        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Draws the ranking line and ranking lables
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub DrawRankingLines()
        ' Rebuilt from scratch on each call. Stored cursors and labels are removed and the map
        ' emptied, then a line and label are drawn for the high value and, for two-line ranking,
        ' for the low value. With RankingType None nothing is removed or drawn.
        Dim hCursor As Integer
        Dim label As bcPointItem
        Dim firstValue As Double

        If (_plotInstance.PlotSettings.RankingType <> RankingType.None) Then
            For Each hCursor In _rankingLinesCollection.Keys
                BChart5.cCursorDelete(_bchart.lChart, hCursor)
            Next

            ' Return codes of the deletes are not checked, so handles already removed by
            ' ClearChart or cCursorDeleteAll do not stop the rebuild.
            For Each label In _rankingLinesCollection.Values
                If Not label Is Nothing Then
                    BChart5.cPointRemove(_bchart.lChart, label)
                End If
            Next

            _rankingLinesCollection.Clear()

            firstValue = _plotInstance.PlotSettings.HighRankingValue
            hCursor = CreateRankingLine(firstValue, System.Drawing.Color.Red)
            label = CreateRankingLabel(firstValue, System.Drawing.Color.Red, hCursor)
            ' Keys are the handle text, so the map holds one entry for one-line ranking and two
            ' for two-line ranking.
            _rankingLinesCollection.Add(CStr(hCursor), label)

            If _plotInstance.PlotSettings.RankingType = RankingType.Two Then
                firstValue = _plotInstance.PlotSettings.LowRankingValue
                hCursor = CreateRankingLine(firstValue, System.Drawing.Color.Red)
                label = CreateRankingLabel(firstValue, System.Drawing.Color.Red, hCursor)
                _rankingLinesCollection.Add(CStr(hCursor), label)
            End If
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set the selections in a grid base on the values in a string array
    ''' </summary>
    ''' <param name="selectedItems">Array of values to be selected</param>
    ''' -----------------------------------------------------------------------------
    Public Sub SetSelection(ByVal selectedItems As Specialized.StringCollection)
        ' Selects every whole row whose column-1 text equals one of the given strings. Used after
        ' a header-click sort to restore a selection saved by StoreSelections. Equal values in
        ' column 1 select several rows, and the cost is items times rows comparisons.
        _valueGridControl.Selections.Clear()

        Dim value As String
        Dim enumerator As Specialized.StringEnumerator

        enumerator = selectedItems.GetEnumerator

        While enumerator.MoveNext
            value = enumerator.Current

            Dim i As Integer

            For i = 1 To _valueGridControl.RowCount
                If value.Equals(CStr(_valueGridControl(i, 1).CellValue)) Then
                    _valueGridControl.Selections.SelectRange(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Row(i), True)
                End If
            Next i
        End While

        ' Refreshed after the selection changes so the grid shows the new highlight.
        Me._valueGridControl.Refresh()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Get the selected values from a grid
    ''' </summary>
    ''' <returns></returns>
    ''' -----------------------------------------------------------------------------
    Private Function StoreSelections() As Specialized.StringCollection
        ' Collects the column-1 text of every row in each selected row range. Rows are restored by
        ' this displayed text, not by Tag, after the grid is re-sorted.
        Dim selectedItems As New Specialized.StringCollection
        Dim selectedRows As Syncfusion.Windows.Forms.Grid.GridRangeInfoList

        selectedRows = _valueGridControl.Selections.GetSelectedRows(True, False)

        For Each selectedRow As Syncfusion.Windows.Forms.Grid.GridRangeInfo In selectedRows

            For i As Integer = selectedRow.Top To selectedRow.Bottom

                selectedItems.Add(Me._valueGridControl(i, 1).CellValue.ToString)

            Next i

        Next

        Return selectedItems
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Resize columns to fit contents
    ''' </summary>
    ''' <param name="grid"></param>
    ''' <param name="top"></param>
    ''' <param name="left"></param>
    ''' <param name="bottom"></param>
    ''' <param name="right"></param>
    ''' <param name="includeHeaders"></param>
    ''' <param name="includeCoveredCells"></param>
    ''' -----------------------------------------------------------------------------
    Public Sub ResizeColumnsToFitContents(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl, _
            ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer, _
            ByVal includeHeaders As Boolean, ByVal includeCoveredCells As Boolean)
        ' Maps the two flags onto Syncfusion's resize options, OR-ing them when both are set, for
        ' the given cell range of any grid.
        If includeHeaders And includeCoveredCells Then
            grid.ColWidths.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(top, left, bottom, right), Syncfusion.Windows.Forms.Grid.GridResizeToFitOptions.IncludeHeaders Or Syncfusion.Windows.Forms.Grid.GridResizeToFitOptions.IncludeCoveredCells)
        ElseIf includeHeaders Then
            grid.ColWidths.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(top, left, bottom, right), Syncfusion.Windows.Forms.Grid.GridResizeToFitOptions.IncludeHeaders)
        ElseIf includeCoveredCells Then
            grid.ColWidths.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(top, left, bottom, right), Syncfusion.Windows.Forms.Grid.GridResizeToFitOptions.IncludeCoveredCells)
        Else
            grid.ColWidths.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(top, left, bottom, right))
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Update the parameter grids on a plot screen
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub UpdateParameterGrid()
        ' Shown only while Curve Parameters is checked; otherwise the grid is emptied and hidden
        ' along with its splitter. When shown, the headers depend on the fitting function, one row
        ' is written per fitted curve, and the grid and splitter are brought forward.
        Dim curveNames As ArrayList = New ArrayList
        Dim xAlign As ArrayList = New ArrayList
        Dim Key As String
        Dim parameterValue As Double
        Dim i, fitPosition As Integer
        fitPosition = 1

        ' Reads the menu check mark, not PlotSettings.ShowParameterGrid. The two are kept equal by
        ' ToolButtonMenuConfig and CurveFittingMenuItem_Click.
        If Not _showParameterMenuItem.Checked Then
            _parameterGridWrapper.ClearCellsInGrid(True)

            Me.SuspendLayout()
            _parameterGridControl.Visible = False
            _horizontalSplitter.Visible = False
            _horizontalSplitter.Enabled = False
            Me.ResumeLayout()

        Else

            _parameterGridWrapper.BeginUpdate()
            _parameterGridControl.ReadOnly = False

            ' Name the coloumns
            curveNames.Add(_CURVE_NAME_TEXT)
            ' Curve and Function always come first and are left-aligned. The parameter headers
            ' follow and are right-aligned.
            xAlign.Add(_COL_ALIGN_LEFT)
            curveNames.Add(_FUNCTION_NAME_TEXT)
            xAlign.Add(_COL_ALIGN_LEFT)

            ' A linear fit gives 5 columns (Curve, Function, Slope, Intercept, R²). A
            ' four-parameter fit gives 7 (Curve, Function, Rhi, Rlo, A1, A2, Chi²).
            If _plotInstance.PlotSettings.FittingFunction = FittingFunction.Linear Then
                curveNames.Add(_SLOPE_TEXT)
                xAlign.Add(_COL_ALIGN_RIGHT)
                curveNames.Add(_INTERCEPT_TEXT)
                xAlign.Add(_COL_ALIGN_RIGHT)
                curveNames.Add(_R2_TEXT)
                xAlign.Add(_COL_ALIGN_RIGHT)
            ElseIf _plotInstance.PlotSettings.FittingFunction = FittingFunction.Parameter Then
                curveNames.Add(_RHI_TEXT)
                xAlign.Add(_COL_ALIGN_RIGHT)
                curveNames.Add(_RLO_TEXT)
                xAlign.Add(_COL_ALIGN_RIGHT)
                curveNames.Add(_A1_TEXT)
                xAlign.Add(_COL_ALIGN_RIGHT)
                curveNames.Add(_A2_TEXT)
                xAlign.Add(_COL_ALIGN_RIGHT)
                curveNames.Add(_CHI2_TEXT)
                xAlign.Add(_COL_ALIGN_RIGHT)
            End If

            ' *********************************
            ' populate the parameter grid
            ' *********************************
            ' Set column labels and prepare the first row
            ' *********************************
            With _parameterGridControl
                ' Rows are reset to 0 and the column count is set to the header count, before the
                ' headers are written into row 0.
                .RowCount = 0
                .ColCount = curveNames.Count
                Dim c As Integer
                For c = 1 To curveNames.Count
                    .Item(0, c).CellValue = CStr(curveNames.Item(c - 1))
                    .ColStyles.Item(c).HorizontalAlignment = CInt(xAlign.Item(c - 1))
                Next c
            End With

            ' Rows are written only while fitting is on. Otherwise the grid shows headers only.
            If _plotInstance.PlotSettings.PlotFittedCurves = True Then

                ' *********************************
                'set up the rows
                ' *********************************
                _parameterGridControl.RowCount = _plotInstance.FittedCurves.Count

                For Each fittedRecord As FittedCurveItem In _plotInstance.FittedCurves

                    ' *****************************************
                    ' Set key for this parameter row
                    ' *****************************************
                    Key = fittedRecord.Key
                    ' Column 1 holds the fit's key, the same key CreateExpressionCurve used as the
                    ' curve name.
                    _parameterGridControl.Item(fitPosition, 1).CellValue = Key

                    ' *********************************
                    ' Write parameter curve fit row
                    ' *********************************
                    If fittedRecord.Valid Then
                        If (_plotInstance.PlotSettings.FittingFunction = FittingFunction.Linear) Then
                            _parameterGridControl.Item(fitPosition, 2).Text = _CURVE_FITTING_LINEAR

                        ElseIf (_plotInstance.PlotSettings.FittingFunction = FittingFunction.Parameter) Then
                            _parameterGridControl.Item(fitPosition, 2).Text = _CURVE_FITTING_PARAMETER
                        End If

                        ' Parameter k, counted from 0, goes into column k + 3. The quality figure
                        ' goes one column after the last parameter: two linear values put R² in
                        ' column 5, and four values put Chi² in column 7.
                        For i = 3 To fittedRecord.ParameterValues.Count + 2
                            parameterValue = CDbl(fittedRecord.ParameterValues.Item(i - 3))

                            ' Written as G4 text, so 0.000123456 shows as 0.0001235. PrintChart
                            ' later reads the displayed text back.
                            _parameterGridControl.Item(fitPosition, i).CellValue = parameterValue.ToString("G4")
                        Next

                        If _plotInstance.PlotSettings.FittingFunction = FittingFunction.Parameter Then
                            ' Chi² is shown only when it is positive; zero or a negative value
                            ' shows N/A.
                            If (fittedRecord.Chi2 > 0) Then
                                _parameterGridControl.Item(fitPosition, Convert.ToInt32(fittedRecord.ParameterValues.Count + 3)).CellValue = fittedRecord.Chi2.ToString("G4")
                            Else
                                _parameterGridControl.Item(fitPosition, Convert.ToInt32(fittedRecord.ParameterValues.Count + 3)).CellValue = "N/A"
                            End If
                        Else
                            _parameterGridControl.Item(fitPosition, Convert.ToInt32(fittedRecord.ParameterValues.Count + 3)).CellValue = fittedRecord.R2.ToString("G4")
                        End If

                    Else
                        ' A failed fit writes "Fitting Failed" followed by its error message into
                        ' the Function column, turns the whole row red, and leaves the parameter
                        ' cells empty.
                        _parameterGridControl.Item(fitPosition, 2).CellValue = "Fitting Failed" & fittedRecord.ErrorMessage
                        _parameterGridControl.RowStyles.Item(fitPosition).TextColor = System.Drawing.Color.Red
                    End If

                    fitPosition = fitPosition + 1

                Next fittedRecord

            End If
            ' Widths are refitted to the contents, including the headers, over every row and
            ' column.
            _parameterGridWrapper.ResizeColumnsToFitContents(0, 0, _parameterGridControl.RowCount, _parameterGridControl.ColCount, True, False)

            'End the update computations in a way that get the current cell rectangle recalculated
            _parameterGridWrapper.EndUpdate(True)

            ' Read-only is set again after the update is closed, so users can copy but not edit.
            _parameterGridControl.ReadOnly = True

            ' Layout is suspended while visibility and z-order change, and resumed once. The chart
            ' panel is brought to the front last.
            Me.SuspendLayout()
            _parameterGridControl.Visible = True
            _horizontalSplitter.Visible = True
            _horizontalSplitter.Enabled = True
            _parameterGridControl.BringToFront()
            _horizontalSplitter.BringToFront()
            _chartPanel.BringToFront()
            Me.ResumeLayout()
        End If

    End Sub

    ''' <summary>
    ''' Set the caption of the Next/Previous buttons
    ''' </summary>
    ''' <param name="theCurveNames"></param>
    ''' <param name="theCycleTypes"></param>
    ''' <param name="variableName"></param>
    ''' <param name="theVariableValues"></param>
    Private Sub SetSpinSelectCaptions(ByVal theCurveNames As ArrayList, ByVal theCycleTypes As ArrayList, _
        ByVal variableName As String, ByVal theVariableValues As ArrayList)

        ' Each bar caption shows the single selected value, or <Overlay> when the count is
        ' anything but one. For example, the curves A alone give "Curve Name: A", while A and B
        ' give "Curve Names: <Overlay>".
        Dim i As Integer
        Dim theVariableDisplayName As String
        Dim cycleTypeDisplayName As String

        ' The cycle caption uses the same AssayStepPurpose display name as the cycle picker's
        ' column title.
        cycleTypeDisplayName = PlotConfigSettings.GetDisplayName("AssayStepPurpose")

        i = theCurveNames.Count
        'write the curvename text
        If i = 1 Then
            _curveNamesItemPreviousNext.Text = "Curve Name: " & CStr(theCurveNames(0))
        Else
            _curveNamesItemPreviousNext.Text = "Curve Names: <Overlay>"
        End If

        i = theCycleTypes.Count
        'write the cycletype text
        If i = 1 Then
            _cycleTypesItemPreviousNext.Text = cycleTypeDisplayName & ": " & CStr(theCycleTypes(0))
        Else
            _cycleTypesItemPreviousNext.Text = cycleTypeDisplayName & ": <Overlay>"
        End If

        'write the variable text
        theVariableDisplayName = PlotConfigSettings.GetDisplayName(variableName)

        ' An empty variable-value list also shows <Overlay>, since only a count of exactly one
        ' shows a value.
        i = theVariableValues.Count
        If i = 1 Then
            _variableValuesItemPreviousNext.Text = theVariableDisplayName & ": " & CStr(theVariableValues(0))
        Else
            _variableValuesItemPreviousNext.Text = theVariableDisplayName & ": <Overlay>"
        End If

    End Sub


    ''' ------------------------PLOT_INSTANCE events ----------------------------
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Called when the Plot.showWindow is issued
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub _plotInstance_OnShow(ByVal MDIParent As System.Windows.Forms.Form) Handles _plotInstance.OnShow

        ' The window joins the MDI parent and takes its icon and title from the plot item before
        ' it is shown.
        Me.MdiParent = MDIParent
        Me.Icon = _plotInstance.Icon
        Me.Text = _plotInstance.Name

        Try
            ' The help topic switches to Plot each time the window is shown.
            _plotInstance.ShowHelpTopic(Me, Solrato.X100.Evaluation.Plot.HelpTopic.Plot, False)

            Me.Show()
            Me.Focus()

            ' An update that arrived while the window was hidden is replayed once, after Show,
            ' when Visible is True and the update will not be deferred again.
            If _pendingUpdate Then
                _pendingUpdate = False
                _plotInstance_OnUpdateData()
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Closes the Plot_instance window
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub _plotInstance_OnCloseWindow() Handles _plotInstance.OnCloseWindow
        Try
            _dontCloseMdiChild = False
            Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try
    End Sub

    ' This method is called by Plot.UpdateData()
    Private Sub _plotInstance_OnUpdateData() Handles _plotInstance.OnUpdateData

        ' Work is deferred while hidden. _pendingUpdate records that an update is due, and OnShow
        ' runs this handler once when the window becomes visible.
        If Not Visible Then
            _pendingUpdate = True
            Exit Sub
        End If

        Try
            'Update the new Curve Selection
            If _plotInstance.CurvesHaveBeenChanged Then
                ' The curve picker is rebuilt only when the Plot reports changed curves. The full
                ' grid and chart update runs in either case.
                UpdateCurveSelectionBox()
            End If
            'Update only the grids and not the recalculate of the fitted curves
            UpdateGridsAndChart()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try
    End Sub

#Region " Tool-menu methods "

    Private Sub CurveFittingMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Menu items are identified by Text. Off, Linear and 4 Parameter go through
        ' ToolButtonMenuConfig. Curve Parameters only toggles and redraws the parameter grid, then
        ' returns. Fit By Color toggles its flag. Every path except Curve Parameters then rebuilds
        ' the points, chart and parameter grid; the value grid is not redrawn.
        Try
            Dim menuItem As MenuItem = CType(sender, MenuItem)

            If menuItem.Text = _CURVE_FITTING_LINEAR Then
                ToolButtonMenuConfig(True, False, False, True, FittingFunction.Linear)
            ElseIf menuItem.Text = _CURVE_FITTING_PARAMETER Then
                ToolButtonMenuConfig(False, True, False, True, FittingFunction.Parameter)
            ElseIf menuItem.Text = _CURVE_FITTING_OFF Then
                ToolButtonMenuConfig(False, False, True, False, FittingFunction.Linear)
            Else
                If menuItem.Text = _SHOW_CURVEFITTING_PARAMETERS Then
                    If (_showParameterMenuItem.Checked) Then
                        _showParameterMenuItem.Checked = False
                        _plotInstance.PlotSettings.ShowParameterGrid = False
                    Else
                        _showParameterMenuItem.Checked = True
                        _plotInstance.PlotSettings.ShowParameterGrid = True
                    End If

                    ' Only the parameter grid is redrawn, from the FittedCurves computed during
                    ' the last chart redraw.
                    UpdateParameterGrid()

                    Exit Sub
                ElseIf menuItem.Text = _FIT_BY_COLORS Then

                    ' Toggling Fit By Color changes only the setting here. Its effect appears in
                    ' the points and fits rebuilt below.
                    If (_fitByColorMenuItem.Checked) Then
                        _fitByColorMenuItem.Checked = False
                        _plotInstance.PlotSettings.FitByColors = False
                    Else
                        _fitByColorMenuItem.Checked = True
                        _plotInstance.PlotSettings.FitByColors = True
                    End If

                End If

            End If

            'Fast fix before 3.0 release, must be another way of doing this so that
            'all these calls aren't necessary
            _plotInstance.CreatePlotPoints()
            ' The chart redraw recalculates the fits before UpdateParameterGrid lists them.
            UpdateChart()
            UpdateParameterGrid()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try
    End Sub

    Private Sub RankingMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Opens the ranking dialog. On OK it keeps a Ranking column in both column lists in step
        ' with the ranking type, reformats the value grid, and redraws everything. The help topic
        ' returns to Plot after the dialog closes, whatever the result.
        Dim rawIndex, insertIndex, cycleIndex As Integer

        Try
            Dim columnList As ArrayList = _plotInstance.PlotSettings.ValueGridColumnListFull
            Dim colListChecked As ArrayList = _plotInstance.PlotSettings.ValueGridColumnListChecked

            ' One dialog per window, built on first use with the parent form and the plot item.
            If (_rankingSettingsForm Is Nothing) Then
                _rankingSettingsForm = New RankingSettingsForm(MyBase.ParentForm, _plotInstance)
            End If

            'W-3574/W-3843 Added code that handles the addition 
            ' and removal of ranking from the table columns
            Dim returnValue As DialogResult = _rankingSettingsForm.DoModal()
            _plotInstance.ShowHelpTopic(Me, Solrato.X100.Evaluation.Plot.HelpTopic.Plot, False)
            If (returnValue = DialogResult.OK) Then
                If (_plotInstance.PlotSettings.RankingType = RankingType.None) Then
                    'From existing to "None", remove existing ranking column

                    rawIndex = columnList.IndexOf("Ranking")
                    ' Ranking is removed from both the full and the checked list, each only when
                    ' present.
                    If (rawIndex <> -1) Then
                        columnList.RemoveAt(rawIndex)
                    End If

                    rawIndex = colListChecked.IndexOf("Ranking")
                    If (rawIndex <> -1) Then
                        colListChecked.RemoveAt(rawIndex)
                    End If
                Else
                    'From existing to "1" or "2", add ranking list if it doesn't exist.
                    'Note that the order of the columns is
                    ' Cycle Number
                    ' X-Value
                    ' Y-Value
                    ' Ranking

                    If (Not (columnList.Contains("Ranking"))) Then

                        ' Ranking goes after the last of Cycle Number, X-Value and Y-Value that is
                        ' checked, with Y-Value winning. Example: checked [X-Value, Y-Value, Conc]
                        ' and full [X-Value, Y-Value, Cycle Number, Conc] become [X-Value,
                        ' Y-Value, Ranking, Conc] and [X-Value, Y-Value, Ranking, Cycle Number,
                        ' Conc]. With none of the three checked, Ranking goes first in both.
                        insertIndex = 0

                        rawIndex = colListChecked.IndexOf("Cycle Number")
                        If (rawIndex <> -1) Then
                            insertIndex = rawIndex + 1
                            cycleIndex = columnList.IndexOf("Cycle Number") + 1
                        End If

                        rawIndex = colListChecked.IndexOf("X-Value")
                        If (rawIndex <> -1) Then
                            insertIndex = rawIndex + 1
                            cycleIndex = columnList.IndexOf("X-Value") + 1
                        End If

                        rawIndex = colListChecked.IndexOf("Y-Value")
                        If (rawIndex <> -1) Then
                            insertIndex = rawIndex + 1
                            cycleIndex = columnList.IndexOf("Y-Value") + 1
                        End If

                        If (cycleIndex = -1) Then
                            cycleIndex = 0
                        End If

                        ' Nothing is inserted when the full list already contains Ranking, even if
                        ' it is unchecked.
                        colListChecked.Insert(insertIndex, "Ranking")
                        columnList.Insert(cycleIndex, "Ranking")
                    End If
                End If

                ' The value grid's columns are reformatted from the new checked list before
                ' UpdateGridsAndChart fills them.
                InitializeValueGrid()

                ' ********************************************************
                ' Update everything in the grids and the chart
                ' ********************************************************
                UpdateGridsAndChart()
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Lets the user choose the columns of the value grid and updates the value grid
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub TableColumnsToolsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The dialog is handed display names for the full list and the live checked list. On OK
        ' the full list is replaced by the dialog's ColumnListFull, and InitializeValueGrid then
        ' reads the checked list to lay out the columns.
        Dim tempString As String
        Dim updatedColumns As New ArrayList

        Try
            'updating the internal list _plotInstance.PlotSetting.ValueGridColumnList based on
            'what the user has ticked or unticked in the TableColumn dialog
            'and sort this list.

            'convert the internal (tempstring) names to displayname before copying
            'them to ColumnListFull in the _tableColumnsDialog
            For Each tempString In _plotInstance.PlotSettings.ValueGridColumnListFull
                ' Internal names are converted to display names before the dialog sees them.
                updatedColumns.Add(PlotConfigSettings.GetDisplayName(tempString))
            Next

            _tableColumnsDialog = New Solrato.X100.Evaluation.Shared.TableColumnsDialog
            _tableColumnsDialog.ColumnListFull = updatedColumns
            _tableColumnsDialog.ColumnListChecked = _plotInstance.PlotSettings.ValueGridColumnListChecked

            ' The help topic shows TableColumns while the dialog is open and returns to Plot
            ' afterwards, also when the dialog is cancelled.
            _plotInstance.ShowHelpTopic(Me, Solrato.X100.Evaluation.Plot.HelpTopic.TableColumns, False)

            Dim result As DialogResult
            result = _tableColumnsDialog.ShowDialog(Me)

            _plotInstance.ShowHelpTopic(Me, Solrato.X100.Evaluation.Plot.HelpTopic.Plot, False)

            ' Cancel leaves both column lists and the grid untouched.
            If result = DialogResult.Cancel Then
                Exit Sub
            Else
                _plotInstance.PlotSettings.ValueGridColumnListFull.Clear()
                _plotInstance.PlotSettings.ValueGridColumnListFull = _tableColumnsDialog.ColumnListFull
            End If

            'The call to the Update updates the value grid according to the columns selected
            'by the user
            InitializeValueGrid()
            ' Only the value grid is rebuilt from the current plot points; no points are
            ' recreated, and the chart is not redrawn.
            UpdateValueGrid()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' updates and makes visible any changes in the tools menu submenus
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ToolsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Runs each time the tools menu opens. The checked Color by entry is cloned, and the
        ' submenu is rebuilt from Curve, File (when more than one file is joined), the visible
        ' variables of the selected curves, and Cycle Number. The clone replaces the entry with
        ' the same text, so its check mark survives the rebuild.
        Dim newmenuItem As New MenuItem
        Dim tempMenuItem As MenuItem
        Dim column As String
        Dim colorOptionList As List(Of String) = New List(Of String)
        Dim tempString As String

        Dim menuEnabled As Boolean

        ' If several entries were checked, the last one in the menu wins. With none checked,
        ' newmenuItem keeps empty text.
        If _colorByMenuItem.MenuItems.Count > 0 Then
            For Each oldMenuItem As MenuItem In _colorByMenuItem.MenuItems
                If oldMenuItem.Checked = True Then
                    newmenuItem = oldMenuItem.CloneMenu
                End If
            Next
        End If

        '
        'Adding submenus for assay steps and curves
        _colorByMenuItem.MenuItems.Clear()

        'get all variables
        _plotInstance.PlotSettings.Variables.Clear()
        ' PlotSettings.Variables is repopulated here, so after each popup it matches the current
        ' curve selection. Other code reading Variables sees this rebuilt list.
        _plotInstance.PlotSettings.Variables.AddVariable(_CURVE_NAME_TEXT, _CURVE_NAME_TEXT, KeywordType.String)
        If _plotInstance.NumberOfJoinedFiles > 1 Then
            _plotInstance.PlotSettings.Variables.AddVariable("File", "File", KeywordType.String)
        End If
        _plotInstance.PlotSettings.Variables.PopulateVariablesForSelectedCurves(_plotInstance.PlotSettings.SelectedCurveNamesAsListOfString, _plotInstance.DataReader)

        For Each tempString In _plotInstance.PlotSettings.Variables.GetDisplayNames
            'we are not adding files which are too small
            If Not PlotConfigSettings.HideKeyword(tempString) Then
                colorOptionList.Add(PlotConfigSettings.GetDisplayName(tempString))
            End If
        Next

        colorOptionList.Add("Cycle Number")
        For Each column In colorOptionList
            ' If the previously checked text is no longer offered, no entry is checked, and the
            ' fallback below is skipped because newmenuItem still has text.
            If column = newmenuItem.Text Then
                _colorByMenuItem.MenuItems.Add(newmenuItem)
                newmenuItem.Checked = True
                AddHandler newmenuItem.Click, AddressOf ColorBy_Click
            Else
                tempMenuItem = New MenuItem
                tempMenuItem.Text = column
                _colorByMenuItem.MenuItems.Add(tempMenuItem)
                AddHandler tempMenuItem.Click, AddressOf ColorBy_Click

            End If
        Next

        Dim displayName As String = PlotConfigSettings.GetDisplayName(_plotInstance.PlotSettings.ColorBy)
        ' With no earlier check, the entry whose text equals the display name of
        ' PlotSettings.ColorBy is checked.
        If newmenuItem.Text = "" Then
            For Each tempMenuItem In _colorByMenuItem.MenuItems
                If tempMenuItem.Text = displayName Then
                    tempMenuItem.Checked = True
                End If
            Next
        End If


        ' All Color by entries are disabled for plots created by a published method.
        menuEnabled = Not (_plotInstance.CreatedByPublishedMethod)

        For Each tempMenuItem In _colorByMenuItem.MenuItems
            tempMenuItem.Enabled = menuEnabled
        Next

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Changes the color-by setting and updates the chart
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ColorBy_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Makes the clicked entry the only checked one, stores its text (a display name) as
        ' ColorBy, shows the legend, and rebuilds the points, chart and parameter grid. The value
        ' grid is not redrawn.
        Dim newmenuItem As MenuItem

        Try
            If _colorByMenuItem.MenuItems.Count > 0 Then
                For Each oldMenuItem As MenuItem In _colorByMenuItem.MenuItems
                    If oldMenuItem.Checked = True Then
                        oldMenuItem.Checked = False
                    End If
                Next
            End If
            newmenuItem = CType(sender, MenuItem)

            newmenuItem.Checked = True
            _plotInstance.PlotSettings.ColorBy = newmenuItem.Text
            ' The legend is forced on, which undoes the hiding done by UpdateChart's no-points and
            ' unit-mismatch messages.
            _bchart.LegendVisible = True

            'Fast fix before 3.0 release, must be another way of doing this so that
            'all these calls aren't necessary (the setting of the color of the points
            'and curves have to be done in the createplotpoints themselves)
            _plotInstance.CreatePlotPoints()
            UpdateChart()
            UpdateParameterGrid()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

#End Region

    Private Sub _tableColumnsDialog_ShowTableColumnsHelpTopic(ByVal requestedTopic As Solrato.X100.Evaluation.Shared.HelpTopic) Handles _tableColumnsDialog.ShowTableColumnsHelpTopic
        Try
            ' Answers the dialog's help request with the TableColumns topic, passing True where
            ' the other ShowHelpTopic calls in this class pass False.
            _plotInstance.ShowHelpTopic(Me, Solrato.X100.Evaluation.Plot.HelpTopic.TableColumns, True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

#End Region 'Private Methods

#Region " Control Event methods "

    Private Sub _valueGridControl_CellClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles _valueGridControl.CellClick
        ' A click on a column header sorts the grid ascending on that column and records it as
        ' SortedColumn, so the next UpdateValueGrid keeps the order. Column widths are then
        ' refitted and the previous selection is restored by its column-1 text.
        Try
            Dim row As Integer
            Dim col As Integer

            ' The cell is found from the current mouse position, converted to grid coordinates,
            ' rather than from the event arguments.
            If _valueGridControl.PointToRowCol(_valueGridControl.PointToClient(Cursor.Position), row, col, 0) Then

                'Checks that the column clicked actually is a column header, fixing a bug whereas the Y-Value where resorted
                'when clicking on the horizontal scroll bar in the grid header (handled in the winforms anyway)
                If row = 0 AndAlso col > 0 Then 'received row 0 col 0 when clickin on scrollbar handle at the bottom right below header
                    ' Selections are saved by text before sorting, because sorting moves rows and
                    ' row numbers would no longer match.
                    Dim previousSelection As Specialized.StringCollection = StoreSelections()
                    _valueGridWrapper.MultiColumnSort(False, col, ListSortDirection.Ascending)
                    _plotInstance.PlotSettings.SortedColumn = col
                    _valueGridWrapper.ResizeColumnsToFitContents(0, 0, _valueGridControl.RowCount, _valueGridControl.ColCount, True, False)
                    SetSelection(previousSelection)
                End If

            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try
    End Sub

    Private Sub _valueGridControl_CurrentCellMoved(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovedEventArgs) Handles _valueGridControl.CurrentCellMoved
        ' Moves the chart cursor to the current row's point. All cursors, including the ranking
        ' lines, are deleted and the lines redrawn. The point whose Tag equals the row's column-1
        ' Tag then gets a style-1216 cursor, red when the point is hidden and blue when visible.
        Dim point As PlotPoint
        Try
            Dim cursorHandle As Integer

            'disable mouse things which causes redraws
            _bchart.AutoRedraw = False

            'hide old cursor
            BChart5.cCursorDeleteAll(_bchart.lChart)

            DrawRankingLines()

            ' A row of -1 means there is no current cell. The Exit Sub still runs Finally, which
            ' turns redraw back on.
            Dim currentRow As Integer = _valueGridControl.CurrentCell.RowIndex
            If currentRow = -1 Then
                Exit Sub
            End If

            ' Every plot point is compared with the row's Tag, and each match gets its own cursor.
            For Each point In _plotInstance.PlotPoints
                If point.Tag = _valueGridControl(currentRow, 1).Tag.ToString Then
                    'show the cursor for the current point
                    Dim cursorColor As Integer

                    If point.Visible = BC_CONST.BC_CONST_FALSE Then
                        cursorColor = RGB(255, 0, 0)
                    Else
                        cursorColor = RGB(0, 0, 255)
                    End If
                    cursorHandle = BChart5.cCursorCreate(_bchart.lChart, 1216, cursorColor)
                    BChart5.cCursorMove(_bchart.lChart, cursorHandle, point.x, point.y)
                    BChart5.cCursorShow(_bchart.lChart, cursorHandle, True)

                End If
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        Finally
            _bchart.AutoRedraw = True
        End Try
    End Sub

    Private Sub _valueGridControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _valueGridControl.MouseDown
        ' Handles right-clicks. A click outside the current selection moves the current cell there
        ' and drops the old selection; a click inside keeps it, so the menu acts on every selected
        ' row. The tags of all selected rows are then captured for the menu handlers.
        Try
            Dim currentRow As Integer
            Dim currentColumn As Integer
            Dim selections As New GridRangeInfoList

            If e.Button = MouseButtons.Right Then

                'The current cell must be determined so that the proper object is selected.
                _valueGridControl.PointToRowCol(New System.Drawing.Point(e.X, e.Y), currentRow, currentColumn)

                'This if-block applies the switchToCell
                'if the user is clicking outside of the current selection.
                Me._valueGridControl.Selections.GetSelectedRanges(selections, True)

                'If the cell clicked on is not currently selected, initiate selection.
                If Not (selections.AnyRangeIntersects(GridWrapper.CreateCellRange(currentRow, currentColumn, currentRow, currentColumn))) Then
                    ' Clearing before MoveTo leaves only the clicked cell's row as the selection
                    ' the menu will act on.
                    Me._valueGridControl.Selections.Clear()
                    Me._valueGridControl.CurrentCell.MoveTo(currentRow, currentColumn)
                End If

                ' Clear row tag array and copy selected objects' row tags
                ' to the array.
                _selectedRowsTag.Clear()

                ' Each selected row range is walked from Top to Bottom. Rows 3 to 5 plus row 8
                ' give four tags.
                selections = Me._valueGridControl.Selections.GetSelectedRows(False, True)

                For selectedRowWithHeaderIndex As Integer = 0 To selections.Count - 1

                    Dim selectedRange As GridRangeInfo
                    selectedRange = CType(selections.Item(selectedRowWithHeaderIndex), GridRangeInfo)

                    For selectedRowIndex As Integer = selectedRange.Top To selectedRange.Bottom

                        _selectedRowsTag.Add(_valueGridControl(selectedRowIndex, 1).Tag)

                    Next selectedRowIndex
                Next selectedRowWithHeaderIndex


                ' No menu appears for a click on the header row, though the tags are still
                ' gathered.
                If currentRow <> 0 Then
                    _valueGridWrapper.ShowContextMenu(sender, e)
                End If

            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try
    End Sub

    Private Sub _parameterGridControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _parameterGridControl.MouseDown
        ' Uses the same right-click selection rule as the value grid. The parameter grid's menu
        ' holds only copy items, so no tags are gathered, and header clicks show the menu too.
        Try
            Dim currentRow As Integer
            Dim currentColumn As Integer
            Dim selections As New GridRangeInfoList

            If e.Button = MouseButtons.Right Then

                'The current cell must be determined so that the proper object is selected.
                _parameterGridControl.PointToRowCol(New System.Drawing.Point(e.X, e.Y), currentRow, currentColumn)

                'This if-block applies the switchToCell
                'if the user is clicking outside of the current selection.
                _parameterGridControl.Selections.GetSelectedRanges(selections, True)

                'If the cell clicked on is not currently selected, initiate selection.
                If Not (selections.AnyRangeIntersects(GridWrapper.CreateCellRange(currentRow, currentColumn, currentRow, currentColumn))) Then
                    _parameterGridControl.Selections.Clear()
                    _parameterGridControl.CurrentCell.MoveTo(currentRow, currentColumn)
                End If

                _parameterGridWrapper.ShowContextMenu(sender, e)

            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try
    End Sub


    Private Sub _valueGridControl_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _valueGridControl.SelectionChanged

        ' Draws a style-1024 cursor at the point of every selected row. If exactly one point
        ' matched, its cursor is replaced with the style-1216 cursor that the current-cell handler
        ' uses. Red marks hidden points and blue marks visible ones.
        Try
            Dim localGrid As Syncfusion.Windows.Forms.Grid.GridControl = _valueGridControl
            Dim cursorHandle As Integer
            Dim xValue, yValue As Single
            Dim ptr As PlotPoint

            _bchart.AutoRedraw = False

            'hide old cursor
            BChart5.cCursorDeleteAll(_bchart.lChart)

            DrawRankingLines()

            ' An empty range leaves only the redrawn ranking lines on the chart. Exit Sub still
            ' runs Finally.
            If e.Range.IsEmpty Then Exit Sub

            'no need to check on this value to see if a curve was selected - if
            'it is empty we will exit the sub with the if statement above
            Dim cursorCount As Integer = 0
            Dim cursorColor As Integer

            For Each selectedRange As GridRangeInfo In localGrid.Selections.GetSelectedRows(False, True)

                For selectedRowIndex As Integer = selectedRange.Top To selectedRange.Bottom
                    'tag is converted to string because it is stored as a key in a hashtable
                    'this hashtable includes the plotpoint key (x-value) as an object because
                    'we don't want to call the tostring method on a number unecessarily

                    For Each ptr In _plotInstance.PlotPoints
                        ' Every plot point is scanned for every selected row, so the cost is
                        ' selected rows times points.
                        If ptr.Tag = _valueGridControl(selectedRowIndex, 1).Tag.ToString Then
                            xValue = CSng(ptr.x)
                            yValue = CSng(ptr.y)
                            cursorCount += 1

                            If ptr.Visible = BC_CONST.BC_CONST_FALSE Then
                                cursorColor = RGB(255, 0, 0)    ' PAN_0 = PURE_RED
                            Else
                                cursorColor = RGB(0, 0, 255)
                            End If

                            cursorHandle = BChart5.cCursorCreate(_bchart.lChart, 1024, cursorColor)
                            BChart5.cCursorMove(_bchart.lChart, cursorHandle, xValue, yValue)

                            BChart5.cCursorShow(_bchart.lChart, cursorHandle, True)

                        End If
                    Next
                Next
            Next

            ' if only one curve/point show cursor
            If cursorCount = 1 Then                     ' if one curve selected
                ' After the loop, cursorHandle, cursorColor, xValue and yValue still hold the
                ' single matched point's values, so its cursor can be replaced in place.
                BChart5.cCursorDelete(_bchart.lChart, cursorHandle)

                cursorHandle = BChart5.cCursorCreate(_bchart.lChart, 1216, cursorColor)
                BChart5.cCursorMove(_bchart.lChart, cursorHandle, xValue, yValue)

                BChart5.cCursorShow(_bchart.lChart, cursorHandle, True)
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        Finally
            _bchart.AutoRedraw = True
        End Try
    End Sub

    Private Sub _bchart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _bchart.MouseUpEvent
        Try
            ' Ends the left-drag state, so hover tooltips work again.
            _leftMouseButtonDown = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try
    End Sub


    Private Sub _bchart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _bchart.MouseDownEvent
        ' Every click clears the grid selection and _selectedPoint. A left click on a data point
        ' selects and scrolls to its row; a miss removes all cursors and redraws the ranking
        ' lines. A right click stores the item under the mouse for the custom menu.
        Dim point As IbcPointItem = Nothing
        Dim rightMouseButtonClicked As Boolean
        Dim bchart5ActiveX As AxBchartLib.AxBchart
        Dim pointTemp As IbcPointItem = Nothing
        Try
            bchart5ActiveX = CType(sender, AxBchartLib.AxBchart)

            With _valueGridControl
                ' The False argument is passed to Clear before any hit test, so the old grid
                ' selection is gone even when the click hits nothing.
                .Selections.Clear(False)
                _selectedPoint = Nothing

                If e.button = 1 Then

                    'this variable is used for scaling in the mousemove event.
                    _leftMouseButtonDown = True

                    ' Converting the X and Y coordinates of the click into BChart5 chart
                    ' coordinates (XCoordnate and YCoordinate), saved in IbcPointItem
                    If BChart5.cPt2Point(bchart5ActiveX.lChart, e.x, e.y, pointTemp) <> 300 Then
                        ' Any cPt2Point result other than 300 counts as no hit.
                        BChart5.cCursorDeleteAll(bchart5ActiveX.lChart)

                        ' draw new ranking line and label
                        DrawRankingLines()

                        Exit Sub ' exits if failed to get Point
                    End If

                    Dim p As PlotPoint
                    ' A hit item that is not a PlotPoint, such as a ranking label from
                    ' CreateRankingLabel, fails the cast and ends the handler without selecting a
                    ' row.
                    Try
                        p = CType(pointTemp, PlotPoint)
                    Catch ex As Exception
                        Exit Sub
                    End Try
                    Dim row As Integer
                    ' Searches for the row whose column-1 Tag equals the point's Tag. If none
                    ' matches, the loop ends with row = RowCount + 1, and the check below leaves
                    ' without selecting.
                    For row = 1 To .RowCount
                        If _valueGridControl(row, 1).Tag.ToString = p.Tag Then
                            Exit For
                        End If
                    Next

                    If row > .RowCount Then Exit Sub

                    ' The current cell is deactivated before the row is selected and scrolled into
                    ' view.
                    .CurrentCell.Deactivate(True)
                    .Selections.Clear()
                    .Selections.Add(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Row(row))
                    .ScrollCellInView(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Row(row))

                ElseIf e.button = 2 Then
                    ' Converting the X and Y coordinates of the right mouse click into BChart5 chart
                    ' coordinates (XCoordnate and YCoordinate), saved in IbcPointItem
                    CoordinatesToPoint(e.x, e.y, point, _bchart)
                    _selectedPoint = CType(point, bcPointItem)

                    ' Only tags containing a colon make the point items visible. Ranking label
                    ' tags are handle numbers, so right-clicking a ranking line's label hides
                    ' those items.
                    If Not (_selectedPoint Is Nothing) AndAlso (_selectedPoint.Tag.IndexOf(":") >= 0) Then
                        rightMouseButtonClicked = True
                    Else
                        rightMouseButtonClicked = False
                    End If
                    SetChartCustomMenuVisible(_CUSTOM_MENU_EXCLUDE_CYCLE, rightMouseButtonClicked, _bchart)
                    SetChartCustomMenuVisible(_CUSTOM_MENU_SEPARATOR_1, rightMouseButtonClicked, _bchart)
                    SetChartCustomMenuVisible(_CUSTOM_MENU_SENSORGRAM, rightMouseButtonClicked, _bchart)
                End If
            End With
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _bchart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _bchart.MouseMoveEvent

        ' Shows the hovered item's label as a tooltip, but only for items with ItemData 1, only
        ' when no left drag is active, and only when the mouse has moved since the last tooltip
        ' was set. Moving over empty chart space clears the tip.
        Dim point As IbcPointItem = Nothing
        Try
            ' Converting the X and Y coordinates of the click into BChart5 chart
            ' coordinates (XCoordnate and YCoordinate), saved in IbcPointItem
            Me.CoordinatesToPoint(e.x, e.y, point, _bchart)

            Dim hitPoint As bcPointItem

            hitPoint = CType(point, bcPointItem)
            'No tooltip while the left mouse button is down, so that the curves
            'can be scaled using the ranking lines.
            If _leftMouseButtonDown = False Then
                If Not hitPoint Is Nothing Then
                    If hitPoint.ItemData = 1 Then
                        ' Static locals keep the last mouse position from one call to the next, so
                        ' repeated move events at the same spot do not reset the tooltip text.
                        Static lastShowX As Int32 = Int32.MinValue
                        Static lastShowY As Int32 = Int32.MinValue
                        If lastShowX <> e.x OrElse lastShowY <> e.y Then
                            Me.SetTooltip(hitPoint.Data.Label, _bchart)
                            lastShowX = e.x
                            lastShowY = e.y
                        End If
                    End If
                Else
                    Me.SetTooltip("", _bchart)
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _bchart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _bchart.CustomMenu

        ' Each menu id maps to one action. Caption and Labels flip their setting, update the check
        ' mark and redraw the chart. Exclude Cycle and Show Sensorgram act on the item saved by
        ' the last right mouse-down, passing its Tag in a one-item list.
        Dim sensorgramNames As ArrayList = New ArrayList
        Dim includeCurveNames As ArrayList = New ArrayList


        'We had to create this instance earlier and store the names there b/c we get the call back
        'in this event and the _selectedRowsTags are not passed in the event
        Try
            Select Case e.nID
                'reverses the boolean condition of the attribute each time it passes through, and
                'checks/unchecks the menu item accordingly
                Case _CUSTOM_MENU_CAPTION
                    ' The caption setting is toggled first, then the check mark is set from the
                    ' new value, so the two stay equal.
                    _plotInstance.PlotSettings.ShowCaption = Not (_plotInstance.PlotSettings.ShowCaption)
                    SetChartCustomMenuChecked(_CUSTOM_MENU_CAPTION, _plotInstance.PlotSettings.ShowCaption, _bchart)
                    UpdateChart()

                Case _CUSTOM_MENU_LABELS
                    If _plotInstance.PlotSettings.LabelsVisible = True Then
                        SetChartCustomMenuChecked(_CUSTOM_MENU_LABELS, False, _bchart)
                        _plotInstance.PlotSettings.LabelsVisible = False
                        UpdateChart()
                    Else
                        SetChartCustomMenuChecked(_CUSTOM_MENU_LABELS, True, _bchart)
                        _plotInstance.PlotSettings.LabelsVisible = True
                        UpdateChart()
                    End If
                Case _CUSTOM_MENU_EXCLUDE_CYCLE
                    If (Not _selectedPoint Is Nothing) Then

                        Try
                            ' Controls are disabled while the Plot excludes the cycle, and the
                            ' inner Finally re-enables them before any error reaches the outer
                            ' Catch.
                            EnableControls(False)
                            includeCurveNames.Add(_selectedPoint.Tag)
                            _plotInstance.SetCurvesIncludeState(includeCurveNames, False)
                        Finally
                            EnableControls(True)
                        End Try

                    End If

                Case _CUSTOM_MENU_SENSORGRAM
                    ' Without a stored point, for example after a left click cleared it, the item
                    ' does nothing.
                    If (Not _selectedPoint Is Nothing) Then
                        sensorgramNames.Add(_selectedPoint.Tag)
                        removeTooltip()
                        _plotInstance.ShowSensorgram(Me, sensorgramNames)
                    End If
            End Select

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _bchart_ScaleChange(ByVal sender As Object, ByVal e As EventArgs) Handles _bchart.ScaleChange
        ' Places each ranking label horizontally from the start of the x scale. Each label's text,
        ' with one extra "W", is measured in pixels and converted to a width in chart units
        ' through a temporary coordinate converter. The label's x is the scale start plus that
        ' width when x1 is not 0, or plus half of it when x1 is 0.
        Dim retcode As Integer
        Dim ScaleRx1, ScaleDx As Double
        Dim ScaleRx2, ScaleDy As Double
        Dim x1, x2 As Integer
        Dim LocalGraphics As Drawing.Graphics = Nothing
        Dim NewCC As Integer
        Dim LinePoint As bcPointItem
        Dim LineStringSize As System.Drawing.Size
        Dim f As System.Drawing.Font
        Dim LineLabel As String
        Dim originX, originY As Double
        Dim retx, rety As Double

        Try

            ' Without ranking there are no labels to place, and the Exit Sub leaves before redraw
            ' is switched off.
            If _plotInstance.PlotSettings.RankingType = RankingType.None Then
                Exit Sub
            End If

            _bchart.AutoRedraw = False

            ' ScaleRx1 is the start of the x scale, and x1 decides below whether the full or half
            ' width is used.
            retcode = BChart5.cAxisGetScaleEx(_bchart.lChart, AxisPosition.XAxis, ScaleRx1, ScaleRx2, ScaleDx, ScaleDy, x1, x2)
            If retcode < 0 Then Throw New BChartException("cAxisGetScaleEx", retcode)

            ' A temporary coordinate converter for pixel-to-chart conversions, deleted after the
            ' loop.
            NewCC = BChart5.cCCCreate(_bchart.lChart)
            If NewCC < 0 Then Throw New BChartException("cCCCreate", NewCC)

            LocalGraphics = _bchart.CreateGraphics

            For Each LinePoint In _rankingLinesCollection.Values
                ' The trailing "W" widens the measured text by one character.
                LineLabel = LinePoint.Data.Label & "W"
                ' Uses the font name and size of the label's own style, and disposes the font
                ' right after measuring.
                f = New Drawing.Font(LinePoint.Data.Style.FontName, CType(LinePoint.Data.Style.FontSize, Single))

                LineStringSize = LocalGraphics.MeasureString(LineLabel, f).ToSize
                f.Dispose()

                ' Converting (0,0) and (width,height) and subtracting gives the text width as a
                ' distance in chart units. For example, an origin of 1.0 and a result of 1.8 give
                ' 0.8. Only the x part is used.
                retcode = BChart5.cCCDPtoUP(NewCC, 0, 0, originX, originY)
                If retcode < 0 Then Throw New BChartException("cCCDPtoUP", retcode)

                retcode = BChart5.cCCDPtoUP(NewCC, LineStringSize.Width, LineStringSize.Height, retx, rety)
                If retcode < 0 Then Throw New BChartException("cCCDPtoUP", retcode)

                'If the ranking lines is on an y2-axis
                If x1 <> 0 Then
                    LinePoint.x = CSng(ScaleRx1 + (retx - originX))
                Else
                    LinePoint.x = CSng(ScaleRx1 + (retx - originX) / 2)
                End If
            Next

            LocalGraphics.Dispose()

            retcode = BChart5.cCCDelete(NewCC)
            If retcode < 0 Then Throw New BChartException("cCCDelete", retcode)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ' The Graphics object is disposed again if an error skipped the dispose inside the
            ' loop path. Redraw is always turned back on.
            If Not LocalGraphics Is Nothing Then LocalGraphics.Dispose()
            _bchart.AutoRedraw = True

        End Try
    End Sub

    Private Sub ItemPreviousNext_Click(ByVal caller As ItemPreviousNext, ByVal clickType As ItemPreviousNextClickType) Handles _curveNamesItemPreviousNext.Click, _cycleTypesItemPreviousNext.Click, _variableValuesItemPreviousNext.Click

        ' Previous and Next step the matching picker and always redraw. The drop-down opens the
        ' picker and redraws only when CompareArrayList finds the new selection differs from the
        ' stored copy. Cycle types use a temporary list, since their setting is the flag value
        ' that UpdateGridsAndChart builds.
        Try
            Select Case clickType
                ' Previous and Next always change the selection, so the grids and chart are
                ' refreshed every time.
                Case ItemPreviousNextClickType.PreviousClick, ItemPreviousNextClickType.NextClick
                    Dim selectType As ItemPreviousNextSelectType

                    If clickType = ItemPreviousNextClickType.PreviousClick Then
                        selectType = ItemPreviousNextSelectType.SelectPrevious
                    Else
                        selectType = ItemPreviousNextSelectType.SelectNext
                    End If

                    ' The curve picker's new selection comes back in SelectedCurveNames, and a
                    ' copy becomes the new baseline.
                    If caller Is _curveNamesItemPreviousNext Then
                        _curveNameSelectBox.SetSelection(selectType, _plotInstance.PlotSettings.SelectedCurveNames)
                        _selectedCurves = CopyArraylist(_plotInstance.PlotSettings.SelectedCurveNames)

                    ElseIf caller Is _cycleTypesItemPreviousNext Then
                        ' Starts as Nothing and must be filled by SetSelection, because
                        ' CopyArraylist enumerates it.
                        Dim theMenuItemStringCollection As ArrayList = Nothing
                        _cycleTypeSelectBox.SetSelection(selectType, theMenuItemStringCollection)
                        _selectedCycles = CopyArraylist(theMenuItemStringCollection)

                    ElseIf caller Is _variableValuesItemPreviousNext Then
                        _variableValuesSelectBox.SetSelection(selectType, _plotInstance.PlotSettings.SelectedVariableValues)
                        _selectedVariablesValues = CopyArraylist(_plotInstance.PlotSettings.SelectedVariableValues)

                    End If

                    ' Every previous/next click leads to a full update, even when the picker could
                    ' not move further.
                    UpdateGridsAndChart()

                Case ItemPreviousNextClickType.DropDownClick
                    ' The drop-down aligns to the bar's control, is at least the bar's minimum
                    ' width, and returns its result in the same settings list.
                    If caller Is _curveNamesItemPreviousNext Then
                        _curveNameSelectBox.DoModeless(caller.AlignmentControl, _plotInstance.PlotSettings.SelectedCurveNames, caller.MinWidth)

                        'only update when the selected curve names have been changed
                        If (Not (CompareArrayList(_plotInstance.PlotSettings.SelectedCurveNames, _selectedCurves))) Then
                            'SATCHR-603
                            _selectedCurves = CopyArraylist(_plotInstance.PlotSettings.SelectedCurveNames)
                            UpdateGridsAndChart()

                        End If
                    ElseIf caller Is _cycleTypesItemPreviousNext Then
                        ' Compared with the stored cycle copy, since the cycle setting itself is a
                        ' flag value rather than a list.
                        Dim theMenuItemStringCollection As ArrayList = Nothing
                        _cycleTypeSelectBox.DoModeless(caller.AlignmentControl, theMenuItemStringCollection, caller.MinWidth)

                        'only update when the selected cycle types have been changed
                        If (Not (CompareArrayList(theMenuItemStringCollection, _selectedCycles))) Then
                            'SATCHR-603
                            _selectedCycles = CopyArraylist(theMenuItemStringCollection)
                            UpdateGridsAndChart()
                        End If

                    ElseIf caller Is _variableValuesItemPreviousNext Then
                        ' Without this comparison every drop-down would rebuild the points, even
                        ' when the selection did not change.
                        _variableValuesSelectBox.DoModeless(caller.AlignmentControl, _plotInstance.PlotSettings.SelectedVariableValues, caller.MinWidth)

                        'check if a variable value has been changed.
                        'Not checking causes infinite loop in the sense that the method CreatePlotPoints
                        'is called from the method UpdateGridsAndChart
                        If (Not (CompareArrayList(_plotInstance.PlotSettings.SelectedVariableValues, _selectedVariablesValues))) Then
                            'SATCHR-603
                            _selectedVariablesValues = CopyArraylist(_plotInstance.PlotSettings.SelectedVariableValues)
                            UpdateGridsAndChart()
                        End If
                    End If
            End Select

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Compares without regard to order, by count and by membership. ["a","b"] equals ["b","a"].
    ''' Because only counts and membership are checked, ["a","a"] also counts as equal to ["a","b"].
    ''' </summary>
    Private Function CompareArrayList(ByVal collectionOne As ArrayList, ByVal collectionTwo As ArrayList) As Boolean
        Dim strings As String

        If (collectionOne.Count <> collectionTwo.Count) Then
            Return False
        Else
            For Each strings In collectionOne
                If (Not collectionTwo.Contains(strings)) Then
                    Return False
                End If
            Next
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns a new list holding the same items, so later changes to the source list do not alter
    ''' the copy.
    ''' </summary>
    Private Function CopyArraylist(ByVal collectionOne As ArrayList) As ArrayList
        Dim copyCollection As ArrayList = New ArrayList

        For Each currentItem As Object In collectionOne
            copyCollection.Add(currentItem)
        Next

        Return copyCollection
    End Function

#End Region 'Control Event methods

#Region "Print Methods"
    ''' <summary>
    ''' Routes a report section by name. "Plot" receives the chart image and the ranking, selection
    ''' and fit variables; "Plot-XYtable" receives the value grid as metafile pages. Other section
    ''' names get nothing.
    ''' </summary>
    Friend Sub Print(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        Dim sectionName As String

        sectionName = e.ReportSection.ReportSectionName

        If sectionName = "Plot" Then
            PrintChart(e)
        ElseIf sectionName = "Plot-XYtable" Then
            PrintValueGrid(e)
        End If
    End Sub 'Print

    Friend Sub PrintValueGrid(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)

        ' Saves and clears the grid selection, sets frozen columns to 0 and frozen rows to 1 while
        ' the metafile pages are made, then restores the frozen counts and the selection. Each
        ' metafile becomes one row of the report's Table column.
        Dim StringTableImage As ArrayList
        Dim selectedRanges As New ArrayList
        Dim rangeObject As Syncfusion.Windows.Forms.Grid.GridRangeInfo
        Dim oldNumberOfFrozenColumns As Integer
        Dim oldNumberOfFrozenRows As Integer


        ' Selected ranges are copied out before Clear so they can be reselected at the end.
        For Each rangeObject In _valueGridControl.Selections
            selectedRanges.Add(rangeObject)
        Next
        _valueGridControl.Selections.Clear()

        'When subtotals are used in the grid they are only applied to all unfrozen columns and rows,
        'meaning the following line is needed. Do not turn off frozen columns and rows as
        'disabling subtotals doesn't seem to work when the frozenColumnRow count is set to anything
        'besides 0. 
        If _valueGridControl.Model.Cols.FrozenCount > 0 Then
            ' The old count is recorded only when it is above 0 for columns or above 1 for rows,
            ' and the restore below checks the same conditions.
            oldNumberOfFrozenColumns = _valueGridControl.Model.Cols.FrozenCount
            _valueGridControl.Model.Cols.FrozenCount = 0
        End If

        If _valueGridControl.Model.Rows.FrozenCount > 1 Then
            oldNumberOfFrozenRows = _valueGridControl.Model.Rows.FrozenCount
            _valueGridControl.Model.Rows.FrozenCount = 1
        End If


        ' Size fractions that the report defines for the Table column control how the grid is
        ' split into metafile pages.
        Dim tempFileFractionOfColumn As Integer = e.GetColumnVariableProperty("Table", Solrato.Windows.Forms.ReportControl.VariableProperties.FileFraction)
        Dim tempPixelFractionOfColumn As Integer = e.GetColumnVariableProperty("Table", Solrato.Windows.Forms.ReportControl.VariableProperties.PixelFraction)

        StringTableImage = _valueGridWrapper.CreateMetafiles(tempFileFractionOfColumn, tempPixelFractionOfColumn)

        Dim onePage As Metafile
        For Each onePage In StringTableImage
            e.TableRows.AddTableRow.SetColumnVariable("Table", onePage)
        Next

        'restore the number of frozen columns/rows
        If oldNumberOfFrozenColumns > 0 Then
            _valueGridControl.Model.Cols.FrozenCount = oldNumberOfFrozenColumns
        End If

        If oldNumberOfFrozenRows > 1 Then
            _valueGridControl.Model.Rows.FrozenCount = oldNumberOfFrozenRows
        End If

        ' Each saved range is reselected, returning the grid to its on-screen selection.
        For Each rangeObject In selectedRanges
            _valueGridControl.Selections.SelectRange(rangeObject, True)
        Next

    End Sub 'End Sub - PrintValueGrid

    Friend Sub PrintChart(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        ' Renders the chart to an in-memory EMF for the "Chart" variable, then fills ranking,
        ' data-selection and curve-fit variables from the settings and the parameter grid.
        Dim listOfCurveInTable As List(Of String)

        Dim metaFile As Metafile
        Dim referenceComposite As Solrato.Windows.Forms.ReportControl.ReferenceDC
        Dim rc As Integer
        Dim row As Solrato.Windows.Forms.ReportControl.TableRowItem

        Dim YAxisUnit As String = ""

        referenceComposite = e.GetReferenceDC

        ' A non-negative return is the metafile handle; a negative one is an error code.
        rc = BChart5.cChartCreateMemEMF(_bchart.lChart, referenceComposite.DC, _
            e.GetVariableProperty("Chart", Solrato.Windows.Forms.ReportControl.VariableProperties.FileFraction), _
            e.GetVariableProperty("Chart", Solrato.Windows.Forms.ReportControl.VariableProperties.PixelFraction))

        ' The reference DC is disposed before the return code is checked, so it is released even
        ' when creation failed.
        referenceComposite.Dispose()
        If rc < 0 Then Throw New BChartException("cChartCreateMemEMF", rc)

        ' Metafile is built with True, so it takes ownership of the EMF handle and deletes it when
        ' the Metafile is disposed.
        metaFile = New Metafile(New IntPtr(rc), True)
        e.Variables.SetVariable("Chart", metaFile)

        'set Y axis unit text forvariables
        If _plotInstance.PlotSettings.YAxisResponseType = "Relative Response" Then
            ' Unit text for the ranking boundaries. A response type other than the three listed
            ' leaves it empty, so a boundary of 10 prints as "10 " instead of "10 RU".
            YAxisUnit = "RU"
        ElseIf _plotInstance.PlotSettings.YAxisResponseType = "Slope" Then
            YAxisUnit = "RU/s"
        ElseIf _plotInstance.PlotSettings.YAxisResponseType = "MW Adjusted Response" Then
            YAxisUnit = "100*RU/Da"
        End If

        'set up the variables
        If _plotInstance.PlotSettings.RankingType <> RankingType.None Then
            e.Variables.SetVariable("Ranking.RankingBoundary1", _plotInstance.PlotSettings.FirstRankingValue.ToString + " " + YAxisUnit)

            If _plotInstance.PlotSettings.RankingType = RankingType.Two Then
                e.Variables.SetVariable("Ranking.RankingBoundary2", _plotInstance.PlotSettings.SecondRankingValue.ToString + " " + YAxisUnit)
            End If
        End If

        ' These lists were filled the last time a Ranking column was drawn in the value grid.
        e.Variables.SetVariable("Ranking.RankedAsHigh", GetRankedVariables(_plotInstance.PlotSettings.XAxisVariableName, RankingValue.High))
        e.Variables.SetVariable("Ranking.RankedAsLow", GetRankedVariables(_plotInstance.PlotSettings.XAxisVariableName, RankingValue.Low))
        e.Variables.SetVariable("Ranking.RankedAsMedium", GetRankedVariables(_plotInstance.PlotSettings.XAxisVariableName, RankingValue.Medium))

        ' Selected curve names joined with " , ": the curves A and B give "A , B".
        Dim DSCurves As String = ""
        listOfCurveInTable = _plotInstance.PlotSettings.ConvertArrayListToStringArrayList(_plotInstance.PlotSettings.SelectedCurveNames)
        For Each item As String In listOfCurveInTable
            If DSCurves = "" Then
                DSCurves = item.ToString
            Else
                DSCurves &= " , " & item.ToString
            End If
        Next item
        e.Variables.SetVariable("DataSelection.Curves", DSCurves)


        ' Selected cycle types joined the same way, each written through FirstDeclaredName.
        Dim DSCycleASP As String = ""
        Dim tempList As IEnumerable = _plotInstance.GetSelectedCycleTypes
        For Each item As Solrato.Data.EvaluationDataManagement.CycleASP In tempList
            If DSCycleASP = "" Then
                DSCycleASP = FirstDeclaredName(item)
            Else
                DSCycleASP &= " , " & FirstDeclaredName(item)
            End If
        Next item
        e.Variables.SetVariable("DataSelection.CycleASP", DSCycleASP)


        ' Fitted curve parameters
        If _plotInstance.PlotSettings.PlotFittedCurves = True Then
            ' Fit headers and values are read back from the parameter grid as displayed, so they
            ' reflect the last UpdateParameterGrid. Linear fits export three parameter columns and
            ' four-parameter fits export five.
            With _parameterGridControl
                'header
                e.Variables.SetVariable("CurveFittingHeaders.CurveHeader", .Item(0, 1).Text)
                e.Variables.SetVariable("CurveFittingHeaders.FunctionHeader", .Item(0, 2).Text)

                If _plotInstance.PlotSettings.FittingFunction = FittingFunction.Linear Then
                    e.Variables.SetVariable("CurveFittingHeaders.Parameter1Header", .Item(0, 3).Text)
                    e.Variables.SetVariable("CurveFittingHeaders.Parameter2Header", .Item(0, 4).Text)
                    e.Variables.SetVariable("CurveFittingHeaders.Parameter3Header", .Item(0, 5).Text)
                Else
                    e.Variables.SetVariable("CurveFittingHeaders.Parameter1Header", .Item(0, 3).Text)
                    e.Variables.SetVariable("CurveFittingHeaders.Parameter2Header", .Item(0, 4).Text)
                    e.Variables.SetVariable("CurveFittingHeaders.Parameter3Header", .Item(0, 5).Text)
                    e.Variables.SetVariable("CurveFittingHeaders.Parameter4Header", .Item(0, 6).Text)
                    e.Variables.SetVariable("CurveFittingHeaders.Parameter5Header", .Item(0, 7).Text)
                End If

                'Body
                Dim index As Integer
                ' One report row per parameter-grid row, using FormattedText for the parameter
                ' columns. A failed fit exports its message in the function column with empty
                ' parameter cells.
                For index = 1 To .RowCount
                    row = e.TableRows.AddTableRow

                    row.SetColumnVariable("CurveFitting.CurveValue", .Item(index, 1).Text)
                    row.SetColumnVariable("CurveFitting.FunctionValue", .Item(index, 2).Text)

                    If _plotInstance.PlotSettings.FittingFunction = FittingFunction.Linear Then
                        row.SetColumnVariable("CurveFitting.Parameter1Value", .Item(index, 3).FormattedText)
                        row.SetColumnVariable("CurveFitting.Parameter2Value", .Item(index, 4).FormattedText)
                        row.SetColumnVariable("CurveFitting.Parameter3Value", .Item(index, 5).FormattedText)
                    Else
                        row.SetColumnVariable("CurveFitting.Parameter1Value", .Item(index, 3).FormattedText)
                        row.SetColumnVariable("CurveFitting.Parameter2Value", .Item(index, 4).FormattedText)
                        row.SetColumnVariable("CurveFitting.Parameter3Value", .Item(index, 5).FormattedText)
                        row.SetColumnVariable("CurveFitting.Parameter4Value", .Item(index, 6).FormattedText)
                        row.SetColumnVariable("CurveFitting.Parameter5Value", .Item(index, 7).FormattedText)
                    End If
                Next
            End With
        End If
    End Sub 'End Sub - Print

#End Region

    ''' <summary>
    ''' Formats one ranked list for the report, compressing runs of cycle numbers into ranges or
    ''' listing other values without duplicates, and prefixes the result with "Cycle " or the x
    ''' variable's name.
    ''' </summary>
    Private Function GetRankedVariables(ByVal variable As String, ByVal ranking As RankingValue) As String

        Dim temp As String
        Dim tempString As String
        Dim StringsList As Specialized.StringCollection = Nothing
        Dim StringsList2 As Specialized.StringCollection = New Specialized.StringCollection

        Dim Variables As String = ""

        ' The list is chosen by ranking class. All three members of RankingValue are covered, so
        ' StringsList is always assigned.
        Select Case ranking
            Case RankingValue.High
                StringsList = _plotInstance.RankedAsHigh
            Case RankingValue.Low
                StringsList = _plotInstance.RankedAsLow
            Case RankingValue.Medium
                StringsList = _plotInstance.RankedAsMedium
        End Select

        Dim startValue As Integer
        Dim endValue As Integer
        Dim value As Integer
        ' For Cycle Number every entry must parse with CInt; the highest value ends up in
        ' endValue.
        If _plotInstance.PlotSettings.XAxisVariableName = "Cycle Number" Then

            ' Get highest cycle number in ranking list (kept in endValue)
            endValue = 0
            For m As Integer = 0 To StringsList.Count - 1
                value = CInt(StringsList.Item(m))
                If (value > endValue) Then
                    endValue = value
                End If
            Next

            ' Loop through each list item and compressing runs to ranges
            ' for example [4,6,7,8,12] becomes 4, 6 - 8, 12
            startValue = 0
            'Loop through 1 to highest value in list
            For i As Integer = 1 To endValue + 1
                ' Trace for [4, 6, 7, 8, 12]: 4 opens a run and 5 closes it as "4". 6 adds ", "
                ' and opens a run, 7 and 8 extend it, and 9 closes it as "6 - 8". 12 adds ", " and
                ' 13 closes it, giving "4, 6 - 8, 12". The loop runs to max + 1 so the last run is
                ' closed.
                value = i

                tempString = ""

                ' A run is closed only on the number right after its end. The numbers after that,
                ' like 10 and 11 in the trace, add nothing.
                If Not StringsList.Contains(CStr(i)) Then

                    'If a range has been started and the previous value was the end of it,
                    'create the end of the range, for example "4 - 8" or "12"
                    If startValue <> 0 And value = endValue + 1 Then
                        If startValue = endValue Then
                            tempString = CStr(startValue)
                        Else
                            tempString = CStr(startValue) + " - " + CStr(endValue)
                        End If

                        Variables = Variables & tempString
                    End If

                ElseIf startValue = 0 Or (Not value = endValue + 1) Then
                    ' A new range is started, add a comma to separate it
                    ' from the previous range
                    If startValue <> 0 Then
                        ' The comma is added when a new run opens, not when one closes, so the
                        ' text never ends with a separator.
                        Variables = Variables & ", "
                    End If
                    startValue = value
                    endValue = value

                Else
                    'Otherwise only set the endvalue so that it can go into the range creator above
                    endValue = value
                End If
            Next
        Else ' Other selected ranking variables (Not Cycle Number)

            ' Other variables are de-duplicated in first-seen order and joined with ", ": 5, 10, 5
            ' becomes "5, 10".
            For Each temp In StringsList
                If Not StringsList2.Contains(temp) Then
                    StringsList2.Add(temp)
                End If
            Next

            For Each temp In StringsList2
                If Variables = "" Then
                    Variables = temp
                Else
                    Variables = Variables & ", " & temp
                End If
            Next
        End If

        ' An empty result stays empty, with no "Cycle" or variable-name prefix.
        If Variables <> "" Then
            If _plotInstance.PlotSettings.XAxisVariableName = "Cycle Number" Then
                tempString = "Cycle " & Variables
            Else
                tempString = _plotInstance.PlotSettings.XAxisVariableName & " " & Variables
            End If
        Else
            tempString = Variables
        End If

        Return tempString

    End Function

#Region " Properties "

    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return Me._plotInstance.Name
        End Get
    End Property

    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return Me._plotInstance.ClassDisplayName
        End Get
    End Property

    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            ' Help topic name made from "Plot_" and the enum member name.
            Return "Plot_" & Solrato.X100.Evaluation.Plot.HelpTopic.Plot.ToString()
        End Get
    End Property

    Public Overrides ReadOnly Property TutorialHelpTopic() As String
        Get
            Return "gs_plot"
        End Get
    End Property

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' Flag values meant to be combined with Or. Each member is a separate bit, except
    ''' VisiblePoints, which is 0.
    ''' </summary>
    Friend Enum AxisAutoScaleStyle
        VisiblePoints = &H0 '0
        IncludeHidden = &H1 '1
        ForceIntegerScale = &H2 '2
        PointMarker = &H4 '4
        PointLabel = &H8 '8
        InitializeAutoScale = &H10 '16
        AddMargin = &H20 '32
        IncludeCursors = &H40 '64
        IncludeAreaSelections = &H80  '128
    End Enum

    ''' <summary>
    ''' XAxis and Bottom share 0, and YAxis and Left share 2, so either name selects the same axis
    ''' in BChart5 calls and AxisId assignments.
    ''' </summary>
    Friend Enum AxisPosition As Short
        XAxis = 0
        YAxis = 2
        Bottom = 0
        Top = 1
        Left = 2
        Right = 3
    End Enum

    Friend Enum AxisScaleType As Short
        Manual = 0
        Adjust = 1
        Incremental = 2
        User = 3
    End Enum

    ''' <summary>
    ''' Codes written to the chart's LabelOrientation by SetChartLabel. The y-axis title uses
    ''' VerticalBottomUp.
    ''' </summary>
    Friend Enum LabelOrientation As Short
        Horizontal = 0
        VerticalTopDown = 1
        UpSideDown = 2
        VerticalBottomUp = 3
    End Enum

    ''' <summary>
    ''' Codes written to the chart's LabelId by SetChartLabel, one per label position on the chart.
    ''' </summary>
    Friend Enum LabelPosition As Short
        LeftTop = 0
        CenterTop = 1
        RightTop = 2
        LeftCenter = 3
        RightCenter = 4
        LeftBottom = 5
        CenterBottom = 6
        RightBottom = 7
    End Enum

    ''' <summary>
    ''' Line style codes for cCrvCreate and cCrvExprCreate. UpdateChart uses Null for legend-only
    ''' curves and Solid for fitted curves.
    ''' </summary>
    Friend Enum LineStyle
        Solid = 0   ' ----------------------------------'
        Dash = 1        '-------  -------  -------  -------'
        Dot = 2         '-  -  -  -  -  -  -  -  -  -  -  -  -  - '
        DashDot = 3        '------  -  -  ------  -  -  ------  -  - '
        DashDotDot = 4     '-------  -  -  -  -------  -  -  -  -------'
        Null = 5
        InsideFrame = 6
    End Enum

    ''' <summary>
    ''' Marker shape codes from 0 to 10, plus two high-bit values declared separately from the
    ''' shapes.
    ''' </summary>
    Friend Enum MarkerStyle
        None = 0
        Cross = 1       ' +'
        X = 2       ' x     '
        Square = 3      ' []'
        SolidSquare = 4 ' solid []   '
        Diamond = 5     ' <>'
        SolidDiamond = 6    '<solid>'
        TriUp = 7       ' /\ '
        SolidTriUp = 8  '<solid/\>
        TriDown = 9     ' \/ '
        SolidTriDown = 10   '<solid\/>
        ThreePointRPoint = &H8000
        ThreePointAPoint = &H4000
    End Enum

    ''' <summary>
    ''' Selects which of the Plot's ranked lists GetRankedVariables formats.
    ''' </summary>
    Private Enum RankingValue
        High = 0
        Medium = 1
        Low = 2
    End Enum

#End Region

End Class 'PlotWindow
