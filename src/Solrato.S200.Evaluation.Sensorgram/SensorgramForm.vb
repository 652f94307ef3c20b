' Shows the curves of a data reader in a chart window and lets the user choose curves, cycles and
' cycle types through three select boxes, then adjust, cut, colour and annotate what is drawn.
' Every redraw goes through UpdateChart, which copies the box selections into the shared
' SensorgramSetting, clears the chart and rebuilds one SensorgramCurveItem per selected curve with
' stored cuts and adjustments applied. It then draws the curves, event markers, colour legend and
' captions. Chart curve handles are mapped to "file-cycle:name" ids, so tooltips and the popup
' menu can find the cycle behind a curve. Mouse handlers keep one committed area selection and one
' being dragged, and these feed the cut and include/exclude actions.
Imports System.Globalization

Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.Windows.Forms.ReportControl

''' <summary>
''' Listens to its Sensorgram through OnShow, OnUpdateData and OnCloseWindow. RemoveHandlers
''' detaches all three and asks the instance to close its view.
''' </summary>
Friend Class SensorgramForm

#Region "Members"
	Private _pendingUpdate As Boolean ' Set when Sensorgram is updated (OnUpdate) when the view is not visible must be updated when showed.
	Private _sensorgramInstance As Sensorgram
	Private _adjustSensorgramDialog As AdjustSensorgramDialog

       ''' <summary>
       ''' Curve-name box with two columns, name and curve type. Its selection becomes
       ''' SelectedCurveNames on every UpdateChart.
       ''' </summary>
       Private _sensorgramSelectBox As New ItemPreviousNextSelectBox(1, 0)
       ''' <summary>
       ''' Cycle box with one row per cycle. Its selection holds the file-and-cycle strings that
       ''' GetAllDisplayedCycles and WriteSelectionInSpinSelectorBoxes later split at the "-"
       ''' separator.
       ''' </summary>
       Private _cycleSelectBox As New ItemPreviousNextSelectBox(1, 3)
       ''' <summary>
       ''' Cycle-type box whose entries are CycleASP member names, so UpdateSensorgramSettings can
       ''' turn them back into enum values with Enum.Parse.
       ''' </summary>
       Private _cycleTypeSelectBox As New ItemPreviousNextSelectBox(1, 0)

       Private _toolsMenu As New ContextMenu
       ''' <summary>
       ''' The Color By submenu starts empty here; ToolsMenu_Click refills it each time the tools
       ''' menu pops up.
       ''' </summary>
       Private _colorByToolsMenuItem As New MenuItem
       Private _adjustSensorgramToolsMenuItem As New MenuItem
       Private _reportPointToolsMenuItem As New MenuItem
       Private _reportPointOffToolsMenuItem As New MenuItem
       Private _reportPointMarkerToolsMenuItem As New MenuItem
       Private _reportPointMarkerIdToolsMenuItem As New MenuItem
       Private _eventMarkerToolsMenuItem As New MenuItem
       Private _eventMarkerOffToolsMenuItem As New MenuItem
       Private _eventMarkerMarkerToolsMenuItem As New MenuItem
       Private _eventMarkerMarkerIdToolsMenuItem As New MenuItem
       Private _referenceLineMenuItem As New MenuItem
       Private _tooltip As New ToolTip
       ''' <summary>
       ''' Maps a bChart curve handle to the id string made by GenerateCurveId. It is cleared and
       ''' refilled on every UpdateChart and holds only data curves, never the event marker curve or
       ''' the legend-only curves.
       ''' </summary>
       Private _chartIdToCurveId As Dictionary(Of Integer, String)
       ''' <summary>
       ''' Chart handle of the curve under the last mouse down, or 0 when no curve was hit. The
       ''' include/exclude popup action reads it after the menu closes.
       ''' </summary>
       Private _customMenuChartCurveId As Integer

	' Event bind values.
	Protected _selectionId As Integer
	''' <summary>
	''' Handle of the selection currently being dragged. It equals _selectionId while the committed
	''' one is being moved and is 0 when no drag is in progress.
	''' </summary>
	Protected _trackSelectionId As Integer

	''' <summary>
	''' Set on mouse down and cleared on mouse up; while either is set, MouseMove does not touch the
	''' tooltip.
	''' </summary>
	Protected _leftMouseButtonDown As Boolean
	Protected _rightMouseButtonDown As Boolean

	''' <summary>
	''' Stays -1 until UpdateChart creates the event marker curve, so a hit test that returns a real
	''' handle never matches it by accident.
	''' </summary>
	Private _eventMarkerCurveId As Integer = -1
	''' <summary>
	''' Virtual axis created once in the constructor; event marker points are mapped onto it.
	''' </summary>
	Private _eventMarkerVirtualScaleId As Integer

	Private _dataReader As DataReader
	''' <summary>
	''' _displayedCurves, _XOffsetsList and _displayedCurvesOriginalCurveName are parallel lists:
	''' index i of each describes the same drawn curve, and the cut code relies on that pairing.
	''' </summary>
	Private _displayedCurves As List(Of SensorgramCurveItem)
	''' <summary>
	''' One Double per drawn curve, holding the X shift the adjustment applied, or 0 when no
	''' adjustment ran.
	''' </summary>
	Private _XOffsetsList As ArrayList
	Private _displayedCurvesOriginalCurveName As ArrayList
	Private _referenceLine As ReferenceLine
       Friend _sensorgramForm_gb As SensorgramForm
	Private _defaultChartCaption As String = ""

       ''' <summary>
       ''' Column headers of the select boxes; SetSelection, HideColumn and the keyword lookups
       ''' refer to columns by these texts.
       ''' </summary>
       Private Const _NOT_AVAILABLE_ST As String = "NA"
       Private _FILE_NUMBER As String = "File#"
       Private _CYCLE_NUMBER As String = "Cycle#"
       Private _CYCLE_TYPE As String = "Cycle Type"
       Private _SAMPLE_NAME As String = "Sample Name"
       Private _MOLECULAR_WEIGHT As String = "MW"
       Private _CONCENTRATION As String = "Conc."
       Private _INCLUDE_STATE As String = "Included"
       Private _CURVE_NAME As String = "Curve Name"
       Private _CURVE_TYPE As String = "Curve Type"

       Private Const OID_CRV As Integer = 10
       Private Const OID_RPOINT As Integer = 11
       Private Const OID_APOINT As Integer = 12
       Private Const OID_CURSOR As Integer = 13
       Private Const OID_BASELINE As Integer = 14
       Private Const OID_EVENT As Integer = 15

       Private Const _TOOL_MENU_ADJUST_SENSORGRAM As String = "Sensorgram Adjustment..."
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

       ''' <summary>
       ''' Ids of the chart's custom popup entries. They are passed to CustomMenuAdd, come back as
       ''' e.nID in _bChart_CustomMenu, and index CustomMenuVisible in MouseDown.
       ''' </summary>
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

       Private Const _EVENTMARKER_Y_COORDINATE As Double = 0.0
       Private Const _UNDEFINED_KEYWORD As String = "Undefined"
       ''' <summary>
       ''' Separates file number from cycle number in curve ids and cycle selection strings, and is
       ''' also handed to ColorByItem as its file/cycle separator.
       ''' </summary>
       Private Const _FILE_NO_CYCLE_NAME_SEPARATOR As String = "-"
       ''' <summary>
       ''' Separates the cycle number from the curve name in curve ids, so a curve name may itself
       ''' contain "-" without confusing ParseCurveId.
       ''' </summary>
       Private Const _COLON_SEPARATOR As String = ":"
#End Region

#Region "Constructors"
	''' <summary>
	''' Designer constructor. It sets no Sensorgram, data reader or curve lists, so none of the
	''' chart logic below has state to work on.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'Required for Win Form Designer support
		InitializeComponent()

	End Sub

#End Region

	''' <summary>
	''' The order of steps matters. The cycle box is filled first because it registers the cycles
	''' and default selection in the settings. The curve lists are created before the first
	''' UpdateChart, which clears them, and the controls are locked last for published methods.
	''' </summary>
	Public Sub New(ByVal sensorgramInstance As Sensorgram, ByVal reader As DataReader)

		Dim selectedCurvesAsArrayList As New ArrayList

		InitializeComponent()

		Try

			_dataReader = reader

               ' A separate virtual axis with a fixed 0 to 100 scale carries the event markers, so
               ' their vertical placement does not depend on the response axis. The scale is set
               ' only when creation returned a valid, non-negative id.
               _eventMarkerVirtualScaleId = BChart5.cAxisCreateVirtual(_bChart.lChart)
               If _eventMarkerVirtualScaleId >= 0 Then
                   BChart5.cAxisSetScale(_bChart.lChart, _eventMarkerVirtualScaleId, 0.0, 100, 10, 10, 0)
               End If

			_sensorgramInstance = sensorgramInstance

			' Handlers.
			AddHandler _sensorgramInstance.OnCloseWindow, AddressOf _sensorgramInstance_OnCloseWindow
			AddHandler _sensorgramInstance.OnShow, AddressOf _sensorgramInstance_OnShow
			AddHandler _sensorgramInstance.OnUpdateData, AddressOf _sensorgramInstance_OnUpdateData
			AddHandler _bChart.GotFocus, AddressOf _bChart_GotFocus

			' Besides building the rows, this adds every cycle to SensorgramSetting.Cycles. When
			' no saved cycle selection exists, it also writes all cycles as SelectedCycles, which
			' SetCyclesSecection then shows in the box.
			InitializeCycleSelectBox()
               InitializeSensorgramAndCycleTypeSelectBoxes()
               InitializeToolMenuButton()
            InitializeChart()
            SetCyclesSecection()

            ' Set the selection of the curves in the selectbox.
            selectedCurvesAsArrayList = New ArrayList(_sensorgramInstance.SensorgramSetting.SelectedCurveNames.ToArray)
            ' When no curve names were saved, the box falls back to its first entry.
            If selectedCurvesAsArrayList.Count = 0 Then
                   _sensorgramSelectBox.SetSelection(Solrato.X100.Evaluation.Shared.ItemPreviousNextSelectType.SelectFirst)
               Else
                _sensorgramSelectBox.SetSelection(selectedCurvesAsArrayList)
            End If

               ' These lists must exist before UpdateChart, which clears and refills them on every
               ' redraw.
               _displayedCurves = New List(Of SensorgramCurveItem)

			_displayedCurvesOriginalCurveName = New ArrayList
			_XOffsetsList = New ArrayList

               ' The variable list is rebuilt from scratch. "Curve" is always added and "File"
               ' only when several result files are loaded, followed by the keyword variables of
               ' the selected curves; GetColorByItem later resolves keyword names against this
               ' list.
               _sensorgramInstance.SensorgramSetting.Variables.Clear()
               _sensorgramInstance.SensorgramSetting.Variables.AddVariable("Curve", "Curve", KeywordType.SystemVariable)
               If _dataReader.NumberOfResultFiles > 1 Then
                   _sensorgramInstance.SensorgramSetting.Variables.AddVariable("File", "File", KeywordType.SystemVariable)
               End If
               _sensorgramInstance.SensorgramSetting.Variables.PopulateVariablesForSelectedCurves(_sensorgramInstance.SensorgramSetting.SelectedCurveNamesAsListOfString, _sensorgramInstance.TheDataReader)

               ' The reference line draws on _bChart and reports through this form; its panel
               ' stays hidden until UpdateChart sees ShowReferenceLine.
               _referenceLine = New ReferenceLine(Me, _bChart)
               _referenceLinePanel.Visible = False

            UpdateChart()
               ' For a sensorgram made by a published method, all selection and menu controls are
               ' disabled, so the view can only be looked at.
               Dim EnableControl As Boolean = Not _sensorgramInstance.CreatedByPublishedMethod
               Dim CreatedByDefaultMethod As Boolean = _sensorgramInstance.CreatedByDefaultMethod

               _toolMenuButton.Enabled = EnableControl
               _sensorgramSelectBox.Enabled = EnableControl
               _cycleTypeSelectBox.Enabled = EnableControl
               _cycleSelectBox.Enabled = EnableControl
               _curveItemPreviousNext.EnablePreviousNextButtons(EnableControl)
               _cycleASPItemPreviousNext.EnablePreviousNextButtons(EnableControl)
               _cycleItemPreviousNext.EnablePreviousNextButtons(EnableControl)
           Catch theException As Exception
               ' Any failure during setup is shown in a dialog and the constructor returns with
               ' whatever part was already initialised.
               ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, theException)

           End Try

       End Sub

       ''' <summary>
       ''' Fills the curve box with one row per curve name holding the name and its curve type name.
       ''' It then fills the cycle type box and rebuilds the settings' CycleTypes bit mask from the
       ''' types actually offered.
       ''' </summary>
       Friend Sub InitializeSensorgramAndCycleTypeSelectBoxes()
           Dim dataItems As New ArrayList
           Dim dataItem As New ArrayList

           Dim selectedCycleTypes As New ArrayList
           Dim curveName As String
           Dim tmpDic As Dictionary(Of String, Object)

           Dim CYCLE_ASP As String = SensorgramConfigSettings.GetDisplayName("AssayStepPurpose")
           With _sensorgramSelectBox
               .ClearColumns()
               .ClearItems()
               .AllowMultiSelect = True

               .AddColumn(_CURVE_NAME, False)
               .AddColumn(_CURVE_TYPE, False)

               dataItems = New ArrayList
               For Each curveName In _sensorgramInstance.TheDataReader.CurveNames
                   dataItem = New ArrayList
                   dataItem.Add(curveName)
                   Dim aCurveType As CurveType = _sensorgramInstance.TheDataReader.GetCurveTypeFromCurveName(curveName)
                   dataItem.Add(FirstDeclaredName(aCurveType))
                   dataItems.Add(dataItem)
               Next

               .AddItems(dataItems)
               .SortCol(1, False)

           End With

#Region "Initialize dependent on Cycle.CycleASP"
           'Initialize the cycleType selection box
           With _cycleTypeSelectBox
               .ClearColumns()
               .ClearItems()
               .AllowMultiSelect = True

               .AddColumn(CYCLE_ASP, False)
               ' CycleTypes is reset to 0 and OR-ed with each offered type. For example, if the
               ' filter holds only the Sample and Blank names, the box gets two rows and
               ' CycleTypes becomes Sample Or Blank.
               _sensorgramInstance.SensorgramSetting.CycleTypes = 0
               For Each cyclType As CycleASP In _sensorgramInstance.SensorgramSetting.GetCycleTypes
                   'The cycleTypes are filtered by the metod if a default method is chosen.
                   If _sensorgramInstance.SensorgramSetting.FilteredCycleASPs.Count > 0 Then
                       If _sensorgramInstance.SensorgramSetting.FilteredCycleASPs.Contains(FirstDeclaredName(cyclType)) Then
                           _sensorgramInstance.SensorgramSetting.CycleTypes = (_sensorgramInstance.SensorgramSetting.CycleTypes Or cyclType)

                           tmpDic = New System.Collections.Generic.Dictionary(Of String, Object)
                           tmpDic.Add(CYCLE_ASP, FirstDeclaredName(cyclType))

                           _cycleTypeSelectBox.AddItem(tmpDic)
                       End If
                   Else
                       _sensorgramInstance.SensorgramSetting.CycleTypes = (_sensorgramInstance.SensorgramSetting.CycleTypes Or cyclType)

                       tmpDic = New System.Collections.Generic.Dictionary(Of String, Object)
                       tmpDic.Add(CYCLE_ASP, FirstDeclaredName(cyclType))

                       _cycleTypeSelectBox.AddItem(tmpDic)
                   End If
               Next

			' ParseCycleTypes gives the saved cycle type selection; when it is empty, the first
			' row is selected instead.
			selectedCycleTypes = _sensorgramInstance.ParseCycleTypes
			' Set the selection of the cycleTypes in the selectbox.

               _cycleTypeSelectBox.SortCol(1, False)
               If selectedCycleTypes.Count > 0 Then
                   .SetSelection(selectedCycleTypes)
               Else
                   _cycleTypeSelectBox.SetSelection(Solrato.X100.Evaluation.Shared.ItemPreviousNextSelectType.SelectFirst)
               End If

           End With
#End Region

       End Sub

#Region "Initialize Tool Menu"
	''' <summary>
	''' Builds the cycle box columns from fixed headers plus extra sample keywords found on any
	''' curve, then adds one row per cycle. Each row's values follow exactly the column order added
	''' above. It also registers every cycle in the settings and applies either the saved cycle
	''' selection or a default of all cycles.
	''' </summary>
	Private Sub InitializeCycleSelectBox()

           Dim dataItems As New ArrayList
           Dim dataItem As ArrayList
           Dim aCurveItem As CurveItem
           Dim aKeywordItem As KeywordItem
           Dim isNumerical As Boolean
           Dim keywords As New List(Of String)

           Dim vi As New VariableItems
           Dim selectedCyclesArrayList As ArrayList
           Dim keywordTmp As KeywordType
           Dim cyclTypes As New ArrayList
           Dim selectedCurves As New List(Of String)
           Dim selectedCycles As New ArrayList
           Dim fileCycleNumberSortOrder As New Dictionary(Of String, Integer)
           Dim valueIdx As Integer
           Dim cycleASPTypeDisplayText As String

           ' Keyword variables are gathered for every curve name, not just the selected ones, so
           ' the keyword columns cover all cycles whatever the user picked.
           For Each aCurveName As String In _sensorgramInstance.TheDataReader.CurveNames
               selectedCurves.Add(aCurveName)
           Next

           vi.PopulateVariablesForSelectedCurves(selectedCurves, _sensorgramInstance.TheDataReader)

           cycleASPTypeDisplayText = SensorgramConfigSettings.GetDisplayName("AssayStepPurpose")

           With _cycleSelectBox
               .ClearColumns()
               .ClearItems()
               .AllowMultiSelect = True

               ' valueIdx counts column positions from 1 as columns are added, and
               ' fileCycleNumberSortOrder records the position of each numeric or keyword column.
               valueIdx = 1
               .AddColumn(_FILE_NUMBER, True)
               valueIdx += 1
               ' With a single result file, the File# column still exists, so each row keeps the
               ' same layout, but it is hidden.
               If _sensorgramInstance.TheDataReader.NumberOfResultFiles < 2 Then
                   .HideColumn(_FILE_NUMBER)
               End If
               .AddColumn(_INCLUDE_STATE, False)
               valueIdx += 1
               .AddColumn(_CYCLE_NUMBER, True)
               valueIdx += 1
               .AddColumn(cycleASPTypeDisplayText, False)
               valueIdx += 1
               .AddColumn(_SAMPLE_NAME, False)
               valueIdx += 1

               .AddColumn(_CONCENTRATION, True)
               fileCycleNumberSortOrder.Add(_CONCENTRATION, valueIdx)
               valueIdx += 1

               .AddColumn(_MOLECULAR_WEIGHT, True)
               fileCycleNumberSortOrder.Add(_MOLECULAR_WEIGHT, valueIdx)
               valueIdx += 1
           End With

           Dim aKeyword As String
           ' Extra columns come from keywords whose names start with "Sample" and are not hidden,
           ' leaving out sample name, concentration and molecular weight, which already have fixed
           ' columns.
           For Each aKeyword In vi.GetKeyWordTypes.Keys
               keywordTmp = CType(vi.GetKeyWordTypes.Item(aKeyword), KeywordType)

               ' Check for Hide keyword values. These values are always set to False
               ' to hide the column and keyword value.
               If Not SensorgramConfigSettings.HideKeyword(aKeyword) AndAlso (aKeyword.StartsWith("Sample") And Not (keywordTmp = KeywordType.SampleName Or keywordTmp = KeywordType.SampleConcentration Or keywordTmp = KeywordType.SampleConcentration Or keywordTmp = KeywordType.SampleMolecularWeight)) Then
                   cyclTypes.Add(aKeyword)
               End If
           Next

           ' Keyword columns are sorted by name so their order does not depend on dictionary
           ' order. The rows below walk the same sorted list, so their cells line up with the
           ' headers.
           cyclTypes.Sort()
           For Each cyclType As String In cyclTypes
               ' A keyword listed in NumericalKeywordNames gets a numeric column, so it sorts by
               ' value rather than as text.
               If _sensorgramInstance.TheDataReader.NumericalKeywordNames.IndexOf(cyclType) >= 0 Then
                   isNumerical = True
               Else
                   isNumerical = False
               End If

               _cycleSelectBox.AddColumn(vi.RetrieveDisplayName(cyclType), isNumerical)
               fileCycleNumberSortOrder.Add(vi.RetrieveDisplayName(cyclType), valueIdx)
               valueIdx += 1

           Next

           ' One row per cycle. Cells are added in the same order as the columns, and an empty
           ' string stands in for a missing value so later cells do not shift.
           For Each cyclItem As CycleItem In _sensorgramInstance.TheDataReader.Cycles
               dataItem = New ArrayList
               dataItem.Add(cyclItem.FileNumber)
               dataItem.Add(IIf(cyclItem.IsIncluded, "Yes", "No"))
               dataItem.Add(cyclItem.CycleNumber)
               dataItem.Add(T100Mapping.GetASPKeywordValue(cyclItem.CycleASP))

               ' Sample name, concentration and molecular weight are read from one curve of the
               ' cycle, at its first sample injection.
               aCurveItem = cyclItem.Curves.AnyCurve
               aKeywordItem = aCurveItem.GetKeyword(KeywordType.SampleName, aCurveItem.FirstSampleInjectionName)

               If Not aKeywordItem Is Nothing AndAlso aKeywordItem.Value <> "" Then
                   dataItem.Add(aKeywordItem.Value)
               Else
                   dataItem.Add("")
               End If

               aKeywordItem = aCurveItem.GetKeyword(KeywordType.SampleConcentration, aCurveItem.FirstSampleInjectionName)
               If Not aKeywordItem Is Nothing AndAlso aKeywordItem.Value.Trim <> "" Then
                   ' Concentration is parsed with the invariant culture: "2.5E-9" becomes 2.5E-9,
                   ' while text such as "1,5" makes Double.Parse throw, ending the whole method.
                   dataItem.Add(Double.Parse(aKeywordItem.Value, NumberStyles.Float, NumberFormatInfo.InvariantInfo))
                   keywords.Add(_CONCENTRATION)
               Else
                   dataItem.Add("")
               End If
               aKeywordItem = aCurveItem.GetKeyword(KeywordType.SampleMolecularWeight, aCurveItem.FirstSampleInjectionName)

               If Not aKeywordItem Is Nothing AndAlso aKeywordItem.Value.Trim <> "" Then
                   dataItem.Add(Double.Parse(aKeywordItem.Value, NumberStyles.Float, NumberFormatInfo.InvariantInfo))
                   keywords.Add(_MOLECULAR_WEIGHT)
               Else
                   dataItem.Add("")
               End If

               ' Extra keyword cells: numeric keywords are stored as Double when TryParse succeeds
               ' and fall back to their raw text otherwise, while non-numeric ones are always
               ' stored as text.
               For Each aKey As String In cyclTypes
                   aKeywordItem = aCurveItem.KeyWords(aKey)

                   If _sensorgramInstance.TheDataReader.NumericalKeywordNames.IndexOf(aKey) >= 0 Then
                       isNumerical = True
                   Else
                       isNumerical = False
                   End If

                   If Not aKeywordItem Is Nothing AndAlso aKeywordItem.Value.Trim <> "" Then
                       Dim aValue As Double
                       If isNumerical Then
                           If Double.TryParse(aKeywordItem.Value, NumberStyles.Float, NumberFormatInfo.InvariantInfo, aValue) Then
                               dataItem.Add(aValue)
                           Else
                               dataItem.Add(aKeywordItem.Value)
                           End If
                       Else
                           dataItem.Add(aKeywordItem.Value)
                       End If

                       keywords.Add(aKey)
                   Else
                       dataItem.Add("")
                   End If
               Next
               dataItems.Add(dataItem)
               ' Each cycle is added to the settings, and its file-and-cycle string is collected
               ' as the default selection of all cycles.
               _sensorgramInstance.SensorgramSetting.Cycles.Add(cyclItem)
               selectedCycles.Add(_sensorgramInstance.SensorgramSetting.GetFileAndCycleNumber(cyclItem))
           Next

           With _cycleSelectBox
               ' A saved cycle selection is handed to the box before the rows exist; without one,
               ' the collected list of all cycles becomes SelectedCycles, for SetCyclesSecection
               ' to apply.
               selectedCyclesArrayList = _sensorgramInstance.ParseCycles
               If selectedCyclesArrayList.Count > 0 Then
                   .SetSelection(selectedCyclesArrayList)

               Else
                   _sensorgramInstance.SensorgramSetting.SelectedCycles = selectedCycles
               End If
               .AddItems(dataItems)

               .SortCol(1, False)

           End With

	End Sub

	''' <summary>
	''' Copies SelectedCycles from the settings into the cycle box, selecting the first row when the
	''' list is empty.
	''' </summary>
	Private Sub SetCyclesSecection()
		' Set the selection of the curves in the selectbox.

		Dim tmpSelection As New ArrayList(_sensorgramInstance.SensorgramSetting.SelectedCycles.ToArray)
		If tmpSelection.Count = 0 Then
               _cycleSelectBox.SetSelection(Solrato.X100.Evaluation.Shared.ItemPreviousNextSelectType.SelectFirst)
		Else
			_cycleSelectBox.SetSelection(tmpSelection)
		End If

	End Sub

	''' <summary>
	''' Builds the tools dropdown. Report point and event marker submenus behave as three-way radio
	''' groups whose first check comes from the settings, while Color By stays empty until the menu
	''' pops up.
	''' </summary>
	Private Sub InitializeToolMenuButton()
		_colorByToolsMenuItem.Text = _TOOL_MENU_COLOR_BY
		_adjustSensorgramToolsMenuItem.Text = _TOOL_MENU_ADJUST_SENSORGRAM
		AddHandler _adjustSensorgramToolsMenuItem.Click, AddressOf AdjustSensorgramToolsMenuItem_Click

		_reportPointToolsMenuItem.Text = _TOOL_MENU_REPORT_POINT
		_reportPointOffToolsMenuItem.Text = _TOOL_MENU_REPORT_POINT_OFF
		_reportPointMarkerToolsMenuItem.Text = _TOOL_MENU_REPORT_POINT_MARKER
		_reportPointMarkerIdToolsMenuItem.Text = _TOOL_MENU_REPORT_POINT_MARKER_ID

		' When both flags are set, "Id and Marker" wins over "Marker", so exactly one of the three
		' items starts checked.
		If _sensorgramInstance.SensorgramSetting.ShowReportPointMarkersAndId Then
			_reportPointMarkerIdToolsMenuItem.Checked = True
		ElseIf _sensorgramInstance.SensorgramSetting.ShowReportPointMarkers Then
			_reportPointMarkerToolsMenuItem.Checked = True
		Else
			_reportPointOffToolsMenuItem.Checked = True
		End If

		AddHandler _reportPointOffToolsMenuItem.Click, AddressOf ReportPointToolsMenuItem_Click
		AddHandler _reportPointMarkerToolsMenuItem.Click, AddressOf ReportPointToolsMenuItem_Click
		AddHandler _reportPointMarkerIdToolsMenuItem.Click, AddressOf ReportPointToolsMenuItem_Click

		With _reportPointToolsMenuItem
			.MenuItems.Add(_reportPointOffToolsMenuItem)
			.MenuItems.Add(_reportPointMarkerToolsMenuItem)
			.MenuItems.Add(_reportPointMarkerIdToolsMenuItem)
		End With

		'EventMarker
		_eventMarkerToolsMenuItem.Text = _TOOL_MENU_EVENT_MARKER
		_eventMarkerOffToolsMenuItem.Text = _TOOL_MENU_EVENT_MARKER_OFF
		_eventMarkerMarkerToolsMenuItem.Text = _TOOL_MENU_EVENT_MARKER_MARKER
		_eventMarkerMarkerIdToolsMenuItem.Text = _TOOL_MENU_EVENT_MARKER_MARKER_ID

		With _eventMarkerToolsMenuItem
			.MenuItems.Add(_eventMarkerOffToolsMenuItem)
			.MenuItems.Add(_eventMarkerMarkerToolsMenuItem)
			.MenuItems.Add(_eventMarkerMarkerIdToolsMenuItem)
		End With

		If _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId Then
			_eventMarkerMarkerIdToolsMenuItem.Checked = True
		ElseIf _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers Then
			_eventMarkerMarkerToolsMenuItem.Checked = True
		Else
			_eventMarkerOffToolsMenuItem.Checked = True
		End If

		AddHandler _eventMarkerOffToolsMenuItem.Click, AddressOf EventMarkerToolsMenuItem_Click
		AddHandler _eventMarkerMarkerToolsMenuItem.Click, AddressOf EventMarkerToolsMenuItem_Click
		AddHandler _eventMarkerMarkerIdToolsMenuItem.Click, AddressOf EventMarkerToolsMenuItem_Click
		' end Eventmarker

		'referenceline
		_referenceLineMenuItem.Text = _TOOL_MENU_REFERENCE_LINE
		If _sensorgramInstance.SensorgramSetting.ShowReferenceLine Then
			_referenceLineMenuItem.Checked = True

		End If

		AddHandler _referenceLineMenuItem.Click, AddressOf ReferenceLineMenuItem_Click

		'end referenceline

		With _toolsMenu
			.MenuItems.Add(_colorByToolsMenuItem)
			.MenuItems.Add(_adjustSensorgramToolsMenuItem)
			.MenuItems.Add(_reportPointToolsMenuItem)
			.MenuItems.Add(_eventMarkerToolsMenuItem)
			.MenuItems.Add(_referenceLineMenuItem)
		End With

		' The same ContextMenu serves as the button's dropdown and its right-click menu.
		_toolMenuButton.Menu = _toolsMenu
		_toolMenuButton.ContextMenu = _toolsMenu

		' Popup fires before the menu opens, which lets ToolsMenu_Click rebuild Color By from the
		' current curve selection each time.
		AddHandler _toolsMenu.Popup, AddressOf ToolsMenu_Click
	End Sub
#End Region

#Region "Initialization of chart and it`s attributes"
	''' <summary>
	''' Sets auto zoom, dialogs, auto scaling for the X, Y and right axes, and the chart's custom
	''' popup entries. AxisId selects the axis that the following axis property applies to, so each
	''' AxisAutoScale line depends on the AxisId line before it.
	''' </summary>
	Private Sub InitializeChart()

		With _bChart
			.AutoZoom = True
			.DlgScale = 1
			.DlgGridlines = 1
			.DlgLegend = 1

			'  Set X-Y axis auto scale incremental.
			.AxisId = CType(AxisPosition.XAxis, Short)
			.AxisAutoScale = 3
               .AxisId = CType(AxisPosition.YAxis, Short)
			.AxisAutoScale = 3
               .AxisId = CType(AxisPosition.Right, Short)
			.AxisAutoScale = 3

			'  Display plot selection popup menu.
			.AxisId = CType(AxisPosition.XAxis, Short)
			.AllowPopupMenu = True

			'  Build plot selection popup menu.
			.CustomMenuClear()
			' All custom entries are added once here; MouseDown decides on each click which of
			' them are visible.
			.CustomMenuAdd(MENU_CAPTION_TEXT, MENU_CAPTION_INDEX, True)
			.CustomMenuAdd(MENU_EXCLUDECYCLE_TEXT, MENU_EXCLUDECYCLE_INDEX, True)
			.CustomMenuAdd(MENU_INCLUDECYCLE_TEXT, MENU_INCLUDECYCLE_INDEX, True)
			.CustomMenuAdd(MENU_SEPARATOR_TEXT, MENU_SEPARATOR_INDEX, True)
			.CustomMenuAdd(MENU_CUT_TEXT, MENU_CUT_INDEX, True)
			.CustomMenuAdd(MENU_UNDO_CUT_TEXT, MENU_UNDO_CUT_INDEX, True)

               InitiateToolTipDelays()

               ' The curve-id map is created here because UpdateChart clears it before every draw.
               _chartIdToCurveId = New Dictionary(Of Integer, String)

               ' Legend state comes from the settings; UpdateSensorgramSettings writes the chart's
               ' legend state back on every redraw.
               .LegendVisible = _sensorgramInstance.SensorgramSetting.ShowLegend
               .LegendPos = CShort(_sensorgramInstance.SensorgramSetting.LegendPos)

               BChart5Util.BChartRescaleInitialize(_bChart)

		End With

	End Sub

#End Region

	''' <summary>
	''' After the base dispose, the curve items are disposed and the list is set to Nothing, so a
	''' second call skips them.
	''' </summary>
	Public Overloads Sub Dispose()

		MyBase.Dispose()

           ' Dispose of curves.
           If Not _displayedCurves Is Nothing Then
               DisposeDisplayedCurves()
               _displayedCurves = Nothing
           End If

       End Sub

#Region "Accesor functions"

	Public ReadOnly Property ReferenceLine() As ReferenceLine
		Get
			Return _referenceLine
		End Get
	End Property
	Public ReadOnly Property StatusLabel() As Label
		Get
			Return _statusLabel
		End Get
	End Property
	Public ReadOnly Property ReferenceLinePanel() As Panel
		Get
			Return _referenceLinePanel
		End Get

	End Property

#End Region

#Region "ToolTip"
	''' <summary>
	''' Default tooltip timing in milliseconds: visible for 5000, appearing after 1000, and 500
	''' between tooltips.
	''' </summary>
	Public Sub InitiateToolTipDelays()
		InitiateToolTipDelays(5000, 1000, 500)
	End Sub
	' AutoPopDelay = milliseconds
	Public Sub InitiateToolTipDelays(ByVal autoPopDelay As Integer, ByVal initialDelay As Integer, ByVal reshowDelay As Integer)
		With _tooltip
			.AutoPopDelay = autoPopDelay
			.InitialDelay = initialDelay
			.ReshowDelay = reshowDelay
		End With

	End Sub

	Public Sub SetTooltip(ByVal toolTipText As String, ByVal chart As AxBchartLib.AxBchart)

		_tooltip.SetToolTip(chart, toolTipText)

	End Sub

	Public Sub removeTooltip()

		_tooltip.RemoveAll()
	End Sub

#End Region

#Region "GUI Methods"
	''' <summary>
	''' Used around long actions: disabling refreshes the panel at once. Enabling first processes
	''' pending window messages with Application.DoEvents and only then enables the panel and chart.
	''' </summary>
	Private Sub EnableControls(ByVal enableValue As Boolean)

		If enableValue Then
			Application.DoEvents()
		End If
		_itemPreviousNextPanel.Enabled = enableValue
		_bChart.Enabled = enableValue

		' Fixing screen problem.
		If Not enableValue Then
			_itemPreviousNextPanel.Refresh()
		End If

	End Sub

#End Region

	''' <summary>
	''' Refills the curve box rows from the reader's current curve names, keeping the columns, then
	''' restores the saved curve selection.
	''' </summary>
	Friend Sub UpdateCurveSelectionBox()
		Dim dataItems As New ArrayList
		Dim dataItem As New ArrayList

		With _sensorgramSelectBox
			.ClearItems()
			dataItems = New ArrayList
			For Each curveName As String In _sensorgramInstance.TheDataReader.CurveNames
				dataItem = New ArrayList
				dataItem.Add(curveName)
				dataItem.Add(FirstDeclaredName(_sensorgramInstance.TheDataReader.GetCurveTypeFromCurveName(curveName)))

				dataItems.Add(dataItem)
			Next

			.AddItems(dataItems)
			.SortCol(1, True)
		End With

		' If restoring the saved names fails with any exception, the first curve is selected
		' instead, so the box never ends up with nothing chosen.
		Try
			If _sensorgramInstance.SensorgramSetting.SelectedCurveNames.Count > 0 Then
				_sensorgramSelectBox.SetSelection(New ArrayList(_sensorgramInstance.SensorgramSetting.SelectedCurveNames.ToArray))
			Else
                   _sensorgramSelectBox.SetSelection(Solrato.X100.Evaluation.Shared.ItemPreviousNextSelectType.SelectFirst)
               End If
		Catch exp As Exception
               _sensorgramSelectBox.SetSelection(Solrato.X100.Evaluation.Shared.ItemPreviousNextSelectType.SelectFirst)
           End Try

       End Sub

	''' <summary>
	''' Rebuilds the whole chart. It copies the selections into the settings, deletes all chart
	''' curves and points, and builds a curve item for each selected curve with cuts and adjustments
	''' applied. Curves that cannot be adjusted are dropped, and the rest are drawn and labelled.
	''' Declining the adjustment prompt switches all adjustments off and restarts at RetryUpdate.
	''' </summary>
	Friend Sub UpdateChart()
		Dim bChartErr As Integer

RetryUpdate:
           Try
               ' Redrawing is paused while curves are rebuilt; the Finally block switches it back
               ' on, also when an exception or the retry jump leaves the Try.
               _bChart.AutoRedraw = False

               ' Must come first, because everything below reads the selections and options it
               ' copies into SensorgramSetting.
               UpdateSensorgramSettings()

               ' Delete all curves and reset the _bChart.
               bChartErr = BChart5.cCrvDeleteAll(_bChart.lChart)
               If bChartErr < 0 Then
                   Throw New BChartException("cCrvDeleteAll", bChartErr)
               End If
               ' Remove all points an data lables.
               bChartErr = BChart5.cPointRemoveAll(_bChart.lChart)
               If bChartErr < 0 Then
                   Throw New BChartException("cPointRemoveAll", bChartErr)
               End If

               ' The id map and the three parallel lists are cleared together with the chart, so
               ' no old handle or index survives into the new drawing.
               _chartIdToCurveId.Clear()
               ' Removes the information about the displayed sensorgrams.
               DisposeDisplayedCurves()
               _displayedCurves.Clear()
               _displayedCurvesOriginalCurveName.Clear()
               _XOffsetsList.Clear()

               Dim sensorgramCurve As SensorgramCurveItem
               Dim originalName As String
               Dim selectedCurves As SensorgramCurveListItem
               Dim xOffset As Double
               Dim adjusted As Boolean
			Dim mixedAxesMessageHasBeenShown As Boolean
               Dim cutProperty As CurveProperty
               Dim frameXWidth As Integer
               Dim frameYHeight As Integer

			' Builds the curves for the intersection of the selected cycles, curve names and cycle
			' type mask.
			selectedCurves = New SensorgramCurveListItem(_dataReader, _sensorgramInstance.ConvertArrayListToStringArrayList(_sensorgramInstance.SensorgramSetting.SelectedCycles), _sensorgramInstance.ConvertArrayListToStringArrayList(_sensorgramInstance.SensorgramSetting.SelectedCurveNames), _sensorgramInstance.SensorgramSetting.SelectedCycleTypes)
			If _sensorgramInstance.SensorgramSetting.ShowReferenceLine Then
				_referenceLinePanel.Visible = True
				_referenceLine.Active = True
				_referenceLine.Visible = True
			Else
				_referenceLinePanel.Visible = False
				_referenceLine.Active = False
				_referenceLine.Visible = False
			End If

			' The event marker curve is created only when markers are on, and before the curves
			' are drawn, because UpdateEventMarkers adds its points to this curve.
			If _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers Or _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId Then
				' Coordinates for event marker is alway 0,0 (X,Y in cCrvXYAdd)
				' The scale setting cannot be set to 0,0 due to those values represents beeing autoSet.
				_eventMarkerCurveId = BChart5.cCrvCreate(_bChart.lChart, "Event", -1, 0, 5, 0, ColorTranslator.ToWin32(Color.Black))
				If _eventMarkerCurveId < 0 Then
                       Throw New BChartException("cCrvCreate", _eventMarkerCurveId)
				End If

                   bChartErr = BChart5.cCrvMapToAxis(_bChart.lChart, _eventMarkerCurveId, 0, _eventMarkerVirtualScaleId)
                   If bChartErr < 0 Then
                       Throw New BChartException("cCrvMapToAxis", bChartErr)
                   End If

                   bChartErr = BChart5.cCrvSetMarker(_bChart.lChart, _eventMarkerCurveId, 8, 20, ColorTranslator.ToWin32(Color.Black))
				If bChartErr < 0 Then
                       Throw New BChartException("cCrvSetMarker", bChartErr)
				End If
				bChartErr = BChart5.cCrvShowInLegend(_bChart.lChart, _eventMarkerCurveId, 0)
				If bChartErr < 0 Then
                       Throw New BChartException("cCrvShowInLegend", bChartErr)
				End If
			End If
			mixedAxesMessageHasBeenShown = False
			For Each aCurve As CurveItem In selectedCurves
                   sensorgramCurve = New SensorgramCurveItem(aCurve)
                   originalName = sensorgramCurve.Name
				' Each layer of the cut stack is applied in the order it was added. Lookup uses
				' Name & Key while Name still holds the curve's own name, because
				' DrawSensorgramCurves renames it only later.
				If _sensorgramInstance.SensorgramSetting.CutStack.Count > 0 Then
                       For Each cutPropertiesBySensorgram As Hashtable In _sensorgramInstance.SensorgramSetting.CutStack
						If cutPropertiesBySensorgram.Contains(sensorgramCurve.Name & sensorgramCurve.Key) Then
							cutProperty = CType(cutPropertiesBySensorgram.Item(sensorgramCurve.Name & sensorgramCurve.Key), CurveProperty)
							sensorgramCurve.XCut(cutProperty.FromX, cutProperty.ToX)
						End If
					Next
                   End If
                   ' Adjustment runs when any of X, Y or Y2 adjustment or blank subtraction is
                   ' switched on; otherwise the curve is drawn as it is with an X offset of 0.
                   If _sensorgramInstance.SensorgramSetting.YAdjustmentType <> SensorgramAdjustmentType.None Or _sensorgramInstance.SensorgramSetting.Y2AdjustmentType <> SensorgramAdjustmentType.None _
                          Or _sensorgramInstance.SensorgramSetting.XAdjustmentType <> SensorgramAdjustmentType.None Or _sensorgramInstance.SensorgramSetting.BlankSubtractionEnabled Then

                       ' Keeps the unadjusted item, so it can be disposed when the adjustment
                       ' returns Nothing.
                       Dim disposable As SensorgramCurveItem = sensorgramCurve

                       sensorgramCurve = SensorgramShared.AdjustSensorgramCurve(_dataReader, aCurve, sensorgramCurve, _sensorgramInstance.SensorgramSetting)
                       ' From here on, adjusted = True means the curve could not be adjusted and
                       ' will not be shown.
                       If sensorgramCurve Is Nothing Then
                           disposable.Dispose()
                           adjusted = True
                       Else
                           ' A curve that came back but reports IsAdjusted = False is dropped as
                           ' well; for a kept curve, its X offset is saved for cuts and event
                           ' markers.
                           adjusted = Not sensorgramCurve.IsAdjusted
                           xOffset = sensorgramCurve.XOffset
                       End If

                       If adjusted Then
                           ' The prompt appears at most once per update, and not when
                           ' DoNotShowAdjustSensorgramMessage is set.
                           If Not mixedAxesMessageHasBeenShown And Not _sensorgramInstance.DoNotShowAdjustSensorgramMessage And _sensorgramInstance.CurvesHaveBeenChanged Then
                               _bChart.AutoRedraw = True
                               If System.Windows.Forms.DialogResult.No = [Shared].Util.EvalMessageBox("You have selected a reference point for adjustment that is not present in all selected sensorgrams. Do you want to continue with the adjustment?" & vbCrLf & "Sensorgrams that cannot be adjusted will not be shown. ", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                                   ' Declining switches off X, Y, Y2 and blank adjustment and starts
                                   ' the whole update again from the label at the top.
                                   _sensorgramInstance.SensorgramSetting.XAdjustmentType = SensorgramAdjustmentType.None
                                   _sensorgramInstance.SensorgramSetting.YAdjustmentType = SensorgramAdjustmentType.None
                                   _sensorgramInstance.SensorgramSetting.Y2AdjustmentType = SensorgramAdjustmentType.None
                                   _sensorgramInstance.SensorgramSetting.BlankSubtractionEnabled = False
                                   adjusted = False
                                   GoTo RetryUpdate
                               Else
                                   _bChart.AutoRedraw = False
                               End If
                               mixedAxesMessageHasBeenShown = True

                           Else
                               ' A set suppression flag is used up by the first failing curve and
                               ' cleared, so the next update asks again.
                               _sensorgramInstance.DoNotShowAdjustSensorgramMessage = False
                               mixedAxesMessageHasBeenShown = True
                           End If
                       End If
                   Else
                       xOffset = 0

                   End If

                   ' Kept curves go to the same index in all three parallel lists; dropped ones
                   ' are disposed right away.
                   If Not adjusted Then

                       _displayedCurves.Add(sensorgramCurve)
                       _displayedCurvesOriginalCurveName.Add(originalName)
                       _XOffsetsList.Add(xOffset)
                   Else
                       If Not sensorgramCurve Is Nothing Then
                           sensorgramCurve.Dispose()
                       End If
                   End If
               Next

               ' The id map is filled while drawing, so tooltips and clicks resolve only curves of
               ' this draw.
               DrawSensorgramCurves(_displayedCurves, _XOffsetsList, _chartIdToCurveId)

               ' Fixed frame size in pixels handed to the rescale helper.
               frameXWidth = 540
               frameYHeight = 540

               ' If zoom lock is checked then rescale without "smart-scale"
               BChart5Util.BChartRescale(_bChart, _zoomLockCheckBox.Checked, frameXWidth, frameYHeight)

               ' Passes True only when the last curve processed was dropped and the prompt was not
               ' recorded as shown for this update.
               UpdateChartLabels(adjusted And (Not mixedAxesMessageHasBeenShown))

           Catch theException As Exception
               ' Any error ends the rebuild and is shown in a dialog; the chart keeps whatever was
               ' drawn up to that point.
               ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, theException)
		Finally
			_bChart.AutoRedraw = True

           End Try

       End Sub

       ''' <summary>
       ''' Disposes every drawn curve item but leaves the list itself for the caller to clear or
       ''' drop.
       ''' </summary>
       Private Sub DisposeDisplayedCurves()
           For Each c As CurveItemBase In _displayedCurves
               c.Dispose()
           Next
       End Sub

       ''' <summary>
       ''' Draws curves in three passes. The first groups the curves by the Color By value and gives
       ''' each group a colour, then draws each curve with a display name and records its handle.
       ''' The second adds event markers with each curve's X offset. The last adds one empty curve
       ''' per group, so the legend shows the groups rather than the individual curves.
       ''' </summary>
       Private Sub DrawSensorgramCurves(ByVal curves As List(Of SensorgramCurveItem), ByVal xOffsets As ArrayList, ByRef chartIdToCurveId As Dictionary(Of Integer, String))

           Dim colorByItems As New ArrayList
           Dim uniqueColorItems As New ArrayList
           Dim aColorByItem As ColorByItem
           Dim aColor As Color

           Dim lichartcrv As Integer ' Return value for bChart Lib.

           Dim retVal As Integer
           Dim curveName As String

           Dim sensorgramCurve As SensorgramCurveItem

           Dim curveId As String
           Dim firstCurveSet As Boolean = False
           Dim fileEnabled As Boolean

           fileEnabled = (_dataReader.NumberOfResultFiles > 1)

           ' ColorByItem is configured through these settings before any item is created, so its
           ' text form uses the same "-" separator and "Undefined" label.
           ColorByItem.FileCycleSeparator = _FILE_NO_CYCLE_NAME_SEPARATOR ' "0-32:mutant_mouse"
           ColorByItem.UnDefinedName = _UNDEFINED_KEYWORD

           ' ArrayList.Contains decides group membership through ColorByItem's own equality, so
           ' curves with equal Color By values share one entry in uniqueColorItems.
           For Each curve As SensorgramCurveItem In curves
               aColorByItem = GetColorByItem(curve)
               colorByItems.Add(aColorByItem)
               If Not uniqueColorItems.Contains(aColorByItem) Then
                   uniqueColorItems.Add(aColorByItem)
               End If
           Next

           ' Groups are sorted, so the colour order and the legend order follow the sort order of
           ' the values rather than the drawing order.
           uniqueColorItems.Sort()

           For Each aColorByItem In colorByItems
               sensorgramCurve = CType(aColorByItem.Item, SensorgramCurveItem)
               Dim fileNumber As Integer = sensorgramCurve.FileNumber
               Dim cycleNumber As Integer = sensorgramCurve.CycleNumber
               curveId = GenerateCurveId(fileNumber, cycleNumber, sensorgramCurve.Name)

               ' The colour index is the group's sorted position modulo the number of colours.
               ' With 2 colours, groups 0, 1 and 2 get colours 0, 1 and 0.
               sensorgramCurve.Color = _sensorgramInstance.SensorgramSetting.Colors(uniqueColorItems.IndexOf(aColorByItem) Mod _sensorgramInstance.SensorgramSetting.Colors.Length)
               curveName = ""
               ' Display names: with several files, file 2, cycle 15 and curve "Fc 1" become
               ' "File=2_Cycle=15_Fc_1"; with one file, "Cycle=15_Fc_1".
               If fileEnabled Then
                   curveName = "File=" & sensorgramCurve.FileNumber & "_"
               End If
               curveName = curveName & "Cycle=" & sensorgramCurve.CycleNumber & "_" & sensorgramCurve.Name
               sensorgramCurve.Name = curveName.Replace(" ", "_")

               ' Draw
               lichartcrv = sensorgramCurve.DisplayInChart(_bChart, _reportPointMarkerToolsMenuItem.Checked Or _reportPointMarkerIdToolsMenuItem.Checked, _reportPointMarkerIdToolsMenuItem.Checked)

               ' Each data curve is hidden from the legend; the legend entries come from the group
               ' curves created at the end.
               retVal = BChart5.cCrvShowInLegend(_bChart.lChart, lichartcrv, 0)
               If retVal <> 0 Then
                   Throw New BChartException("cCrvShowInLegend", retVal)
               End If

               ' Records handle to id, for example "2-15:Fc 1", built from the original curve name
               ' before the display name replaced spaces.
               chartIdToCurveId.Add(lichartcrv, curveId)

               ' The first drawn curve becomes the chart's active curve and the reference line's
               ' target until a click picks another.
               If Not firstCurveSet Then
                   _bChart.ActiveCrv = sensorgramCurve.SensorgramCurveId
                   _referenceLine.ActiveCurve = sensorgramCurve
                   firstCurveSet = True
               End If

           Next

           ' Uses the index pairing of curves and xOffsets, so markers shift with the same offset
           ' as their curve.
           For index As Integer = 0 To curves.Count - 1
               sensorgramCurve = curves.Item(index)
               Dim xOffset As Double = CType(xOffsets.Item(index), Double)
               UpdateEventMarkers(sensorgramCurve, xOffset)
           Next

           Dim colorByText As String
           ' One data-less curve per group, named by the group text and drawn in the group colour,
           ' gives the legend entry. Export is turned off for it.
           For Each aColorByItem In uniqueColorItems
               aColor = _sensorgramInstance.SensorgramSetting.Colors(uniqueColorItems.IndexOf(aColorByItem) Mod _sensorgramInstance.SensorgramSetting.Colors.Length)

               colorByText = aColorByItem.ToString()
               lichartcrv = BChart5.cCrvCreate(_bChart.lChart, colorByText, -1, 0, 0, 0, Convert.ToInt32(RGB(aColor.R, aColor.G, aColor.B)))
               If lichartcrv < 0 Then
                   Throw New BChartException("cCrvCreate", lichartcrv)
               End If
               retVal = BChart5.cCrvSetAllowExport(_bChart.lChart, lichartcrv, 0)
               If retVal < 0 Then
                   Throw New BChartException("cCrvSetAllowExport", retVal)
               End If
           Next

       End Sub

	''' <summary>
	''' Copies legend state and all three box selections into the settings, rebuilding the cycle
	''' type mask from the selected names. It then refreshes the three navigation captions and marks
	''' the curves as changed.
	''' </summary>
	Private Sub UpdateSensorgramSettings()

           _sensorgramInstance.SensorgramSetting.ShowLegend = _bChart.LegendVisible
           _sensorgramInstance.SensorgramSetting.LegendPos = _bChart.LegendPos

		_sensorgramInstance.SensorgramSetting.SelectedCycles = _cycleSelectBox.GetSelection
		_sensorgramInstance.SensorgramSetting.SelectedCurveNames = _sensorgramSelectBox.GetSelection
		' The mask is rebuilt from zero; for example, a selection of "Sample" and "Blank" yields
		' Sample Or Blank.
		_sensorgramInstance.SensorgramSetting.SelectedCycleTypes = CType(0, CycleASP)

		Dim cycleTyps As ArrayList = _cycleTypeSelectBox.GetSelection()

		Dim cycleType As CycleASP
		For Each s As String In cycleTyps

               ' Box entries are CycleASP names, so they parse back. Any text that names
               ' no member makes [Enum].Parse throw.
               cycleType = CType([Enum].Parse(GetType(CycleASP), s.Trim), CycleASP)
               _sensorgramInstance.SensorgramSetting.SelectedCycleTypes = (_sensorgramInstance.SensorgramSetting.SelectedCycleTypes Or cycleType)
           Next

           WriteSelectionInSpinSelectorBoxes(_sensorgramInstance.SensorgramSetting.SelectedCurveNames, cycleTyps, _sensorgramInstance.SensorgramSetting.SelectedCycles)
           _sensorgramInstance.CurvesHaveBeenChanged = True

       End Sub

	''' <summary>
	''' Chooses the Color By value of one curve. "Curve", "File" and "Cycle number" use the curve's
	''' own fields; any other text names a keyword, read as a number when the keyword is numerical
	''' and as text otherwise.
	''' </summary>
	Private Function GetColorByItem(ByVal curve As SensorgramCurveItem) As ColorByItem
		Dim returnItem As ColorByItem
		If _sensorgramInstance.SensorgramSetting.ColorBy = "Curve" Then
			returnItem = New ColorByItem(curve.Name, curve)
		ElseIf _sensorgramInstance.SensorgramSetting.ColorBy = "File" Then
			returnItem = New ColorByItem(curve.FileNumber, curve)
		ElseIf _sensorgramInstance.SensorgramSetting.ColorBy = "Cycle number" Then
			returnItem = New ColorByItem(curve.CycleNumber, curve)
           Else
               ' The display name from the menu is turned back into the keyword name; the variable
               ' list maps it further unless the name is in KeywordsToRename.
               Dim realName As String = SensorgramConfigSettings.GetRealKeywordName(_sensorgramInstance.SensorgramSetting.ColorBy)
               ' Do NOT convers keywords to real names if the keyword is in the list.
               If Not SensorgramConfigSettings.KeywordsToRename.Contains(realName) Then
                   realName = _sensorgramInstance.SensorgramSetting.Variables.GetRealName(realName)
               End If

			Dim acutalKeyword As KeywordItem
               ' Check if the keyword is numerical and if the keyword value is available. Else skip keyword.
               If _dataReader.NumericalKeywordNames.IndexOf(realName) >= 0 Then
                   acutalKeyword = curve.Keywords(realName)
                   If acutalKeyword Is Nothing OrElse acutalKeyword.Value Is Nothing Then
                       returnItem = New ColorByItem(curve)

                   Else
                       Dim value As Double

                       If Double.TryParse(acutalKeyword.Value, NumberStyles.Float, NumberFormatInfo.InvariantInfo, value) Then
                           returnItem = New ColorByItem(value, curve)
                       Else
                           returnItem = New ColorByItem(curve)
                       End If
                   End If
               Else
                   ' If it is a string, we will use the (inactive) aCurveItem's KeywordItem 
                   acutalKeyword = curve.Keywords(realName)
                   ' If the keyword is empty we will not color by.
                   If acutalKeyword Is Nothing OrElse acutalKeyword.Value Is Nothing OrElse acutalKeyword.Value.Trim.Length = 0 Then
                       returnItem = New ColorByItem(curve)

                   Else
                       returnItem = New ColorByItem(acutalKeyword.Value, curve)
                   End If
               End If

		End If
		Return returnItem

	End Function

	''' <summary>
	''' Writes the selections into the three navigation captions; one selected entry is shown by
	''' name, any other count shows "&lt;Overlay&gt;".
	''' </summary>
	Private Sub WriteSelectionInSpinSelectorBoxes(ByVal theCurveNames As ArrayList, ByVal theCycleTypes As ArrayList, ByVal theCycles As ArrayList)

		Dim cycleTypeName As String = SensorgramConfigSettings.GetDisplayName("AssayStepPurpose")
           Dim cycleSuffix As String
           Dim value As String

           ' A single cycle "2-15" shows as "Cycle: 2-15" with several files and as "Cycle: 15"
           ' with one; a string without "-" is shown whole.
           Select Case theCycles.Count()
			Case 1
                   value = CStr(theCycles.Item(0))
                   cycleSuffix = value.Substring(value.LastIndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR) + 1)

                   ' Only add file number if there are more than 1 file loaded
                   If _sensorgramInstance.TheDataReader.NumberOfResultFiles > 1 Then
                       _cycleItemPreviousNext.Text = "Cycle: " & value
                   Else
                       _cycleItemPreviousNext.Text = "Cycle: " & cycleSuffix
                   End If

			Case Else
                   _cycleItemPreviousNext.Text = "Cycle: <Overlay>"

           End Select

           Select Case theCurveNames.Count()
               Case 1
                   _curveItemPreviousNext.Text = "Curve Name: " & CStr(theCurveNames.Item(0))
               Case Else
                   _curveItemPreviousNext.Text = "Curve Names: <Overlay>"

           End Select

           Select Case theCycleTypes.Count
               Case 1
                   _cycleASPItemPreviousNext.Text = cycleTypeName & ": " & CStr(theCycleTypes.Item(0))
               Case Else
                   _cycleASPItemPreviousNext.Text = cycleTypeName & ": <Overlay>"

           End Select

       End Sub

       ''' <summary>
       ''' Sets the top caption and the axis captions. The main label says "Empty plot",
       ''' "Sensorgram", "Adjusted sensorgram" or "Failed adjust sensorgram", plus a title suffix,
       ''' and the custom caption is appended on a new line when enabled.
       ''' </summary>
       Friend Sub UpdateChartLabels(ByVal failedToAdjustSensorgram As Boolean)
           Dim mainLabel As String = ""
           Dim customCaption As String = ""
           Dim yLabel As String = ""

           If Not _sensorgramInstance.SensorgramSetting.ShowCaption Then
               mainLabel = ""
           ElseIf _displayedCurves.Count = 0 Then
               mainLabel = "Empty plot"
           Else

               If failedToAdjustSensorgram Then
                   mainLabel = "Failed adjust sensorgram"
               ElseIf (_sensorgramInstance.SensorgramSetting.XAdjustmentType = SensorgramAdjustmentType.None And _sensorgramInstance.SensorgramSetting.YAdjustmentType = SensorgramAdjustmentType.None And Not _sensorgramInstance.SensorgramSetting.BlankSubtractionEnabled) Then
                   mainLabel = "Sensorgram"
               Else
                   mainLabel = "Adjusted sensorgram"
               End If

               mainLabel += BuildTitleText()
           End If

           ' _defaultChartCaption keeps the last system caption only while captions are shown; the
           ' caption dialog offers it as the default.
           If _sensorgramInstance.SensorgramSetting.ShowCaption Then _defaultChartCaption = mainLabel

           ' SystemCaption is stored even when hidden; it is empty then, because mainLabel stays
           ' "".
           _sensorgramInstance.SensorgramSetting.SystemCaption = mainLabel

           ' With captions off but a custom caption on, only the custom text is shown; with both
           ' off, the top label is empty.
           If _sensorgramInstance.SensorgramSetting.ShowCaption Then
               If _sensorgramInstance.SensorgramSetting.ShowCustomCaption Then
                   customCaption = mainLabel & Environment.NewLine & _sensorgramInstance.SensorgramSetting.CustomCaption
               Else
                   customCaption = mainLabel
               End If
           Else
               If (_sensorgramInstance.SensorgramSetting.ShowCustomCaption) Then
                   customCaption = _sensorgramInstance.SensorgramSetting.CustomCaption
               Else
                   customCaption = ""
               End If
           End If

           ' LabelId selects which chart label the next LabelText assignment sets, so each pair of
           ' lines must stay together and in this order.
           _bChart.LabelId = CType(labelType.Top, Short)
           _bChart.LabelText = customCaption

           _bChart.LabelId = CType(labelType.XAxisScale, Short)

           _bChart.LabelText = "RU"

           _bChart.LabelId = CType(labelType.YAxisScale, Short)

           ' For example, Y zeroed at injection "inj1" at stop gives "Response (0 = inj1 stop)";
           ' an additional Y2 report point "rp2" appends ", (100 = rp2)".
           If Not failedToAdjustSensorgram Then
               Select Case _sensorgramInstance.SensorgramSetting.YAdjustmentType
                   Case SensorgramAdjustmentType.None
                       yLabel = "Response"
                   Case SensorgramAdjustmentType.ZeroAtReportPoint
                       yLabel = "Response (0 = " & _sensorgramInstance.SensorgramSetting.YReportPointName & ")"
                   Case SensorgramAdjustmentType.ZeroAtInjection
                       yLabel = "Response (0 = " & _sensorgramInstance.SensorgramSetting.YInjectionName & " " & IIf(_sensorgramInstance.SensorgramSetting.YInjectionEvent = InjectionEventType.AtStart, "start", IIf(_sensorgramInstance.SensorgramSetting.YInjectionEvent = InjectionEventType.AtStop, "stop", "dissociation end")).ToString & ")"
               End Select

               Select Case _sensorgramInstance.SensorgramSetting.Y2AdjustmentType
                   Case SensorgramAdjustmentType.ZeroAtReportPoint
                       yLabel = yLabel & ", (100 = " & _sensorgramInstance.SensorgramSetting.Y2ReportPointName & ")"
                   Case SensorgramAdjustmentType.ZeroAtInjection
                       yLabel = yLabel & ",(100 = " & _sensorgramInstance.SensorgramSetting.Y2InjectionName & " " & IIf(_sensorgramInstance.SensorgramSetting.Y2InjectionEvent = InjectionEventType.AtStart, "start", IIf(_sensorgramInstance.SensorgramSetting.Y2InjectionEvent = InjectionEventType.AtStop, "stop", "dissociation end")).ToString & ")"

               End Select
           Else
               yLabel = "Response"
           End If

           _bChart.LabelText = yLabel

           _bChart.LabelId = CType(labelType.XAxisValue, Short)
           _bChart.LabelText = "s"

           ' The time caption follows the X adjustment in the same way; after a failed adjustment,
           ' both captions revert to plain "Response" and "Time".
           _bChart.LabelId = CType(labelType.YAxisValue, Short)
           If Not failedToAdjustSensorgram Then
               Select Case _sensorgramInstance.SensorgramSetting.XAdjustmentType
                   Case SensorgramAdjustmentType.None
                       _bChart.LabelText = "Time"
                   Case SensorgramAdjustmentType.ZeroAtReportPoint
                       _bChart.LabelText = "Time (0 = " & _sensorgramInstance.SensorgramSetting.XReportPointName & ")"
                   Case SensorgramAdjustmentType.ZeroAtInjection
                       _bChart.LabelText = "Time (0 = " & _sensorgramInstance.SensorgramSetting.XInjectionName & " " & IIf(_sensorgramInstance.SensorgramSetting.XInjectionEvent = InjectionEventType.AtStart, "start", IIf(_sensorgramInstance.SensorgramSetting.XInjectionEvent = InjectionEventType.AtStop, "stop", "dissociation end")).ToString & ")"
               End Select
           Else
               _bChart.LabelText = "Time"
           End If

       End Sub

       ''' <summary>
       ''' Returns a title suffix only when all drawn curves come from one file and cycle.
       ''' Sample-like cycles give " - name" plus concentration and unit when present; conditioning
       ''' and solvent correction cycles give fixed texts, and anything else gives "".
       ''' </summary>
       Private Function BuildTitleText() As String
           If _displayedCurves.Count = 0 Then Return ""
           Dim firstCurve As SensorgramCurveItem = _displayedCurves(0)

           For Each aSensorgramCurve As SensorgramCurveItem In _displayedCurves
			If Not (firstCurve.FileNumber = aSensorgramCurve.FileNumber) Or Not (firstCurve.CycleNumber = aSensorgramCurve.CycleNumber) Then
				Return ""
			End If
		Next

		Dim aCycleItem As CycleItem
		Dim aSampleName As String
		Dim sampleConcKeyword As KeywordItem

		aCycleItem = _dataReader.GetCycle(firstCurve.FileNumber, firstCurve.CycleNumber)
		Select Case aCycleItem.CycleASP
			' For example, sample name "BSA" with concentration "10" gives " - BSA  10 " followed
			' by the file's concentration unit. Without a sample name keyword the suffix is "".
			Case CycleASP.Sample, CycleASP.Calibration, CycleASP.PrimeSolvent, CycleASP.Blank
				' Get sample name
				sampleConcKeyword = aCycleItem.Curves.AnyCurve.GetKeyword(KeywordType.SampleName)
				If Not sampleConcKeyword Is Nothing Then
					aSampleName = " - " & Trim(sampleConcKeyword.Value)
				Else
					Return ""
				End If

				' Get sample concentration and unit
				sampleConcKeyword = aCycleItem.Curves.AnyCurve.GetKeyword(KeywordType.SampleConcentration, aCycleItem.Curves.AnyCurve.FirstSampleInjectionName)
				If sampleConcKeyword Is Nothing OrElse sampleConcKeyword.Value.Trim.Length = 0 Then
					Return aSampleName
				Else
					Return (aSampleName & "  " & sampleConcKeyword.Value.Trim & " " & _dataReader.GetConcentrationUnit(aCycleItem.FileNumber, Nothing))
				End If

			Case CycleASP.Conditioning
				Return " - Conditioning"
			Case CycleASP.SolventCorrection
				Return " - Solvent correction"
			Case Else
				Return ""
		End Select

	End Function

	Friend ReadOnly Property CycleSelectBox() As ItemPreviousNextSelectBox
		Get
			Return _cycleSelectBox
		End Get
	End Property

	''' <summary>
	''' Adds one point per visible cycle event of the curve to the event marker curve at y 0 on the
	''' virtual axis. With "Id and Marker", it also adds a labelled point rotated 270 degrees that
	''' carries the formatted event text.
	''' </summary>
	Private Sub UpdateEventMarkers(ByRef curve As SensorgramCurveItem, ByVal xOffset As Double)
		Dim newXPosition As Double
		Dim markerHandle As Integer
		Dim debugPointData As BchartLib.bcPointItem

           Dim aPointStyle As BchartLib.bcPointStyle = New BchartLib.bcPointStyleClass
           aPointStyle.MarkerStyle = BchartLib.psMarkerStyle.psMarkerNone

           If _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers Or _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId Then
               For Each ce As CycleEventItem In curve.CycleEvents
                   ' Events at time 0 or earlier are skipped.
                   If ce.Time > 0 Then
                       ' Markers follow adjusted time: an event at 300 s on a curve shifted by 120
                       ' s is placed at 180 s.
                       newXPosition = ce.Time - xOffset
                       If CycleEventFormatter.IsEventVisible(ce.EventId) Then
                           markerHandle = BChart5.cCrvXYAdd(_bChart.lChart, _eventMarkerCurveId, newXPosition, 0)
                           If markerHandle < 0 Then
                               Throw New BChartException("cCrvXYAdd", markerHandle)
                           End If

                           If _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId Then
                               debugPointData = New BchartLib.bcPointItemClass
                               debugPointData.x = CSng(newXPosition)
                               debugPointData.y = 0
                               debugPointData.LabelOrientation = CType(270, BchartLib.piLabelOrientation)
                               debugPointData.LabelPlacement = BchartLib.piLabelPlacement.piLpLeft
                               debugPointData.LabelVisible = -1

                               With debugPointData
                                   .Data.Style = aPointStyle
                                   .Data.Label = CycleEventFormatter.FormatEvent(ce.EventId, ce.Parameters)
                                   .YAxisId = _eventMarkerVirtualScaleId
                                   markerHandle = BChart5.cPointAdd(_bChart.lChart, debugPointData)
                                   If markerHandle < 0 Then
                                       Throw New BChartException("cPointAdd", markerHandle)
                                   End If
                               End With
                           End If
                       End If

                   End If

               Next
           End If

       End Sub

       ''' <summary>
       ''' Splits an id from GenerateCurveId: "1-32:Fc=1" gives file 1, cycle 32 and name "Fc=1".
       ''' The first "-" and the first ":" are the split points, so file and cycle are the parts
       ''' before the colon.
       ''' </summary>
       Private Sub ParseCurveId(ByVal curveId As String, ByRef fileNumber As Integer, ByRef cycleNumber As Integer, ByRef curveName As String)
           Dim fileSeparator As Integer = curveId.IndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR)
           Dim cycleSeparator As Integer = curveId.IndexOf(_COLON_SEPARATOR)
           fileNumber = Integer.Parse(curveId.Substring(0, fileSeparator))
           cycleNumber = Integer.Parse(curveId.Substring(fileSeparator + 1, cycleSeparator - fileSeparator - 1))
           curveName = curveId.Substring(cycleSeparator + 1)
       End Sub
       ''' <summary>
       ''' Joins file, cycle and name as "file-cycle:name", for example 1, 32 and "Fc=1" give
       ''' "1-32:Fc=1".
       ''' </summary>
       Private Function GenerateCurveId(ByRef fileNumber As Integer, ByRef cycleNumber As Integer, ByVal curveName As String) As String
           Return fileNumber & _FILE_NO_CYCLE_NAME_SEPARATOR & cycleNumber & _COLON_SEPARATOR & curveName
       End Function

#Region "Tool Menu Events."
	''' <summary>
	''' The dialog is created on first use and reused, and it edits SensorgramSetting in place. The
	''' chart is redrawn only when the user confirms with OK.
	''' </summary>
	Private Sub AdjustSensorgramToolsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)

		Try
			EnableControls(False)

			If _adjustSensorgramDialog Is Nothing Then
				_adjustSensorgramDialog = New AdjustSensorgramDialog
			End If

			Select Case _adjustSensorgramDialog.DoModal(Me, _sensorgramInstance.TheDataReader, _sensorgramInstance.SensorgramSetting, SettingsMode.AllSettings)
				Case System.Windows.Forms.DialogResult.OK
					UpdateChart()
				Case Else

			End Select

		Catch exp As Exception
               ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, exp)
           Finally
               EnableControls(True)
           End Try

       End Sub

       ''' <summary>
       ''' Acts as a radio group: it unchecks the checked item and clears its flag, then checks the
       ''' clicked item and sets the flag matching its text. "Off" therefore leaves both report
       ''' point flags false.
       ''' </summary>
       Private Sub ReportPointToolsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
           Dim clickedMenuItem As MenuItem

           Try
               EnableControls(False)

               If _reportPointToolsMenuItem.MenuItems.Count > 0 Then
                   For Each reportMenutTool As MenuItem In _reportPointToolsMenuItem.MenuItems
                       If reportMenutTool.Checked Then
                           reportMenutTool.Checked = False
                           If (reportMenutTool.Text = _TOOL_MENU_REPORT_POINT_MARKER) Then
                               _sensorgramInstance.SensorgramSetting.ShowReportPointMarkers = False

                           ElseIf (reportMenutTool.Text = _TOOL_MENU_REPORT_POINT_MARKER_ID) Then
                               _sensorgramInstance.SensorgramSetting.ShowReportPointMarkersAndId = False

                           End If
                       End If
                   Next
               End If

               ' Set checked menuitem
               clickedMenuItem = CType(sender, MenuItem)
               clickedMenuItem.Checked = True
               If clickedMenuItem.Text = _TOOL_MENU_REPORT_POINT_MARKER Then
                   _sensorgramInstance.SensorgramSetting.ShowReportPointMarkers = True

               ElseIf clickedMenuItem.Text = _TOOL_MENU_REPORT_POINT_MARKER_ID Then
                   _sensorgramInstance.SensorgramSetting.ShowReportPointMarkersAndId = True

               End If

               UpdateChart()

           Catch exp As Exception
               ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, exp)
           Finally
               EnableControls(True)
           End Try

       End Sub

	''' <summary>
	''' Same radio behaviour as report points, but both event marker flags are cleared up front, so
	''' "Off" needs no branch of its own.
	''' </summary>
	Private Sub EventMarkerToolsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim clickedMenuItem As MenuItem

		Try
			EnableControls(False)

               ' Set false on all menu items
			For Each eventMarkerSubMenuTool As MenuItem In _eventMarkerToolsMenuItem.MenuItems
				eventMarkerSubMenuTool.Checked = False
			Next
               _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers = False
               _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId = False

			' Set checked menuitem

			clickedMenuItem = CType(sender, MenuItem)
			clickedMenuItem.Checked = True
			If clickedMenuItem.Text = _TOOL_MENU_EVENT_MARKER_MARKER Then
				_sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkers = True
			ElseIf clickedMenuItem.Text = _TOOL_MENU_EVENT_MARKER_MARKER_ID Then
                   _sensorgramInstance.SensorgramSetting.ShowEventMarkerMarkersAndId = True
			End If

			UpdateChart()

		Catch exp As Exception
               ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, exp)
           Finally
               EnableControls(True)
           End Try

       End Sub

		''' <summary>
		''' Toggles the check and the setting together; UpdateChart then shows or hides the
		''' reference line panel to match.
		''' </summary>
		Private Sub ReferenceLineMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)

           If _referenceLineMenuItem.Checked Then
               _referenceLineMenuItem.Checked = False
               _sensorgramInstance.SensorgramSetting.ShowReferenceLine = False
           Else
               _referenceLineMenuItem.Checked = True
               _sensorgramInstance.SensorgramSetting.ShowReferenceLine = True
           End If
           UpdateChart()

       End Sub

	''' <summary>
	''' Runs on every popup of the tools menu. It rebuilds the Color By submenu from the variables
	''' of the selected curves and keeps the previously checked entry checked. If nothing was
	''' checked, it checks the entry matching the ColorBy setting.
	''' </summary>
	Private Sub ToolsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

           ' The placeholder keeps an empty Text when no entry was checked, which is the case the
           ' check after the loop looks for.
           Dim currentSelectedMenuItem As New MenuItem
           If _colorByToolsMenuItem.MenuItems.Count > 0 Then
               For Each colorByMenutTool As MenuItem In _colorByToolsMenuItem.MenuItems
                   If colorByMenutTool.Checked Then
                       ' The checked item is cloned before the submenu is cleared, so the clone
                       ' can be put back in place of a fresh item with the same text.
                       currentSelectedMenuItem = colorByMenutTool.CloneMenu()
                   End If
               Next
           End If

           _colorByToolsMenuItem.MenuItems.Clear()

           ' Unlike the constructor, this rebuild also adds "Cycle number", which GetColorByItem
           ' handles without a keyword lookup.
           _sensorgramInstance.SensorgramSetting.Variables.Clear()
           _sensorgramInstance.SensorgramSetting.Variables.AddVariable("Curve", "Curve", KeywordType.SystemVariable)
           If _dataReader.NumberOfResultFiles > 1 Then
               _sensorgramInstance.SensorgramSetting.Variables.AddVariable("File", "File", KeywordType.SystemVariable)
           End If
           _sensorgramInstance.SensorgramSetting.Variables.AddVariable("Cycle number", "Cycle number", KeywordType.SystemVariable)

           _sensorgramInstance.SensorgramSetting.Variables.PopulateVariablesForSelectedCurves(_sensorgramInstance.SensorgramSetting.SelectedCurveNamesAsListOfString, _sensorgramInstance.TheDataReader)

           Dim realName As String
           Dim newMenuItem As MenuItem
           Dim menuEnabled As Boolean

           For Each menuCaption As String In _sensorgramInstance.SensorgramSetting.Variables.GetDisplayNames

               If Not SensorgramConfigSettings.HideKeyword(menuCaption) Then
                   realName = SensorgramConfigSettings.GetDisplayName(menuCaption)
                   If realName = currentSelectedMenuItem.Text Then
                       _colorByToolsMenuItem.MenuItems.Add(currentSelectedMenuItem)
                       currentSelectedMenuItem.Checked = True
                       AddHandler currentSelectedMenuItem.Click, AddressOf ColorBy_Click

                   Else
                       newMenuItem = New MenuItem
                       newMenuItem.Text = realName
                       _colorByToolsMenuItem.MenuItems.Add(newMenuItem)
                       AddHandler newMenuItem.Click, AddressOf ColorBy_Click
                   End If
               End If
           Next

           realName = SensorgramConfigSettings.GetDisplayName(_sensorgramInstance.SensorgramSetting.ColorBy)

           ' Nothing was checked before, so the entry whose text matches the display name of the
           ' stored ColorBy value is checked instead.
           If currentSelectedMenuItem.Text = "" Then
               For Each colorByMenutTool As MenuItem In _colorByToolsMenuItem.MenuItems
                   If colorByMenutTool.Text = realName Then
                       colorByMenutTool.Checked = True
                   End If
               Next

           End If

           ' Get the state of the menu
           menuEnabled = Not _sensorgramInstance.CreatedByPublishedMethod
           ' For published methods, the entries are shown but disabled.
           For Each colorMenuItem As MenuItem In _colorByToolsMenuItem.MenuItems
               colorMenuItem.Enabled = menuEnabled
           Next

	End Sub

	''' <summary>
	''' Checks only the clicked Color By entry, stores its text as ColorBy, and forces the legend on
	''' at a fixed position. UpdateChart then saves that legend state into the settings and redraws.
	''' </summary>
	Private Sub ColorBy_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim clickedMenuItem As MenuItem = Nothing

		Try
			EnableControls(False)

               If _colorByToolsMenuItem.MenuItems.Count > 0 Then
                   For Each menutTool As MenuItem In _colorByToolsMenuItem.MenuItems
                       If menutTool.Checked Then
                           menutTool.Checked = False
                       End If
                   Next
               End If

			' Set checked menuitem
			clickedMenuItem = CType(sender, MenuItem)
			clickedMenuItem.Checked = True

               ' The stored text has to match what GetColorByItem compares against: "Curve",
               ' "File", "Cycle number" or a keyword display name.
               _sensorgramInstance.SensorgramSetting.ColorBy = clickedMenuItem.Text

               _bChart.LegendVisible = True
               _bChart.LegendPos = 2

			UpdateChart()

		Catch exp As Exception

               ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, exp)
           Finally
               EnableControls(True)
           End Try

	End Sub

#End Region

#Region "Selection, Cut etc. code."
	''' <summary>
	''' Returns True and fills fromX and toX when a committed selection exists and its area can be
	''' read. Without a selection it returns False, and a failed read reaches the end of the
	''' function, which yields False as well. The Y bounds are read but discarded.
	''' </summary>
	Friend Function Selection(ByRef fromX As Double, ByRef toX As Double) As Boolean
		Dim toY As Double
		Dim fromY As Double

		If Not (_selectionId = 0) Then
               If (BChart5.cSelAGetArea(_bChart.lChart, _selectionId, fromX, fromY, toX, toY) = 0) Then
                   Return True
               End If
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Deletes the committed selection, shows a message box if the chart reports an error, and
	''' resets the id either way.
	''' </summary>
	Friend Sub DeleteSelection()
           Dim bChartErr As Integer

		If Not (_selectionId = 0) Then

               bChartErr = BChart5.cSelDelete(_bChart.lChart, _selectionId)
               If Not bChartErr = 0 Then
                   [Shared].Util.EvalMessageBox("CCWizardBase:DeleteSelection" & " " & "Failed to delete selection. cSelDelete returned BCE=" & bChartErr, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
               End If

               _selectionId = 0
           End If

       End Sub

       ''' <summary>
       ''' Turns the current selection into one cut stack layer covering every drawn curve. The
       ''' selected X range is converted back to each curve's unadjusted time, because UpdateChart
       ''' applies cuts before adjusting.
       ''' </summary>
       Private Sub AddCutSelectionToCutStack()

           Dim fromX As Double
           Dim toX As Double
           Dim tempHashTable As New Hashtable
           Dim index As Integer
           Dim sensorgramCurve As SensorgramCurveItem
           Dim xOffset As Double
           If Selection(fromX, toX) Then
               Dim cutProperty As CurveProperty

               For index = 0 To _displayedCurves.Count - 1
                   sensorgramCurve = _displayedCurves.Item(index)
                   xOffset = CDbl(_XOffsetsList.Item(index))
                   cutProperty = New CurveProperty
                   cutProperty.CurveName = sensorgramCurve.OriginalName
                   cutProperty.FileNumber = sensorgramCurve.FileNumber
                   cutProperty.CycleNumber = sensorgramCurve.CycleNumber

                   ' For example, a selection from 100 to 150 s on a curve shifted by 20 s is
                   ' stored as 120 to 170 s.
                   cutProperty.FromX = fromX + xOffset
                   cutProperty.ToX = toX + xOffset
                   tempHashTable.Add(sensorgramCurve.OriginalName & sensorgramCurve.Key, cutProperty)

               Next

               ' The whole layer is pushed as one entry, so a single undo removes the cut from all
               ' curves it touched.
               _sensorgramInstance.SensorgramSetting.CutStack.Add(tempHashTable)

               ' The selection is deleted before redrawing, because UpdateChart does not remove
               ' selections.
               DeleteSelection()

               UpdateChart()

           End If

       End Sub

       ''' <summary>
       ''' Pops the most recent cut layer. MouseDown shows the undo entry only while the stack has
       ''' entries, since RemoveAt on an empty stack would throw.
       ''' </summary>
       Private Sub RemoveCutSelectionFromCutStack()

           _sensorgramInstance.SensorgramSetting.CutStack.RemoveAt(_sensorgramInstance.SensorgramSetting.CutStack.Count - 1)

           UpdateChart()

       End Sub

#End Region

#Region " Private stuff"

       ''' <summary>
       ''' While a drag is in progress, moves the tracked selection. With no button pressed, it sets
       ''' the cursor from a selection hit test and updates the tooltip with the text of the curve
       ''' under the pointer.
       ''' </summary>
       Private Sub _bChart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _bChart.MouseMoveEvent

           Try
               Dim crvHandle As Integer

               If _trackSelectionId > 0 Then
                   BChart5.cSelATrack(_bChart.lChart, _trackSelectionId, e.x, e.y)
               End If

               ' The BChart5.cPt2Obj() function uses radius of 11 px around the (x,y) point while cPt2Sel() uses only the exact point.
               ' But as radius 11 overlaps handling of user clicks in the selection area slightly then cPt2Sel() is used.
               ' This also results in that the initial clicking (within the selection area but not ON the selection marker) will not 
               ' generate a selection marker Move cursor. This, however, is more intuitive.

               Dim curveId As String
               Dim chartSelectionId As Integer
               Dim tooltipMessage As String
               Dim fileNumber As Integer
               Dim cycleNumber As Integer
               Dim curveName As String
               Dim tooltipQuery As Integer

               If e.button = 0 Then
                   ' The cursor values are bChart cursor codes chosen by which part of a selection
                   ' is under the pointer; 0 restores the normal cursor.
                   If BChart5.cPt2Sel(_bChart.lChart, e.x, e.y, chartSelectionId) > 0 Then
                       If chartSelectionId = 136 Then
                           _bChart.MousePointer = 9

                       Else
                           _bChart.MousePointer = 20
                       End If
                   Else
                       _bChart.MousePointer = 0
                   End If
               End If

               If Not _leftMouseButtonDown And Not _rightMouseButtonDown Then

                   tooltipQuery = BChart5.cPt2Crv(_bChart.lChart, e.x, e.y, crvHandle)

                   If tooltipQuery = 0 Then
                       tooltipMessage = ""
                   ElseIf tooltipQuery = _eventMarkerCurveId Then
                       tooltipMessage = ""
                   Else
                       curveName = ""
                       ' Handles other than 0 and the event curve are looked up in the id map to
                       ' rebuild file, cycle and curve name for the tooltip text.
                       curveId = _chartIdToCurveId.Item(tooltipQuery)
                       ParseCurveId(curveId, fileNumber, cycleNumber, curveName)
                       tooltipMessage = [Shared].Util.GetTooltipText(_dataReader, fileNumber, cycleNumber, curveName)
                   End If

                   ' Static locals keep the last pointer position between calls, so SetToolTip
                   ' runs only when the pointer has actually moved.
                   Static tooltipPositionX As Integer = Integer.MinValue
                   Static tooltipPositionY As Integer = Integer.MinValue

                   If tooltipPositionX <> e.x OrElse tooltipPositionY <> e.y Then
                       _tooltip.SetToolTip(_bChart, tooltipMessage)
                       tooltipPositionX = e.x
                       tooltipPositionY = e.y
                   End If

               End If

           Catch exp As Exception
               ExceptionManager.Instance.ShowDialog(Me, exp)
           End Try

       End Sub

       ''' <summary>
       ''' Records the clicked curve and makes it active for the chart and reference line. It then
       ''' starts or cancels selection tracking: the left button moves the committed selection or
       ''' clears it, the right button starts a new one. Finally it decides which custom menu
       ''' entries the popup will show.
       ''' </summary>
       Private Sub _bChart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _bChart.MouseDownEvent

           Dim crvId As Integer
           Dim itemId As Integer
           Dim validPoint As Boolean
           Dim includeExcludeEnabled As Boolean
           Dim clickedCurve As SensorgramCurveItem = Nothing
           Dim cycleIsIncluded As Boolean

           Dim bchartErr As Integer
           Dim selId As Integer

           Try

               ' Set crv visual to active crv.
               crvId = BChart5.cPt2Crv(_bChart.lChart, e.x, e.y, itemId)
               If crvId > 0 Then
                   validPoint = True
                   _customMenuChartCurveId = crvId

                   Dim curveName As String = ""
                   Dim curveData As CurveItem
                   Dim fileNumber As Integer
                   Dim cycleNumber As Integer
                   Dim curveId As String

                   ' Handles missing from the id map, such as legend curves, end the handler here,
                   ' skipping selection and menu updates.
                   If Not _chartIdToCurveId.ContainsKey(crvId) Then Return

                   curveId = _chartIdToCurveId.Item(crvId)
                   ParseCurveId(curveId, fileNumber, cycleNumber, curveName)

                   cycleIsIncluded = _dataReader.GetCycle(fileNumber, cycleNumber).IsIncluded
                   curveData = _dataReader.GetCurve(fileNumber, cycleNumber, curveName)

                   clickedCurve = Nothing
                   If Not curveData Is Nothing Then
                       For Each aSensorgramCurve As SensorgramCurveItem In _displayedCurves
                           ' The drawn item is matched by cycle object identity and original name.
                           ' When none matches, the reference line gets Nothing as its curve.
                           If aSensorgramCurve.Cycle Is curveData.Cycle AndAlso aSensorgramCurve.OriginalName = curveData.Name Then
                               clickedCurve = aSensorgramCurve
                               Exit For
                           End If
                       Next
                   End If

                   _bChart.ActiveCrv = crvId
                   _referenceLine.ActiveCurve = clickedCurve

               Else
                   validPoint = False
                   cycleIsIncluded = False
                   _customMenuChartCurveId = 0
               End If

               ' A left press on a selection starts tracking it only if it is the committed one; a
               ' hit on any other selection ends the handler.
               If e.button = 1 And _trackSelectionId = 0 Then
                   bchartErr = BChart5.cPt2Sel(_bChart.lChart, e.x, e.y, selId)
                   If bchartErr > 0 Then
                       If Not bchartErr = _selectionId Then
                           Return
                       End If
                       _trackSelectionId = _selectionId
                       _bChart.AutoZoom = False
                       _bChart.AllowPopupMenu = False
                   End If
               End If

               ' Delete selction or start new one.
               If e.button = 1 AndAlso _selectionId <> _trackSelectionId Then
                   ' A left press that is not tracking the committed selection removes it, which
                   ' also clears the tracking id.
                   BChart5.cSelDelete(_bChart.lChart, _selectionId)
                   _selectionId = 0
                   _trackSelectionId = 0
               End If

               ' A right press hides the committed selection rather than deleting it, because
               ' MouseUp re-shows it if the new drag turns out to be a mere click.
               If e.button = 2 Then
                   _bChart.AutoZoom = False
                   _bChart.AllowPopupMenu = False
                   If _selectionId > 0 Then
                       bchartErr = BChart5.cSelShow(_bChart.lChart, _selectionId, 0)	' Hide current independent selection.
                   End If
                   _trackSelectionId = BChart5.cSelACreate(_bChart.lChart, e.x, e.y, e.x, e.y, 0, 4, 1, 4)
                   selId = 68
               End If
               If Not _trackSelectionId = 0 Then

                   ' If tracking cannot start, the tracked selection is deleted, the committed one
                   ' is shown again, and zooming and the popup menu are re-enabled.
                   bchartErr = BChart5.cSelAStartTrack(_bChart.lChart, _trackSelectionId, e.x, e.y, selId)
                   If Not bchartErr = 0 Then
                       bchartErr = BChart5.cSelDelete(_bChart.lChart, _trackSelectionId)
                       If Not bchartErr = 0 Then
                           [Shared].Util.EvalMessageBox("Failed to Del Main ch Sel BCE=" & bchartErr, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                       End If
                       If _selectionId > 0 AndAlso _selectionId <> _trackSelectionId Then BChart5.cSelShow(_bChart.lChart, _selectionId, -1)
                       _trackSelectionId = 0
                       _bChart.AutoZoom = True
                       _bChart.AllowPopupMenu = True
                   Else
                       If selId = 136 Then
                           _bChart.MousePointer = 9
                       Else
                           _bChart.MousePointer = 20
                       End If
                   End If
               Else
                   _trackSelectionId = 0
                   _bChart.AutoZoom = True
                   _bChart.AllowPopupMenu = True
               End If

               ' The button flags stay set until MouseUp and suppress tooltip updates meanwhile.
               If e.button = 1 Then _leftMouseButtonDown = True
               If e.button = 2 Then _rightMouseButtonDown = True

               Dim currentSelectionStartX As Double
               Dim currentSelectionEndY As Double

               If Selection(currentSelectionStartX, currentSelectionEndY) Then
                   includeExcludeEnabled = True
               Else
                   includeExcludeEnabled = False
               End If

               ' Undo cut
               Dim undoCutEnabled As Boolean
               If _sensorgramInstance.SensorgramSetting.CutStack.Count > 0 Then
                   undoCutEnabled = True
               Else
                   undoCutEnabled = False
               End If

               ' Exclude is shown for a hit curve in an included cycle, include for one in an
               ' excluded cycle, and the separator for any hit curve. Cut requires a committed
               ' selection and a method that is not published.
               _bChart.CustomMenuVisible(MENU_EXCLUDECYCLE_INDEX) = validPoint And cycleIsIncluded
               _bChart.CustomMenuVisible(MENU_INCLUDECYCLE_INDEX) = validPoint And Not cycleIsIncluded
               _bChart.CustomMenuVisible(MENU_SEPARATOR_INDEX) = validPoint And cycleIsIncluded Or validPoint And Not cycleIsIncluded
               _bChart.CustomMenuVisible(MENU_CUT_INDEX) = (includeExcludeEnabled AndAlso Not _sensorgramInstance.CreatedByPublishedMethod)
               _bChart.CustomMenuVisible(MENU_UNDO_CUT_INDEX) = undoCutEnabled

           Catch exp As Exception
               ExceptionManager.Instance.ShowDialog(Me, exp)

           End Try

       End Sub

       ''' <summary>
       ''' Runs the chosen custom popup entry: caption dialog, include or exclude of the clicked
       ''' cycle, cut, or undo cut. Controls are disabled meanwhile.
       ''' </summary>
       Private Sub _bChart_CustomMenu(ByVal sender As System.Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _bChart.CustomMenu

           Dim curveIdString As String
           Dim fileNumber As Integer
           Dim cycleNumber As Integer

           Try
               EnableControls(False)

               Select Case e.nID

                   Case MENU_CAPTION_INDEX
                       Dim captionDialog As New CaptionDialog
                       captionDialog.ShowModal(Me, _defaultChartCaption, _
                       _sensorgramInstance.SensorgramSetting.ShowCaption, _
                       _sensorgramInstance.SensorgramSetting.CustomCaption, _
                       _sensorgramInstance.SensorgramSetting.ShowCustomCaption)
                       ' The dialog writes the caption settings back through its ByRef arguments,
                       ' and the redraw applies them.
                       UpdateChart()

                   Case MENU_INCLUDECYCLE_INDEX, MENU_EXCLUDECYCLE_INDEX

                       Dim curveName As String = ""

                       ' Uses the curve handle captured at mouse down, since the popup event
                       ' itself carries no position.
                       curveIdString = _chartIdToCurveId.Item(_customMenuChartCurveId)
                       ParseCurveId(curveIdString, fileNumber, cycleNumber, curveName)

                       ' Passes True for "Include Cycle" and False for "Exclude Cycle"; the cycle
                       ' is identified by file and cycle number only.
                       _sensorgramInstance.ChangeCycleIncludeState(fileNumber, cycleNumber, e.nID = MENU_INCLUDECYCLE_INDEX)

                   Case MENU_CUT_INDEX
                       AddCutSelectionToCutStack()

                   Case MENU_UNDO_CUT_INDEX
                       RemoveCutSelectionFromCutStack()

               End Select

           Catch exp As Exception
               ExceptionManager.Instance.ShowDialog(Me.ParentForm, exp)
           Finally
               EnableControls(True)
           End Try

       End Sub

       ''' <summary>
       ''' Finishes a drag. A resulting selection replaces the committed one. A click too small to
       ''' make a selection either clears all selections, when the committed one was being moved, or
       ''' drops the new one and shows the committed one again.
       ''' </summary>
       Protected Sub _bChart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _bChart.MouseUpEvent
           Dim newSelId As Integer
           If _trackSelectionId > 0 Then
               newSelId = BChart5.cSelAEndTrack(_bChart.lChart, _trackSelectionId, e.x, e.y, 20, 20)
               If newSelId > 0 Then
                   ' When the committed selection itself was moved, it is not deleted, because the
                   ' new id replaces it.
                   If Not (_selectionId = _trackSelectionId) Then
                       BChart5.cSelDelete(_bChart.lChart, _selectionId)
                   End If
                   _selectionId = newSelId
               Else
                   ' Single mouse click on sensorgram screen. Remove cross mark (if present) and deselect selection (if selected).
                   If _trackSelectionId = _selectionId Then
                       BChart5.cSelDeleteAll(_bChart.lChart)
                       _selectionId = 0
                   Else
                       BChart5.cSelDelete(_bChart.lChart, _trackSelectionId)
                       BChart5.cSelShow(_bChart.lChart, _selectionId, -1)
                   End If
               End If

               _trackSelectionId = 0
               _bChart.AutoZoom = True
               _bChart.AllowPopupMenu = True

               _bChart.MousePointer = 0
               _bChart.Refresh()

           End If

           ' The button flags are cleared on every release, even when no drag was tracked.
           _leftMouseButtonDown = False
           _rightMouseButtonDown = False

       End Sub

#End Region

#Region "Sensorgram events listeners"

	''' <summary>
	''' Attaches the form to the MDI parent, takes the instance's icon and name, and shows it. An
	''' update deferred while the form was hidden runs now.
	''' </summary>
	Private Sub _sensorgramInstance_OnShow(ByVal mdiParentForm As Form)

           MdiParent = mdiParentForm
           Icon = _sensorgramInstance.Icon
           Text = _sensorgramInstance.Name
           Show()
           Focus()

           If Not _pendingUpdate Then Exit Sub
           _pendingUpdate = False
           _sensorgramInstance_OnUpdateData()

       End Sub

	Private Sub _sensorgramInstance_OnCloseWindow()
           _dontCloseMdiChild = False
           Close()
	End Sub

	''' <summary>
	''' A hidden form only records that an update is due. A visible one refreshes the curve box when
	''' curves changed, rebuilds the cycle box and its selection, and redraws.
	''' </summary>
	Private Sub _sensorgramInstance_OnUpdateData()

           If Not Visible Then 'Saving for the time when this control is visible
               _pendingUpdate = True
           Else
               Try

				EnableControls(False)

				If _sensorgramInstance.CurvesHaveBeenChanged Then
                       UpdateCurveSelectionBox()
                   End If
                   InitializeCycleSelectBox()
                   SetCyclesSecection()
                   UpdateChart()

               Catch exp As Exception
                   ExceptionManager.Instance.ShowDialog(Me.ParentForm, exp)
               Finally
                   EnableControls(True)
               End Try
           End If

       End Sub

	''' <summary>
	''' Handles the previous, next and dropdown buttons of the three navigators by acting on the
	''' matching select box, then redraws. UpdateChart reads the new selection back from the box.
	''' </summary>
	Private Sub ItemPreviousNext_Click(ByVal caller As ItemPreviousNext, ByVal clickType As ItemPreviousNextClickType) Handles _cycleItemPreviousNext.Click, _curveItemPreviousNext.Click, _cycleASPItemPreviousNext.Click

		Dim itemPreviousNextSelectBox As ItemPreviousNextSelectBox = Nothing
		Dim currentSelection As ArrayList = Nothing

		Try

               EnableControls(False)

               If Object.ReferenceEquals(caller, _curveItemPreviousNext) Then
                   itemPreviousNextSelectBox = _sensorgramSelectBox
               ElseIf Object.ReferenceEquals(caller, _cycleASPItemPreviousNext) Then
                   itemPreviousNextSelectBox = _cycleTypeSelectBox
               ElseIf Object.ReferenceEquals(caller, _cycleItemPreviousNext) Then
                   itemPreviousNextSelectBox = _cycleSelectBox
               End If

               Select Case clickType
                   Case ItemPreviousNextClickType.PreviousClick
                       itemPreviousNextSelectBox.SetSelection(Solrato.X100.Evaluation.Shared.ItemPreviousNextSelectType.SelectPrevious)
                   Case ItemPreviousNextClickType.NextClick
                       itemPreviousNextSelectBox.SetSelection(Solrato.X100.Evaluation.Shared.ItemPreviousNextSelectType.SelectNext)
                   Case ItemPreviousNextClickType.DropDownClick
                       If Object.ReferenceEquals(caller, _curveItemPreviousNext) Then
                           currentSelection = _sensorgramInstance.SensorgramSetting.SelectedCurveNames
                       ElseIf Object.ReferenceEquals(caller, _cycleASPItemPreviousNext) Then
                           ' The cycle type dropdown opens with an empty current selection, unlike
                           ' the curve and cycle dropdowns.
                           currentSelection = New ArrayList
                       ElseIf Object.ReferenceEquals(caller, _cycleItemPreviousNext) Then
						currentSelection = _sensorgramInstance.SensorgramSetting.SelectedCycles
					End If
                       itemPreviousNextSelectBox.DoModeless(caller.AlignmentControl, currentSelection, caller.MinWidth)
			End Select

               'Update selection in sensorgramInstance
               _sensorgramInstance.CurvesHaveBeenChanged = True

               UpdateChart()

           Catch exp As Exception
               ExceptionManager.Instance.ShowDialog(Me.ParentForm, exp)
           Finally
               EnableControls(True)
           End Try
       End Sub
#End Region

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

       Public Overrides ReadOnly Property HelpTopic() As String
           Get
               ' The help topic name is "Sensorgram_" followed by the enum member name.
               Return "Sensorgram_" & Solrato.S200.Evaluation.Sensorgram.HelpTopic.Sensorgram.ToString
           End Get
       End Property

       ''' <summary>
       ''' Axis ids used with the chart's AxisId; Bottom and Left are aliases of XAxis and YAxis.
       ''' </summary>
       Friend Enum AxisPosition As Short
           XAxis = 0
           YAxis = 2

           Bottom = XAxis
           Top = 1
           Left = YAxis
           Right = 3

       End Enum

       Friend Enum AxisScaleType As Short
           Manual = 0
           Adjust = 1
           Incremental = 2
           User = 3

       End Enum

       ''' <summary>
       ''' Fills report variables: the chart as a metafile sized to the report's "Chart" slot, the
       ''' displayed cycle ranges, the comma-joined curve names and cycle types, and a description
       ''' of the blank subtraction source.
       ''' </summary>
       Friend Sub Print(ByVal e As PrepareReportSectionEventArgs)
           With e
               Dim dc As ReferenceDC
               dc = e.GetReferenceDC()
               Dim chartEMF As Integer
               ' The device context is needed only to create the EMF and is disposed right after.
               chartEMF = BChart5.cChartCreateMemEMF(_bChart.lChart, dc.DC, .GetVariableProperty("Chart", VariableProperties.Width), .GetVariableProperty("Chart", VariableProperties.Height))
               dc.Dispose()
               ' Passing True lets the Metafile take ownership of the EMF handle and delete it
               ' when it is disposed.
               .Variables.SetVariable("Chart", New System.Drawing.Imaging.Metafile(New IntPtr(chartEMF), True))

               .Variables.SetVariable("DataSelection.Cycles", GetAllDisplayedCycles())

               Dim selectedCurveNames As ArrayList = _sensorgramInstance.SensorgramSetting.SelectedCurveNames
               Dim curves As String = ""
               For Each curveName As String In selectedCurveNames
                   If curves = "" Then
                       curves = curveName
                   Else
                       curves = curves & ", " & curveName
                   End If
               Next
               .Variables.SetVariable("DataSelection.Curves", curves)

               Dim selectedCycleTypes As String = ""
               For Each cyclType As CycleASP In _sensorgramInstance.GetSelectedCycleTypes
                   If selectedCycleTypes = "" Then
                       selectedCycleTypes = FirstDeclaredName(cyclType)
                   Else
                       selectedCycleTypes = selectedCycleTypes & ", " & FirstDeclaredName(cyclType)
                   End If
               Next
               .Variables.SetVariable("DataSelection.CycleASP", selectedCycleTypes)

               ' A subtraction curve is described only when both its cycle and curve names are
               ' set; otherwise the variable is empty, and the blank sample case follows the same
               ' rule.
               If _sensorgramInstance.SensorgramSetting.BlankSubtractionType = BlankSubtractionType.UseSubtractionCurve Then
                   If _sensorgramInstance.SensorgramSetting.BlankSubCycleName = "" Or _sensorgramInstance.SensorgramSetting.BlankSubCurveName = "" Then
                       .Variables.SetVariable("BlankCurve", "")
                   Else
                       .Variables.SetVariable("BlankCurve", "Cycle: " & _sensorgramInstance.SensorgramSetting.BlankSubCycleName & ",  Curve: " & _sensorgramInstance.SensorgramSetting.BlankSubCurveName)
                   End If
               Else
                   If _sensorgramInstance.SensorgramSetting.BlankSample = "" Then
                       .Variables.SetVariable("BlankCurve", "")
                   Else
                       .Variables.SetVariable("BlankCurve", "Blank sample name: " & _sensorgramInstance.SensorgramSetting.BlankSample & ", Subtraction settings: " & _sensorgramInstance.SensorgramSetting.BlankSubtractionMode.ToString)
                   End If
               End If

           End With
       End Sub

	''' <summary>
	''' Builds a compact cycle list such as "1 - 3, 5" from SelectedCycles, using only the cycle
	''' number after the "-", so the file number is not part of the result. Consecutive numbers are
	''' merged into ranges.
	''' </summary>
	Private Function GetAllDisplayedCycles() As String
		Dim allDisplayedCycles As String

           Dim displayedCycleList As New ArrayList

		Dim EndAllDisplayedCycles As Integer

		Dim cycleStr As String
		Dim endCycleStr As String
		Dim startCycle As Integer
		Dim Cyclei As Integer

		allDisplayedCycles = ""

		EndAllDisplayedCycles = 0

		For Each sCycle As String In _sensorgramInstance.SensorgramSetting.SelectedCycles
			cycleStr = (Split(sCycle, _FILE_NO_CYCLE_NAME_SEPARATOR)(1))
			displayedCycleList.Add(cycleStr)
		Next
		For i As Integer = 0 To displayedCycleList.Count - 1
			Cyclei = CInt(displayedCycleList(i))
			If Cyclei > EndAllDisplayedCycles Then
				EndAllDisplayedCycles = Cyclei
			End If
		Next

		startCycle = 0
		' The loop bound is fixed at entry to the highest cycle plus 1, although
		' EndAllDisplayedCycles is reused below as the end of the current range. For {1, 2, 3, 5}
		' the loop runs from 1 to 6.
		For i As Integer = 1 To EndAllDisplayedCycles + 1
			Cyclei = i
			endCycleStr = ""
			If Not displayedCycleList.Contains(CStr(i)) Then
				' A missing number directly after a range closes it: in the {1, 2, 3, 5} example,
				' i = 4 appends "1 - 3" and i = 6 appends "5".
				If (startCycle <> 0) And Cyclei = EndAllDisplayedCycles + 1 Then
					If startCycle = EndAllDisplayedCycles Then
						endCycleStr = CStr(startCycle)
					Else
						endCycleStr = CStr(startCycle) & " - " & CStr(EndAllDisplayedCycles)
					End If

                       allDisplayedCycles = allDisplayedCycles & endCycleStr
                   End If
               Else
                   ' A selected number that does not extend the current range starts a new one,
                   ' with a ", " before it when an earlier range exists.
                   If (startCycle = 0) Or Not (Cyclei = EndAllDisplayedCycles + 1) Then
                       If startCycle <> 0 Then
                           allDisplayedCycles = allDisplayedCycles & ", "
                       End If

                       startCycle = Cyclei
                       EndAllDisplayedCycles = Cyclei
                   Else
                       EndAllDisplayedCycles = Cyclei
                   End If
               End If
           Next
           GetAllDisplayedCycles = allDisplayedCycles
       End Function

	''' <summary>
	''' Detaches the three Sensorgram event handlers before asking the instance to close its view,
	''' so the view's closing does not call back into this form.
	''' </summary>
	Protected Overrides Sub RemoveHandlers()
		RemoveHandler _sensorgramInstance.OnShow, AddressOf _sensorgramInstance_OnShow
           RemoveHandler _sensorgramInstance.OnUpdateData, AddressOf _sensorgramInstance_OnUpdateData
           RemoveHandler _sensorgramInstance.OnCloseWindow, AddressOf _sensorgramInstance_OnCloseWindow
           _sensorgramInstance.CloseView()
       End Sub

   End Class
