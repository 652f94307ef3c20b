' Holds the chart display, cycle and curve selection, axis adjustment, blank subtraction and cut
' settings of one sensorgram, and moves them between memory, an XML section and a readable
' summary. The constructor starts with empty selections and no adjustments, then may narrow the
' cycle and curve selection when the opened data is large. SaveSettings writes a sensorgram
' section that LoadSettings reads back. The template flag leaves out file-bound parts (the file's
' cycle purposes, selected cycles and cuts) and stores each selected curve as a type and index
' pair instead. After loading, VerifySettings resolves those pairs and checks curves, cycle
' purposes, the purpose filter and the color-by keyword against the reader, and may rewrite the
' selected curve names as it goes.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.XmlManagement

''' <summary>
''' Implements IAdjustmentSettings, so callers can reach the axis adjustments, blank subtraction,
''' selected cycle purposes and cycle list through that interface as well as through the Friend
''' members.
''' </summary>
Friend Class SensorgramSettings
    Implements IAdjustmentSettings

    ''' <summary>
    ''' Keeps the reader for later purpose scans by the CycleTypes and GetCycleTypes getters. Every
    ''' axis starts with adjustment None, event None and empty names, so a save before any change
    ''' writes None and empty strings for all three axes.
    ''' </summary>
    Sub New(ByVal SensorgramName As String, ByVal reader As DataReader)

        Me._reader = reader
        Me._sensorgramName = SensorgramName

        ' The filtered purposes and available curve names start as new, empty sorted collections;
        ' the filter is only written or checked when _allowFilter is set.
        Me._filteredCycleASPs = New SortedCollection
        Me._availableCurveNames = New SortedCollection

        ' These lists also have field initializers; the constructor replaces them with new empty
        ' lists, so each instance starts with no selection.
        Me._selectedCurveNames = New ArrayList
        Me._selectedCycles = New ArrayList
        Me._cycles = New ArrayList


        Me._cycleTypesArraylist = New ArrayList

        Me._availableUDSC = New SortedCollection
        '--------------------------------------------------
        ' Sensorgram Adjustment Values
        '--------------------------------------------------
        Me._blankSubtractionEnabled = False
        Me._blankSubCycleName = ""
        Me._blankSubCurveName = ""

        Me._xAdjustmentType = SensorgramAdjustmentType.None
        Me._yAdjustmentType = SensorgramAdjustmentType.None
        Me._y2AdjustmentType = SensorgramAdjustmentType.None

        Me._xInjectionName = "" : Me._xInjectionEvent = InjectionEventType.None
        Me._yInjectionName = "" : Me._yInjectionEvent = InjectionEventType.None
        Me._y2InjectionName = "" : Me._y2InjectionEvent = InjectionEventType.None

        Me._xReportPointName = ""
        Me._yReportPointName = ""
        Me._y2ReportPointName = ""

        ' Runs last, after every field is set, because it may replace _selectedCycles and
        ' _selectedCurveNames. On a new instance the curve list is still empty, so above 500
        ' cycles the first curve found in file 1 becomes the only selected curve.
        VerifyPerformance(reader)
    End Sub

    ''' <summary>
    ''' Builds a complete sensorgram section and attaches it to section only at the end, so an
    ''' exception part way leaves section unchanged. reader is used only to turn curve names into
    ''' type and index pairs for templates, and the name written is sensorgramName as passed, not
    ''' _sensorgramName.
    ''' </summary>
    Friend Sub SaveSettings(ByVal section As XmlSection, ByVal sensorgramName As String, ByVal reader As DataReader, ByVal isTemplate As Boolean)
        Dim sensorgramSection As XmlSection
        Dim subSection As XmlSection
        Dim cutSection As XmlSection
        Dim cutSubSection As XmlSection
        ' Replaced by each stored group in the cut loop; the empty table made here is never
        ' written.
        Dim cutStackHashtable As Hashtable = New Hashtable
        Dim curveAndIndexCounter As Integer
        Dim name As String
        Dim index As Integer
        Dim inCounter As Integer
        Dim cutType As CurveType
        Dim curveProperty As CurveProperty

        sensorgramSection = New XmlSection("<" & SENSORGRAM_XML_SECTION & "></" & SENSORGRAM_XML_SECTION & ">")

        sensorgramSection.AddChildNode(SENSORGRAM_NAME_XML_NODE, sensorgramName, XmlSectionValueNodeType.String)

        ' the type and index saving is to handle changes in the CurveType/names when opening old settings
        If isTemplate Then
            ' Pairs are numbered from 1 in the node names, so the second selected curve gets type
            ' and index nodes with suffix 2. LoadSettings reads them in that numbering and stops
            ' at the first number whose type node is missing, so numbers must stay gapless.
            subSection = New XmlSection("<" & SELECTED_CURVE_TYPE_AND_INDEX_XML_SECTION & "></" & SELECTED_CURVE_TYPE_AND_INDEX_XML_SECTION & ">")
            curveAndIndexCounter = 1

            For Each name In _selectedCurveNames
                ' The counter picks the list element, so pair n describes the nth selected curve
                ' name; cutType and index are passed by reference and then written out for that
                ' name.
                reader.GetCurveTypeAndIndex(CStr(_selectedCurveNames(curveAndIndexCounter - 1)), cutType, index)
                subSection.AddChildNode(SELECTED_CURVE_TYPE_XML_NODE & curveAndIndexCounter, cutType.ToString(), XmlSectionValueNodeType.String)
                subSection.AddChildNode(SELECTED_CURVE_INDEX_XML_NODE & curveAndIndexCounter, index)
                curveAndIndexCounter += 1
            Next

            sensorgramSection.AddChildSection(subSection)
        End If

        ' The selected purpose flags are stored as text through FirstDeclaredName. LoadSettings
        ' parses the text back with Enum.Parse and treats a blank value as all purposes found in
        ' the opened data.
        sensorgramSection.AddChildNode(SELECTED_CYCLE_TYPES_XML_NODE, FirstDeclaredName(_selectedCycleTypes), XmlSectionValueNodeType.String)
        If Not isTemplate Then
            ' The purposes of the opened file are written only for file sections; templates are
            ' meant to apply to other data, so LoadSettings skips this node when opening a
            ' template.
            sensorgramSection.AddChildNode(CYCLE_TYPES_XML_NODE, FirstDeclaredName(_cycleTypes), XmlSectionValueNodeType.String)
        End If

        ' add color by
        sensorgramSection.AddChildNode(COLOR_BY_XML_NODE, SensorgramConfigSettings.GetRealKeywordName(_colorBy), XmlSectionValueNodeType.String)

        ' add show report point markers
        sensorgramSection.AddChildNode(SHOW_REPORTPOINT_MARKERS_XML_NODE, _showReportPointMarkers)
        ' Both report point marker flags are written every time, and LoadSettings reads them
        ' without a presence check, so they must stay in the section.
        sensorgramSection.AddChildNode(SHOW_REPORTPOINT_MARKERS_AND_ID_XML_NODE, _showReportPointMarkersAndId)
        ' add show event markers
        sensorgramSection.AddChildNode(SHOW_EVENTMARKER_MARKERS_XML_NODE, _showEventMarkerMarkers)
        ' Written in the two-flag form. LoadSettings falls back to a single older event marker
        ' flag only when either of these two nodes is absent.
        sensorgramSection.AddChildNode(SHOW_EVENTMARKER_MARKERS_AND_ID_XML_NODE, _showEventMarkerMarkersAndId)

        'add show caption mark up
        sensorgramSection.AddChildNode(SHOW_CAPTION, _showCaption)
        ' LoadSettings treats the three caption nodes as optional, so sections without them keep
        ' the field defaults: caption shown, no custom caption, empty custom text.
        sensorgramSection.AddChildNode(SHOW_CUSTOM_CAPTION, _showCustomCaption)
        sensorgramSection.AddChildNode(CUSTOM_CAPTION, _customCaption, XmlSectionValueNodeType.String)

        ' add show legend mark up
        sensorgramSection.AddChildNode(SHOW_LEGEND, _showLegend)
        ' The legend position is stored as a plain integer and read back with GetInteger.
        sensorgramSection.AddChildNode(LEGEND_POSITION, _legendPos)

        ' add selected cycles
        If Not isTemplate Then
            ' Each name gets a numbered node. LoadSettings reads all child nodes in document order
            ' and ignores the numbers, so only the list order survives a round trip.
            subSection = New XmlSection("<" & SELECTED_CYCLES_XML_REGION & "></" & SELECTED_CYCLES_XML_REGION & ">")
            curveAndIndexCounter = 1

            For Each name In _selectedCycles
                subSection.AddChildNode(CYCLE_NAME_XML_NODE & curveAndIndexCounter, name, XmlSectionValueNodeType.String)
                curveAndIndexCounter += 1
            Next

            sensorgramSection.AddChildSection(subSection)
        End If

        ' add selected curve names
        subSection = New XmlSection("<" & SELECTED_CURVES_XML_REGION & "></" & SELECTED_CURVES_XML_REGION & ">")
        ' Curve names are written in both modes. In templates they sit beside the type and index
        ' pairs, which take over when VerifySettings runs.
        curveAndIndexCounter = 1

        For Each name In _selectedCurveNames
            subSection.AddChildNode(CURVE_NAME_XML_NODE & curveAndIndexCounter, name, XmlSectionValueNodeType.String)
            curveAndIndexCounter += 1
        Next

        sensorgramSection.AddChildSection(subSection)

        ' add filtered cycleAsps
        If _allowFilter Then
            ' The filter flag and the filtered purposes are written only while filtering is on;
            ' when it is off neither node appears, yet LoadSettings still reads the flag.
            sensorgramSection.AddChildNode(_ALLOW_FILTER, _allowFilter.ToString, XmlSectionValueNodeType.String)

            subSection = New XmlSection("<" & _FILTERED_CYCLE_TYPES_XML_SECTION & "></" & _FILTERED_CYCLE_TYPES_XML_SECTION & ">")
            curveAndIndexCounter = 1

            ' Names are taken in the SortedCollection's enumeration order and reuse the cycle
            ' types node name with a running number from 1.
            For Each name In _filteredCycleASPs
                subSection.AddChildNode(CYCLE_TYPES_XML_NODE & curveAndIndexCounter, name, XmlSectionValueNodeType.String)
                curveAndIndexCounter += 1
            Next

            sensorgramSection.AddChildSection(subSection)
        End If

        ' add x adjustment
        subSection = New XmlSection("<" & X_ADJUSTMENT_XML_REGION & "></" & X_ADJUSTMENT_XML_REGION & ">")

        ' All three axis blocks have the same four nodes and are written even when the type is
        ' None, because LoadSettings reads them for X, Y and Y2 without presence checks.
        subSection.AddChildNode(ADJUSTMENT_TYPE_XML_NODE, _xAdjustmentType.ToString, XmlSectionValueNodeType.String)
        subSection.AddChildNode(INJECTION_NAME_XML_NODE, _xInjectionName, XmlSectionValueNodeType.String)
        subSection.AddChildNode(INJECTION_EVENT_XML_NODE, _xInjectionEvent.ToString, XmlSectionValueNodeType.String)
        subSection.AddChildNode(REPORT_POINT_NAME_XML_NODE, _xReportPointName, XmlSectionValueNodeType.String)
        sensorgramSection.AddChildSection(subSection)

        ' add y adjustment
        subSection = New XmlSection("<" & Y_ADJUSTMENT_XML_REGION & "></" & Y_ADJUSTMENT_XML_REGION & ">")

        subSection.AddChildNode(ADJUSTMENT_TYPE_XML_NODE, _yAdjustmentType.ToString, XmlSectionValueNodeType.String)
        subSection.AddChildNode(INJECTION_NAME_XML_NODE, _yInjectionName, XmlSectionValueNodeType.String)
        subSection.AddChildNode(INJECTION_EVENT_XML_NODE, _yInjectionEvent.ToString, XmlSectionValueNodeType.String)
        subSection.AddChildNode(REPORT_POINT_NAME_XML_NODE, _yReportPointName, XmlSectionValueNodeType.String)
        sensorgramSection.AddChildSection(subSection)

        ' add y2 adjustment
        subSection = New XmlSection("<" & Y2_ADJUSTMENT_XML_REGION & "></" & Y2_ADJUSTMENT_XML_REGION & ">")

        subSection.AddChildNode(ADJUSTMENT_TYPE_XML_NODE, _y2AdjustmentType.ToString, XmlSectionValueNodeType.String)
        subSection.AddChildNode(INJECTION_NAME_XML_NODE, _y2InjectionName, XmlSectionValueNodeType.String)
        subSection.AddChildNode(INJECTION_EVENT_XML_NODE, _y2InjectionEvent.ToString, XmlSectionValueNodeType.String)
        subSection.AddChildNode(REPORT_POINT_NAME_XML_NODE, _y2ReportPointName, XmlSectionValueNodeType.String)
        sensorgramSection.AddChildSection(subSection)

        ' add Y Blank Sub Section
        subSection = New XmlSection("<" & BLANK_ADJUSTMENT_XML_REGION & "></" & BLANK_ADJUSTMENT_XML_REGION & ">")

        ' The blank block is always written whole. LoadSettings treats the block itself as
        ' optional and falls back to disabled blank subtraction when it is absent.
        subSection.AddChildNode(BLANK_ENABLED_XML_NODE, _blankSubtractionEnabled.ToString, XmlSectionValueNodeType.String)
        subSection.AddChildNode(ADJUSTMENT_TYPE_XML_NODE, _blankSubtractionType.ToString, XmlSectionValueNodeType.String)
        subSection.AddChildNode(BLANK_CYCLE_NAME_XML_NODE, _blankSubCycleName, XmlSectionValueNodeType.String)
        subSection.AddChildNode(BLANK_CURVE_NAME_XML_NODE, _blankSubCurveName, XmlSectionValueNodeType.String)
        subSection.AddChildNode(BLANK_SAMPLE_NAME_XML_NODE, _blankSample, XmlSectionValueNodeType.String)
        subSection.AddChildNode(BLANK_TYPE_XML_NODE, _blankType.ToString, XmlSectionValueNodeType.String)
        subSection.AddChildNode(BLANK_SUBTRACTION_MODE_XML_NODE, _blankSubtractionMode.ToString, XmlSectionValueNodeType.String)
        sensorgramSection.AddChildSection(subSection)

        If Not isTemplate Then
            ' add cuts
            cutSection = New XmlSection("<" & CUT_SECTION_REGION & "></" & CUT_SECTION_REGION & ">")

            ' _cutStack holds Hashtables; each becomes one cut subsection with one Cut element per
            ' entry. Example: two groups with 1 and 3 entries give two subsections holding 1 and 3
            ' Cut elements.
            For inCounter = 0 To _cutStack.Count - 1
                subSection = New XmlSection("<" & CUT_SUBSECTION_REGION & "></" & CUT_SUBSECTION_REGION & ">")
                cutStackHashtable = CType(_cutStack(inCounter), Hashtable)

                For Each key As String In cutStackHashtable.Keys  ' one cut subsection per cut
                    cutSubSection = New XmlSection("<Cut></Cut>")
                    ' The hashtable keys are used only to walk the table and are not written;
                    ' LoadSettings rebuilds them from the curve name and CurveProperty.Key.
                    curveProperty = CType(cutStackHashtable(key), CurveProperty)
                    ' File and cycle numbers are written as separate nodes. LoadSettings also
                    ' accepts cuts with only a combined cycle name and splits that name itself.
                    cutSubSection.AddChildNode(FILE_NAME_XML_NODE, curveProperty.FileNumber.ToString, XmlSectionValueNodeType.String)
                    cutSubSection.AddChildNode(CYCLE_NAME_XML_NODE, curveProperty.CycleNumber.ToString, XmlSectionValueNodeType.String)
                    cutSubSection.AddChildNode(CURVE_NAME_XML_NODE, curveProperty.CurveName, XmlSectionValueNodeType.String)
                    cutSubSection.AddChildNode(CUT_FROM_X_XML_NODE, curveProperty.FromX.ToString, XmlSectionValueNodeType.String)
                    cutSubSection.AddChildNode(CUT_TO_X_XML_NODE, curveProperty.ToX.ToString, XmlSectionValueNodeType.String)
                    subSection.AddChildSection(cutSubSection)
                Next
                cutSection.AddChildSection(subSection)
            Next

            sensorgramSection.AddChildSection(cutSection)
        End If

        ' The finished section is attached only here, after every child has been built.
        section.AddChildSection(sensorgramSection)

    End Sub

    ''' <summary>
    ''' Builds the readable summary: caption, color by, axis adjustments, blank subtraction,
    ''' selected curves and selected purposes. Adjustments set to None add no row.
    ''' </summary>
    Friend Function SaveSettingsPreview(ByVal name As String, ByVal dataReader As DataReader) As String
        ' Rows are added in display order, and the generator's text is returned at the end.
        Dim ipg As New EvalItemPreviewGenerator

        'add dependencies
        'none

        'add spec
        ipg.AddUnderlinedRow("Sensorgram: '" + name + "'")
        ipg.AddEmptyRow()

        'chart caption
        If ShowCaption And ShowCustomCaption Then
            ' With both caption flags set, the system caption comes first and the custom caption
            ' follows on an unlabeled row; with neither flag the caption row is still added, but
            ' empty.
            ipg.AddRow("Chart caption:", _systemCaption)
            ipg.AddRow("", _customCaption)
        ElseIf ShowCustomCaption Then
            ipg.AddRow("Chart caption:", _customCaption)
        ElseIf ShowCaption Then
            ipg.AddRow("Chart caption:", _systemCaption)
        Else
            ipg.AddRow("Chart caption:", "")
        End If
        ipg.AddEmptyRow()

        'color by
        ipg.AddRow("Color by:", _colorBy)

        'x adjustment
        Select Case XAdjustmentType
            ' Only the two listed adjustment kinds add a row; None and any other value add nothing
            ' for the axis.
            Case SensorgramAdjustmentType.None
                'no text to add
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                ipg.AddRow("X adjustment:", GetAdjustmentString(XReportPointName, "(time=0)"))
            Case SensorgramAdjustmentType.ZeroAtInjection
                ipg.AddRow("X adjustment:", GetAdjustmentString(XInjectionName, XInjectionEvent, "(time=0)"))
        End Select

        'y adjustment
        Select Case YAdjustmentType
            Case SensorgramAdjustmentType.None
                'no text to add
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                ipg.AddRow("Y adjustment:", GetAdjustmentString(YReportPointName, "(response=0)"))
            Case SensorgramAdjustmentType.ZeroAtInjection
                ipg.AddRow("Y adjustment:", GetAdjustmentString(YInjectionName, YInjectionEvent, "(response=0)"))
        End Select

        'y2 adjustment
        Select Case Y2AdjustmentType
            Case SensorgramAdjustmentType.None
                'no text to add
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                ' Both Y2 cases describe the target as response=100, unlike the response=0 used
                ' for the Y axis.
                ipg.AddRow("Y2 adjustment:", GetAdjustmentString(Y2ReportPointName, "(response=100)"))
            Case SensorgramAdjustmentType.ZeroAtInjection
                ipg.AddRow("Y2 adjustment:", GetAdjustmentString(Y2InjectionName, Y2InjectionEvent, "(response=100)"))
        End Select

        If BlankSubtractionEnabled Then
            'blank subtraction: curve x and cycle y
            If BlankSubtractionType = Global.Solrato.S200.Evaluation.Shared.BlankSubtractionType.UseSubtractionCurve Then
                ' UseSubtractionCurve names the blank cycle and curve. Every other type names
                ' the blank sample and subtraction mode instead.
                ipg.AddRow("Blank subtraction", "Cycle: " + BlankSubCycleName + ", Curve: " + BlankSubCurveName)
            Else
                ' Blank types other than UseSubtractionCurve take two rows: the sample name, then
                ' the subtraction mode on an unlabeled row.
                ipg.AddRow("Blank subtraction", "Blank sample name: " + BlankSample)
                ipg.AddRow("", "Subtraction settings: " + BlankSubtractionMode.ToString)
            End If
        End If

        'add selected curves
        ipg.AddEmptyRow()
        ipg.AddRow("Selected curves")

        For Each curveName As String In _selectedCurveNames
            ' Each name goes through the reader's descriptive form, so the preview text depends on
            ' the opened data, not only on the stored names.
            ipg.AddIndentedRow(dataReader.GetDescriptiveCurveName(curveName))
        Next

        'add selected cycle asp's
        ipg.AddEmptyRow()
        ipg.AddRow("Selected cycle assay step purposes")
        ' Each purpose is tested as a bit of the flags value, so the rows always come in this
        ' fixed order. Example: Sample Or Calibration gives Calibration, then Sample.
        If (SelectedCycleTypes And CycleASP.Calibration) > 0 Then ipg.AddIndentedRow("Calibration")
        If (SelectedCycleTypes And CycleASP.Conditioning) > 0 Then ipg.AddIndentedRow("Conditioning")
        If (SelectedCycleTypes And CycleASP.ControlSample) > 0 Then ipg.AddIndentedRow("Control sample")
        If (SelectedCycleTypes And CycleASP.Other) > 0 Then ipg.AddIndentedRow("Other")
        If (SelectedCycleTypes And CycleASP.Sample) > 0 Then ipg.AddIndentedRow("Sample")
        If (SelectedCycleTypes And CycleASP.SolventCorrection) > 0 Then ipg.AddIndentedRow("Solvent correction")
        If (SelectedCycleTypes And CycleASP.StartUp) > 0 Then ipg.AddIndentedRow("Start up")
        If (SelectedCycleTypes And CycleASP.Undefined) > 0 Then ipg.AddIndentedRow("Undefined")

        'generate the string
        Return ipg.ToString()
    End Function

    ''' <summary>
    ''' Example: "RP1" and "(time=0)" give "Report point 'RP1' (time=0)". Used for the
    ''' ZeroAtReportPoint cases; the overload with an event handles injections.
    ''' </summary>
    Private Function GetAdjustmentString(ByVal reportPointName As String, ByVal adjustment As String) As String
        Return "Report point '" + reportPointName + "' " + adjustment
    End Function

    ''' <summary>
    ''' Example: "Inj1", AtStart and "(time=0)" give "Start of injection 'Inj1'
    ''' (time=0)". AtStop is shown as "Stop of injection". Any other event, such as
    ''' None, adds no prefix, so the text begins with the name itself: "Inj1' (time=0)".
    ''' </summary>
    Private Function GetAdjustmentString(ByVal injectionName As String, ByVal injectionEvent As InjectionEventType, ByVal adjustment As String) As String
        Dim ret As String = ""

        Select Case injectionEvent
            Case InjectionEventType.AtStart
                ret = "Start of injection '"
            Case InjectionEventType.AtStop
                ret = "Stop of injection '"
            Case InjectionEventType.AtDissociationEnd
                ' AtDissociationEnd also has its own prefix, so "Inj1" with this event and
                ' "(response=0)" gives "End of dissociation of injection 'Inj1' (response=0)".
                ret = "End of dissociation of injection '"
        End Select

        ret += injectionName + "' " + adjustment

        Return ret
    End Function

    ''' <summary>
    ''' Reads back a section written by SaveSettings. openedFromTemplate must match how the section
    ''' was saved: when False, the purposes, selected cycles and cut nodes are required; when True,
    ''' the type and index pairs are read and file-bound data is skipped. Selected cycles and curve
    ''' names are cleared first, while filtered purposes, template pairs and cuts are appended to
    ''' what the instance already holds.
    ''' </summary>
    Friend Sub LoadSettings(ByVal section As XmlSection, ByVal openedFromTemplate As Boolean)
        Dim node, subNode As System.Xml.XmlNode
        Dim sensorgramSection As XmlSection = section.GetSection(SENSORGRAM_XML_SECTION)
        Dim subSection, nameSection, typeSection As XmlSection

        ' get the name of this sensorgram
        Dim nodeSetting As XmlSection = New XmlSection(sensorgramSection.GetNode(SENSORGRAM_NAME_XML_NODE))
        ' The stored name replaces the one passed to the constructor.
        _sensorgramName = nodeSetting.GetString()

        ' get value of color by
        nodeSetting = New XmlSection(sensorgramSection.GetNode(COLOR_BY_XML_NODE))
        _colorBy = nodeSetting.GetString()

        ' get value of showing reportpoint markers
        nodeSetting = New XmlSection(sensorgramSection.GetNode(SHOW_REPORTPOINT_MARKERS_XML_NODE))
        _showReportPointMarkers = nodeSetting.GetBoolean()
        nodeSetting = New XmlSection(sensorgramSection.GetNode(SHOW_REPORTPOINT_MARKERS_AND_ID_XML_NODE))
        _showReportPointMarkersAndId = nodeSetting.GetBoolean()

        ' get the values of showing event markers
        If sensorgramSection.ContainsSetting(SHOW_EVENTMARKER_MARKERS_XML_NODE) And sensorgramSection.ContainsSetting(SHOW_EVENTMARKER_MARKERS_AND_ID_XML_NODE) Then
            _showEventMarkerMarkers = sensorgramSection.GetBoolean(SHOW_EVENTMARKER_MARKERS_XML_NODE)
            _showEventMarkerMarkersAndId = sensorgramSection.GetBoolean(SHOW_EVENTMARKER_MARKERS_AND_ID_XML_NODE)
        Else
            'eventMarkers is in old format
            _showEventMarkerMarkers = False
            _showEventMarkerMarkersAndId = sensorgramSection.GetBoolean(SHOW_EVENT_MARKERS)
        End If

        ' get the value of show caption
        If sensorgramSection.ContainsSetting(SHOW_CAPTION) Then
            ' Missing caption settings leave the current field values in place, which on a new
            ' instance are the declared defaults.
            _showCaption = sensorgramSection.GetBoolean(SHOW_CAPTION)
        End If

        ' get the value of show custom caption
        If (sensorgramSection.ContainsSetting(SHOW_CUSTOM_CAPTION)) Then
            _showCustomCaption = sensorgramSection.GetBoolean(SHOW_CUSTOM_CAPTION)
        End If

        ' get the value of custom caption
        If (sensorgramSection.ContainsSetting(CUSTOM_CAPTION)) Then
            nodeSetting = New XmlSection(sensorgramSection.GetNode(CUSTOM_CAPTION))
            _customCaption = nodeSetting.GetString()
        End If

        ' get value of showing legend
        nodeSetting = New XmlSection(sensorgramSection.GetNode(SHOW_LEGEND))
        _showLegend = nodeSetting.GetBoolean()

        ' get value legend position
        nodeSetting = New XmlSection(sensorgramSection.GetNode(LEGEND_POSITION))
        _legendPos = nodeSetting.GetInteger()

        ' get the value of supports filter
        _allowFilter = sensorgramSection.GetBoolean(_ALLOW_FILTER)

        ' get the filtered cycle asp's
        If _allowFilter Then
            subSection = sensorgramSection.GetSection(_FILTERED_CYCLE_TYPES_XML_SECTION)

            ' A missing filtered purposes section is tolerated and leaves the collection as it
            ' was.
            If subSection IsNot Nothing Then
                For Each node In subSection.GetChildNodes("")
                    nameSection = New XmlSection(node)
                    ' Each purpose name is used as both key and value in the sorted collection.
                    _filteredCycleASPs.Add(nameSection.GetString(), nameSection.GetString())
                Next
            End If
        End If

        ' get the values for cycleTypesAndNumbers if opening a file; the cycle set saved in templates are stale (file-independent)
        If Not openedFromTemplate Then
            ' Template sections lack this node, so it is read only for file sections; Enum.Parse
            ' fails on text that is not a CycleASP name or name list.
            nodeSetting = New XmlSection(sensorgramSection.GetNode(CYCLE_TYPES_XML_NODE))
            _cycleTypes = System.Enum.Parse(GetType(CycleASP), nodeSetting.GetString())
        End If

        nodeSetting = New XmlSection(sensorgramSection.GetNode(SELECTED_CYCLE_TYPES_XML_NODE))

        ' A blank stored selection means all purposes. The CycleTypes getter rescans the reader
        ' and overwrites the value just read above. Example: opened cycles of Sample and
        ' Calibration give Sample Or Calibration.
        If nodeSetting.GetString().Trim() <> "" Then
            _selectedCycleTypes = System.Enum.Parse(GetType(CycleASP), nodeSetting.GetString())
        Else
            _selectedCycleTypes = Me.CycleTypes
        End If

        If openedFromTemplate Then
            ' get cycle type object and index
            subSection = sensorgramSection.GetSection(SELECTED_CURVE_TYPE_AND_INDEX_XML_SECTION)
            If subSection IsNot Nothing Then
                Dim curveAndIndexCounter As Integer = 1
                Dim type As String
                Dim index As Integer

                ' Reads pairs 1, 2, 3 and so on until the type node for the next number is
                ' missing. Example: three saved pairs add three entries to each list, and
                ' SelectedCurveType ends as the third type.
                While True
                    type = subSection.GetString(SELECTED_CURVE_TYPE_XML_NODE & curveAndIndexCounter)

                    If type Is Nothing Then Exit While

                    Me.SelectedCurveType = System.Enum.Parse(GetType(CurveType), type)
                    index = subSection.GetInteger(SELECTED_CURVE_INDEX_XML_NODE & curveAndIndexCounter)
                    _selectedCurveTypeList.Add(Me.SelectedCurveType)
                    _selectedCurveIndexList.Add(index)
                    curveAndIndexCounter += 1
                End While
            End If
        End If

        ' get selected cycle names, curve names and cycle numbers
        If Not openedFromTemplate Then
            ' Cleared first so that reloading does not keep an earlier cycle selection; the
            ' section must contain the selected cycles region here.
            _selectedCycles.Clear()
            subSection = sensorgramSection.GetSection(SELECTED_CYCLES_XML_REGION)

            For Each node In subSection.GetChildNodes("")
                nameSection = New XmlSection(node)
                _selectedCycles.Add(nameSection.GetString())
            Next
        End If

        ' In template mode these names are only provisional: VerifySettings discards them when
        ' type and index pairs were loaded.
        _selectedCurveNames.Clear()
        subSection = sensorgramSection.GetSection(SELECTED_CURVES_XML_REGION)

        For Each node In subSection.GetChildNodes("")
            nameSection = New XmlSection(node)
            _selectedCurveNames.Add(nameSection.GetString())
        Next

        ' get Y adjustment type
        subSection = sensorgramSection.GetSection(Y_ADJUSTMENT_XML_REGION)

        ' The Y, Y2 and X blocks are required. Each gives type, injection name, injection event
        ' and report point name, and Enum.Parse throws when stored text is not a member name.
        typeSection = New XmlSection(subSection.GetNode(ADJUSTMENT_TYPE_XML_NODE))
        _yAdjustmentType = System.Enum.Parse(GetType(SensorgramAdjustmentType), typeSection.GetString())

        ' get Y adjustment name
        nameSection = New XmlSection(subSection.GetNode(INJECTION_NAME_XML_NODE))
        _yInjectionName = nameSection.GetString()

        ' get Y adjustment event
        typeSection = New XmlSection(subSection.GetNode(INJECTION_EVENT_XML_NODE))
        _yInjectionEvent = System.Enum.Parse(GetType(InjectionEventType), typeSection.GetString())

        ' get Y report point name
        nameSection = New XmlSection(subSection.GetNode(REPORT_POINT_NAME_XML_NODE))
        _yReportPointName = nameSection.GetString()

        ' get Y2 adjustment type
        subSection = sensorgramSection.GetSection(Y2_ADJUSTMENT_XML_REGION)

        typeSection = New XmlSection(subSection.GetNode(ADJUSTMENT_TYPE_XML_NODE))
        _y2AdjustmentType = System.Enum.Parse(GetType(SensorgramAdjustmentType), typeSection.GetString())

        ' get Y2 adjustment name
        nameSection = New XmlSection(subSection.GetNode(INJECTION_NAME_XML_NODE))
        _y2InjectionName = nameSection.GetString()

        ' get Y2 adjustment event
        typeSection = New XmlSection(subSection.GetNode(INJECTION_EVENT_XML_NODE))
        _y2InjectionEvent = System.Enum.Parse(GetType(InjectionEventType), typeSection.GetString())

        ' get Y2 report point name
        nameSection = New XmlSection(subSection.GetNode(REPORT_POINT_NAME_XML_NODE))
        _y2ReportPointName = nameSection.GetString()

        ' get X adjustment type
        subSection = sensorgramSection.GetSection(X_ADJUSTMENT_XML_REGION)

        typeSection = New XmlSection(subSection.GetNode(ADJUSTMENT_TYPE_XML_NODE))
        _xAdjustmentType = System.Enum.Parse(GetType(SensorgramAdjustmentType), typeSection.GetString())

        ' get X adjustment name
        nameSection = New XmlSection(subSection.GetNode(INJECTION_NAME_XML_NODE))
        _xInjectionName = nameSection.GetString()

        ' get X adjustment event
        typeSection = New XmlSection(subSection.GetNode(INJECTION_EVENT_XML_NODE))
        _xInjectionEvent = System.Enum.Parse(GetType(InjectionEventType), typeSection.GetString())

        ' get X report point name
        nameSection = New XmlSection(subSection.GetNode(REPORT_POINT_NAME_XML_NODE))
        _xReportPointName = nameSection.GetString()

        ' get Y blank sub
        subSection = sensorgramSection.GetSection(BLANK_ADJUSTMENT_XML_REGION)

        ' Without a blank block, blank subtraction is disabled and the sample and curve names are
        ' emptied; the other blank fields keep their current values.
        If Not subSection Is Nothing Then
            typeSection = New XmlSection(subSection.GetNode(ADJUSTMENT_TYPE_XML_NODE))
            _blankSubtractionType = System.Enum.Parse(GetType(BlankSubtractionType), typeSection.GetString())

            typeSection = New XmlSection(subSection.GetNode(BLANK_ENABLED_XML_NODE))
            ' The flag was stored as Boolean text and is read back with CBool.
            _blankSubtractionEnabled = CBool(typeSection.GetString())

            nameSection = New XmlSection(subSection.GetNode(BLANK_CURVE_NAME_XML_NODE))
            _blankSubCurveName = nameSection.GetString()

            nameSection = New XmlSection(subSection.GetNode(BLANK_CYCLE_NAME_XML_NODE))
            _blankSubCycleName = nameSection.GetString()

            nameSection = New XmlSection(subSection.GetNode(BLANK_SAMPLE_NAME_XML_NODE))
            _blankSample = nameSection.GetString()

            typeSection = New XmlSection(subSection.GetNode(BLANK_TYPE_XML_NODE))
            ' Blank type and subtraction mode are stored as enum member names and parsed back by
            ' name.
            _blankType = System.Enum.Parse(GetType(BlankType), typeSection.GetString())

            typeSection = New XmlSection(subSection.GetNode(BLANK_SUBTRACTION_MODE_XML_NODE))
            _blankSubtractionMode = System.Enum.Parse(GetType(BlankSubtractionMode), typeSection.GetString())
        Else
            _blankSubtractionEnabled = False
            _blankSample = ""
            _blankSubCurveName = ""
        End If

        ' get the cuts
        If Not openedFromTemplate Then
            subSection = sensorgramSection.GetSection(CUT_SECTION_REGION)
            ' Each child is one cut group; each of its children becomes one CurveProperty in that
            ' group's table.
            For Each node In subSection.GetChildNodes("")
                nameSection = New XmlSection(node)
                Dim cutStackHashtable As Hashtable = New Hashtable
                For Each subNode In nameSection.GetChildNodes("")
                    Dim cutSection As XmlSection = New XmlSection(subNode)
                    Dim curveProperty As CurveProperty = New CurveProperty
                    Dim value As XmlSection

                    ' Cuts with a file node have separate file and cycle numbers. Older cuts hold
                    ' one cycle name, which Util splits into file and cycle numbers.
                    If Not cutSection.GetNode(FILE_NAME_XML_NODE) Is Nothing Then
                        value = New XmlSection(cutSection.GetNode(FILE_NAME_XML_NODE))
                        curveProperty.FileNumber = CInt(value.GetString())
                        value = New XmlSection(cutSection.GetNode(CYCLE_NAME_XML_NODE))
                        curveProperty.CycleNumber = CInt(value.GetString())
                    Else
                        value = New XmlSection(cutSection.GetNode(CYCLE_NAME_XML_NODE))
                        Dim name As String = value.GetString()
                        curveProperty.FileNumber = Util.GetFileNumber(name)
                        curveProperty.CycleNumber = Util.GetCycleNumber(name)
                    End If

                    value = New XmlSection(cutSection.GetNode(CURVE_NAME_XML_NODE))
                    curveProperty.CurveName = value.GetString()

                    value = New XmlSection(cutSection.GetNode(CUT_FROM_X_XML_NODE))
                    ' Val reads the leading number in the text and yields 0 when there is none.
                    curveProperty.FromX = Val(value.GetString())

                    value = New XmlSection(cutSection.GetNode(CUT_TO_X_XML_NODE))
                    curveProperty.ToX = Val(value.GetString())
                    ' The key joins the curve name and the property's Key; Hashtable.Add throws if
                    ' two cuts in one group produce the same key.
                    cutStackHashtable.Add(curveProperty.CurveName & curveProperty.Key, curveProperty)
                Next
                ' Groups are appended, so loading into an instance that already holds cuts adds to
                ' them.
                _cutStack.Add(cutStackHashtable)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Checks the loaded settings against the opened data and may rewrite the selected curve
    ''' names. Returns True when a check stops verification; message is set in every such case
    ''' except one: a default template that finds neither fallback curve. Returns False when all
    ''' checks pass.
    ''' </summary>
    Friend Function VerifySettings(ByVal defaultTemplate As Boolean, ByVal reader As DataReader, ByVal sensorgramInstance As Sensorgram, ByRef message As String) As Boolean

        Dim selection As DataSelection = New DataSelection
        Dim selection1 As DataSelection = New DataSelection
        Dim defaultSelection As DataSelection = New DataSelection
        Dim defaultCurvName As String
        Dim curveName As String = ""
        Dim inCounter As Integer
        Dim defaultcAsp As New ArrayList

        ' A sensorgram without a name fails before any other check.
        If _sensorgramName = "" Then
            message = _ERROR_MESSAGE_SENSORGRAM_NAME_MISSING
            Return True
        End If

        Dim assayStepPurposeMissingString As String
        ' The missing purpose message is chosen by whether the AssayStepPurpose keyword is among
        ' those to rename; both variants get the sensorgram name substituted later.
        If SensorgramConfigSettings.KeywordsToRename.Contains("AssayStepPurpose") Then
            assayStepPurposeMissingString = _ERROR_MESSAGE_CYCLE_PURPOSE_MISSING
        Else
            assayStepPurposeMissingString = _ERROR_MESSAGE_ASSAY_STEP_PURPOSE_MISSING
        End If

        ' When template pairs were loaded, the saved names are dropped and rebuilt from the pairs
        ' below. Otherwise only the first saved name goes into the selection, so at least one name
        ' must be present.
        If _selectedCurveIndexList.Count > 0 Then
            _selectedCurveNames.Clear()
        Else
            selection.AddCurve(CStr(_selectedCurveNames(0)))
        End If

        For inCounter = 0 To _selectedCurveIndexList.Count - 1
            ' Each saved pair is resolved against the opened file. For a default template, a
            ' pair that no longer resolves is replaced by CurveType.Active or else Undefined, each at index
            ' 0; if neither exists, verification stops with True and no message. Otherwise an
            ' unresolved pair is an error.
            If Not reader.GetCurveName(CType(_selectedCurveTypeList(inCounter), CurveType), CType(_selectedCurveIndexList(inCounter), Integer), curveName) Then
                If defaultTemplate Then
                    If Not reader.GetCurveName(CurveType.Active, 0, curveName) AndAlso Not reader.GetCurveName(CurveType.Undefined, 0, curveName) Then
                        Return True
                    Else
                        selection.AddCurve(curveName)
                        _selectedCurveNames.Add(curveName)
                    End If
                Else
                    message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(SENSORGRAM_NAME, _sensorgramName)
                    Return True
                End If
            Else
                selection.AddCurve(curveName)
                _selectedCurveNames.Add(curveName)
            End If
        Next


        ' If the selection matches no curve in the opened data, all curves of _selectedCurveType
        ' are tried and only the first one found is kept. Example: the saved curve is missing and
        ' the type matches curves A and B, so the result is just A.
        If reader.CurveNames(selection).Count < 1 Then
            _selectedCurveNames.Clear()
            selection.Clear()
            selection.AddCurveType(_selectedCurveType)

            For Each curveName In reader.CurveNames(selection)
                _selectedCurveNames.Add(curveName)
            Next

            If _selectedCurveNames.Count = 0 Then
                message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(SENSORGRAM_NAME, _sensorgramName)
                Return True
            End If

            defaultSelection.AddCurve(CStr(_selectedCurveNames(0)))
            defaultCurvName = CStr(_selectedCurveNames(0))

            _selectedCurveNames.Clear()
            _selectedCurveNames.Add(defaultCurvName)
        Else
            defaultSelection.AddCurve(CStr(_selectedCurveNames(0)))
        End If

        ' The purpose flags are added to the same selection, so a cycle must match both the chosen
        ' curves and the selected purposes.
        selection.AddCycleASP(_selectedCycleTypes)

        If reader.GetCycles(selection).Count < 1 Then
            message = assayStepPurposeMissingString.Replace(SENSORGRAM_NAME, _sensorgramName)
            Return True
        End If

        ' With filtering on, at least one purpose found in the opened data must also be in the
        ' filtered set, so an empty set always fails. Example: the data has Sample and Calibration
        ' and the filter holds only Sample's name, so one match passes.
        If _allowFilter Then
            defaultcAsp.Clear()
            For Each type As CycleASP In GetCycleTypes
                If _filteredCycleASPs.Count > 0 Then
                    If _filteredCycleASPs.Contains(FirstDeclaredName(type)) Then
                        defaultcAsp.Add(FirstDeclaredName(type))
                    End If
                End If
            Next
            If defaultcAsp.Count = 0 Then
                message = assayStepPurposeMissingString.Replace(SENSORGRAM_NAME, _sensorgramName)
                Return True
            End If
        End If

        ' Update Variables for selected curve names, otherwise 'CurrentCurve' variables cannot be changed
        _variables.PopulateVariablesForSelectedCurves(SelectedCurveNamesAsListOfString, reader)

        ' check whether the color by keyword has been excluded from evaluation in the new file
        If Not (_colorBy = "") Then
            ' An empty color-by skips this check. Curve and Cycle number always pass, and File
            ' passes only with more than one result file; any other keyword must be among the
            ' variables just built for the selected curves. Example: File with one result file and
            ' no such variable fails.
            Dim _alwaysAvailable As New List(Of String)

            _alwaysAvailable.Add("Curve")
            _alwaysAvailable.Add("Cycle number")
            If reader.NumberOfResultFiles > 1 Then
                _alwaysAvailable.Add("File")
            End If
            If Not _variables.Contains(_colorBy) AndAlso Not _alwaysAvailable.Contains(_colorBy) Then
                message = _ERROR_MESSAGE_KEYWORD_USED_BY_COLORBY_MISSING.Replace(SENSORGRAM_NAME, _sensorgramName)
                Return True
            End If
        End If

        ' Only default templates get the large-data narrowing again here; the constructor already
        ' ran it once for every instance.
        If defaultTemplate Then
            VerifyPerformance(reader)
        End If

        ' False means all checks passed; the selected curve names may have been rewritten on the
        ' way.
        Return False
    End Function

    ''' <summary>
    ''' Adds up the cycles of result files 1 to NumberOfResultFiles and narrows the selection only
    ''' above 500. Example: three files with 200 cycles each give 600, so only file 1's cycles stay
    ''' selected, as text such as "1-7"; exactly 500 changes nothing.
    ''' </summary>
    Private Sub VerifyPerformance(ByVal reader As DataReader)
        Dim nCycles As Integer = 0

        For j As Integer = 1 To reader.NumberOfResultFiles
            nCycles += reader.NumberOfCyclesInResultFile(j)
        Next
        If nCycles > 500 Then

            Dim firstCurve As String = Nothing

            ' Pick up Cycles from first file for selection
            Me._selectedCycles.Clear()
            Dim ds As New DataSelection
            ds.AddFileNumber(1)    'Sensorgram open only one file
            ' firstCurve comes from the first cycle the reader returns for file 1; later cycles
            ' only add to the cycle list.
            For Each cycle As CycleItem In reader.GetCycles(ds)
                With cycle
                    Me._selectedCycles.Add(.FileNumber.ToString & "-" & .CycleNumber.ToString)
                    If firstCurve Is Nothing Then
                        firstCurve = .Curves.AnyCurve.Name
                    End If
                End With
            Next
            If Not firstCurve Is Nothing Then
                ' Although templates should ultimately contain the right names, 
                '  it can happen that some name is wrong or stale. Verify that 
                '  the selected curves have data to show.
                Dim keepSelectedCurveNames As Boolean = False
                ' The curve filter is added to the file 1 selection, so the saved curves are kept
                ' only if at least one has data there. With no saved names, the first curve is
                ' used.
                If Me._selectedCurveNames.Count > 0 Then
                    For Each curveName As String In Me._selectedCurveNames
                        ds.AddCurve(curveName)
                    Next
                    keepSelectedCurveNames = (reader.GetCurves(ds).Count > 0)
                End If
                If Not keepSelectedCurveNames Then
                    ' None of the selected curves is avaiable in this file, just open
                    'the 1st curve
                    Me._selectedCurveNames.Clear()
                    Me._selectedCurveNames.Add(firstCurve)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the distinct purposes of all cycles in the reader, as a list and as a flags value.
    ''' Example: cycles of Sample, Sample and Calibration give the list Sample, Calibration and the
    ''' flags Sample Or Calibration. The flags start at zero, and nothing is scanned while the list
    ''' field is Nothing.
    ''' </summary>
    Private Sub GetCycleTypesFromOpenedFile(ByVal reader As DataReader)
        Dim _tmpCTarr As New ArrayList
        Dim _tmpCTasp As CycleASP
        If Not Me._cycleTypesArraylist Is Nothing Then
            For Each cycle As CycleItem In reader.Cycles
                With cycle
                    Dim cyclecPurpose As CycleASP = cycle.CycleASP
                    If Not _tmpCTarr.Contains(cyclecPurpose) Then
                        _tmpCTarr.Add(cyclecPurpose)
                        _tmpCTasp = _tmpCTasp Or cyclecPurpose
                    End If
                End With
            Next
            Me._cycleTypesArraylist = _tmpCTarr
            Me._cycleTypes = _tmpCTasp
        End If

    End Sub

    ''' <summary>
    ''' Shows a warning box only when defaultTemplate is False; for default templates the message is
    ''' dropped.
    ''' </summary>
    Private Sub DisplayErrorMessage(ByVal message As String, ByVal defaultTemplate As Boolean)
        If Not defaultTemplate Then
            Util.EvalMessageBox(message, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Example: file 2, cycle 15 gives "2-15", the same form VerifyPerformance stores in the
    ''' selected cycles.
    ''' </summary>
    Friend Function GetFileAndCycleNumber(ByVal cycle As CycleItem) As String Implements IAdjustmentSettings.GetFileAndCycleNumber
        Return CStr(cycle.FileNumber) +
            "-" +
            CStr(cycle.CycleNumber)
    End Function

    Private _reader As DataReader
    Private _resultMode As Boolean = False
    Private _cycleTypesArraylist As ArrayList
    ''' <summary>
    ''' Selected cycles are stored as file and cycle number text such as "1-7" and written as
    ''' numbered nodes by SaveSettings.
    ''' </summary>
    Private _selectedCycles As New ArrayList
    Private _cycles As New ArrayList
    ''' <summary>
    ''' Flags of all purposes in the opened data; both getters recompute this from the reader.
    ''' </summary>
    Private _cycleTypes As CycleASP
    Private _selectedCycleTypes As CycleASP
    ''' <summary>
    ''' Parallel lists filled from template pairs: entry n of the type list belongs to entry n of
    ''' the index list. A non-empty index list makes VerifySettings rebuild the curve names.
    ''' </summary>
    Private _selectedCurveTypeList As New ArrayList
    Private _selectedCurveIndexList As New ArrayList
    ''' <summary>
    ''' Holds the last type parsed from the template pairs and drives the fallback curve search in
    ''' VerifySettings.
    ''' </summary>
    Private _selectedCurveType As CurveType
    Private _selectedCurveNames As New ArrayList
    Private _legendPos As Integer
    Private _showLegend As Boolean
    Private _colorBy As String
    Private _showReportPointMarkers As Boolean
    Private _showReportPointMarkersAndId As Boolean
    Private _showEventMarkerMarkers As Boolean
    Private _showEventMarkerMarkersAndId As Boolean
    Private _showCaption As Boolean = True
    Private _showCustomCaption As Boolean = False
    Private _customCaption As String = ""
    Private _showReferenceLine As Boolean = False
    Private _sensorgramName As String
    Private _xInjectionName As String
    Private _xInjectionEvent As InjectionEventType
    Private _yInjectionName As String
    Private _yInjectionEvent As InjectionEventType
    Private _y2InjectionName As String
    Private _y2InjectionEvent As InjectionEventType
    Private _xReportPointName As String
    Private _yReportPointName As String
    Private _y2ReportPointName As String
    Private _xAdjustmentType As SensorgramAdjustmentType
    Private _yAdjustmentType As SensorgramAdjustmentType
    Private _y2AdjustmentType As SensorgramAdjustmentType
    Private _blankSubCurveName As String
    Private _blankSubCycleName As String

    Private _blankSubtractionEnabled As Boolean
    Private _blankSubtractionType As BlankSubtractionType
    Private _blankSubtractionMode As BlankSubtractionMode

    Private _allowFilter As Boolean

    Private _availableCurveNames As SortedCollection
    ''' <summary>
    ''' Filtered purpose names, each stored as both key and value.
    ''' </summary>
    Private _filteredCycleASPs As SortedCollection


    Private _availableUDSC As SortedCollection

    Private _avaiableSensorgrams As New ArrayList

    ''' <summary>
    ''' Each entry is a Hashtable of CurveProperty cuts, one table per saved cut subsection.
    ''' </summary>
    Private _cutStack As New ArrayList
    ''' <summary>
    ''' Filled for the selected curves during VerifySettings and used there to check the color-by
    ''' keyword.
    ''' </summary>
    Private _variables As New Solrato.S200.Evaluation.EvaluationManagement.VariableItems
    ''' <summary>
    ''' Twenty colors, exposed and replaceable through the Colors property.
    ''' </summary>
    Private _colors() As System.Drawing.Color = {Color.Red, Color.ForestGreen, Color.Blue, Color.Magenta, Color.DarkTurquoise, Color.Goldenrod, Color.DarkGray, Color.DarkMagenta, Color.LimeGreen, Color.Tomato, Color.BlueViolet, Color.Firebrick, Color.Violet, Color.DarkSlateGray, Color.Chocolate, Color.MediumOrchid, Color.Maroon, Color.CornflowerBlue, Color.MediumVioletRed, Color.YellowGreen}
    Private _rightColors() As System.Drawing.Color = {Color.DarkTurquoise, Color.YellowGreen, Color.Violet, Color.MediumOrchid, Color.ForestGreen, Color.Firebrick, Color.Green, Color.Black, Color.Maroon, Color.Brown, Color.Red, Color.DeepPink, Color.DarkRed, Color.DarkBlue, Color.DarkGreen, Color.DarkCyan, Color.DarkMagenta, Color.DarkGray, Color.DarkGoldenrod, Color.Aquamarine, Color.Chocolate, Color.DarkGray, Color.Crimson, Color.BlueViolet}

#Region " Properties "

    ''' <summary>
    ''' Rescans the reader on every read, so the list reflects the opened data at that moment.
    ''' </summary>
    Friend ReadOnly Property GetCycleTypes() As ArrayList
        Get
            GetCycleTypesFromOpenedFile(_reader)
            Return Me._cycleTypesArraylist
        End Get
    End Property

    ''' <summary>
    ''' Get rescans the reader and overwrites whatever Set stored, so a value set here lasts only
    ''' until the next read.
    ''' </summary>
    Friend Property CycleTypes() As CycleASP
        Get
            GetCycleTypesFromOpenedFile(_reader)
            Return Me._cycleTypes
        End Get
        Set(ByVal Value As CycleASP)
            Me._cycleTypes = Value
        End Set
    End Property

    Friend Property SelectedCycleTypes() As CycleASP Implements IAdjustmentSettings.SelectedCycleTypes
        Get
            Return _selectedCycleTypes
        End Get
        Set(ByVal Value As CycleASP)
            _selectedCycleTypes = Value
        End Set
    End Property


    Friend Property SelectedCurveType() As CurveType
        Get
            Return _selectedCurveType
        End Get
        Set(ByVal Value As CurveType)
            _selectedCurveType = Value
        End Set
    End Property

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
    ''' Returns the array itself, so changing its elements changes these settings.
    ''' </summary>
    Friend Property Colors() As System.Drawing.Color()
        Get
            Return _colors
        End Get
        Set(ByVal Value As System.Drawing.Color())
            _colors = Value
        End Set
    End Property

    Friend Property ColorBy() As String
        Get
            Return _colorBy
        End Get
        Set(ByVal Value As String)
            _colorBy = Value
        End Set
    End Property

    Friend Property Variables() As Solrato.S200.Evaluation.EvaluationManagement.VariableItems
        Get
            Return _variables
        End Get
        Set(ByVal value As Solrato.S200.Evaluation.EvaluationManagement.VariableItems)
            _variables = value
        End Set
    End Property

    ' the value of showing report point markers
    Friend Property ShowReportPointMarkers() As Boolean
        Get
            Return _showReportPointMarkers
        End Get
        Set(ByVal Value As Boolean)
            _showReportPointMarkers = Value
        End Set
    End Property

    ' the value of showing report point markers and id
    Friend Property ShowReportPointMarkersAndId() As Boolean
        Get
            Return _showReportPointMarkersAndId
        End Get
        Set(ByVal Value As Boolean)
            _showReportPointMarkersAndId = Value
        End Set
    End Property

    ' the values of showing event markers
    Friend Property ShowEventMarkerMarkers() As Boolean
        Get
            Return _showEventMarkerMarkers
        End Get
        Set(ByVal Value As Boolean)
            _showEventMarkerMarkers = Value
        End Set
    End Property

    ' the values of showing event markers and id
    Friend Property ShowEventMarkerMarkersAndId() As Boolean
        Get
            Return _showEventMarkerMarkersAndId
        End Get
        Set(ByVal Value As Boolean)
            _showEventMarkerMarkersAndId = Value
        End Set
    End Property

    ' the value of showing caption
    Friend Property ShowCaption() As Boolean
        Get
            Return _showCaption
        End Get
        Set(ByVal Value As Boolean)
            _showCaption = Value
        End Set
    End Property

    ' the value of showing reference line
    Friend Property ShowReferenceLine() As Boolean
        Get
            Return _showReferenceLine
        End Get
        Set(ByVal Value As Boolean)
            _showReferenceLine = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list; adding or removing groups changes what SaveSettings writes.
    ''' </summary>
    Friend Property CutStack() As ArrayList
        Get
            Return _cutStack
        End Get
        Set(ByVal Value As ArrayList)
            _cutStack = Value
        End Set
    End Property

    Friend Property BlankSubtractionEnabled() As Boolean Implements IAdjustmentSettings.BlankSubtractionEnabled
        Get
            Return _blankSubtractionEnabled
        End Get
        Set(ByVal Value As Boolean)
            _blankSubtractionEnabled = Value
        End Set
    End Property

    Friend Property BlankSubtractionMode() As BlankSubtractionMode Implements IAdjustmentSettings.BlankSubtractionMode
        Get
            Return _blankSubtractionMode
        End Get
        Set(ByVal Value As BlankSubtractionMode)
            _blankSubtractionMode = Value
        End Set
    End Property

    Friend Property BlankSubtractionType() As BlankSubtractionType Implements IAdjustmentSettings.BlankSubtractionType
        Get
            Return _blankSubtractionType
        End Get
        Set(ByVal Value As BlankSubtractionType)
            _blankSubtractionType = Value
        End Set
    End Property

    Friend Property BlankType() As BlankType Implements IAdjustmentSettings.BlankType
        Get
            Return _blankType
        End Get
        Set(ByVal Value As BlankType)
            _blankType = Value
        End Set
    End Property

    Private _blankType As BlankType

    Friend Property BlankSample() As String Implements IAdjustmentSettings.BlankSample
        Get
            Return _blankSample
        End Get
        Set(ByVal Value As String)
            _blankSample = Value
        End Set
    End Property

    Private _blankSample As String

    ''' <summary>
    ''' Only the reference is read-only; callers can still change the contents of the returned list.
    ''' </summary>
    Friend ReadOnly Property Cycles() As ArrayList Implements IAdjustmentSettings.Cycles
        Get
            Return _cycles
        End Get
    End Property


    ' the value of x-reportpoint name
    Friend Property XReportPointName() As String Implements IAdjustmentSettings.XReportPointName
        Get
            Return _xReportPointName
        End Get
        Set(ByVal Value As String)
            _xReportPointName = Value
        End Set
    End Property

    ' the value of y-reportpoint name
    Friend Property YReportPointName() As String Implements IAdjustmentSettings.YReportPointName
        Get
            Return _yReportPointName
        End Get
        Set(ByVal Value As String)
            _yReportPointName = Value
        End Set
    End Property

    ' the value of y2-reportpoint name
    Friend Property Y2ReportPointName() As String Implements IAdjustmentSettings.Y2ReportPointName
        Get
            Return _y2ReportPointName
        End Get
        Set(ByVal Value As String)
            _y2ReportPointName = Value
        End Set
    End Property

    ' the value of x-injection event
    Friend Property XInjectionEvent() As InjectionEventType Implements IAdjustmentSettings.XInjectionEvent
        Get
            Return _xInjectionEvent
        End Get
        Set(ByVal Value As InjectionEventType)
            _xInjectionEvent = Value
        End Set
    End Property

    ' the value of y-injection event
    Friend Property YInjectionEvent() As InjectionEventType Implements IAdjustmentSettings.YInjectionEvent
        Get
            Return _yInjectionEvent
        End Get
        Set(ByVal Value As InjectionEventType)
            _yInjectionEvent = Value
        End Set
    End Property

    ' the value of y2-injection event
    Friend Property Y2InjectionEvent() As InjectionEventType Implements IAdjustmentSettings.Y2InjectionEvent
        Get
            Return _y2InjectionEvent
        End Get
        Set(ByVal Value As InjectionEventType)
            _y2InjectionEvent = Value
        End Set
    End Property

    ' the value of x-injection name
    Friend Property XInjectionName() As String Implements IAdjustmentSettings.XInjectionName
        Get
            Return _xInjectionName
        End Get
        Set(ByVal Value As String)
            _xInjectionName = Value
        End Set
    End Property

    ' the value of y-injection name
    Friend Property YInjectionName() As String Implements IAdjustmentSettings.YInjectionName
        Get
            Return _yInjectionName
        End Get
        Set(ByVal Value As String)
            _yInjectionName = Value
        End Set
    End Property

    ' the value of y2-injection name
    Friend Property Y2InjectionName() As String Implements IAdjustmentSettings.Y2InjectionName
        Get
            Return _y2InjectionName
        End Get
        Set(ByVal Value As String)
            _y2InjectionName = Value
        End Set
    End Property

    ' the value of x-adjustment type
    Friend Property XAdjustmentType() As SensorgramAdjustmentType Implements IAdjustmentSettings.XAdjustmentType
        Get
            Return _xAdjustmentType
        End Get
        Set(ByVal Value As SensorgramAdjustmentType)
            _xAdjustmentType = Value
        End Set
    End Property

    ' the value of y-adjustment type
    Friend Property YAdjustmentType() As SensorgramAdjustmentType Implements IAdjustmentSettings.YAdjustmentType
        Get
            Return _yAdjustmentType
        End Get
        Set(ByVal Value As SensorgramAdjustmentType)
            _yAdjustmentType = Value
        End Set
    End Property

    ' the value of y2-adjustment type
    Friend Property Y2AdjustmentType() As SensorgramAdjustmentType Implements IAdjustmentSettings.Y2AdjustmentType
        Get
            Return _y2AdjustmentType
        End Get
        Set(ByVal Value As SensorgramAdjustmentType)
            _y2AdjustmentType = Value
        End Set
    End Property

    Friend Property BlankSubCurveName() As String Implements IAdjustmentSettings.BlankSubCurveName
        Get
            Return _blankSubCurveName
        End Get
        Set(ByVal Value As String)
            _blankSubCurveName = Value
        End Set
    End Property

    ' blank subtraction related
    Friend Property BlankSubCycleName() As String Implements IAdjustmentSettings.BlankSubCycleName
        Get
            Return _blankSubCycleName
        End Get
        Set(ByVal Value As String)
            _blankSubCycleName = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the live list; a setter replaces it, and later calls of LoadSettings or
    ''' VerifyPerformance clear and refill the new one.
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
    ''' Same live-list rule as for the selected cycles; VerifySettings may clear and refill this
    ''' list.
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
    ''' Builds a new copy on each call, casting every element to String; changes to the copy never
    ''' reach _selectedCurveNames.
    ''' </summary>
    Friend ReadOnly Property SelectedCurveNamesAsListOfString() As List(Of String)
        Get
            Dim l As New List(Of String)
            Dim s As String
            For Each s In _selectedCurveNames
                l.Add(s)
            Next
            Return l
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
    ''' Replacing the collection changes what SaveSettings writes and what VerifySettings matches
    ''' the opened purposes against.
    ''' </summary>
    Friend Property FilteredCycleASPs() As SortedCollection
        Get
            Return _filteredCycleASPs
        End Get
        Set(ByVal Value As SortedCollection)
            _filteredCycleASPs = Value
        End Set
    End Property


    Friend Property ShowCustomCaption() As Boolean
        Get
            Return _showCustomCaption
        End Get
        Set(ByVal Value As Boolean)
            _showCustomCaption = Value
        End Set
    End Property

    Friend Property CustomCaption() As String
        Get
            Return _customCaption
        End Get
        Set(ByVal Value As String)
            _customCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Used only by the preview when the system caption is shown; SaveSettings does not store it.
    ''' </summary>
    Friend Property SystemCaption() As String
        Get
            Return _systemCaption
        End Get
        Set(ByVal Value As String)
            _systemCaption = Value
        End Set
    End Property

    Private _systemCaption As String

#End Region

End Class
