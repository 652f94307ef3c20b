''' <summary>
''' The XML tags SensorgramSettings saves and loads, and the messages of VerifySettings.
''' </summary>
Partial Friend Class SensorgramSettings

    ''' <summary>
    ''' The stored tags are these string values, not the constant names. Renaming a constant leaves
    ''' files alone, but changing a value changes the tag that is saved and looked up.
    ''' </summary>
    Private Const SENSORGRAM_XML_SECTION As String = "SensorgramSection"
    Private Const SENSORGRAM_NAME_XML_NODE As String = "SensorgramName"

    Private Const SELECTED_CURVE_TYPE_AND_INDEX_XML_SECTION As String = "CurveTypeAndIndexSection"
    Private Const SELECTED_CURVE_TYPE_XML_NODE As String = "CurveType"
    Private Const SELECTED_CURVE_INDEX_XML_NODE As String = "CurveIndex"

    Private Const _ALLOW_FILTER As String = "AllowFilter"
    ''' <summary>
    ''' The stored tag is "FilteredCycleASPs", which does not match the constant name. Keep this
    ''' value when renaming.
    ''' </summary>
    Private Const _FILTERED_CYCLE_TYPES_XML_SECTION As String = "FilteredCycleASPs"

    ''' <summary>
    ''' The selected cycle and selected curve regions each have their own region tag. The node tags
    ''' between them carry no region prefix.
    ''' </summary>
    Private Const SELECTED_CYCLES_XML_REGION As String = "SelectedCycles"
    Private Const CYCLE_NAME_XML_NODE As String = "CycleName"
    Private Const FILE_NAME_XML_NODE As String = "FileName"
    Private Const SELECTED_CYCLE_TYPES_XML_NODE As String = "SelectedCycleTypes"
    Private Const CYCLE_TYPES_XML_NODE As String = "CycleTypes"
    Private Const SELECTED_CURVES_XML_REGION As String = "SelectedCurves"
    Private Const CURVE_NAME_XML_NODE As String = "CurveName"

    ''' <summary>
    ''' Each marker kind has two flags, plain markers and markers with id, each saved under its own
    ''' tag.
    ''' </summary>
    Private Const SHOW_REPORTPOINT_MARKERS_XML_NODE As String = "ShowReportPointMarkers"
    Private Const SHOW_REPORTPOINT_MARKERS_AND_ID_XML_NODE As String = "ShowReportPointMarkersAndId"
    ''' <summary>Tag of older files: its value means event markers with id.</summary>
    Private Const SHOW_EVENT_MARKERS As String = "ShowEventMarkers"
    ''' <summary>
    ''' The values repeat "Marker" in "EventMarkerMarkers". That repeated text is the tag itself, so
    ''' keep it when renaming.
    ''' </summary>
    Private Const SHOW_EVENTMARKER_MARKERS_XML_NODE As String = "ShowEventMarkerMarkers"
    Private Const SHOW_EVENTMARKER_MARKERS_AND_ID_XML_NODE As String = "ShowEventMarkerMarkersAndId"
    Private Const SHOW_CAPTION As String = "ShowCaption"
    Private Const SHOW_CUSTOM_CAPTION As String = "ShowCustomCaption"
    Private Const CUSTOM_CAPTION As String = "CustomCaption"
    Private Const SHOW_LEGEND As String = "ShowLegend"
    Private Const LEGEND_POSITION As String = "LegendPosition"

    ''' <summary>
    ''' The blank region is stored as "BlankSubtraction" even though the constant name says
    ''' adjustment.
    ''' </summary>
    Private Const BLANK_ADJUSTMENT_XML_REGION As String = "BlankSubtraction"
    Private Const BLANK_ENABLED_XML_NODE As String = "BlankEnabled"
    Private Const BLANK_CYCLE_NAME_XML_NODE As String = "BlankCycleName"
    Private Const BLANK_CURVE_NAME_XML_NODE As String = "BlankCurveName"
    Private Const BLANK_SAMPLE_NAME_XML_NODE As String = "BlankSampleName"
    Private Const BLANK_TYPE_XML_NODE As String = "BlankType"
    Private Const BLANK_SUBTRACTION_MODE_XML_NODE As String = "BlankSubtractionMode"

    Private Const X_ADJUSTMENT_XML_REGION As String = "xAdjustment"
    Private Const Y_ADJUSTMENT_XML_REGION As String = "yAdjustment"
    Private Const Y2_ADJUSTMENT_XML_REGION As String = "y2Adjustment"
    ''' <summary>
    ''' These four node tags carry no axis prefix. The X, Y and Y2 regions above are told apart only
    ''' by their region tag.
    ''' </summary>
    Private Const ADJUSTMENT_TYPE_XML_NODE As String = "AdjustmentType"
    Private Const INJECTION_NAME_XML_NODE As String = "InjectionName"
    Private Const INJECTION_EVENT_XML_NODE As String = "InjectionEvent"
    Private Const REPORT_POINT_NAME_XML_NODE As String = "ReportPointName"

    ''' <summary>
    ''' Cut tags come in two levels, a section and a sub section. FromX and ToX are the node names
    ''' for the range bounds.
    ''' </summary>
    Private Const CUT_SECTION_REGION As String = "CutSection"
    Private Const CUT_SUBSECTION_REGION As String = "CutSubSection"
    Private Const CUT_FROM_X_XML_NODE As String = "FromX"
    Private Const CUT_TO_X_XML_NODE As String = "ToX"

    Private Const COLOR_BY_XML_NODE As String = "ColorBy"

    ''' <summary>Placeholder in the messages below; VerifySettings replaces it with the sensorgram name.</summary>
    Friend Const SENSORGRAM_NAME As String = "<SENSORGRAM_NAME>"
    ''' <summary>
    ''' This message has no placeholder, so replacing the sensorgram name leaves it unchanged.
    ''' </summary>
    Friend Const _ERROR_MESSAGE_SENSORGRAM_NAME_MISSING As String = "Method does not contain any sensorgram name"
    ''' <summary>
    ''' Each message is a single compile-time constant. For a sensorgram named "A" the text becomes
    ''' "Failed to create sensorgram 'A'.", then a CR LF line break, then the reason line.
    ''' </summary>
    Friend Const _ERROR_MESSAGE_CURVE_TYPE_MISSING As String = "Failed to create sensorgram '" & SENSORGRAM_NAME & "'." & vbCrLf & "The specified curve type does not exist."
    Friend Const _ERROR_MESSAGE_ASSAY_STEP_PURPOSE_MISSING As String = "Failed to create sensorgram '" & SENSORGRAM_NAME & "'." & vbCrLf & "The specified assay step purpose does not exist."
    Friend Const _ERROR_MESSAGE_CYCLE_PURPOSE_MISSING As String = "Failed to create sensorgram '" & SENSORGRAM_NAME & "'." & vbCrLf & "The specified cycle purpose does not exist."
    Friend Const _ERROR_MESSAGE_KEYWORD_USED_BY_COLORBY_MISSING As String = "Failed to create sensorgram '" & SENSORGRAM_NAME & "'." & vbCrLf & "The specified keyword used by Color by does not exist."

End Class
