' Draws a log-log scatter of model-fit rate constants, one marker per included single ka/kd fit,
' with kd on the X axis and ka on the Y axis. Dotted diagonal lines of constant X/Y ratio are
' drawn over the points and labelled as molar values. UpdateChart is the single rebuild path: it
' clears the chart and builds the points through CreateDataPoints, which also stores the ka and kd
' bounds in the four range fields. InitializeChart turns those bounds into axis scales only while
' _updateScales is set, and the diagonals are then rebuilt from whatever scale the chart has. A
' scale change redraws only the diagonals, and the right-click menu handlers change fit inclusion
' and call UpdateChart again before raising the base class notifications.
Imports BchartLib
Imports Solrato.S200.SharedModules
Imports Solrato.Controls

Public Class KaKdChartUserControl
    Inherits ComparePlot

    ''' <summary>
    ''' Bounds of the plotted ka and kd values, recomputed by CreateDataPoints and read by
    ''' InitializeChart to set the axis scales. They start at 1 but are reset to 0 whenever data
    ''' exists, where 0 means no value has been seen yet.
    ''' </summary>
    Private _kaMaxValue As Double = 1
    Private _kaMinValue As Double = 1
    Private _kdMaxValue As Double = 1
    Private _kdMinValue As Double = 1
    ''' <summary>
    ''' Set at construction and by KineticDataUpdated, and cleared after the next UpdateChart
    ''' applies fresh axis scales. While it is false, redraws keep the chart's current scale, such
    ''' as a user zoom.
    ''' </summary>
    Private _updateScales As Boolean
    ''' <summary>
    ''' Label points added for the diagonal lines, kept so that the next UpdateChart or scale change
    ''' can take them off the chart before new ones are plotted.
    ''' </summary>
    Private _diagonalLinesLabelPoints As New List(Of BchartLib.bcPointItem)

#Region "Constructor"
    ''' <summary>
    ''' The first UpdateChart runs with _updateScales set, so the axes are sized from whatever data
    ''' is present at construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set ka/kd plot specific initializations
        _updateScales = True

        ' Draw the chart
        UpdateChart()
    End Sub
#End Region

    ''' <summary>
    ''' Only marks the scales for recalculation; nothing is redrawn until the next UpdateChart call,
    ''' and appendedData is not used.
    ''' </summary>
    Public Sub KineticDataUpdated(ByVal appendedData As Boolean)
        _updateScales = True
    End Sub

#Region "Methods"

    ''' <summary>
    ''' The order matters: scales are set after the points so they use the bounds just computed, and
    ''' the diagonals come after the scales because CreateTriangleLines reads the current axis
    ''' range.
    ''' </summary>
    Public Sub UpdateChart()
        ' Suspends redrawing while the chart is cleared and rebuilt, so intermediate states are
        ' not painted; it is switched back on near the end.
        _chart.AutoRedraw = False

        ' The previous diagonal labels are removed first, then the chart and its circle are
        ' cleared before anything is replotted.
        RemoveAllLabels(_diagonalLinesLabelPoints, _chart)
        Util.ChartClear(_chart)
        ChartUtils.RemoveCircle(_chart)


        ' Plot data
        PlotItems = CreateDataPoints()
        ' CreateDataPoints returns Nothing when no kinetic data is loaded; then no points are
        ' plotted, but the scales and diagonals are still drawn.
        If Not PlotItems Is Nothing Then
            Plot(CreatePointItemsForTheChart(PlotItems), _chart) 'Plot the observed points
        End If

        ' Setup chart scales
        If _updateScales Then
            ' Applies the bounds CreateDataPoints just stored. Clearing the flag means later
            ' redraws leave the axes alone until KineticDataUpdated sets it again.
            InitializeChart()
            _updateScales = False
        End If

        'draw the diagonal lines
        Const diagonalLineStyle As LineStyle = LineStyle.Dot
        ' Rebuilds one dotted line per decade step across the current axis range and returns the
        ' label points for those lines.
        Dim labels = CreateTriangleLines(_chart, diagonalLineStyle)

        ' Kept so that RemoveAllLabels can take these labels off on the next rebuild.
        If Not labels Is Nothing AndAlso labels.Any Then
            _diagonalLinesLabelPoints.AddRange(labels)
        End If

        Plot(labels, _chart)

        ' Data labels are drawn last, over the points and diagonals, and only when enabled.
        If DisplayDataLabels Then
            DrawLabels()
        End If

        ' Unlock chart drawing
        _chart.AutoRedraw = True

        ' Synchronize custom menu commands
        ChartUtils.SetChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_SHOWLABELS, DisplayDataLabels, _chart)
    End Sub
#End Region

#Region "CreateData graph methods"
    ''' <summary>
    ''' Builds one PlotItem per fit that is included, is checked in the kinetics summary, uses the
    ''' single ka/kd model and has both parameters defined, and tracks the ka and kd bounds as it
    ''' goes. Returns Nothing if KinData is not set, and an empty list if no fit qualifies, in which
    ''' case the bounds stay 0.
    ''' </summary>
    Private Function CreateDataPoints() As IEnumerable(Of PlotItem)
        If KinData Is Nothing Then
            Return Nothing
        End If
        ' Reset
        _kaMinValue = 0
        _kaMaxValue = 0
        _kdMinValue = 0
        _kdMaxValue = 0

        Dim dataPoints As New List(Of PlotItem)

        For Each currentModelFit In KinData.ModelFits.Where(Function(m) m.Included AndAlso m.IsCheckedInKineticsSummary)
            ' extract values from each PI, if this point curve is included
            ' (even in Show all Performed Fits : Exclude hides the data)
            With currentModelFit
                ' Other model types are skipped, as are fits where either ka or kd is NaN.
                If .ParameterType = ModelType.SINGLE_KAKD Then
                    Dim ka As Double = .ParameterValueOrNaN(ParamName.KA)
                    Dim kd As Double = .ParameterValueOrNaN(ParamName.KD)
                    If Not Double.IsNaN(ka) And Not Double.IsNaN(kd) Then
                        ' X holds kd and Y holds ka, both narrowed to Single; the fit's ID and the
                        ' fit itself travel with the point, along with a tooltip built from the
                        ' fit.
                        dataPoints.Add(New PlotItem(CType(kd, Single), CType(ka, Single), Util.FitToTooltip(currentModelFit), currentModelFit.ID, currentModelFit.Included, currentModelFit))

                        ' Calculate min/max values for the current data points
                        _kaMaxValue = System.Math.Max(_kaMaxValue, ka)
                        ' 0 acts as the unset marker, so the first value always becomes the
                        ' minimum; for ka values 5e5 then 2e5 the minimum goes 0, 5e5, 2e5.
                        If _kaMinValue = 0 OrElse ka < _kaMinValue Then
                            _kaMinValue = ka
                        End If

                        _kdMaxValue = System.Math.Max(_kdMaxValue, kd)
                        If _kdMinValue = 0 OrElse kd < _kdMinValue Then
                            _kdMinValue = kd
                        End If
                    End If
                End If
            End With
        Next

        ' Check that the global scale incorporates current min and max values
        ChartUtils.FixMinMaxValues(_kaMinValue / ZoomOutFactor, _kaMaxValue * ZoomOutFactor)
        ' Each bound pair is widened by ZoomOutFactor, the minimum divided and the maximum
        ' multiplied; a factor of 2 with ka from 1e4 to 1e6 gives 5e3 and 2e6.
        ChartUtils.FixMinMaxValues(_kdMinValue / ZoomOutFactor, _kdMaxValue * ZoomOutFactor)

        ' Calculate overall min and max values for the ka/kd chart
        ChartUtils.FixMinMaxValues(System.Math.Min(KaMin, _kaMinValue / ZoomOutFactor), System.Math.Max(KaMax, _kaMaxValue * ZoomOutFactor))
        ' The same widened bounds, merged with KaMin/KaMax and KdMin/KdMax by taking the smaller
        ' minimum and the larger maximum.
        ChartUtils.FixMinMaxValues(System.Math.Min(KdMin, _kdMinValue / ZoomOutFactor), System.Math.Max(KdMax, _kdMaxValue * ZoomOutFactor))

        Return dataPoints
    End Function


    ''' <summary>
    ''' Configures the chart for a user-set log range, with limits taken from the stored ka and kd
    ''' bounds rather than from the chart's own autoscale.
    ''' </summary>
    Private Sub InitializeChart()
        ' Set scales
        With _chart
            .AutoZoom = True
            .DlgScale = 0           ' hide as scroll bars
            .DlgGridlines = 1       ' hide as grid lines
            .DlgLegend = 0          ' hide as legends
            ' set x-axis properties
            .AxisId = AxisPosition.XAxis
            ' AxisId selects which axis the following Axis properties act on, so each axis is
            ' selected before its scale type is set, and the X axis is reselected at the end.
            .AxisAutoScale = AxisScaleType.User
            ' set y-axis properties
            .AxisId = AxisPosition.YAxis
            .AxisAutoScale = AxisScaleType.User
            ' set right axis properties
            .AxisId = AxisPosition.Right
            .AxisAutoScale = AxisScaleType.User
            .AxisId = AxisPosition.XAxis
            .TabStop = False
        End With

        ChartUtils.InitializeChartCustomMenu(_chart, IsKineticsSummary)

        'Mode = 0, set the scale without rounding
        Dim [Step] As Integer = 1
        Dim Mode As Integer = 0

        Dim xOrg As Double = 0.0
        Dim yOrg As Double = -1.0
        ' The X axis spans whole powers of ten derived from the kd bounds through
        ' GetChartLimitLogarithm, and the Y axis does the same from the ka bounds.
        BChart5.cAxisSetScaleEx(_chart.lChart, AxisPosition.XAxis, System.Math.Pow(10, ChartUtils.GetChartLimitLogarithm(_kdMinValue, LimitTypeE.Min)), _
            System.Math.Pow(10, ChartUtils.GetChartLimitLogarithm(_kdMaxValue, LimitTypeE.Max)), xOrg, yOrg, [Step], Mode)

        ' The flags combine InitializeAutoScale (16) and PointLabel (8) with the library's
        ' use-as-default flag, so the adjusted range also accounts for point labels.
        BChart5.cAxisAdjustScale(_chart.lChart, AxisPosition.XAxis, CInt(AxisAutoScaleStyle.InitializeAutoScale Or AxisAutoScaleStyle.PointLabel) Or BChart5.BCAAS_USEASDEFAULT)
        BChart5.cAxisSetScaleEx(_chart.lChart, AxisPosition.YAxis, System.Math.Pow(10, ChartUtils.GetChartLimitLogarithm(_kaMinValue, LimitTypeE.Min)), _
            System.Math.Pow(10, ChartUtils.GetChartLimitLogarithm(_kaMaxValue, LimitTypeE.Max)), xOrg, yOrg, [Step], Mode)
        BChart5.cAxisAdjustScale(_chart.lChart, AxisPosition.YAxis, CInt(AxisAutoScaleStyle.InitializeAutoScale Or AxisAutoScaleStyle.PointLabel) Or BChart5.BCAAS_USEASDEFAULT)

        ShowStandardLabels(True) 'Show standard labels

        ' Make major grid visible also for the magnified chart
        _chart.AxisId = AxisPosition.XAxis
        _chart.AxisMajorGrid = True
        _chart.AxisId = AxisPosition.YAxis
        _chart.AxisMajorGrid = True 'Show/hide major grid

        ' Allowed zoom
        _chart.AxisMinZoom = 10.0F
    End Sub

    ''' <summary>
    ''' Pumps pending window messages only when passed True; False does nothing, so the pair of
    ''' calls around an exclusion lets the UI catch up once the work is done.
    ''' </summary>
    Private Shared Sub EnableControls(ByVal enableValue As Boolean)
        If enableValue Then Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Linear search of modelFits for the first fit whose ID equals the point's ItemData. Returns
    ''' Nothing when none matches, and the first match wins if IDs repeat.
    ''' </summary>
    Private Shared Function FindModelFit(ByVal point As bcPointItem, ByVal modelFits As ModelFit()) As ModelFit
        Dim returnModelFit As ModelFit = Nothing
        For Each modelFit As ModelFit In modelFits
            If modelFit.ID = point.Data.ItemData Then
                returnModelFit = modelFit
                Exit For
            End If
        Next

        Return returnModelFit
    End Function

    ''' <summary>
    ''' Deletes every curve on the chart and draws lines of slope one in log space, so each line
    ''' keeps a constant X/Y ratio; one label point is returned per line. With X from 1e-5 to 1e-1
    ''' and Y from 1e3 to 1e7, the first line runs from (1e-2, 1e3) to (1e-1, 1e4), ratio 1e-5,
    ''' labelled "10 µM".
    ''' </summary>
    Public Shared Function CreateTriangleLines(ByVal chart As AxBchartLib.AxBchart, ByVal lineStyle As LineStyle) As IEnumerable(Of BchartLib.bcPointItem)

        ' Delete all old curves
        BChart5.cCrvDeleteAll(chart.lChart)

        Dim Xmin As Double
        Dim Xmax As Double
        Dim Ymin As Double
        Dim Ymax As Double
        Dim [Step] As Integer
        Dim Mode As Integer

        BChart5.cAxisGetScaleEx(chart.lChart, AxisPosition.XAxis, Xmin, Xmax, 0, 0, [Step], Mode)
        BChart5.cAxisGetScaleEx(chart.lChart, AxisPosition.YAxis, Ymin, Ymax, 0, 0, [Step], Mode)

        Dim dXMax As Integer
        Dim dXMin As Integer
        Dim dYMax As Integer
        Dim dYMin As Integer
        ' CType to Integer rounds to the nearest whole number, so an axis end of 2e-5 gives log
        ' -4.7 and decade -5; the lines therefore start and end on whole decades.
        dXMin = CType(System.Math.Log(Xmin, 10), Integer)
        dXMax = CType(System.Math.Log(Xmax, 10), Integer)
        dYMin = CType(System.Math.Log(Ymin, 10), Integer)
        dYMax = CType(System.Math.Log(Ymax, 10), Integer)

        Dim Max As Integer
        Dim Min As Integer
        Dim IndexLine As Integer
        Max = -1
        Min = 0
        IndexLine = 0 'set all lines to thick

        Dim Log_X As Double
        Dim Log_Y As Double
        Dim sLabel As String
        Dim intLcurveId As Integer
        Dim labelPoints As New List(Of BchartLib.bcPointItem)

        Log_Y = dYMin
        ' Lines from the bottom edge to the right edge. Each step moves the start one decade left
        ' and the end one decade up, so the ratio drops by one decade per line; with dXMax - dXMin
        ' = 4 this draws four lines.
        For Log_X = dXMax - 1 To dXMin Step -1
            Log_Y = Log_Y + 1
            sLabel = GetCurveName(dXMax, Log_Y)
            intLcurveId = BChart5.cCrvCreate(chart.lChart, sLabel, Max, Min, CType(lineStyle, Integer), IndexLine, ColorTranslator.ToWin32(Color.Black))
            BChart5.cCrvXYAdd(chart.lChart, intLcurveId, System.Math.Pow(10, Log_X), System.Math.Pow(10, dYMin))

            BChart5.cCrvXYAdd(chart.lChart, intLcurveId, System.Math.Pow(10, dXMax), System.Math.Pow(10, Log_Y))
            ' The label sits at the right end of the line, 0.15 decade below it, about 0.7 times
            ' the Y value.
            labelPoints.Add(ComparePlot.CreateLabelAtPoint(sLabel, piLabelPlacement.piLabelRight, System.Math.Pow(10, dXMax), System.Math.Pow(10, Log_Y - 0.15), piLabelOrientation.piLabelHorizontal))
        Next

        Log_X = dXMin
        ' Lines from the left edge to the top edge, continuing the fan; in the example above the
        ' first runs from (1e-5, 1e6) to (1e-4, 1e7), ratio 1e-11, labelled "10 pM".
        For Log_Y = dYMax - 1 To dYMin Step -1
            Log_X = Log_X + 1
            sLabel = GetCurveName(Log_X, dYMax)
            intLcurveId = BChart5.cCrvCreate(chart.lChart, sLabel, Max, Min, CType(lineStyle, Integer), IndexLine, ColorTranslator.ToWin32(Color.Black))
            BChart5.cCrvXYAdd(chart.lChart, intLcurveId, System.Math.Pow(10, dXMin), System.Math.Pow(10, Log_Y))
            BChart5.cCrvXYAdd(chart.lChart, intLcurveId, System.Math.Pow(10, Log_X), System.Math.Pow(10, dYMax))
            labelPoints.Add(ComparePlot.CreateLabelAtPoint(sLabel, piLabelPlacement.piLabelRight, System.Math.Pow(10, Log_X), System.Math.Pow(10, dYMax - 0.15), piLabelOrientation.piLabelHorizontal))
        Next

        Return labelPoints

    End Function

    ''' <summary>
    ''' Turns expX - expY, the base-10 exponent of the X/Y ratio, into a molar label. The difference
    ''' picks an SI prefix band three decades wide, and its offset within the band picks 1, 10 or
    ''' 100; for example, -5 falls in the band from -4 to -6, giving prefix µ, base -6, offset 1 and
    ''' "10 µM".
    ''' </summary>
    Private Shared Function GetCurveName(ByVal expX As Double, ByVal expY As Double) As String
        Dim basevalue As Double
        Dim Base As String = Nothing
        Dim AddBase As Double

        ' No whole-number difference minus this base is a whole number, so exponents of 0 or more,
        ' or below -15, fall through to an empty label.
        basevalue = -123.45
        AddBase = expX - expY

        If (AddBase < 0 And AddBase >= -3) Then
            Base = "m"
            basevalue = -3
        End If
        If (AddBase < -3 And AddBase >= -6) Then
            Base = "µ"
            basevalue = -6
        End If
        If (AddBase < -6 And AddBase >= -9) Then
            Base = "n"
            basevalue = -9
        End If
        If (AddBase < -9 And AddBase >= -12) Then
            Base = "p"
            basevalue = -12
        End If
        If (AddBase < -12 And AddBase >= -15) Then
            Base = "f"
            basevalue = -15
        End If

        If (AddBase - basevalue = 0) Then
            GetCurveName = "1 " + Base + "M"
        Else
            If (AddBase - basevalue = 1) Then
                GetCurveName = "10 " + Base + "M"
            Else
                If (AddBase - basevalue = 2) Then
                    GetCurveName = "100 " + Base + "M"
                Else
                    If (AddBase - basevalue = 3) Then
                        GetCurveName = "1000 " + Base + "M"
                    Else
                        If (AddBase - basevalue = 4) Then
                            GetCurveName = "10000 " + Base + "M"
                        Else
                            GetCurveName = ""
                        End If
                    End If
                End If
            End If
        End If
    End Function
#End Region

#Region "Event handlers "
    ''' <summary>
    ''' Dispatches the chart's custom menu commands by ID; any exception from a command is shown in
    ''' the application's error dialog instead of reaching the chart control.
    ''' </summary>
    Protected Overrides Sub HandleChartCustomMenu(ByVal sender As System.Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent)
        Try
            Select Case e.nID
                Case ChartUtils._CUSTOM_MENU_LABELS
                    ' Toggle the command that controls if standard labels shall be displayed
                    Dim showDataLabel As Boolean = ChartUtils.IsChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_LABELS, _chart)
                    ' The check mark is read before toggling, so the labels switch to the opposite
                    ' of their current state and the mark follows.
                    ShowStandardLabels(Not showDataLabel)

                    ' Update check mark of custom menu item
                    ChartUtils.SetChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_LABELS, Not showDataLabel, _chart)

                Case ChartUtils._CUSTOM_MENU_EXCLUDE_CYCLE
                    ' Exclude the selected fit
                    If Not SelectedPoint Is Nothing Then
                        ' SelectedPoint comes from the right-click that opened the menu; the
                        ' Finally block makes EnableControls(True) run even if the exclusion
                        ' fails.
                        Try
                            EnableControls(False)
                            Dim modelFit As ModelFit = FindModelFit(SelectedPoint, KinData.ModelFits)
                            If Not modelFit Is Nothing Then
                                ' The summary view only unchecks the fit there, while other views
                                ' mark the fit Rejected.
                                If IsKineticsSummary Then
                                    modelFit.IsCheckedInKineticsSummary = False
                                Else
                                    modelFit.ChangeFitStatus(FitStatus.Rejected)
                                End If
                                ' Redraws before raising the notification, so listeners see the
                                ' chart already updated.
                                UpdateChart()
                                OnFitExcluded(modelFit)
                            End If
                        Finally
                            EnableControls(True)
                        End Try
                    End If

                Case ChartUtils._CUSTOM_MENU_SENSORGRAM
                    ' View fit details
                    If Not SelectedPoint Is Nothing Then
                        ' Any open tooltip is removed before the details view is requested.
                        TooltipMgr.RemoveTooltip()
                        Dim modelFit As ModelFit = FindModelFit(SelectedPoint, KinData.ModelFits)
                        If Not modelFit Is Nothing Then
                            OnViewDetails(modelFit)
                        End If
                    End If

                Case ChartUtils._CUSTOM_MENU_RESTOREPOINTS
                    ' Restore excluded fits
                    If IsKineticsSummary Then
                        ' Mirrors the exclude case: the summary rechecks every fit, and other views include
                        ' all fits.
                        Dim allModelFits() As ModelFit = KinData.ModelFits
                        For index As Integer = 0 To allModelFits.Length - 1
                            allModelFits(index).IsCheckedInKineticsSummary = True
                        Next
                    Else
                        KinData.IncludeAllFits()
                    End If
                    ' Same order as exclusion: redraw first, then notify.
                    UpdateChart()
                    OnRestoreExcluded()

                Case ChartUtils._CUSTOM_MENU_SHOWLABELS
                    ' Toggle data labels
                    DisplayDataLabels = Not ChartUtils.IsChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_SHOWLABELS, _chart)
                    ChartUtils.SetChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_SHOWLABELS, DisplayDataLabels, _chart)
                    UpdateChart()
                    OnChartSettingsChanged()

                Case ChartUtils._CUSTOM_MENU_EXPORT_POINTS

            End Select

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the chart's scale changes, such as after a zoom: only the diagonal lines and their
    ''' labels are rebuilt for the new range, while the data points and axes stay as they are.
    ''' </summary>
    Protected Overrides Sub HandleChartScaleChange(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            RemoveAllLabels(_diagonalLinesLabelPoints, _chart)
            Dim labels = CreateTriangleLines(_chart, LineStyle.Dot)
            _diagonalLinesLabelPoints.AddRange(labels)

            Plot(labels, _chart)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' A left click selects the fit under a point marker or clears the selection; a right click
    ''' records the point under the cursor and sets which custom menu commands are shown.
    ''' </summary>
    Protected Overrides Sub HandleChartMouseDownEvent(ByVal sender As System.Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent)
        Try
            Dim pointItem As IbcPointItem
            Dim result As Integer
            Dim chart As AxBchartLib.AxBchart
            chart = CType(sender, AxBchartLib.AxBchart)

            ' Set initial values
            SelectedPoint = Nothing

            ' Find out if a point was selected in a right or left mouse down event
            If e.button = 1 Then ' left mouse button
                pointItem = Nothing
                LeftMouseButtonDown = True

                ' cPt2Point hit-tests the click position and fills pointItem with what was hit;
                ' its return code tells which kind of object that was.
                result = BChart5.cPt2Point(chart.lChart, e.x, e.y, pointItem)
                ' Only a marker hit counts as a hit.
                If result <> BChart5.BCO_PI_MARKER Then ' no valid point
                    ' A miss also removes all chart cursors before the no-selection notification.
                    BChart5.cCursorDeleteAll(chart.lChart)
                    RaiseNoPointSelected()
                Else
                    ' A marker whose fit is not found in KinData is ignored, and no selection is
                    ' raised either way.
                    Dim modelFit As ModelFit = FindModelFit(CType(pointItem, bcPointItem), KinData.ModelFits)
                    If Not modelFit Is Nothing Then
                        SelectModelFit(modelFit)
                        OnPointSelected(modelFit)
                    End If
                End If
            ElseIf e.button = 2 Then ' right mouse button
                ' SelectedPoint is cleared at the top of every mouse down, so a right click on
                ' empty space leaves it Nothing and hides the point commands.
                SelectedPoint = ChartUtils.CoordinatesToPoint(e.x, e.y, _chart)

                'Custom menu visibility
                Dim pointSelected As Boolean = SelectedPoint IsNot Nothing
                Dim enableEditCommands As Boolean = IsKineticsSummary OrElse ViewMode = ScreeningViewMode.Edit
                ' The first flag needs a selected point and edit rights (summary view or edit
                ' mode), the second only a selected point, and the third needs loaded data with
                ' excluded or unchecked fits plus edit rights.
                ChartUtils.SetChartCustomMenuVisibilityAfterMouseDown(_chart, pointSelected AndAlso enableEditCommands, pointSelected, KinData IsNot Nothing AndAlso KinData.HasExcludedOrUncheckedFits() AndAlso enableEditCommands)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' The X title ends with a line break and a space, giving it a second, blank line.
    ''' </summary>
    Protected Overrides Sub ShowStandardLabels(ByVal show As Boolean)
        Dim YAXIS_LABEL As String = "Off-rate, kd (log)"
        Dim XAXIS_LABEL As String = "On-rate, ka (log)" & vbCrLf & " "
        ChartUtils.ShowStandardLabels(_chart, show, XAXIS_LABEL, YAXIS_LABEL)
    End Sub

#End Region

#Region "Mandatory to declare to equal values in bchart4"

    ''' <summary>
    ''' Bit flags: each value is a distinct power of two, so styles combine with Or;
    ''' InitializeAutoScale Or PointLabel gives 24 in InitializeChart.
    ''' </summary>
    Friend Enum AxisAutoScaleStyle As Integer
        VisiblePoints = 0
        IncludeHidden = 1
        ForceIntegerScale = 2
        PointMarker = 4
        PointLabel = 8
        InitializeAutoScale = 16
        AddMargin = 32
        IncludeCursors = 64
        IncludeAreaSelections = 128
    End Enum

    ''' <summary>
    ''' XAxis shares 0 with Bottom and YAxis shares 2 with Left, so either name selects the same
    ''' axis.
    ''' </summary>
    Friend Enum AxisPosition As Short
        XAxis = 0
        YAxis = 2
        Bottom = 0
        Top = 1
        Left = 2
        Right = 3
    End Enum

    ''' <summary>
    ''' Scale types for AxisAutoScale; InitializeChart uses User on every axis it configures.
    ''' </summary>
    Friend Enum AxisScaleType As Short
        Manual = 0
        Adjust = 1
        Incremental = 2
        User = 3
    End Enum

    Friend Enum LabelOrientation As Short
        Horizontal = 0
        VerticalTopDown = 1
        UpSideDown = 2
        VerticalBottomUp = 3
    End Enum

#End Region

End Class
