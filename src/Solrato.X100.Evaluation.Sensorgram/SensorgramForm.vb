' Shows sensorgram curves from a data reader in a chart window. The user picks which cycles,
' curves and cycle types to overlay, how to colour them and which markers to show. Three select
' boxes and a tools menu write their choices into the SensorgramSetting shared with the Sensorgram
' instance. UpdateChart reads that selection back, rebuilds SensorgramCurveItem objects, applies
' stored cuts and adjustments, and draws the curves coloured by Color By group. Chart mouse
' handlers track a selection rectangle that feeds the Cut and Undo Cut entries, whose ranges live
' in the settings' CutStack so every redraw reapplies them; events from the Sensorgram instance
' show, close and refresh the window.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Windows.Forms.ReportControl

Friend Class SensorgramForm

    ''' <summary>
    ''' XAxis and Bottom share value 0, and YAxis and Left share value 2, so either name can be
    ''' passed where an axis position is expected.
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
    ''' WithEvents binds the OnShow, OnCloseWindow and OnUpdateData handlers below to this instance.
    ''' Its SensorgramSetting object holds every selection and display option this form reads and
    ''' writes.
    ''' </summary>
    Private WithEvents _sensorgramInstance As Sensorgram

    ' Previous and Next controls
    Private _adjustSensorgramDialog As AdjustSensorgramDialog
    ''' <summary>
    ''' Each select box backs one previous/next header: curves, cycles and cycle types.
    ''' UpdateSensorgramSettings copies their current selections into the settings at the start of
    ''' every redraw.
    ''' </summary>
    Private _sensorgramSelectBox As New ItemPreviousNextSelectBox(1, 0)
    Private _cycleSelectBox As New ItemPreviousNextSelectBox(1, 3)
    Private _cycleTypeSelectBox As New ItemPreviousNextSelectBox(1, 0)

    ' Tool menu button
    Private _toolsMenu As New ContextMenu
    ''' <summary>
    ''' The Color By item gets no children here; ToolsMenu_Click rebuilds its submenu each time the
    ''' tools menu pops up.
    ''' </summary>
    Private _colorByToolsMenuItem As New MenuItem
    Private _adjustSensorgramToolsMenuItem As New MenuItem
    Private _reportPointToolsMenuItem As New MenuItem
    ''' <summary>
    ''' The Off, Marker and Id and Marker items act as one choice group.
    ''' ReportPointToolsMenuItem_Click unchecks the group and checks only the clicked item.
    ''' </summary>
    Private _reportPointOffToolsMenuItem As New MenuItem
    Private _reportPointMarkerToolsMenuItem As New MenuItem
    Private _reportPointMarkerIdToolsMenuItem As New MenuItem
    Private _eventMarkerToolsMenuItem As New MenuItem
    Private _eventMarkerOffToolsMenuItem As New MenuItem
    Private _eventMarkerMarkerToolsMenuItem As New MenuItem
    Private _eventMarkerMarkerIdToolsMenuItem As New MenuItem
    Private _referenceLineMenuItem As New MenuItem
    Private _tooltip As New ToolTip

    ' Chart
    Private _chartIdToCurveId As Dictionary(Of Integer, String)
    ''' <summary>
    ''' The chart curve id under the mouse at the last mouse-down, or 0 when the press missed every
    ''' curve. _bChart_CustomMenu reads it to find which cycle to include or exclude.
    ''' </summary>
    Private _customMenuChartCurveId As Integer
    ''' <summary>
    ''' Id of the committed selection rectangle; 0 means no selection exists. Selection and
    ''' DeleteSelection both test it against 0.
    ''' </summary>
    Protected _selectionId As Integer
    ''' <summary>
    ''' Id of the rectangle currently being dragged, or 0 when nothing is tracked. MouseMove feeds
    ''' it new coordinates and MouseUp ends the drag.
    ''' </summary>
    Protected _trackSelectionId As Integer
    ''' <summary>
    ''' While either button flag is set, MouseMove leaves the tooltip unchanged, so dragging a
    ''' selection does not trigger tooltip lookups.
    ''' </summary>
    Protected _leftMouseButtonDown As Boolean
    Protected _rightMouseButtonDown As Boolean

    ''' <summary>
    ''' Set when an update arrives while the window is hidden; OnShow replays the update and clears
    ''' the flag.
    ''' </summary>
    Private _pendingUpdate As Boolean
    ''' <summary>
    ''' Stays -1 until UpdateChart creates the event marker curve. It is recreated on each redraw in
    ''' which event markers are switched on.
    ''' </summary>
    Private _eventMarkerCurveId As Integer = -1
    ''' <summary>
    ''' The virtual axis is created once in the constructor; the event marker curve and its labels
    ''' are mapped onto it.
    ''' </summary>
    Private _eventMarkerVirtualScaleId As Integer
    Private _dataReader As DataReader
    ''' <summary>
    ''' _displayedCurves, _XOffsetsList and _displayedCurvesOriginalCurveName are filled together in
    ''' UpdateChart, so index i in each list refers to the same curve. DrawSensorgramCurves and
    ''' AddCutSelectionToCutStack depend on that alignment.
    ''' </summary>
    Private _displayedCurves As List(Of SensorgramCurveItem)
    Private _XOffsetsList As ArrayList
    Private _displayedCurvesOriginalCurveName As ArrayList
    Private _referenceLine As ReferenceLine

    Friend _sensorgramForm_gb As SensorgramForm


    ' ================================
    ' = Column headers for cycle spin selector.
    ' ================================
    Dim _FILE_NUMBER As String = "File#"
    ''' <summary>
    ''' These header texts also serve as column keys. HideColumn finds the file column by
    ''' _FILE_NUMBER, and the concentration and MW headers are recorded in columnIndexDict.
    ''' </summary>
    Dim _CYCLE_NUMBER As String = "Cycle#"
    Dim _CYCLE_TYPE As String = "Cycle Type"
    Dim _SAMPLE_NAME As String = "Sample Name"
    Dim _MOLECULAR_WEIGHT As String = "MW"
    Dim _CONCENTRATION As String = "Conc."
    Dim _INCLUDE_STATE As String = "Included"
    Dim _CURVE_NAME As String = "Curve Name"
    Dim _CURVE_TYPE As String = "Curve Type"

    Private Const _NOT_AVAILABLE_ST As String = "NA"

    'Object id constants.
    Private Const OID_CRV As Integer = 10
    Private Const OID_RPOINT As Integer = 11
    Private Const OID_APOINT As Integer = 12
    Private Const OID_CURSOR As Integer = 13
    Private Const OID_BASELINE As Integer = 14
    Private Const OID_EVENT As Integer = 15


    '==========================
    '= Localizable text strings
    '==========================

    'Tool menu related constants.
    Private Const _TOOL_MENU_ADJUST_SENSORGRAM As String = "Sensorgram Adjustment..."
    ''' <summary>
    ''' The menu handlers compare each clicked item's Text with these constants to decide which
    ''' setting to switch. Two items inside one submenu must therefore keep distinct texts.
    ''' </summary>
    Private Const _TOOL_MENU_COLOR_BY As String = "Color By"
    Private Const _TOOL_MENU_REPORT_POINT As String = "Report Point"
    Private Const _TOOL_MENU_REPORT_POINT_OFF As String = "Off"
    Private Const _TOOL_MENU_REPORT_POINT_MARKER As String = "Marker"
    Private Const _TOOL_MENU_REPORT_POINT_MARKER_ID As String = "Id and Marker"
    Private Const _TOOL_MENU_REFERENCE_LINE As String = "Reference Line"
    Private Const _TOOL_MENU_EVENT_MARKER As String = "Event Markers"
    Private Const _TOOL_MENU_EVENT_MARKER_OFF As String = "Off"
    Private Const _TOOL_MENU_EVENT_MARKER_MARKER As String = "Marker"
    Private Const _TOOL_MENU_EVENT_MARKER_MARKER_ID As String = "Id and Marker"

    'Custom menu related constants.
    Private Const MENU_CAPTION_INDEX As Integer = 9
    Private Const MENU_CAPTION_TEXT As String = "Caption"
    Private Const MENU_INCLUDECYCLE_INDEX As Integer = 10
    Private Const MENU_INCLUDECYCLE_TEXT As String = "Include Cycle"
    Private Const MENU_EXCLUDECYCLE_INDEX As Integer = 11
    Private Const MENU_EXCLUDECYCLE_TEXT As String = "Exclude Cycle"
    Private Const MENU_SEPARATOR_INDEX As Integer = 12
    Private Const MENU_SEPARATOR_TEXT As String = "-"
    Private Const MENU_UNDO_CUT_INDEX As Integer = 13
    Private Const MENU_UNDO_CUT_TEXT As String = "Undo Cut"
    Private Const MENU_CUT_INDEX As Integer = 14
    Private Const MENU_CUT_TEXT As String = "Cut"


    '========================
    '= Code related constants
    '========================

    Private Const _EVENTMARKER_Y_COORDINATE As Double = 0
    Private Const _UNDEFINED_KEYWORD As String = "Undefined"

    ''' <summary>
    ''' The "-" separator splits file number from cycle number both in curve ids and in the
    ''' "file-cycle" strings held in SelectedCycles. WriteSelectionInSpinSelectorBoxes and
    ''' GetAllDisplayedCycles split those strings on it.
    ''' </summary>
    Private Const _FILE_NO_CYCLE_NAME_SEPARATOR As String = "-"
    Private Const _COLON_SEPARATOR As String = ":"

    ''' <summary>
    ''' Builds only the designer controls. No Sensorgram instance is attached, so members that touch
    ''' _sensorgramInstance need the other constructor.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub 'New


    ''' <summary>
    ''' The order of steps matters here. The select boxes are filled before the saved selections are
    ''' applied to them, and the tool menu and chart are configured before the first UpdateChart.
    ''' That first UpdateChart reads the selections back and draws.
    ''' </summary>
    Public Sub New(ByVal sensorgramInstance As Sensorgram, ByVal reader As DataReader)
        Dim sc As New ArrayList
        Dim cn As New ArrayList

        InitializeComponent()

        Try
            _dataReader = reader
            ' A virtual axis for event markers is created up front. It gets a fixed scale from 0
            ' to 100 only when creation returned a valid, non-negative id.
            _eventMarkerVirtualScaleId = BChart5.cAxisCreateVirtual(Me._bChart.lChart)
            If _eventMarkerVirtualScaleId >= 0 Then
                BChart5.cAxisSetScale(Me._bChart.lChart, _eventMarkerVirtualScaleId, 0, 100, 10, 10, 0)
            End If

            Me._sensorgramInstance = sensorgramInstance

            ' Chart focus is routed to the base class handler.
            AddHandler Me._bChart.GotFocus, New System.EventHandler(AddressOf MyBase._bChart_GotFocus)

            InitializePreviousNextDialogs()
            InitializeToolMenuButton()
            InitializeChart()

            ' Restores the saved cycle selection. An empty saved list selects every cycle instead
            ' of none.
            sc = New ArrayList(Me._sensorgramInstance.SensorgramSetting.SelectedCycles.ToArray)

            If sc.Count() = 0 Then
                Me._cycleSelectBox.SetSelection(ItemPreviousNextSelectType.All)
            Else
                Me._cycleSelectBox.SetSelection(sc)
            End If

            cn = New ArrayList(Me._sensorgramInstance.SensorgramSetting.SelectedCurveNames.ToArray)
            If cn.Count() = 0 Then
                Me._sensorgramSelectBox.SetSelection(ItemPreviousNextSelectType.All)
            Else
                Me._sensorgramSelectBox.SetSelection(cn)
            End If

            Me._displayedCurves = New List(Of SensorgramCurveItem)
            Me._displayedCurvesOriginalCurveName = New ArrayList
            Me._XOffsetsList = New ArrayList
            ' The variable list is rebuilt from scratch: "Curve" first, then the keywords found on
            ' the currently selected curves.
            Me._sensorgramInstance.SensorgramSetting.Variables.Clear()
            Me._sensorgramInstance.SensorgramSetting.Variables.AddVariable("Curve", "Curve", KeywordType.CurveName)
            Me._sensorgramInstance.SensorgramSetting.Variables.PopulateVariablesForSelectedCurves(_sensorgramInstance.SensorgramSetting.SelectedCurveNamesAsListOfString(), _sensorgramInstance.TheDataReader)
            ' When colouring by "Sample" and MultipleSampleInjections reports true for the
            ' selected curves, the setting is switched to the keyword name "Sample_1_Sample"
            ' before the first draw.
            If Me._sensorgramInstance.SensorgramSetting.ColorBy = "Sample" Then
                If Me._sensorgramInstance.SensorgramSetting.Variables.MultipleSampleInjections(_sensorgramInstance.SensorgramSetting.SelectedCurveNamesAsListOfString(), sensorgramInstance.TheDataReader) Then
                    Me._sensorgramInstance.SensorgramSetting.ColorBy = "Sample_1_Sample"
                End If
            End If
            ' The reference line must exist before UpdateChart, because UpdateChart sets its
            ' visibility and DrawSensorgramCurves assigns its active curve.
            Me._referenceLine = New ReferenceLine(Me, Me._bChart)
            Me._referenceLinePanel.Visible = False
            UpdateChart()

            ' Items created by a published method are shown read-only: the tool menu, all three
            ' select boxes and their previous/next buttons are disabled.
            Dim evaluationItemCreatedByPublishedMethod As Boolean = _sensorgramInstance.CreatedByPublishedMethod
            Dim evaluationItemCreatedByDefaultMethod As Boolean = _sensorgramInstance.CreatedByDefaultMethod

            _toolMenuButton.Enabled = Not evaluationItemCreatedByPublishedMethod

            _sensorgramSelectBox.Enabled = Not evaluationItemCreatedByPublishedMethod
            _cycleTypeSelectBox.Enabled = Not evaluationItemCreatedByPublishedMethod
            _cycleSelectBox.Enabled = Not evaluationItemCreatedByPublishedMethod

            _curveItemPreviousNext.EnablePreviousNextButtons(Not evaluationItemCreatedByPublishedMethod)
            _cycleASPItemPreviousNext.EnablePreviousNextButtons(Not evaluationItemCreatedByPublishedMethod)
            _cycleItemPreviousNext.EnablePreviousNextButtons(Not evaluationItemCreatedByPublishedMethod)

        Catch ex As Exception
            ' Any failure during construction is reported in a dialog. The form is still returned,
            ' possibly without a complete chart.
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub 'New

    ''' <summary>
    ''' Fills the three select boxes: cycles with one column per keyword, curves with name and type,
    ''' and cycle types. It also restores the selections saved in the settings, falling back to
    ''' defaults when nothing usable is saved.
    ''' </summary>
    Friend Sub InitializePreviousNextDialogs()
        Dim tempList As New ArrayList
        Dim rowValuesList As New ArrayList
        Dim cycleLoopVar As CycleItem
        Dim keyword As KeywordItem
        Dim variables As VariableItems = New VariableItems
        Dim curve As CurveItem
        Dim keTy As KeywordType
        Dim cycleTypeList As New ArrayList
        Dim selectedCyclesIndexList As New ArrayList
        Dim customKeywordsList As New ArrayList()
        Dim isNumerical As Boolean
        Dim rowDictionary As Dictionary(Of String, Object)
        Dim listWithCurveNames As List(Of String) = New List(Of String)
        Dim selectedCyclesNameList As New ArrayList
        Dim columnIndexDict As New Dictionary(Of String, Integer)
        Dim cycleNameAndKeywordList As List(Of String) = New List(Of String)
        Dim columnNumber As Integer
        Dim sampleName As String

        'Getting the list of keywords able to be displayed - both custom and defined keywords.
        For Each curveName As String In _sensorgramInstance.TheDataReader().CurveNames()
            listWithCurveNames.Add(curveName)
        Next
        variables.PopulateVariablesForSelectedCurves(listWithCurveNames, _sensorgramInstance.TheDataReader())

        ' The display name of the AssayStepPurpose keyword serves as a column header here and as
        ' the single column of the cycle-type box.
        sampleName = SensorgramConfigSettings.GetDisplayName("AssayStepPurpose")

        With Me._cycleSelectBox
            .ClearColumns()
            .ClearItems()
            .AllowMultiSelect = True
            columnNumber = 1

            .AddColumn(_FILE_NUMBER, True)
            columnNumber += 1
            ' With fewer than two result files every row has the same file number, so the File#
            ' column is hidden, though its values are still added to each row.
            If (_sensorgramInstance.TheDataReader.NumberOfResultFiles < 2) Then
                .HideColumn(_FILE_NUMBER)
            End If

            .AddColumn(_INCLUDE_STATE, False)
            columnNumber += 1

            .AddColumn(_CYCLE_NUMBER, True)
            columnNumber += 1

            .AddColumn(sampleName, False)
            columnNumber += 1

            .AddColumn(_SAMPLE_NAME, False)
            columnNumber += 1

            'Add numeric keywords
            .AddColumn(_CONCENTRATION, True)
            columnIndexDict.Add(_CONCENTRATION, columnNumber)
            columnNumber += 1
            .AddColumn(_MOLECULAR_WEIGHT, True)
            columnIndexDict.Add(_MOLECULAR_WEIGHT, columnNumber)
            columnNumber += 1

            ' Custom columns are keywords whose names start with "Sample", that are not hidden by
            ' configuration and are not the sample name, concentration or MW types, which already
            ' have fixed columns.
            For Each keyString As String In variables.GetKeyWordTypes.Keys()
                keTy = CType(variables.GetKeyWordTypes(keyString), KeywordType)
                If Not SensorgramConfigSettings.HideKeyword(keyString) Then
                    If (keyString.StartsWith("Sample")) And Not (keTy = KeywordType.SampleName Or keTy = KeywordType.Concentration Or keTy = KeywordType.Concentration Or keTy = KeywordType.MolecularWeight) Then
                        customKeywordsList.Add(keyString)
                    End If
                End If
            Next
            ' Sorting by keyword name keeps the order of the custom columns independent of the
            ' order of the keyword dictionary.
            customKeywordsList.Sort()
            For Each keyString As String In customKeywordsList
                ' A keyword counts as numeric when the data reader lists it among its numerical
                ' keyword names. Numeric columns are created with True and later receive Double
                ' values.
                If (_sensorgramInstance.TheDataReader().NumericalKeywordNames().IndexOf(keyString) >= 0) Then
                    isNumerical = True
                Else
                    isNumerical = False
                End If
                .AddColumn(variables.RetrieveDisplayName(keyString), isNumerical)
                columnIndexDict.Add(variables.RetrieveDisplayName(keyString), columnNumber)
                columnNumber += 1
            Next

            tempList = New ArrayList
            ' Each row must list its values in column order: file number, Yes/No include state,
            ' cycle number, cycle type keyword, sample name, concentration, MW, then the sorted
            ' custom keywords. An empty string fills any missing value so later columns stay
            ' aligned.
            For Each cycleLoopVar In _sensorgramInstance.TheDataReader().Cycles
                rowValuesList = New ArrayList()
                rowValuesList.Add(cycleLoopVar.FileNumber)
                rowValuesList.Add(IIf(cycleLoopVar.IsIncluded(), "Yes", "No"))
                rowValuesList.Add(cycleLoopVar.CycleNumber)
                rowValuesList.Add(T100Mapping.GetASPKeywordValue(cycleLoopVar.CycleASP))
                ' Keyword values for a row come from the single curve that AnyCurve returns, and
                ' for the fixed keywords from that curve's first sample injection.
                curve = cycleLoopVar.Curves.AnyCurve
                keyword = curve.GetKeyword(KeywordType.SampleName, curve.FirstSampleInjectionName())
                If Not (IsNothing(keyword)) Then
                    If Not keyword.Value() = "" Then
                        rowValuesList.Add(keyword.Value())
                    Else
                        rowValuesList.Add("")
                    End If
                Else
                    rowValuesList.Add("")
                End If
                keyword = curve.GetKeyword(KeywordType.Concentration, curve.FirstSampleInjectionName())
                If Not (IsNothing(keyword)) Then
                    If Not keyword.Value.Trim() = "" Then
                        ' Parsing uses the invariant culture, so a value such as "1.5e-9" reads as
                        ' 1.5E-09 whatever the user's locale. A value that is not a number makes
                        ' Double.Parse throw, which ends the whole fill.
                        rowValuesList.Add(Double.Parse(keyword.Value(), System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo))
                        cycleNameAndKeywordList.Add(_CONCENTRATION)
                    Else
                        rowValuesList.Add("")
                    End If
                Else
                    rowValuesList.Add("")
                End If
                keyword = curve.GetKeyword(KeywordType.MolecularWeight, curve.FirstSampleInjectionName())
                If Not (IsNothing(keyword)) Then
                    If Not keyword.Value.Trim() = "" Then
                        rowValuesList.Add(Double.Parse(keyword.Value(), System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo))
                        cycleNameAndKeywordList.Add(_MOLECULAR_WEIGHT)
                    Else
                        rowValuesList.Add("")
                    End If
                Else
                    rowValuesList.Add("")
                End If

                For Each keyString As String In customKeywordsList
                    ' Custom keywords are looked up by name on the curve rather than per
                    ' injection.
                    keyword = curve.KeyWords(keyString)
                    If (_sensorgramInstance.TheDataReader().NumericalKeywordNames().IndexOf(keyString) >= 0) Then
                        isNumerical = True
                    Else
                        isNumerical = False
                    End If
                    If Not (IsNothing(keyword)) Then
                        If Not keyword.Value().Trim() = "" Then
                            If isNumerical = True Then
                                rowValuesList.Add(Double.Parse(keyword.Value(), System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo))
                            Else
                                rowValuesList.Add(keyword.Value())
                            End If
                            cycleNameAndKeywordList.Add(keyString)
                        Else
                            rowValuesList.Add("")
                        End If
                    Else
                        rowValuesList.Add("")
                    End If
                Next
                tempList.Add(rowValuesList)
                ' Every cycle from the data reader is appended to the settings' Cycles list, and
                ' its "file-cycle" name is collected for the fallback below.
                _sensorgramInstance.SensorgramSetting.Cycles.Add(cycleLoopVar)
                selectedCyclesNameList.Add(_sensorgramInstance.SensorgramSetting.GetFileAndCycleNumber(cycleLoopVar))
            Next
            ' When ParseCycles yields saved selection entries they are applied; otherwise
            ' SelectedCycles is set to every cycle name collected above.
            selectedCyclesIndexList = _sensorgramInstance.ParseCycles()
            If selectedCyclesIndexList.Count() > 0 Then
                .SetSelection(selectedCyclesIndexList)
            Else
                _sensorgramInstance.SensorgramSetting.SelectedCycles = selectedCyclesNameList
            End If
            .AddItems(tempList)
            .SortCol(1, False)
        End With

        With Me._sensorgramSelectBox
            .ClearColumns()
            .ClearItems()
            .AllowMultiSelect = True
            .AddColumn(_CURVE_NAME, False)
            .AddColumn(_CURVE_TYPE, False)

            tempList = New ArrayList
            For Each curveName As String In _sensorgramInstance.TheDataReader().CurveNames()
                rowValuesList = New ArrayList
                rowValuesList.Add(curveName)
                ' The curve type column shows FirstDeclaredName of the type returned for that
                ' curve name.
                rowValuesList.Add(FirstDeclaredName(_sensorgramInstance.TheDataReader().GetCurveTypeFromCurveName(curveName)))
                tempList.Add(rowValuesList)
            Next
            .AddItems(tempList)
            .SortCol(1, False)
        End With

        With _cycleTypeSelectBox
            .ClearColumns()
            .ClearItems()
            .AllowMultiSelect = True
            .AddColumn(sampleName, False)

            ' CycleTypes is reset and then rebuilt as a bitwise OR of every cycle type added to
            ' the box.
            _sensorgramInstance.SensorgramSetting.CycleTypes = 0
            Dim cycleType As CycleASP
            For Each cycleType In _sensorgramInstance.SensorgramSetting.GetCycleTypes
                ' With a non-empty FilteredCycleASPs list, only cycle types whose name is in that
                ' list are offered. With an empty list, every type from GetCycleTypes is offered.
                If _sensorgramInstance.SensorgramSetting.FilteredCycleASPs.Count > 0 Then
                    If _sensorgramInstance.SensorgramSetting.FilteredCycleASPs.Contains(FirstDeclaredName(cycleType)) Then
                        _sensorgramInstance.SensorgramSetting.CycleTypes = _sensorgramInstance.SensorgramSetting.CycleTypes Or cycleType
                        rowDictionary = New Dictionary(Of String, Object)
                        rowDictionary.Add(FirstDeclaredName(cycleType), sampleName)
                        _cycleTypeSelectBox.AddItem(rowDictionary)
                    End If
                Else
                    _sensorgramInstance.SensorgramSetting.CycleTypes = _sensorgramInstance.SensorgramSetting.CycleTypes Or cycleType
                    rowDictionary = New Dictionary(Of String, Object)
                    rowDictionary.Add(sampleName, FirstDeclaredName(cycleType))
                    _cycleTypeSelectBox.AddItem(rowDictionary)
                End If

            Next

            ' A saved cycle-type selection is restored when ParseCycleTypes returns any entries;
            ' otherwise all cycle types are selected.
            cycleTypeList = _sensorgramInstance.ParseCycleTypes
            _cycleTypeSelectBox.SortCol(1, False)
            If (cycleTypeList.Count() > 0) Then
                .SetSelection(cycleTypeList)
            Else
                _cycleTypeSelectBox.SetSelection(ItemPreviousNextSelectType.All)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Builds the tools menu: Color By (filled later on popup), Sensorgram Adjustment, Report Point
    ''' and Event Markers submenus, and a Reference Line toggle. Initial check marks come from the
    ''' settings.
    ''' </summary>
    Private Sub InitializeToolMenuButton()
        'Initialize color by menu item.
        With _colorByToolsMenuItem
            .Text = _TOOL_MENU_COLOR_BY
        End With

        'Initialize adjust sensorgram menu item.
        With _adjustSensorgramToolsMenuItem
            .Text = _TOOL_MENU_ADJUST_SENSORGRAM
            AddHandler .Click, New EventHandler(AddressOf AdjustSensorgramToolsMenuItem_Click)
        End With

        'Initialize report point menu item.
        With _reportPointToolsMenuItem
            .Text = _TOOL_MENU_REPORT_POINT

            'Initialize report point off menu item.
            _reportPointOffToolsMenuItem.Text = _TOOL_MENU_REPORT_POINT_OFF

            'Initialize report point marker menu item.
            _reportPointMarkerToolsMenuItem.Text = _TOOL_MENU_REPORT_POINT_MARKER

            'Initialize report point marker and id menu item.
            _reportPointMarkerIdToolsMenuItem.Text = _TOOL_MENU_REPORT_POINT_MARKER_ID

            ' Check precedence is markers-and-id, then markers, then off, so exactly one item in
            ' the group starts checked even if both flags are set.
            If _sensorgramInstance.SensorgramSetting.ShowReportPointMarkersAndId Then
                _reportPointMarkerIdToolsMenuItem.Checked = True
            ElseIf _sensorgramInstance.SensorgramSetting.ShowReportPointMarkers Then
                _reportPointMarkerToolsMenuItem.Checked = True
            Else
                _reportPointOffToolsMenuItem.Checked = True
            End If

            AddHandler _reportPointOffToolsMenuItem.Click, New EventHandler(AddressOf ReportPointToolsMenuItem_Click)
            AddHandler _reportPointMarkerToolsMenuItem.Click, New EventHandler(AddressOf ReportPointToolsMenuItem_Click)
            AddHandler _reportPointMarkerIdToolsMenuItem.Click, New EventHandler(AddressOf ReportPointToolsMenuItem_Click)

            .MenuItems.Add(_reportPointOffToolsMenuItem)
            .MenuItems.Add(_reportPointMarkerToolsMenuItem)
            .MenuItems.Add(_reportPointMarkerIdToolsMenuItem)
        End With

        'Initialize event marker menu item.
        With _eventMarkerToolsMenuItem
            .Text = _TOOL_MENU_EVENT_MARKER

            _eventMarkerOffToolsMenuItem.Text = _TOOL_MENU_EVENT_MARKER_OFF
            _eventMarkerMarkerToolsMenuItem.Text = _TOOL_MENU_EVENT_MARKER_MARKER
            _eventMarkerMarkerIdToolsMenuItem.Text = _TOOL_MENU_EVENT_MARKER_MARKER_ID

            _eventMarkerToolsMenuItem.MenuItems.Add(_eventMarkerOffToolsMenuItem)
            _eventMarkerToolsMenuItem.MenuItems.Add(_eventMarkerMarkerToolsMenuItem)
            _eventMarkerToolsMenuItem.MenuItems.Add(_eventMarkerMarkerIdToolsMenuItem)

            ' Same precedence as the report point group: markers-and-id wins over markers, and Off
            ' is checked when neither flag is set.
            If _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId Then
                _eventMarkerMarkerIdToolsMenuItem.Checked = True
            ElseIf _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers Then
                _eventMarkerMarkerToolsMenuItem.Checked = True
            Else
                _eventMarkerOffToolsMenuItem.Checked = True
            End If

            AddHandler _eventMarkerOffToolsMenuItem.Click, New EventHandler(AddressOf EventMarkerToolsMenuItem_Click)
            AddHandler _eventMarkerMarkerToolsMenuItem.Click, New EventHandler(AddressOf EventMarkerToolsMenuItem_Click)
            AddHandler _eventMarkerMarkerIdToolsMenuItem.Click, New EventHandler(AddressOf EventMarkerToolsMenuItem_Click)
        End With

        'Initialize reference line menu item.
        With _referenceLineMenuItem
            .Text = _TOOL_MENU_REFERENCE_LINE
            ' The reference line item is a plain toggle; its check mark mirrors ShowReferenceLine.
            If _sensorgramInstance.SensorgramSetting.ShowReferenceLine Then
                _referenceLineMenuItem.Checked = True
            End If

            AddHandler .Click, New EventHandler(AddressOf ReferenceLineMenuItem_Click)
        End With

        'Add the report point, event marker and reference line menu items to the tool menu button.
        _toolsMenu.MenuItems.Add(_colorByToolsMenuItem)
        _toolsMenu.MenuItems.Add(_adjustSensorgramToolsMenuItem)
        _toolsMenu.MenuItems.Add(_reportPointToolsMenuItem)
        _toolsMenu.MenuItems.Add(_eventMarkerToolsMenuItem)
        _toolsMenu.MenuItems.Add(_referenceLineMenuItem)

        'Have to set both the Menu property and the ContextMenu property in order to
        'be able to save the correct Menu state. When setting the ContextMenu property only,
        'always the last used submenu is stored when saving the state.
        Me._toolMenuButton.Menu = Me._toolsMenu
        Me._toolMenuButton.ContextMenu = Me._toolsMenu
        ' The Popup event, not a click, triggers ToolsMenu_Click, so the Color By choices are
        ' rebuilt from the current curve selection every time the menu opens.
        AddHandler Me._toolsMenu.Popup, New EventHandler(AddressOf ToolsMenu_Click)
    End Sub

    ''' <summary>
    ''' Sets chart interaction defaults, registers the custom popup menu entries, restores legend
    ''' visibility and position from the settings, and prepares rescaling.
    ''' </summary>
    Private Sub InitializeChart()
        With Me._bChart
            .AutoZoom = True
            .DlgScale = 1
            .DlgGridlines = 1
            .DlgLegend = 1
            ' AxisId selects which axis the following AxisAutoScale write applies to. Axes 0, 2
            ' and 3 each get value 3, and AxisId is left at 0 afterwards.
            .AxisId = 0
            .AxisAutoScale = 3
            .AxisId = 2
            .AxisAutoScale = 3
            .AxisId = 3
            .AxisAutoScale = 3
            .AxisId = 0
            .AllowPopupMenu = True

            ' The menu is cleared before adding entries, so this method can be called again
            ' without duplicating them. All six entries start visible; the mouse-down handler
            ' decides which stay visible.
            Me._bChart.CustomMenuClear()
            Me._bChart.CustomMenuAdd(MENU_CAPTION_TEXT, MENU_CAPTION_INDEX, True)
            Me._bChart.CustomMenuAdd(MENU_EXCLUDECYCLE_TEXT, MENU_EXCLUDECYCLE_INDEX, True)
            Me._bChart.CustomMenuAdd(MENU_INCLUDECYCLE_TEXT, MENU_INCLUDECYCLE_INDEX, True)
            Me._bChart.CustomMenuAdd(MENU_SEPARATOR_TEXT, MENU_SEPARATOR_INDEX, True)
            Me._bChart.CustomMenuAdd(MENU_CUT_TEXT, MENU_CUT_INDEX, True)
            Me._bChart.CustomMenuAdd(MENU_UNDO_CUT_TEXT, MENU_UNDO_CUT_INDEX, True)
            ' The Caption entry's check mark mirrors ShowCaption; _bChart_CustomMenu keeps the two
            ' in step when it is clicked.
            Me._bChart.CustomMenuChecked(MENU_CAPTION_INDEX) = _sensorgramInstance.SensorgramSetting.ShowCaption
            InitiateToolTipDelays()

            _chartIdToCurveId = New Dictionary(Of Integer, String)

            Me._bChart.LegendVisible = _sensorgramInstance.SensorgramSetting.ShowLegend
            Me._bChart.LegendPos = CShort(_sensorgramInstance.SensorgramSetting.LegendPos)
            ' The rescale helper is initialised here, before the first BChartRescale call in
            ' UpdateChart.
            BChart5Util.BChartRescaleInitialize(Me._bChart)
        End With
    End Sub

    ''' <summary>
    ''' Disposes the base form first, then each SensorgramCurveItem still held. The list is set to
    ''' Nothing so a second call skips the loop.
    ''' </summary>
    Public Overloads Sub Dispose()
        MyBase.Dispose()
        'potential memory leak in Meta file
        If Not (_displayedCurves Is Nothing) Then
            DisposeDisplayedCurves()
            _displayedCurves = Nothing
        End If
    End Sub

    Public ReadOnly Property ReferenceLine() As ReferenceLine
        Get
            Return _referenceLine
        End Get
    End Property

    Public ReadOnly Property StatusLabel() As System.Windows.Forms.Label
        Get
            Return _statusLabel
        End Get
    End Property

    Public ReadOnly Property ReferenceLinePanel() As System.Windows.Forms.Panel
        Get
            Return _referenceLinePanel
        End Get
    End Property

    ''' <summary>
    ''' The default delays are 5000 ms before the tooltip hides, 1000 ms before it first appears and
    ''' 500 ms between tooltips.
    ''' </summary>
    Sub InitiateToolTipDelays()
        InitiateToolTipDelays(5000, 1000, 500)
    End Sub
    '
    '         ***    ToolTipText  ***
    '
    Sub InitiateToolTipDelays(ByVal autoPopDelay As Integer, ByVal initialDelay As Integer, ByVal reshowDelay As Integer)
        _tooltip.AutoPopDelay = autoPopDelay
        _tooltip.InitialDelay = initialDelay
        _tooltip.ReshowDelay = reshowDelay
    End Sub

    ''' <summary>
    ''' Sets the tooltip text for the given chart control on this form's single ToolTip instance.
    ''' </summary>
    Sub SetTooltip(ByVal toolTipText As String, ByVal chart As AxBchartLib.AxBchart)
        _tooltip.SetToolTip(chart, toolTipText)
    End Sub

    Sub removeTooltip()
        _tooltip.RemoveAll()
    End Sub

    ''' <summary>
    ''' Disables or re-enables the select-box panel and the chart around long operations. Before
    ''' enabling, pending window messages are processed with DoEvents. After disabling, the panel is
    ''' repainted at once so the disabled state shows during the work.
    ''' </summary>
    Private Sub EnableControls(ByVal enableValue As Boolean)
        If enableValue Then
            System.Windows.Forms.Application.DoEvents()
        End If
        Me._itemPreviousNextPanel.Enabled = enableValue
        _bChart.Enabled = enableValue
        If Not enableValue Then
            _itemPreviousNextPanel.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the curve select box rows from the data reader, then reselects the saved curve
    ''' names. An empty saved list, or any exception while restoring it, selects all curves instead.
    ''' </summary>
    Friend Sub UpdateCurveSelectionBox()
        Dim tempList As New ArrayList
        Dim rowValuesList As New ArrayList

        With Me._sensorgramSelectBox
            .ClearItems()
            tempList = New ArrayList
            For Each curveName As String In _sensorgramInstance.TheDataReader().CurveNames()
                rowValuesList = New ArrayList
                rowValuesList.Add(curveName)
                rowValuesList.Add(FirstDeclaredName(_sensorgramInstance.TheDataReader().GetCurveTypeFromCurveName(curveName)))
                tempList.Add(rowValuesList)
            Next
            .AddItems(tempList)
            .SortCol(1, True)
        End With
        Try
            If _sensorgramInstance.SensorgramSetting.SelectedCurveNames.Count > 0 Then
                _sensorgramSelectBox.SetSelection(New ArrayList(_sensorgramInstance.SensorgramSetting.SelectedCurveNames.ToArray()))
            Else
                _sensorgramSelectBox.SetSelection(ItemPreviousNextSelectType.All)
            End If
        Catch ex As Exception
            _sensorgramSelectBox.SetSelection(ItemPreviousNextSelectType.All)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole chart from the current selection and settings: it clears curves, points
    ''' and the id map, recreates curve items with cuts and adjustments applied, then draws them,
    ''' rescales and sets the labels. It runs after every menu choice, selection change and data
    ''' update.
    ''' </summary>
    Friend Sub UpdateChart()
        Dim sensorgramCurve As SensorgramCurveItem
        Dim returnValue As Integer
        Dim newCurveItem As SensorgramCurveItem
        Dim failedToAdjustSensorgram As Boolean
        Dim cutProperty As CurveProperty

' Declining the adjustment message jumps back here to redraw from scratch with all adjustments
' reset.
StartUpdate:
        Try

            ' Automatic redraw stays off while curves are rebuilt. The Finally block turns it back
            ' on even when an exception interrupts the rebuild.
            _bChart.AutoRedraw = False

            ' Selections are copied from the select boxes into the settings first, so
            ' SensorgramCurveListItem below sees the current choice.
            Me.UpdateSensorgramSettings()

            'Delete all curves in chart.
            returnValue = BChart5.cCrvDeleteAll(_bChart.lChart)
            ' Any negative return code from a chart call is turned into a BChartException, which
            ' the Catch below reports in a dialog.
            If (returnValue < 0) Then
                Throw New BChartException("cCrvDeleteAll", returnValue)
            End If
            'Delete all points.
            returnValue = BChart5.cPointRemoveAll(_bChart.lChart)
            If (returnValue < 0) Then
                Throw New BChartException("cPointRemoveAll", returnValue)
            End If

            ' Old chart ids are invalid after cCrvDeleteAll, so the map is emptied before new
            ' curves register their ids.
            _chartIdToCurveId.Clear()

            'Free all sensorgramcurveitem objects.
            DisposeDisplayedCurves()
            'Empty list of all sensorgramcurveitem objects and reset curve counter.
            _displayedCurves.Clear()
            _displayedCurvesOriginalCurveName.Clear()
            _XOffsetsList.Clear()

            Dim failedToAdjust As Boolean

            ' The list item enumerates the CurveItems matching the selected cycle names, selected
            ' curve names and the OR-ed cycle type flags.
            Dim selectedCurves As SensorgramCurveListItem = New SensorgramCurveListItem(Me._dataReader, _sensorgramInstance.ConvertArrayListToStringArrayList(_sensorgramInstance.SensorgramSetting.SelectedCycles), _sensorgramInstance.ConvertArrayListToStringArrayList(_sensorgramInstance.SensorgramSetting.SelectedCurveNames), CType(_sensorgramInstance.SensorgramSetting.SelectedCycleTypes, CycleASP))

            ' The panel, the active state and the visibility of the reference line all follow
            ' ShowReferenceLine on each redraw.
            If Me._sensorgramInstance.SensorgramSetting.ShowReferenceLine Then
                Me._referenceLinePanel.Visible = True
                Me._referenceLine.Active = True
                Me._referenceLine.Visible = True
            Else
                Me._referenceLinePanel.Visible = False
                Me._referenceLine.Active = False
                Me._referenceLine.Visible = False
            End If

            ' The event marker curve must exist before DrawSensorgramCurves, because
            ' UpdateEventMarkers adds points to _eventMarkerCurveId. Both steps check the same two
            ' settings flags. The curve is mapped onto the virtual axis and kept out of the
            ' legend.
            If Me._sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers Or Me._sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId Then
                Me._eventMarkerCurveId = BChart5.cCrvCreate(Me._bChart.lChart, "Event", -1, 0, 5, 0, ColorTranslator.ToWin32(Color.Black))
                If Me._eventMarkerCurveId < 0 Then
                    Throw New BChartException("cCrvCreate", Me._eventMarkerCurveId)
                End If
                returnValue = BChart5.cCrvMapToAxis(Me._bChart.lChart, Me._eventMarkerCurveId, 0, Me._eventMarkerVirtualScaleId)
                If returnValue < 0 Then
                    Throw New BChartException("cCrvMapToAxis", returnValue)
                End If
                returnValue = BChart5.cCrvSetMarker(Me._bChart.lChart, Me._eventMarkerCurveId, 8, 20, ColorTranslator.ToWin32(Color.Black))
                If returnValue < 0 Then
                    Throw New BChartException("cCrvSetMarker", returnValue)
                End If
                returnValue = BChart5.cCrvShowInLegend(Me._bChart.lChart, Me._eventMarkerCurveId, 0)
                If returnValue < 0 Then
                    Throw New BChartException("cCrvShowInLegend", returnValue)
                End If
            End If

            failedToAdjustSensorgram = False

            For Each curveLoopVar As CurveItem In selectedCurves
                ' Each data curve is wrapped in a new SensorgramCurveItem; the name taken before
                ' any renaming is kept for later lookups.
                sensorgramCurve = New SensorgramCurveItem(curveLoopVar)
                Dim originalName As String = sensorgramCurve.Name
                ' Every stored cut whose key matches this curve's name plus key is applied with
                ' XCut, in stack order, so all cuts the user has made are reapplied on each
                ' redraw.
                If (_sensorgramInstance.SensorgramSetting.CutStack.Count > 0) Then
                    For Each hash As Hashtable In Me._sensorgramInstance.SensorgramSetting.CutStack
                        If hash.Contains(sensorgramCurve.Name & sensorgramCurve.Key) Then
                            cutProperty = CType(hash.Item(sensorgramCurve.Name & sensorgramCurve.Key), CurveProperty)
                            sensorgramCurve.XCut(cutProperty.FromX, cutProperty.ToX)
                        End If
                    Next
                End If

                'Adjust the sensorgram.
                Dim newOffset As Double
                ' Adjustment runs when any of the X, Y or Y2 adjustments is set or blank
                ' subtraction is enabled. newOffset and failedToAdjust are filled by
                ' AdjustSensorgramCurve through their references.
                If (_sensorgramInstance.SensorgramSetting.YAdjustmentType <> SensorgramAdjustmentType.None) Or (_sensorgramInstance.SensorgramSetting.Y2AdjustmentType <> SensorgramAdjustmentType.None) Or (_sensorgramInstance.SensorgramSetting.XAdjustmentType <> SensorgramAdjustmentType.None) Or (_sensorgramInstance.SensorgramSetting.BlankSubtractionEnabled) Then

                    newCurveItem = sensorgramCurve
                    ' AdjustSensorgramCurve returns the curve item to display, or Nothing. When it
                    ' returns Nothing the unadjusted item is disposed here, since nothing else
                    ' refers to it.
                    sensorgramCurve = _sensorgramInstance.AdjustSensorgramCurve(sensorgramCurve, newOffset, failedToAdjust)

                    If sensorgramCurve Is Nothing Then
                        newCurveItem.Dispose()
                    End If

                    If failedToAdjust Then

                        ' The question is asked at most once per redraw: failedToAdjustSensorgram
                        ' is set after the first failure, so later curves skip the message.
                        If (Not failedToAdjustSensorgram) And (Not _sensorgramInstance.DoNotShowAdjustSensorgramMessage) Then
                            Me._bChart.AutoRedraw = True
                            ' Declining resets X, Y and Y2 adjustment and redraws from scratch.
                            ' Accepting continues and leaves out the curves that cannot be
                            ' adjusted. AutoRedraw is on while the box is open and is switched
                            ' off again afterwards.
                            If DialogResult.No = Util.EvalMessageBox("You have selected a reference point for adjustment that is not present in all selected sensorgrams. Do you want to continue with the adjustment?" & ControlChars.NewLine & "Sensorgrams that cannot be adjusted will not be shown. ", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                                'set settings to default.
                                _sensorgramInstance.SensorgramSetting.XAdjustmentType = SensorgramAdjustmentType.None
                                _sensorgramInstance.SensorgramSetting.YAdjustmentType = SensorgramAdjustmentType.None
                                _sensorgramInstance.SensorgramSetting.Y2AdjustmentType = SensorgramAdjustmentType.None
                                ' Restarting redraws the original curves with X, Y and Y2
                                ' adjustment set to None.
                                failedToAdjust = False
                                'Start over to draw the original sensorgrams.
                                GoTo StartUpdate
                            Else
                                Me._bChart.AutoRedraw = False
                                failedToAdjustSensorgram = True
                            End If
                        Else
                            'message shown already, and set to not show message, so just set failedToAdjustSensorgram to true and continue.
                            _sensorgramInstance.DoNotShowAdjustSensorgramMessage = False
                            failedToAdjustSensorgram = True
                        End If
                    End If

                Else
                    ' Without adjustment the curve is drawn unshifted, so its stored x offset is
                    ' 0.
                    newOffset = 0
                End If

                'Add the curve item only if it has been adjusted successfully.
                If Not failedToAdjust Then
                    ' The three parallel lists grow together here, keeping index i aligned across
                    ' curve, original name and x offset.
                    _displayedCurves.Add(sensorgramCurve)
                    _displayedCurvesOriginalCurveName.Add(originalName)
                    _XOffsetsList.Add(newOffset)
                ElseIf Not sensorgramCurve Is Nothing Then
                    'the curve could not be adjusted, so just dispose this curveitem.
                    sensorgramCurve.Dispose()
                End If
            Next

            ' Drawing also fills _chartIdToCurveId, which the mouse handlers use to map a chart
            ' curve back to file, cycle and name.
            DrawSensorgramCurves(_displayedCurves, _XOffsetsList, _chartIdToCurveId)

            Dim bChartDefaultChartWidth As Integer = 540
            Dim bChartDefaultChartHeight As Integer = 540

            ' Rescales the chart with a default size of 540 by 540. The zoom lock check box is
            ' passed along so a locked zoom can be respected.
            BChart5Util.BChartRescale(_bChart, _zoomLockCheckBox.Checked, bChartDefaultChartWidth, bChartDefaultChartHeight)
            UpdateChartLabels(failedToAdjust)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        Finally
            ' Re-enabling automatic redraw repaints the chart with whatever was drawn, including
            ' after an error.
            _bChart.AutoRedraw = True
        End Try
    End Sub

    ''' <summary>
    ''' Disposes each curve item in the displayed list but leaves the list itself intact; callers
    ''' clear it afterwards.
    ''' </summary>
    Private Sub DisposeDisplayedCurves()
        For Each sensorgramCurveItemLoopVar As SensorgramCurveItem In _displayedCurves
            sensorgramCurveItemLoopVar.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Draws the curves in order while grouping them for colour: each curve gets a ColorByItem,
    ''' equal items share one group, and the groups are sorted. A curve's colour comes from its
    ''' group's position in the sorted list. Event markers are added per curve, and one legend-only
    ''' dummy curve per group supplies the legend.
    ''' </summary>
    Private Sub DrawSensorgramCurves(ByVal curves As List(Of SensorgramCurveItem), ByVal xOffsets As ArrayList, ByRef chartIdToCurveId As Dictionary(Of Integer, String))
        Dim returnValue As Integer
        Dim chartCurveId As Integer
        Dim curveColor As Color
        Dim i As Integer
        Dim offset As Double
        Dim finalCurveName As String
        Dim curveId As String
        Dim multipleFiles As Boolean
        Dim cbcCurveItemList As New ArrayList
        Dim cbcColorByItemList As New ArrayList
        Dim cbc As ColorByItem
        Dim activeSet As Boolean
        Dim curve As SensorgramCurveItem
        Dim fileno, cycleno As Integer

        multipleFiles = _dataReader.NumberOfResultFiles() > 1
        ' These are shared (static) settings of ColorByItem, set before any ColorByItem is created
        ' or compared in this method.
        ColorByItem.FileCycleSeparator = _FILE_NO_CYCLE_NAME_SEPARATOR
        ColorByItem.UnDefinedName = _UNDEFINED_KEYWORD

        activeSet = False

        'Order list of curves by the color by mode.
        For Each curve In curves
            ' ArrayList.Contains uses the item's Equals, so curves with equal colour-by values
            ' land in one group. The Sort below orders the groups with ColorByItem's own
            ' comparison.
            cbc = GetColorByItem(curve)
            cbcCurveItemList.Add(cbc)
            If Not cbcColorByItemList.Contains(cbc) Then
                cbcColorByItemList.Add(cbc)
            End If
        Next

        'Sort the list of colorBy curves.
        cbcColorByItemList.Sort()

        'Process and draw each curve.
        For Each cbc In cbcCurveItemList
            ' Colour index is the group's sorted position modulo the palette size. With 10 groups
            ' and 8 colours, the groups at positions 8 and 9 reuse colours 0 and 1.
            curve = CType(cbc.Item, SensorgramCurveItem)
            fileno = curve.FileNumber
            cycleno = curve.CycleNumber
            ' The id stored in the map is built from the curve's name before the renaming below,
            ' so ParseCurveId later recovers the data curve name.
            curveId = GenerateCurveId(fileno, cycleno, curve.Name)

            'Set the color of the curve.
            curve.Color = _sensorgramInstance.SensorgramSetting.Colors(cbcColorByItemList.IndexOf(cbc) Mod _sensorgramInstance.SensorgramSetting.Colors.Length)

            'Set a unique name of the curve.
            finalCurveName = ""
            ' A display name is built and spaces replaced. With several files, curve "Fc 2" in
            ' file 2, cycle 5 becomes "File=2_Cycle=5_Fc_2"; with one file it is "Cycle=5_Fc_2".
            If multipleFiles Then
                finalCurveName = "File=" & curve.FileNumber & "_"
            End If
            finalCurveName = finalCurveName & "Cycle=" & curve.CycleNumber & "_" & curve.Name
            curve.Name = finalCurveName.Replace(" ", "_")

            ' Markers are shown when either the Marker or the Id and Marker item is checked; ids
            ' are shown only for Id and Marker.
            chartCurveId = curve.DisplayInChart(_bChart, (_reportPointMarkerToolsMenuItem.Checked Or _reportPointMarkerIdToolsMenuItem.Checked), _reportPointMarkerIdToolsMenuItem.Checked)
            ' Real curves are kept out of the legend because the dummy curves below provide one
            ' legend entry per colour group.
            returnValue = BChart5.cCrvShowInLegend(Me._bChart.lChart, chartCurveId, 0)
            If returnValue <> 0 Then
                Throw New BChartException("cCrvShowInLegend", returnValue)
            End If
            ' Dictionary.Add throws if a chart id is already present; the map was cleared at the
            ' start of UpdateChart.
            chartIdToCurveId.Add(chartCurveId, curveId)
            'The first drawn curve gets the focus.
            If activeSet = False Then
                ' The reference line follows the same first-drawn curve as the chart's active
                ' curve.
                _bChart.ActiveCrv = curve.SensorgramCurveId
                _referenceLine.ActiveCurve = curve
                activeSet = True
            End If
        Next

        'Draw all event markers.
        For i = 0 To curves.Count - 1
            ' Offsets are taken by index from the list filled alongside _displayedCurves, so each
            ' curve's markers are shifted by that curve's own x offset.
            curve = curves(i)
            offset = CType(xOffsets(i), Double)
            UpdateEventMarkers(curve, offset)
        Next

        'Add dummy curve per curve group in colorBy mode.
        For Each cbc In cbcColorByItemList
            ' The dummy curve uses the same colour formula as its group's real curves, so legend
            ' and plot colours match.
            curveColor = _sensorgramInstance.SensorgramSetting.Colors(cbcColorByItemList.IndexOf(cbc) Mod _sensorgramInstance.SensorgramSetting.Colors.Length)
            ' RGB packs the three colour bytes into one integer for the chart API. The return
            ' value is the new curve id, reused in the next call.
            returnValue = BChart5.cCrvCreate(_bChart.lChart, cbc.ToString, -1, 0, 0, 0, Convert.ToInt32(RGB(curveColor.R, curveColor.G, curveColor.B)))
            If returnValue < 0 Then
                Throw New BChartException("cCrvCreate", returnValue)
            End If

            'Don't let user export the dummy curve.
            returnValue = BChart5.cCrvSetAllowExport(_bChart.lChart, returnValue, 0)
            If returnValue < 0 Then
                Throw New BChartException("cCrvSetAllowExport", returnValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies legend state and the three select-box selections into the settings, then refreshes
    ''' the header texts. SelectedCycleTypes is rebuilt as a bitwise OR of the selected types.
    ''' </summary>
    Private Sub UpdateSensorgramSettings()
        Me._sensorgramInstance.SensorgramSetting.ShowLegend = _bChart.LegendVisible
        _sensorgramInstance.SensorgramSetting.LegendPos = _bChart.LegendPos

        _sensorgramInstance.SensorgramSetting.SelectedCycles = _cycleSelectBox.GetSelection
        _sensorgramInstance.SensorgramSetting.SelectedCurveNames = _sensorgramSelectBox.GetSelection()
        _sensorgramInstance.SensorgramSetting.SelectedCycleTypes = 0
        Dim cycleTypeSelection As ArrayList = _cycleTypeSelectBox.GetSelection()
        Dim cycleType As CycleASP
        For Each typestr As String In cycleTypeSelection
            ' Each selected text must exactly match a CycleASP member name after trimming;
            ' Enum.Parse throws otherwise. Two selected types combine their flag values in
            ' SelectedCycleTypes.
            cycleType = CType(System.Enum.Parse(GetType(CycleASP), typestr.Trim()), CycleASP)
            _sensorgramInstance.SensorgramSetting.SelectedCycleTypes = _sensorgramInstance.SensorgramSetting.SelectedCycleTypes Or cycleType
        Next
        WriteSelectionInSpinSelectorBoxes(_sensorgramInstance.SensorgramSetting.SelectedCurveNames(), cycleTypeSelection, _sensorgramInstance.SensorgramSetting.SelectedCycles())
    End Sub

    ''' <summary>
    ''' Picks the colour-by value of a curve: its name for "Curve", cycle or file number as a
    ''' Double, or the value of the chosen keyword. A keyword that is missing, blank or, for numeric
    ''' keywords, not parseable gives an item with no value.
    ''' </summary>
    Private Function GetColorByItem(ByVal curve As SensorgramCurveItem) As ColorByItem
        Dim cbcl As ColorByItem
        If _sensorgramInstance.SensorgramSetting.ColorBy = "Curve" Then
            cbcl = New ColorByItem(curve.Name(), curve)
        ElseIf _sensorgramInstance.SensorgramSetting.ColorBy = "Cycle Number" Then
            cbcl = New ColorByItem(CDbl(curve.CycleNumber()), curve)
        ElseIf _sensorgramInstance.SensorgramSetting.ColorBy = "File" Then
            cbcl = New ColorByItem(CDbl(curve.FileNumber()), curve)
        Else
            Dim keyName As String, tempNum As Double
            ' The Color By text is a display name. It is mapped to the real keyword name, and,
            ' unless it is in the rename list, mapped again through the variable list.
            keyName = SensorgramConfigSettings.GetRealKeywordName(_sensorgramInstance.SensorgramSetting.ColorBy)
            If Not SensorgramConfigSettings.KeywordsToRename.Contains(keyName) Then
                keyName = _sensorgramInstance.SensorgramSetting.Variables.GetRealName(keyName)
            End If

            Dim keyword As KeywordItem
            'Check if the keyword is a numerical keyword, if so then convert the string to a numerical value.
            If (_dataReader.NumericalKeywordNames().IndexOf(keyName) >= 0) Then
                keyword = curve.Keywords.Item(keyName)
                If IsNothing(keyword) OrElse keyword.Value Is Nothing Then
                    cbcl = New ColorByItem(curve)
                Else
                    If Double.TryParse(keyword.Value, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo, tempNum) Then
                        cbcl = New ColorByItem(tempNum, curve)
                    Else
                        cbcl = New ColorByItem(curve)
                    End If
                End If
                'Treat all keywords that are of string type as being located last in a list of name.
            Else
                keyword = curve.Keywords.Item(keyName)
                If IsNothing(keyword) OrElse keyword.Value() Is Nothing _
                    OrElse keyword.Value.Trim.Length() = 0 Then
                    cbcl = New ColorByItem(curve)
                Else
                    cbcl = New ColorByItem(keyword.Value(), curve)
                End If
            End If

        End If

        Return cbcl
    End Function

    ''' <summary>
    ''' Writes the current selection into the three header texts. Exactly one item shows that item;
    ''' zero or several items show "&lt;Overlay&gt;".
    ''' </summary>
    Private Sub WriteSelectionInSpinSelectorBoxes(ByVal theCurveNames As ArrayList, ByVal theCycleTypes As ArrayList, ByVal theCycles As ArrayList)
        Dim numberOfSelectedItems As Integer
        Dim cycleNumber As String
        Dim realCycleNumber As String

        Dim sampleName As String = SensorgramConfigSettings.GetDisplayName("AssayStepPurpose")

        numberOfSelectedItems = theCycles.Count

        Select Case numberOfSelectedItems
            Case 1
                cycleNumber = CStr(theCycles(0))
                ' The cycle number is the text after the last "-". With one result file, "2-7" is
                ' shown as "Cycle: 7"; with several files the full "2-7" is shown.
                realCycleNumber = cycleNumber.Substring(cycleNumber.LastIndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR) + 1)
                If Not (_sensorgramInstance.TheDataReader.NumberOfResultFiles > 1) Then
                    _cycleItemPreviousNext.Text = "Cycle: " & realCycleNumber
                Else
                    _cycleItemPreviousNext.Text = "Cycle: " & cycleNumber
                End If
            Case Else
                _cycleItemPreviousNext.Text = "Cycle: <Overlay>"
        End Select

        numberOfSelectedItems = theCurveNames.Count

        Select Case numberOfSelectedItems
            Case 1
                _curveItemPreviousNext.Text = "Curve Name: " & CStr(theCurveNames(0))
            Case Else
                _curveItemPreviousNext.Text = "Curve Names: <Overlay>"
        End Select

        numberOfSelectedItems = theCycleTypes.Count

        Select Case numberOfSelectedItems
            Case 1
                _cycleASPItemPreviousNext.Text = sampleName & ": " & CStr(theCycleTypes(0))
            Case Else
                _cycleASPItemPreviousNext.Text = sampleName & ": <Overlay>"
        End Select

    End Sub

    ''' <summary>
    ''' Sets the chart title, the y-axis label and the x-axis labels. When an adjustment failed, the
    ''' axes fall back to plain "Response" and "Time".
    ''' </summary>
    Private Sub UpdateChartLabels(ByVal failedToAdjustSensorgram As Boolean)
        Dim displayTitleText As String
        Dim displayYAxisText As String
        displayYAxisText = ""

        'Set the sensorgram title text.
        displayTitleText = ""
        ' The title is built only when captions are on; otherwise label 1 is set to an empty
        ' string.
        If Me._sensorgramInstance.SensorgramSetting.ShowCaption Then
            If _displayedCurves.Count() = 0 Then
                displayTitleText = "Empty plot"
            Else
                If failedToAdjustSensorgram Then
                    displayTitleText = "Failed adjust sensorgram"
                ElseIf (Me._sensorgramInstance.SensorgramSetting.XAdjustmentType = SensorgramAdjustmentType.None) And (Me._sensorgramInstance.SensorgramSetting.YAdjustmentType = SensorgramAdjustmentType.None) And Not (Me._sensorgramInstance.SensorgramSetting.BlankSubtractionEnabled) Then
                    displayTitleText = "Sensorgram"
                Else
                    displayTitleText = "Adjusted sensorgram"
                End If
                displayTitleText = displayTitleText & BuildTitleText()
            End If
        End If
        Me._bChart.LabelId = 1
        Me._bChart.LabelText = displayTitleText

        'Set the y axes text.
        Me._bChart.LabelId = 0
        Me._bChart.LabelText = "RU"

        Me._bChart.LabelId = 3
        If failedToAdjustSensorgram Then
            displayYAxisText = "Response"
        Else
            ' With Y zeroed at a report point named "R1", the label reads "Response (0 = R1)".
            ' Injection events map AtStart to "start", AtStop to "stop" and anything else to
            ' "dissociation end".
            Select Case Me._sensorgramInstance.SensorgramSetting.YAdjustmentType
                Case SensorgramAdjustmentType.None
                    displayYAxisText = "Response"
                Case SensorgramAdjustmentType.ZeroAtReportPoint
                    displayYAxisText = "Response (0 = " & Me._sensorgramInstance.SensorgramSetting.YReportPointName & ")"
                Case SensorgramAdjustmentType.ZeroAtInjection
                    displayYAxisText = "Response (0 = " & Me._sensorgramInstance.SensorgramSetting.YInjectionName() & " " _
                                       & IIf(Me._sensorgramInstance.SensorgramSetting.YInjectionEvent = InjectionEventType.AtStart, "start", _
                                       IIf(Me._sensorgramInstance.SensorgramSetting.YInjectionEvent = InjectionEventType.AtStop, "stop", "dissociation end")).ToString() & ")"
            End Select

            ' A Y2 adjustment appends its reference to the Y text, for example "Response, (100 =
            ' R2)" when Y is unadjusted and Y2 uses report point "R2".
            Select Case Me._sensorgramInstance.SensorgramSetting.Y2AdjustmentType
                Case SensorgramAdjustmentType.ZeroAtReportPoint
                    displayYAxisText = displayYAxisText & ", (100 = " & Me._sensorgramInstance.SensorgramSetting.Y2ReportPointName & ")"
                Case SensorgramAdjustmentType.ZeroAtInjection
                    displayYAxisText = displayYAxisText & ",(100 = " & Me._sensorgramInstance.SensorgramSetting.Y2InjectionName() & " " _
                     & IIf(Me._sensorgramInstance.SensorgramSetting.Y2InjectionEvent = InjectionEventType.AtStart, "start", _
                      IIf(Me._sensorgramInstance.SensorgramSetting.Y2InjectionEvent = InjectionEventType.AtStop, "stop", "dissociation end")).ToString() & ")"
            End Select
        End If

        Me._bChart.LabelText = displayYAxisText

        'Set the x axes text.
        Me._bChart.LabelId = 7
        Me._bChart.LabelText = "s"
        Me._bChart.LabelId = 6
        ' The x-axis text follows the same pattern as Y, with "Time" in place of "Response".
        If Not failedToAdjustSensorgram Then
            Select Case Me._sensorgramInstance.SensorgramSetting.XAdjustmentType
                Case SensorgramAdjustmentType.None
                    Me._bChart.LabelText = "Time"
                Case SensorgramAdjustmentType.ZeroAtReportPoint
                    Me._bChart.LabelText = "Time (0 = " & Me._sensorgramInstance.SensorgramSetting.XReportPointName & ")"
                Case SensorgramAdjustmentType.ZeroAtInjection
                    Me._bChart.LabelText = "Time (0 = " & Me._sensorgramInstance.SensorgramSetting.XInjectionName() & " " _
                     & IIf(Me._sensorgramInstance.SensorgramSetting.XInjectionEvent = InjectionEventType.AtStart, "start", _
                      IIf(Me._sensorgramInstance.SensorgramSetting.XInjectionEvent = InjectionEventType.AtStop, "stop", "dissociation end")).ToString() & ")"

            End Select
        Else
            Me._bChart.LabelText = "Time"
        End If
    End Sub

    ''' <summary>
    ''' Returns a suffix for the title only when every displayed curve shares one file and cycle
    ''' number. Inject-type cycles give the sample name and, when present, concentration and unit,
    ''' for example " - S1  10 &lt;unit&gt;". Conditioning and solvent correction get fixed text;
    ''' anything else gives an empty string.
    ''' </summary>
    Private Function BuildTitleText() As String
        Dim titleText As String
        Dim subTitleText As String
        Dim keyword As KeywordItem
        Dim cycle As CycleItem

        If _displayedCurves.Count() = 0 Then
            titleText = ""
            Return titleText
        End If

        'Return an empty title unless all displayed curves come from the same cycle.
        Dim firstCurve As SensorgramCurveItem = _displayedCurves(0)
        Dim sensorgramCurveLoopVar As SensorgramCurveItem
        For Each sensorgramCurveLoopVar In _displayedCurves
            ' One curve from another file or cycle is enough to drop the suffix entirely.
            If firstCurve.FileNumber() <> sensorgramCurveLoopVar.FileNumber() Or _
                firstCurve.CycleNumber() <> sensorgramCurveLoopVar.CycleNumber() Then
                titleText = ""
                Return titleText
            End If
        Next

        cycle = _dataReader.GetCycle(firstCurve.FileNumber(), firstCurve.CycleNumber())

        Select Case cycle.CycleASP
            ' A missing sample name keyword ends the method with no suffix, even if a
            ' concentration exists.
            Case CycleASP.Inject_Kinetic, CycleASP.Inject_Affinity, CycleASP.InjectKick, CycleASP.InjectKickAffinity
                keyword = cycle.Curves.AnyCurve.GetKeyword(KeywordType.SampleName)
                If keyword Is Nothing Then
                    titleText = ""
                    Return titleText
                End If
                subTitleText = " - " & Trim(keyword.Value())
                keyword = cycle.Curves.AnyCurve.GetKeyword(KeywordType.Concentration)
                If IsNothing(keyword) OrElse keyword.Value.Trim().Length() = 0 Then
                    titleText = subTitleText
                Else
                    ' Two spaces separate sample name and concentration, and the unit is asked for
                    ' the cycle's file number.
                    titleText = subTitleText & "  " & keyword.Value().Trim() & " " & _dataReader.GetConcentrationUnit(cycle.FileNumber(), Nothing)
                End If
                Return titleText
            Case CycleASP.Conditioning

                titleText = " - Conditioning"

                Return titleText
            Case CycleASP.SolventCorrection

                titleText = " - Solvent correction"

                Return titleText
        End Select

        titleText = ""
        Return titleText
    End Function

    Friend ReadOnly Property CycleSelectBox() As ItemPreviousNextSelectBox
        Get
            Return Me._cycleSelectBox
        End Get
    End Property

    ''' <summary>
    ''' Adds one point per visible cycle event to the event marker curve, shifted left by the
    ''' curve's x offset; in Id and Marker mode it also adds a labelled point. It needs
    ''' _eventMarkerCurveId to have been created in the same UpdateChart pass.
    ''' </summary>
    Private Sub UpdateEventMarkers(ByRef curve As SensorgramCurveItem, ByVal xOffset As Double)
        Dim piStyle As BchartLib.bcPointStyle
        piStyle = New BchartLib.bcPointStyleClass()
        piStyle.MarkerStyle = 0
        'The event marker is located at y coordinate 0.
        Dim pi As BchartLib.bcPointItem
        Dim eventsTempX As Double
        Dim returnValue As Integer
        If (Me._sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers) Or (Me._sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId) Then
            For Each cycleEventLoopVar As CycleEventItem In curve.CycleEvents
                ' Events at time 0 or earlier are skipped.
                If cycleEventLoopVar.Time > 0 Then
                    ' Markers use the same shift as the curve. An event at 300 s on a curve with
                    ' offset 120 is drawn at x = 180.
                    eventsTempX = cycleEventLoopVar.Time - xOffset
                    ' CycleEventFormatter decides per event id whether a marker is drawn and
                    ' supplies the label text.
                    If CycleEventFormatter.IsEventVisible(cycleEventLoopVar.EventId) Then
                        returnValue = BChart5.cCrvXYAdd(Me._bChart.lChart, Me._eventMarkerCurveId, eventsTempX, 0)

                        If returnValue < 0 Then
                            Throw New BChartException("cCrvXYAdd", returnValue)
                        End If

                        If (Me._sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId) Then

                            pi = New BchartLib.bcPointItemClass
                            pi.x = eventsTempX
                            pi.y = _EVENTMARKER_Y_COORDINATE
                            pi.LabelOrientation = 270
                            pi.LabelPlacement = 1
                            pi.LabelVisible = True
                            With pi
                                .Data.Style = piStyle
                                .Data.Label = CycleEventFormatter.FormatEvent(cycleEventLoopVar.EventId, cycleEventLoopVar.Parameters)
                                ' The label point is placed on the virtual axis, so its y of 0
                                ' uses that axis's 0 to 100 scale rather than the response axis.
                                .YAxisId = CType(Me._eventMarkerVirtualScaleId, BchartLib.piAxisId)
                                returnValue = BChart5.cPointAdd(Me._bChart.lChart, pi)
                                If returnValue < 0 Then
                                    Throw New BChartException("cPointAdd", returnValue)
                                End If
                            End With
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reverses GenerateCurveId using the first "-" and the first ":". For "2-15:Fc1" the positions
    ''' are 1 and 4, giving file 2, cycle 15 and name "Fc1". A name may itself contain ":" because
    ''' everything after the first colon is kept.
    ''' </summary>
    Private Sub ParseCurveId(ByVal curveId As String, ByRef fileNumber As Integer, ByRef cycleNumber As Integer, ByRef curveName As String)
        Dim cycleNumberSeparatorPos As Integer = curveId.IndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR)
        Dim curveNameSeparatorPos As Integer = curveId.IndexOf(_COLON_SEPARATOR)
        fileNumber = Integer.Parse(curveId.Substring(0, cycleNumberSeparatorPos))
        cycleNumber = Integer.Parse(curveId.Substring(cycleNumberSeparatorPos + 1, curveNameSeparatorPos - cycleNumberSeparatorPos - 1))
        curveName = curveId.Substring(curveNameSeparatorPos + 1)
    End Sub

    ''' <summary>
    ''' Builds "file-cycle:name", for example file 1, cycle 3 and "Fc2" give "1-3:Fc2".
    ''' </summary>
    Private Function GenerateCurveId(ByRef fileNumber As Integer, ByRef cycleNumber As Integer, ByVal curveName As String) As String
        Return fileNumber & _FILE_NO_CYCLE_NAME_SEPARATOR & cycleNumber & _COLON_SEPARATOR & curveName
    End Function

    ' =======================================================================
    ' = Event handler for selecting menu item 'Adjust Sensorgram...' from the Tool menu
    ' =======================================================================
    Private Sub AdjustSensorgramToolsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            EnableControls(False)

            ' The dialog is created on first use and reused afterwards.
            If (_adjustSensorgramDialog Is Nothing) Then
                _adjustSensorgramDialog = New AdjustSensorgramDialog()
            End If

            ' The dialog works on the current cycle and curve selections and edits the shared
            ' settings object; the chart is redrawn only when it returns OK.
            Dim result As DialogResult = _adjustSensorgramDialog.DoModal(Me, _sensorgramInstance.TheDataReader, Me._cycleSelectBox.GetSelection, _sensorgramSelectBox.GetSelection(), Me._sensorgramInstance.SensorgramSetting)
            ' The help topic for this window is shown again after the dialog closes.
            Sensorgram.ShowHelpTopic(Me, Global.Solrato.X100.Evaluation.Sensorgram.HelpTopic.Sensorgram, "gs_sensorgram", False)
            If (result = DialogResult.OK) Then
                Me.UpdateChart()
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        Finally
            EnableControls(True)
        End Try
    End Sub

    ' =======================================================================
    ' = Event handler for selecting menu item 'Report Point' from the Tool menu
    ' =======================================================================
    Private Sub ReportPointToolsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            EnableControls(False)

            ' Clears every checked item in the report point group and switches off the matching
            ' flag, so at most one flag is on once the clicked item is applied.
            If (_reportPointToolsMenuItem.MenuItems.Count() > 0) Then
                For Each item As MenuItem In _reportPointToolsMenuItem.MenuItems
                    If (item.Checked) Then
                        item.Checked = False
                        If (item.Text = _TOOL_MENU_REPORT_POINT_MARKER) Then
                            _sensorgramInstance.SensorgramSetting.ShowReportPointMarkers = False
                        ElseIf (item.Text = _TOOL_MENU_REPORT_POINT_MARKER_ID) Then
                            _sensorgramInstance.SensorgramSetting.ShowReportPointMarkersAndId = False
                        End If
                    End If
                Next
            End If

            'Mark the selected menu item.
            With DirectCast(sender, MenuItem)
                ' Off has no flag of its own; choosing it leaves both report point flags false.
                .Checked = True
                If (.Text = _TOOL_MENU_REPORT_POINT_MARKER) Then
                    _sensorgramInstance.SensorgramSetting.ShowReportPointMarkers = True
                ElseIf (.Text = _TOOL_MENU_REPORT_POINT_MARKER_ID) Then
                    _sensorgramInstance.SensorgramSetting.ShowReportPointMarkersAndId = True
                End If
            End With

            'Toggle the reportpoint marker status.
            Me.UpdateChart()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        Finally
            EnableControls(True)
        End Try
    End Sub

    ''' <summary>
    ''' Resets all event marker items and both flags, then checks the clicked item and sets its
    ''' flag; Off leaves both flags false. The redraw then creates or omits the event marker curve.
    ''' </summary>
    Private Sub EventMarkerToolsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            EnableControls(False)
            'Mark none of the menu items.
            For Each item As MenuItem In _eventMarkerToolsMenuItem.MenuItems
                item.Checked = False
            Next
            _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers = False
            _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId = False
            'Mark the selected menu item.
            With DirectCast(sender, MenuItem)
                .Checked = True
                If (.Text = _TOOL_MENU_EVENT_MARKER_MARKER) Then
                    _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers = True
                ElseIf (.Text = _TOOL_MENU_EVENT_MARKER_MARKER_ID) Then
                    _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId = True
                End If
            End With

            'Toggle the event marker status.
            Me.UpdateChart()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        Finally
            EnableControls(True)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the check mark and ShowReferenceLine together, then redraws so UpdateChart applies
    ''' the new visibility.
    ''' </summary>
    Private Sub ReferenceLineMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _referenceLineMenuItem.Checked Then
            _referenceLineMenuItem.Checked = False
            _sensorgramInstance.SensorgramSetting.ShowReferenceLine = False
        Else
            _referenceLineMenuItem.Checked = True
            _sensorgramInstance.SensorgramSetting.ShowReferenceLine = True
        End If
        Me.UpdateChart()
    End Sub

    ''' <summary>
    ''' Rebuilds the Color By submenu on each popup from the variables of the currently selected
    ''' curves. A previously checked item is cloned and re-added so its check survives the rebuild;
    ''' otherwise the item matching the stored ColorBy is checked.
    ''' </summary>
    Private Sub ToolsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' checkedMenuItem starts as an empty new item, so an empty Text below means no Color By
        ' item was checked before the rebuild.
        Dim checkedMenuItem As MenuItem = New MenuItem, menuEnum As MenuItem
        Dim disName As String
        Dim menuEnabled As Boolean


        If (_colorByToolsMenuItem.MenuItems.Count() > 0) Then
            For Each item As MenuItem In _colorByToolsMenuItem.MenuItems()
                If item.Checked Then
                    ' CloneMenu copies the checked item before Clear removes the originals.
                    checkedMenuItem = item.CloneMenu()
                End If
            Next
        End If
        _colorByToolsMenuItem.MenuItems.Clear()

        _sensorgramInstance.SensorgramSetting.Variables.Clear()
        _sensorgramInstance.SensorgramSetting.Variables.AddVariable("Curve", "Curve", KeywordType.CurveName)
        ' "File" is offered only when more than one file is joined; "Curve" and "Cycle Number" are
        ' always offered.
        If (_sensorgramInstance.NumberOfJoinedFiles() > 1) Then
            _sensorgramInstance.SensorgramSetting.Variables.AddVariable("File", "File", KeywordType.CurveName)
        End If
        _sensorgramInstance.SensorgramSetting.Variables.PopulateVariablesForSelectedCurves(_sensorgramInstance.SensorgramSetting.SelectedCurveNamesAsListOfString(), _sensorgramInstance.TheDataReader())
        _sensorgramInstance.SensorgramSetting.Variables.AddVariable("Cycle Number", "Cycle Number", KeywordType.CurveName)

        For Each keyString As String In _sensorgramInstance.SensorgramSetting.Variables.GetDisplayNames()
            If Not SensorgramConfigSettings.HideKeyword(keyString) Then
                disName = SensorgramConfigSettings.GetDisplayName(keyString)
                ' The cloned item is reused when its text matches, and it gets a Click handler
                ' because CloneMenu's copy is attached again here.
                If disName = checkedMenuItem.Text Then
                    _colorByToolsMenuItem.MenuItems.Add(checkedMenuItem)
                    checkedMenuItem.Checked = True
                    AddHandler checkedMenuItem.Click, New EventHandler(AddressOf ColorBy_Click)
                Else
                    menuEnum = New MenuItem()
                    menuEnum.Text = disName
                    _colorByToolsMenuItem.MenuItems.Add(menuEnum)
                    AddHandler menuEnum.Click, New EventHandler(AddressOf ColorBy_Click)
                End If
            End If
        Next

        disName = SensorgramConfigSettings.GetDisplayName(_sensorgramInstance.SensorgramSetting.ColorBy)
        ' Falls back to the stored ColorBy setting, compared by display name, when no item was
        ' checked before the rebuild.
        If checkedMenuItem.Text = "" Then
            For Each item As MenuItem In _colorByToolsMenuItem.MenuItems()
                If item.Text = disName Then
                    item.Checked = True
                End If
            Next
        End If
        ' Items stay visible but disabled for items created by a published method.
        menuEnabled = Not Me._sensorgramInstance.CreatedByPublishedMethod
        For Each item As MenuItem In _colorByToolsMenuItem.MenuItems()
            item.Enabled = menuEnabled
        Next
    End Sub


    ''' <summary>
    ''' Stores the clicked item's display text as the ColorBy setting, forces the legend visible at
    ''' position 2, and redraws so colours regroup.
    ''' </summary>
    Private Sub ColorBy_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            EnableControls(False)
            If (_colorByToolsMenuItem.MenuItems.Count() > 0) Then
                For Each item As MenuItem In _colorByToolsMenuItem.MenuItems
                    If (item.Checked) Then
                        item.Checked = False

                    End If
                Next
            End If

            'Mark the selected menu item.
            With DirectCast(sender, MenuItem)
                .Checked = True
                _sensorgramInstance.SensorgramSetting.ColorBy = .Text
                Me._bChart.LegendVisible = True
                Me._bChart.LegendPos = 2
            End With

            'Toggle the colorby changed.
            Me.UpdateChart()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        Finally
            EnableControls(True)
        End Try
    End Sub

    'Get the temporary selection box if it exists.
    Friend Function Selection(ByRef fromX As Double, ByRef toX As Double) As Boolean
        Dim selected As Boolean
        ' Reports a selection only when an id exists and cSelAGetArea returns 0; fromX and toX
        ' receive its x range through the references.
        If (Not Me._selectionId = 0) Then
            If BChart5.cSelAGetArea(Me._bChart.lChart, Me._selectionId, fromX, 0, toX, 0) = 0 Then
                selected = True
            End If
        Else
            selected = False
        End If

        Return selected
    End Function

    'Delete the temporary selection box if it exists on the chart.
    Friend Sub DeleteSelection()
        Dim ret As Integer
        ' The id is reset to 0 even when deletion fails, after a message box shows the error code.
        If Not Me._selectionId = 0 Then
            ret = BChart5.cSelDelete(Me._bChart.lChart, Me._selectionId)
            If (ret <> 0) Then
                Util.EvalMessageBox("CCWizardBase:DeleteSelection Failed to delete selection. cSelDelete returned BCE=" & ret, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Me._selectionId = 0
        End If
    End Sub

    ''' <summary>
    ''' Turns the current selection into one CutStack entry holding a CurveProperty per displayed
    ''' curve, keyed by original name plus key, then drops the selection and redraws so the cut
    ''' takes effect.
    ''' </summary>
    Private Sub AddCutSelectionToCutStack()
        Dim fromX As Double
        Dim toX As Double
        Dim i As Integer
        Dim curve As SensorgramCurveItem
        Dim originalXOffset As Double
        Dim hash As Hashtable = New Hashtable
        Dim cp As CurveProperty

        ' Nothing happens when no selection exists.
        If Selection(fromX, toX) Then
            'from all sensorgramcurveitems on the chart, add 
            'curve name, key, filenumber, cyclenumber, fromx and tox
            'to a new curveproperty item, then add that curveproperty to the hashtable.
            For i = 0 To Me._displayedCurves.Count() - 1
                curve = Me._displayedCurves.Item(i)
                originalXOffset = CDbl(Me._XOffsetsList.Item(i))
                cp = New CurveProperty
                cp.CurveName = curve.OriginalName
                cp.FileNumber = curve.FileNumber
                cp.CycleNumber = curve.CycleNumber
                ' The selection is in shifted display coordinates; adding the curve's x offset
                ' stores raw times. With offset 120, a selection from 10 to 50 is stored as 130 to
                ' 170, which UpdateChart applies before adjusting.
                cp.FromX = fromX + originalXOffset
                cp.ToX = toX + originalXOffset
                'The original curvname and the cut fromx and tox.
                hash.Add(curve.OriginalName & curve.Key, cp)
            Next
            'add the hashtable (with the curveproperty items) to the cutstack.
            Me._sensorgramInstance.SensorgramSetting.CutStack.Add(hash)
            DeleteSelection()

            'update chart
            UpdateChart()
        End If
    End Sub

    ''' <summary>
    ''' Removes the most recent CutStack entry and redraws, so Undo Cut reverses cuts in last-in
    ''' first-out order. The menu entry is visible only while the stack is non-empty.
    ''' </summary>
    Private Sub RemoveCutSelectionFromCutStack()
        'remove the last added items in the stack.
        Me._sensorgramInstance.SensorgramSetting.CutStack.RemoveAt(Me._sensorgramInstance.SensorgramSetting.CutStack.Count - 1)
        'update chart
        UpdateChart()
    End Sub


    ''' <summary>
    ''' Moves a tracked selection with the mouse, updates the pointer when no button is held, and
    ''' while no button is down sets the tooltip from the data reader for the curve under the mouse.
    ''' </summary>
    Private Sub _bChart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) _
        Handles _bChart.MouseMoveEvent

        Dim crvId As Integer, cState As Integer
        Dim newToolTipText As String
        Dim curveId As Integer
        Dim fileNumber As Integer, cycleNumber As Integer, curveName As String
        Try
            ' A tracked selection follows every move, whichever button is held.
            If Me._trackSelectionId > 0 Then
                BChart5.cSelATrack(Me._bChart.lChart, Me._trackSelectionId, e.x, e.y)
            End If

            ' With no button held, the pointer changes when the mouse is over a selection,
            ' depending on the state value the hit test returns, and returns to the default
            ' pointer elsewhere.
            If e.button = 0 Then
                If BChart5.cPt2Sel(Me._bChart.lChart, e.x, e.y, cState) > 0 Then
                    If (cState = 136) Then
                        Me._bChart.MousePointer = 9
                    Else
                        Me._bChart.MousePointer = 20
                    End If
                Else
                    Me._bChart.MousePointer = 0
                End If
            End If

            If Not _leftMouseButtonDown And Not _rightMouseButtonDown Then
                curveId = BChart5.cPt2Crv(Me._bChart.lChart, e.x, e.y, crvId)
                ' No tooltip is shown away from curves or over the event marker curve; for other
                ' curves the mapped id is parsed to ask the data reader for text.
                If (curveId = 0) Then
                    newToolTipText = ""
                ElseIf curveId = _eventMarkerCurveId Then
                    newToolTipText = ""
                Else
                    curveName = ""
                    ParseCurveId(_chartIdToCurveId.Item(curveId), fileNumber, cycleNumber, curveName)
                    newToolTipText = _sensorgramInstance.TheDataReader.GetTooltipText(fileNumber, cycleNumber, curveName)
                End If

                ' Static locals keep the last position between calls, so SetToolTip runs only when
                ' the mouse has actually moved.
                Static oldMouseCoordinateX As Integer = Integer.MinValue
                Static oldMouseCoordinateY As Integer = Integer.MinValue
                If oldMouseCoordinateX <> e.x Or oldMouseCoordinateY <> e.y Then
                    Me._tooltip.SetToolTip(Me._bChart, newToolTipText)
                    oldMouseCoordinateX = e.x
                    oldMouseCoordinateY = e.y
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    '
    '*** CURSOR ONCE VERSION *******************************
    '
    Private Sub _bChart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) _
                         Handles _bChart.MouseDownEvent
        Dim cId As Integer, cvId As Integer, crvId As Integer
        Dim onCurve As Boolean, selectionPresent As Boolean, cutRemoveSelectionPresentInStack As Boolean
        Dim refLineCurve As SensorgramCurveItem = Nothing
        Dim cState As Integer, fromX As Double, toX As Double
        Dim curveId As String, curveName As String = ""
        Dim fileNumber As Integer, cycleNumber As Integer, curveIsIncluded As Boolean, dataCurve As CurveItem
        Try
            ' Hit-tests curves first: a hit records the chart curve id for the custom menu and
            ' makes that curve active for the reference line. A curve id missing from the map ends
            ' the handler early, skipping all selection handling.
            crvId = BChart5.cPt2Crv(Me._bChart.lChart, e.x, e.y, cvId)
            If crvId > 0 Then
                onCurve = True
                Me._customMenuChartCurveId = crvId

                If _chartIdToCurveId.ContainsKey(crvId) Then
                    curveId = _chartIdToCurveId.Item(crvId)
                Else
                    Return
                End If

                ParseCurveId(curveId, fileNumber, cycleNumber, curveName)
                curveIsIncluded = _dataReader.GetCycle(fileNumber, cycleNumber).IsIncluded()
                dataCurve = _dataReader.GetCurve(fileNumber, cycleNumber, curveName)
                refLineCurve = Nothing
                ' The matching displayed item is found by the same cycle object and original name;
                ' if none matches, the reference line gets Nothing.
                If Not dataCurve Is Nothing Then
                    For Each sensorgramLoopVar As SensorgramCurveItem In _displayedCurves
                        If sensorgramLoopVar.Cycle Is dataCurve.Cycle AndAlso sensorgramLoopVar.OriginalName = dataCurve.Name Then
                            refLineCurve = sensorgramLoopVar
                            Exit For
                        End If
                    Next
                End If

                Me._bChart.ActiveCrv = crvId
                Me._referenceLine.ActiveCurve = refLineCurve
            Else
                onCurve = False
                curveIsIncluded = False
                Me._customMenuChartCurveId = 0
            End If

            ' A left press on a selection other than the committed one is ignored. A press on the
            ' committed selection starts tracking it, with zoom and the built-in popup menu turned
            ' off during the drag.
            If e.button = 1 And Me._trackSelectionId = 0 Then
                cId = BChart5.cPt2Sel(Me._bChart.lChart, e.x, e.y, cState)
                If cId > 0 Then
                    If cId <> Me._selectionId Then
                        Exit Sub
                    Else
                        'Start tracking
                        Me._trackSelectionId = Me._selectionId
                        Me._bChart.AutoZoom = False
                        Me._bChart.AllowPopupMenu = False
                    End If
                End If
            End If

            'Delete an existing selection if present and Left mouse button clicked outside any existing selection.
            If e.button = 1 And Me._selectionId > 0 And Not cState = 136 Then
                BChart5.cSelDelete(Me._bChart.lChart, Me._selectionId)
            End If

            ' A right press hides any committed selection and creates a temporary rectangle at the
            ' press point to be dragged out.
            If e.button = 2 Then
                Me._bChart.AutoZoom = False
                Me._bChart.AllowPopupMenu = False
                'If a selection exists its most probably being tracked or created with right mouse button press.
                'In that cases hide this selection.
                If Me._selectionId > 0 Then
                    cId = BChart5.cSelShow(Me._bChart.lChart, Me._selectionId, 0)
                End If

                'Create a temporary selection on the main chart.
                Me._trackSelectionId = BChart5.cSelACreate(Me._bChart.lChart, e.x, e.y, e.x, e.y, 0, 4, 1, 4)
                'Start tracking.
                cState = 68
            End If

            ' If tracking cannot start, the temporary rectangle is deleted, a different committed
            ' selection is shown again, and zoom and the popup menu are restored.
            If Not Me._trackSelectionId = 0 Then
                'Start tracking.
                cId = BChart5.cSelAStartTrack(Me._bChart.lChart, Me._trackSelectionId, e.x, e.y, cState)
                If cId <> 0 Then
                    cId = BChart5.cSelDelete(Me._bChart.lChart, Me._trackSelectionId)
                    If (cId <> 0) Then
                        Util.EvalMessageBox("Failed to Del Main ch Sel BCE=" & cId, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    If Me._selectionId > 0 AndAlso Me._selectionId <> Me._trackSelectionId Then BChart5.cSelShow(Me._bChart.lChart, Me._selectionId, -1)
                    Me._trackSelectionId = 0
                    Me._bChart.AutoZoom = True
                    Me._bChart.AllowPopupMenu = True
                Else
                    If cState = 136 Then
                        Me._bChart.MousePointer = 9
                    Else
                        Me._bChart.MousePointer = 20
                    End If
                End If
            Else
                Me._trackSelectionId = 0
                Me._bChart.AutoZoom = True
                Me._bChart.AllowPopupMenu = True
            End If

            ' The button flags are cleared again in the mouse-up handler.
            If e.button = 1 Then
                Me._leftMouseButtonDown = True
            End If

            If e.button = 2 Then
                Me._rightMouseButtonDown = True
            End If

            If Selection(fromX, toX) Then
                selectionPresent = True
            Else
                selectionPresent = False
            End If

            If Me._sensorgramInstance.SensorgramSetting.CutStack.Count() > 0 Then
                cutRemoveSelectionPresentInStack = True
            Else
                cutRemoveSelectionPresentInStack = False
            End If

            ' Exclude Cycle shows only on a curve of an included cycle and Include Cycle only on
            ' an excluded one; the separator shows whenever the press hit a curve. Cut needs a
            ' selection, and Undo Cut needs a non-empty CutStack.
            Me._bChart.CustomMenuVisible(MENU_EXCLUDECYCLE_INDEX) = onCurve And curveIsIncluded
            Me._bChart.CustomMenuVisible(MENU_INCLUDECYCLE_INDEX) = onCurve And (Not curveIsIncluded)
            Me._bChart.CustomMenuVisible(MENU_SEPARATOR_INDEX) = (onCurve And curveIsIncluded) Or (onCurve And (Not curveIsIncluded))
            Me._bChart.CustomMenuVisible(MENU_CUT_INDEX) = selectionPresent
            Me._bChart.CustomMenuVisible(MENU_UNDO_CUT_INDEX) = cutRemoveSelectionPresentInStack

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub 'bChartMouseDown

    ''' <summary>
    ''' Runs the chosen custom menu entry with the controls disabled: Caption toggles and redraws,
    ''' Include and Exclude change the cycle state for the curve hit at mouse-down, Cut and Undo Cut
    ''' edit the CutStack.
    ''' </summary>
    Private Sub _bChart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _bChart.CustomMenu
        Dim curveId As String, curveName As String = ""
        Dim fileNumber As Integer, cycleNumber As Integer
        Try
            EnableControls(False)
            Select Case e.nID
                Case MENU_CAPTION_INDEX
                    _sensorgramInstance.SensorgramSetting.ShowCaption = Not _sensorgramInstance.SensorgramSetting.ShowCaption
                    Me._bChart.CustomMenuChecked(MENU_CAPTION_INDEX) = Me._sensorgramInstance.SensorgramSetting.ShowCaption
                    UpdateChart()

                ' The cycle comes from the curve id stored at mouse-down, not from the current
                ' mouse position. The third argument is True for Include and False for Exclude.
                Case MENU_INCLUDECYCLE_INDEX, MENU_EXCLUDECYCLE_INDEX
                    curveId = _chartIdToCurveId.Item(_customMenuChartCurveId)
                    ParseCurveId(curveId, fileNumber, cycleNumber, curveName)
                    _sensorgramInstance.ChangeCycleIncludeState(fileNumber, cycleNumber, e.nID = MENU_INCLUDECYCLE_INDEX)

                Case MENU_CUT_INDEX
                    'add current selection to the cutstack.
                    AddCutSelectionToCutStack()

                Case MENU_UNDO_CUT_INDEX
                    'remove the last added selection and associated curveproperty items from thecutstack.
                    RemoveCutSelectionFromCutStack()

            End Select
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        Finally
            EnableControls(True)
        End Try
    End Sub

    Protected Sub _bChart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _bChart.MouseUpEvent
        Dim cId As Integer
        Try

            If Me._trackSelectionId > 0 Then

                ' A positive result means the drag produced a rectangle. It becomes the committed
                ' selection, and the previous one is deleted when it was a different rectangle.
                cId = BChart5.cSelAEndTrack(Me._bChart.lChart, Me._trackSelectionId, e.x, e.y, 20, 20)

                If cId > 0 Then

                    'Remove any existing selection first.
                    If Me._selectionId <> Me._trackSelectionId Then
                        'Just in case, delete the existing selection.
                        BChart5.cSelDelete(Me._bChart.lChart, Me._selectionId)
                    End If

                    'Save Selection Id.
                    Me._selectionId = cId
                Else
                    ' If the failed drag was the committed selection itself, all selections are
                    ' cleared. Otherwise only the temporary rectangle goes and the old selection
                    ' is shown again.
                    If Me._trackSelectionId = Me._selectionId Then
                        BChart5.cSelDeleteAll(Me._bChart.lChart)
                        Me._selectionId = 0
                    Else
                        'Delete the temporary selection.
                        BChart5.cSelDelete(Me._bChart.lChart, Me._trackSelectionId)
                        'Show the existing selection.
                        BChart5.cSelShow(Me._bChart.lChart, Me._selectionId, -1)
                    End If
                End If

                Me._trackSelectionId = 0
                Me._bChart.AutoZoom = True
                Me._bChart.AllowPopupMenu = True
                Me._bChart.MousePointer = 0
                'Refresh the chart to get rid of any residual selection garbage images.
                Me._bChart.Refresh()
            End If

            ' The button flags are cleared on every release, so tooltips resume on the next move.
            Me._leftMouseButtonDown = False
            Me._rightMouseButtonDown = False

        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub


    '*****************************************************
    '********* END OF BCHART EVENTS **********************
    '*****************************************************
    ' 
    ' =================================================
    ' = Showing the Sensorgram Window (from the Main Window)
    ' =================================================
    Private Sub _sensorgramInstance_OnShow(ByVal mdiParentForm As System.Windows.Forms.Form) Handles _sensorgramInstance.OnShow
        ' The window joins the given MDI parent and takes its icon and caption from the Sensorgram
        ' instance.
        Me.MdiParent = mdiParentForm
        Me.Icon = _sensorgramInstance.Icon
        Me.Text = _sensorgramInstance.Name
        Try
            Sensorgram.ShowHelpTopic(Me, Global.Solrato.X100.Evaluation.Sensorgram.HelpTopic.Sensorgram, "gs_sensorgram", False)
            Me.Show()
            Me.Focus()
            ' An update that arrived while the window was hidden is run now that it is visible.
            If _pendingUpdate Then
                _pendingUpdate = False
                _sensorgramInstance_OnUpdateData()
            End If
        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub 'OnShow

    ''' <summary>
    ''' _dontCloseMdiChild is cleared before Close is called.
    ''' </summary>
    Private Sub _sensorgramInstance_OnCloseWindow() Handles _sensorgramInstance.OnCloseWindow
        Try
            _dontCloseMdiChild = False
            Me.Close()
        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub 'OnCloseWindow

    Private Sub _sensorgramInstance_OnUpdateData() Handles _sensorgramInstance.OnUpdateData
        ' A hidden window only records the update; OnShow performs it later.
        If Not Me.Visible Then
            'We cannot update while window is invisible (e.g. minimized), cause the MDIParent remains toggled.
            _pendingUpdate = True
            Exit Sub
        End If
        Try
            ' Disable the GUI until updating chart is finished (in UpdateChart), cause the
            ' evaluate call can take a long time.
            EnableControls(False)

            ' The curve list is rebuilt only when curves changed, and the cycle list is refreshed
            ' only when cycles changed; the chart is always redrawn.
            If _sensorgramInstance.CurvesHaveBeenChanged() Then
                UpdateCurveSelectionBox()
            End If

            If _sensorgramInstance.CyclesHaveBeenChanged() Then
                _sensorgramInstance.UpdateList()
            End If

            UpdateChart()

        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, exc)
        Finally
            EnableControls(True)
        End Try
    End Sub 'OnUpdateData

    ''' <summary>
    ''' Handles the three previous/next headers: the caller decides which select box moves back,
    ''' moves forward or opens as a drop-down with the current selection. The selection is then
    ''' treated as changed and the chart is redrawn.
    ''' </summary>
    Private Sub ItemPreviousNext_Click(ByVal caller As ItemPreviousNext, ByVal clickType As ItemPreviousNextClickType) _
        Handles _cycleItemPreviousNext.Click, _cycleASPItemPreviousNext.Click, _curveItemPreviousNext.Click
        Dim selectBox As ItemPreviousNextSelectBox = Nothing
        Dim collection As ArrayList = Nothing

        Try
            EnableControls(False)
            If caller Is _curveItemPreviousNext Then
                selectBox = _sensorgramSelectBox
            ElseIf caller Is _cycleASPItemPreviousNext Then
                selectBox = _cycleTypeSelectBox
            ElseIf caller Is _cycleItemPreviousNext Then
                selectBox = _cycleSelectBox
            End If

            Select Case clickType
                Case ItemPreviousNextClickType.PreviousClick
                    selectBox.SetSelection(ItemPreviousNextSelectType.SelectPrevious)

                Case ItemPreviousNextClickType.NextClick
                    selectBox.SetSelection(ItemPreviousNextSelectType.SelectNext)

                ' The drop-down is seeded with the saved curve names or cycles; the cycle-type box
                ' gets an empty list.
                Case ItemPreviousNextClickType.DropDownClick
                    If caller Is _curveItemPreviousNext Then
                        collection = _sensorgramInstance.SensorgramSetting.SelectedCurveNames()
                    ElseIf caller Is _cycleASPItemPreviousNext Then
                        collection = New ArrayList()
                    ElseIf caller Is _cycleItemPreviousNext Then
                        collection = _sensorgramInstance.SensorgramSetting.SelectedCycles()
                    End If
                    selectBox.DoModeless(caller.AlignmentControl, collection, caller.MinWidth)
            End Select

            ' Marks curves as changed after every click, including a drop-down, before redrawing.
            _sensorgramInstance.CurvesHaveBeenChanged = True
            UpdateChart()
        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, exc)
        Finally
            EnableControls(True)
        End Try

    End Sub

    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _sensorgramInstance.Name
        End Get
    End Property

    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _sensorgramInstance.ClassDisplayName
        End Get
    End Property

    ''' <summary>
    ''' Enum ToString gives the member name, so this returns "Sensorgram_Sensorgram".
    ''' </summary>
    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            Return "Sensorgram_" & Global.Solrato.X100.Evaluation.Sensorgram.HelpTopic.Sensorgram.ToString()
        End Get
    End Property

    Public Overrides ReadOnly Property TutorialHelpTopic() As String
        Get
            Return "gs_sensorgram"
        End Get
    End Property

    ''' <summary>
    ''' Fills a report section: a memory metafile of the chart sized by the report's Chart variable,
    ''' the displayed cycle ranges, comma-separated curve names and cycle types, and the blank curve
    ''' text.
    ''' </summary>
    Friend Sub Print(ByVal e As PrepareReportSectionEventArgs)
        Dim DC As ReferenceDC
        Dim metaFileHandle As Integer

        DC = e.GetReferenceDC
        ' The metafile is drawn against the report's reference DC, which is no longer needed
        ' afterwards and is disposed.
        metaFileHandle = BChart5.cChartCreateMemEMF(_bChart.lChart, DC.DC, e.GetVariableProperty("Chart", VariableProperties.MapMode), e.GetVariableProperty("Chart", VariableProperties.Size))
        DC.Dispose()
        ' The True argument makes the Metafile object delete the handle when it is disposed.
        e.Variables.SetVariable("Chart", New System.Drawing.Imaging.Metafile(New IntPtr(metaFileHandle), True))
        e.Variables.SetVariable("DataSelection.Cycles", Me.GetAllDisplayedCycles())

        Dim selectedCurvesCollection As ArrayList
        Dim selectedCurvesString As String = ""
        selectedCurvesCollection = _sensorgramInstance.SensorgramSetting.SelectedCurveNames()
        Dim selectedCurveName As String
        ' Names are joined with ", ", so "Fc1" and "Fc2" give "Fc1, Fc2"; an empty selection gives
        ' an empty string.
        For Each selectedCurveName In selectedCurvesCollection
            If selectedCurvesString = "" Then
                selectedCurvesString = selectedCurveName.ToString()
            Else
                selectedCurvesString = selectedCurvesString & ", " & selectedCurveName.ToString
            End If
        Next
        e.Variables.SetVariable("DataSelection.Curves", selectedCurvesString)

        'Some of these values might not have been set.
        Dim selectedCycleTypes As String = ""
        Dim selectedCycleType As CycleASP
        For Each selectedCycleType In Me._sensorgramInstance.GetSelectedCycleTypes()
            If (selectedCycleTypes = "") Then
                selectedCycleTypes = FirstDeclaredName(selectedCycleType)
            Else
                selectedCycleTypes = selectedCycleTypes & ", " & FirstDeclaredName(selectedCycleType)
            End If
        Next
        e.Variables.SetVariable("DataSelection.CycleASP", selectedCycleTypes)


        ' The blank curve text, such as "Cycle: 5  Curve: Fc1", is written only when both names
        ' are set; otherwise it is empty.
        If _sensorgramInstance.SensorgramSetting.BlankSubCycleName = "" Or _sensorgramInstance.SensorgramSetting.BlankSubCurveName = "" Then
            e.Variables.SetVariable("BlankCurve", "")
        Else
            e.Variables.SetVariable("BlankCurve", "Cycle: " & _sensorgramInstance.SensorgramSetting.BlankSubCycleName & "  Curve: " & _sensorgramInstance.SensorgramSetting.BlankSubCurveName)
        End If

    End Sub

    ''' <summary>
    ''' Collapses the selected cycle numbers into ascending ranges, for example 1, 2, 3 and 5 become
    ''' "1 - 3, 5", and 1 and 3 become "1, 3". File numbers are dropped, so equal cycle numbers from
    ''' different files merge, and an empty selection returns "".
    ''' </summary>
    Private Function GetAllDisplayedCycles() As String
        Dim allDisplayedCycles As String = ""
        Dim cycleNumbers As New ArrayList
        Dim fileAndCycle As String = ""
        Dim cycleNumber As String

        Dim previousNumber As Integer = 0
        Dim currentNumber As Integer = 0
        Dim maxNumber As Integer = 0
        Dim numberString As String = ""
        Dim i As Integer

        For Each fileAndCycle In _sensorgramInstance.SensorgramSetting.SelectedCycles()
            ' Each entry is split on "-" and the second part taken, so every entry must contain a
            ' "-".
            cycleNumber = Split(fileAndCycle, "-")(1)
            cycleNumbers.Add(cycleNumber)
        Next

        ' Find maximum cycle number
        For i = 0 To cycleNumbers.Count() - 1
            ' maxNumber first holds the largest cycle number, which fixes the loop's upper limit.
            ' The loop then reuses it as the end of the current run.
            currentNumber = CInt(cycleNumbers(i))
            If (currentNumber > maxNumber) Then
                maxNumber = currentNumber
            End If
        Next

        'The algorithm makes a string of cycles in an ascending order, but if the nummber is outside a range a new number is added.
        'Checks a range of number between 1 and maxNumber+1
        previousNumber = 0
        ' The loop runs one past the largest cycle so that the last run is always closed by a
        ' missing number.
        For currentNumber = 1 To (maxNumber + 1)
            numberString = ""
            ' A missing number closes the open run only when it directly follows the run's end. It
            ' writes a single number when the run has one element, or "start - end" otherwise.
            If Not cycleNumbers.Contains(CStr(currentNumber)) Then
                If (previousNumber <> 0 And currentNumber = (maxNumber + 1)) Then
                    If (previousNumber = maxNumber) Then
                        numberString = CStr(previousNumber)
                    Else
                        numberString = CStr(previousNumber) & " - " & CStr(maxNumber)
                    End If
                    allDisplayedCycles = allDisplayedCycles & numberString
                End If
            Else
                ' A number that does not extend the current run starts a new one, preceded by ", "
                ' if an earlier run exists; a number that extends it only moves the run's end.
                If (previousNumber = 0 Or Not (currentNumber = (maxNumber + 1))) Then
                    If (previousNumber <> 0) Then
                        allDisplayedCycles = allDisplayedCycles & ", "
                    End If
                    previousNumber = currentNumber
                    maxNumber = currentNumber
                Else
                    maxNumber = currentNumber
                End If
            End If
        Next
        Return allDisplayedCycles

    End Function

End Class 'SensorgramForm
