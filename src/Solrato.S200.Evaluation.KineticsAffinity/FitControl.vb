' Hosts a main fit chart beside a tabbed results area and exposes both through two fit-view
' interfaces, mostly by forwarding to the inner results control. Init must run first to label both
' charts and select the first tab. ShowDisplayPanel stores three caller-supplied callbacks, which
' the radio buttons and the "Display KD" chart menu item later use to redraw the main chart; until
' then those handlers do nothing. While the residuals tab page is present, zooming either chart
' changes the X range of the other as well.
Imports Syncfusion.Windows.Forms.Grid
Imports System.Drawing.Imaging
Imports Solrato.S200.SharedModules
Imports Solrato.ExceptionManagement
Imports Solrato.Math
Imports Solrato.X100.SharedModules.Splitter

Public Class FitControl
    Implements IKineticAndAffinityFitView, IFitView

    ''' <summary>
    ''' Menu id of the "Display KD" item on the main chart; adding, checking, showing and matching
    ''' clicks all use this one value, so they must agree.
    ''' </summary>
    Private Const _DISPLAY_RESULT_INDICATORS As Integer = 11

    ''' <summary>
    ''' Set only by ShowDisplayPanel; while these are Nothing, the click and radio handlers below
    ''' exit early.
    ''' </summary>
    Private _affinityDelegate As Action(Of KinChartControl)
    Private _kineticsDelegate As Action(Of KinChartControl)
    Private _setDisplayKDDelegate As Action(Of Boolean)


#Region " CONSTRUCTORS "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region 'CONSTRUCTORS

#Region " PUBLIC METHODS "

    ''' <summary>
    ''' The main chart gets empty X labels here because SetChartMode writes them later for the
    ''' current mode; both charts share the response unit on the Y axis.
    ''' </summary>
    Friend Sub Init(Optional ByVal responseUnit As String = "RU")
        _chart.Init("", "", "Response", responseUnit, False)
        _chart.ZoomLockVisible = False
        ResidualsChart.Init("Time", "s", "Response", responseUnit, False)
        ResidualsChart.ZoomLockVisible = False
        _splitter.BorderStyle = SolratoSplitter.Border.TopBorder
        _resultAndParametersControl.Init()
        SelectReportTab()
    End Sub

    ''' <summary>
    ''' Grids are emptied by setting their column count to zero; the two charts are cleared
    ''' separately.
    ''' </summary>
    Friend Sub Clear()
        ClearChart()
        _resultAndParametersControl.ClearResidualsChart()
        ReportGrid.ColCount = 0
        ParametersGrid.ColCount = 0
    End Sub

    Friend Sub ClearChart()
        _chart.Clear()
    End Sub

    Friend Sub SelectReportTab()
        _resultAndParametersControl.SelectedIndex = 0
    End Sub

    Friend WriteOnly Property ShowResidualsTab() As Boolean Implements IKineticAndAffinityFitView.ShowResidualsTab
        Set(ByVal value As Boolean)
            _resultAndParametersControl.ShowResidualsTab = value
        End Set
    End Property

    ''' <summary>
    ''' Only the X axis labels change: kinetics plots against time in seconds, affinity against
    ''' concentration in molar, and any other mode leaves the labels as they were.
    ''' </summary>
    Friend Sub SetChartMode(ByVal mode As EnumsAndHelp.KineticsAffinityMode)
        Select Case mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                _chart.SetXAxisLabels("Time", "s")
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                _chart.SetXAxisLabels("Concentration", "M")
        End Select
    End Sub

    ''' <summary>
    ''' Explicit interface member forwarding to the Friend method, so callers inside the assembly
    ''' can use SetChartMode directly.
    ''' </summary>
    Private Sub IKineticAndAffinityFitView_SetChartMode(ByVal mode As EnumsAndHelp.KineticsAffinityMode) Implements IKineticAndAffinityFitView.SetChartMode
        Me.SetChartMode(mode)
    End Sub

    Public Sub ShowExportDataGrid(ByVal show As Boolean) Implements IKineticAndAffinityFitView.ShowExportDataGrid
        _resultAndParametersControl.ShowExportDataTab(show)
    End Sub

    Friend Sub ParentFormVisibleChanged()
        _chart.ParentFormVisibleChanged()
        ResidualsChart.ParentFormVisibleChanged()
    End Sub

    ''' <summary>
    ''' Labels are removed on the live chart itself, not on a copy, and this method does not put
    ''' them back before or after the capture.
    ''' </summary>
    Friend Function GetChartAsMetaFile(ByVal imageHeight As Integer, _
                                        ByVal imageWidth As Integer, _
                                        Optional ByVal showAxixLabels As Boolean = False) As Metafile
        'Optionally removes X & Y axis labels.
        If Not showAxixLabels Then _chart.RemoveAxisLabels()

        'Gets handle to the metafile.
        Dim hMetaFile As Integer = BChart5.cChartCreateMemEMF(_chart.ChartId, 0, imageWidth, imageHeight)
        ' The integer handle is widened to IntPtr; passing True makes the Metafile own the EMF
        ' handle and delete it when the Metafile is disposed.
        Return New Metafile(New IntPtr(hMetaFile), True)
    End Function

    ''' <summary>
    ''' Stores the redraw callbacks, then sets up the display panel, the KD menu item and the radio
    ''' selection to match the given state.
    ''' </summary>
    Friend Sub ShowDisplayPanel(affinityDelegate As Action(Of KinChartControl), _
                                kineticsDelegate As Action(Of KinChartControl), _
                                setDisplayKDDelegate As Action(Of Boolean), _
                                hasXYData As Boolean, isAffinity As Boolean, displayKD As Boolean)
        _affinityDelegate = affinityDelegate
        _kineticsDelegate = kineticsDelegate
        _setDisplayKDDelegate = setDisplayKDDelegate
        'Note that there is a rather erratic bug in bchart LIB:
        ' when removing the Affinity vs Kin radio button controls, the panel sometimes 
        ' is visible initially. => For setting _displayPanel.Visible, we need to check here for HasXYData too!
        _displayPanel.Visible = If(hasXYData, isAffinity, False)
        ' The item is added first and its check state set second from displayKD, so it reflects
        ' the caller's stored setting.
        _chart.AddChartCustomMenuItem("Display KD", _DISPLAY_RESULT_INDICATORS, True, isAffinity)
        _chart.SetChartCustomMenuChecked(_DISPLAY_RESULT_INDICATORS, displayKD)
        ' If this changes the selection, CheckedChanged fires and redraws through the stored
        ' callbacks, which is why they are assigned above before this point.
        If isAffinity Then
            Me._respVsConcRadioButton.Checked = True
        Else
            Me._sensorgramsRadioButton.Checked = True
        End If
        ' Called directly as well, because when the radio button was already checked no event
        ' fires and the axis labels would not follow the mode.
        SetChartMode(If(isAffinity, EnumsAndHelp.KineticsAffinityMode.Affinity, EnumsAndHelp.KineticsAffinityMode.Kinetics))
    End Sub

#End Region 'PUBLIC METHODS

#Region " PUBLIC PROPERTIES "

    ''' <summary>
    ''' Shadows the base method so the interface member can be satisfied by the control's own
    ''' CreateGraphics.
    ''' </summary>
    Public Shadows Function CreateGraphics() As System.Drawing.Graphics Implements IKineticAndAffinityFitView.CreateGraphics
        Return MyBase.CreateGraphics
    End Function

    Friend Function FindParentForm() As System.Windows.Forms.Form
        Return Me.FindForm()
    End Function

    Private Function IFitView_FindParentForm() As Form Implements IFitView.FindParentForm
        Return Me.FindParentForm()
    End Function

    Public ReadOnly Property Chart() As KinChartControl Implements IKineticAndAffinityFitView.Chart, IFitView.Chart
        Get
            Return _chart
        End Get
    End Property

    ''' <summary>
    ''' Returns the same chart as Chart; both names point at the main chart.
    ''' </summary>
    Public ReadOnly Property Sensogram() As KinChartControl Implements IKineticAndAffinityFitView.Sensogram
        Get
            Return _chart
        End Get
    End Property

    Friend ReadOnly Property ChartId() As Integer
        Get
            Return _chart.ChartId
        End Get
    End Property

    Friend ReadOnly Property ResidualsChartId() As Integer
        Get
            Return ResidualsChart.ChartId
        End Get
    End Property

    Friend ReadOnly Property ParametersGrid() As GridControl Implements IKineticAndAffinityFitView.ParametersGrid
        Get
            Return _resultAndParametersControl.ParametersGrid
        End Get
    End Property

    Friend ReadOnly Property ReportGrid() As GridControl Implements IKineticAndAffinityFitView.ReportGrid
        Get
            Return _resultAndParametersControl.ReportGrid
        End Get
    End Property

    Friend ReadOnly Property ExportDataGrid() As GridControl Implements IKineticAndAffinityFitView.ExportDataGrid
        Get
            Return _resultAndParametersControl.ExportDataGrid
        End Get
    End Property

    Friend ReadOnly Property ParametersGridWrapper() As Grid.GridWrapper
        Get
            Return _resultAndParametersControl.ParametersGridWrapper
        End Get
    End Property

    Friend ReadOnly Property ReportGridWrapper() As Grid.GridWrapper
        Get
            Return _resultAndParametersControl.ReportGridWrapper
        End Get
    End Property

    Friend WriteOnly Property AutoRedraw() As Boolean
        Set(ByVal Value As Boolean)
            _chart.AutoRedraw = Value
            ResidualsChart.AutoRedraw = Value
        End Set
    End Property

    ''' <summary>
    ''' The splitter is shown or hidden together with the tab control, and layout is suspended so
    ''' both changes are laid out in one pass.
    ''' </summary>
    Friend Property TabControlVisible() As Boolean
        Get
            Return _resultAndParametersControl.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.SuspendLayout()
            _resultAndParametersControl.Visible = Value
            _splitter.Visible = Value
            Me.ResumeLayout()
        End Set
    End Property

    Friend ReadOnly Property IsVisible() As Boolean Implements IFitView.IsVisible
        Get
            Return Me.Visible
        End Get
    End Property

    Public ReadOnly Property TabControl() As TabControl
        Get
            Return _resultAndParametersControl._tabControl
        End Get
    End Property

    Public ReadOnly Property ResidualsChart() As KinChartControl Implements IKineticAndAffinityFitView.ResidualsChart
        Get
            Return _resultAndParametersControl.ResidualsChart
        End Get
    End Property

    Public WriteOnly Property ShowQCTabPage() As Boolean Implements IKineticAndAffinityFitView.ShowQCTabPage
        Set(ByVal value As Boolean)
            _resultAndParametersControl.ShowQCTabPage = value
        End Set
    End Property

    ''' <summary>
    ''' Index is passed straight to the inner control's default property.
    ''' </summary>
    Public ReadOnly Property QCResultControl(ByVal index As Integer) As QCResultControl Implements IKineticAndAffinityFitView.QCResultControl
        Get
            Return _resultAndParametersControl(index)
        End Get
    End Property

#End Region 'PUBLIC PROPERTIES

#Region " PRIVATE METHODS "

    ''' <summary>
    ''' Handles zoom from both charts. Example: zooming the main chart copies its X range onto the
    ''' residuals chart; unzooming pops the other chart's previous scale. A chart whose X axis is
    ''' not auto-scaled, or is logarithmic, is never changed.
    ''' </summary>
    Private Sub chart_Zoom(ByVal sender As KinChartControl, ByVal zoom As Boolean) Handles _chart.Zoom, _resultAndParametersControl.Zoom
        Try
            ' Without the residuals tab page, the charts are not kept in step.
            If Not TabControl.TabPages.Contains(_resultAndParametersControl._residualsTabPage) Then Exit Sub

            'Other chart has a scale that is an independent variable, it must be determined whether the residuals chart or other kinchart is that control
            Dim otherChart As KinChartControl

            ' Any sender other than the main chart is treated as the residuals chart, so the main
            ' chart becomes the one to update.
            If sender Is _chart Then
                otherChart = _resultAndParametersControl.ResidualsChart
            Else
                otherChart = _chart
            End If

            'check if the other chart has a scale that is an independent variable
            If otherChart.XAxisAutoScale = False Then Exit Sub
            If otherChart.XAxisLogScale Then Exit Sub

            If zoom Then 'zoom
                otherChart.SetXRange(sender)
            Else 'unzoom
                otherChart.PopScale()
            End If
        Catch ex As Exception
            ' Errors are shown in a dialog owned by the parent form instead of escaping the event
            ' handler.
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Needs both the KD setter and the affinity callback; if ShowDisplayPanel has not run, clicks
    ''' are ignored.
    ''' </summary>
    Private Sub _chart_CustomMenuClicked(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _chart.CustomMenuClicked
        Try
            If _setDisplayKDDelegate Is Nothing Then Exit Sub
            If _affinityDelegate Is Nothing Then Exit Sub

            Select Case e.nID
                Case _DISPLAY_RESULT_INDICATORS
                    ' The new state is the inverse of what the chart reports. Example: an
                    ' unchecked item gives True, which is written back to the menu, passed to the
                    ' setter and followed by an affinity redraw.
                    Dim checked As Boolean = (Not Sensogram.IsChartCustomMenuChecked(_DISPLAY_RESULT_INDICATORS))
                    _chart.SetChartCustomMenuChecked(_DISPLAY_RESULT_INDICATORS, checked)
                    _setDisplayKDDelegate.Invoke(checked)
                    _affinityDelegate.Invoke(_chart)

            End Select
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both radio buttons; switching raises CheckedChanged on each, and only the newly
    ''' checked one passes the test below, so each switch redraws once.
    ''' </summary>
    Private Sub DisplayRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _respVsConcRadioButton.CheckedChanged, _sensorgramsRadioButton.CheckedChanged
        Try
            If _affinityDelegate Is Nothing OrElse _kineticsDelegate Is Nothing Then Exit Sub
            If Not DirectCast(sender, RadioButton).Checked Then Exit Sub

            Dim isAffinity As Boolean = _respVsConcRadioButton.Checked
            ' BeginUpdate and EndUpdate bracket the clear, redraw, menu and label changes so the
            ' chart refreshes once at the end.
            _chart.BeginUpdate()
            _chart.Clear()
            If isAffinity Then
                _affinityDelegate.Invoke(_chart)
            Else
                _kineticsDelegate.Invoke(_chart)
            End If
            ' The KD menu item is visible only in affinity mode, matching the flag passed to
            ' AddChartCustomMenuItem in ShowDisplayPanel.
            _chart.SetChartCustomMenuVisible(_DISPLAY_RESULT_INDICATORS, isAffinity)
            SetChartMode(If(isAffinity, EnumsAndHelp.KineticsAffinityMode.Affinity, EnumsAndHelp.KineticsAffinityMode.Kinetics))
            _chart.EndUpdate()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub
End Class
