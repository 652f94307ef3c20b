' Holds the settings of one binding-analysis bar chart: the selected curves, report points and
' cycles, the response type, grouping, coloring, the column-label flag and one color map per
' category. LoadSettings reads these from XML, but keeps curves as curve type and index pairs in
' temporary lists. VerifySettings must run afterwards: it turns those pairs into curve names
' through a DataReader and checks curves and report points against the current data. SaveSettings
' writes the same elements back, taking each curve's type and index from the reader. The
' concentration unit is worked out from the result files on first use and then cached.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.XmlManagement

Imports System
Imports System.Drawing
Imports System.Collections
Imports System.Xml

Public Class BindingAnalysisSettings
#Region "Constants"
  ''' <summary>
  ''' Friend string labels for the grouping and coloring categories and the two response types; no
  ''' member of this class reads them.
  ''' </summary>
  Friend Const CURVE As String = "Curve"
  Friend Const FILE As String = "File"
  Friend Const FILE_AND_CYCLE As String = "File and Cycle"
  Friend Const CYCLE As String = "Cycle"
  Friend Const REPORT_POINT As String = "Report Point"
  Friend Const SAMPLE_NAME As String = "Sample Name"
  Friend Const CONC As String = "Concentration"
  Friend Const ASSAY_STEP_PURPOSE As String = "Cycle Purpose"
  Friend Const _ABSOLUTE_RESPONSE As String = "Absolute Response"
  Friend Const _RELATIVE_RESPONSE As String = "Relative Response"

  ''' <summary>
  ''' LoadSettings and SaveSettings must agree on these element names. SaveSettings builds the root
  ''' and section tags from literal strings that equal these constants, so renaming a constant also
  ''' means changing the matching literal.
  ''' </summary>
  Private Const _BARCHART__XML_SECTION As String = "BindingAnalysisDefinition"
  Private Const _BARCHART_EVAL_ITEM_NAME_XML_NODE As String = "BindingAnalysisName"
  Private Const _RESPONSE_TYPE_XML_NODE As String = "ResponseType"
  Private Const _GROUP_BY_XML_NODE As String = "GroupBy"
  Private Const _COLOR_BY_XML_NODE As String = "ColorBy"

  Private Const _SELECTED_CURVES_XML_NODE_SECTION As String = "SelectedCurvesSection"
  Private Const _SELECTED_CURVES_XML_NODE As String = "SelectedCurve"
  ''' <summary>
  ''' Type and index nodes inside this section carry a 1-based suffix, so the first pair is stored
  ''' as CurveType1 and CurveIndex1.
  ''' </summary>
  Private Const _SELECTED_CURVE_TYPES_AND_INDEXES_XML_SECTION As String = "SelectedCurveTypesAndIndexes"
  Private Const _CURVE_NAMES_XML_NODE As String = "CurveName"
  Private Const _CURVE_TYPE_XML_NODE As String = "CurveType"
  Private Const _CURVE_INDEX_XML_NODE As String = "CurveIndex"
  Private Const _SELECTED_REPORT_POINTS_XML_NODE_SECTION As String = "SelectedReportPointsSection"
  Private Const _SELECTED_REPORT_POINTS_XML_NODE As String = "SelectedReportPoint"
  Private Const _SELECTED_CYCLES_XML_NODE_SECTION As String = "SelectedCyclesSection"
  Private Const _SELECTED_CYCLES_XML_NODE As String = "SelectedCycle"
  ''' <summary>
  ''' LoadSettings and SaveSettings both use this spelling, so changing it would leave column-label
  ''' flags that were saved earlier unread.
  ''' </summary>
  Private Const _SHOW_COLUMN_LABLES_XML_NODE As String = "ShowColumnLables"
#End Region

  ''' <summary>
  ''' Placeholders that VerifySettings replaces with String.Replace in the error templates below.
  ''' </summary>
  Private Const _BARCHART_NAME As String = "<BARCHART_NAME>"
  Private Const _REPORTPOINT_NAME As String = "<REPORTPOINT_NAME>"

  ''' <summary>
  ''' Chr(13) &amp; Chr(10) puts the cause on a second line under the failing chart's name.
  ''' </summary>
  Private Const _ERROR_MESSAGE_CURVE_TYPE_MISSING As String = "Failed to create Bar Chart '<BARCHART_NAME>'." & Chr(13) & Chr(10) & _
   "The specified curve type does not exist."
  Private Const _ERROR_MESSAGE_RPT_MISSING As String = "Failed to create Bar Chart '<BARCHART_NAME>'." & Chr(13) & Chr(10) & _
    "The specified report point '<REPORTPOINT_NAME>' does not exist."

#Region "Constructor, private variables and properties"
  ''' <summary>
  ''' The reader is kept so that ConcentrationUnit can query the result files later.
  ''' _titrationConcColumns stays Nothing until a caller sets it.
  ''' </summary>
  Public Sub New(ByVal barChartName As String, ByVal reader As DataReader)
    _reader = reader
    _barChartName = barChartName
    _variables = New VariableItems
    _selectedCurves = New ArrayList()
    _selectedReportPoints = New ArrayList()
    _selectedCycles = New ArrayList
    _curveAndColorDict = New Dictionary(Of String, Color)
    _fileAndCycleAndColorDict = New Dictionary(Of String, Color)
    _fileAndColorDict = New Dictionary(Of String, Color)
    _cycleAndColorDict = New Dictionary(Of String, Color)
    _samplenameAndColorDict = New Dictionary(Of String, Color)
    _reportPointAndColorDict = New Dictionary(Of String, Color)
    _concAndColorDict = New Dictionary(Of String, Color)
    _assayStepPurposeAndColorDict = New Dictionary(Of String, Color)
  End Sub

  Private _reader As DataReader
  Private _barChartName As String
  Private _selectedCurves As ArrayList
  Private _selectedReportPoints As ArrayList
  Private _selectedCycles As ArrayList
  ''' <summary>
  ''' Parallel lists in which the same index describes one curve. LoadSettings appends to them and
  ''' VerifySettings reads them, and nothing in this class clears them, so a second LoadSettings
  ''' call adds to the earlier entries.
  ''' </summary>
  Private _selectedCurveTypeList As ArrayList = New ArrayList() '- temporary while processing the settings
  Private _selectedCurveIndexList As ArrayList = New ArrayList() '- temporary while processing the settings
  Private _responseType As String
  Private _groupBy As GroupBy
  ''' <summary>
  ''' Each map links a category value, in string form, to the color drawn for it. This class only
  ''' stores the maps and never fills them.
  ''' </summary>
  Private _curveAndColorDict As Dictionary(Of String, Color) = New Dictionary(Of String, Color)
  Private _fileAndCycleAndColorDict As Dictionary(Of String, Color) = New Dictionary(Of String, Color)
  Private _fileAndColorDict As Dictionary(Of String, Color) = New Dictionary(Of String, Color)
  Private _cycleAndColorDict As Dictionary(Of String, Color) = New Dictionary(Of String, Color)
  Private _samplenameAndColorDict As Dictionary(Of String, Color) = New Dictionary(Of String, Color)
  Private _reportPointAndColorDict As Dictionary(Of String, Color) = New Dictionary(Of String, Color)
  Private _concAndColorDict As Dictionary(Of String, Color) = New Dictionary(Of String, Color)
  Private _assayStepPurposeAndColorDict As Dictionary(Of String, Color) = New Dictionary(Of String, Color)
  Private _showColumnLabels As Boolean = False
  Private _colorBy As ColorBy
  Private _openedFromMethod As Boolean = False
  Private _variables As VariableItems
  ''' <summary>
  ''' An empty string means the unit has not been worked out yet. After the first computation the
  ''' value is never empty again.
  ''' </summary>
  Private _concUnit As String = ""
  Private _titrationConcColumns As ArrayList
  Private _hasConcColumn As Boolean = False

  ''' <summary>
  ''' These collection properties hand out the live list rather than a copy. Changing the returned
  ''' list changes these settings, and VerifySettings relies on that when it prunes curves through
  ''' barChartInstance.Settings.
  ''' </summary>
  Friend Property SelectedCurves() As ArrayList
        Get
            Return _selectedCurves
        End Get
        Set(ByVal Value As ArrayList)
            _selectedCurves = Value
        End Set
    End Property

  Friend Property SelectedReportPoints() As ArrayList
        Get
            Return _selectedReportPoints
        End Get
        Set(ByVal Value As ArrayList)
            _selectedReportPoints = Value
        End Set
    End Property

  Friend Property SelectedCycles() As ArrayList
    Get
      Return _selectedCycles
    End Get
    Set(ByVal Value As ArrayList)
      _selectedCycles = Value
    End Set
  End Property

  Friend Property BarChartName() As String
    Get
      Return _barChartName
    End Get
    Set(ByVal value As String)
      _barChartName = value
    End Set
  End Property

  Friend Property GroupBy() As GroupBy
    Get
      Return _groupBy
    End Get
    Set(ByVal value As GroupBy)
      _groupBy = value
    End Set
  End Property

  Friend Property ColorBy() As ColorBy
    Get
      Return _colorBy
    End Get
    Set(ByVal value As ColorBy)
      _colorBy = value
    End Set
  End Property

  Friend Property ResponseType() As String
    Get
      Return _responseType
    End Get
    Set(ByVal value As String)
      _responseType = value
    End Set
  End Property

  Friend Property CurveAndColorDict() As Dictionary(Of String, Color)
    Get
      Return _curveAndColorDict
    End Get
    Set(ByVal value As Dictionary(Of String, Color))
      _curveAndColorDict = value
    End Set
  End Property

  Friend Property FileAndCycleAndColorDict() As Dictionary(Of String, Color)
    Get
      Return _fileAndCycleAndColorDict
    End Get
    Set(ByVal value As Dictionary(Of String, Color))
      _fileAndCycleAndColorDict = value
    End Set
  End Property

  Friend Property FileAndColorDict() As Dictionary(Of String, Color)
    Get
      Return _fileAndColorDict
    End Get
    Set(ByVal value As Dictionary(Of String, Color))
      _fileAndColorDict = value
    End Set
  End Property

  Friend Property CycleAndColorDict() As Dictionary(Of String, Color)
    Get
      Return _cycleAndColorDict
    End Get
    Set(ByVal value As Dictionary(Of String, Color))
      _cycleAndColorDict = value
    End Set
  End Property

  Friend Property SampleNameAndColorDict() As Dictionary(Of String, Color)
    Get
      Return _samplenameAndColorDict
    End Get
    Set(ByVal value As Dictionary(Of String, Color))
      _samplenameAndColorDict = value
    End Set
  End Property

  Friend Property ReportPointAndColorDict() As Dictionary(Of String, Color)
    Get
      Return _reportPointAndColorDict
    End Get
    Set(ByVal value As Dictionary(Of String, Color))
      _reportPointAndColorDict = value
    End Set
  End Property

  Friend Property ConcAndColorDict() As Dictionary(Of String, Color)
    Get
      Return _concAndColorDict
    End Get
    Set(ByVal value As Dictionary(Of String, Color))
      _concAndColorDict = value
    End Set
  End Property

  Friend Property AssayStepPurposeAndColorDict() As Dictionary(Of String, Color)
    Get
      Return _assayStepPurposeAndColorDict
    End Get
    Set(ByVal value As Dictionary(Of String, Color))
      _assayStepPurposeAndColorDict = value
    End Set
  End Property

  Friend Property ShowColumnLabels() As Boolean
    Get
      Return _showColumnLabels
    End Get
    Set(ByVal value As Boolean)
      _showColumnLabels = value
    End Set
  End Property

  Friend Property OpenedFromMethod() As Boolean
    Get
      Return _openedFromMethod
    End Get
    Set(ByVal value As Boolean)
      _openedFromMethod = value
    End Set
  End Property

  Friend ReadOnly Property Variables() As VariableItems
    Get
      Return _variables
    End Get
  End Property

  ''' <summary>
  ''' The unit is computed once and then cached. With no result files the loop in UpdateConcUnit
  ''' never runs, so the cached value becomes "()".
  ''' </summary>
  Friend ReadOnly Property ConcentrationUnit() As String
    Get
      If _concUnit = "" Then
        UpdateConcUnit()
      End If
      Return _concUnit
    End Get
  End Property

  ''' <summary>
  ''' Takes the unit of file 1 and compares it with each later file (indexes are 1-based), then
  ''' wraps the result in parentheses. For example, files giving "nM" and "nM" produce "(nM)"; if a
  ''' third file gives "µM", the loop stops and the result is "(Units vary)".
  ''' </summary>
  Private Sub UpdateConcUnit()
    Dim resultFileString As String
    Dim numFiles As Integer = _reader.NumberOfResultFiles
    For fileIndex As Integer = 1 To numFiles
      If fileIndex = 1 Then
        _concUnit = _reader.GetConcentrationUnit(fileIndex, Nothing)
      Else
        resultFileString = _reader.GetConcentrationUnit(fileIndex, Nothing)
        If (_concUnit <> resultFileString) Then
          _concUnit = "Units vary"
          Exit For
        End If
      End If
    Next
    _concUnit = "(" & _concUnit & ")"
  End Sub

  Friend Property TitrationConcColumns() As ArrayList
    Get
      Return _titrationConcColumns
    End Get
    Set(value As ArrayList)
      _titrationConcColumns = value
    End Set
  End Property

  Friend Property HasConcColumn() As Boolean
    Get
      Return _hasConcColumn
    End Get
    Set(value As Boolean)
      _hasConcColumn = value
    End Set
  End Property
#End Region

  Friend Sub LoadSettings(ByVal section As XmlSection, opendFromTemplate As Boolean)
    Dim settingSection As XmlSection = section.GetSection(_BARCHART__XML_SECTION)
    Dim settingChildSection As XmlSection
    Dim settingChildNode As XmlNode

    Dim nameAndResultFileSection As New XmlSection(settingSection.GetNode(_BARCHART_EVAL_ITEM_NAME_XML_NODE))
    _barChartName = nameAndResultFileSection.GetString()

    ' Load Response Type
    nameAndResultFileSection = New XmlSection(settingSection.GetNode(_RESPONSE_TYPE_XML_NODE))
    _responseType = nameAndResultFileSection.GetString()

    ' Load Group By
    nameAndResultFileSection = New XmlSection(settingSection.GetNode(_GROUP_BY_XML_NODE))
    ' A blank GroupBy falls back to Cycle. The ignore-case argument to Enum.Parse is the current
    ' _groupBy converted to Boolean, so matching ignores case only when that value is nonzero. An
    ' unknown name throws ArgumentException.
    If nameAndResultFileSection.GetString.Trim <> "" Then
      _groupBy = CType([Enum].Parse(GetType(GroupBy), nameAndResultFileSection.GetString, CBool(Me.GroupBy)), GroupBy)
    Else
      _groupBy = GroupBy.Cycle
    End If

    ' Load Color By
    nameAndResultFileSection = New XmlSection(settingSection.GetNode(_COLOR_BY_XML_NODE))
    ' The same parsing rule applies here, and a blank value falls back to ColorBy.Curve.
    If nameAndResultFileSection.GetString.Trim <> "" Then
      _colorBy = CType([Enum].Parse(GetType(ColorBy), nameAndResultFileSection.GetString, CBool(Me.ColorBy)), ColorBy)
    Else
      _colorBy = ColorBy.Curve
    End If

    ' Load Show Column Labels
    Dim showColumnLabelsStr As String = settingSection.GetString(_SHOW_COLUMN_LABLES_XML_NODE)
    ' A missing or blank flag keeps the current value, which is False by default. Any text other
    ' than True or False, in any case, makes Boolean.Parse throw FormatException.
    If showColumnLabelsStr IsNot Nothing AndAlso showColumnLabelsStr.Trim <> "" Then
      _showColumnLabels = Boolean.Parse(showColumnLabelsStr.Trim)
    End If

    ' Load selected curve types and cruve indexes
    settingChildSection = settingSection.GetSection(_SELECTED_CURVE_TYPES_AND_INDEXES_XML_SECTION)
    If Not settingChildSection Is Nothing Then
      Dim j As Integer = 1
      Dim selectedCurveType As CurveType
      Dim curveIndex As Integer
      Dim curveTypeStr As String
      ' Reads CurveType1/CurveIndex1, then CurveType2/CurveIndex2, and so on, stopping at the
      ' first CurveTypeN that is absent. A gap therefore ends the list: with entries 1, 2 and 4,
      ' only two pairs are loaded. A type name that is not part of the enum throws.
      While (True)
        curveTypeStr = settingChildSection.GetString(_CURVE_TYPE_XML_NODE & j)
        If curveTypeStr Is Nothing Then Exit While
        selectedCurveType = CType([Enum].Parse(GetType(CurveType), curveTypeStr), CurveType)
        curveIndex = settingChildSection.GetInteger(_CURVE_INDEX_XML_NODE & j)
        _selectedCurveTypeList.Add(selectedCurveType)
        _selectedCurveIndexList.Add(curveIndex)
        j += 1
      End While
    End If

    ' Load selected curves
    settingChildSection = settingSection.GetSection(_SELECTED_CURVES_XML_NODE_SECTION)
    If Not settingChildSection Is Nothing Then
      ' Child nodes are taken in document order whatever their numeric suffix is. Empty curve
      ' names are skipped here, unlike the report point and cycle sections below.
      For Each settingChildNode In settingChildSection.GetChildNodes("")
        nameAndResultFileSection = New XmlSection(settingChildNode)
        If nameAndResultFileSection.GetString() <> "" Then
          _selectedCurves.Add(nameAndResultFileSection.GetString())
        End If
      Next
    End If

    ' Load selected report points
    settingChildSection = settingSection.GetSection(_SELECTED_REPORT_POINTS_XML_NODE_SECTION)
    If Not settingChildSection Is Nothing Then
      ' Empty values are kept here, so a blank report point remains in the list and is later
      ' reported as missing by VerifySettings.
      For Each settingChildNode In settingChildSection.GetChildNodes("")
        nameAndResultFileSection = New XmlSection(settingChildNode)
        _selectedReportPoints.Add(nameAndResultFileSection.GetString())
      Next
    End If

    ' Load selected cycles
    settingChildSection = settingSection.GetSection(_SELECTED_CYCLES_XML_NODE_SECTION)
    If Not settingChildSection Is Nothing Then
      For Each settingChildNode In settingChildSection.GetChildNodes("")
        nameAndResultFileSection = New XmlSection(settingChildNode)
        _selectedCycles.Add(nameAndResultFileSection.GetString())
      Next
    End If
  End Sub

  ''' <summary>
  ''' Returns True when the chart definition has to be rebuilt. Each problem found overwrites
  ''' message, so only the last one is passed back.
  ''' </summary>
  Friend Function VerifySettings(defaultTemplate As Boolean, reader As DataReader, barChartInstance As BindingAnalysis, ByRef message As String) As Boolean
    Dim newBarChartDefinitionNeeded As Boolean = False
    Dim curveName As String
    Dim curveNames As New List(Of String)
    Dim reportPointName As String
    Dim reportPointNames As New List(Of String)
    Dim curveIsMissing As Boolean
    Dim reportPointIsMissing As Boolean
    Dim i As Integer
    Dim barChartCurveName As String
    Dim dataSelection As New DataSelection()

    newBarChartDefinitionNeeded = False
    ' The curve names loaded from XML are discarded and rebuilt from the stored type/index pairs,
    ' so the names follow the current data. A pair the reader cannot resolve is left out and flags
    ' the chart.
    _selectedCurves.Clear()
    For i = 0 To _selectedCurveIndexList.Count - 1
      barChartCurveName = ""
      curveIsMissing = False
      If Not reader.GetCurveName(CType(_selectedCurveTypeList(i), CurveType), CInt(_selectedCurveIndexList(i)), barChartCurveName) Then
        curveIsMissing = True
      End If
      If curveIsMissing Then
        message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(_BARCHART_NAME, _barChartName)
        newBarChartDefinitionNeeded = True
      Else
        dataSelection.AddCurve(barChartCurveName)
        _selectedCurves.Add(barChartCurveName)
      End If
    Next i

    ' Collects every curve available in the data. If there are none the chart is flagged;
    ' otherwise the selected curves that no longer exist are removed from the given chart's
    ' settings.
    For Each curveName In reader.CurveNames()
      curveNames.Add(curveName)
    Next
    If curveNames.Count = 0 Then
      message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(_BARCHART_NAME, _barChartName)
      newBarChartDefinitionNeeded = True
    Else
      Dim removeList As New List(Of String)
      For Each curveName In barChartInstance.Settings.SelectedCurves
        If Not curveNames.Contains(curveName) Then
          removeList.Add(curveName)
        End If
      Next
      ' Removal happens in a separate pass because removing items from an ArrayList while a For
      ' Each loop walks it throws InvalidOperationException.
      For Each curveName In removeList
        barChartInstance.Settings.SelectedCurves.Remove(curveName)
      Next
      ' If nothing survives, the first available curve is selected. For example, saved curves that
      ' are all gone, with data curves "A" and "B", leave the selection as ["A"].
      If barChartInstance.Settings.SelectedCurves.Count = 0 Then
        barChartInstance.Settings.SelectedCurves.Add(curveNames(0))
      End If
    End If

    For Each reportPointName In barChartInstance.ListOfReportPointNames()
      reportPointNames.Add(reportPointName)
    Next

    ' Missing report points are only reported and are not removed from the selection. With two
    ' missing points, message names the second one.
    For Each reportPointName In barChartInstance.Settings.SelectedReportPoints
      reportPointIsMissing = False
      If Not reportPointNames.Contains(reportPointName) Then
        reportPointIsMissing = True
      End If
      If reportPointIsMissing Then
        message = _ERROR_MESSAGE_RPT_MISSING.Replace(_BARCHART_NAME, _barChartName).Replace(_REPORTPOINT_NAME, reportPointName)
        newBarChartDefinitionNeeded = True
      End If
    Next
    Return newBarChartDefinitionNeeded
  End Function

  ''' <summary>
  ''' Builds a complete BindingAnalysisDefinition section and appends it to section, which is where
  ''' LoadSettings looks for it. The stored name comes from the barChartName argument, not from
  ''' _barChartName.
  ''' </summary>
  Friend Sub SaveSettings(ByVal section As XmlSection, barChartName As String, reader As DataReader, isTemplate As Boolean)
    Dim _settingsSection As XmlSection = New XmlSection("<BindingAnalysisDefinition></BindingAnalysisDefinition>")
    _settingsSection.AddChildNode(_BARCHART_EVAL_ITEM_NAME_XML_NODE, barChartName, XmlSectionValueNodeType.Attribute)
    _settingsSection.AddChildNode(_RESPONSE_TYPE_XML_NODE, _responseType, XmlSectionValueNodeType.String)
    _settingsSection.AddChildNode(_GROUP_BY_XML_NODE, _groupBy.ToString, XmlSectionValueNodeType.String)
    _settingsSection.AddChildNode(_COLOR_BY_XML_NODE, _colorBy.ToString, XmlSectionValueNodeType.String)
    _settingsSection.AddChildNode(_SHOW_COLUMN_LABLES_XML_NODE, _showColumnLabels.ToString, XmlSectionValueNodeType.String)

    ' Nodes are numbered SelectedCurve1..N, but LoadSettings reads them back by child order and
    ' ignores the numbers.
    Dim currentSection As XmlSection = New XmlSection("<SelectedCurvesSection></SelectedCurvesSection>")
    Dim i As Integer = 1
    For Each curveName As String In _selectedCurves
      currentSection.AddChildNode(_SELECTED_CURVES_XML_NODE & i, curveName, XmlSectionValueNodeType.String)
      i += 1
    Next
    _settingsSection.AddChildSection(currentSection)

    currentSection = New XmlSection("<SelectedCurveTypesAndIndexes></SelectedCurveTypesAndIndexes>")
    i = 1
    Dim savedCurveType As CurveType
    Dim index As Integer
    ' For each selected name, the reader supplies its curve type and index. _selectedCurves(i - 1)
    ' is the same item as the loop variable. These pairs are what VerifySettings later turns back
    ' into names, so the written type name must be one that Enum.Parse in LoadSettings accepts.
    For Each curveName As String In _selectedCurves
      reader.GetCurveTypeAndIndex(_selectedCurves(i - 1), savedCurveType, index)
      currentSection.AddChildNode(_CURVE_TYPE_XML_NODE & i, FirstDeclaredName(savedCurveType), XmlSectionValueNodeType.String)
      currentSection.AddChildNode(_CURVE_INDEX_XML_NODE & i, index)
      i += 1
    Next
    _settingsSection.AddChildSection(currentSection)

    ' Report points and cycles are written as plain strings in list order, and an empty list still
    ' writes its empty section.
    currentSection = New XmlSection("<SelectedReportPointsSection></SelectedReportPointsSection>")
    i = 1
    Dim reportPoint As String
    For Each reportPoint In _selectedReportPoints
      currentSection.AddChildNode(_SELECTED_REPORT_POINTS_XML_NODE & i, reportPoint, XmlSectionValueNodeType.String)
      i += 1
    Next
    _settingsSection.AddChildSection(currentSection)

    currentSection = New XmlSection("<SelectedCyclesSection></SelectedCyclesSection>")
    i = 1
    For Each cycleName As String In _selectedCycles
      currentSection.AddChildNode(_SELECTED_CYCLES_XML_NODE & i, cycleName, XmlSectionValueNodeType.String)
      i += 1
    Next
    _settingsSection.AddChildSection(currentSection)

    section.AddChildSection(_settingsSection)
  End Sub

  ''' <summary>
  ''' Builds a read-only text summary of the settings. Curves are shown by the reader's descriptive
  ''' name, while report points and cycles appear as stored.
  ''' </summary>
  Friend Function SaveSettingsPreview(ByVal name As String, ByVal dataReader As DataReader) As String
    Dim previewGenerator As New EvalItemPreviewGenerator()

    previewGenerator.AddUnderlinedRow("Bar Chart: '" + name + "'")
    previewGenerator.AddRow("Group by:", Me.GroupBy.ToString())
    previewGenerator.AddRow("Color by:", Me.ColorBy.ToString())
    previewGenerator.AddRow("Response type:", Me.ResponseType)
    previewGenerator.AddEmptyRow()

    previewGenerator.AddRow("Selected curves")
    ' An empty selection writes only the heading, followed by the next blank row.
    For Each hitItemString As String In SelectedCurves
      previewGenerator.AddIndentedRow(dataReader.GetDescriptiveCurveName(hitItemString))
    Next

    previewGenerator.AddEmptyRow()
    previewGenerator.AddRow("Selected report points:")
    For Each reportPointString As String In SelectedReportPoints
      previewGenerator.AddIndentedRow(reportPointString)
    Next

    previewGenerator.AddEmptyRow()
    previewGenerator.AddRow("Selected cycles:")
    For Each cycleString As String In SelectedCycles
      previewGenerator.AddIndentedRow(cycleString)
    Next

    Return previewGenerator.ToString()
  End Function
End Class
