' Sets up the concentration analysis view by filling the report point, response type, fitting
' function and flow cell combo boxes, giving three charts the same custom popup menu, and building
' a separate context menu for the grid. Init runs these steps in that order: combo boxes first,
' then the charts, then the grid menu. Every control is reached through _concAnalysisUserContol,
' so that field must be assigned before Init runs or the first fill step fails. Chart menu
' commands are identified by the MENU_*_INDEX constants, while grid menu items are wired straight
' to click handlers. The fields hold the cycle navigation state, chart curve maps and calibration
' data that other parts of this partial class share.
Imports AxBchartLib
Imports BchartLib
Imports Solrato.Data
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Math
Imports Solrato.X100.Application.AnalysisWizard.Service
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Evaluation.Shared.Services
Imports Solrato.X100.Framework.Service
Imports System.Math
Imports Solrato.X100.Evaluation.Shared.CalibrationCurveHelper
Imports Solrato.X100.Evaluation.Shared.Management
Imports Solrato.X100.Configuration
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.Shared.ChartDisplay


Partial Public Class ConcentrationAnalysis
    Inherits EvaluationItemBase

#Region "Enums, Structure and Class Variables"
    ''' <summary>
    ''' Light gray, paired with white in _gridColorArray to give a two-entry color array.
    ''' </summary>
    Dim myColor As Color = Color.FromArgb(235, 235, 235)
    Private _gridColorArray() As Color = New Color() {myColor, Color.White}
    ''' <summary>
    ''' Created once with the instance; InitGridContexMenu clears and refills this same menu rather
    ''' than replacing it.
    ''' </summary>
    Private _gridContextMenu As New ContextMenu
    ' The current cycle number controlled by the cycle spinbox chart navigation
    Private _currentCycleNumber As Integer
    ' The current cycle type controlled by the cycle spinbox chart navigation
    Private _currentCycleType As CycleASP
    ' The current group number controlled by the cycle spinbox chart navigation
    Private _currentGroupNumber As Integer

    Private _currentCalibCurve As Integer
    Private _currentFileNumber As Integer

    Private _calibrationChartCurveMap As New Hashtable
    Private _sampleChartCurveMap As New Hashtable

    Private _currentCalibrationData, _tempCalibrationData As CalibrationData

    Private _concentrationAnalysisWindow As ConcentrationAnalysisForm
    Private _concentrationResultForm As ConcentrationAnalysisResultForm
    Private _showSensorgramWindow As ShowSensorgramForm

    Private WithEvents _concAnalysisUserContol As ConcentrationAnalysisUserControl


    Private _calibCurveSelectBox As New ItemPreviousNextSelectBox(1, 0)
    Private _sampleSelectBox As New ItemPreviousNextSelectBox(1, 0)

    ' Name of the file that is currently analyzed.
    Private _injectionName As String
    Private _reportComboBoxMembers As New Hashtable

    ''' <summary>
    ''' Eleven chart colors; the first two entries are both black.
    ''' </summary>
    Private _chartColorArray() As Color = New Color() {Color.Black, Color.Black, Color.Red, Color.Blue, Color.Green, _
        Color.Brown, Color.Violet, Color.Pink, Color.Gray, Color.Purple, Color.Magenta}
    Private _selectedPoint As IbcPointItem
    Private _selectedCurve As Integer
    ''' <summary>
    ''' One label flag for each of the three charts set up in Init; all start off.
    ''' </summary>
    Private _isPointLabelsIncludedCalibChart As Boolean = False
    Private _isPointLabelsIncludedControlSampleChart As Boolean = False
    Private _isPointLabelsIncludedSampleChart As Boolean = False
    Private _toolTip As ToolTip
    Private _resultMode As Boolean = False
    Private _onEdit As Boolean = False
    Private _reportPointNames As ArrayList
    Private _dilutionFactorList As ArrayList
    Private _dilutionFactorIncluded As Boolean = False
    Private _X100ConfigSettings As ConcentrationConfigSettings
#End Region

#Region "Constants"
    ''' <summary>
    ''' These two strings are the exact items placed in the fitting function combo box, so the
    ''' selected text can be compared against them to tell which fit is chosen.
    ''' </summary>
    Friend Const PARAMETER_FUNCTION As String = "4 Parameter"
    Friend Const LINEAR As String = "Linear"
    ''' <summary>
    ''' Minimum point counts named for the linear fit and the 4 parameter fit.
    ''' </summary>
    Private Const NUMBER_OF_MINIMUM_POINTS_IN_LINEAR_FIT As Integer = 2
    Private Const NUMBER_OF_MINIMUM_POINTS_IN_PARAMETER_FIT As Integer = 4
    Private Const RELATIVE_RESPONSE_TYPE As String = "Relative Response"
    Private Const RELATIVE_RESPONSE_TYPE_SHORT As String = "Response"
    Private Const _RELATIVE_RESPONSE_UNIT As String = "RU"
    Private Const SLOPE_TYPE As String = "Slope"
    Private Const _SLOPE_UNIT As String = "RU/s"
    Private Const _CHART_X_AXIS_CALIBRATION As String = "Concentration"
    Private Const _CHART_X_AXIS_SAMPLES_NO_DILUTION As String = "Calculated Concentration"
    Private Const _CHART_X_AXIS_SAMPLES_WITH_DILUTION As String = "Measured Concentration"
    Private Const _CALC_CONCENTRATION_LABEL As String = "Calculated Concentration"
    Private Const _CYCLE As String = "Cycle"
    Private Const CONC_COL_TEXT As String = "Conc.   "
    Private Const CALC_CONC_COL_TEXT As String = "Calc. Conc.   "
    ''' <summary>
    ''' Included and excluded points are drawn with different marker styles of the same size.
    ''' </summary>
    Private Const MARKER_STYLE_INCLUDED As psMarkerStyle = CType(6, psMarkerStyle)
    Private Const MARKER_STYLE_EXCLUDED As psMarkerStyle = CType(5, psMarkerStyle)
    Private Const MARKER_SIZE As Integer = 15
    ''' <summary>
    ''' The chart menu indices run 10 to 18 without gaps, and separators get their own index, so
    ''' every entry added in InitChart has a distinct index.
    ''' </summary>
    Private Const MENU_EXCLUDECURVE_INDEX As Integer = 10
    Private Const MENU_EXCLUDECURVE_TEXT As String = "Exclude Curve"
    Private Const MENU_INCLUDECURVE_INDEX As Integer = 11
    Private Const MENU_INCLUDECURVE_TEXT As String = "Include Curve"
    Private Const MENU_SEPARATOR1_INDEX As Integer = 12
    Private Const MENU_EXCLUDECYCLE_INDEX As Integer = 13
    Private Const MENU_EXCLUDECYCLE_TEXT As String = "Exclude Cycle"
    Private Const MENU_INCLUDECYCLE_INDEX As Integer = 14
    Private Const MENU_INCLUDECYCLE_TEXT As String = "Include Cycle"
    Private Const MENU_SEPARATOR2_INDEX As Integer = 15
    Private Const MENU_SHOWSENSORGRAM_INDEX As Integer = 16
    Private Const MENU_SHOWSENSORGRAM_TEXT As String = "Show Sensorgram"
    Private Const MENU_SEPARATOR3_INDEX As Integer = 17
    Private Const MENU_POINT_LABELS_INDEX As Integer = 18
    Private Const MENU_POINT_LABELS_TEXT As String = "Labels"
    Private Const SEPARATOR As String = ":"
    Private Const CONC_ANALYSIS_INFORMATION As String = "Concentration Analysis Information"
    Private Const _CREATE_MODE As String = "[Create]"
    Private Const _EDIT_MODE As String = "[Edit]"
#End Region

#Region "Events"


    ' This event is used to signal showing management window (result window)

#End Region

#Region "Intitialize"

    'Initialize window and controls
    Private Sub Init()

        ' The combo boxes are filled before the charts and grid menu are configured.
        FillReportComboBox()
        FillResponseTypeComboBox()
        FillFittingFunctionComboBox()
        FillFlowCellComboBox()

        ' The same InitChart runs for all three charts, so they share identical popup menus and
        ' dialog settings.
        InitChart(_concAnalysisUserContol.CalibrationChart)
        InitChart(_concAnalysisUserContol.SampleChart)
        InitChart(_concAnalysisUserContol.ControlSampleChart)

        InitGridContexMenu()
    End Sub

    'Fill report point combobox
    Private Sub FillReportComboBox()
        _concAnalysisUserContol.ReportPointComboBox.Items.Clear()

        ' Names are added in whatever order GetReportPointNames returns them.
        For Each reportPointName As [String] In GetReportPointNames("")
            _concAnalysisUserContol.ReportPointComboBox.Items.Add(reportPointName)
        Next
        ' Sorting is switched on after the items are added, so the list displays in alphabetical
        ' order whatever order the names arrived in.
        _concAnalysisUserContol.ReportPointComboBox.Sorted = True

    End Sub

    'Fill response type combobox
    Private Sub FillResponseTypeComboBox()
        _concAnalysisUserContol.ResponseTypeComboBox.Items.Clear()
        _concAnalysisUserContol.ResponseTypeComboBox.Items.Add(RELATIVE_RESPONSE_TYPE)
        _concAnalysisUserContol.ResponseTypeComboBox.Items.Add(SLOPE_TYPE)

    End Sub

    'Fill fitting function combobox
    Private Sub FillFittingFunctionComboBox()
        _concAnalysisUserContol.FittingFunctionComboBox.Items.Clear()
        _concAnalysisUserContol.FittingFunctionComboBox.Items.Add(PARAMETER_FUNCTION)
        _concAnalysisUserContol.FittingFunctionComboBox.Items.Add(LINEAR)
    End Sub

    'Fill flow cell combobox
    Private Sub FillFlowCellComboBox()
        _concAnalysisUserContol.FlowCellComboBox.Items.Clear()
        ' Same pattern as the report point list: add each flow cell, then sort the list.
        For Each flowCell As [String] In GetFlowCells()
            _concAnalysisUserContol.FlowCellComboBox.Items.Add(flowCell)
        Next
        _concAnalysisUserContol.FlowCellComboBox.Sorted = True
    End Sub

    ''' <summary>
    ''' Rebuilds the select box from scratch: one column and one row per curve, numbered from 1.
    ''' With numberOfCalibrationCurves = 3 it holds rows 1, 2 and 3, all selected; with 0 the loop
    ''' never runs and the box stays empty.
    ''' </summary>
    Friend Sub InitializePreviousNextDialogs(ByVal SelectBox As ItemPreviousNextSelectBox, ByVal numberOfCalibrationCurves As Integer)
        SelectBox.ClearColumns()
        SelectBox.ClearItems()

        SelectBox.AllowMultiSelect = True

        SelectBox.AddColumn("Calibration Curve", True)


        Dim Item As Dictionary(Of String, Object)
        For i As Integer = 1 To numberOfCalibrationCurves
            Item = New Dictionary(Of String, Object)
            Item.Add("Calibration Curve", i)
            SelectBox.AddItem(Item)
        Next
        ' Every curve starts out selected, and multi-select is enabled above so the user can
        ' narrow the selection afterwards.
        SelectBox.SetSelection(ItemPreviousNextSelectType.All)
        SelectBox.SortCol(1, False)
    End Sub

    Private Sub InitChart(ByVal chart As AxBchart)
        chart.AllowPopupMenu = True
        chart.DlgGridlines = 1
        chart.DlgLabels = 0
        chart.DlgLegend = 1
        chart.DlgScale = 1

        With chart
            ' Custom popup menu
            .CustomMenuClear()
            .CustomMenuAdd(MENU_EXCLUDECURVE_TEXT, MENU_EXCLUDECURVE_INDEX, True)
            .CustomMenuAdd(MENU_INCLUDECURVE_TEXT, MENU_INCLUDECURVE_INDEX, True)
            ' A "-" entry acts as a separator but still needs its own unique index.
            .CustomMenuAdd("-", MENU_SEPARATOR1_INDEX, True)
            .CustomMenuAdd(MENU_EXCLUDECYCLE_TEXT, MENU_EXCLUDECYCLE_INDEX, True)
            .CustomMenuAdd(MENU_INCLUDECYCLE_TEXT, MENU_INCLUDECYCLE_INDEX, True)
            .CustomMenuAdd("-", MENU_SEPARATOR2_INDEX, True)
            .CustomMenuAdd(MENU_SHOWSENSORGRAM_TEXT, MENU_SHOWSENSORGRAM_INDEX, True)
            .CustomMenuAdd("-", MENU_SEPARATOR3_INDEX, True)
            .CustomMenuAdd(MENU_POINT_LABELS_TEXT, MENU_POINT_LABELS_INDEX, True)
        End With

        BChart5Util.BChartRescaleInitialize(chart)

        ' add tool tip with double time of delay
        _toolTip = New ToolTip
        ' Delays are in milliseconds: shown for 5 s, appearing after 1 s, with 0.5 s between
        ' reshows.
        _toolTip.AutoPopDelay = 5000
        _toolTip.InitialDelay = 1000
        _toolTip.ReshowDelay = 500

    End Sub

    ''' <summary>
    ''' Builds the grid's right-click menu. Unlike the chart menus, each item is bound directly to
    ''' its click handler rather than dispatched through an index.
    ''' </summary>
    Private Sub InitGridContexMenu()
        ' Clearing existing items keeps repeated calls from adding the entries twice.
        If _gridContextMenu.MenuItems.Count > 0 Then
            _gridContextMenu.MenuItems.Clear()
        End If
        Dim ExcludeCycleItem As New MenuItem
        Dim IncludeCycleItem As New MenuItem
        Dim IncludeCurveItem As New MenuItem
        Dim ShowSensorgramItem As New MenuItem
        Dim LabelItem As New MenuItem

        ' The ampersand marks the keyboard access letter for each item.
        IncludeCurveItem.Text = "Include Cu&rve"
        ExcludeCycleItem.Text = "&Exclude Cycle"
        IncludeCycleItem.Text = "&Include Cycle"
        ShowSensorgramItem.Text = "&Show Sensorgram"


        AddHandler IncludeCurveItem.Click, AddressOf IncludeCurve_Click
        AddHandler ExcludeCycleItem.Click, AddressOf ExcludeCycle_Click
        AddHandler IncludeCycleItem.Click, AddressOf IncludeCycle_Click

        AddHandler ShowSensorgramItem.Click, AddressOf ShowSensorgramItem_Click
        _gridContextMenu.MenuItems.Add(IncludeCurveItem)
        _gridContextMenu.MenuItems.Add(ExcludeCycleItem)
        _gridContextMenu.MenuItems.Add(IncludeCycleItem)
        ' Adding "-" to a WinForms menu produces a separator line between the cycle items and Show
        ' Sensorgram.
        _gridContextMenu.MenuItems.Add("-")
        _gridContextMenu.MenuItems.Add(ShowSensorgramItem)

    End Sub
#End Region

End Class
