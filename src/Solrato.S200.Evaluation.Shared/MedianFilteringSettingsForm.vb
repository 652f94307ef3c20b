' Runs a modal dialog that shows curves before and after median filtering, side by side, and lets
' the user turn the filtering on or off, change the window width and the range limits, and accept
' or cancel. DoModal calls Initialize, which sets up the two charts and the limit lines. It then
' calls SetEnableStatus, which leads to PerformMedianFiltering when filtering is active.
' PerformMedianFiltering clears both charts, runs the adjustment on the shared MedianFiltering
' object and redraws points, the median line and the point counts. Dragging a limit line, editing
' settings or toggling the active box repeats that cycle. The two RangeLimit fields raise
' UpdateLevel so the labels and lines follow each new level.
Imports System.Windows.Forms
Imports System.Globalization
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Help
Imports Solrato.S200.SharedModules
Imports AxBchartLib
Imports BchartLib
Imports Solrato.Data.DataManagementBase

Friend Class MedianFilteringSettingsForm

#Region "Constants"
    ''' <summary>
    ''' Bit flags combined with Or for the chart's AxisAutoScale and for the rescale options.
    ''' VisiblePoints is zero, so it adds nothing when combined.
    ''' </summary>
    Private Enum AxisAutoScaleStyle As Integer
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

    Private Enum LabelOrientation As Short
        Horizontal = 0
        VerticalTopDown = 1
        UpSideDown = 2
        VerticalBottomUp = 3
    End Enum

    Private Enum LabelPosition As Short
        LeftTop = 0
        CenterTop = 1
        RightTop = 2
        LeftCenter = 3
        RightCenter = 4
        LeftBottom = 5
        CenterBottom = 6
        RightBottom = 7
        MiddleOfChart = 8
    End Enum

    ''' <summary>
    ''' XAxis and YAxis are aliases sharing the values of Bottom and Left, so each pair selects the
    ''' same axis.
    ''' </summary>
    Private Enum AxisPosition As Short
        XAxis = 0
        YAxis = 2
        Bottom = 0
        Top = 1
        Left = 2
        Right = 3
    End Enum

    Private Enum AxisScaleType As Short
        Manual
        Adjust
        Incremental
        User
    End Enum

    Private Const _LABEL_ORIENTATION_HORIZONTAL As LabelOrientation = LabelOrientation.Horizontal
    Private Const _LABEL_ORIENTATION_VERTICAL As LabelOrientation = LabelOrientation.VerticalBottomUp
    ''' <summary>
    ''' Evaluates to 4 Or 8 Or 16 Or 64 = 92, and is passed for both axis option arguments of
    ''' BChartRescale.
    ''' </summary>
    Private Const AXIS_OPTIONS As Integer = AxisAutoScaleStyle.PointMarker Or AxisAutoScaleStyle.PointLabel Or AxisAutoScaleStyle.InitializeAutoScale Or AxisAutoScaleStyle.IncludeCursors

#End Region

#Region "Inits"

    Private _medianFiltering As MedianFiltering
    Private _parentForm As Form

    ''' <summary>
    ''' Tracks whether the left button is held on the original chart. The mouse move handler uses it
    ''' to decide between dragging a limit line and showing tooltips.
    ''' </summary>
    Private _leftMouseButtonDown As Boolean
    Private _leftMouseButtonDownAdjChart As Boolean
    Private _tooltip As New ToolTip
    Private _readOnlyMode As Boolean
    Private _acceptQuestion As String

    ''' <summary>
    ''' Names of curves to draw and count. Curves in the filtering result whose names are not listed
    ''' are skipped in UpdateChart.
    ''' </summary>
    Private _visibleCurves As List(Of String)

    Private Const _TURNED_OFF_MESSAGE As String = "Median filtering is turned off"
    Private Const _CALCULATING_MESSAGE As String = "Calculating"
    ''' <summary>
    ''' Shared by both charts for the centred status text such as the turned-off and calculating
    ''' messages.
    ''' </summary>
    Private Shared ReadOnly _messageFont As New Font("Tahoma", 10.0!)

#End Region

    Sub New(ByVal medianFiltering As MedianFiltering)
        MyBase.New()
        InitializeComponent()

        _medianFiltering = medianFiltering
    End Sub

    ''' <summary>
    ''' isActive is ByRef and is written back only when the dialog ends with OK, so a cancelled
    ''' dialog leaves the caller's flag unchanged.
    ''' </summary>
    Friend Function DoModal(ByVal parentForm As Form, ByVal icon As Icon, ByRef isActive As Boolean, _
                            ByVal reportPointName As String, ByVal responseType As String, ByVal visibleCurves As List(Of String), _
                            ByVal yAxisLabel As String, ByVal yAxisUnit As String, ByVal acceptQuestion As String, _
                            ByVal readonlyMode As Boolean) As DialogResult

        Me.Icon = icon
        _parentForm = parentForm
        _acceptQuestion = acceptQuestion

        ' Must exist before Initialize runs, because ClearChart and RescaleChart look chart names
        ' up in this list.
        _chartsUpdatedAtLeastOnce = New List(Of String)

        _readOnlyMode = readonlyMode

        ' If any step of setup throws, the dialog is never shown and Cancel is returned.
        If Not Initialize(reportPointName, responseType, yAxisLabel, yAxisUnit) Then
            Return DialogResult.Cancel
        End If

        ' Set before SetEnableStatus, because that call can reach UpdateChart, which filters
        ' curves by this list.
        _visibleCurves = visibleCurves
        _isActiveCheckBox.Checked = isActive
        ' Depending on the flags, this may already run a full filtering pass before the window
        ' appears.
        SetEnableStatus(isActive, readonlyMode)

        Me.DialogResult = DialogResult.OK

        ShowDialog(parentForm)

        ' Removes all curves and points from both charts once the modal loop has ended.
        ClearChart(_originalChart)
        ClearChart(_adjustedChart)

        If Me.DialogResult = DialogResult.OK Then
            isActive = _isActiveCheckBox.Checked
        End If

        Me.Cursor = Cursors.Default

        Return Me.DialogResult
    End Function

    ''' <summary>
    ''' Fills the header labels, configures the charts, and caches the two range limits from the
    ''' filtering object into the WithEvents fields so their UpdateLevel handlers fire. Returns
    ''' False instead of throwing on any error.
    ''' </summary>
    Private Function Initialize(ByVal reportPointName As String, ByVal responseType As String, ByVal yAxisLabel As String, ByVal yAxisUnit As String) As Boolean
        Try
            _reportPointLabel.Text = "Report point: " & reportPointName
            _responseTypeLabel.Text = "Response type: " & responseType

            StartPosition = FormStartPosition.CenterParent
            InitiateToolTip()

            InitializeCharts(reportPointName, responseType, yAxisLabel, yAxisUnit)

            _windowWidthLabel.Text = _medianFiltering.Window.Width.ToString(CultureInfo.CurrentCulture)
            ' Holding the limits in WithEvents fields wires _lowerLimit_UpdateLevel and
            ' _upperLimit_UpdateLevel to these objects.
            _lowerLimit = _medianFiltering.LowerLimit
            _lowRangeLabel.Text = _lowerLimit.Level.ToString(_medianFiltering.NumericalFormat, CultureInfo.CurrentCulture)
            _upperLimit = _medianFiltering.UpperLimit
            _highRangeLabel.Text = _upperLimit.Level.ToString(_medianFiltering.NumericalFormat, CultureInfo.CurrentCulture)

            ' Maps the id of each chart cursor drawn as a limit line to its RangeLimit, so a mouse
            ' hit on a line can be traced back to the limit it represents.
            _rangeLineTable = New Dictionary(Of Integer, RangeLimit)
            ' Limit lines are drawn here only when the filtering object itself is active.
            ' SetEnableStatus draws them again when the check box is on.
            If _medianFiltering.IsActive Then
                DrawRanges()
            End If

            ' Read-only mode hides OK, so the dialog can only be closed and never returns a
            ' changed isActive through OK.
            If _readOnlyMode Then
                _okButton.Visible = False
                _cancelButton.Text = "Close"
            End If

            _inRangeLabel.Text = ""
            _aboveRangeLabel.Text = ""
            _belowRangeLabel.Text = ""
            _curvesLabel.Text = ""
            _totalPointsLabel.Text = ""

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one full filtering pass and refreshes both charts. Both charts are cleared and show the
    ''' calculating text, the adjustment runs, and labels are chosen by success. Both charts are
    ''' then filled, rescaled and marked as updated. The adjusted chart is marked only on success.
    ''' </summary>
    Private Sub PerformMedianFiltering()
        Try
            _originalChart.AutoRedraw = False
            Me.Cursor = Cursors.WaitCursor
            ClearChart(_originalChart)
            ClearChart(_adjustedChart)
            ' Shows the calculating text while PerformAdjustment runs. Both charts are hidden
            ' behind their status labels until the result is known.
            SetOriginalChartLabels(False, _CALCULATING_MESSAGE)
            SetAdjustedChartLabels(False, _CALCULATING_MESSAGE, True)

            ' The return value decides whether the adjusted chart gets its axis labels back or
            ' shows the error message in the text box.
            Dim hasOkResult As Boolean = _medianFiltering.PerformAdjustment()

            If hasOkResult Then
                SetAdjustedChartLabels(True, _medianFiltering.ErrorMessage.ToString, False)
            Else
                SetAdjustedChartLabels(False, _medianFiltering.ErrorMessage.ToString, True)
            End If
            SetOriginalChartLabels(True, _medianFiltering.ErrorMessage.ToString)

            UpdateChart(_originalChart)
            UpdateChart(_adjustedChart)
            ' Rescaling comes before marking the chart as updated. On the first pass the zoom-lock
            ' flag passed to BChartRescale is therefore False whatever the check box says.
            RescaleChart(_originalChart)
            RescaleChart(_adjustedChart)
            ' Once a chart name is in the list, later passes hand the zoom-lock check box state to
            ' BChartRescale for that chart.
            SetChartAsUpdatedAtLeastOnce(_originalChart)
            If hasOkResult Then
                SetChartAsUpdatedAtLeastOnce(_adjustedChart)
            End If

            _originalChart.Refresh()
            _adjustedChart.Refresh()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ' Runs even when an error dialog was shown, so the cursor and the original chart's
            ' redraw flag are always restored.
            Me.Cursor = Cursors.Default
            _originalChart.AutoRedraw = True
        End Try
    End Sub

    ''' <summary>
    ''' With True, hides the centre message and shows the title, bottom and two left labels. With
    ''' False, hides the axis labels and shows message in the centre with the legend off. LabelId
    ''' picks which label the following Label property writes apply to, so each id write must come
    ''' before its settings.
    ''' </summary>
    Private Sub SetOriginalChartLabels(ByVal showChartAxisLabels As Boolean, ByVal message As String)
        If showChartAxisLabels Then
            With _originalChart
                .AutoRedraw = False
                .LabelId = LabelPosition.MiddleOfChart 'for removing statement in middle of a chart
                .LabelVisible = False
                .LabelId = LabelPosition.CenterTop
                .LabelVisible = True
                .LabelId = LabelPosition.CenterBottom
                .LabelVisible = True
                .LabelId = LabelPosition.LeftCenter
                .LabelVisible = True
                .LabelId = LabelPosition.LeftTop
                .LabelVisible = True
                .AutoRedraw = True
            End With
        Else
            With _originalChart
                .AutoRedraw = False
                .LabelId = LabelPosition.CenterBottom
                .LabelVisible = False
                .LabelId = LabelPosition.LeftCenter
                .LabelVisible = False
                .LabelId = LabelPosition.LeftTop
                .LabelVisible = False
                .LabelId = LabelPosition.MiddleOfChart 'for removing statement in middle of a chart
                .LabelFont = _messageFont
                .LabelOrientation = LabelOrientation.Horizontal
                .LabelVisible = True
                .LabelText = message
                .LegendVisible = False
                .AutoRedraw = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same as SetOriginalChartLabels for the adjusted chart, with one addition. When
    ''' showInMessageBox is True and labels are hidden, the message goes to the separate text box
    ''' instead of the chart's centre label.
    ''' </summary>
    Private Sub SetAdjustedChartLabels(ByVal showChartAxisLabels As Boolean, ByVal message As String, ByVal showInMessageBox As Boolean)
        ' Visibility is set first. The show-labels branch below overrides it to hidden whatever
        ' was passed.
        _messageTextBox.Visible = showInMessageBox

        If showChartAxisLabels Then
            With _adjustedChart
                .AutoRedraw = False
                .LabelId = LabelPosition.MiddleOfChart 'for removing statement in middle of a chart
                .LabelVisible = False
                _messageTextBox.Visible = False
                .LabelId = LabelPosition.CenterTop
                .LabelVisible = True
                .LabelId = LabelPosition.CenterBottom
                .LabelVisible = True
                .LabelId = LabelPosition.LeftCenter
                .LabelVisible = True
                .LabelId = LabelPosition.LeftTop
                .LabelVisible = True
                .AutoRedraw = True
            End With
        Else
            With _adjustedChart
                .AutoRedraw = False
                .LabelId = LabelPosition.CenterBottom
                .LabelVisible = False
                .LabelId = LabelPosition.LeftCenter
                .LabelVisible = False
                .LabelId = LabelPosition.LeftTop
                .LabelVisible = False

                ' The text box path is used for failures and the calculating text. The centre
                ' label path is used for the turned-off message.
                If showInMessageBox Then
                    ' Multi-line messages read better left-aligned. Single-line ones are centred.
                    If message.Contains(Environment.NewLine) Then
                        _messageTextBox.TextAlign = HorizontalAlignment.Left
                    Else
                        _messageTextBox.TextAlign = HorizontalAlignment.Center
                    End If
                    _messageTextBox.Text = message
                Else
                    .LabelId = LabelPosition.MiddleOfChart 'for removing statement in middle of a chart
                    .LabelFont = _messageFont
                    .LabelOrientation = LabelOrientation.Horizontal
                    .LabelVisible = True
                    .LabelText = message
                End If
                .LegendVisible = False
                .AutoRedraw = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' Handles three cases. Active and editable enables everything and runs filtering. Active and
    ''' read-only does the same but locks the check box and the settings button. Inactive clears the
    ''' charts, removes the limit lines, shows the turned-off message and blanks the counts.
    ''' </summary>
    Private Sub SetEnableStatus(ByVal isActive As Boolean, ByVal openReadonly As Boolean)
        If isActive And Not openReadonly Then
            _originalChart.Enabled = True
            _adjustedChart.Enabled = True
            _editSettingsButton.Enabled = True
            _zoomLockCheckBox.Enabled = True
            DrawRanges()
            PerformMedianFiltering()
            Exit Sub
        End If

        ' Read-only still allows zooming and tooltips on both charts. Only editing is blocked.
        If isActive And openReadonly Then
            _isActiveCheckBox.Enabled = False
            _originalChart.Enabled = True
            _adjustedChart.Enabled = True
            _editSettingsButton.Enabled = False
            _zoomLockCheckBox.Enabled = True
            DrawRanges()
            PerformMedianFiltering()
            Exit Sub
        End If

        ' Only the chart cursors are deleted here. _rangeLineTable keeps its entries until
        ' DrawRanges clears them on the next activation.
        If Not isActive Then
            ClearChart(_originalChart)
            ClearChart(_adjustedChart)
            For Each id As Integer In _rangeLineTable.Keys
                BChart5.cCursorDelete(_originalChart.lChart, id)
            Next
            SetOriginalChartLabels(isActive, _TURNED_OFF_MESSAGE)
            SetAdjustedChartLabels(isActive, _TURNED_OFF_MESSAGE, False)

            ' In read-only mode the check box is disabled so the inactive state cannot be switched
            ' back on.
            _isActiveCheckBox.Enabled = Not (openReadonly)
            _originalChart.Enabled = False
            _adjustedChart.Enabled = False
            _editSettingsButton.Enabled = False
            _zoomLockCheckBox.Enabled = False
            _inRangeLabel.Text = ""
            _aboveRangeLabel.Text = ""
            _belowRangeLabel.Text = ""
            _curvesLabel.Text = ""
            _totalPointsLabel.Text = ""
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Records by chart name that a chart has been filled once. Adding is skipped for names already
    ''' present, so each name appears at most once.
    ''' </summary>
    Private Sub SetChartAsUpdatedAtLeastOnce(ByVal chart As AxBchart)
        If Not _chartsUpdatedAtLeastOnce.Contains(chart.Name) Then _chartsUpdatedAtLeastOnce.Add(chart.Name)
    End Sub
    ''' <summary>
    ''' Holds names of charts that have been filled once. It is recreated on each DoModal call so
    ''' zoom lock never applies to the first drawing in a session.
    ''' </summary>
    Private _chartsUpdatedAtLeastOnce As List(Of String)

#Region "Charts"
    ''' <summary>
    ''' Sets autoscale and dialog options on both charts and writes their labels. AxisId and LabelId
    ''' act as selectors, so each is set before the properties meant for that axis or label.
    ''' </summary>
    Private Sub InitializeCharts(ByVal reportPointName As String, ByVal responseType As String, ByVal yAxisLabel As String, ByVal yAxisUnit As String)
        Dim yAxisCycleLabel As String

        ' A single entry in FileCyclesTable labels the x axis by cycle alone. Any other count uses
        ' the combined file and cycle wording.
        If _medianFiltering.FileCyclesTable.Count = 1 Then
            yAxisCycleLabel = "Cycle"
        Else
            yAxisCycleLabel = "File & Cycle"
        End If

        ' Original chart
        With _originalChart
            .AutoZoom = True
            .DlgScale = 1 'disable Options button
            .DlgGridlines = 1 'disable Gridlines option
            .DlgLegend = 1 'disable legends option
            ' The same autoscale flags are written to the bottom, left and right axes in turn.
            ' Bottom is selected again at the end, so later axis writes go to the x axis.
            .AxisId = AxisPosition.Bottom
            .AxisAutoScale = AxisAutoScaleStyle.VisiblePoints Or AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Left
            .AxisAutoScale = AxisAutoScaleStyle.VisiblePoints Or AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Right
            .AxisAutoScale = AxisAutoScaleStyle.VisiblePoints Or AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Bottom

            .LabelId = LabelPosition.CenterTop
            .LabelOrientation = LabelOrientation.Horizontal
            .LabelText = "Before filtering"
            .LabelId = LabelPosition.CenterBottom
            .LabelOrientation = LabelOrientation.Horizontal
            .LabelText = yAxisCycleLabel
            ' The x axis label starts hidden. SetOriginalChartLabels(True, ...) makes it visible
            ' once data is shown.
            .LabelVisible = False
            .LabelId = LabelPosition.LeftCenter
            .LabelOrientation = _LABEL_ORIENTATION_VERTICAL
            .LabelText = yAxisLabel
            .LabelVisible = True
            .LabelId = LabelPosition.LeftTop
            .LabelOrientation = LabelOrientation.Horizontal
            .LabelText = yAxisUnit
            .LabelVisible = True

            .TabStop = False
        End With

        ' Adjusted chart
        With _adjustedChart
            .AutoZoom = True
            .DlgScale = 1         'disable Options button
            .DlgGridlines = 1     'disable Gridlines option
            .DlgLegend = 1        'disable legends option
            ' set axis autoscale style
            .AxisId = AxisPosition.Bottom
            .AxisAutoScale = AxisAutoScaleStyle.VisiblePoints Or AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Left
            .AxisAutoScale = AxisAutoScaleStyle.VisiblePoints Or AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Right
            .AxisAutoScale = AxisAutoScaleStyle.VisiblePoints Or AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Bottom

            ' Set labels 
            .LabelId = LabelPosition.CenterTop
            .LabelOrientation = LabelOrientation.Horizontal
            .LabelText = "After filtering"
            .LabelId = LabelPosition.CenterBottom
            .LabelOrientation = LabelOrientation.Horizontal
            .LabelText = yAxisCycleLabel
            .LabelVisible = False
            .LabelId = LabelPosition.LeftCenter
            .LabelOrientation = _LABEL_ORIENTATION_VERTICAL
            ' The adjusted chart builds its y label from the response type and report point. It
            ' sets no LeftTop unit label, unlike the original chart.
            .LabelText = responseType & " - " & reportPointName & " - Median filtered"
            .LabelVisible = True
            .TabStop = False
        End With
    End Sub

    ''' <summary>
    ''' Fills one chart from the filtering result: the raw points for the original chart, the
    ''' adjusted points for the adjusted chart. It also draws a median line on the original chart
    ''' and recomputes the curve list and point counts. It is called once per chart, so the labels
    ''' end up holding the second call's values.
    ''' </summary>
    Private Sub UpdateChart(ByVal chart As AxBchart)
        ' Reset each call, so after two calls the label lists visible curves once rather than
        ' twice.
        _curvesLabel.Text = ""

        For Each adjustment As MedianFilteringCurveAdjustment In _medianFiltering.CurveAdjustments.Values
            If _visibleCurves.Contains(adjustment.CurveName) Then
                _curvesLabel.Text += " " & adjustment.CurveName
                Dim pointItems As List(Of PointItem)
                ' The same loop serves both charts. Only the source list differs.
                If chart Is _originalChart Then
                    pointItems = adjustment.PointItems
                Else
                    pointItems = adjustment.PointItemsAdjusted
                End If

                ' Both arrays start with one element, so Length is at least 1 even when no median
                ' points are added.
                Dim xArray(0) As Double
                Dim yArray(0) As Double
                Dim i As Integer = 0

                For Each point As PointItem In pointItems
                    ' Excluded or invalid points are not plotted, but the counts further down
                    ' still include them.
                    If point.IsIncluded AndAlso point.IsValid Then
                        Dim newPoint As New PlotPoint(point.FileNumber, point.CycleNumber, point.CurveName, SortOrder.AsDefined)
                        newPoint.x = CSng(point.XValue)
                        newPoint.y = CSng(point.YValue)
                        newPoint.Data.Label = point.ToolTip

                        ' Points whose CycleASP is Low are drawn red and all others black.
                        If point.CycleASP = CycleASP.Low Then
                            newPoint.Color = Color.Red
                        Else
                            newPoint.Color = Color.Black
                        End If

                        newPoint.LabelVisible = bcLabelVisible.bcHide

                        AddPointToChart(chart, newPoint)
                    End If
                Next point

                ' Median arrays are filled only for the original chart. For the adjusted chart
                ' they stay at length 1, so the check below never draws a line there.
                If chart Is _originalChart Then
                    For Each point As PointItem In adjustment.MedianPointItems
                        If point.IsIncluded AndAlso point.IsValid Then
                            ' ReDim Preserve grows the arrays to i+1 elements. For example, three
                            ' median points give lengths 1, 2, 3, so the first point reuses the
                            ' initial slot.
                            ReDim Preserve xArray(i)
                            ReDim Preserve yArray(i)
                            xArray(i) = point.XValue
                            yArray(i) = point.YValue
                            i += 1
                        End If
                    Next point
                End If

                ' Requires at least three median points. One or two leave Length at 1 or 2 and no
                ' curve is created.
                If xArray.Length >= 3 Then
                    ' Draw median line in original chart
                    CreateMedianCurve("Median", xArray, yArray, Color.Plum)
                End If
            End If
        Next adjustment

        ' Counts every point of the visible curves in PointItems, whatever their IsIncluded or
        ' IsValid state.
        Dim accPoints As Integer = (From curve In _medianFiltering.CurveAdjustments.Values Where _visibleCurves.Contains(curve.CurveName)
                                    From point In curve.PointItems Select point).Count()
        _totalPointsLabel.Text = accPoints.ToString(CultureInfo.CurrentCulture)

        ' Strictly below the lower limit. A point exactly at the limit is not counted here.
        accPoints = (From curve In _medianFiltering.CurveAdjustments.Values Where _visibleCurves.Contains(curve.CurveName)
                     From point In curve.PointItems
                     Where point.YValue < _lowerLimit.Level Select point).Count()
        _belowRangeLabel.Text = accPoints.ToString(CultureInfo.CurrentCulture)

        accPoints = (From curve In _medianFiltering.CurveAdjustments.Values Where _visibleCurves.Contains(curve.CurveName)
                     From point In curve.PointItems
                     Where point.YValue > _upperLimit.Level Select point).Count()
        _aboveRangeLabel.Text = accPoints.ToString(CultureInfo.CurrentCulture)

        ' Both bounds are strict. With lower 2 and upper 8, a point at 2 or 8 falls in none of the
        ' three counts, so in + below + above can be less than the total.
        accPoints = (From curve In _medianFiltering.CurveAdjustments.Values Where _visibleCurves.Contains(curve.CurveName)
                     From point In curve.PointItems
                     Where point.YValue < _upperLimit.Level And point.YValue > _lowerLimit.Level Select point).Count()
        _inRangeLabel.Text = accPoints.ToString(CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Deletes all curves and points, then rescales. A negative return code from either delete call
    ''' is raised as a BChartException.
    ''' </summary>
    Private Sub ClearChart(ByVal chart As AxBchart)
        Dim ret As Integer = BChart5.cCrvDeleteAll(chart.lChart)
        If ret < 0 Then
            Throw New BChartException("cCrvDeleteAll", ret)
        End If

        ret = BChart5.cPointRemoveAll(chart.lChart)
        If ret < 0 Then
            Throw New BChartException("cPointRemoveAll", ret)
        End If

        ' Rescaling depends on _chartsUpdatedAtLeastOnce, which is why DoModal creates that list
        ' before any chart is cleared.
        RescaleChart(chart)
    End Sub

    ''' <summary>
    ''' Zoom lock applies only to a chart already filled once and only while the lock box is
    ''' checked. Otherwise BChartRescale gets False.
    ''' </summary>
    Private Sub RescaleChart(ByVal chart As AxBchart)
        Dim isChartUpdated As Boolean = _chartsUpdatedAtLeastOnce.Contains(chart.Name) AndAlso _zoomLockCheckBox.Checked
        BChart5Util.BChartRescale(chart, isChartUpdated, AXIS_OPTIONS, AXIS_OPTIONS)
    End Sub

    ''' <summary>
    ''' Adds one point to a chart. Points whose y is infinite or NaN are skipped silently, so they
    ''' never reach the chart.
    ''' </summary>
    Private Shared Sub AddPointToChart(ByVal chart As AxBchart, ByVal point As BchartLib.IbcPointItem)
        If Not Double.IsInfinity(point.y) AndAlso Not Double.IsNaN(point.y) Then
            Dim ret As Integer = BChart5.cPointAdd(chart.lChart, point)
            If ret < 0 Then
                Throw New BChartException("cPointAdd", ret)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts mouse coordinates into the chart point under them. point is filled by reference and
    ''' may come back Nothing when no point is hit.
    ''' </summary>
    Private Shared Sub CoordinatesToPoint(ByVal xCoordinate As Integer, ByVal yCoordinate As Integer, ByRef point As BchartLib.IbcPointItem, ByVal chart As AxBchart)
        Dim ret As Integer = BChart5.cPt2Point(chart.lChart, xCoordinate, yCoordinate, point)
        If ret < 0 Then
            Throw New BChartException("cPt2Point", ret)
        End If
    End Sub

    ''' <summary>
    ''' Returns the id of the cursor line at the given coordinates. Callers treat a positive value
    ''' as a hit, and a negative code is raised as an exception.
    ''' </summary>
    Private Shared Function CoordinatesToCursor(ByVal chart As Integer, ByVal xCoordinate As Integer, ByVal yCoordinate As Integer) As Integer
        Dim ret As Integer = BChart5.cPt2Cursor(chart, xCoordinate, yCoordinate)

        If ret < 0 Then
            Throw New BChartException("cPt2Cursor", ret)
        End If

        Return ret
    End Function
#End Region

#Region "Tooltips"
    Private Sub InitiateToolTip()
        ' Five seconds visible, one second before showing, half a second between reshows, in
        ' milliseconds.
        InitiateToolTipDelays(5000, 1000, 500)
    End Sub

    Private Sub InitiateToolTipDelays(ByVal autoPopDelay As Integer, ByVal initialDelay As Integer, ByVal reshowDelay As Integer)
        _tooltip.AutoPopDelay = autoPopDelay
        _tooltip.InitialDelay = initialDelay
        _tooltip.ReshowDelay = reshowDelay
    End Sub
#End Region

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            HelpManager.Instance.ShowHelp(Me, HelpNavigator.Topic, "Shared_MedianFiltering")
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#Region "Range Limit"
    ''' <summary>
    ''' Rebuilds the limit lines on the original chart. It deletes every cursor in the table, clears
    ''' it, then creates one line per limit whose level is not NaN: red for upper, blue for lower.
    ''' New cursor ids replace the old keys.
    ''' </summary>
    Private Sub DrawRanges()
        Dim id As Integer
        For Each id In _rangeLineTable.Keys
            BChart5.cCursorDelete(_originalChart.lChart, id)
        Next
        _rangeLineTable.Clear()

        ' A NaN level means no limit, so no line or table entry is made for it.
        If Double.IsNaN(_upperLimit.Level) = False Then
            id = DrawRangeLine(_upperLimit.Level, Color.Red)
            _rangeLineTable.Add(id, _upperLimit)
        End If
        If Double.IsNaN(_lowerLimit.Level) = False Then
            id = DrawRangeLine(_lowerLimit.Level, Color.Blue)
            _rangeLineTable.Add(id, _lowerLimit)
        End If
    End Sub

    ''' <summary>
    ''' Creates a horizontal cursor on the original chart in the given colour and moves it to
    ''' yValue. Returns the cursor id that DrawRanges stores as the table key.
    ''' </summary>
    Private Function DrawRangeLine(ByVal yValue As Double, ByVal clr As Color) As Integer
        Dim cursorId As Integer
        ' RGB packs the colour's red, green and blue bytes into the integer colour value the chart
        ' API takes.
        cursorId = BChart5.cCursorCreate(_originalChart.lChart, bcCursorType.bcCursorTypeYPoint, RGB(clr.R, clr.G, clr.B))
        If cursorId < 0 Then
            Throw New BChartException("cCursorCreate", cursorId)
        End If
        ' The x argument is 0. Only yValue matters for this cursor type as used here.
        Dim retVal As Integer = BChart5.cCursorMove(_originalChart.lChart, cursorId, 0, yValue)
        If retVal < 0 Then
            Throw New BChartException("cCursorMove", retVal)
        End If

        Return cursorId
    End Function

    ''' <summary>
    ''' Always draws on the original chart, whatever chart the caller is filling. It creates an
    ''' external curve, passes the x and y arrays through Handle wrappers and sets triangle markers
    ''' of size 15 in the given colour. Returns the curve handle.
    ''' </summary>
    Friend Function CreateMedianCurve(ByVal curveName As String, ByVal xArray As Double(), ByVal yArray As Double(), ByVal color As Color) As Integer
        Dim handle As Integer
        handle = BChart5.cCrvCreate(_originalChart.lChart, curveName, -1, 0, _
                       bcCrvShowIn.bcCrvShowInFrontFrame, _
                       bcCrvType.bcCrvTypeExternal, RGB(color.R, color.G, color.B))
        If handle < 0 Then
            Throw New BChartException("cCrvCreate", handle)
        End If

        Dim retVal As Integer

        ' The arrays are wrapped so their data can be passed as handles with a point count. Both
        ' wrappers must be freed afterwards.
        Dim xHandle As Handle = New Handle(xArray)
        Dim yHandle As Handle = New Handle(yArray)

        Try
            retVal = BChart5.cCrvXYSetArrays(_originalChart.lChart, handle, CType(xHandle.Type, Integer), xHandle.NoPoints, xHandle.Handle, yHandle.Handle)
            ' Here any nonzero code is a failure, while cCrvCreate signals failure only with a
            ' negative value.
            If retVal <> 0 Then
                Throw New BChartException("cCrvXYSetArrays", retVal)
            End If

            retVal = BChart5.cCrvSetMarker(_originalChart.lChart, handle, bcIconType.bcIconTypeTriangle, 15, RGB(color.R, color.G, color.B))
            If retVal <> 0 Then
                Throw New BChartException("cCrvSetMarker", retVal)
            End If
        Finally
            ' Freed in Finally so the handles are released even when setting arrays or markers
            ' throws.
            xHandle.Free()
            yHandle.Free()
        End Try

        Return handle
    End Function
#End Region

#Region "Cancel"

    ''' <summary>
    ''' Every toggle of the check box re-runs SetEnableStatus, so turning it on triggers a full
    ''' filtering pass.
    ''' </summary>
    Private Sub OnIsActiveCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _isActiveCheckBox.CheckedChanged
        Try
            SetEnableStatus(_isActiveCheckBox.Checked, _readOnlyMode)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Accepts the dialog when filtering is off, or when it is on and the filtering object reports
    ''' a valid adjustment. Otherwise it shows an information message and the dialog stays open.
    ''' </summary>
    Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Dim errorMessage As String = "The median filtering could not be performed." & Environment.NewLine & "Please use valid settings or cancel the median filtering."
        Try
            If (_isActiveCheckBox.Checked AndAlso _medianFiltering.HasValidAdjustment) Or Not _isActiveCheckBox.Checked Then
                ' A non-empty question asks the user to confirm first. Answering No keeps the
                ' dialog open.
                If _acceptQuestion <> "" Then
                    Dim result As DialogResult = EvalMessageBox(_acceptQuestion, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = System.Windows.Forms.DialogResult.No Then Exit Sub
                End If
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                EvalMessageBox(errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult here, so DoModal copies isActive back only if the form's
    ''' result is OK.
    ''' </summary>
    Private Sub OnCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#Region "Original Chart"

    ''' <summary>
    ''' On a left press, checks whether the pointer is over a limit line. If so, that limit becomes
    ''' the one to drag, the resize cursor is shown and chart auto-zoom is switched off so the drag
    ''' does not start a zoom.
    ''' </summary>
    Private Sub OnOriginalChart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _originalChart.MouseDownEvent
        Try
            If e.button = 1 Then
                _leftMouseButtonDown = True
            Else
                _leftMouseButtonDown = False
            End If

            If _leftMouseButtonDown Then
                Dim id As Integer = CoordinatesToCursor(_originalChart.lChart, e.x, e.y)
                ' The table lookup assumes every positive cursor id from the hit test is a limit
                ' line stored in _rangeLineTable.
                If id > 0 Then 'If pointer is placed on a line
                    _currentMovingRange = _rangeLineTable.Item(id)
                    Cursor = Cursors.SizeNS
                    ' In read-only mode the hit is still found, but the drag target is cleared, so
                    ' mouse moves never change a limit.
                    If _readOnlyMode Then _currentMovingRange = Nothing
                    ' AutoZoom is switched off even in read-only mode. The mouse-up handler always
                    ' turns it back on.
                    _originalChart.AutoZoom = False
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_parentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ends any drag. Filtering is re-run only if a limit was actually being dragged, so a plain
    ''' click does not recompute.
    ''' </summary>
    Private Sub OnOriginalChart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _originalChart.MouseUpEvent
        Try
            _leftMouseButtonDown = False
            If Not _currentMovingRange Is Nothing Then
                _currentMovingRange = Nothing
                PerformMedianFiltering()
            End If
            ' Restores the auto-zoom that the mouse-down handler turned off for a line hit.
            _originalChart.AutoZoom = True
            Cursor = Cursors.Default
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Has two jobs. While the left button is held with a limit selected, it moves that limit line
    ''' and updates its level. Otherwise it updates the tooltip to the label of the point under the
    ''' mouse, or clears it.
    ''' </summary>
    Private Sub OnOriginalChartMouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _originalChart.MouseMoveEvent
        Dim activePoint As IbcPointItem = Nothing
        Dim activeBcPoint As bcPointItem
        Dim chart As AxBchart
        Try
            chart = CType(sender, AxBchart)
            ' Static locals keep the last position between events. Starting at Integer.MinValue
            ' makes the first move always differ.
            Static lastOriginalMouseMoveX As Integer = Integer.MinValue
            Static lastOriginalMouseMoveY As Integer = Integer.MinValue

            ' Resolved on every move, even while dragging, so a failure in the point lookup
            ' reaches the catch block.
            CoordinatesToPoint(e.x, e.y, activePoint, chart)
            activeBcPoint = CType(activePoint, bcPointItem)

            ' Hover feedback for limit lines is shown only when editing is allowed.
            If Not _readOnlyMode Then
                If CoordinatesToCursor(_originalChart.lChart, e.x, e.y) > 0 Then
                    Cursor = Cursors.SizeNS
                Else
                    Cursor = Cursors.Default
                End If
            End If

            ' Device coordinates are converted to chart units, the cursor is moved and the
            ' RangeLimit level is set. Setting Level is what the UpdateLevel handlers respond to.
            If _leftMouseButtonDown Then
                If Not _currentMovingRange Is Nothing Then
                    Cursor = Cursors.SizeNS
                    Dim xValue, yValue As Double
                    _originalChart.DP2UP(e.x, e.y, xValue, yValue)
                    BChart5.cCursorMove(_originalChart.lChart, _currentMovingRange.Id, xValue, yValue)
                    _currentMovingRange.Level = yValue
                End If
            Else
                ' The tooltip is set only when the mouse has moved to a new pixel, which avoids
                ' resetting it on repeated events at the same spot.
                If activeBcPoint Is Nothing Then
                    If Not (lastOriginalMouseMoveX = e.x AndAlso lastOriginalMouseMoveY = e.y) Then
                        _tooltip.SetToolTip(chart, "")
                        lastOriginalMouseMoveX = e.x
                        lastOriginalMouseMoveY = e.y
                    End If
                ElseIf Not activeBcPoint Is Nothing AndAlso activeBcPoint.ItemData = 1 Then
                    If Not (lastOriginalMouseMoveX = e.x AndAlso lastOriginalMouseMoveY = e.y) Then
                        _tooltip.SetToolTip(chart, (CType(activeBcPoint.Data, bcPointData)).Label)
                        lastOriginalMouseMoveX = e.x
                        lastOriginalMouseMoveY = e.y
                    End If
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region "Adjusted Chart"
    ''' <summary>
    ''' Tracks the left button on the adjusted chart only to suppress tooltip changes while it is
    ''' held.
    ''' </summary>
    Private Sub _adjustedChart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _adjustedChart.MouseDownEvent
        Try
            If e.button = 1 Then
                _leftMouseButtonDownAdjChart = True
            Else
                _leftMouseButtonDownAdjChart = False
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _adjustedChart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _adjustedChart.MouseUpEvent
        Try
            _leftMouseButtonDownAdjChart = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tooltip handling for the adjusted chart. It mirrors the original chart's handler but has no
    ''' limit lines to hover or drag.
    ''' </summary>
    Private Sub OnAdjustedChartMouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _adjustedChart.MouseMoveEvent
        Dim activePoint As IbcPointItem = Nothing
        Dim chart As AxBchart
        Try
            chart = CType(sender, AxBchart)
            Dim activeBcPoint As bcPointItem
            Static lastAdjustedMouseMoveX As Integer = Integer.MinValue
            Static lastAdjustedMouseMoveY As Integer = Integer.MinValue

            CoordinatesToPoint(e.x, e.y, activePoint, chart)
            activeBcPoint = CType(activePoint, bcPointItem)

            ' While the left button is down on this chart, tooltips are left as they are.
            If Not _leftMouseButtonDownAdjChart Then
                If activeBcPoint Is Nothing Then
                    If Not (lastAdjustedMouseMoveX = e.x AndAlso lastAdjustedMouseMoveY = e.y) Then
                        _tooltip.SetToolTip(chart, "")
                        lastAdjustedMouseMoveX = e.x
                        lastAdjustedMouseMoveY = e.y
                    End If
                ElseIf Not activeBcPoint Is Nothing AndAlso activeBcPoint.ItemData = 1 Then
                    If Not (lastAdjustedMouseMoveX = e.x AndAlso lastAdjustedMouseMoveY = e.y) Then
                        _tooltip.SetToolTip(chart, (CType(activeBcPoint.Data, bcPointData)).Label)
                        lastAdjustedMouseMoveX = e.x
                        lastAdjustedMouseMoveY = e.y
                    End If
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

#Region "Range Limit"
    ''' <summary>
    ''' WithEvents lets the UpdateLevel handlers below respond whenever these limit objects raise
    ''' the event.
    ''' </summary>
    Private WithEvents _lowerLimit As RangeLimit
    Private WithEvents _upperLimit As RangeLimit
    ''' <summary>
    ''' Set only while a limit line is being dragged. Nothing means no drag is in progress.
    ''' </summary>
    Private _currentMovingRange As RangeLimit
    ''' <summary>
    ''' Keys are cursor ids from DrawRangeLine, so they change each time DrawRanges rebuilds the
    ''' lines.
    ''' </summary>
    Private _rangeLineTable As Dictionary(Of Integer, RangeLimit)

    ''' <summary>
    ''' Updates the lower label and redraws the lines, then keeps upper above lower. For example,
    ''' lower moved to 5.0 with upper at 4.8 pushes upper to 5.01.
    ''' </summary>
    Private Sub _lowerLimit_UpdateLevel(ByVal level As Double) Handles _lowerLimit.UpdateLevel
        Try
            _lowRangeLabel.Text = level.ToString(_medianFiltering.NumericalFormat, CultureInfo.CurrentCulture)
            DrawRanges()
            ' If setting upper raises its own UpdateLevel, that handler's check 5.0 >= 5.01 is
            ' false, so the two handlers do not keep adjusting each other.
            If _upperLimit.Level <= _lowerLimit.Level Then
                _upperLimit.Level = _lowerLimit.Level + 0.01
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the lower handler. If upper drops to or below lower, lower is pulled to upper
    ''' minus 0.01, so upper 3.0 over lower 3.2 makes lower 2.99.
    ''' </summary>
    Private Sub _upperLimit_UpdateLevel(ByVal level As Double) Handles _upperLimit.UpdateLevel
        Try
            _highRangeLabel.Text = level.ToString(_medianFiltering.NumericalFormat, CultureInfo.CurrentCulture)
            DrawRanges()
            If _lowerLimit.Level >= _upperLimit.Level Then
                _lowerLimit.Level = _upperLimit.Level - 0.01
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the settings dialog with the current width and limits. Only on OK are the values
    ''' written back to the filtering window and limits, the three labels refreshed and filtering
    ''' re-run.
    ''' </summary>
    Private Sub EditSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editSettingsButton.Click
        Dim settingsDialog As New EditSettingsForm
        Try
            ' Local copies are handed to the dialog, and the code reads them back only after OK,
            ' so a cancel leaves settings untouched.
            Dim windowWidth As Integer = _medianFiltering.Window.Width
            Dim upperLimit As Double = _upperLimit.Level
            Dim lowerLimit As Double = _lowerLimit.Level
            ' Window.MinWindowWidth is passed as the lower bound for the width the dialog accepts.
            Dim result As DialogResult = settingsDialog.DoModal(Me, _medianFiltering.NumericalFormat, windowWidth, Window.MinWindowWidth, upperLimit, lowerLimit)
            If result = DialogResult.OK Then
                _medianFiltering.Window.Width = windowWidth
                ' Setting upper before lower means the limit handlers compare against the new
                ' upper when lower is applied.
                _upperLimit.Level = upperLimit
                _lowerLimit.Level = lowerLimit
                _highRangeLabel.Text = upperLimit.ToString(_medianFiltering.NumericalFormat, CultureInfo.CurrentCulture)
                _lowRangeLabel.Text = lowerLimit.ToString(_medianFiltering.NumericalFormat, CultureInfo.CurrentCulture)
                _windowWidthLabel.Text = windowWidth.ToString(CultureInfo.CurrentCulture)
                ' Re-run even when only the window width changed, since the width affects the
                ' adjusted curves.
                PerformMedianFiltering()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region
End Class
