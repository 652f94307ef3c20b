' Shows calibration-free concentration results in a read-only grid wizard page, with one row per
' sample series and optional hidden sub rows, one per cycle. Init must run first: it creates the
' wrapper and the context menu that the mouse and menu handlers use. DisplayHeader lays out the
' header row and column visibility for the current wizard step. Hidden system columns carry the
' row type and the series and sub-series indices that every handler reads back. The display unit
' in _currentConcentrationUnit is shared by header drawing, the unit combo box and the conversion
' routines. User actions are raised as events rather than applied to data here, and each handler
' reports exceptions through ExceptionManager's dialog instead of letting them escape.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid

Public Class WizardGridControl

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' The unit stays empty until the ConcentrationUnit property or a unit conversion sets it,
        ' so headers built before then show empty parentheses.
        _currentConcentrationUnit = String.Empty
    End Sub 'New

    ''' <summary>
    ''' The underlying grid; Init configures it through this property inside its With block.
    ''' </summary>
    Friend ReadOnly Property Grid() As GridControl
        Get
            Return _grid
        End Get
    End Property

    ''' <summary>
    ''' Setting this only relabels the headers and changes the source unit for the next conversion;
    ''' no cell values are converted.
    ''' </summary>
    Friend Property ConcentrationUnit() As String
        Get
            Return _currentConcentrationUnit
        End Get
        Set(ByVal value As String)
            _currentConcentrationUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until Init creates it, so BeginUpdate and EndUpdate fail if called earlier.
    ''' </summary>
    Friend ReadOnly Property GridWrapper() As GridWrapper
        Get
            Return _gridWrapper
        End Get
    End Property

    ''' <summary>
    ''' Configures grid behaviour and builds the context menu; call it before the grid receives
    ''' mouse input, because the right-click handler and the menu handlers use the items created
    ''' here. The include and exclude items exist only in BaselineDrift mode and stay Nothing
    ''' otherwise. For that reason every later use of them is guarded by the same mode check.
    ''' </summary>
    Friend Sub Init(ByVal mode As EnumsAndHelp.WizardGridMode, ByVal noEdit As Boolean)

        _mode = mode
        _noEdit = CType(CInt(noEdit), EnumsAndHelp.WizardGridMode) 'unfortunately there is a enum/boolean cast, thats why we cast over integer

        ' A new wrapper is created on every call, replacing any previous one held in _gridWrapper.
        _gridWrapper = New GridWrapper(_grid, Nothing)

        With Grid

            ' Brackets all the property changes below with the EndUpdate(False) at the end of the
            ' block.
            _gridWrapper.BeginUpdate()

            .RefreshCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridRefreshCurrentCellBehavior.None
            .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            .TableStyle.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            ' Column 0 is also given width 0 by DisplayHeader and CopyTo copies its hidden flag,
            ' so it never becomes visible.
            .Cols.Hidden(0) = True
            .Model.Properties.BackgroundColor = Color.White
            .HorizontalThumbTrack = True
            .VerticalThumbTrack = True
            ' With no activation on click, cells do not enter edit mode; together with the key
            ' handlers below, this keeps the grid read-only.
            .ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None 'confusing, but right
            ' Whole-column selection is masked out, while row and cell selection remain allowed.
            .AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Any And (Not Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Column)
            .ListBoxSelectionMode = SelectionMode.MultiExtended
            .SelectCellsMouseButtonsMask = MouseButtons.Left
            ' Clears only the OLE data source flag and keeps every other controller option as it
            ' was.
            .ControllerOptions = .ControllerOptions And (Not Syncfusion.Windows.Forms.Grid.GridControllerOptions.OleDataSource)
            .WantTabKey = True
            ' No undo or redo history is kept for this grid.
            .CommandStack.Enabled = False
            .ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus

            _gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
            _gridWrapper.ColumnsResizePreventZeroSizeColumns = True

            'Syncfusion 3.1.000 problem with hidden rows
            GridControlBase.UseOldHiddenScrollLogic = True

            _contextMenu = New ContextMenu
            ' Include and exclude act on whole sample series, so they are offered only in the
            ' baseline drift step.
            If mode = EnumsAndHelp.WizardGridMode.BaselineDrift Then
                _includeMenuItem = New MenuItem(My.Resources.MENU_INCLUDE_CURVES, New EventHandler(AddressOf _contextMenu_IncludeExcludeCurves_Click))
                _excludeMenuItem = New MenuItem(My.Resources.MENU_EXCLUDE_CURVES, New EventHandler(AddressOf _contextMenu_IncludeExcludeCurves_Click))
                _contextMenu.MenuItems.Add(_includeMenuItem)
                _contextMenu.MenuItems.Add(_excludeMenuItem)
            End If
            ' The expand-cycles item exists in every mode and shares the click handler, which
            ' tells the three items apart by their text.
            _allCyclesMenuItem = New MenuItem(My.Resources.MENU_EXPAND_CYCLES, New EventHandler(AddressOf _contextMenu_IncludeExcludeCurves_Click))
            _contextMenu.MenuItems.Add(_allCyclesMenuItem)
            ' The separator divides the wizard's own items from the copy entries that
            ' AddCopyPasteMenu appends next.
            _contextMenu.MenuItems.Add(New MenuItem("-")) 'separator
            ' Copying carries both text and styles, so formatted values keep their appearance when
            ' placed on the clipboard.
            .Model.CutPaste.ClipboardFlags = .Model.CutPaste.ClipboardFlags Or GridDragDropFlags.Text Or GridDragDropFlags.Styles
            _gridWrapper.AddCopyPasteMenu(_contextMenu, True, False, False, False, True)

            _gridWrapper.EndUpdate(False)
        End With
    End Sub

    ''' <summary>
    ''' Writes the header row and column widths for a wizard step, then applies visibility rules by
    ''' setting widths to 0. The file column is hidden unless there is more than one result file.
    ''' BaselineDrift hides all result columns; ConcentrationResult shows them but hides the check
    ''' column and one of the T and standard error columns. The cycle-related columns follow
    ''' cyclesExpanded, and the system columns are always width 0.
    ''' </summary>
    Friend Sub DisplayHeader(ByVal wizardStep As EnumsAndHelp.WizardGridMode, ByVal cyclesExpanded As Boolean)
        With Grid

            ' Auto-sizing row 0 lets headers split by line feeds show all their lines.
            .RowStyles(0).AutoSize = True
            ' Column 0 plus columns 1 to 25 gives exactly the col0–col25 layout described below.
            .ColCount = 25

            'col0 - Sensorgram object
            'col1 - 0 = sample series row, 1 = sample series child row
            .Item(0, GRID_COL_ROW_TYPE).Text = My.Resources.HEADER_COL_ROW_TYPE

            'col2 - tick to include/exclude
            .Item(0, GRID_COL_CHECK).Text = My.Resources.HEADER_COL_CHECK
            .ColWidths(GRID_COL_CHECK) = GRID_COL_WIDTH_CHECK
            .ColStyles(GRID_COL_CHECK).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right

            'col3 - 0-based index of sample series
            .Item(0, GRID_COL_SERIES_INDEX).Text = My.Resources.HEADER_COL_SERIES_INDEX

            'col4 - 0-based index of sub series
            .Item(0, GRID_COL_SUB_SERIES_INDEX).Text = My.Resources.HEADER_COL_SUB_SERIES_INDEX

            'col5 - file
            .Item(0, GRID_COL_FILE).Text = My.Resources.HEADER_COL_FILE
            .ColWidths(GRID_COL_FILE) = GRID_COL_WIDTH_FILE
            .ColStyles(GRID_COL_FILE).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right

            'col6 - cycle
            .Item(0, GRID_COL_CYCLE).Text = My.Resources.HEADER_COL_CYCLE
            .ColWidths(GRID_COL_CYCLE) = GRID_COL_WIDTH_CYCLE
            .ColStyles(GRID_COL_CYCLE).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            'col7 - Curve
            .Item(0, GRID_COL_CURVE).Text = My.Resources.HEADER_COL_CURVE
            .ColWidths(GRID_COL_CURVE) = GRID_COL_WIDTH_CURVE
            .ColStyles(GRID_COL_CURVE).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            'col8 - Ligand
            .Item(0, GRID_COL_LIGAND).Text = My.Resources.HEADER_COL_LIGAND
            .ColWidths(GRID_COL_LIGAND) = GRID_COL_WIDTH_LIGAND
            .ColStyles(GRID_COL_LIGAND).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            'col9 - Sample
            .Item(0, GRID_COL_SAMPLE).Text = My.Resources.HEADER_COL_SAMPLE
            .ColWidths(GRID_COL_SAMPLE) = GRID_COL_WIDTH_SAMPLE
            .ColStyles(GRID_COL_SAMPLE).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            'col10 - dilution factor
            'the column headers contains an space between Dilution and factor to
            'prevent an evaluateDilutionString to halt the evaluation
            .Item(0, GRID_COL_DILUTION_FACTOR).Text = My.Resources.HEADER_DILUTION_FACTOR.Replace(" ", ControlChars.Lf)
            .ColWidths(GRID_COL_DILUTION_FACTOR) = GRID_COL_WIDTH_DILUTION_FACTOR
            .ColStyles(GRID_COL_DILUTION_FACTOR).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            'col11 - analyte concentration
            .ColStyles(GRID_COL_CONC).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            ' G2 shows two significant digits, for example 0.012345 as 0.012.
            .ColStyles(GRID_COL_CONC).Format = "G2"


            'we want to draw in this cell a comboBox at the bottom to indicate the enabled state (which does not work fine in this ComboBox mode)
            'thus we have to draw the bottom line on our own (attention: 3px are only drawn)
            Dim lineBorder As New GridBorder(GridBorderStyle.DashDotDot, Color.Black, GridBorderWeight.Medium)
            ' The header cell of this column is a unit chooser. Closing its drop-down runs
            ' _grid_CurrentCellCloseDropDown, which converts every row to the picked unit.
            .Item(0, GRID_COL_CONC).CellType = GridCellTypeName.ComboBox
            Dim list As New System.Collections.Specialized.StringCollection
            ' The units are copied one by one into a StringCollection because ChoiceList takes
            ' that type.
            For index As Integer = 0 To CalibrationFreeConcSettings.ConcentrationUnits.Count - 1
                list.Add(CalibrationFreeConcSettings.ConcentrationUnits(index))
            Next index
            .Item(0, GRID_COL_CONC).ChoiceList = list
            ' Exclusive style limits the header to the listed units, so no free-text unit can
            ' reach the converter.
            .Item(0, GRID_COL_CONC).DropDownStyle = Syncfusion.Windows.Forms.Grid.GridDropDownStyle.Exclusive
            ' This stored text is replaced at paint time by _grid_DrawCellDisplayText, so the
            ' visible unit still follows _currentConcentrationUnit after a conversion.
            .Item(0, GRID_COL_CONC).Text = My.Resources.HEADER_COL_CONC & ControlChars.Lf & "(" & _currentConcentrationUnit & ")"
            .Item(0, GRID_COL_CONC).Borders.Bottom = lineBorder

            ' With editing disabled, the unit combo box is greyed out, just as
            ' LockConcentrationUnit does later.
            If _noEdit Then
                _grid(0, GRID_COL_CONC).Enabled = False
            End If

            'col12 - calculated concentration
            .Item(0, GRID_COL_CALCULATED_CONC).Text = My.Resources.HEADER_COL_CALC_CONC & ControlChars.Lf & "(" & _currentConcentrationUnit & ")"
            .ColStyles(GRID_COL_CALCULATED_CONC).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .ColStyles(GRID_COL_CALCULATED_CONC).Font.Bold = True
            .ColStyles(GRID_COL_CALCULATED_CONC).Format = "G2"

            'col13 - flow rate
            .Item(0, GRID_COL_FLOW).Text = My.Resources.HEADER_COL_FLOW & ControlChars.Lf & "(" & CalibrationFreeConcSettings.FlowUnit & ")"
            .ColWidths(GRID_COL_FLOW) = GRID_COL_WIDTH_FLOW
            ' F0 rounds to whole numbers, so 30.4 is shown as 30.
            .ColStyles(GRID_COL_FLOW).Format = "F0"

            'col14 - initial rate
            If wizardStep = EnumsAndHelp.WizardGridMode.BaselineDrift Then
                .Item(0, GRID_COL_INITIAL_RATE).Text = My.Resources.HEADER_COL_INITIAL_RATE & ControlChars.Lf & _
                                    My.Resources.HEADER_COL_PRELIMINARY & " (" & CalibrationFreeConcSettings.InitialRateUnit & ")"
            ElseIf wizardStep = EnumsAndHelp.WizardGridMode.ConcentrationResult Then
                .Item(0, GRID_COL_INITIAL_RATE).Text = My.Resources.HEADER_COL_INITIAL_RATE & ControlChars.Lf & _
                                    My.Resources.HEADER_COL_FINAL & " (" & CalibrationFreeConcSettings.InitialRateUnit & ")"
            End If
            .ColWidths(GRID_COL_INITIAL_RATE) = GRID_COL_WIDTH_INITIAL_RATE
            ' G3 keeps three significant digits, for example 0.0012345 shows as 0.00123.
            .ColStyles(GRID_COL_INITIAL_RATE).Format = "G3"

            'col15 - QC-Ratio
            If wizardStep = EnumsAndHelp.WizardGridMode.BaselineDrift Then
                .Item(0, GRID_COL_QC_RATIO).Text = My.Resources.HEADER_COL_QC_RATIO & ControlChars.Lf & _
                                    My.Resources.HEADER_COL_PRELIMINARY
            ElseIf wizardStep = EnumsAndHelp.WizardGridMode.ConcentrationResult Then
                .Item(0, GRID_COL_QC_RATIO).Text = My.Resources.HEADER_COL_QC_RATIO & ControlChars.Lf & _
                                   My.Resources.HEADER_COL_FINAL
            End If
            .ColWidths(GRID_COL_QC_RATIO) = GRID_COL_WIDTH_QC_RATIO
            .ColStyles(GRID_COL_QC_RATIO).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .ColStyles(GRID_COL_QC_RATIO).Format = "G3"

            'col16 - temp
            .Item(0, GRID_COL_TEMP).Text = My.Resources.HEADER_COL_TEMP & ControlChars.Lf & "(" & CalibrationFreeConcSettings.TemperatureUnit & ")"
            .ColWidths(GRID_COL_TEMP) = GRID_COL_WIDTH_TEMP
            .ColStyles(GRID_COL_TEMP).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .ColStyles(GRID_COL_TEMP).Format = "F0"

            'col17 - MW analyte
            .Item(0, GRID_COL_MOLECULAR_WEIGHT).Text = My.Resources.HEADER_COL_MOLECULAR_WEIGHT & ControlChars.Lf & "(" & CalibrationFreeConcSettings.MWUnit & ")"
            .ColWidths(GRID_COL_MOLECULAR_WEIGHT) = GRID_COL_WIDTH_MOLECULAR_WEIGHT
            .ColStyles(GRID_COL_MOLECULAR_WEIGHT).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            'col18 - diffusion
            .Item(0, GRID_COL_DIFFUSION).Text = My.Resources.HEADER_COL_DIFFUSION & ControlChars.Lf & "(" & CalibrationFreeConcSettings.DiffusionConstantUnit & ")"
            .ColWidths(GRID_COL_DIFFUSION) = GRID_COL_WIDTH_DIFFUSION
            .ColStyles(GRID_COL_DIFFUSION).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            ' G4 keeps four significant digits, for example 12345.6 is shown in exponent form as
            ' 1.235E+04.
            .ColStyles(GRID_COL_DIFFUSION).Format = "G4"

            'col19 - blank used
            'the column headers contains an space between Blank and used to
            'prevent an isBlank halts the evaluation
            .Item(0, GRID_COL_BLANK_USED).Text = My.Resources.HEADER_COL_BLANK_USED.Replace(" ", ControlChars.Lf)
            .ColWidths(GRID_COL_BLANK_USED) = GRID_COL_WIDTH_BLANK_USED
            .ColStyles(GRID_COL_BLANK_USED).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            'col20 - chi square
            .Item(0, GRID_COL_CHI_SQUARE).Text = My.Resources.HEADER_COL_CHI_SQUARE & ControlChars.Lf & "(" & CalibrationFreeConcSettings.ChiSquareUnit & ")"
            .ColWidths(GRID_COL_CHI_SQUARE) = GRID_COL_WIDTH_CHI_SQUARE
            .ColStyles(GRID_COL_CHI_SQUARE).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .ColStyles(GRID_COL_CHI_SQUARE).Format = "G2"

            'col21 - col t
            .Item(0, GRID_COL_T).Text = My.Resources.HEADER_COL_COL_T & ControlChars.Lf & "(" & My.Resources.HEADER_COL_CONC & ")"
            .ColWidths(GRID_COL_T) = GRID_COL_WIDTH_T
            .ColStyles(GRID_COL_T).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .ColStyles(GRID_COL_T).Format = "G2"

            'col22 - standard error
            .Item(0, GRID_COL_STANDARD_ERROR).Text = My.Resources.HEADER_COL_STANDARD_ERROR & ControlChars.Lf & "(" & My.Resources.HEADER_COL_CONC & ")"
            .ColWidths(GRID_COL_STANDARD_ERROR) = GRID_COL_WIDTH_STANDARD_ERROR
            .ColStyles(GRID_COL_STANDARD_ERROR).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .ColStyles(GRID_COL_STANDARD_ERROR).Format = "G2"

            'col23 - included cycles
            .Item(0, GRID_COL_INCLUDED_CYCLES).Text = My.Resources.HEADER_COL_INCLUDED_CYCLES
            .ColWidths(GRID_COL_INCLUDED_CYCLES) = GRID_COL_WIDTH_INCLUDED_CYCLES
            .ColStyles(GRID_COL_INCLUDED_CYCLES).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            'col24 - bl. subtraction
            .Item(0, GRID_COL_BLANK_SUBTRACTED).Text = My.Resources.HEADER_COL_BLANK_SUBTRACTED.Replace(" ", ControlChars.Lf)
            .ColWidths(GRID_COL_BLANK_SUBTRACTED) = GRID_COL_WIDTH_BLANK_SUBTRACTED
            .ColStyles(GRID_COL_BLANK_SUBTRACTED).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            'col25 - fit status
            .Item(0, GRID_COL_FIT_STATUS).Text = My.Resources.HEADER_COL_FIT_STATUS.Replace(" ", ControlChars.Lf)
            .ColWidths(GRID_COL_FIT_STATUS) = GRID_COL_WIDTH_FIT_STATUS
            .ColStyles(GRID_COL_FIT_STATUS).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center

            ' With a single result file every row has the same file, so the column is collapsed.
            If Not CalibrationFreeConcSettings.MoreThanOneResultFile Then
                .ColWidths(GRID_COL_FILE) = 0
            End If

            ' Results do not exist yet in the baseline drift step, so every result column is
            ' collapsed.
            If wizardStep = EnumsAndHelp.WizardGridMode.BaselineDrift Then
                .ColWidths(GRID_COL_CONC) = 0
                .ColWidths(GRID_COL_CALCULATED_CONC) = 0
                .ColWidths(GRID_COL_CHI_SQUARE) = 0
                .ColWidths(GRID_COL_T) = 0
                .ColWidths(GRID_COL_STANDARD_ERROR) = 0
                .ColWidths(GRID_COL_INCLUDED_CYCLES) = 0
                .ColWidths(GRID_COL_BLANK_SUBTRACTED) = 0
                .ColWidths(GRID_COL_FIT_STATUS) = 0
            Else
                .ColWidths(GRID_COL_CONC) = GRID_COL_WIDTH_CONC
                .ColWidths(GRID_COL_CALCULATED_CONC) = GRID_COL_WIDTH_CALCULATED_CONC
                .ColWidths(GRID_COL_CHI_SQUARE) = GRID_COL_WIDTH_CHI_SQUARE
                .ColWidths(GRID_COL_T) = GRID_COL_WIDTH_T
                .ColWidths(GRID_COL_STANDARD_ERROR) = GRID_COL_WIDTH_STANDARD_ERROR
                .ColWidths(GRID_COL_INCLUDED_CYCLES) = GRID_COL_WIDTH_INCLUDED_CYCLES
                .ColWidths(GRID_COL_BLANK_SUBTRACTED) = GRID_COL_WIDTH_BLANK_SUBTRACTED
                .ColWidths(GRID_COL_FIT_STATUS) = GRID_COL_WIDTH_FIT_STATUS


                ' In the result step the include checkbox column is hidden and the cycle column is
                ' disabled. This keeps users from toggling the cells that _grid_CurrentCellChanged
                ' watches.
                .ColStyles(GRID_COL_CYCLE).Enabled = False
                .ColWidths(GRID_COL_CHECK) = 0

                'standard error only has to be shown if other fit statistics ist selected
                Select Case EvaluationItemBase.FitStatistics
                    Case FitStatistics.AbsoluteError
                        .ColWidths(GRID_COL_T) = 0
                    Case FitStatistics.StandardError
                        .ColWidths(GRID_COL_STANDARD_ERROR) = 0
                End Select

            End If

            'collapse columns in cycle view
            .ColWidths(GRID_COL_CYCLE) = IIf(cyclesExpanded, GRID_COL_WIDTH_CYCLE, 0I)
            .ColWidths(GRID_COL_FLOW) = IIf(cyclesExpanded, GRID_COL_WIDTH_FLOW, 0I)
            .ColWidths(GRID_COL_BLANK_USED) = IIf(cyclesExpanded, GRID_COL_WIDTH_BLANK_USED, 0I)
            .ColWidths(GRID_COL_INITIAL_RATE) = IIf(cyclesExpanded, GRID_COL_WIDTH_INITIAL_RATE, 0I)

            ' System columns
            .ColWidths(GRID_COL_SUB_SERIES_INDEX) = 0
            .ColWidths(GRID_COL_SERIES_INDEX) = 0
            .ColWidths(0) = 0
            .ColWidths(GRID_COL_ROW_TYPE) = 0

        End With
    End Sub

    ''' <summary>
    ''' Empties every cell, including the header row, but leaves the row and column counts
    ''' unchanged. When there are no data rows it does nothing.
    ''' </summary>
    Friend Sub Clear()
        If _grid.RowCount > 0 Then
            _grid.ClearCells(GridRangeInfo.Cells(0, 0, _grid.RowCount, _grid.ColCount), True)
        End If
    End Sub

    ''' <summary>
    ''' Must be paired with EndUpdate so that batched changes are drawn once.
    ''' </summary>
    Friend Sub BeginUpdate()
        _gridWrapper.BeginUpdate()
    End Sub

    Friend Sub EndUpdate()
        ' Unlike Init, this passes True when closing the update.
        _gridWrapper.EndUpdate(True)
    End Sub

    ''' <summary>
    ''' Converts one row whose values are still in the unit from CalibrationFreeConcSettings into
    ''' the current display unit. If the two units are equal, nothing happens.
    ''' _currentConcentrationUnit is left unchanged.
    ''' </summary>
    Friend Sub RecalculateConcentration(ByVal rowIndex As Integer)
        If _currentConcentrationUnit <> CalibrationFreeConcSettings.ConcentrationUnit Then
            RecalculateConcentrations(rowIndex, CalibrationFreeConcSettings.ConcentrationUnit, _currentConcentrationUnit)
        End If
    End Sub

    ''' <summary>
    ''' Converts each sample series row, skipping sub rows and the header at row 0, and then records
    ''' newConcUnit as current so that the headers show it at the next paint.
    ''' </summary>
    Friend Sub RecalculateConcentrations(ByVal oldConcUnit As String, ByVal newConcUnit As String)
        For index As Integer = 1 To _grid.RowCount
            If _grid.Item(index, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SAMPLE_SERIES Then
                RecalculateConcentrations(index, oldConcUnit, newConcUnit)
            End If
        Next index
        _currentConcentrationUnit = newConcUnit
    End Sub

    ''' <summary>
    ''' Replicates this grid's layout and content into another grid. It copies per-column width,
    ''' alignment, hidden flag and format, then per-row hidden flag and back colour, then each cell.
    ''' Row and column counts are set first so that every index used below exists in the target.
    ''' </summary>
    Friend Sub CopyTo(ByVal grid As GridControl)
        With grid
            .RefreshCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridRefreshCurrentCellBehavior.None
            .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            .TableStyle.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .Cols.Hidden(0) = True
            .Model.Properties.BackgroundColor = Color.White
            .ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
            .ColCount = _grid.ColCount
            .RowCount = _grid.RowCount
            For col As Integer = 0 To .ColCount
                .ColWidths(col) = _grid.ColWidths(col)
                .ColStyles(col).HorizontalAlignment = _grid.ColStyles(col).HorizontalAlignment
                .HideCols(col) = _grid.HideCols(col)
                .ColStyles(col).Format = _grid.ColStyles(col).Format
            Next

            ' Both loops run to the count inclusive, which covers the header at index 0 through
            ' the last data row or column.
            For row As Integer = 0 To .RowCount
                .HideRows(row) = _grid.HideRows(row)
                .RowStyles(row).BackColor = _grid.RowStyles(row).BackColor
            Next row

            For col As Integer = 0 To .ColCount
                For row As Integer = 0 To .RowCount
                    ' Header cells keep the target's default cell type, so the unit combo box is
                    ' not copied.
                    If row > 0 Then
                        .Item(row, col).CellType = _grid.Item(row, col).CellType
                    End If
                    ' Columns 11 and 12 are the concentration columns of the header layout. Their
                    ' text is rebuilt with the unit on the same line, separated by a space instead
                    ' of a line feed.
                    If col = 11 And row = 0 Then
                        .Item(row, col).Text = My.Resources.HEADER_COL_CONC & " (" & _currentConcentrationUnit & ")"
                    ElseIf col = 12 And row = 0 Then
                        .Item(row, col).Text = My.Resources.HEADER_COL_CALC_CONC & " (" & _currentConcentrationUnit & ")"
                    Else
                        .Item(row, col).Description = _grid.Item(row, col).Description

                        ' Doubles are copied as values so the target column's Format applies.
                        ' Checkboxes also need their options and tri-state flag, and everything
                        ' else is copied as text.
                        If TypeOf _grid.Item(row, col).CellValue Is Double Then
                            .Item(row, col).CellValue = _grid.Item(row, col).CellValue
                        ElseIf (_grid.Item(row, col).CellType = Syncfusion.Windows.Forms.Grid.GridCellTypeName.CheckBox) Then
                            .Item(row, col).CheckBoxOptions = _grid.Item(row, col).CheckBoxOptions
                            .Item(row, col).TriState = _grid.Item(row, col).TriState
                            .Item(row, col).CellValue = _grid.Item(row, col).CellValue
                        Else
                            .Item(row, col).Text = _grid.Item(row, col).Text
                        End If
                    End If
                Next row
            Next col
            ' Row heights are fitted only after all text is in place.
            .Model.RowHeights.ResizeToFit(GridRangeInfo.Table)
        End With
    End Sub

#Region " Concentration Converting "

    ''' <summary>
    ''' Disables the header unit combo box, so no further conversions can be triggered from the
    ''' grid.
    ''' </summary>
    Friend Sub LockConcentrationUnit()
        _grid(0, GRID_COL_CONC).Enabled = False
    End Sub

    ''' <summary>
    ''' Converts one row's analyte concentration, calculated concentration, standard error and T
    ''' values from oldConcUnit to newConcUnit, using the row's molecular weight. A value counts
    ''' only if its cell holds a Double; text such as "N/A" never does. Once a cell has become
    ''' "N/A", later conversions keep it that way.
    ''' </summary>
    Private Sub RecalculateConcentrations(ByVal row As Integer, ByVal oldConcUnit As String, ByVal newConcUnit As String)
        Dim mW As Double, concAnalyte As Double, val As Double, concAnalyteCalc As Double, colT As Double
        Dim mWValid As Boolean = False
        Dim concAnalyteValid As Boolean = False
        Dim concAnalyteCalcValid As Boolean = False
        Dim colTValid As Boolean = False
        Dim standardErrorValid As Boolean = False

        If TypeOf _grid.Item(row, GRID_COL_MOLECULAR_WEIGHT).CellValue Is Double Then
            mW = CType(_grid.Item(row, GRID_COL_MOLECULAR_WEIGHT).CellValue, Double)
            mWValid = True
        End If
        If TypeOf _grid.Item(row, GRID_COL_CONC).CellValue Is Double Then
            concAnalyte = CType(_grid.Item(row, GRID_COL_CONC).CellValue, Double)
            concAnalyteValid = True
        End If
        If TypeOf _grid.Item(row, GRID_COL_CALCULATED_CONC).CellValue Is Double Then
            concAnalyteCalc = CType(_grid.Item(row, GRID_COL_CALCULATED_CONC).CellValue, Double)
            concAnalyteCalcValid = True
        End If
        If TypeOf _grid.Item(row, GRID_COL_STANDARD_ERROR).CellValue Is Double Then
            val = CType(_grid.Item(row, GRID_COL_STANDARD_ERROR).CellValue, Double)
            standardErrorValid = True
        End If
        If TypeOf _grid.Item(row, GRID_COL_T).CellValue Is Double Then
            colT = CType(_grid.Item(row, GRID_COL_T).CellValue, Double)
            colTValid = True
        End If

        ' Molecular weight goes into every conversion, so a row without a numeric one cannot
        ' convert any of its four cells.
        If mWValid Then 'gleich MW valid
            Dim sOldConc As Double

            'conc analyte
            sOldConc = concAnalyte
            Dim newConc As Double
            ' RecalcConc reports success through its return value and delivers the result in
            ' newConc; a cell is written only when the value was numeric and the call succeeded.
            If concAnalyteValid AndAlso ConcentrationConverter.RecalcConc(sOldConc, oldConcUnit, newConc, newConcUnit, mW) Then
                _grid.Item(row, GRID_COL_CONC).CellValue = newConc
            Else
                _grid.Item(row, GRID_COL_CONC).Text = "N/A"
            End If

            'conc analyte calc
            sOldConc = concAnalyteCalc
            If concAnalyteCalcValid AndAlso ConcentrationConverter.RecalcConc(sOldConc, oldConcUnit, newConc, newConcUnit, mW) Then
                _grid.Item(row, GRID_COL_CALCULATED_CONC).CellValue = newConc
            Else
                _grid.Item(row, GRID_COL_CALCULATED_CONC).Text = "N/A"
            End If

            'standard error
            sOldConc = val
            If standardErrorValid AndAlso ConcentrationConverter.RecalcConc(sOldConc, oldConcUnit, newConc, newConcUnit, mW) Then
                _grid.Item(row, GRID_COL_STANDARD_ERROR).CellValue = newConc
            Else
                _grid.Item(row, GRID_COL_STANDARD_ERROR).Text = "N/A"
            End If

            'col T
            sOldConc = colT
            If colTValid AndAlso ConcentrationConverter.RecalcConc(sOldConc, oldConcUnit, newConc, newConcUnit, mW) Then
                _grid.Item(row, GRID_COL_T).CellValue = newConc
            Else
                _grid.Item(row, GRID_COL_T).Text = "N/A"
            End If

        Else
            ' Without molecular weight, all four values are replaced by "N/A" text, even those
            ' that were numeric.
            _grid.Item(row, GRID_COL_CALCULATED_CONC).Text = "N/A"
            _grid.Item(row, GRID_COL_CONC).Text = "N/A"
            _grid.Item(row, GRID_COL_STANDARD_ERROR).Text = "N/A"
            _grid.Item(row, GRID_COL_T).Text = "N/A"
        End If
    End Sub

    ''' <summary>
    ''' Converts the whole grid when a new unit is confirmed in the header combo box of column 11; a
    ''' cancelled drop-down changes nothing. The old unit is taken from _currentConcentrationUnit
    ''' before RecalculateConcentrations overwrites it. Picking the unit already shown still runs a
    ''' conversion, with identical source and target units.
    ''' </summary>
    Private Sub _grid_CurrentCellCloseDropDown(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.PopupClosedEventArgs) Handles _grid.CurrentCellCloseDropDown
        Try
            If e.PopupCloseType = PopupCloseType.Done Then
                'only for concentration unit combobox
                If _grid.CurrentCell.ColIndex = 11 Then
                    With _grid
                        .BeginUpdate()
                        ' The unit is read from the renderer's list box rather than from the
                        ' cell's value.
                        Dim newConcUnit As String = CType(.CurrentCell.Renderer, GridComboBoxCellRenderer).ListBoxPart.SelectedItem.ToString() 'the selected item in the comboBox is already changed
                        Dim oldConcUnit As String = _currentConcentrationUnit
                        RecalculateConcentrations(oldConcUnit, newConcUnit)
                        .EndUpdate()
                        .Refresh()  'damit ersieht man sofort was (z.B. in Gruppe 2)
                    End With
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Ensures that the header cells of columns 11 and 12 always paint with the current unit,
    ''' whatever text is stored in them.
    ''' </summary>
    Private Sub _grid_DrawCellDisplayText(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellDisplayTextEventArgs) Handles _grid.DrawCellDisplayText
        Try
            If e.RowIndex = 0 Then
                'analyte concentration
                If e.ColIndex = 11 Then
                    e.DisplayText = My.Resources.HEADER_COL_CONC & ControlChars.Lf & "(" & _currentConcentrationUnit & ")"
                ElseIf e.ColIndex = 12 Then
                    e.DisplayText = My.Resources.HEADER_COL_CALC_CONC & ControlChars.Lf & "(" & _currentConcentrationUnit & ")"
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a changed value in column 2 (check) or column 6 (cycle) into an include event; all
    ''' other columns are ignored. A sub row raises the child event with its sub-series index, and
    ''' any other row raises the series event with doSubRowAction set to True.
    ''' </summary>
    Private Sub _grid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _grid.CurrentCellChanged
        Try
            Dim cell As GridCurrentCell = _grid.CurrentCell

            If cell.ColIndex <> 2 And cell.ColIndex <> 6 Then
                Return
            End If

            ' If the hidden series index is not an integer string, CInt throws; the exception
            ' dialog is then shown and no event is raised.
            Dim sampleSeriesIndex As Integer = CInt(_grid.Item(cell.RowIndex, GRID_COL_SERIES_INDEX).Text)
            Dim includeState As Boolean = CType(_grid.Item(cell.RowIndex, cell.ColIndex).CellValue, Boolean)

            If _grid.Item(cell.RowIndex, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SUB_ROW Then
                Dim subSeriesIndex As Integer = CInt(_grid.Item(cell.RowIndex, GRID_COL_SUB_SERIES_INDEX).Text)
                RaiseEvent SampleSeriesChildRowIncludeStateChanged(sampleSeriesIndex, subSeriesIndex, includeState, cell.RowIndex)
            Else
                RaiseEvent SampleSeriesRowIncludeStateChanged(sampleSeriesIndex, includeState, cell.RowIndex, True)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Created by Init; used for batched updates, selection clearing and the copy menu.
    ''' </summary>
    Private _gridWrapper As GridWrapper

    Private _contextMenu As ContextMenu
    Private _includeMenuItem As MenuItem
    Private _excludeMenuItem As MenuItem
    Private _allCyclesMenuItem As MenuItem

    ''' <summary>
    ''' Decides which menu items exist, when include and exclude are shown and whether selection
    ''' changes raise ResultRowSelected.
    ''' </summary>
    Private _mode As EnumsAndHelp.WizardGridMode
    Private _noEdit As EnumsAndHelp.WizardGridMode

    ''' <summary>
    ''' The unit that the concentration cells are currently expressed in, and the unit shown in
    ''' their headers.
    ''' </summary>
    Private _currentConcentrationUnit As String

    Friend SAMPLE_SERIES_ROW_COLOR As Color = Color.White
    Friend SAMPLE_SERIES_SUBROW_COLOR As Color = Color.FromArgb(235, 235, 235)

    Private _include As Boolean = True

    ''' <summary>
    ''' A right click refreshes the stored concentration header texts and shows the context menu,
    ''' unless the click lands on the header row. In BaselineDrift mode, include and exclude are
    ''' offered while cycles are collapsed and the click falls inside the current selection.
    ''' </summary>
    Private Sub _grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _grid.MouseDown
        Dim row As Integer
        Dim col As Integer
        Dim ranges As New GridRangeInfoList()
        Try
            If e.Button = MouseButtons.Right Then

                _grid.Item(0, GRID_COL_CONC).Text = My.Resources.HEADER_COL_CONC & ControlChars.Lf & "(" & _currentConcentrationUnit & ")"
                _grid.Item(0, GRID_COL_CALCULATED_CONC).Text = My.Resources.HEADER_COL_CALC_CONC & ControlChars.Lf & "(" & _currentConcentrationUnit & ")"

                ' PointToRowCol fills row and col by reference with the cell under the pointer.
                _grid.PointToRowCol(New System.Drawing.Point(e.X, e.Y), row, col)

                If row = 0 Then
                    Return
                End If

                If Me._mode = EnumsAndHelp.WizardGridMode.BaselineDrift Then
                    _grid.Selections.GetSelectedRanges(ranges, False)

                    If _allCyclesMenuItem.Checked = False Then
                        _includeMenuItem.Visible = True
                        _excludeMenuItem.Visible = True
                    End If

                    ' Example: rows 3 to 5 are selected and the click is on row 7. The selection
                    ' is cleared, the current cell moves to row 7, and include and exclude are
                    ' hidden, so they apply only to an explicit selection.
                    If ranges.AnyRangeIntersects(GridWrapper.CreateCellRange(row, col, row, col)) = False Then
                        _gridWrapper.ClearSelections()
                        _grid.CurrentCell.MoveTo(row, 0)
                        _includeMenuItem.Visible = False
                        _excludeMenuItem.Visible = False
                    End If
                End If

                _contextMenu.Show(_grid, New System.Drawing.Point(e.X, e.Y))
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles all three menu items, telling them apart by comparing their text with the resource
    ''' strings. Expand toggles its check mark, raises CycleExpandChanged and, in BaselineDrift
    ''' mode, hides include and exclude while cycles are expanded. Include and exclude fall through
    ''' to collect the selected sample series rows.
    ''' </summary>
    Private Sub _contextMenu_IncludeExcludeCurves_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim includeState As Boolean
            Dim menuItem As MenuItem = CType(sender, MenuItem)

            Select Case menuItem.Text
                Case My.Resources.MENU_INCLUDE_CURVES
                    includeState = True
                Case My.Resources.MENU_EXCLUDE_CURVES
                    includeState = False
                Case My.Resources.MENU_EXPAND_CYCLES
                    menuItem.Checked = Not menuItem.Checked
                    RaiseEvent CycleExpandChanged(menuItem.Checked)
                    If Me._mode = EnumsAndHelp.WizardGridMode.BaselineDrift Then
                        _includeMenuItem.Visible = Not menuItem.Checked
                        _excludeMenuItem.Visible = Not menuItem.Checked
                    End If
                    Return
            End Select

            ' Entries have the form "seriesIndex|row"; for example, series 0 on row 2 and series 1
            ' on row 4 give "0|2" and "1|4". Sub rows are skipped.
            Dim selectedCurves As New System.Collections.Specialized.StringCollection
            Dim range As GridRangeInfo
            For Each range In _grid.Selections.GetSelectedRows(True, False)

                For row As Integer = range.Top To range.Bottom
                    If _grid.Item(row, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SAMPLE_SERIES Then
                        Dim sampleSeriesIndex As String = _grid.Item(row, GRID_COL_SERIES_INDEX).Text
                        Dim rowIndex As String = row.ToString()
                        selectedCurves.Add(sampleSeriesIndex & "|" & rowIndex)
                    End If
                Next
            Next

            ' Raised even when no sample series row was selected, in which case the collection is
            ' empty.
            RaiseEvent MultipleSeriesIncludeStateChanged(selectedCurves, includeState)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the menu and layout in line with an expand state set from outside, for example when
    ''' the wizard steps back and forward. Unlike the menu click, it does not raise
    ''' CycleExpandChanged.
    ''' </summary>
    Friend Sub ChangeExpandState(ByVal expanded As Boolean)
        'step back and forward
        For Each menuItem As MenuItem In _contextMenu.MenuItems
            If menuItem.Text = My.Resources.MENU_EXPAND_CYCLES Then
                menuItem.Checked = expanded
                If Me._mode = EnumsAndHelp.WizardGridMode.BaselineDrift Then
                    _includeMenuItem.Visible = Not expanded
                    _excludeMenuItem.Visible = Not expanded
                End If
            End If
        Next

        ' hide columns
        With _grid
            ' The same four widths as in DisplayHeader, so both paths give the same layout.
            .ColWidths(GRID_COL_CYCLE) = IIf(expanded, GRID_COL_WIDTH_CYCLE, 0I)
            .ColWidths(GRID_COL_FLOW) = IIf(expanded, GRID_COL_WIDTH_FLOW, 0I)
            .ColWidths(GRID_COL_BLANK_USED) = IIf(expanded, GRID_COL_WIDTH_BLANK_USED, 0I)
            .ColWidths(GRID_COL_INITIAL_RATE) = IIf(expanded, GRID_COL_WIDTH_INITIAL_RATE, 0I)

            ' hide rows
            For i As Integer = 1 To .RowCount
                If .Item(i, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SUB_ROW Then
                    .HideRows(i) = Not expanded
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Marking the check as handled with a False result reports that nothing can be pasted, so
    ''' clipboard content never enters the grid.
    ''' </summary>
    Private Sub Grid_ClipboardCanPaste(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCutPasteEventArgs) Handles _grid.ClipboardCanPaste
        Try
            e.Handled = True
            e.Result = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' In the result step, raises ResultRowSelected with the series index of the topmost data row
    ''' in the changed range. Empty ranges, grids without rows and other modes raise nothing. For
    ''' example, a range covering rows 0 to 3 skips the header and reports row 1's series.
    ''' </summary>
    Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _grid.SelectionChanged
        Try
            'do nothing if no selection exists
            If e.Range.IsEmpty Then
                Return
            End If

            'do nothing if no rows exists
            If _grid.RowCount <= 0 Then
                Return
            End If

            If _mode <> EnumsAndHelp.WizardGridMode.ConcentrationResult Then
                Return
            End If

            'get selected areas of grid and generate a list of available series
            Dim list As New ArrayList()
            For index As Integer = e.Range.Top To e.Range.Bottom
                If index > 0 Then
                    list.Add(_grid.Item(index, GRID_COL_SERIES_INDEX).Text)
                End If
            Next index

            'if selection is not empty, get the first entry of the list
            If list.Count > 0 Then
                'in result grid consecutive selections are expected
                'so we activate only the smallest selected series
                Dim seriesIndex As Integer = CInt(list(0))
                RaiseEvent ResultRowSelected(seriesIndex)
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A selection change whose click range starts at row 0 is cancelled unless it comes from mouse
    ''' movement or from setting the current cell.
    ''' </summary>
    Private Sub _grid_SelectionChanging(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangingEventArgs) Handles _grid.SelectionChanging
        Try
            If e.Reason <> GridSelectionReason.MouseMove AndAlso e.Reason <> GridSelectionReason.SetCurrentCell Then
                'Erst beim Mouse-Up die Selektion erlauben.  Das erkennt man mit ClickRange.Top = 0
                If e.ClickRange.Top = 0 Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the current data cell in the alpha-blended selection colour so it matches the rest of
    ''' its selected row; the current header cell keeps its normal style.
    ''' </summary>
    Private Sub gridControl1_PrepareViewStyleInfo(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridPrepareViewStyleInfoEventArgs) Handles _grid.PrepareViewStyleInfo
        Try
            If e.RowIndex = _grid.CurrentCell.RowIndex And e.ColIndex = _grid.CurrentCell.ColIndex Then
                If e.RowIndex <> 0 Then 'only row selection
                    e.Style.BackColor = _grid.AlphaBlendSelectionColor
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marking every key press as handled stops typed characters from reaching the current cell.
    ''' </summary>
    Private Sub _grid_CurrentCellKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _grid.CurrentCellKeyPress
        Try
            e.Handled = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+A selects rows 1 through RowCount, which excludes the header row. Any key other than
    ''' Up, Down, Enter, PageUp and PageDown is then suppressed, including Left, Right and Tab.
    ''' </summary>
    Private Sub _grid_CurrentCellKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _grid.CurrentCellKeyDown
        Try
            'select complete grid
            If e.Control = True And e.KeyCode = Keys.A Then
                _grid.Selections.SelectRange(GridRangeInfo.Rows(1, _grid.RowCount), True)
            End If

            'avoid editing of cell content and paste
            If e.KeyCode <> Keys.Up And e.KeyCode <> Keys.Down And e.KeyCode <> Keys.Enter And e.KeyCode <> Keys.PageDown And e.KeyCode <> Keys.PageUp Then
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

#Region "Events"

    ''' <summary>
    ''' Raised when a sub row's checkbox or cycle cell changes; gridRowIndex is the row that was
    ''' changed.
    ''' </summary>
    Friend Event SampleSeriesChildRowIncludeStateChanged(ByVal seriesIndex As Integer, ByVal subSeriesIndex As Integer, ByVal includeState As Boolean, ByVal gridRowIndex As Integer)
    ''' <summary>
    ''' From this control, doSubRowAction is always True.
    ''' </summary>
    Friend Event SampleSeriesRowIncludeStateChanged(ByVal seriesIndex As Integer, ByVal includeState As Boolean, ByVal gridRowIndex As Integer, ByVal doSubRowAction As Boolean)
    ''' <summary>
    ''' Each entry in selectedCurves is "seriesIndex|gridRow" for a selected sample series row.
    ''' </summary>
    Friend Event MultipleSeriesIncludeStateChanged(ByVal selectedCurves As System.Collections.Specialized.StringCollection, ByVal includeState As Boolean)
    ''' <summary>
    ''' Raised only from the expand menu item, not from ChangeExpandState.
    ''' </summary>
    Friend Event CycleExpandChanged(ByVal expanded As Boolean)
    ''' <summary>
    ''' Raised only in ConcentrationResult mode.
    ''' </summary>
    Friend Event ResultRowSelected(ByVal seriesIndex As Integer)

#End Region 'Events

End Class
