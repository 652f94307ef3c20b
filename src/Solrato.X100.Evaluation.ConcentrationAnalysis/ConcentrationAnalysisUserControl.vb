' Builds the concentration-analysis screen and turns user actions on it into Friend events for the
' code that hosts it. The screen has three read-only tables (calibration, control-sample and
' sample), each paired with a chart, plus four settings selectors. After New, init must run once:
' it picks one of three layouts (result, published or editable), drops the control-sample tab when
' it is not used, and formats the grids and charts, so the grid wrappers stay Nothing until then.
' Settings changes pass through _comboBoxTable, which records the last reported selection for each
' combo box, so that only real changes raise NewCalibration or UpdateCalibration; _ignoreEvents
' lets the host fill the selectors without raising them. Selecting a row in a grid reads the
' CalibrationItem stored in the Tag of column 6 and draws a single cursor at that item's point on
' the matching chart, while chart clicks, menus and mouse moves are passed on tagged with a
' CycleASP value naming the chart.
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Math
Imports Solrato.Framework
Imports AxBchartLib
Imports Solrato.X100.SharedModules
Imports System.Globalization

''' <summary>
''' Apart from init and ShowHelpTopic, everything hosts use is reached through Friend properties and
''' events.
''' </summary>
Public Class ConcentrationAnalysisUserControl

    ''' <summary>
    ''' True when the control shows stored results. It is checked before _publishedMode, so the
    ''' result layout wins when both are set. It also decides whether IsRelativeResponseType reads
    ''' the text box and whether grids get a copy menu.
    ''' </summary>
    Private _resultMode As Boolean
    ''' <summary>
    ''' Read only by init, where it shows the read-only settings text boxes but keeps the button
    ''' panel.
    ''' </summary>
    Private _publishedMode As Boolean
    ''' <summary>
    ''' Keyed by combo box Name. A key first holds the Name itself as a marker for "seen but nothing
    ''' reported yet", and afterwards the text of the last selection that raised an event.
    ''' </summary>
    Private _comboBoxTable As New Hashtable
    ''' <summary>
    ''' Created by InitGrids. The control-sample wrapper stays Nothing when init is called with
    ''' useControlSamples False.
    ''' </summary>
    Private _calibrationGridWrapper As Grid.GridWrapper
    Private _controlSampleGridWrapper As Grid.GridWrapper
    Private _sampleGridWrapper As Grid.GridWrapper
    ''' <summary>
    ''' While True, the two raising combo handlers return at once, so selectors can be filled or
    ''' reset without raising NewCalibration or UpdateCalibration. The seeding handler still runs.
    ''' </summary>
    Private _ignoreEvents As Boolean
    ''' <summary>
    ''' Curve names of the calibration chart. The calibration grid's selection handler draws a
    ''' cursor only when the selected item's curve name appears in this list.
    ''' </summary>
    Private _curveNamesCalibrationChart As New ArrayList
    ''' <summary>
    ''' Decides whether the control-sample tab is kept and whether its grid and chart are formatted.
    ''' </summary>
    Private _useControlSamples As Boolean

    ' Grid
    Friend Const _CURVE_COL_TEXT As String = "Curve #"
    Private Const _CURVE_COL_WIDTH As Integer = 40
    Friend Const _FILE_NUM_COL_TEXT As String = "File #"
    Private Const _FILE_NUM_COL_WIDTH As Integer = 30
    Friend Const _CYCLE_COL_TEXT As String = "Cycle #"
    Private Const _CYCLE_COL_WIDTH As Integer = 40
    Friend Const _CONC_COL_TEXT As String = "Conc.   "
    Private Const _CONC_COL_WIDTH As Integer = 60
    Friend Const _SLOPE_COL_TEXT As String = "Slope (RU/s)"
    Private Const _SLOPE_COL_WIDTH As Integer = 65
    Friend Const _RESPONSE_COL_TEXT As String = "Response (RU)"
    Private Const _RESPONSE_COL_WIDTH As Integer = 65
    Friend Const _CALC_CONC_COL_TEXT As String = "Calc. Conc.   "
    Private Const _CALC_CONC_COL_WIDTH As Integer = 70
    Friend Const _CV_COL_TEXT As String = "CV    (%)"
    Private Const _CV_COL_WIDTH As Integer = 50
    Friend Const _SAMPLE_ID_COL_TEXT As String = "Sample Id"
    Private Const _SAMPLE_ID_COL_WIDTH As Integer = 80
    Friend Const _DILUTION_FACT_COL_TEXT As String = "Dil. Fact."
    Private Const _DILUTION_FACT_COL_WIDTH As Integer = 40
    Friend Const _COM_TO_EXPECTED_COL_TEXT As String = "Comp. to Expected (%)"
    Private Const _COM_TO_EXPECTED_COL_WIDTH As Integer = 60
    Friend Const _CALIBRATION_CURVE_COL_TEXT As String = "Calib. Curve"
    Private Const _CALIBRATION_CURVE_COL_WIDTH As Integer = 40
    ''' <summary>
    ''' FormatGrid casts these values directly to Syncfusion's GridHorizontalAlignment, so they must
    ''' match that enum's numbering.
    ''' </summary>
    Private Const _COL_ALIGN_LEFT As Integer = 0
    Private Const _COL_ALIGN_RIGHT As Integer = 1
    Private Const _CYCLE As String = "Cycle"
    ''' <summary>
    ''' Compared exactly, and case-sensitively, with the response type text to choose relative
    ''' response over slope as the y value for cursors.
    ''' </summary>
    Private Const RELATIVE_RESPONSE_TYPE As String = "Relative Response"

    ''' <summary>
    ''' UpdateCalibration is raised only for a changed fitting function; NewCalibration is raised
    ''' for a changed flow cell, report point or response type.
    ''' </summary>
    Friend Event UpdateCalibration()
    Friend Event NewCalibration()
    Friend Event CalibSpinSelectorNextClick()
    Friend Event CalibSpinSelectorPreviousClick()
    ''' <summary>
    ''' The spin selector's alignment control and minimum width are passed on so the listener can
    ''' position and size its drop-down.
    ''' </summary>
    Friend Event CalibSpinSelectorDropDown(ByVal alignmentControl As System.Windows.Forms.Control, ByVal minWidth As Integer)
    Friend Event SampleSpinSelectorNextClick()
    Friend Event SampleSpinSelectorPreviousClick()
    Friend Event SampleSpinSelectorDropDown(ByVal alignmentControl As System.Windows.Forms.Control, ByVal minWidth As Integer)
    ''' <summary>
    ''' Raised by all three charts; leftMouseButtonDown is true only when the chart reports a button
    ''' value of exactly 1.
    ''' </summary>
    Friend Event ChartMouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent, ByVal theCycleType As CycleASP, ByVal leftMouseButtonDown As Boolean)
    Friend Event FinishButtonClick()
    Friend Event HelpButtonClick()
    Friend Event CancelButtonClick()
    Friend Event CloseButtonClick()
    Friend Event ChartMouseDown(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent, ByVal theCycleType As CycleASP)
    Friend Event ChartCustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent, ByVal theCycleType As CycleASP)
    Friend Event GridMouseDown(ByVal sender As Object, ByVal gridWrapper As Grid.GridWrapper, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' Raised only by the sample grid, before that grid's own cursor handling.
    ''' </summary>
    Friend Event SelectionChanged(ByVal sender As Object, ByVal gridWrapper As Grid.GridWrapper, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs)

    ''' <summary>
    ''' Designer setup only; init must follow before the grids, wrappers or charts are used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub init(ByVal resultMode As Boolean, ByVal publishedMode As Boolean, ByVal useControlSamples As Boolean)
        ' _resultMode has to be assigned before InitGrids runs, since FormatGrid reads it to
        ' decide whether each grid gets a copy menu.
        _resultMode = resultMode
        _publishedMode = publishedMode
        _useControlSamples = useControlSamples
        If _resultMode Then
            _buttonPanel.Visible = False
            _flowCellComboBox.Visible = False
            _reportPointComboBox.Visible = False
            _responseTypeComboBox.Visible = False
            _fittingFunctionComboBox.Visible = False
            _settingsPanel.Visible = True
            _flowCellTextBox.Visible = True
            _reportPointTextBox.Visible = True
            _responseTypeTextBox.Visible = True
            _fittingFunctionTextBox.Visible = True
            _settingsPanel.BackColor = Color.White
            _flowCellLabel.BackColor = Color.White
            _reportPointLabel.BackColor = Color.White
            _responseTypeLabel.BackColor = Color.White
            _fittingFunctionLabel.BackColor = Color.White
            _flowCellLabel.Font = New Font(_flowCellLabel.Font, FontStyle.Bold)
            _reportPointLabel.Font = New Font(_reportPointLabel.Font, FontStyle.Bold)
            _responseTypeLabel.Font = New Font(_responseTypeLabel.Font, FontStyle.Bold)
            _fittingFunctionLabel.Font = New Font(_fittingFunctionLabel.Font, FontStyle.Bold)
            _finishButton.Anchor = AnchorStyles.None
            _cancelButton.Anchor = AnchorStyles.None
            TabControl1.Size = New Size(776, 556)
        ElseIf _publishedMode Then
            _buttonPanel.Visible = True
            _flowCellComboBox.Visible = False
            _reportPointComboBox.Visible = False
            _responseTypeComboBox.Visible = False
            _fittingFunctionComboBox.Visible = False
            _settingsPanel.Visible = True
            _flowCellTextBox.Visible = True
            _reportPointTextBox.Visible = True
            _responseTypeTextBox.Visible = True
            _fittingFunctionTextBox.Visible = True
            _settingsPanel.BackColor = Color.White
            _flowCellLabel.BackColor = Color.White
            _reportPointLabel.BackColor = Color.White
            _responseTypeLabel.BackColor = Color.White
            _fittingFunctionLabel.BackColor = Color.White
            _flowCellLabel.Font = New Font(_flowCellLabel.Font, FontStyle.Bold)
            _reportPointLabel.Font = New Font(_reportPointLabel.Font, FontStyle.Bold)
            _responseTypeLabel.Font = New Font(_responseTypeLabel.Font, FontStyle.Bold)
            _fittingFunctionLabel.Font = New Font(_fittingFunctionLabel.Font, FontStyle.Bold)
        Else
            ' In editable mode the combo boxes stay as the designer left them; only the read-only
            ' panel and text boxes are hidden.
            _settingsPanel.Visible = False
            _flowCellTextBox.Visible = False
            _reportPointTextBox.Visible = False
            _responseTypeTextBox.Visible = False
            _fittingFunctionTextBox.Visible = False
        End If
        ' Removing the page keeps it out of the tab strip; its grid is then never formatted and
        ' its wrapper stays Nothing.
        If Not _useControlSamples Then
            TabControl1.TabPages.Remove(_controlSamplesTabPage)
        End If
        ' Both charts are docked into their group boxes even when control samples are unused; only
        ' the initialisation below is skipped for the control-sample chart.
        AddChart(_sampleChart, _sampleGroupBox2, "_sampleChart")
        AddChart(_controlSampleChart, _controlSampleGroupBox2, "_controlSampleChart")
        InitGrids()
        InitCharts(_calibrationChart)
        If _useControlSamples Then
            InitCharts(_controlSampleChart)
        End If
        InitCharts(_sampleChart)
    End Sub
    ''' <summary>
    ''' Puts the chart in front of the group box's other controls and fills the box; TabStop False
    ''' keeps keyboard focus from stopping on the chart.
    ''' </summary>
    Private Sub AddChart(ByVal chart As AxBchart, ByVal groupBox As GroupBox, ByVal name As String)
        groupBox.Controls.Add(chart)
        chart.BringToFront()
        chart.Dock = DockStyle.Fill
        chart.TabStop = False
    End Sub
    ''' <summary>
    ''' Builds three column lists and hands each to FormatGrid. The same three ArrayLists are
    ''' cleared and refilled between grids; this works because FormatGrid copies every value into
    ''' the grid before returning. In all three layouts the sixth list entry is Calc. Conc., which
    ''' FormatGrid places at grid column 6, the column whose Tag the selection handlers read.
    ''' </summary>
    Private Sub InitGrids()
        Dim colNames As ArrayList = New ArrayList
        Dim colWidths As ArrayList = New ArrayList
        Dim colAlignment As ArrayList = New ArrayList
        ' Calibration grid, seven columns: file, curve, cycle, concentration, response, calculated
        ' concentration and CV, all right-aligned.
        colNames.Add(_FILE_NUM_COL_TEXT)
        colWidths.Add(_FILE_NUM_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_CURVE_COL_TEXT)
        colWidths.Add(_CURVE_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_CYCLE_COL_TEXT)
        colWidths.Add(_CYCLE_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_CONC_COL_TEXT)
        colWidths.Add(_CONC_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_RESPONSE_COL_TEXT)
        colWidths.Add(_RESPONSE_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_CALC_CONC_COL_TEXT)
        colWidths.Add(_CALC_CONC_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_CV_COL_TEXT)
        colWidths.Add(_CV_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        _calibrationTableGroupBox.Size = New Size(360, 424)
        _calibrationGridWrapper = New Grid.GridWrapper(_calibrationGrid, Nothing)
        FormatGrid(_calibrationGridWrapper, colNames, colWidths, colAlignment)
        ' Control-sample grid, nine columns, with Sample Id as the only left-aligned one. It is
        ' built only when control samples are used, which otherwise leaves
        ' _controlSampleGridWrapper Nothing.
        If _useControlSamples Then
            colNames.Clear()
            colWidths.Clear()
            colAlignment.Clear()
            colNames.Add(_FILE_NUM_COL_TEXT)
            colWidths.Add(_FILE_NUM_COL_WIDTH)
            colAlignment.Add(_COL_ALIGN_RIGHT)
            colNames.Add(_CYCLE_COL_TEXT)
            colWidths.Add(_CYCLE_COL_WIDTH)
            colAlignment.Add(_COL_ALIGN_RIGHT)
            colNames.Add(_SAMPLE_ID_COL_TEXT)
            colWidths.Add(_SAMPLE_ID_COL_WIDTH)
            colAlignment.Add(_COL_ALIGN_LEFT)
            colNames.Add(_CONC_COL_TEXT)
            colWidths.Add(_CONC_COL_WIDTH)
            colAlignment.Add(_COL_ALIGN_RIGHT)
            colNames.Add(_RESPONSE_COL_TEXT)
            colWidths.Add(_RESPONSE_COL_WIDTH)
            colAlignment.Add(_COL_ALIGN_RIGHT)
            colNames.Add(_CALC_CONC_COL_TEXT)
            colWidths.Add(_CALC_CONC_COL_WIDTH)
            colAlignment.Add(_COL_ALIGN_RIGHT)
            colNames.Add(_CV_COL_TEXT)
            colWidths.Add(_CV_COL_WIDTH)
            colAlignment.Add(_COL_ALIGN_RIGHT)
            colNames.Add(_COM_TO_EXPECTED_COL_TEXT)
            colWidths.Add(_COM_TO_EXPECTED_COL_WIDTH)
            colAlignment.Add(_COL_ALIGN_RIGHT)
            colNames.Add(_CALIBRATION_CURVE_COL_TEXT)
            colWidths.Add(_CALIBRATION_CURVE_COL_WIDTH)
            colAlignment.Add(_COL_ALIGN_RIGHT)
            _controlSampleGridWrapper = New Grid.GridWrapper(_controlSampleGrid, Nothing)
            FormatGrid(_controlSampleGridWrapper, colNames, colWidths, colAlignment)
        End If
        ' Sample grid, eight columns: a dilution factor takes the place of the concentration
        ' column, and there is no comparison column.
        colNames.Clear()
        colWidths.Clear()
        colAlignment.Clear()
        colNames.Add(_FILE_NUM_COL_TEXT)
        colWidths.Add(_FILE_NUM_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_CYCLE_COL_TEXT)
        colWidths.Add(_CYCLE_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_SAMPLE_ID_COL_TEXT)
        colWidths.Add(_SAMPLE_ID_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_LEFT)
        colNames.Add(_DILUTION_FACT_COL_TEXT)
        colWidths.Add(_DILUTION_FACT_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_RESPONSE_COL_TEXT)
        colWidths.Add(_RESPONSE_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_CALC_CONC_COL_TEXT)
        colWidths.Add(_CALC_CONC_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_CV_COL_TEXT)
        colWidths.Add(_CV_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colNames.Add(_CALIBRATION_CURVE_COL_TEXT)
        colWidths.Add(_CALIBRATION_CURVE_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)

        _sampleGridWrapper = New Grid.GridWrapper(_sampleGrid, Nothing)
        FormatGrid(_sampleGridWrapper, colNames, colWidths, colAlignment)
    End Sub
    ''' <summary>
    ''' Property errors from the ActiveX chart are shown in a message box rather than stopping init;
    ''' BChartRescaleInitialize runs afterwards in either case.
    ''' </summary>
    Private Sub InitCharts(ByVal chart As AxBchart)
        Try
            chart.LegendVisible = False
            chart.AutoZoom = True
            chart.Visible = True
            chart.DlgScale = 3
            chart.AutoRedraw = True
        Catch e As Exception
            [Shared].Util.EvalMessageBox(e.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        BChart5Util.BChartRescaleInitialize(chart)
    End Sub
    ''' <summary>
    ''' Resets the grid and lays out one header row from three parallel lists. List entry i-1 goes
    ''' to grid column i, because column 0 is the row-header column and is hidden here. Example:
    ''' with the calibration lists, "File #" lands in column 1 and "CV    (%)" in column 7.
    ''' </summary>
    Private Sub FormatGrid(ByVal gridWrapper As Grid.GridWrapper, ByVal colNames As ArrayList, ByVal colWidths As ArrayList, ByVal colAlignment As ArrayList)
        Dim _BrushInfo As Syncfusion.Drawing.BrushInfo
        Dim _HeaderBrushInfo As Syncfusion.Drawing.BrushInfo
        ' Both brushes use the same pair of colours but run in opposite diagonal directions: the
        ' forward one paints row headers, and the backward one paints the header and column-header
        ' styles.
        _BrushInfo = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.ForwardDiagonal, System.Drawing.Color.FromArgb(CType(203, Byte), CType(199, Byte), CType(184, Byte)), System.Drawing.Color.FromArgb(CType(236, Byte), CType(234, Byte), CType(230, Byte)))
        _HeaderBrushInfo = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(203, Byte), CType(199, Byte), CType(184, Byte)), System.Drawing.Color.FromArgb(CType(236, Byte), CType(234, Byte), CType(230, Byte)))

        ' This menu is handed to AddCopyPasteMenu only in result mode.
        Dim aContextMenu As New ContextMenu()
        gridWrapper.Grid.WantTabKey = False
        gridWrapper.Grid.ReadOnly = False
        gridWrapper.Grid.CommandStack.Enabled = True
        gridWrapper.Grid.Clear(True)
        ' These wrapper options keep hidden columns hidden on double-click and stop columns being
        ' sized to zero or rows being resized.
        gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        gridWrapper.ColumnsResizePreventZeroSizeColumns = True
        gridWrapper.PreventRowHeightResize = True
        gridWrapper.FreezeHeaderRows()
        gridWrapper.Grid.DefaultGridBorderStyle = CType(3, Syncfusion.Windows.Forms.Grid.GridBorderStyle)
        gridWrapper.Grid.BaseStylesMap("Header").StyleInfo.Interior = _HeaderBrushInfo                    'Apply this interior to the Header cellstyle
        gridWrapper.Grid.BaseStylesMap("Row Header").StyleInfo.Interior = _BrushInfo                      'Apply this interior to the Row Header cellstyle
        gridWrapper.Grid.BaseStylesMap("Column Header").StyleInfo.Interior = _HeaderBrushInfo                     'Apply this interior to the Column Header cellstyle
        gridWrapper.Grid.Model.Properties.BackgroundColor = Color.White
        gridWrapper.Grid.BorderStyle = BorderStyle.FixedSingle
        gridWrapper.Grid.NumberedRowHeaders = False
        gridWrapper.Grid.DefaultColWidth = _CV_COL_WIDTH
        gridWrapper.Grid.DefaultRowHeight = 20
        ' Hiding column 0 takes the row-header column out of view; the current-cell handlers below
        ' keep the current cell in this column.
        gridWrapper.Grid.Cols.Hidden(0) = True
        gridWrapper.Grid.ListBoxSelectionMode = SelectionMode.One
        gridWrapper.Grid.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row
        ' This assignment replaces the row-only value set just before. The final flags allow row,
        ' table and cell selection, multiple and shift-extended ranges, keyboard selection and an
        ' alpha-blended highlight.
        gridWrapper.Grid.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Table Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Cell Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Multiple Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Shift Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Keyboard Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend
        ' Right clicks select cells just as left clicks do, so right-clicking a row also selects
        ' it.
        gridWrapper.Grid.SelectCellsMouseButtonsMask = MouseButtons.Left Or MouseButtons.Right
        If _resultMode Then
            gridWrapper.AddCopyPasteMenu(aContextMenu, True, False, False, False, True)
        End If
        gridWrapper.Grid.Model.CutPaste.ClipboardFlags = gridWrapper.Grid.Model.CutPaste.ClipboardFlags Or 3
        ' Clicking a cell does not activate it. Together with the current-cell handlers and
        ' ReadOnly, this keeps the tables for display only.
        gridWrapper.Grid.ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None
        gridWrapper.Grid.ControllerOptions = gridWrapper.Grid.ControllerOptions And Not _
            CType(4, Syncfusion.Windows.Forms.Grid.GridControllerOptions)
        ' The column count stays 0 unless names and widths have the same length, so mismatched
        ' lists give a grid with no columns. colAlignment is not checked and must hold at least as
        ' many entries as colNames.
        Dim NbColumns As Integer
        If colNames.Count = colWidths.Count Then NbColumns = colNames.Count
        gridWrapper.Grid.ReadOnly = False
        ' BeginUpdate and EndUpdate group the header changes into one repaint.
        gridWrapper.Grid.BeginUpdate()
        ' Setting RowCount to 0 drops every data row, leaving only header row 0.
        gridWrapper.Grid.RowCount = 0
        gridWrapper.Grid.ColCount = NbColumns
        gridWrapper.Grid.RowHeights(0) = 45
        For i As Integer = 1 To NbColumns
            gridWrapper.Grid(0, i).Text = CStr(colNames(i - 1))
            gridWrapper.Grid.ColWidths(i) = CInt(colWidths(i - 1))
            gridWrapper.Grid.ColStyles(i).HorizontalAlignment = CType(colAlignment(i - 1), Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment)
        Next
        gridWrapper.Grid.EndUpdate()
        gridWrapper.Grid.Refresh()
        ' ReadOnly is off while the header is written and is set on at the end, so users cannot
        ' edit cells.
        gridWrapper.Grid.ReadOnly = True
    End Sub
    Friend Property IgnoreEvents() As Boolean
        Get
            Return _ignoreEvents
        End Get
        Set(ByVal Value As Boolean)
            _ignoreEvents = Value
        End Set
    End Property
    Friend ReadOnly Property CalibrationGridWrapper() As Grid.GridWrapper
        Get
            Return _calibrationGridWrapper
        End Get
    End Property
    Friend ReadOnly Property ControlSampleGridWrapper() As Grid.GridWrapper
        Get
            Return _controlSampleGridWrapper
        End Get
    End Property
    Friend ReadOnly Property SampleGridWrapper() As Grid.GridWrapper
        Get
            Return _sampleGridWrapper
        End Get
    End Property
    Friend Property ReportPointComboBox() As System.Windows.Forms.ComboBox
        Get
            Return _reportPointComboBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            _reportPointComboBox = Value
        End Set
    End Property
    Friend Property ResponseTypeComboBox() As System.Windows.Forms.ComboBox
        Get
            Return _responseTypeComboBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            _responseTypeComboBox = Value
        End Set
    End Property
    ''' <summary>
    ''' In result mode the response type is read from the text box; in published and editable mode
    ''' it is read from the combo box, which throws if nothing is selected. Example: with "Relative
    ''' Response" shown, the cursors use RelativeResponse as y; any other text makes them use Slope.
    ''' </summary>
    Friend ReadOnly Property IsRelativeResponseType() As Boolean
        Get
            If _resultMode Then
                Return _responseTypeTextBox.Text = RELATIVE_RESPONSE_TYPE
            Else
                Return _responseTypeComboBox.SelectedItem.ToString = RELATIVE_RESPONSE_TYPE
            End If
        End Get
    End Property
    ''' <summary>
    ''' The setter replaces the list reference; the calibration selection handler reads whichever
    ''' list is set when a row is selected.
    ''' </summary>
    Friend Property CurveNamesCalibrationChart() As ArrayList
        Get
            Return _curveNamesCalibrationChart
        End Get
        Set(ByVal Value As ArrayList)
            _curveNamesCalibrationChart = Value
        End Set
    End Property
    Friend Property FittingFunctionComboBox() As System.Windows.Forms.ComboBox
        Get
            Return _fittingFunctionComboBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            _fittingFunctionComboBox = Value
        End Set
    End Property
    Friend Property FlowCellComboBox() As System.Windows.Forms.ComboBox
        Get
            Return _flowCellComboBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            _flowCellComboBox = Value
        End Set
    End Property
    Friend Property CalibrationGrid() As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return _calibrationGrid
        End Get
        Set(ByVal Value As Syncfusion.Windows.Forms.Grid.GridControl)
            _calibrationGrid = Value
        End Set
    End Property
    Friend Property ControlSampleGrid() As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return _controlSampleGrid
        End Get
        Set(ByVal Value As Syncfusion.Windows.Forms.Grid.GridControl)
            _controlSampleGrid = Value
        End Set
    End Property
    Friend Property SampleGrid() As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return _sampleGrid
        End Get
        Set(ByVal Value As Syncfusion.Windows.Forms.Grid.GridControl)
            _sampleGrid = Value
        End Set
    End Property
    Friend Property CalibrationChart() As AxBchartLib.AxBchart
        Get
            Return _calibrationChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _calibrationChart = Value
        End Set
    End Property
    Friend Property SampleChart() As AxBchartLib.AxBchart
        Get
            Return _sampleChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _sampleChart = Value
        End Set
    End Property
    Friend Property ControlSampleChart() As AxBchartLib.AxBchart
        Get
            Return _controlSampleChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _controlSampleChart = Value
        End Set
    End Property
    Friend Property PrintChart() As AxBchartLib.AxBchart
        Get
            Return _printChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _printChart = Value
        End Set
    End Property

    Friend Property FinishButton() As System.Windows.Forms.Button
        Get
            Return _finishButton
        End Get
        Set(ByVal Vale As System.Windows.Forms.Button)
        End Set
    End Property

    ''' <summary>
    ''' Handles the same four SelectedIndexChanged events as the two raising handlers but only
    ''' seeds _comboBoxTable. It never overwrites an existing entry and does not check
    ''' _ignoreEvents. Declared before them so that it runs first on each change (handlers run in
    ''' declaration order), which lets the first change after seeding pass.
    ''' </summary>
    Private Sub ComboBoxTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fittingFunctionComboBox.SelectedIndexChanged, _reportPointComboBox.SelectedIndexChanged, _responseTypeComboBox.SelectedIndexChanged, _flowCellComboBox.SelectedIndexChanged
        ' Like every handler here, failures are caught and shown through ExceptionManager's dialog
        ' instead of escaping into the WinForms event loop.
        Try
            Dim comboBox As ComboBox = CType(sender, ComboBox)
            If _comboBoxTable.Contains(comboBox.Name) Then
            Else
                _comboBoxTable.Add(comboBox.Name, comboBox.Name)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reports a new calibration when the flow cell, report point or response type changes. It
    ''' fires only once all four selectors have a selection and ComboBoxTextChanged has seeded the
    ''' sender's key, and only if the selected text differs from the stored one or the stored value
    ''' is still the Name marker. Example: the first change on a combo named "X" seeds "X" with "X";
    ''' here Name equals the stored value, so the entry becomes the selected text and the event is
    ''' raised. A later change to an item with the same text raises nothing.
    ''' </summary>
    Private Sub SelectedValueChangedNewEvaluation(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _reportPointComboBox.SelectedIndexChanged, _responseTypeComboBox.SelectedIndexChanged, _flowCellComboBox.SelectedIndexChanged
        Try
            Dim comboBox As ComboBox = CType(sender, ComboBox)
            ' The seeding handler has already run by this point, so an ignored change leaves the
            ' Name marker in place and the next change that is not ignored still raises the event.
            If _ignoreEvents Then Exit Sub

            ' If any selector is empty the stored value is left unchanged, and the next change is
            ' compared with the text stored before.
            If Not (FlowCellComboBox.SelectedItem Is Nothing) And _
            Not (_fittingFunctionComboBox.SelectedItem Is Nothing) And _
            Not (_responseTypeComboBox.SelectedItem Is Nothing) And _
            Not (_reportPointComboBox.SelectedItem Is Nothing) Then
                If _comboBoxTable.Contains(comboBox.Name) Then
                    If (CStr(comboBox.SelectedItem) <> CStr(_comboBoxTable(comboBox.Name))) Or (comboBox.Name = CStr(_comboBoxTable(comboBox.Name))) Then
                        ' Remove followed by Add replaces the entry; Hashtable.Add alone would
                        ' throw because the key already exists.
                        _comboBoxTable.Remove(comboBox.Name)
                        _comboBoxTable.Add(comboBox.Name, CStr(comboBox.SelectedItem))
                        RaiseEvent NewCalibration()
                    End If

                End If

            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same gate and bookkeeping as SelectedValueChangedNewEvaluation, but only for the
    ''' fitting function, and raises UpdateCalibration instead.
    ''' </summary>
    Private Sub SelectedValueChangedUpdateExistingEvaluation(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fittingFunctionComboBox.SelectedIndexChanged
        Try
            Dim comboBox As ComboBox = CType(sender, ComboBox)
            If _ignoreEvents Then Exit Sub

            If Not (FlowCellComboBox.SelectedItem Is Nothing) And _
                Not (_fittingFunctionComboBox.SelectedItem Is Nothing) And _
                Not (_responseTypeComboBox.SelectedItem Is Nothing) And _
                Not (_reportPointComboBox.SelectedItem Is Nothing) Then
                If _comboBoxTable.Contains(comboBox.Name) Then
                    If (CStr(comboBox.SelectedItem) <> CStr(_comboBoxTable(comboBox.Name))) Or (comboBox.Name = CStr(_comboBoxTable(comboBox.Name))) Then
                        _comboBoxTable.Remove(comboBox.Name)
                        _comboBoxTable.Add(comboBox.Name, CStr(comboBox.SelectedItem))
                        RaiseEvent UpdateCalibration()
                    End If
                End If
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Maps the three click kinds to separate events. Any other value only trips Debug.Assert,
    ''' which is left out of release builds, so no event is raised for it.
    ''' </summary>
    Private Sub _calibrationSpinSelector_Click(ByVal caller As ItemPreviousNext, ByVal clickType As ItemPreviousNextClickType) Handles _calibrationSpinSelector.Click
        Try

            Select Case clickType
                Case ItemPreviousNextClickType.NextClick
                    RaiseEvent CalibSpinSelectorNextClick()

                Case ItemPreviousNextClickType.PreviousClick
                    RaiseEvent CalibSpinSelectorPreviousClick()

                Case ItemPreviousNextClickType.DropDownClick
                    RaiseEvent CalibSpinSelectorDropDown(caller.AlignmentControl, caller.MinWidth)

                Case Else
                    Debug.Assert(False)

            End Select
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _calibrationChart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _calibrationChart.CustomMenu
        Try
            ' Each chart sends its own CycleASP value with its menu, mouse-down and mouse-move
            ' events: CalibrationCycle for calibration, ControlSampleCycle and SampleCycle. Apart from
            ' sender it is the only argument naming the chart, so keep the three distinct.
            RaiseEvent ChartCustomMenu(sender, e, CycleASP.CalibrationCycle)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _calibrationChart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _calibrationChart.MouseDownEvent
        Try
            RaiseEvent ChartMouseDown(sender, e, CycleASP.CalibrationCycle)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Passes the wrapper that matches the clicked grid, so listeners do not need to map the
    ''' control back to its wrapper.
    ''' </summary>
    Private Sub _calibrationGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _calibrationGrid.MouseDown
        Try
            RaiseEvent GridMouseDown(sender, _calibrationGridWrapper, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub
    Private Sub _controlSampleChart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _controlSampleChart.CustomMenu
        Try
            RaiseEvent ChartCustomMenu(sender, e, CycleASP.ControlSampleCycle)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub
    Private Sub _sampleChart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _sampleChart.CustomMenu
        Try
            RaiseEvent ChartCustomMenu(sender, e, CycleASP.SampleCycle)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub
    Private Sub _sampleChart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _sampleChart.MouseDownEvent
        Try
            RaiseEvent ChartMouseDown(sender, e, CycleASP.SampleCycle)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _controlSampleChart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _controlSampleChart.MouseDownEvent
        Try
            RaiseEvent ChartMouseDown(sender, e, CycleASP.ControlSampleCycle)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only an exact button value of 1 sets the flag; any other value, including one with more bits
    ''' set, leaves it False.
    ''' </summary>
    Private Sub _sampleChart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _sampleChart.MouseMoveEvent
        Try
            Dim leftMouseButtonDown As Boolean
            If e.button = 1 Then leftMouseButtonDown = True
            RaiseEvent ChartMouseMoveEvent(sender, e, CycleASP.SampleCycle, leftMouseButtonDown)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same button rule as the sample chart, tagged as the control-sample cycle.
    ''' </summary>
    Private Sub _controlSampleChart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _controlSampleChart.MouseMoveEvent
        Try
            Dim leftMouseButtonDown As Boolean
            If e.button = 1 Then leftMouseButtonDown = True
            RaiseEvent ChartMouseMoveEvent(sender, e, CycleASP.ControlSampleCycle, leftMouseButtonDown)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' _controlSampleGridWrapper is Nothing when init ran without control samples.
    ''' </summary>
    Private Sub _controlSampleGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _controlSampleGrid.MouseDown
        Try
            RaiseEvent GridMouseDown(sender, _controlSampleGridWrapper, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _sampleGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _sampleGrid.MouseDown
        Try
            RaiseEvent GridMouseDown(sender, _sampleGridWrapper, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' FormatGrid hides column 0, so forcing the column there keeps the current cell out of view;
    ''' the row requested by the grid is left unchanged.
    ''' </summary>
    Private Sub OnGridCurrentCellActivating(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellActivatingEventArgs) Handles _calibrationGrid.CurrentCellActivating, _controlSampleGrid.CurrentCellActivating, _sampleGrid.CurrentCellActivating
        Try
            'grid wanted to activate a cell - allow only activation of cells in the first column
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the column is overridden, so moving up or down still changes the current row.
    ''' </summary>
    Private Sub OnGridCurrentCellMoving(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs) Handles _calibrationGrid.CurrentCellMoving, _controlSampleGrid.CurrentCellMoving, _sampleGrid.CurrentCellMoving
        Try
            'grid wanted to move current cell - allow only moving into first column
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _finishButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _finishButton.Click
        Try
            RaiseEvent FinishButtonClick()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            RaiseEvent CancelButtonClick()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' fromButton True marks the request as coming from the help button rather than from a tab
    ''' click.
    ''' </summary>
    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(True)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same button rule as the other charts, tagged as the calibration cycle.
    ''' </summary>
    Private Sub _calibrationChart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _calibrationChart.MouseMoveEvent
        Try
            Dim leftMouseButtonDown As Boolean
            If e.button = 1 Then leftMouseButtonDown = True
            RaiseEvent ChartMouseMoveEvent(sender, e, CycleASP.CalibrationCycle, leftMouseButtonDown)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Draws one cursor on the calibration chart for a single selected row; an empty or multi-row
    ''' selection returns and leaves the existing cursors in place. Cursors are deleted before the
    ''' item is checked, so a row without an item, or one whose curve is not in
    ''' CurveNamesCalibrationChart, leaves the chart with no cursor. The point is the item's sample
    ''' concentration against relative response or slope, chosen by IsRelativeResponseType.
    ''' </summary>
    Private Sub _calibrationGrid_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _calibrationGrid.SelectionChanged
        Try
            If e.Range.IsEmpty Then Return
            If e.Range.Top <> e.Range.Bottom Then Return

            Dim index As Integer = e.Range.Top

            BChart5.cCursorDeleteAll(CalibrationChart.lChart)
            Dim calibrationItem As CalibrationItem = CType(CalibrationGrid.Item(e.Range.Top, 6).Tag, CalibrationItem)

            If calibrationItem Is Nothing Then Exit Sub

            Dim i As Integer
            ' After a full loop without Exit For, i equals Count. Example: with names "A" and "B",
            ' curve "B" stops at i = 1 and goes on; curve "C" ends with i = 2 = Count and returns.
            For i = 0 To CurveNamesCalibrationChart.Count - 1
                If (calibrationItem.CalibrationCurve.ToString = CurveNamesCalibrationChart(i).ToString) Then
                    Exit For
                End If
            Next

            If i = CurveNamesCalibrationChart.Count Then Exit Sub

            ' The x value here is the sample concentration; the sample grid's handler uses the
            ' calculated concentration instead.
            Dim x As Double = calibrationItem.SampleConcentration

            Dim y As Double
            y = calibrationItem.RelativeResponse
            If Not IsRelativeResponseType Then y = calibrationItem.Slope
            Dim color As Integer
            ' Included and excluded items get different cursor colours, and the same two colour
            ' values are used in all three selection handlers.
            If calibrationItem.Included Then color = &HFF0000 Else color = 255
            Dim iCursorIndex As Integer = BChart5.cCursorCreate(CalibrationChart.lChart, 1216, color)
            BChart5.cCursorMove(CalibrationChart.lChart, iCursorIndex, x, y)
            BChart5.cCursorShow(CalibrationChart.lChart, iCursorIndex, -1)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub
    ''' <summary>
    ''' For a single selected control-sample row, places the cursor with the cycle number as x and
    ''' the calculated concentration as y, both parsed from the item's text.
    ''' </summary>
    Private Sub _controlSampleGrid_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _controlSampleGrid.SelectionChanged
        Try
            If e.Range.IsEmpty Then Return
            If e.Range.Top <> e.Range.Bottom Then Return

            Dim index As Integer = e.Range.Top

            BChart5.cCursorDeleteAll(ControlSampleChart.lChart)
            Dim calibrationItem As CalibrationItem = CType(ControlSampleGrid.Item(e.Range.Top, 6).Tag, CalibrationItem)

            If calibrationItem Is Nothing Then Exit Sub
            Dim cycle, color As Integer
            Dim y As Double
            ' The cycle number is parsed with the current culture and the concentration with the
            ' invariant one. Text such as "n/a" throws, and the handler returns with no cursor
            ' left on the chart.
            Try
                cycle = Integer.Parse(calibrationItem.CycleNumber)
                y = Double.Parse(calibrationItem.CalculatedConcentration, NumberFormatInfo.InvariantInfo)
            Catch
                Exit Sub
            End Try

            If calibrationItem.Included Then color = &HFF0000 Else color = 255
            Dim iCursorIndex As Integer = BChart5.cCursorCreate(ControlSampleChart.lChart, 1216, color)
            BChart5.cCursorMove(ControlSampleChart.lChart, iCursorIndex, cycle, y)
            BChart5.cCursorShow(ControlSampleChart.lChart, iCursorIndex, -1)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub
    Private Sub _sampleGrid_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _sampleGrid.SelectionChanged
        ' Listeners are notified first and outside the Try, so they run for every selection,
        ' including empty or multi-row ones, and an exception they throw is not caught here.
        RaiseEvent SelectionChanged(sender, SampleGridWrapper, e)

        Try
            If e.Range.IsEmpty Then Return
            If e.Range.Top <> e.Range.Bottom Then Return

            Dim index As Integer = e.Range.Top

            BChart5.cCursorDeleteAll(SampleChart.lChart)
            Dim calibrationItem As CalibrationItem = CType(SampleGrid.Item(e.Range.Top, 6).Tag, CalibrationItem)

            If calibrationItem Is Nothing Then Exit Sub
            Dim x As Double
            ' NumberStyles.Float does not allow thousands separators: "2.5" parses to 2.5, but
            ' "2,5" or "1,000" fails, and the handler returns after the cursors have been cleared.
            If Not Double.TryParse(calibrationItem.CalculatedConcentration, NumberStyles.Float, NumberFormatInfo.InvariantInfo, x) Then Return

            Dim color As Integer
            Dim y As Double
            ' y is chosen the same way as in the calibration grid's handler, using relative
            ' response or slope according to IsRelativeResponseType.
            y = calibrationItem.RelativeResponse
            If Not IsRelativeResponseType Then y = calibrationItem.Slope

            If calibrationItem.Included Then color = &HFF0000 Else color = 255
            Dim iCursorIndex As Integer = BChart5.cCursorCreate(SampleChart.lChart, 1216, color)
            BChart5.cCursorMove(SampleChart.lChart, iCursorIndex, x, y)
            BChart5.cCursorShow(SampleChart.lChart, iCursorIndex, -1)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Clicking a tab shows help for the now-selected page, with fromButton False.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        Try
            ShowHelpTopic(False)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the selected page and the mode to a topic name built as "Concentration_" plus the
    ''' HelpTopic member name, for example "Concentration_Calibration" on the calibration page
    ''' outside result mode. The control-sample page shows no help, and every other page counts as
    ''' the sample page. The same name is passed as both arguments.
    ''' </summary>
    Public Sub ShowHelpTopic(ByVal fromButton As Boolean)

        Try
            If Not _resultMode Then
                If TabControl1.SelectedTab Is _calibrationTabPage Then
                    EvaluationItemBase.ShowHelpNavigator(ParentForm, "Concentration_" & HelpTopic.Calibration.ToString, "Concentration_" & HelpTopic.Calibration.ToString, fromButton)
                ElseIf Not TabControl1.SelectedTab Is _controlSamplesTabPage Then
                    EvaluationItemBase.ShowHelpNavigator(ParentForm, "Concentration_" & HelpTopic.Sample.ToString, "Concentration_" & HelpTopic.Sample.ToString, fromButton)
                End If
            Else
                If TabControl1.SelectedTab Is _calibrationTabPage Then
                    EvaluationItemBase.ShowHelpNavigator(ParentForm, "Concentration_" & HelpTopic.Results.ToString, "Concentration_" & HelpTopic.Results.ToString, fromButton)

                ElseIf Not TabControl1.SelectedTab Is _controlSamplesTabPage Then
                    EvaluationItemBase.ShowHelpNavigator(ParentForm, "Concentration_" & HelpTopic.ResultsSamples.ToString, "Concentration_" & HelpTopic.ResultsSamples.ToString, fromButton)
                End If
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the result-mode topics whatever the mode: Results for the calibration page and
    ''' ResultsSamples for any page other than the control-sample page. On the control-sample page
    ''' no Return runs, so the function yields HelpTopic's default zero value.
    ''' </summary>
    Friend Function GetHelpTopic() As HelpTopic

        If TabControl1.SelectedTab Is _calibrationTabPage Then
            Return HelpTopic.Results

        ElseIf Not TabControl1.SelectedTab Is _controlSamplesTabPage Then
            Return HelpTopic.ResultsSamples

        End If

    End Function

End Class
