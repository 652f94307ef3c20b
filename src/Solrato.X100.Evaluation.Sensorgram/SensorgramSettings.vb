' Holds the display and selection settings of one sensorgram: chosen curves, cycles and cycle ASP
' flags, marker, caption and legend switches, blank subtraction, per-axis zero adjustments and cut
' ranges. SaveSettings writes them as a SensorgramSection child of a given XML section, and
' LoadSettings reads that section back. In template mode the section stores curve type and index
' pairs and leaves out cycle types, selected cycles and cuts. After loading, VerifySettings
' resolves the pairs and saved names against a DataReader, rewrites the selected curve names and
' returns True with an error text when the sensorgram cannot be shown. The cycle type list and
' flag set are rebuilt from the constructor's reader each time GetCycleTypes or CycleTypes is
' read, and SaveSettingsPreview renders a readable summary.
Option Strict On
Imports System.Drawing
Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement.DataListHelper

Imports Solrato.XmlManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared

''' <summary>
''' Each instance keeps the reader passed to its constructor for cycle type lookups, while
''' SaveSettings, SaveSettingsPreview and VerifySettings use the reader passed to them as an
''' argument.
''' </summary>
Friend Class SensorgramSettings

#Region " Members"

#Region " Fields"
  ''' <summary>
  ''' Only the cycle type getters use this reader, so it must still describe the opened file
  ''' whenever they are read.
  ''' </summary>
  Private _reader As DataReader
#End Region

#Region "Properties"

  ''' <summary>
  ''' Each read rescans every cycle of the stored reader, so the list holds one entry per distinct
  ''' cycle ASP currently in the file, in first-seen order; VerifySettings walks it to check the
  ''' filter.
  ''' </summary>
  Friend ReadOnly Property GetCycleTypes() As ArrayList
    Get
      GetCycleTypesFromOpenedFile(_reader)
      Return _cycleTypesArraylist
    End Get
  End Property

  ''' <summary>
  ''' The getter rescans the reader before returning, so a value assigned through the setter lasts
  ''' only until the next read; LoadSettings relies on this getter when no selected cycle types were
  ''' saved.
  ''' </summary>
  Friend Property CycleTypes() As CycleASP
    Get
      GetCycleTypesFromOpenedFile(_reader)
      Return _cycleTypes
    End Get
    Set(ByVal Value As CycleASP)
      _cycleTypes = Value
    End Set
  End Property

  ''' <summary>
  ''' Flag set of chosen cycle ASPs; SaveSettingsPreview tests each flag with a bitwise And and
  ''' VerifySettings adds the whole set to its cycle query.
  ''' </summary>
  Friend Property SelectedCycleTypes() As CycleASP
    Get
      Return _selectedCycleTypes
    End Get
    Set(ByVal Value As CycleASP)
      _selectedCycleTypes = Value
    End Set
  End Property

  ''' <summary>
  ''' LoadSettings leaves this at the last curve type read from a template, and VerifySettings uses
  ''' it to pick replacement curves when the selected ones match nothing.
  ''' </summary>
  Friend Property SelectedCurveType() As CurveType
    Get
      Return _selectedCurveType
    End Get
    Set(ByVal Value As CurveType)
      _selectedCurveType = Value
    End Set
  End Property

  ''' <summary>
  ''' Saved and loaded as a plain integer; this class attaches no range to it.
  ''' </summary>
  Friend Property LegendPos() As Integer
    Get
      Return _legendPos
    End Get
    Set(ByVal Value As Integer)
      _legendPos = Value
    End Set
  End Property

  Friend Property ShowLegend() As Boolean
    Get
      Return _showLegend
    End Get
    Set(ByVal Value As Boolean)
      _showLegend = Value
    End Set
  End Property

  ''' <summary>
  ''' Defaults to the twenty-color palette in _colors; the setter replaces the whole array.
  ''' </summary>
  Friend Property Colors() As Color()
    Get
      Return _colors
    End Get
    Set(ByVal Value As Color())
      _colors = Value
    End Set
  End Property


  ''' <summary>
  ''' VerifySettings accepts an empty value, the literal "Curve", or a name found in Variables after
  ''' it is populated for the selected curves; any other value fails verification.
  ''' </summary>
  Friend Property ColorBy() As String
    Get
      Return _colorBy
    End Get
    Set(ByVal Value As String)
      _colorBy = Value
    End Set
  End Property

  ''' <summary>
  ''' Filled by VerifySettings from the selected curves; before that it is the empty instance
  ''' created with the field.
  ''' </summary>
  Friend Property Variables() As VariableItems
    Get
      Return _variables
    End Get
    Set(ByVal value As VariableItems)
      _variables = value
    End Set
  End Property

  Friend Property ShowReportPointMarkers() As Boolean
    Get
      Return _showReportPointMarkers
    End Get
    Set(ByVal Value As Boolean)
      _showReportPointMarkers = Value
    End Set
  End Property

  Friend Property ShowReportPointMarkersAndId() As Boolean
    Get
      Return _showReportPointMarkersAndId
    End Get
    Set(ByVal Value As Boolean)
      _showReportPointMarkersAndId = Value
    End Set
  End Property

  ''' <summary>
  ''' Both event marker switches are stored as separate XML nodes; LoadSettings also copes with a
  ''' file that holds only the single ShowEventMarkers node.
  ''' </summary>
  Friend Property ShowEventMarkerMarkers() As Boolean
    Get
      Return _showEventMarkerMarkers
    End Get
    Set(ByVal Value As Boolean)
      _showEventMarkerMarkers = Value
    End Set
  End Property

  Friend Property ShowEventMarkerMarkersAndId() As Boolean
    Get
      Return _showEventMarkerMarkersAndId
    End Get
    Set(ByVal Value As Boolean)
      _showEventMarkerMarkersAndId = Value
    End Set
  End Property

  ''' <summary>
  ''' Defaults to True from the field initializer and is overwritten on load only when the
  ''' ShowCaption node exists.
  ''' </summary>
  Friend Property ShowCaption() As Boolean
    Get
      Return _showCaption
    End Get
    Set(ByVal Value As Boolean)
      _showCaption = Value
    End Set
  End Property

  ''' <summary>
  ''' Not written by SaveSettings or read by LoadSettings, so it keeps its default of False unless
  ''' set in code.
  ''' </summary>
  Friend Property ShowReferenceLine() As Boolean
    Get
      Return _showReferenceLine
    End Get
    Set(ByVal Value As Boolean)
      _showReferenceLine = Value
    End Set
  End Property

  ''' <summary>
  ''' List of Hashtables, one per cut step, each mapping a curve key to a CurveProperty with file
  ''' number, cycle number, curve name and X range; SaveSettings casts every item back, so any other
  ''' item type raises an InvalidCastException.
  ''' </summary>
  Friend Property CutStack() As ArrayList
    Get
      Return _cutStack
    End Get
    Set(ByVal Value As ArrayList)
      _cutStack = Value
    End Set
  End Property

  ''' <summary>
  ''' LoadSettings only ever switches this on, deriving it from the saved blank cycle and curve
  ''' names; SaveSettings stores the names but not the flag.
  ''' </summary>
  Friend Property BlankSubtractionEnabled() As Boolean
    Get
      Return _blankSubtractionEnabled
    End Get
    Set(ByVal Value As Boolean)
      _blankSubtractionEnabled = Value
    End Set
  End Property

  Friend Property Cycles() As ArrayList
    Get
      Return _cycles
    End Get
    Set(ByVal Value As ArrayList)
      _cycles = Value
    End Set
  End Property

  ''' <summary>
  ''' The X, Y and Y2 report point names apply when the matching adjustment type is
  ''' ZeroAtReportPoint; the injection names and events apply for ZeroAtInjection.
  ''' </summary>
  Friend Property XReportPointName() As String
    Get
      Return _xReportPointName
    End Get
    Set(ByVal Value As String)
      _xReportPointName = Value
    End Set
  End Property

  Friend Property YReportPointName() As String
    Get
      Return _yReportPointName
    End Get
    Set(ByVal Value As String)
      _yReportPointName = Value
    End Set
  End Property

  Friend Property Y2ReportPointName() As String
    Get
      Return _y2ReportPointName
    End Get
    Set(ByVal Value As String)
      _y2ReportPointName = Value
    End Set
  End Property

  Friend Property XInjectionEvent() As InjectionEventType
    Get
      Return _xInjectionEvent
    End Get
    Set(ByVal Value As InjectionEventType)
      _xInjectionEvent = Value
    End Set
  End Property

  Friend Property YInjectionEvent() As InjectionEventType
    Get
      Return _yInjectionEvent
    End Get
    Set(ByVal Value As InjectionEventType)
      _yInjectionEvent = Value
    End Set
  End Property

  Friend Property Y2InjectionEvent() As InjectionEventType
    Get
      Return _y2InjectionEvent
    End Get
    Set(ByVal Value As InjectionEventType)
      _y2InjectionEvent = Value
    End Set
  End Property

  Friend Property XInjectionName() As String
    Get
      Return _xInjectionName
    End Get
    Set(ByVal Value As String)
      _xInjectionName = Value
    End Set
  End Property

  Friend Property YInjectionName() As String
    Get
      Return _yInjectionName
    End Get
    Set(ByVal Value As String)
      _yInjectionName = Value
    End Set
  End Property

  Friend Property Y2InjectionName() As String
    Get
      Return _y2InjectionName
    End Get
    Set(ByVal Value As String)
      _y2InjectionName = Value
    End Set
  End Property

  Friend Property XAdjustmentType() As SensorgramAdjustmentType
    Get
      Return _xAdjustmentType
    End Get
    Set(ByVal Value As SensorgramAdjustmentType)
      _xAdjustmentType = Value
    End Set
  End Property

  Friend Property YAdjustmentType() As SensorgramAdjustmentType
    Get
      Return _yAdjustmentType
    End Get
    Set(ByVal Value As SensorgramAdjustmentType)
      _yAdjustmentType = Value
    End Set
  End Property

  Friend Property Y2AdjustmentType() As SensorgramAdjustmentType
    Get
      Return _y2AdjustmentType
    End Get
    Set(ByVal Value As SensorgramAdjustmentType)
      _y2AdjustmentType = Value
    End Set
  End Property

  Friend Property BlankSubCurveName() As String
    Get
      Return _blankSubCurveName
    End Get
    Set(ByVal Value As String)
      _blankSubCurveName = Value
    End Set
  End Property

  Friend Property BlankSubCycleName() As String
    Get
      Return _blankSubCycleName
    End Get
    Set(ByVal Value As String)
      _blankSubCycleName = Value
    End Set
  End Property

  ''' <summary>
  ''' Holds cycle name strings; they are written and read only outside template mode.
  ''' </summary>
  Friend Property SelectedCycles() As ArrayList
    Get
      Return _selectedCycles
    End Get
    Set(ByVal Value As ArrayList)
      _selectedCycles = Value
    End Set
  End Property

  ''' <summary>
  ''' VerifySettings may clear and refill this list from the reader, so its contents after
  ''' verification can differ from what was loaded.
  ''' </summary>
  Friend Property SelectedCurveNames() As ArrayList
    Get
      Return _selectedCurveNames
    End Get
    Set(ByVal Value As ArrayList)
      _selectedCurveNames = Value
    End Set
  End Property

  ''' <summary>
  ''' Builds a fresh typed copy on every read; each item is cast to String, so a non-string entry
  ''' throws an InvalidCastException, and changing the copy leaves the selection untouched.
  ''' </summary>
  Friend ReadOnly Property SelectedCurveNamesAsListOfString() As List(Of String)
    Get
      Dim curveNames As New List(Of String)
      For Each name As String In _selectedCurveNames
        curveNames.Add(name)
      Next
      Return curveNames
    End Get
  End Property


  Friend Property SensorgramName() As String
    Get
      Return _sensorgramName
    End Get
    Set(ByVal Value As String)
      _sensorgramName = Value
    End Set
  End Property

  Friend Property AvailableCurveNames() As SortedCollection
    Get
      Return _availableCurveNames
    End Get
    Set(ByVal Value As SortedCollection)
      _availableCurveNames = Value
    End Set
  End Property

  ''' <summary>
  ''' Uses each cycle ASP name as both key and value; it is written to XML and checked in
  ''' VerifySettings only when _allowFilter is True.
  ''' </summary>
  Friend Property FilteredCycleASPs() As SortedCollection
    Get
      Return _filteredCycleASPs
    End Get
    Set(ByVal Value As SortedCollection)
      _filteredCycleASPs = Value
    End Set
  End Property

#End Region


#Region " Constants"

#Region "Xml Serialization Tags"

  ''' <summary>
  ''' LoadSettings looks this section up by name, while SaveSettings writes the tag as a literal
  ''' string; both spellings must change together. The same pairing holds for the
  ''' CurveTypeAndIndexSection, SelectedCycles, SelectedCurves and FilteredCycleASPs literals.
  ''' </summary>
  Private Const SENSORGRAM_XML_SECTION As String = "SensorgramSection"

  Private Const SENSORGRAM_NAME_XML_NODE As String = "SensorgramName"

  'Properties for selected curveType and curveIndex when template is opened
  Private Const SELECTED_CURVE_TYPE_AND_INDEX_XML_SECTION As String = "CurveTypeAndIndexSection"
  ''' <summary>
  ''' Both names get a 1-based position suffix, e.g. CurveType1 and CurveIndex1 for the first
  ''' selected curve; LoadSettings stops at the first missing CurveType number.
  ''' </summary>
  Private Const SELECTED_CURVE_TYPE_XML_NODE As String = "CurveType"
  Private Const SELECTED_CURVE_INDEX_XML_NODE As String = "CurveIndex"

  'Xml tag for a parameter which is determined whether the filter is on or off
  Private Const _ALLOW_FILTER As String = "AllowFilter"
  ''' <summary>
  ''' AllowFilter is written only when the filter is on. The filtered section holds CycleTypes1,
  ''' CycleTypes2 and so on, but LoadSettings reads it back by walking its children, not by those
  ''' names.
  ''' </summary>
  Private Const _FILTERED_CYCLE_TYPES_XML_SECTION As String = "FilteredCycleASPs"

  'Is a list where users can select different cycles.
  Private Const SELECTED_CYCLES_XML_REGION As String = "SelectedCycles"
  ''' <summary>
  ''' Serves as numbered child names inside SelectedCycles (CycleName1, CycleName2, ...) and,
  ''' unnumbered, inside each cut entry, where it holds the cycle number.
  ''' </summary>
  Private Const CYCLE_NAME_XML_NODE As String = "CycleName"
  'SensorgramDetails.xml and .xls
  Private Const FILE_NAME_XML_NODE As String = "FileName"

  'SelectedCycleTypes and cycleTypes work together.
  'SelectedCycleTypes contains one or more different cycleTypes. cycleTypes can be used as key to
  'to find all curves for a particular cycleType
  Private Const SELECTED_CYCLE_TYPES_XML_NODE As String = "SelectedCycleTypes"
  ''' <summary>
  ''' As a plain node it stores the cycle type set as text; LoadSettings turns that text into
  ''' CycleASP with Enum.Parse, which throws an ArgumentException when the text is not one or more
  ''' comma-separated names of that enum.
  ''' </summary>
  Private Const CYCLE_TYPES_XML_NODE As String = "CycleTypes"
  'User can select different curves
  Private Const SELECTED_CURVES_XML_REGION As String = "SelectedCurves"
  ''' <summary>
  ''' SelectedCurves children are numbered CurveName1, CurveName2, ...; cut entries use the
  ''' unnumbered name.
  ''' </summary>
  Private Const CURVE_NAME_XML_NODE As String = "CurveName"
  'For blanksubtraction, when the template is saved ,general curvename is saved. It is used
  'to find the real value for blanksubtraction to present it in result mode.
  Private Const GENERAL_CURVE_NAME_XML_NODE As String = "GeneralCurveName"
  'boolean values showing or not if  reportpoints will be shown or not
  Private Const SHOW_REPORTPOINT_MARKERS_XML_NODE As String = "ShowReportPointMarkers"
  Private Const SHOW_REPORTPOINT_MARKERS_AND_ID_XML_NODE As String = "ShowReportPointMarkersAndId"
  'Boolean value showing if eventmarkers will be shown or not
  Private Const SHOW_EVENT_MARKERS As String = "ShowEventMarkers"
  ''' <summary>
  ''' SaveSettings writes only these two marker nodes; LoadSettings reads SHOW_EVENT_MARKERS only
  ''' when either of them is absent.
  ''' </summary>
  Private Const SHOW_EVENTMARKER_MARKERS_XML_NODE As String = "ShowEventMarkerMarkers"
  Private Const SHOW_EVENTMARKER_MARKERS_AND_ID_XML_NODE As String = "ShowEventMarkerMarkersAndId"
  Private Const SHOW_CAPTION As String = "ShowCaption"
  Private Const SHOW_LEGEND As String = "ShowLegend"
  ''' <summary>
  ''' Unlike ShowCaption, LoadSettings reads ShowLegend and LegendPosition without first checking
  ''' that they exist.
  ''' </summary>
  Private Const LEGEND_POSITION As String = "LegendPosition"

  'Blank subtraction
  Private Const BLANK_SUBTRACTION_XML_REGION As String = "BlankSubtraction"
  ''' <summary>
  ''' On load, non-empty blank cycle or curve names switch blank subtraction on.
  ''' </summary>
  Private Const BLANK_CYCLE_NAME_XML_NODE As String = "BlankCycleName"
  Private Const BLANK_CURVE_NAME_XML_NODE As String = "BlankCurveName"


  'xAdjustment
  Private Const X_ADJUSTMENT_XML_REGION As String = "xAdjustment"
  'YAdjustment
  Private Const Y_ADJUSTMENT_XML_REGION As String = "yAdjustment"
  ''' <summary>
  ''' Each adjustment region holds the same four nodes: the adjustment type and injection event as
  ''' enum names, and the injection name and report point name as text.
  ''' </summary>
  Private Const Y2_ADJUSTMENT_XML_REGION As String = "y2Adjustment"

  Private Const ADJUSTMENT_TYPE_XML_NODE As String = "AdjustmentType"
  Private Const INJECTION_NAME_XML_NODE As String = "InjectionName"
  Private Const INJECTION_EVENT_XML_NODE As String = "InjectionEvent"
  Private Const REPORT_POINT_NAME_XML_NODE As String = "ReportPointName"
  Private Const OFFSET_XML_NODE As String = "Offset"

  'Cutting
  Private Const CUT_SECTION_REGION As String = "CutSection"
  Private Const CUT_SUB_SECTION_REGION As String = "CutSubSection"
  Private Const CUT As String = "Cut"
  Private Const CUT_FROM_X_XML_NODE As String = "FromX"
  ''' <summary>
  ''' Cuts nest as CutSection, then one CutSubSection per cut step, then one Cut per curve; FromX
  ''' and ToX are written with ToString and read back with Val.
  ''' </summary>
  Private Const CUT_TO_X_XML_NODE As String = "ToX"

  'ColorBy
  Private Const COLOR_BY_XML_NODE As String = "ColorBy"

  'Published Mode parameter
  Private Const _PUBLISHED_MODE_XML_NODE As String = "PublishedMode"
#End Region


#End Region


#Region " User Errors"
  ''' <summary>
  ''' VerifySettings swaps this placeholder for the sensorgram name with Replace, e.g. a sensorgram
  ''' named Kinetics yields "Failed to create sensorgram 'Kinetics'." followed by the specific
  ''' reason.
  ''' </summary>
  Friend Const SENSORGRAM_NAME As String = "<SENSORGRAM_NAME>"

  ''' <summary>
  ''' This text has no placeholder, so VerifySettings assigns it unchanged.
  ''' </summary>
  Friend Const _ERROR_MESSAGE_SENSORGRAM_NAME_MISSING As String = _
      "Method does not contain any sensorgram name"
  Friend Const _ERROR_MESSAGE_CURVE_TYPE_MISSING As String = _
      "Failed to create sensorgram '" & SENSORGRAM_NAME & "'." & vbCrLf & _
      "The specified curve type does not exist."
  Friend Const _ERROR_MESSAGE_ASSAY_STEP_PURPOSE_MISSING As String = _
      "Failed to create sensorgram '" & SENSORGRAM_NAME & "'." & vbCrLf & _
      "The specified assay step purpose does not exist."
  Friend Const _ERROR_MESSAGE_CYCLE_PURPOSE_MISSING As String = _
   "Failed to create sensorgram '" & SENSORGRAM_NAME & "'." & vbCrLf & _
   "The specified cycle purpose does not exist."
  'Only an error mess.(Don't generate an error message but is valid)
  Friend Const _ERROR_MESSAGE_KEYWORD_USED_BY_COLORBY_MISSING As String = _
      "Failed to create sensorgram '" & SENSORGRAM_NAME & "'." & vbCrLf & _
      "The specified keyword used by Color by does not exist."
#End Region


#End Region

#Region "Methods"

  ''' <summary>
  ''' Creates empty collections and neutral adjustment settings, so that SaveSettings and the
  ''' preview can run before LoadSettings. _selectedCycleTypes keeps the enum's zero value and
  ''' _colorBy stays Nothing.
  ''' </summary>
  Public Sub New(ByVal SensorgramName As String, ByVal reader As DataReader)
    _reader = reader
    _sensorgramName = SensorgramName
    _filteredCycleASPs = New SortedCollection()
    _availableCurveNames = New SortedCollection()
    _selectedCurveNames = New ArrayList()
    _selectedCycles = New ArrayList()
    _cycles = New ArrayList()
    _cycleTypesArraylist = New ArrayList()
    _availableUDSC = New SortedCollection()
    _blankSubtractionEnabled = False
    _blankSubCycleName = ""
    _blankSubCurveName = ""
    _xAdjustmentType = SensorgramAdjustmentType.None
    _yAdjustmentType = SensorgramAdjustmentType.None
    _y2AdjustmentType = SensorgramAdjustmentType.None
    _xInjectionName = ""
    _xInjectionEvent = InjectionEventType.None
    _yInjectionName = ""
    _yInjectionEvent = InjectionEventType.None
    _y2InjectionName = ""
    _y2InjectionEvent = InjectionEventType.None
    _xReportPointName = ""
    _yReportPointName = ""
    _y2ReportPointName = ""
  End Sub

  ''' <summary>
  ''' Builds one SensorgramSection and appends it to section. The name written comes from the
  ''' sensorgramName argument, not the stored field, and curve lookups use the reader argument. With
  ''' isTemplate True, curve type and index pairs are added, while cycle types, selected cycles and
  ''' cuts are left out.
  ''' </summary>
  Friend Overloads Sub SaveSettings(ByVal section As XmlSection, ByVal sensorgramName As String, ByVal reader As DataReader, ByVal isTemplate As Boolean)
    Dim sensorgramSetting As XmlSection
    Dim subSection, subSubSection As XmlSection
    Dim temp2Section As XmlSection
    Dim selected As String
    Dim i As Integer
    Dim curveTypeI As CurveType
    Dim curveIndexI As Integer
    Dim cutHashTable As New Hashtable
    Dim cutProperties As CurveProperty

    'CONTENT OF SENSORGRAM SECTION
    sensorgramSetting = New XmlSection("<SensorgramSection></SensorgramSection>")
    sensorgramSetting.AddChildNode(SENSORGRAM_NAME_XML_NODE, sensorgramName, XmlSectionValueNodeType.List)

    'Start of the subsubSection
    If isTemplate Then
      subSection = New XmlSection("<CurveTypeAndIndexSection></CurveTypeAndIndexSection>")
      i = 1
      For Each selected In _selectedCurveNames

        ' Resolves each selected name to its curve type and index through the ByRef outputs,
        ' indexing the list with i - 1 in step with the For Each; two curves yield CurveType1,
        ' CurveIndex1, CurveType2 and CurveIndex2.
        reader.GetCurveTypeAndIndex(CStr(Me._selectedCurveNames(i - 1)), curveTypeI, curveIndexI)
        'Add them in the collection
        subSection.AddChildNode(SELECTED_CURVE_TYPE_XML_NODE & CStr(i), curveTypeI.ToString, XmlSectionValueNodeType.List)
        subSection.AddChildNode(SELECTED_CURVE_INDEX_XML_NODE & CStr(i), curveIndexI)
        i = i + 1
      Next
      sensorgramSetting.AddChildSection(subSection)
    End If

    ' Selected cycle types are written in both modes; the full CycleTypes set is written only
    ' outside template mode.
    sensorgramSetting.AddChildNode(SELECTED_CYCLE_TYPES_XML_NODE, FirstDeclaredName(_selectedCycleTypes), XmlSectionValueNodeType.List)
    If Not isTemplate Then
      sensorgramSetting.AddChildNode(CYCLE_TYPES_XML_NODE, FirstDeclaredName(_cycleTypes), XmlSectionValueNodeType.List)
    End If
    sensorgramSetting.AddChildNode(COLOR_BY_XML_NODE, _colorBy, XmlSectionValueNodeType.List)
    sensorgramSetting.AddChildNode(SHOW_REPORTPOINT_MARKERS_XML_NODE, _showReportPointMarkers)
    sensorgramSetting.AddChildNode(SHOW_REPORTPOINT_MARKERS_AND_ID_XML_NODE, _showReportPointMarkersAndId)
    sensorgramSetting.AddChildNode(SHOW_EVENTMARKER_MARKERS_XML_NODE, _showEventMarkerMarkers)
    sensorgramSetting.AddChildNode(SHOW_EVENTMARKER_MARKERS_AND_ID_XML_NODE, _showEventMarkerMarkersAndId)
    sensorgramSetting.AddChildNode(SHOW_CAPTION, _showCaption)
    sensorgramSetting.AddChildNode(SHOW_LEGEND, _showLegend)
    sensorgramSetting.AddChildNode(LEGEND_POSITION, _legendPos)

    ' Only the blank names are written; LoadSettings derives the enabled flag from them again.
    sensorgramSetting.AddChildNode(BLANK_CYCLE_NAME_XML_NODE, _blankSubCycleName, XmlSectionValueNodeType.List)
    sensorgramSetting.AddChildNode(BLANK_CURVE_NAME_XML_NODE, _blankSubCurveName, XmlSectionValueNodeType.List)

    If Not isTemplate Then
      subSection = New XmlSection("<SelectedCycles></SelectedCycles>")
      i = 1
      For Each selected In Me._selectedCycles
        subSection.AddChildNode(CYCLE_NAME_XML_NODE & CStr(i), selected, XmlSectionValueNodeType.List)
        i = i + 1
      Next
      sensorgramSetting.AddChildSection(subSection)
    End If

    subSection = New XmlSection("<SelectedCurves></SelectedCurves>")
    i = 1
    For Each selected In Me._selectedCurveNames
      subSection.AddChildNode(CURVE_NAME_XML_NODE & CStr(i), selected, XmlSectionValueNodeType.List)
      i = i + 1
    Next
    sensorgramSetting.AddChildSection(subSection)

    ' Filter nodes appear only when the filter is on, so a saved section without AllowFilter
    ' stands for a filter that was off.
    If Me._allowFilter Then
      sensorgramSetting.AddChildNode(_ALLOW_FILTER, Me._allowFilter.ToString, XmlSectionValueNodeType.List)

      subSection = New XmlSection("<FilteredCycleASPs></FilteredCycleASPs>")
      i = 1
      For Each [string] As String In Me._filteredCycleASPs
        subSection.AddChildNode(CYCLE_TYPES_XML_NODE & CStr(i), [string], XmlSectionValueNodeType.List)
        i = i + 1
      Next
      sensorgramSetting.AddChildSection(subSection)
    End If

    'CONTENT OF ADJUSTMENT
    subSection = New XmlSection("<" & X_ADJUSTMENT_XML_REGION & "></" & X_ADJUSTMENT_XML_REGION & ">")
    ' Enum values are stored by name with ToString, which the Enum.Parse calls in LoadSettings
    ' read back.
    subSection.AddChildNode(ADJUSTMENT_TYPE_XML_NODE, _xAdjustmentType.ToString, XmlSectionValueNodeType.List)
    subSection.AddChildNode(INJECTION_NAME_XML_NODE, _xInjectionName, XmlSectionValueNodeType.List)
    subSection.AddChildNode(INJECTION_EVENT_XML_NODE, _xInjectionEvent.ToString, XmlSectionValueNodeType.List)
    subSection.AddChildNode(REPORT_POINT_NAME_XML_NODE, _xReportPointName, XmlSectionValueNodeType.List)
    sensorgramSetting.AddChildSection(subSection)

    subSection = New XmlSection("<" & Y_ADJUSTMENT_XML_REGION & "></" & Y_ADJUSTMENT_XML_REGION & ">")
    subSection.AddChildNode(ADJUSTMENT_TYPE_XML_NODE, _yAdjustmentType.ToString, XmlSectionValueNodeType.List)
    subSection.AddChildNode(INJECTION_NAME_XML_NODE, _yInjectionName, XmlSectionValueNodeType.List)
    subSection.AddChildNode(INJECTION_EVENT_XML_NODE, _yInjectionEvent.ToString, XmlSectionValueNodeType.List)
    subSection.AddChildNode(REPORT_POINT_NAME_XML_NODE, _yReportPointName, XmlSectionValueNodeType.List)
    sensorgramSetting.AddChildSection(subSection)

    subSection = New XmlSection("<" & Y2_ADJUSTMENT_XML_REGION & "></" & Y2_ADJUSTMENT_XML_REGION & ">")
    subSection.AddChildNode(ADJUSTMENT_TYPE_XML_NODE, _y2AdjustmentType.ToString, XmlSectionValueNodeType.List)
    subSection.AddChildNode(INJECTION_NAME_XML_NODE, _y2InjectionName, XmlSectionValueNodeType.List)
    subSection.AddChildNode(INJECTION_EVENT_XML_NODE, _y2InjectionEvent.ToString, XmlSectionValueNodeType.List)
    subSection.AddChildNode(REPORT_POINT_NAME_XML_NODE, _y2ReportPointName, XmlSectionValueNodeType.List)
    sensorgramSetting.AddChildSection(subSection)

    If Not isTemplate Then
      'CONTENT OF CUT
      subSubSection = New XmlSection("<" & CUT_SECTION_REGION & "></" & CUT_SECTION_REGION & ">")
      ' Each Hashtable in _cutStack becomes one CutSubSection; Hashtable key order is not defined,
      ' so the order of Cut entries within a step can differ between saves.
      For i = 0 To _cutStack.Count - 1
        subSection = New XmlSection("<" & CUT_SUB_SECTION_REGION & "></" & CUT_SUB_SECTION_REGION & ">")
        cutHashTable = CType(_cutStack.Item(i), Hashtable)
        For Each retrievalKey As String In cutHashTable.Keys
          temp2Section = New XmlSection("<" & CUT & "></" & CUT & ">")
          cutProperties = CType(cutHashTable(retrievalKey), CurveProperty)
          ' Numbers go out through ToString; LoadSettings parses the file and cycle numbers with
          ' CInt and the X limits with Val.
          temp2Section.AddChildNode(FILE_NAME_XML_NODE, cutProperties.FileNumber.ToString, XmlSectionValueNodeType.List)
          temp2Section.AddChildNode(CYCLE_NAME_XML_NODE, cutProperties.CycleNumber.ToString, XmlSectionValueNodeType.List)
          temp2Section.AddChildNode(CURVE_NAME_XML_NODE, cutProperties.CurveName, XmlSectionValueNodeType.List)
          temp2Section.AddChildNode(CUT_FROM_X_XML_NODE, cutProperties.FromX.ToString, XmlSectionValueNodeType.List)
          temp2Section.AddChildNode(CUT_TO_X_XML_NODE, cutProperties.ToX.ToString, XmlSectionValueNodeType.List)
          subSection.AddChildSection(temp2Section)
        Next
        'Add blocked section to CutSection
        subSubSection.AddChildSection(subSection)
      Next
      'Add CutSection to SensorgramSection
      sensorgramSetting.AddChildSection(subSubSection)
    End If
    'Add SensorgramSection to Sensorgram Section
    section.AddChildSection(sensorgramSetting)

  End Sub

  ''' <summary>
  ''' Produces a text summary through EvalItemPreviewGenerator. It lists color-by, one adjustment
  ''' row per axis whose type is ZeroAtReportPoint or ZeroAtInjection, blank subtraction when
  ''' enabled, the descriptive names of the selected curves and one indented row per set cycle ASP
  ''' flag. The header shows the name argument, not the stored sensorgram name.
  ''' </summary>
  Friend Function SaveSettingsPreview(ByVal name As String, ByVal dataReader As DataReader) As String

    Dim previewGenerator As New EvalItemPreviewGenerator()
    previewGenerator.AddUnderlinedRow("Sensorgram: '" & name & "'")

    previewGenerator.AddRow("Color by:", Me.ColorBy)

    ' Any other adjustment type, such as None, adds no row for that axis.
    Select Case Me.XAdjustmentType

      Case SensorgramAdjustmentType.ZeroAtReportPoint
        previewGenerator.AddRow("X adjustment:", Me.GetAdjustmentString(Me.XReportPointName, "(time=0)"))

      Case SensorgramAdjustmentType.ZeroAtInjection
        previewGenerator.AddRow("X adjustment:", Me.GetAdjustmentString(Me.XInjectionName, Me.XInjectionEvent, "(time=0)"))

    End Select

    Select Case Me.YAdjustmentType

      Case SensorgramAdjustmentType.ZeroAtReportPoint
        previewGenerator.AddRow("Y adjustment:", Me.GetAdjustmentString(Me.YReportPointName, "(response=0)"))

      Case SensorgramAdjustmentType.ZeroAtInjection
        previewGenerator.AddRow("Y adjustment:", Me.GetAdjustmentString(Me.YInjectionName, Me.YInjectionEvent, "(response=0)"))

    End Select

    Select Case Me.Y2AdjustmentType

      Case SensorgramAdjustmentType.ZeroAtReportPoint
        ' Y2 adjustments are labelled (response=100), not zero as for X and Y.
        previewGenerator.AddRow("Y2 adjustment:", Me.GetAdjustmentString(Me.Y2ReportPointName, "(response=100)"))

      Case SensorgramAdjustmentType.ZeroAtInjection
        previewGenerator.AddRow("Y2 adjustment:", Me.GetAdjustmentString(Me.Y2InjectionName, Me.Y2InjectionEvent, "(response=100)"))

    End Select

    'BlankSubtraction
    If (Me.BlankSubtractionEnabled) Then
      previewGenerator.AddRow("Blank subtraction", "Cycle: " & Me.BlankSubCycleName & " Curve: " & Me.BlankSubCurveName)
    End If

    previewGenerator.AddEmptyRow()

    previewGenerator.AddRow("Selected curves")
    For Each selectedCurve As String In Me._selectedCurveNames
      ' The dataReader argument turns each stored curve name into descriptive text.
      previewGenerator.AddIndentedRow(dataReader.GetDescriptiveCurveName(selectedCurve))
    Next

    previewGenerator.AddEmptyRow()

    previewGenerator.AddRow("Selected cycle ASPs")
    ' Each flag is tested on its own, so a combined set produces several rows in this fixed order;
    ' e.g. Calibration Or Sample gives a Calibration row and a Sample row.
    If ((SelectedCycleTypes And CycleASP.Calibration) > 0) Then
      previewGenerator.AddIndentedRow("Calibration")
    End If
    If ((SelectedCycleTypes And CycleASP.Conditioning) > 0) Then
      previewGenerator.AddIndentedRow("Conditioning")
    End If
    If ((SelectedCycleTypes And CycleASP.ControlSample) > 0) Then
      previewGenerator.AddIndentedRow("Control sample")
    End If
    If ((SelectedCycleTypes And CycleASP.None) > 0) Then
      previewGenerator.AddIndentedRow("Other")
    End If
    If ((SelectedCycleTypes And CycleASP.Sample) > 0) Then
      previewGenerator.AddIndentedRow("Sample")
    End If
    If ((SelectedCycleTypes And CycleASP.SolventCorrection) > 0) Then
      previewGenerator.AddIndentedRow("Solvent correction")
    End If
    If ((SelectedCycleTypes And CycleASP.StartUp) > 0) Then
      previewGenerator.AddIndentedRow("Start up")
    End If
    If ((SelectedCycleTypes And CycleASP.Undefined) > 0) Then
      previewGenerator.AddIndentedRow("Undefined")
    End If

    Return previewGenerator.ToString
  End Function

  ''' <summary>
  ''' Example: report point R1 with "(time=0)" gives Report point 'R1' (time=0).
  ''' </summary>
  Private Function GetAdjustmentString(ByVal reportPointName As String, ByVal adjustment As String) As String
    Return "Report point '" & reportPointName & "' " & adjustment
  End Function

  ''' <summary>
  ''' AtStart, AtStop and AtDissociationEnd each choose a prefix; e.g. Inj1 with AtStop and
  ''' "(time=0)" gives Stop of injection 'Inj1' (time=0). Any other event leaves the prefix empty.
  ''' </summary>
  Private Function GetAdjustmentString(ByVal injectionName As String, ByVal injectionEvent As InjectionEventType, ByVal adjustment As String) As String


    Dim injectionString As String = ""
    Select Case injectionEvent
      Case Is = InjectionEventType.AtStart
        injectionString = "Start of injection '"
      Case Is = InjectionEventType.AtStop
        injectionString = "Stop of injection '"
      Case Is = InjectionEventType.AtDissociationEnd
        injectionString = "End of dissociation of injection '"
    End Select
    injectionString = injectionString & injectionName & "' " & adjustment
    Return injectionString

  End Function

  ''' <summary>
  ''' LoadSettings.
  ''' </summary>
  Friend Sub LoadSettings(ByVal section As XmlSection, ByVal openedFromTemplate As Boolean)

    ' Reads the SensorgramSection from section; with openedFromTemplate it skips cycle types,
    ' selected cycles and cuts and reads the curve type and index pairs instead. Required nodes
    ' are read without existence checks, while event markers, ShowCaption and the filtered section
    ' are optional. Lists are appended to and not cleared, so loading twice into one instance
    ' duplicates entries.
    Dim node As Xml.XmlNode
    Dim childnode As Xml.XmlNode
    Dim sensorgramSetting, subSubSection, cutSubSubSection, cutSubSection As XmlSection
    Dim value As XmlSection
    Dim cHashTable As Hashtable
    Dim cProp As CurveProperty
    Dim i As Integer
    Dim typeString As String
    Dim index As Integer

    sensorgramSetting = section.GetSection(SENSORGRAM_XML_SECTION)

    value = New XmlSection(sensorgramSetting.GetNode(SENSORGRAM_NAME_XML_NODE))
    Me._sensorgramName = value.GetString

    value = New XmlSection(sensorgramSetting.GetNode(COLOR_BY_XML_NODE))
    Me._colorBy = value.GetString
    value = New XmlSection(sensorgramSetting.GetNode(SHOW_REPORTPOINT_MARKERS_XML_NODE))
    Me._showReportPointMarkers = value.GetBoolean
    value = New XmlSection(sensorgramSetting.GetNode(SHOW_REPORTPOINT_MARKERS_AND_ID_XML_NODE))
    Me._showReportPointMarkersAndId = value.GetBoolean
    ' When either marker node is absent, the single ShowEventMarkers value sets the with-ID flag
    ' and plain markers are turned off.
    If sensorgramSetting.ContainsSetting(SHOW_EVENTMARKER_MARKERS_XML_NODE) And _
       sensorgramSetting.ContainsSetting(SHOW_EVENTMARKER_MARKERS_AND_ID_XML_NODE) Then

      Me._showEventMarkerMarkers = sensorgramSetting.GetBoolean(SHOW_EVENTMARKER_MARKERS_XML_NODE)
      Me._showEventMarkerMarkersAndId = sensorgramSetting.GetBoolean(SHOW_EVENTMARKER_MARKERS_AND_ID_XML_NODE)
    Else
      Me._showEventMarkerMarkers = False
      Me._showEventMarkerMarkersAndId = sensorgramSetting.GetBoolean(SHOW_EVENT_MARKERS)
    End If
    If sensorgramSetting.ContainsSetting(SHOW_CAPTION) Then
      Me._showCaption = sensorgramSetting.GetBoolean(SHOW_CAPTION)
    End If
    'Legend is included in template to make the optional.(default is no legend)
    'if legend was not displayed in template already, it's no problem: just reload the method.
    value = New XmlSection(sensorgramSetting.GetNode(SHOW_LEGEND))
    Me._showLegend = value.GetBoolean
    value = New XmlSection(sensorgramSetting.GetNode(LEGEND_POSITION))
    Me._legendPos = value.GetInteger


    value = New XmlSection(sensorgramSetting.GetNode(BLANK_CYCLE_NAME_XML_NODE))
    Me._blankSubCycleName = value.GetString

    ' Filtered entries are added only when AllowFilter is True and the FilteredCycleASPs section
    ' exists, each with its name as both key and value.
    Me._allowFilter = sensorgramSetting.GetBoolean(_ALLOW_FILTER)
    If Me._allowFilter Then
      'Retreive cycleASP from _filteredSectionCycleASPs
      subSubSection = sensorgramSetting.GetSection(_FILTERED_CYCLE_TYPES_XML_SECTION)
      If Not subSubSection Is Nothing Then
        For Each node In subSubSection.GetChildNodes("")
          value = New XmlSection(node)
          Me._filteredCycleASPs.Add(value.GetString, value.GetString)
        Next
      End If
    End If

    'If openedFromTemplate ,we don't need cyclesection and cycle types(which is overwitten by loading the datareader)
    If Not openedFromTemplate Then
      value = New XmlSection(sensorgramSetting.GetNode(CYCLE_TYPES_XML_NODE))
      ' Enum.Parse throws when the stored text is not made of CycleASP names.
      Me._cycleTypes = CType([Enum].Parse(GetType(CycleASP), value.GetString), CycleASP)

    End If
    value = New XmlSection(sensorgramSetting.GetNode(SELECTED_CYCLE_TYPES_XML_NODE))
    ' The fallback below reads the CycleTypes property, which rescans the reader and overwrites
    ' the value just parsed, so in both modes an empty saved selection becomes every cycle ASP
    ' present in the opened file.
    If value.GetString.Trim <> "" Then
      Me._selectedCycleTypes = CType([Enum].Parse(GetType(CycleASP), value.GetString), CycleASP)
    Else
      Me._selectedCycleTypes = Me.CycleTypes
    End If

    value = New XmlSection(sensorgramSetting.GetNode(BLANK_CURVE_NAME_XML_NODE))
    Me._blankSubCurveName = value.GetString

    ' Because And binds tighter than Or, this is true when both names are set and the curve name
    ' is non-empty, or whenever the cycle name is non-empty.
    If _blankSubCurveName IsNot Nothing And _
    _blankSubCycleName IsNot Nothing And _
     _blankSubCurveName.Trim() <> "" Or _blankSubCycleName.Trim() <> "" Then
      _blankSubtractionEnabled = True
    End If

    'lists are loaded correctly, relevant when Save template was performed


    If openedFromTemplate Then
      subSubSection = sensorgramSetting.GetSection(SELECTED_CURVE_TYPE_AND_INDEX_XML_SECTION)
      If Not subSubSection Is Nothing Then

        ' Pairs are read from number 1 upward until GetString returns Nothing for CurveTypeN. Each
        ' pair goes into the parallel type and index lists that VerifySettings resolves, and
        ' SelectedCurveType ends as the last type read.
        i = 1
        'Get curveType and curveIndex
        Do While True
          typeString = subSubSection.GetString(SELECTED_CURVE_TYPE_XML_NODE & CStr(i))
          If typeString Is Nothing Then Exit Do
          Me.SelectedCurveType = CType([Enum].Parse(GetType(CurveType), typeString), CurveType)
          index = subSubSection.GetInteger(SELECTED_CURVE_INDEX_XML_NODE & CStr(i))
          Me._selectedCurveTypeList.Add(Me.SelectedCurveType)
          Me._selectedCurveIndexList.Add(index)
          i = i + 1
        Loop
      End If
    End If
    'If openedFromTemplate ,we don't need cyclesection (which is overwitten by loading the datareader)
    If Not openedFromTemplate Then
      subSubSection = sensorgramSetting.GetSection(SELECTED_CYCLES_XML_REGION)
      ' Saved cycle names are appended in document order.
      For Each childnode In subSubSection.GetChildNodes("")
        value = New XmlSection(childnode)
        Me._selectedCycles.Add(value.GetString)
      Next childnode
    End If

    ' SelectedCurves is read in both modes; when template pairs were loaded, VerifySettings later
    ' clears these names and rebuilds them from the pairs.
    subSubSection = sensorgramSetting.GetSection(SELECTED_CURVES_XML_REGION)
    For Each childnode In subSubSection.GetChildNodes("")
      value = New XmlSection(childnode)
      Me._selectedCurveNames.Add(value.GetString)
    Next childnode


    ' The Y, Y2 and X regions are all required, and each enum value is parsed with Enum.Parse,
    ' which throws on an unknown name.
    subSubSection = sensorgramSetting.GetSection(Y_ADJUSTMENT_XML_REGION)
    value = New XmlSection(subSubSection.GetNode(ADJUSTMENT_TYPE_XML_NODE))
    Me._yAdjustmentType = CType([Enum].Parse(GetType(SensorgramAdjustmentType), value.GetString), SensorgramAdjustmentType)
    value = New XmlSection(subSubSection.GetNode(INJECTION_NAME_XML_NODE))
    Me._yInjectionName = value.GetString

    value = New XmlSection(subSubSection.GetNode(INJECTION_EVENT_XML_NODE))
    Me._yInjectionEvent = CType([Enum].Parse(GetType(InjectionEventType), value.GetString), InjectionEventType)

    value = New XmlSection(subSubSection.GetNode(REPORT_POINT_NAME_XML_NODE))
    Me._yReportPointName = value.GetString

    subSubSection = sensorgramSetting.GetSection(Y2_ADJUSTMENT_XML_REGION)
    value = New XmlSection(subSubSection.GetNode(ADJUSTMENT_TYPE_XML_NODE))
    Me._y2AdjustmentType = CType([Enum].Parse(GetType(SensorgramAdjustmentType), value.GetString), SensorgramAdjustmentType)
    value = New XmlSection(subSubSection.GetNode(INJECTION_NAME_XML_NODE))
    Me._y2InjectionName = value.GetString

    value = New XmlSection(subSubSection.GetNode(INJECTION_EVENT_XML_NODE))
    Me._y2InjectionEvent = CType([Enum].Parse(GetType(InjectionEventType), value.GetString), InjectionEventType)

    value = New XmlSection(subSubSection.GetNode(REPORT_POINT_NAME_XML_NODE))
    Me._y2ReportPointName = value.GetString

    subSubSection = sensorgramSetting.GetSection(X_ADJUSTMENT_XML_REGION)
    value = New XmlSection(subSubSection.GetNode(ADJUSTMENT_TYPE_XML_NODE))
    Me._xAdjustmentType = CType([Enum].Parse(GetType(SensorgramAdjustmentType), value.GetString), SensorgramAdjustmentType)
    value = New XmlSection(subSubSection.GetNode(INJECTION_NAME_XML_NODE))
    Me._xInjectionName = value.GetString

    value = New XmlSection(subSubSection.GetNode(INJECTION_EVENT_XML_NODE))
    Me._xInjectionEvent = CType([Enum].Parse(GetType(InjectionEventType), value.GetString), InjectionEventType)

    value = New XmlSection(subSubSection.GetNode(REPORT_POINT_NAME_XML_NODE))
    Me._xReportPointName = value.GetString

    ' Each CutSubSection becomes a new Hashtable pushed onto _cutStack. Entries are keyed by curve
    ' name joined with the CurveProperty Key, and a repeated key within one step makes
    ' Hashtable.Add throw.
    If Not openedFromTemplate Then
      subSubSection = sensorgramSetting.GetSection(CUT_SECTION_REGION)
      For Each childnode In subSubSection.GetChildNodes("")
        value = New XmlSection(childnode)
        cHashTable = New Hashtable
        For Each cutNode As Xml.XmlNode In value.GetChildNodes("")
          cutSubSection = New XmlSection(cutNode)
          cProp = New CurveProperty
          cutSubSubSection = New XmlSection(cutSubSection.GetNode(FILE_NAME_XML_NODE))
          ' CInt throws on non-numeric text, while Val returns 0 for text with no leading number,
          ' e.g. an empty FromX node loads as 0.
          cProp.FileNumber = CInt(cutSubSubSection.GetString)
          cutSubSubSection = New XmlSection(cutSubSection.GetNode(CYCLE_NAME_XML_NODE))
          cProp.CycleNumber = CInt(cutSubSubSection.GetString)
          cutSubSubSection = New XmlSection(cutSubSection.GetNode(CURVE_NAME_XML_NODE))
          cProp.CurveName = cutSubSubSection.GetString
          cutSubSubSection = New XmlSection(cutSubSection.GetNode(CUT_FROM_X_XML_NODE))
          cProp.FromX = Val(cutSubSubSection.GetString)
          cutSubSubSection = New XmlSection(cutSubSection.GetNode(CUT_TO_X_XML_NODE))
          cProp.ToX = Val(cutSubSubSection.GetString)
          cHashTable.Add(cProp.CurveName & cProp.Key, cProp)
        Next
        _cutStack.Add(cHashTable)
      Next
    End If


  End Sub


  ''' <summary>
  ''' Returns True when the sensorgram cannot be shown and False when every check passes. message is
  ''' set for most failures, but is left as passed in on success and when a default template has no
  ''' curve to fall back on. It also rewrites the selected curve names to ones the reader has and
  ''' populates Variables, so it runs after LoadSettings and before the names are used.
  ''' </summary>
  Friend Function VerifySettings(ByVal defaultTemplate As Boolean, ByVal reader As DataReader, ByVal sensorgramInstance As Sensorgram, ByRef message As String) As Boolean
    Dim cellMatch As DataSelection = New DataSelection
    Dim cellMatch2 As DataSelection = New DataSelection
    Dim cellMatch3 As DataSelection = New DataSelection
    Dim value As String = ""
    Dim missingSampleType As String = ""
    Dim i As Integer
    Dim checkedSampleType As New ArrayList

    If Me._sensorgramName = "" Then
      message = _ERROR_MESSAGE_SENSORGRAM_NAME_MISSING
      Return True
    End If

    ' The cycle-purpose text is chosen when the renamed keywords include AssayStepPurpose;
    ' otherwise the assay-step-purpose text is used.
    If Not SensorgramConfigSettings.KeywordsToRename.Contains("AssayStepPurpose") Then
      missingSampleType = _ERROR_MESSAGE_ASSAY_STEP_PURPOSE_MISSING
    Else
      missingSampleType = _ERROR_MESSAGE_CYCLE_PURPOSE_MISSING
    End If

    'If Template was saved using curveIndex and curveType
    If Me._selectedCurveIndexList.Count > 0 Then
      'clear selectedCurve list (it's loaded empty in LoadSettings)
      Me._selectedCurveNames.Clear()
    Else
      'If template was saved using curveName
      cellMatch.AddCurve(CStr(Me._selectedCurveNames(0)))
    End If

    'Overwrite saved curves with curves that fits to curveIndex and curveType
    For i = 0 To Me._selectedCurveIndexList.Count - 1
      ' When no pairs were loaded, the branch above reads index 0 of the saved names, which throws
      ' ArgumentOutOfRangeException on an empty selection. Here each pair is looked up, and a
      ' found name joins both the query and the selection. For a default template a miss falls
      ' back to the first AnySensorgram curve, then the first ReferenceSubtracted one; other
      ' templates fail with the curve type message.
      If Not reader.GetCurveName(CType(Me._selectedCurveTypeList(i), CurveType), CInt(Me._selectedCurveIndexList(i)), value) Then
        'value = ""-> not found
        If defaultTemplate Then
          'If this template is default, exit and just don't show it.
          If Not reader.GetCurveName(CurveType.AnySensorgram, 0, value) AndAlso _
             Not reader.GetCurveName(CurveType.ReferenceSubtracted, 0, value) Then
            'no sample curves to show. return
            Return True
          Else
            cellMatch.AddCurve(value)
            Me._selectedCurveNames.Add(value)
          End If
        Else
          'Don't use curveName value. Exit procedure.
          message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(SENSORGRAM_NAME, Me._sensorgramName)
          Return True
        End If
      Else
        cellMatch.AddCurve(value)
        Me._selectedCurveNames.Add(value)
      End If
    Next i

    ' Verify that this sensorgram has any curve to display and that reference 
    ' subtracted curves also exist
    Dim cv As String
    ' If the query matches no curve, the selection is replaced by the curves of SelectedCurveType
    ' and only the first is kept; e.g. three such curves leave one. If that type has no curves
    ' either, verification fails with the curve type message.
    If reader.CurveNames(cellMatch).Count < 1 Then

      ' No curves present - probably an empty cell image (default GUI template
      ' like as Processed, Sample results, etc.). Get the reference curve instead
      Me._selectedCurveNames.Clear()
      cellMatch.Clear()

      cellMatch.AddCurveType(_selectedCurveType)
      For Each cv In reader.CurveNames(cellMatch)
        Me._selectedCurveNames.Add(cv)
      Next

      If _selectedCurveNames.Count = 0 Then
        message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(SENSORGRAM_NAME, _sensorgramName)
        Return True
      Else
        cellMatch2.AddCurve(CStr(Me._selectedCurveNames(0)))
        value = CStr(Me._selectedCurveNames(0))
        'Only one value is used in this case. clear all except one.
        Me._selectedCurveNames.Clear()
        Me._selectedCurveNames.Add(value)
      End If
    Else
      'curve exists.
      cellMatch2.AddCurve(CStr(Me._selectedCurveNames(0)))

    End If


    'Verify if cycle type exists output a mess
    cellMatch.AddCycleASP(_selectedCycleTypes)
    ' The ASP flags are added to the same query, so it asks for cycles holding the chosen curves
    ' with the selected ASPs; finding none fails with the purpose message.
    If reader.GetCycles(cellMatch).Count < 1 Then
      message = missingSampleType.Replace(SENSORGRAM_NAME, _sensorgramName)
      Return True
    End If

    ' With the filter on, at least one cycle ASP present in the file must appear by name in the
    ' filtered list, so an empty filtered list always fails.
    If Me._allowFilter Then
      checkedSampleType.Clear()
      For Each sa As CycleASP In Me.GetCycleTypes()
        If Me._filteredCycleASPs.Count > 0 Then
          If Me._filteredCycleASPs.Contains(FirstDeclaredName(sa)) Then
            checkedSampleType.Add(FirstDeclaredName(sa))
          End If
        End If
      Next
      If checkedSampleType.Count = 0 Then
        message = missingSampleType.Replace(SENSORGRAM_NAME, _sensorgramName)

        Return True
      End If
    End If


    'One of them need to be checked Select<Data>Item need to be used
    'Curve, CycleNumber, CureName are supported keywords here.

    Me._variables.PopulateVariablesForSelectedCurves(Me.SelectedCurveNamesAsListOfString, reader)

    ' e.g. ColorBy "Concentration" passes only if that name is among the variables populated just
    ' above.
    If Me._colorBy <> "" AndAlso (Not (Me._variables.Contains(_colorBy)) _
    And Me._colorBy <> "Curve") Then
      message = _ERROR_MESSAGE_KEYWORD_USED_BY_COLORBY_MISSING.Replace(SENSORGRAM_NAME, _sensorgramName)
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Collects each distinct CycleASP from the reader's cycles once and ORs them into one flag set;
  ''' cycles Sample, Sample, Calibration give the list [Sample, Calibration] and Sample Or
  ''' Calibration. combinedType starts at the enum's zero value, so a reader with no cycles yields
  ''' an empty list and zero. Nothing changes when _cycleTypesArraylist is Nothing.
  ''' </summary>
  Private Sub GetCycleTypesFromOpenedFile(ByVal reader As DataReader)

    Dim sampleTypes As New ArrayList
    Dim sampleType, combinedType As CycleASP
    If Me._cycleTypesArraylist Is Nothing Then Exit Sub

    'Create a new arraylist
    For Each cycle As CycleItem In reader.Cycles
      sampleType = cycle.CycleASP
      If Not sampleTypes.Contains(sampleType) Then
        sampleTypes.Add(sampleType)
        combinedType = combinedType Or sampleType
      End If
    Next
    Me._cycleTypesArraylist = sampleTypes
    Me._cycleTypes = combinedType

  End Sub

  ''' <summary>
  ''' Shows message in a box with an OK button and an exclamation icon, except for default
  ''' templates, where nothing is shown.
  ''' </summary>
  Private Sub DisplayErrorMessage(ByVal message As String, ByVal defaultTemplate As Boolean)
    If Not defaultTemplate Then
      EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If
  End Sub


  ''' <summary>
  ''' Example: file 2, cycle 5 gives "2-5".
  ''' </summary>
  Friend Function GetFileAndCycleNumber(ByVal cycle As CycleItem) As String
    Return CStr(cycle.FileNumber) & "-" & CStr(cycle.CycleNumber)
  End Function


  ''' <summary>
  ''' A class-level Dim is Private in VB; VerifySettings fails when this name is empty.
  ''' </summary>
  Dim _sensorgramName As String
  Private _resultMode As Boolean = False
  ''' <summary>
  ''' Set only by LoadSettings and exposed by no property, so it stays False for settings that were
  ''' not loaded from XML.
  ''' </summary>
  Private _allowFilter As Boolean
  Private _filteredCycleASPs As SortedCollection
  Private _selectedCycles As ArrayList = New ArrayList()
  Private _cycles As ArrayList = New ArrayList()
  Private _selectedCurveType As CurveType
  ''' <summary>
  ''' The type and index lists run in parallel, entry i of each forming one template curve
  ''' reference; VerifySettings uses their count to choose between the index lookup and the saved
  ''' names.
  ''' </summary>
  Private _selectedCurveTypeList As ArrayList = New ArrayList()
  Private _selectedCurveIndexList As ArrayList = New ArrayList()
  Private _availableCurveNames As SortedCollection
  Private _selectedCurveNames As ArrayList = New ArrayList()
  Private _selectedCycleTypes As CycleASP
  ''' <summary>
  ''' OR of every cycle ASP in the opened file, refreshed by GetCycleTypesFromOpenedFile.
  ''' </summary>
  Private _cycleTypes As CycleASP
  Private _cycleTypesArraylist As ArrayList
  Private _availableUDSC As SortedCollection
  Private _showReportPointMarkers As Boolean
  Private _showReportPointMarkersAndId As Boolean
  Private _showEventMarkerMarkers As Boolean
  Private _showEventMarkerMarkersAndId As Boolean
  ''' <summary>
  ''' Defaults to True, so a section without a ShowCaption node shows the caption.
  ''' </summary>
  Private _showCaption As Boolean = True
  Private _showReferenceLine As Boolean = False
  Private _colorBy As String
  Private _showLegend As Boolean
  Private _legendPos As Integer
  'BlankSubtraction
  Private _blankSubtractionEnabled As Boolean
  Private _blankSubCycleName As String
  Private _blankSubCurveName As String
  'xAdjustment
  Private _xAdjustmentType As SensorgramAdjustmentType
  'YAdjustment
  Private _yAdjustmentType As SensorgramAdjustmentType
  ' Y2Adjustment
  Private _y2AdjustmentType As SensorgramAdjustmentType
  'xAdjustment
  Private _xInjectionName As String
  Private _xInjectionEvent As InjectionEventType
  ' YAdjustment
  Private _yInjectionName As String
  Private _yInjectionEvent As InjectionEventType
  ' Y2Adjustment
  Private _y2InjectionName As String
  Private _y2InjectionEvent As InjectionEventType

  'xAdjustment
  Private _xReportPointName As String
  'yAdjustment
  Private _yReportPointName As String
  ' Y2Adjustment
  Private _y2ReportPointName As String

  'This variable is temporary state hence should not be saved
  Private _avaiableSensorgrams As ArrayList = New ArrayList()

  'Cutting
  Private _cutStack As ArrayList = New ArrayList()

  Private _variables As New VariableItems()

  ''' <summary>
  ''' Twenty colors returned by the Colors property unless it is replaced.
  ''' </summary>
  Private _colors() As Color = {Color.Red, Color.ForestGreen, Color.Blue, Color.Magenta, Color.DarkTurquoise, _
                                Color.Goldenrod, Color.DarkGray, Color.DarkMagenta, Color.LimeGreen, Color.Tomato, _
                                Color.BlueViolet, Color.Firebrick, Color.Violet, Color.DarkSlateGray, Color.Chocolate, _
                                Color.MediumOrchid, Color.Maroon, Color.CornflowerBlue, Color.MediumVioletRed, Color.YellowGreen}
  Private _rightColors() As Color = {Color.DarkTurquoise, Color.YellowGreen, Color.Violet, Color.MediumOrchid, _
                                     Color.ForestGreen, Color.Firebrick, Color.Green, Color.Black, Color.Maroon, _
                                     Color.Brown, Color.Red, Color.DeepPink, Color.DarkRed, Color.DarkBlue, _
                                     Color.DarkGreen, Color.DarkCyan, Color.DarkMagenta, Color.DarkGray, _
                                     Color.DarkGoldenrod, Color.Aquamarine, Color.Chocolate, Color.DarkGray, _
                                     Color.Crimson, Color.BlueViolet}
#End Region
End Class
