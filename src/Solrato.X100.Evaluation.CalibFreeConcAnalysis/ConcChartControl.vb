' Hosts a third-party chart control and adds curve plotting, draggable cursors, one mouse-drawn X
' selection area and two movable vertical fit-range lines. Callers run Init first, then add curves
' and cursors, usually between BeginUpdate and EndUpdate so the chart redraws and rescales once.
' The three mouse handlers work as one state machine through shared fields: MouseDown records what
' was hit, MouseMove drags it, and MouseUp commits the result, resets the flags and raises events.
' Temporary curves and tooltips are tracked by chart curve id so Clear and ClearTemporary can
' remove them later.
Imports Solrato.ExceptionManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.DataManagementBase.BChart5
Imports Solrato.X100.Evaluation.Shared.BChart5Util
Imports BchartLib
Imports AxBchartLib


Public Class ConcChartControl
	Inherits System.Windows.Forms.UserControl

#Region " Types "

    ''' <summary>
    ''' Bit flags for the chart's axis auto-scale options; the values are powers of two so they can
    ''' be combined with Or, and this class only ORs in AddMargin.
    ''' </summary>
    Private Enum AxisAutoScaleStyle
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

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised with True when a selection area exists after a change and False when it has been
    ''' removed.
    ''' </summary>
    Friend Event SelectionChanged(ByVal sender As Object, ByVal selection As Boolean)
    ''' <summary>
    ''' Forwards the chart's own zoom event, passing this control rather than the inner chart as
    ''' sender.
    ''' </summary>
    Friend Event Zoom(ByVal sender As ConcChartControl, ByVal zoom As Boolean)
    ''' <summary>
    ''' Raised on every mouse move while the left fit-range line is dragged, with the unrounded user
    ''' X value.
    ''' </summary>
    Friend Event ChangedLeftFitRange(ByVal fitStart As Double)
    ''' <summary>
    ''' Raised on every mouse move while the right fit-range line is dragged, with the unrounded
    ''' user X value.
    ''' </summary>
    Friend Event ChangedRightFitRange(ByVal fitEnd As Double)
    ''' <summary>
    ''' Raised at the end of every mouse-up, whether or not a range line was moved.
    ''' </summary>
    Friend Event RangesUpdated()

#End Region

#Region " Private variables "
    ''' <summary>
    ''' Set by Init; only when True does a button-2 press start a new selection area.
    ''' </summary>
    Private _allowSelectionInChart As Boolean
    ''' <summary>
    ''' Chart id of the committed selection area; 0 means there is no selection.
    ''' </summary>
    Private _selectionId As Integer
    ''' <summary>
    ''' Nonzero only between a mouse-down that starts dragging a selection area and the next
    ''' mouse-up.
    ''' </summary>
    Private _trackSelectionId As Integer
    ''' <summary>
    ''' The two cursors created by CreateHorisontalMirrorCursors; they stay at opposite Y values (y
    ''' and -y).
    ''' </summary>
    Private _horizMirrorCursorId1 As Integer
    Private _horizMirrorCursorId2 As Integer
    ''' <summary>
    ''' Id of the mirror cursor being dragged, or 0 when none; MouseUp resets it.
    ''' </summary>
    Private _trackHorizMirrorCursorId As Integer
    Private _toolTip As ToolTip
    ''' <summary>
    ''' Tooltip text keyed by chart curve id; Add throws on a duplicate id, so Clear must empty it
    ''' before ids can be reused.
    ''' </summary>
    Private _curveToolTipDictionary As Dictionary(Of Integer, String)
    Private _cursorToolTipDictionary As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Ids of curves that ClearTemporary deletes from the chart.
    ''' </summary>
    Private _tempCurves As List(Of Integer)
    ''' <summary>
    ''' Set on a button-1 press and reset on mouse-up; while set, range dragging is allowed and
    ''' tooltip updates are skipped.
    ''' </summary>
    Private _leftMouseButtonDown As Boolean
    Private _yAxisScaleMargin As Boolean
    Private _moveableRanges As Boolean
    ''' <summary>
    ''' Cursor ids of the fit-range lines; -1 until AddFitRangeLines creates them.
    ''' </summary>
    Private _rangeLineLeftHandle As Integer = -1
    Private _rangeLineRightHandle As Integer = -1
    Private _rangeLineLeftHit As Boolean = False
    Private _rangeLineRightHit As Boolean = False
    ''' <summary>
    ''' Last accepted X of each range line, rounded to an integer; used as the limit the other line
    ''' may not cross.
    ''' </summary>
    Private _rangeLineLeftPosition As Integer
    Private _rangeLineRightPosition As Integer

    Private Const _AXIS_OPTIONS As Integer = 124  'Refer help for cAxisAutoScale to understand this constant values 

#End Region

#Region " Properties "

    Friend ReadOnly Property ChartId() As Integer
        Get
            ' Native chart handle passed to the cXxx library functions; SetXRange reads it from
            ' another instance.
            Return _chart.lChart
        End Get
    End Property

    Friend Property AutoRedraw() As Boolean
        Get
            Return _chart.AutoRedraw
        End Get
        Set(ByVal value As Boolean)
            _chart.AutoRedraw = value
        End Set
    End Property

    Friend Property ZoomLockVisible() As Boolean
        Get
            Return Me._zoomLockChk.Visible
        End Get
        Set(ByVal value As Boolean)
            Me._zoomLockChk.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' Selects the bottom axis as a side effect, so later AxisMin/AxisMax reads on _chart refer to
    ''' the X axis.
    ''' </summary>
    Friend ReadOnly Property XAxisAutoScale() As Boolean
        Get
            _chart.AxisId = cAxis4.Bottom
            Return _chart.AxisAutoScale
        End Get
    End Property

    Friend ReadOnly Property XAxisLogScale() As Boolean
        Get
            _chart.AxisId = cAxis4.Bottom
            Return _chart.AxisLogScale
        End Get
    End Property


    Friend ReadOnly Property XAxisMin() As Single
        Get
            _chart.AxisId = cAxis4.Bottom
            Return _chart.AxisMin
        End Get
    End Property

    Friend ReadOnly Property XAxisMax() As Single
        Get
            _chart.AxisId = cAxis4.Bottom
            Return _chart.AxisMax
        End Get
    End Property

    ''' <summary>
    ''' LabelId picks which label the following LabelText assignment writes to, so the two lines
    ''' must stay in this order.
    ''' </summary>
    Friend WriteOnly Property Title() As String
        Set(ByVal value As String)
            _chart.LabelId = cLabel4.Title
            _chart.LabelText = value
        End Set
    End Property

    Friend Property AllowLegend() As Boolean
        Get
            Return _chart.DlgLegend
        End Get
        Set(ByVal value As Boolean)
            ' CShort(True) is -1, the usual COM value for true.
            _chart.DlgLegend = CShort(value)
        End Set
    End Property

    Friend Property YAxisMargin() As Boolean
        Get
            Return Me._yAxisScaleMargin
        End Get
        Set(ByVal value As Boolean)
            _yAxisScaleMargin = value
        End Set
    End Property


#End Region

#Region " Methods "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Must run before any other member: it creates the tooltip dictionaries, the temporary-curve
    ''' list and the ToolTip, which the other methods use without null checks.
    ''' </summary>
    Friend Sub Init(ByVal xAxisQuantity As String, ByVal xAxisUnit As String, ByVal yAxisQuantity As String, ByVal yAxisUnit As String, ByVal allowSelectionsInChart As Boolean, ByVal legendsVisible As Boolean)
        With _chart
            .LabelId = BchartLib.cLabel4.XAxisQuantityLabel : .LabelText = xAxisQuantity
            .LabelId = BchartLib.cLabel4.XAxisUnitLabel : .LabelText = xAxisUnit
            .LabelId = BchartLib.cLabel4.YAxisUnitLabel : .LabelText = yAxisUnit
            ' Orientation is set while LabelId still points at the Y quantity label, so the
            ' rotation applies only to that label.
            .LabelId = BchartLib.cLabel4.YAxisQuantityLabel
            .LabelOrientation = BchartLib.cLeftLabelOrientation.Rotated90Clockwise
            .LabelText = yAxisQuantity
            .AllowPopupMenu = True
            .DlgGridlines = True
            .DlgLegend = True
            .DlgScale = 1 'customized scale
            .LegendVisible = legendsVisible
        End With

        BChartRescaleInitialize(Me._chart)

        _curveToolTipDictionary = New Dictionary(Of Integer, String)
        _cursorToolTipDictionary = New Dictionary(Of Integer, String)
        _tempCurves = New List(Of Integer)
        _allowSelectionInChart = allowSelectionsInChart
        _yAxisScaleMargin = False

        _toolTip = New ToolTip
        _toolTip.AutoPopDelay = 5000
        _toolTip.InitialDelay = 1000
        _toolTip.ReshowDelay = 500

        _leftMouseButtonDown = False
    End Sub

    ''' <summary>
    ''' Empties the tooltip maps and deletes temporary curves before clearing the chart, so no stale
    ''' id is left to collide with ids the chart hands out later.
    ''' </summary>
    Friend Sub Clear()
        _curveToolTipDictionary.Clear()
        _cursorToolTipDictionary.Clear()
        ClearTemporary()
        BChartClear(_chart)
    End Sub

    ''' <summary>
    ''' Deletes each recorded temporary curve from the chart; a failed delete throws before the list
    ''' is cleared, so the ids still in the list remain recorded.
    ''' </summary>
    Friend Sub ClearTemporary()
        Dim res As Integer

        For Each id As Integer In _tempCurves
            res = cCrvDelete(_chart.lChart, id)
            If res <> cResults.CR_OK Then
                Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvDelete", res)
            End If
        Next

        _tempCurves.Clear()
    End Sub

    ''' <summary>
    ''' Pair with EndUpdate; disabling AutoRedraw stops the chart from repainting after every curve
    ''' or cursor is added.
    ''' </summary>
    Public Sub BeginUpdate()
        _chart.AutoRedraw = False
    End Sub

    ''' <summary>
    ''' The base options go to BChartRescale unchanged, while scaleOptions also gets the AddMargin
    ''' bit when YAxisMargin is set; for example 592 Or 32 gives 624.
    ''' </summary>
    Public Sub EndUpdate()
        Dim options As Integer = 592
        Dim scaleOptions As Integer
        If (Me._yAxisScaleMargin) Then
            scaleOptions = options Or AxisAutoScaleStyle.AddMargin
        Else
            scaleOptions = options
        End If

        ' The zoom-lock box is honoured only while it is visible; a hidden box always means an
        ' unlocked rescale.
        If (Me._zoomLockChk.Visible) Then
            BChartRescale(_chart, Me._zoomLockChk.Checked, options, scaleOptions)
        Else
            BChartRescale(_chart, False, options, scaleOptions)
        End If
        _chart.AutoRedraw = True
    End Sub

    Friend Sub AddCurveToolTip(ByVal curveToolTip As String, ByVal chartCurveId As Integer)
        _curveToolTipDictionary.Add(chartCurveId, curveToolTip)
    End Sub

    Friend Sub AddTemporaryCurve(ByVal chartCurveId As Integer)
        _tempCurves.Add(chartCurveId)
    End Sub


    ''' <summary>
    ''' Fills fromX and toX with the X extent of the committed selection area; returns False when
    ''' there is no selection or the chart call fails, and then the ByRef values should not be
    ''' relied on.
    ''' </summary>
    Friend Function Selection(ByRef fromX As Double, ByRef toX As Double) As Boolean
        If _selectionId <> 0 Then
            If cSelAGetArea(_chart.lChart, _selectionId, fromX, 0, toX, 0) = cResults.CR_OK Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Does nothing when there is no selection; otherwise it removes the area and raises
    ''' SelectionChanged with False.
    ''' </summary>
    Friend Sub DeleteSelection()
        Dim res As Integer

        If _selectionId <> 0 Then

            res = cSelDelete(_chart.lChart, _selectionId)
            If res <> cResults.CR_OK Then
                Throw New Solrato.X100.Evaluation.Shared.BChartException("cSelDelete", res)
            End If

            _selectionId = 0

            RaiseEvent SelectionChanged(Me, _selectionId <> 0)
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 rather than throwing when the chart rejects the curve, so callers must check for
    ''' 0; on success the curve reuses the X values of templateCurveId and is marked temporary, so
    ''' ClearTemporary removes it.
    ''' </summary>
    Friend Function CreateODECurve(ByVal templateCurveId As Integer, ByVal curveName As String, ByVal expression As String, ByVal parameters As String, ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
        Dim chartCurveId As Integer

        chartCurveId = cCrvODECreate(_chart.lChart, curveName, expression, parameters, xStart, xStop, cXAxisSpacing.cLinear, cPoints.cNoPoints, RGB(color.R, color.G, color.B))
        If chartCurveId < 0 Then Return 0

        If cCrvUseXValuesFromCrv(_chart.lChart, chartCurveId, templateCurveId) < 0 Then Return 0

        AddCurveToolTip(curveName, chartCurveId)
        AddTemporaryCurve(chartCurveId)

        Return chartCurveId
    End Function

    ''' <summary>
    ''' Unnamed variant: no tooltip is registered, and it returns 0 when creation fails.
    ''' </summary>
    Friend Function CreateODECurve(ByVal expression As String, ByVal parameters As String, ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
        Dim chartCurveId As Integer

        chartCurveId = cCrvODECreate(_chart.lChart, "", expression, parameters, xStart, xStop, cXAxisSpacing.cLinear, cPoints.cNoPoints, RGB(color.R, color.G, color.B))
        If chartCurveId < 0 Then Return 0

        AddTemporaryCurve(chartCurveId)

        Return chartCurveId
    End Function

    ''' <summary>
    ''' Throws on failure instead of returning 0; the curve is not marked temporary, so only Clear
    ''' removes it.
    ''' </summary>
    Friend Function CreateExpressionCurve(ByVal curveName As String, ByVal expression As String, ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
        Dim chartCurveId As Integer

        chartCurveId = cCrvExprCreate(_chart.lChart, curveName, expression, xStart, xStop, cXAxisSpacing.cLinear, cPoints.cNoPoints, RGB(color.R, color.G, color.B))
        If chartCurveId < 0 Then
            Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvExprCreate", chartCurveId)
        End If

        AddCurveToolTip(curveName, chartCurveId)

        Return chartCurveId
    End Function

    ''' <summary>
    ''' Delegates with showInLegend True, then registers the curve name as its tooltip.
    ''' </summary>
    Friend Function CreateRIODECurve(ByVal curveName As String, ByVal expression As String, ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
        Dim id As Integer = CreateRIODECurve(curveName, expression, xStart, xStop, color, True)
        Dim res As Integer
        If (res < 0) Then
            Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvUseXValuesFromCrv", res)
        End If
        AddCurveToolTip(curveName, id)
        Return id
    End Function

    ''' <summary>
    ''' Throws if creation fails; the curve is recorded as temporary before the legend flag is set,
    ''' so a later failure still leaves it in the temporary list.
    ''' </summary>
    Friend Function CreateRIODECurve(ByVal curveName As String, ByVal expression As String, ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color, ByVal showInLegend As Boolean) As Integer
        Dim id As Integer
        Dim res As Integer
        id = cCrvRIODECreate(_chart.lChart, curveName, expression, xStart, xStop, cXAxisSpacing.cLinear, cPoints.cNoPoints, RGB(color.R, color.G, color.B))
        If (id < 0) Then
            Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvRIODECreate", id)
        End If

        AddTemporaryCurve(id)
        res = cCrvShowInLegend(_chart.lChart, id, CShort(showInLegend))
        If (id < 0 Or res <> cResults.CR_OK) Then
            Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvShowInLegend", res)
        End If

        Return id
    End Function

    ''' <summary>
    ''' Creates a curve with no connecting line and solid circle markers in the curve colour, so the
    ''' residuals show as separate points.
    ''' </summary>
    Friend Function CreateResidualCurve(ByVal curveName As String, ByVal xArray() As Double, ByVal yArray() As Double, ByVal color As Color) As Integer
        Dim chartCurveId As Integer
        Dim res As Integer

        chartCurveId = cCrvCreate(_chart.lChart, curveName, -1, cXAxisSpacing.cLinear, cCurveStyles.cNoCurve, cPoints.cNoPoints, RGB(color.R, color.G, color.B))
        If chartCurveId < 0 Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvCreate", chartCurveId)

        ' The handles wrap the managed arrays for the native call and are freed in Finally whether
        ' or not the chart calls succeed.
        Dim hX As Handle = New Handle(xArray)
        Dim hY As Handle = New Handle(yArray)
        Try
            res = cCrvXYSetArrays(_chart.lChart, chartCurveId, hX.Type, hX.NoPoints, hX.Handle, hY.Handle)

            If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvXYSetArrays", res)

            res = cCrvSetMarker(_chart.lChart, chartCurveId, cMarkerStyles.cCircle, cMarkerFillStyles.cSolidMarker, RGB(color.R, color.G, color.B))

            If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvSetMarker", res)

            AddCurveToolTip(curveName, chartCurveId)
        Finally
            hX.Free()
            hY.Free()
        End Try

        Return chartCurveId
    End Function

    Friend Function CreateSolidCurve(ByVal curveName As String, ByVal xArray() As Double, ByVal yArray() As Double, ByVal color As Color) As Integer
        Return CreateCurve(curveName, xArray, yArray, color, BchartLib.cCurveStyles.cSolid)
    End Function

    Friend Function CreateDashedCurve(ByVal curveName As String, ByVal xArray() As Double, ByVal yArray() As Double, ByVal color As Color) As Integer
        Return CreateCurve(curveName, xArray, yArray, color, BchartLib.cCurveStyles.cDashed)
    End Function

    ''' <summary>
    ''' Shared worker for the solid and dashed variants; curveStyle is passed straight to the chart
    ''' as the line style.
    ''' </summary>
    Friend Function CreateCurve(ByVal curveName As String, ByVal xArray() As Double, ByVal yArray() As Double, ByVal color As Color, ByVal curveStyle As Integer) As Integer
        Dim chartCurveId As Integer
        Dim res As Integer
        ' Unlike CreateResidualCurve, the handles are made before cCrvCreate, so the Finally block
        ' frees them even if curve creation fails.
        Dim hX As Handle = New Handle(xArray)
        Dim hY As Handle = New Handle(yArray)

        Try
            chartCurveId = cCrvCreate(_chart.lChart, curveName, -1, cXAxisSpacing.cLinear, curveStyle, cPoints.cNoPoints, RGB(color.R, color.G, color.B))
            If chartCurveId < 0 Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvCreate", chartCurveId)

            res = cCrvXYSetArrays(_chart.lChart, chartCurveId, hX.Type, hX.NoPoints, hX.Handle, hY.Handle)

            If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCrvXYSetArrays", res)

            AddCurveToolTip(curveName, chartCurveId)

        Finally
            hX.Free()
            hY.Free()
        End Try

        Return chartCurveId
    End Function
    ''' <summary>
    ''' Creates a horizontal cursor at height y; the id is not kept, so the cursor cannot be dragged
    ''' or found again through this class.
    ''' </summary>
    Public Sub CreateFixedHorizontalCursor(ByVal y As Double, ByVal color As Color)
        Dim cursorId As Integer
        Dim res As Integer

        cursorId = cCursorCreate(_chart.lChart, cCursorType.cCursorHorizontal, RGB(color.R, color.G, color.B))
        If cursorId <= 0 Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorCreate", cursorId)

        res = cCursorMove(_chart.lChart, cursorId, 0, y)
        If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorMove", res)
    End Sub
    ''' <summary>
    ''' Places two cursors symmetrically about zero; for example y = 2.5 gives cursors at 2.5 and
    ''' -2.5. MouseMove keeps that symmetry while either one is dragged.
    ''' </summary>
    Friend Sub CreateHorisontalMirrorCursors(ByVal y As Double, ByVal color As Color)
        Dim res As Integer

        _horizMirrorCursorId1 = cCursorCreate(_chart.lChart, cCursorType.cCursorHorizontal, RGB(color.R, color.G, color.B))
        If _horizMirrorCursorId1 < 0 Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorCreate", _horizMirrorCursorId1)

        res = cCursorMove(_chart.lChart, _horizMirrorCursorId1, 0, y)
        If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorMove", res)

        _horizMirrorCursorId2 = cCursorCreate(_chart.lChart, cCursorType.cCursorHorizontal, RGB(color.R, color.G, color.B))
        If _horizMirrorCursorId2 < 0 Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorCreate", _horizMirrorCursorId2)

        res = cCursorMove(_chart.lChart, _horizMirrorCursorId2, 0, -y)
        If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorMove", res)
    End Sub

    Friend Sub SetXAxisLabels(ByVal xAxisQuantity As String, ByVal xAxisUnit As String)
        With _chart
            .LabelId = BchartLib.cLabel4.XAxisQuantityLabel : .LabelText = xAxisQuantity
            .LabelId = BchartLib.cLabel4.XAxisUnitLabel : .LabelText = xAxisUnit
        End With
    End Sub

    ''' <summary>
    ''' Copies the bottom-axis scale of templateChart into this chart after pushing the current
    ''' scale, so a later PopScale can restore the previous view.
    ''' </summary>
    Friend Sub SetXRange(ByVal templateChart As ConcChartControl)
        Dim res As Integer = cZoomPushScale(_chart.lChart)
        Dim MinX As Double, MaxX As Double
        Dim MinY As Double, MaxY As Double
        Dim scaleFlagsY As Integer, labelFlagsY As Integer

        res = cAxisGetScaleEx(templateChart.ChartId, cAxis4.Bottom, MinX, MaxX, MinY, MaxY, scaleFlagsY, labelFlagsY)
        If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cAxisGetScaleEx", res)

        res = cAxisSetScaleEx(_chart.lChart, cAxis4.Bottom, MinX, MaxX, MinY, MaxY, scaleFlagsY, labelFlagsY)
        If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cAxisSetScaleEx", res)

        _chart.Refresh()

    End Sub

    ''' <summary>
    ''' Undoes the scale pushed by SetXRange; it throws if the chart rejects the pop.
    ''' </summary>
    Friend Sub PopScale()
        Dim res As Integer = cZoomPopScale(_chart.lChart)
        If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cZoomPopScale", res)
    End Sub

    Private Sub CursorMove(ByVal cursorId As Integer, ByVal x As Double, ByVal y As Double)
        Dim res As Integer = cCursorMove(_chart.lChart, cursorId, x, y)
        If res <> cResults.CR_OK Then Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorMove", res)
    End Sub

    ''' <summary>
    ''' Clears the tooltip text so a tip from before the parent form was hidden or shown does not
    ''' appear again.
    ''' </summary>
    Friend Sub ParentFormVisibleChanged()
        _toolTip.SetToolTip(_chart, "")
    End Sub

    Friend Sub DisplayLegend(ByVal display As Boolean)
        If (display) Then
            _chart.LegendVisible = True
            _chart.LegendPos = BchartLib.cLegendPos.Right
        Else
            _chart.LegendVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Creates both vertical range lines with redraw suspended; AutoRedraw is set back to True at
    ''' the end, so calling this between BeginUpdate and EndUpdate turns redraw on early.
    ''' </summary>
    Friend Sub AddFitRangeLines(ByVal leftRange As Integer, ByVal rightRange As Integer, ByVal moveableRanges As Boolean)
        _chart.AutoRedraw = False
        ' Sets the axis that the AxisMin/AxisMax reads in MouseMove refer to, until other code
        ' sets AxisId again.
        _chart.AxisId = 2
        _moveableRanges = moveableRanges

        _rangeLineLeftHandle = CreateFitRangeLine(leftRange, Color.Blue)
        _rangeLineLeftPosition = leftRange

        _rangeLineRightHandle = CreateFitRangeLine(rightRange, Color.Blue)
        _rangeLineRightPosition = rightRange
        _chart.AutoRedraw = True
    End Sub


    ''' <summary>
    ''' Creates a vertical cursor in the given colour and moves it to xValue; the Y argument of the
    ''' move is 0.
    ''' </summary>
    Private Function CreateFitRangeLine(ByVal xValue As Double, ByVal clr As Color) As Integer
        Dim res As Integer
        Dim handle As Integer

        handle = cCursorCreate(_chart.lChart, cCursorType.cCursorVertical, RGB(clr.R, clr.G, clr.B))
        If handle < 0 Then
            Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorCreate", handle)
        End If

        res = cCursorMove(_chart.lChart, handle, xValue, 0)
        If res < 0 Then
            Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorMove", res)
        End If

        Return handle
    End Function


    ''' <summary>
    ''' Returns the id of the cursor under the pixel position; callers treat values above 0 as a
    ''' hit. Negative results throw.
    ''' </summary>
    Private Function CoordinatesToCursor(ByVal xCoordinate As Integer, ByVal yCoordinate As Integer) As Integer
        Dim resultId As Integer
        resultId = cPt2Cursor(_chart.lChart, xCoordinate, yCoordinate)
        If resultId < 0 Then
            Throw New Solrato.X100.Evaluation.Shared.BChartException("cPt2Cursor", resultId)
        End If
        Return resultId
    End Function

#End Region

#Region " Event handlers "


    ''' <summary>
    ''' Decides what a press starts, in order of priority: dragging a mirror cursor, dragging a
    ''' fit-range line, moving the committed selection, or drawing a new selection. Each branch that
    ''' starts a drag turns off AutoZoom so the chart does not also zoom.
    ''' </summary>
    Protected Sub Chart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _chart.MouseDownEvent
        Dim eventId As Integer, selFlag As Integer
        Try
            If e.button = 1 Then
                _leftMouseButtonDown = True
            End If
            'Cursor
            eventId = cPt2Cursor(_chart.lChart, e.x, e.y)
            If eventId > 0 Then
                ' A mirror-cursor hit wins over everything else and works with any mouse button.
                If eventId = _horizMirrorCursorId1 Or eventId = _horizMirrorCursorId2 Then
                    _trackHorizMirrorCursorId = eventId
                    _chart.MousePointer = cMousePointerConstants.bcpCustom
                    _chart.AutoZoom = False
                    Exit Sub
                ElseIf _leftMouseButtonDown AndAlso _moveableRanges Then
                    If eventId = _rangeLineLeftHandle Then
                        _rangeLineLeftHit = True
                        _rangeLineRightHit = False
                        _chart.MousePointer = cMousePointerConstants.bcpWE
                        _chart.AutoZoom = False
                        Exit Sub
                    ElseIf eventId = _rangeLineRightHandle Then
                        _rangeLineRightHit = True
                        _rangeLineLeftHit = False
                        _chart.MousePointer = cMousePointerConstants.bcpWE
                        _chart.AutoZoom = False
                        Exit Sub
                    Else
                        _rangeLineLeftHit = False
                        _rangeLineRightHit = False
                        _chart.AutoZoom = True
                    End If
                End If
            End If

            'Track currently selected area
            If e.button = 1 And _trackSelectionId = 0 Then
                eventId = cPt2Sel(_chart.lChart, e.x, e.y, selFlag)
                If eventId > cResults.CR_OK Then
                    If eventId = _selectionId Then
                        _trackSelectionId = _selectionId
                        _chart.AutoZoom = False
                        _chart.AllowPopupMenu = False
                    Else
                        Exit Sub
                    End If
                End If
            End If

            'Create new selection area to track
            If e.button = 2 And _allowSelectionInChart Then
                _chart.AutoZoom = False
                _chart.AllowPopupMenu = False
                If _selectionId > cResults.CR_OK Then
                    eventId = cSelShow(_chart.lChart, _selectionId, 0)
                End If

                _trackSelectionId = cSelACreate(_chart.lChart, e.x, e.y, e.x, e.y, 0, 4, 1, 4)
                selFlag = 68
            End If

            'Start tracking
            If _trackSelectionId <> 0 Then
                eventId = cSelAStartTrack(_chart.lChart, _trackSelectionId, e.x, e.y, selFlag)
                If eventId <> cResults.CR_OK Then
                    eventId = cSelDelete(_chart.lChart, _trackSelectionId)

                    If eventId <> cResults.CR_OK Then MsgBox("Failed to Del Main ch Sel BCE=" & eventId)
                    If _selectionId > cResults.CR_OK AndAlso _selectionId <> _trackSelectionId Then cSelShow(_chart.lChart, _selectionId, -1)
                    _trackSelectionId = 0
                    _chart.AutoZoom = True
                    _chart.AllowPopupMenu = True
                Else
                    ' The pointer shape shows whether the whole area is being moved (crosshair) or
                    ' one edge is being resized.
                    If selFlag = cAreaTrackingFlags.cPopupMenu Then
                        _chart.MousePointer = cMousePointerConstants.bcpCrosshair
                    Else
                        _chart.MousePointer = cMousePointerConstants.bcpWE
                    End If
                End If
            Else
                ' A press that started no drag leaves zoom and the popup menu enabled.
                _trackSelectionId = 0
                _chart.AutoZoom = True
                _chart.AllowPopupMenu = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Continues whatever MouseDown started; with no button held it only updates the pointer shape
    ''' and the tooltip.
    ''' </summary>
    Protected Sub Chart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _chart.MouseMoveEvent
        Dim eventId As Integer, resId As Integer, selFlag As Integer
        Try
            Dim pointItem As BchartLib.IbcPointItem = Nothing
            If (_trackHorizMirrorCursorId > 0) Then
                Dim xda As Double
                Dim yda As Double

                ' Converts the pixel position to chart (user) coordinates; only the Y value
                ' matters for the horizontal mirror cursors.
                _chart.DP2UP(e.x, e.y, xda, yda)

                ' The dragged cursor follows the mouse and the other moves to the negated value;
                ' for example dragging cursor 2 to 1.8 puts cursor 1 at -1.8.
                If _trackHorizMirrorCursorId = _horizMirrorCursorId1 Then
                    CursorMove(_horizMirrorCursorId1, 0, yda)
                    CursorMove(_horizMirrorCursorId2, 0, -yda)
                Else
                    CursorMove(_horizMirrorCursorId2, 0, yda)
                    CursorMove(_horizMirrorCursorId1, 0, -yda)
                End If

                Exit Sub
            End If

            'Track the currently selected area
            If _trackSelectionId > 0 Then
                eventId = cSelATrack(_chart.lChart, _trackSelectionId, e.x, e.y)
            End If

            ' Pointer feedback while no button is held; a later mirror-cursor hit overrides the
            ' selection-border shape.
            If e.button = cMouseButtonConstants.NoButtonDown Then
                _chart.MousePointer = cMousePointerConstants.bcpArrow

                'Set custom mouse cursor to crosshair if on sel area border
                eventId = cPt2Sel(_chart.lChart, e.x, e.y, selFlag)
                If eventId > 0 Then
                    If selFlag = cAreaTrackingFlags.cPopupMenu Then
                        _chart.MousePointer = cMousePointerConstants.bcpCrosshair
                    Else
                        _chart.MousePointer = cMousePointerConstants.bcpWE
                    End If
                End If

                'Set custom mouse cursor for mirror lines
                eventId = cPt2Cursor(_chart.lChart, e.x, e.y)
                If eventId > 0 Then
                    If eventId = _horizMirrorCursorId1 Or eventId = _horizMirrorCursorId2 Then
                        _chart.MousePointer = cMousePointerConstants.bcpCustom
                    End If
                End If
            End If

            If _moveableRanges Then
                If (_rangeLineLeftHit AndAlso _leftMouseButtonDown) Then
                    Dim xda As Double
                    Dim yda As Double
                    _chart.DP2UP(e.x, e.y, xda, yda) 'pixel coordinates to user coordinates

                    ' The left line must stay more than 5 units right of the axis minimum and more
                    ' than 5 units left of the right line; for example with AxisMin 0 and the
                    ' right line at 100, it moves only for x between 5 and 95. Moves outside that
                    ' band are ignored.
                    If (xda < _rangeLineRightPosition - 5 AndAlso xda > _chart.AxisMin + 5) Then
                        resId = cCursorMove(_chart.lChart, _rangeLineLeftHandle, xda, yda)
                        If resId < 0 Then
                            Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorMove", resId)
                        End If

                        RaiseEvent ChangedLeftFitRange(xda)
                        ' CInt rounds to the nearest integer, so x = 42.6 stores 43; the event
                        ' above still gets the unrounded value.
                        _rangeLineLeftPosition = CInt(xda)
                    End If
                ElseIf (_rangeLineRightHit AndAlso _leftMouseButtonDown) Then
                    Dim xda As Double
                    Dim yda As Double
                    _chart.DP2UP(e.x, e.y, xda, yda) 'pixel coordinates to user coordinates

                    ' Mirror of the left rule: the right line stays more than 5 units right of the
                    ' left line and more than 5 units left of the axis maximum.
                    If (xda > _rangeLineLeftPosition + 5 AndAlso xda < _chart.AxisMax - 5) Then
                        resId = cCursorMove(_chart.lChart, _rangeLineRightHandle, xda, yda)
                        If resId < 0 Then
                            Throw New Solrato.X100.Evaluation.Shared.BChartException("cCursorMove", resId)
                        End If

                        RaiseEvent ChangedRightFitRange(xda)
                        _rangeLineRightPosition = CInt(xda)
                    End If
                ElseIf CoordinatesToCursor(e.x, e.y).Equals(_rangeLineLeftHandle) OrElse CoordinatesToCursor(e.x, e.y).Equals(_rangeLineRightHandle) Then
                    _chart.MousePointer = cMousePointerConstants.bcpWE
                Else
                    _chart.Cursor = Cursors.Default
                End If
            End If


            ' Tooltip priority is the point's Tag, then the curve's registered tip, then a
            ' cursor's registered tip, then the fit-range line names; anything else gets an empty
            ' tip.
            If Not _leftMouseButtonDown Then  'after changing a fit range with the mouse
                Dim tipString As String

                Dim crvId As Integer
                crvId = cPt2Crv(_chart.lChart, e.x, e.y, resId)
                Dim cursorId As Integer
                cursorId = cPt2Cursor(_chart.lChart, e.x, e.y)

                resId = cPt2Point(_chart.lChart, e.x, e.y, pointItem)

                If (pointItem IsNot Nothing) Then
                    tipString = pointItem.Tag
                ElseIf (crvId <> 0) Then
                    If _curveToolTipDictionary.ContainsKey(crvId) Then
                        tipString = _curveToolTipDictionary(crvId)
                    Else
                        tipString = ""
                    End If
                ElseIf (cursorId <> 0) Then
                    If _cursorToolTipDictionary.ContainsKey(cursorId) Then
                        tipString = _cursorToolTipDictionary(cursorId)
                    ElseIf CoordinatesToCursor(e.x, e.y).Equals(_rangeLineLeftHandle) Then
                        tipString = "Left fit range"
                    ElseIf CoordinatesToCursor(e.x, e.y).Equals(_rangeLineRightHandle) Then
                        tipString = "Right fit range"
                    Else
                        tipString = ""
                    End If
                Else
                    tipString = ""

                End If

                ' Static values keep the last position across calls, so the tooltip is set again
                ' only when the mouse has really moved; the first event always sets it because
                ' MinValue cannot match a real position.
                Static lastX As Integer = Integer.MinValue
                Static lastY As Integer = Integer.MinValue

                If lastX <> e.x OrElse lastY <> e.y Then
                    _toolTip.SetToolTip(_chart, tipString)
                    lastX = e.x
                    lastY = e.y
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Commits a selection drag and always resets the drag state for mirror cursors and range
    ''' lines.
    ''' </summary>
    Protected Sub Chart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _chart.MouseUpEvent
        Try
            'Finished track
            If _trackSelectionId > 0 Then
                Dim selId As Integer

                ' A positive result is the id of an area that is large enough; otherwise the area
                ' was too small and is discarded.
                selId = cSelAEndTrack(_chart.lChart, _trackSelectionId, e.x, e.y, 20, 20)
                If (selId > cResults.CR_OK) Then
                    'New/updated area
                    If _selectionId <> _trackSelectionId Then
                        cSelDelete(_chart.lChart, _selectionId)
                    End If
                    _selectionId = selId
                Else
                    'Too small
                    If _trackSelectionId = _selectionId Then
                        cSelDeleteAll(_chart.lChart)
                        _selectionId = 0
                    Else
                        cSelDelete(_chart.lChart, _trackSelectionId)
                        cSelShow(_chart.lChart, _selectionId, -1)
                    End If
                End If
                _trackSelectionId = 0
                _chart.AllowPopupMenu = True
                _chart.MousePointer = cMousePointerConstants.bcpArrow
                _chart.Refresh()

                RaiseEvent SelectionChanged(Me, _selectionId <> 0)
            End If

            _trackHorizMirrorCursorId = 0

            _chart.AutoZoom = True

            _leftMouseButtonDown = False
            _rangeLineLeftHit = False
            _rangeLineRightHit = False
            ' Raised on every mouse-up, so listeners must handle it even when no range line moved.
            RaiseEvent RangesUpdated()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives focus back to the parent form so the chart control does not keep keyboard focus.
    ''' </summary>
    Protected Sub _bChart_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chart.GotFocus
        Try
            Static reentryAvoidanceFlag As Boolean = False

            If reentryAvoidanceFlag Then 'avoid ending up in an endless loop 
                Exit Sub
            End If

            reentryAvoidanceFlag = True

            If Not (Me.ParentForm Is Nothing) Then
                Me.ParentForm.Focus()
            End If
            reentryAvoidanceFlag = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Repackages the chart's zoom event so listeners get this control and the zoom flag.
    ''' </summary>
    Private Sub _chart_Zoom(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_ZoomEvent) Handles _chart.Zoom
        Try
            RaiseEvent Zoom(Me, e.bZoom)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

#End Region

End Class
