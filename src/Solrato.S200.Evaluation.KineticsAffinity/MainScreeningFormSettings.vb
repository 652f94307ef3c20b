' Holds the layout state of a form (the selected sample, two active tabs, five expanders and a
' chart flag) and writes it to and reads it back from an XmlSection tree. Save nests an optional
' selected-sample child and an always-present areas child under the caller's section. The
' XmlSection constructor reads the same two children back and hands the areas child to LoadAreas,
' which mirrors SaveAreas element by element. ExpanderSetting and TabControlSetting are small
' mutable holders owned by the form settings and exposed through properties.
Imports System.Xml
Imports Solrato.XmlManagement
Imports Solrato.S200.Evaluation.Shared

''' <summary>
''' Seven of the nine properties map onto IDetailsViewSettings; SelectedSample and
''' MasterViewTabSetting are reachable only through this class.
''' </summary>
Public Class MainScreeningFormSettings
    Implements IDetailsViewSettings

#Region " Constants "

    ''' <summary>
    ''' Element names used under the caller's section and under the areas section; Save and the
    ''' loading code must use the same constant for each element, or a saved value is not found
    ''' again.
    ''' </summary>
    Private Const _SELECTED_SAMPLE_NODE As String = "selectedSample"
    Private Const _AREAS_NODE As String = "areas"
    Private Const _MASTER_VIEW_TAB_NODE As String = "masterViewTab"
    Private Const _SENSORGRAM_EXPANDER_NODE As String = "sensorgramExpander"
    Private Const _BLANKS_EXPANDER_NODE As String = "blanksExpander"
    Private Const _CONCENTRATION_RESPONSE_EXPANDER_NODE As String = "concentrationResponseExpander"
    Private Const _INCLUDED_CURVES_EXPANDER_NODE As String = "includedCurvesExpander"
    Private Const _REPORT_RESULT_EXPANDER_NODE As String = "reportResultExpander"
    Private Const _REPORT_RESULT_TAB_NODE As String = "reportResultTab"

    ''' <summary>
    ''' The constant on the second line names an attribute, not an element, inside the
    ''' displayResultSettings element.
    ''' </summary>
    Private Const _DISPLAY_RESULT_SETTINGS_NODE As String = "displayResultSettings"
    Private Const _DISPLAY_RESULT_INDICATORS As String = "displayResultIndicators"

    ''' <summary>
    ''' Tab identifiers stored as plain strings in TabControlSetting.ActiveTab.
    ''' </summary>
    Private Const _SAMPLES_VIEW As String = "samplesTab"
    Private Const _RANKING_VIEW As String = "rankingTab"
    Private Const _RESULT_TAB As String = "resultsTab"
    Private Const _REPORT_TAB As String = "reportTab"
    Private Const _PARAMETERS_TAB As String = "parametersTab"

#End Region

#Region " Fields "

    ''' <summary>
    ''' Nothing until set or loaded; while Nothing, Save writes no selectedSample element.
    ''' </summary>
    Private _SelectedSample As SampleDictionaryKey
    ''' <summary>
    ''' Each holder is created here, so the properties return an object even when the XmlSection
    ''' constructor runs without the parameterless defaults.
    ''' </summary>
    Private _MasterViewTabSetting As New TabControlSetting
    Private _SensorgramExpanderSetting As New ExpanderSetting
    Private _BlanksExpanderSetting As New ExpanderSetting
    Private _ConcentrationResponceExpanderSettings As New ExpanderSetting
    Private _IncludedCurvesExpanderSettings As New ExpanderSetting
    Private _ReportResultExpanderSettings As New ExpanderSetting
    Private _ReportResultTabSetting As New TabControlSetting
    Private _DisplayResultIndicatorsInChart As Boolean


#End Region

#Region " Constructors "

    ''' <summary>
    ''' Defaults for a form with no saved state: samples tab and results tab active, the first three
    ''' expanders open, the included-curves and report-result expanders closed, and indicators
    ''' shown.
    ''' </summary>
    Public Sub New()
        MyClass.MasterViewTabSetting.ActiveTab = MainScreeningFormSettings._SAMPLES_VIEW

        MyClass.SensorgramExpanderSetting.IsExpanded = True
        MyClass.BlanksExpanderSetting.IsExpanded = True
        MyClass.ConcentrationResponceExpanderSettings.IsExpanded = True
        MyClass.IncludedCurvesExpanderSettings.IsExpanded = False
        MyClass.ReportResultExpanderSettings.IsExpanded = False
        MyClass.ReportResultTabSetting.ActiveTab = MainScreeningFormSettings._RESULT_TAB
        MyClass.DisplayResultIndicatorsInChart = True
    End Sub

    ''' <summary>
    ''' Chains to MyBase.New, not to the parameterless constructor, so the defaults set there are
    ''' not applied. A value the XML does not supply keeps its field initializer. Expanders stay
    ''' closed, ActiveTab stays Nothing and the chart flag stays False.
    ''' </summary>
    Public Sub New(ByVal section As XmlManagement.XmlSection)
        MyBase.New()
        If section Is Nothing Then
            Throw New ArgumentNullException("section")
        End If

        ' A missing selectedSample child leaves SelectedSample as Nothing, matching what Save
        ' writes when no sample is selected.
        Dim selectedSampleSection As XmlManagement.XmlSection = section.GetSection(MainScreeningFormSettings._SELECTED_SAMPLE_NODE)
        If selectedSampleSection IsNot Nothing Then
            MyClass.SelectedSample = New SampleDictionaryKey(selectedSampleSection)
        End If

        ' Without an areas child, none of the tab, expander or chart settings is read.
        Dim areaSection As XmlManagement.XmlSection = section.GetSection(MainScreeningFormSettings._AREAS_NODE)
        If areaSection IsNot Nothing Then
            LoadAreas(areaSection)
        End If

    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Appends children to the section without clearing it first, so calling Save twice on the same
    ''' section adds the elements twice.
    ''' </summary>
    Public Sub Save(ByVal section As XmlSection)

        If section Is Nothing Then
            Throw New ArgumentNullException("section")
        End If

        ' New elements are created from the same XmlDocument that owns the section, so they can be
        ' added under it.
        Dim doc As XmlDocument = section.Document

        ' Both this element and the areas element are fully filled before being added under the
        ' section.
        If Not MyClass.SelectedSample Is Nothing Then
            Dim selectedSampleSection As XmlSection = Util.CreateSection(MainScreeningFormSettings._SELECTED_SAMPLE_NODE, doc)
            MyClass.SelectedSample.Save(selectedSampleSection)
            section.AddChildSection(selectedSampleSection)
        End If

        Dim areaSection As XmlSection = Util.CreateSection(MainScreeningFormSettings._AREAS_NODE, doc)
        SaveAreas(areaSection)
        section.AddChildSection(areaSection)

    End Sub


#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Writes one child per setting, with a single attribute each. Expanders and the chart flag
    ''' store Booleans; tabs store the ActiveTab string as is.
    ''' </summary>
    Private Sub SaveAreas(ByVal section As XmlManagement.XmlSection)
        Dim doc As XmlDocument = section.Document
        Dim masterViewTabSection As XmlSection = Util.CreateSection(MainScreeningFormSettings._MASTER_VIEW_TAB_NODE, doc)
        ' A Nothing ActiveTab is passed straight to AddAttribute; what that does is decided by
        ' XmlSection.
        masterViewTabSection.AddAttribute("activeTab", MyClass.MasterViewTabSetting.ActiveTab)
        section.AddChildSection(masterViewTabSection)

        Dim sensorgramExpander As XmlSection = Util.CreateSection(MainScreeningFormSettings._SENSORGRAM_EXPANDER_NODE, doc)
        sensorgramExpander.AddAttribute("isExpanded", MyClass.SensorgramExpanderSetting.IsExpanded)
        section.AddChildSection(sensorgramExpander)

        Dim blanksExpander As XmlSection = Util.CreateSection(MainScreeningFormSettings._BLANKS_EXPANDER_NODE, doc)
        blanksExpander.AddAttribute("isExpanded", MyClass.BlanksExpanderSetting.IsExpanded)
        section.AddChildSection(blanksExpander)

        Dim concentrationResponseExpander As XmlSection = Util.CreateSection(MainScreeningFormSettings._CONCENTRATION_RESPONSE_EXPANDER_NODE, doc)
        concentrationResponseExpander.AddAttribute("isExpanded", MyClass.ConcentrationResponceExpanderSettings.IsExpanded)
        section.AddChildSection(concentrationResponseExpander)

        Dim fittedCurvesExpander As XmlSection = Util.CreateSection(MainScreeningFormSettings._INCLUDED_CURVES_EXPANDER_NODE, doc)
        fittedCurvesExpander.AddAttribute("isExpanded", MyClass.IncludedCurvesExpanderSettings.IsExpanded)
        section.AddChildSection(fittedCurvesExpander)

        Dim additionExpander As XmlSection = Util.CreateSection(MainScreeningFormSettings._REPORT_RESULT_EXPANDER_NODE, doc)
        additionExpander.AddAttribute("isExpanded", MyClass.ReportResultExpanderSettings.IsExpanded)
        section.AddChildSection(additionExpander)

        Dim reportResultTabSection As XmlSection = Util.CreateSection(MainScreeningFormSettings._REPORT_RESULT_TAB_NODE, doc)
        reportResultTabSection.AddAttribute("activeTab", MyClass.ReportResultTabSetting.ActiveTab)
        section.AddChildSection(reportResultTabSection)

        ' The chart flag's attribute name comes from a constant, unlike the literal "isExpanded"
        ' and "activeTab" used above.
        Dim displayResultSettings As XmlSection = Util.CreateSection(MainScreeningFormSettings._DISPLAY_RESULT_SETTINGS_NODE, doc)
        displayResultSettings.AddAttribute(MainScreeningFormSettings._DISPLAY_RESULT_INDICATORS, MyClass.DisplayResultIndicatorsInChart)
        section.AddChildSection(displayResultSettings)

    End Sub

    ''' <summary>
    ''' Reads each child written by SaveAreas. Only the blanks expander is checked for presence
    ''' first. Every other child and its attribute are read unconditionally, so each must exist in
    ''' the areas section.
    ''' </summary>
    Private Sub LoadAreas(ByVal section As XmlManagement.XmlSection)
        Dim masterViewTabSection As XmlSection = section.GetSection(MainScreeningFormSettings._MASTER_VIEW_TAB_NODE)
        ' The tab string is taken verbatim; it is not checked against the known tab names.
        MyClass.MasterViewTabSetting.ActiveTab = masterViewTabSection.GetAttribute("activeTab").Value

        Dim sensorgramExpander As XmlSection = section.GetSection(MainScreeningFormSettings._SENSORGRAM_EXPANDER_NODE)
        ' XmlConvert.ToBoolean accepts "true", "false", "1" or "0" with surrounding whitespace and
        ' throws FormatException for anything else, so a malformed value stops loading here.
        MyClass.SensorgramExpanderSetting.IsExpanded = XmlConvert.ToBoolean(sensorgramExpander.GetAttribute("isExpanded").Value)
        ' Optional element: areas XML without a blanksExpander child still loads. In that case
        ' BlanksExpanderSetting.IsExpanded stays False, because the parameterless default of True
        ' is never applied on this path.
        If (section.ContainsSetting(MainScreeningFormSettings._BLANKS_EXPANDER_NODE)) Then
            Dim blanksExpander As XmlSection = section.GetSection(MainScreeningFormSettings._BLANKS_EXPANDER_NODE)
            MyClass.BlanksExpanderSetting.IsExpanded = XmlConvert.ToBoolean(blanksExpander.GetAttribute("isExpanded").Value)
        End If

        ' Same pattern as the sensorgram expander: section lookup, then the isExpanded attribute
        ' parsed with XmlConvert.ToBoolean.
        Dim concentrationResponseExpander As XmlSection = section.GetSection(MainScreeningFormSettings._CONCENTRATION_RESPONSE_EXPANDER_NODE)
        MyClass.ConcentrationResponceExpanderSettings.IsExpanded = XmlConvert.ToBoolean(concentrationResponseExpander.GetAttribute("isExpanded").Value)

        Dim fittedCurvesExpander As XmlSection = section.GetSection(MainScreeningFormSettings._INCLUDED_CURVES_EXPANDER_NODE)
        MyClass.IncludedCurvesExpanderSettings.IsExpanded = XmlConvert.ToBoolean(fittedCurvesExpander.GetAttribute("isExpanded").Value)

        Dim additionExpander As XmlSection = section.GetSection(MainScreeningFormSettings._REPORT_RESULT_EXPANDER_NODE)
        MyClass.ReportResultExpanderSettings.IsExpanded = XmlConvert.ToBoolean(additionExpander.GetAttribute("isExpanded").Value)

        Dim reportResultTabSection As XmlSection = section.GetSection(MainScreeningFormSettings._REPORT_RESULT_TAB_NODE)
        MyClass.ReportResultTabSetting.ActiveTab = reportResultTabSection.GetAttribute("activeTab").Value

        Dim displayResultSettings As XmlSection = section.GetSection(MainScreeningFormSettings._DISPLAY_RESULT_SETTINGS_NODE)
        MyClass.DisplayResultIndicatorsInChart = XmlConvert.ToBoolean(displayResultSettings.GetAttribute(MainScreeningFormSettings._DISPLAY_RESULT_INDICATORS).Value)

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting Nothing is allowed and only means Save omits the selectedSample element.
    ''' </summary>
    Public Property SelectedSample() As SampleDictionaryKey
        Get
            Return MyClass._SelectedSample
        End Get
        Set(ByVal value As SampleDictionaryKey)
            MyClass._SelectedSample = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the holder object replaces what SaveAreas writes. Assigning Nothing would leave
    ''' SaveAreas and LoadAreas with no object to read from or write to.
    ''' </summary>
    Public Property MasterViewTabSetting() As TabControlSetting
        Get
            Return Me._MasterViewTabSetting
        End Get
        Set(ByVal value As TabControlSetting)
            Me._MasterViewTabSetting = value
        End Set
    End Property

    ''' <summary>
    ''' Interface-mapped properties return the live holder instances, so callers changing IsExpanded
    ''' or ActiveTab change what the next Save writes.
    ''' </summary>
    Public Property SensorgramExpanderSetting() As ExpanderSetting Implements IDetailsViewSettings.SensorgramExpanderSetting
        Get
            Return Me._SensorgramExpanderSetting
        End Get
        Set(ByVal value As ExpanderSetting)
            Me._SensorgramExpanderSetting = value
        End Set
    End Property

    Public Property BlanksExpanderSetting() As ExpanderSetting Implements IDetailsViewSettings.BlanksExpanderSetting
        Get
            Return Me._BlanksExpanderSetting
        End Get
        Set(ByVal value As ExpanderSetting)
            Me._BlanksExpanderSetting = value
        End Set
    End Property

    Public Property ConcentrationResponceExpanderSettings() As ExpanderSetting Implements IDetailsViewSettings.ConcentrationResponceExpanderSettings
        Get
            Return Me._ConcentrationResponceExpanderSettings
        End Get
        Set(ByVal value As ExpanderSetting)
            Me._ConcentrationResponceExpanderSettings = value
        End Set
    End Property

    Public Property IncludedCurvesExpanderSettings() As ExpanderSetting Implements IDetailsViewSettings.IncludedCurvesExpanderSettings
        Get
            Return Me._IncludedCurvesExpanderSettings
        End Get
        Set(ByVal value As ExpanderSetting)
            Me._IncludedCurvesExpanderSettings = value
        End Set
    End Property

    Public Property ReportResultExpanderSettings() As ExpanderSetting Implements IDetailsViewSettings.ReportResultExpanderSettings
        Get
            Return Me._ReportResultExpanderSettings
        End Get
        Set(ByVal value As ExpanderSetting)
            Me._ReportResultExpanderSettings = value
        End Set
    End Property

    Public Property ReportResultTabSetting() As TabControlSetting Implements IDetailsViewSettings.ReportResultTabSetting
        Get
            Return Me._ReportResultTabSetting
        End Get
        Set(ByVal value As TabControlSetting)
            Me._ReportResultTabSetting = value
        End Set
    End Property

    Public Property DisplayResultIndicatorsInChart() As Boolean Implements IDetailsViewSettings.DisplayResultIndicatorsInChart
        Get
            Return Me._DisplayResultIndicatorsInChart
        End Get
        Set(ByVal value As Boolean)
            Me._DisplayResultIndicatorsInChart = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Mutable holder for whether one expander is open; a new instance starts with IsExpanded False.
''' </summary>
Public Class ExpanderSetting

    ''' <summary>
    ''' Has the same text as the attribute name SaveAreas and LoadAreas use for expanders.
    ''' </summary>
    Public Const _IS_EXPANDED As String = "isExpanded"

    Public Sub New()
        'An empty constructor
    End Sub

    Public Property IsExpanded() As Boolean

End Class

''' <summary>
''' Mutable holder for the identifier of the active tab in one tab control.
''' </summary>
Public Class TabControlSetting

    Public Const _ACTIVE_TAB As String = "activeTab"

    Public Sub New()
        'An empty constructor
    End Sub

    ''' <summary>
    ''' Starts as Nothing. MainScreeningFormSettings assigns one of its tab-name strings in the
    ''' parameterless constructor, or whatever string LoadAreas reads.
    ''' </summary>
    Public Property ActiveTab() As String

End Class
