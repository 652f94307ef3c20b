' Sets up the plot window that shows plot data both as tables and as a chart. The constructor
' keeps the Plot and hooks its events. It then makes sure the plot settings hold a full list and a
' checked list of value-grid column names, filling them with defaults only when they are missing.
' After that it runs the initialization helpers in a fixed order and fills the grids and chart
' from the plot. The helpers build the previous/next selection boxes, format both grids through
' one shared routine, configure the chart and its popup menu, and assemble the tools menu button.
Option Explicit On 

Imports System.IO
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Math
Imports System.Math
Imports System.ComponentModel
Imports BchartLib
Imports Solrato.X100.SharedModules.Grid
Imports System.Collections.Generic
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms

''' --- <b>Description</b>
'''     Class for Presenting the Plot Window (Tabular and Chart form)
'''     Mainpulate the grid and BChart to Display the Data
'''     Contains two grids and one chart instance
Partial Friend Class PlotWindow
    Inherits MDIChildBaseForm

    ' The window's fields are declared once, in PlotWindow.FieldsAndDispose.vb.

    ''' -- <b>Description</b>
    ''' 		Constructor
    ''' 	-- <b>Arguments</b>
    ''' 		plotInstance as Plot   : instance , contains parameters for Plot to Display the DAta
    ''' 	-- <b>Return</b>
    ''' 		None
    ''' 	-- <b>Exceptions</b>
    ''' 		None
    Public Sub New(ByVal plotInstance As Plot)
        MyBase.New()
        ' Collects the display names of the plot variables that HideKeyword does not hide; they
        ' are used only if the full column list is created below.
        Dim variableList As ArrayList = New ArrayList
        Dim name As String

        ' _plotInstance supplies the settings, data reader and annotations that every Initialize
        ' method below reads, so it is assigned before any of them run.
        _plotInstance = plotInstance
        _numericalFormat = _plotInstance.PlotSettings.ReportPointYAxisAdjustment.NumericalFormat
        _isResultView = False

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Mono lays the anchored main panel out wider than the window, past the value grid: it fills the
        ' window between the selection bar and the footer instead.
        _mainPanel.Dock = DockStyle.Fill
        ' WinForms docks controls in reverse z-order, so bringing the filled panel to the front
        ' makes it lay out last and take only the space the other docked controls leave.
        _mainPanel.BringToFront()

        ' Any exception from here on is shown in a dialog and not rethrown, so the window is still
        ' constructed, but with only the parts set up before the failure.
        Try
            ' Setup event handlers
            AddHandler _plotInstance.OnCloseWindow, AddressOf _plotInstance_OnCloseWindow
            AddHandler _plotInstance.OnShow, AddressOf _plotInstance_OnShow
            AddHandler _plotInstance.OnUpdateData, AddressOf _plotInstance_OnUpdateData
            ' Track when Bchart gets focus
            AddHandler _bchart.GotFocus, AddressOf _bChart_GotFocus

            '###############################################################
            '''''' Prepare Column name for ValueGrid
            For Each name In _plotInstance.PlotSettings.Variables.GetDisplayNames
                If (PlotConfigSettings.HideKeyword(name) = False) Then variableList.Add(name)
            Next
            ' The full column list is stored in PlotSettings and built only when absent, so a
            ' stored list is kept unchanged. A new list holds the fixed columns, then the
            ' plot-type columns, then the variable names. For example, a CleanScreen plot with
            ' variables Fc and Ligand gets X-Value, Y-Value, File Number, Result File, Cycle,
            ' Included, Sample Position, Residual Binding, Cut-off, Fc, Ligand.
            If plotInstance.PlotSettings.ValueGridColumnListFull Is Nothing Then
                plotInstance.PlotSettings.ValueGridColumnListFull = New ArrayList
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("X-Value")
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("Y-Value")
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("File Number")
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("Result File")
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("Cycle")
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("Included")
                plotInstance.PlotSettings.ValueGridColumnListFull.Add("Sample Position") 'R1.1
                If _plotInstance.PlotSettings.EvaluationPlotType = EvaluationPlotType.CleanScreen Then
                    plotInstance.PlotSettings.ValueGridColumnListFull.Add("Residual Binding") '1.0.4 CleanScreen
                    plotInstance.PlotSettings.ValueGridColumnListFull.Add("Cut-off") '1.0.4 CleanScreen
                End If
                ' add binding column
                If _plotInstance.PlotSettings.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then
                    plotInstance.PlotSettings.ValueGridColumnListFull.Add("R > Rmax") '1.0 BLS
                    plotInstance.PlotSettings.ValueGridColumnListFull.Add("Slow Diss") '1.1 BLS
                    plotInstance.PlotSettings.ValueGridColumnListFull.Add(_SLOPE_TEXT) '1.1 BLS
                    plotInstance.PlotSettings.ValueGridColumnListFull.Add("Cut-off") '1.0.4 BLS
                End If
                plotInstance.PlotSettings.ValueGridColumnListFull.AddRange(variableList.ToArray)
            End If
            ' The checked (shown) columns get defaults only when the list is absent. Fc, Ligand
            ' and Sample are checked only if the full list holds them, and Sample Position is
            ' checked together with Sample.
            If plotInstance.PlotSettings.ValueGridColumnListChecked Is Nothing Then
                plotInstance.PlotSettings.ValueGridColumnListChecked = New ArrayList
                Select Case _plotInstance.PlotSettings.EvaluationPlotType
                    Case EvaluationPlotType.CleanScreen
                        ' With the "File & Cycle" X axis, File Number is checked ahead of Cycle so
                        ' both identify the point; otherwise only Cycle is checked.
                        If _plotInstance.PlotSettings.XAxisVariableName = "File & Cycle" Then plotInstance.PlotSettings.ValueGridColumnListChecked.Add("File Number")
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Cycle")
                        If plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Fc") Then plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Fc")
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Y-Value")
                        If plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Ligand") Then plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Ligand")
                        If plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Sample") Then
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Sample")
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Sample Position")
                        End If
                        ' add binding column
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Cut-off")
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Residual Binding")
                        ' moving up column to head
                        MoveCheckedColumnsToTop()

                    ' Follows the CleanScreen order, but checks the four binding-level columns
                    ' added to the full list for this plot type instead of Residual Binding.
                    Case EvaluationPlotType.BindingLevelScreen '1.0 BLS
                        If _plotInstance.PlotSettings.XAxisVariableName = "File & Cycle" Then plotInstance.PlotSettings.ValueGridColumnListChecked.Add("File Number")
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Cycle")
                        If plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Fc") Then plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Fc")
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Y-Value")
                        If plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Ligand") Then plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Ligand")
                        If plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Sample") Then
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Sample")
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Sample Position")
                        End If
                        ' add binding column
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add("R > Rmax") '1.0 BLS
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Slow Diss")
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add(_SLOPE_TEXT)
                        plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Cut-off") '1.0 BLS
                        ' moving up column to head
                        MoveCheckedColumnsToTop()

                    ' The other plot types check X-Value and Y-Value first. The "File & Cycle" X
                    ' axis also adds File Number and Cycle, and Sample is added whenever the full
                    ' list has it.
                    Case Else
                        If _plotInstance.PlotSettings.XAxisVariableName = "File & Cycle" Then
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("X-Value")
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Y-Value")
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("File Number")
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Cycle")
                            If plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Sample") Then plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Sample")
                        Else
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("X-Value")
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Y-Value")
                            If plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Sample") Then plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Sample")
                        End If
                End Select
                ' add annotations to ValueGridColumnListChecked (by default, add all)
                If Not _plotInstance.Annotations Is Nothing Then
                    For Each annotation As Annotation In _plotInstance.Annotations
                        If Not plotInstance.PlotSettings.ValueGridColumnListChecked.Contains("Annot:" + annotation.Value) Then
                            plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Annot:" + annotation.Value)
                        End If
                    Next
                End If

            End If

            ' Each annotation gets an "Annot:"-prefixed column in the full list even when the list
            ' was stored. The Contains check stops a reopened window from adding the same
            ' annotation twice.
            If Not _plotInstance.Annotations Is Nothing Then
                For Each annotation As Annotation In _plotInstance.Annotations
                    If Not plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Annot:" + annotation.Value) Then
                        plotInstance.PlotSettings.ValueGridColumnListFull.Add("Annot:" + annotation.Value)
                    End If
                Next
            End If

            ' With an active ranking mode, ranking columns that are checked but missing from the
            ' full list are added to it. This keeps every checked ranking column present in the
            ' full list; unchecked ranking columns are not added.
            If Not Me.RankingCutOff Is Nothing AndAlso Not Me.RankingCutOff.RankingMode = RankingMode.None AndAlso Not plotInstance.PlotSettings.ValueGridColumnListFull Is Nothing Then
                If plotInstance.PlotSettings.ValueGridColumnListChecked.Contains("Ranking") AndAlso Not plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Ranking") Then
                    plotInstance.PlotSettings.ValueGridColumnListFull.Add("Ranking")
                End If
                If plotInstance.PlotSettings.ValueGridColumnListChecked.Contains("Ranking value") AndAlso Not plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Ranking value") Then
                    plotInstance.PlotSettings.ValueGridColumnListFull.Add("Ranking value")
                End If
                If plotInstance.PlotSettings.ValueGridColumnListChecked.Contains("Cut-off") AndAlso Not plotInstance.PlotSettings.ValueGridColumnListFull.Contains("Cut-off") Then
                    plotInstance.PlotSettings.ValueGridColumnListFull.Add("Cut-off")
                End If
            End If

            'Changed to use the stored columns from property window
            InitializePreviousNextDialogs()
            InitializeParameterGrid()
            InitializeValueGrid()
            InitializeRankingGrid()
            InitializeChart()
            InitializeChartCustomMenu()
            InitializeToolMenuButton()
            InitializeCutOffListControl()
            ViewAdjustmentInfo()
            initializeRankingCutOff()
            ' The default-ranking button is enabled only when RankingCutOff has at least one
            ' control sample, read after initializeRankingCutOff has run.
            _createDefaultRankingButton.Enabled = Me.RankingCutOff.ControlSamplesTable.Count > 0

            _bchart.LegendVisible = _plotInstance.PlotSettings.LegendVisible

            ' Populate the grids and chart.
            'This is important for updating the when new results are opened.
            UpdateGridsAndChart()

            ' The selected curve names and variable values from the settings are passed through
            ' CopyArraylist into window fields after the grids and chart are filled.
            _selectedCurves = CopyArraylist(_plotInstance.PlotSettings.SelectedCurveNames)
            _selectedVariablesValues = CopyArraylist(_plotInstance.PlotSettings.SelectedVariableValues)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub ' New


    ''' <summary>
    ''' Moves every checked column that exists in the full list to the head of the full list,
    ''' keeping the checked order. For example, with full = X-Value, Y-Value, File Number, Cycle and
    ''' checked = Cycle, Y-Value: step one moves Y-Value to the front, step two moves Cycle in front
    ''' of it, giving Cycle, Y-Value, X-Value, File Number. Checked names missing from the full list
    ''' are skipped.
    ''' </summary>
    Private Sub MoveCheckedColumnsToTop()
        Dim full As ArrayList = _plotInstance.PlotSettings.ValueGridColumnListFull
        Dim checked As ArrayList = _plotInstance.PlotSettings.ValueGridColumnListChecked
        ' Walking the checked list backwards and inserting each name at index 0 leaves the first
        ' checked name at the very front.
        For i As Integer = checked.Count - 1 To 0 Step -1
            Dim cname As Object = checked.Item(i)
            Dim idx As Integer = full.IndexOf(cname)
            If idx >= 0 Then
                full.RemoveAt(idx)
                full.Insert(0, cname)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the curve, cycle type and variable value selection boxes from the plot settings.
    ''' Each box's columns and items are cleared first, so a repeated call replaces its contents
    ''' instead of appending to them.
    ''' </summary>
    Friend Sub InitializePreviousNextDialogs()
        Dim row As Dictionary(Of String, Object)
        Dim dispName As String = ""

        'Curve Name
        Dim selectionList As ArrayList = New ArrayList
        _curveNameSelectBox.ClearColumns()
        _curveNameSelectBox.ClearItems()

        _curveNameSelectBox.AllowMultiSelect = True
        _curveNameSelectBox.AddColumn("Curve Name", False)
        Dim curveName As Object
        For Each curveName In _plotInstance.PlotSettings.AvailableCurveNames
            row = New Dictionary(Of String, Object)
            row.Add("Curve Name", curveName)
            _curveNameSelectBox.AddItem(row)
        Next
        _curveNameSelectBox.SortCol(1, False) 'Sort them to ascending order. 1 is the order number for the first column.

        ' If no curves are selected in the settings, or applying the saved selection throws, the
        ' first curve is selected instead.
        Try
            If _plotInstance.PlotSettings.SelectedCurveNames.Count > 0 Then
                _curveNameSelectBox.SetSelection(_plotInstance.PlotSettings.SelectedCurveNames)
            Else
                _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
            End If
        Catch ex As Exception
            _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
        End Try

        'Cycle Type
        _cycleTypeSelectBox.ClearColumns()
        _cycleTypeSelectBox.ClearItems()
        _cycleTypeSelectBox.AllowMultiSelect = True
        ' Code added to make sure if ASP is blank in Property section dropdown, it displays as 
        ' Other in cycle dropdown. Method PlotConfigSettings.GetDisplayName is called to show map
        ' empty ASP to "Other".
        dispName = PlotConfigSettings.GetDisplayName("AssayStepPurpose")
        _cycleTypeSelectBox.AddColumn(dispName, False)
        Dim assayStepPurpose As String
        For Each assayStepPurpose In _plotInstance.PlotSettings.AvailableCycleASPs
      
            row = New Dictionary(Of String, Object)
            row.Add(dispName, assayStepPurpose)
            _cycleTypeSelectBox.AddItem(row)
        Next

        ' The cycle types come from the plot; when that list is empty the first cycle type is
        ' selected.
        selectionList = _plotInstance.GetCycleTypesAsArraylist()
        _cycleTypeSelectBox.SortCol(1, False)
        If selectionList.Count > 0 Then
            _cycleTypeSelectBox.SetSelection(selectionList)
        Else
            _cycleTypeSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
        End If

        'Variable Values
        If _plotInstance.PlotSettings.PlotType = PlotType.ReportPointVsVariable Then
            _variableValuesItemPreviousNext.Visible = True
            _variableValuesSelectBox.ClearColumns()
            _variableValuesSelectBox.ClearItems()
            _variableValuesSelectBox.AllowMultiSelect = True
            ' xIsNumerical is passed as the second AddColumn argument, which the other boxes pass
            ' as False. It becomes True when the X axis is "Cycle" or matches the trimmed display
            ' name of a numerical keyword; both checks sit inside the loop, so an empty keyword
            ' list leaves it False.
            Dim xIsNumerical As Boolean = False
            If _plotInstance.DataReader.NumericalKeywordNames() IsNot Nothing Then
                Dim numericalKWName As String
                For Each numericalKWName In _plotInstance.DataReader.NumericalKeywordNames()
                    If _plotInstance.PlotSettings.XAxisVariableName.Trim = "Cycle" Or _plotInstance.RetrieveKeyWordDisplayName(numericalKWName).Trim = _plotInstance.PlotSettings.XAxisVariableName Then
                        xIsNumerical = True
                    End If
                Next
            End If
            ' Code added to make sure if keyword's displayname is blank in Property section dropdown, it displays as 
            ' "not defined" in variables dropdown. Method PlotConfigSettings.GetDisplayName is called to show map
            ' empty keyword to "not defined".
            dispName = PlotConfigSettings.GetDisplayName(_plotInstance.PlotSettings.XAxisVariableName)
            _variableValuesSelectBox.AddColumn(dispName, xIsNumerical)
            For Each variableValue As Object In _plotInstance.PlotSettings.AvailableVariableValues
                row = New Dictionary(Of String, Object)
                row.Add(dispName, variableValue)
                _variableValuesSelectBox.AddItem(row)
            Next
            _variableValuesSelectBox.SortCol(1, False)
            ' Unlike the other boxes, there is no first-item fallback here: the stored selection
            ' is applied as it is, even when it is empty.
            _variableValuesSelectBox.SetSelection(_plotInstance.PlotSettings.SelectedVariableValues)
        Else
            _variableValuesItemPreviousNext.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Wraps the parameter grid with a copy/paste context menu, fixes its height at
    ''' _PARAMETER_MAX_HEIGHT and formats it with no columns.
    ''' </summary>
    Private Sub InitializeParameterGrid()
        Dim cm As ContextMenu = New ContextMenu
        _parameterGridWrapper = New GridWrapper(_parameterGridControl, Nothing)
        _parameterGridWrapper.AddCopyPasteMenu(cm, True, False, False, False, True)
        _parameterGridControl.Size = New Size(_parameterGridControl.Size.Width, _PARAMETER_MAX_HEIGHT)
        FormatGrid(_parameterGridControl, New ArrayList, New ArrayList, New ArrayList, _parameterGridWrapper)
    End Sub

    Private Sub InitializeValueGrid()
        ' A new wrapper replaces the old one for the same grid, taking over the old wrapper's
        ' context menu.
        Dim vGridOrginalWrapper As GridWrapper = _valueGridWrapper
        _valueGridWrapper = New GridWrapper(_valueGridControl, Nothing)
        _valueGridWrapper.GetContextMenuFrom(vGridOrginalWrapper)

        ' One width and one alignment are added per checked column, so the list counts match and
        ' FormatGrid creates every column.
        Dim width As ArrayList = New ArrayList()
        Dim alignment As ArrayList = New ArrayList()
        For m As Integer = 0 To _plotInstance.PlotSettings.ValueGridColumnListChecked.Count - 1
            width.Add(VALUE_GRID_COLUMN_WIDTH)
            alignment.Add(VALUE_GRID_ALIGN)
        Next

        FormatGrid(_valueGridControl, _plotInstance.PlotSettings.ValueGridColumnListChecked, width, alignment, _valueGridWrapper)

        ' With no checked columns, multi-column sort stays off. Otherwise it is switched off and
        ' then on, the first column header is tagged ascending, and GridSortOrder and SortedColumn
        ' in the settings are set to match.
        If _plotInstance.PlotSettings.ValueGridColumnListChecked.Count = 0 Then
            _valueGridWrapper.SetMultiColumnSortEnabled(False)
        Else
            _valueGridWrapper.SetMultiColumnSortEnabled(False)
            _valueGridWrapper.SetMultiColumnSortEnabled(True)
            _valueGridControl(0, 1).Tag = System.ComponentModel.ListSortDirection.Ascending
            'Sort by up arrow
            _plotInstance.PlotSettings.GridSortOrder = ListSortDirection.Ascending
            _plotInstance.PlotSettings.SortedColumn = 1 'sort by the first column
        End If

        '//Hide the value grid if the grid do not have any coulmns
        If (_valueGridControl.ColCount = 0) Then
            _verticalSplitter.Visible = False
            _valueGridControl.Visible = False
        Else
            _verticalSplitter.Visible = True
            _valueGridControl.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Clears and restyles a grid through its wrapper, then creates one header column per name with
    ''' the given width and alignment. The grid ends read-only; ReadOnly is turned off while headers
    ''' and styles are written.
    ''' </summary>
    Private Sub FormatGrid(ByVal grid As GridControl, ByVal colNames As ArrayList, ByVal colWidths As ArrayList, ByVal colAlignment As ArrayList, ByVal theGridWrapper As GridWrapper)
        grid.ReadOnly = False
        theGridWrapper.ClearCellsInGrid(True)
        theGridWrapper.RemoveYellowishColorToneInHeaders()
        theGridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        theGridWrapper.PreventRowHeightResize = True
        ' The sorting header cell model is registered only once per grid, so formatting the same
        ' grid again does not add it twice.
        If Not grid.CellModels.ContainsKey("ColumnHeaderCell") Then
            grid.CellModels.Add("ColumnHeaderCell", New GridSortColumnHeaderCellModel(grid.Model))
        End If
        theGridWrapper.SetBackgroundColor(System.Drawing.Color.White)
        theGridWrapper.ColumnsResizePreventZeroSizeColumns = True

        theGridWrapper.FreezeHeaderRows()

        grid.CommandStack.Enabled = True
        grid.BorderStyle = BorderStyle.FixedSingle

        theGridWrapper.HideDefaultHeaderColumn(True)
        grid.DefaultColWidth = 50
        grid.DefaultRowHeight = 20
        grid.SelectCellsMouseButtonsMask = MouseButtons.Left

        grid.HScroll = True
        ' Allow cut, copy and paste of values from spreadsheet.
        grid.Model.CutPaste.ClipboardFlags = grid.Model.CutPaste.ClipboardFlags Or CType(3, GridClipboardFlags)

        'Not Active CurrentCell on single click
        grid.ActivateCurrentCellBehavior = GridCellActivateAction.None

        theGridWrapper.DisableDragNDrop()
        grid.AllowSelection = CType(253, GridSelectionFlags)

        Dim nCols As Integer
        ' nCols stays 0 when the name and width counts differ, so such a call leaves the grid with
        ' no columns.
        If colNames.Count = colWidths.Count Then
            nCols = colNames.Count
        End If
        grid.ReadOnly = False

        theGridWrapper.BeginUpdate()
        ' Rows are reset to 0, which leaves only header row 0; the data rows are filled elsewhere.
        grid.RowCount = 0
        grid.ColCount = nCols ' reset row and col count
        'Set the height of the first row. 
        grid.RowHeights.Item(0) = 15
        ' Grid columns start at 1 because column 0 is the header column, while the lists start at
        ' 0, hence the i - 1.
        For i As Integer = 1 To nCols
            grid.Item(0, i).Text = CType(colNames(i - 1), String)
            grid.ColWidths.Item(i) = CType(colWidths(i - 1), Integer)
            grid.ColStyles.Item(i).HorizontalAlignment = CType(colAlignment(i - 1), GridHorizontalAlignment)
        Next

        'NOTE: Limit the width of the grid to half of the window
        Dim Width As Integer = grid.ColWidths.GetTotal(0, grid.ColCount)
        ' The width is the sum of the column widths plus 4 and the scroll bar width, capped at
        ' half the window. For example, 400 + 4 + 17 = 421 in a 600-pixel window becomes 300.
        Width = Width + (4 + SystemInformation.VerticalScrollBarWidth)
        If Width >= MyBase.Width / 2 Then
            Width = CInt(MyBase.Width / 2)
        End If
        grid.Width = Width
        grid.WantTabKey = False

        ' Updates are held between BeginUpdate and EndUpdate, so all header changes take effect
        ' together.
        theGridWrapper.EndUpdate(True)
        grid.ReadOnly = True
    End Sub

    Private Sub InitializeChart()
        ' Each AxisId assignment is followed by an AxisAutoScale assignment, applying the same
        ' auto-scale setting to axes 0, 2 and 3. AxisId is then set back to 0.
        With _bchart
            .AutoZoom = True
            .DlgScale = CShort(1)
            .DlgGridlines = CShort(1)
            .DlgLegend = CShort(1)
            .AxisId = CShort(0)   'X axis
            .AxisAutoScale = CShort(3)  'Auto scale based on the autoScale and AutoScaleMode settings
            .AxisId = CShort(2) 'Rvu left
            .AxisAutoScale = CShort(3)
            .AxisId = CShort(3) 'Rvu right
            .AxisAutoScale = CShort(3)
            .AxisId = CShort(0) ' keep x axis 
            ' Keeps the chart out of the Tab key order.
            .TabStop = False
        End With

        ' Also called again by the constructor; that is harmless because the menu is cleared
        ' before it is rebuilt.
        InitializeChartCustomMenu()
        InitiateToolTipDelays()

    End Sub

    Private Sub InitializeChartCustomMenu()
        _bchart.AllowPopupMenu = True

        ' Clearing first means repeated calls rebuild the menu instead of adding duplicate items.
        ClearChartCustomMenu(_bchart)

        ' Show Sensorgram and Exclude Cycle are added hidden, so they stay out of the popup menu
        ' until code elsewhere makes them visible.
        AddChartCustomMenuItem("Show Sensorgram", _CUSTOM_MENU_SENSORGRAM, True, _bchart)
        SetChartCustomMenuVisible(_CUSTOM_MENU_SENSORGRAM, False, _bchart)

        AddChartCustomMenuItem("Exclude Cycle", _CUSTOM_MENU_EXCLUDE_CYCLE, True, _bchart)
        SetChartCustomMenuVisible(_CUSTOM_MENU_EXCLUDE_CYCLE, False, _bchart)

        AddChartCustomMenuItem("-", _CUSTOM_MENU_SEPARATOR_1, True, _bchart)

        ' The Labels item's check mark follows LabelsVisible in the plot settings.
        AddChartCustomMenuItem("Labels", _CUSTOM_MENU_LABELS, True, _bchart)
        SetChartCustomMenuChecked(_CUSTOM_MENU_LABELS, _plotInstance.PlotSettings.LabelsVisible, _bchart)

        AddChartCustomMenuItem("Caption", _CUSTOM_MENU_CAPTION, True, _bchart)
    End Sub

    Private Sub InitializeToolMenuButton()
        'Sort
        _colorByMenuItem.Text = _TOOLS_MENU_COLOR_BY
        _sortMenuItem.Text = _TOOLS_MENU_SORT

        Dim sortAsDefinedMenuItem As MenuItem = New MenuItem
        sortAsDefinedMenuItem.Text = _TOOLS_MENU_SORT_AS_DEFINED
        ' Each sort item is checked only if it matches the stored SortOrder. All three share
        ' Sort_Click, which has to tell them apart by the sender.
        sortAsDefinedMenuItem.Checked = _plotInstance.PlotSettings.SortOrder = SortOrder.AsDefined
        _sortMenuItem.MenuItems.Add(sortAsDefinedMenuItem)
        AddHandler sortAsDefinedMenuItem.Click, AddressOf Sort_Click

        Dim sortAscendingMenuItem As MenuItem = New MenuItem
        sortAscendingMenuItem.Text = _TOOLS_MENU_SORT_ASCENDING
        sortAscendingMenuItem.Checked = _plotInstance.PlotSettings.SortOrder = SortOrder.Ascending
        _sortMenuItem.MenuItems.Add(sortAscendingMenuItem)
        AddHandler sortAscendingMenuItem.Click, AddressOf Sort_Click

        Dim sortDescendingMenuItem As MenuItem = New MenuItem
        sortDescendingMenuItem.Text = _TOOLS_MENU_SORT_DESCENDING
        sortDescendingMenuItem.Checked = _plotInstance.PlotSettings.SortOrder = SortOrder.Descending
        _sortMenuItem.MenuItems.Add(sortDescendingMenuItem)
        AddHandler sortDescendingMenuItem.Click, AddressOf Sort_Click

        'Curve Fit
        If _plotInstance.PlotSettings.PlotFittedCurves Then
            If _plotInstance.PlotSettings.FittingFunction = FittingFunction.Linear Then
                _linearCurveFitCb.Checked = True
            ElseIf _plotInstance.PlotSettings.FittingFunction = FittingFunction.Parameter Then
                _fourParameterCb.Checked = True
            End If
            If _plotInstance.PlotSettings.ShowParameterGrid Then
                _displayCurveParametersCb.Checked = True
            End If
            _FitByColorCb.Checked = _plotInstance.PlotSettings.FitByColors
        Else
            _turnOffCurveFitCb.Checked = True
            _displayCurveParametersCb.Enabled = False
        End If

        'Table Columns
        _tableColumnsToolsMenuItem.Text = "Table Columns..."
        AddHandler _tableColumnsToolsMenuItem.Click, AddressOf TableColumnsToolsMenuItem_Click

        ' Edit Annotations
        If _plotInstance.EvaluationPlotType <> 0 Then
            _editAnnotationsMenuItem.Text = "Edit Annotations..."
            AddHandler _editAnnotationsMenuItem.Click, AddressOf EditAnnotationsMenuItem_Click
        End If

        ' Binding Behavior Sensitivity -- used by binding level screen only
        If _plotInstance.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then
            _sensitivityMenuItem.Text = "Binding Behavior Sensitivity..." '1.0 BLS
            AddHandler _sensitivityMenuItem.Click, AddressOf SensitivityMenuItem_Click
        End If

        'Changed tool menu to a menu.
        _toolsMenu.MenuItems.Add(_colorByMenuItem)
        _toolsMenu.MenuItems.Add(_sortMenuItem)
        _toolsMenu.MenuItems.Add(_tableColumnsToolsMenuItem)
        If _plotInstance.EvaluationPlotType <> 0 Then
            _toolsMenu.MenuItems.Add(_editAnnotationsMenuItem)
        End If
        If _plotInstance.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then  ' Binding Behavior sensitivity is used by binding level screen only
            _toolsMenu.MenuItems.Add(_sensitivityMenuItem)
        End If
        _toolMenuButton.Menu = _toolsMenu
        ' The tools button shows _toolsMenu through its Menu property; clearing ContextMenu keeps
        ' a right-click from opening a second menu.
        _toolMenuButton.ContextMenu = Nothing
        AddHandler _toolsMenu.Popup, AddressOf ToolsMenu_Click  'Popup event is fired just before the main window menu is displayed.
    End Sub ' InitializeToolMenuButton

    ''' <summary>
    ''' Sets the text, enables the item, adds it and wires its click handler only when it is not
    ''' already in the collection, so a repeated call adds neither a second copy nor a second
    ''' handler.
    ''' </summary>
    Private Shared Sub SetupMenuItem(ByVal item As MenuItem, ByVal text As String, ByVal parentCollection As Menu.MenuItemCollection, ByVal clickHandler As EventHandler)
        If Not parentCollection.Contains(item) Then
            item.Text = text
            parentCollection.Add(item)
            item.Enabled = True
            AddHandler item.Click, clickHandler
        End If
    End Sub

End Class
