' Wraps a BChart5 ActiveX chart in a Windows Forms user control that plots kinetic curves,
' residuals and cursors, and lets the user drag cursors and area selections with the mouse. Init
' must run first: it labels the axes and creates the tool-tip dictionaries and the temporary-curve
' list that the creation, clearing and mouse-move paths use. Curve and cursor creators call the
' chart's native functions through the lChart handle, turn negative or nonzero return codes into
' BChartException, and register tool-tip text and temporary ids. The mouse-down, mouse-move and
' mouse-up handlers share the tracking-id fields, so a drag started on press is continued on move
' and finished on release. The control raises SelectionChanged and Zoom for its owner.
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.ExceptionManagement
Imports Solrato.Data.DataManagementBase
Imports System
Imports System.Drawing
Imports System.Globalization
Imports System.Runtime.InteropServices


' Control representing a generic chart (based on the Active X BChart5 control).
'---------------------------------------------------------
Partial Public Class KinChartControl
    Inherits System.Windows.Forms.UserControl

#Region "KinChartControlevents"

    'A selection/curve has been added or removed from the chart.
    Friend Event SelectionChanged(ByVal sender As Object, ByVal selection As Boolean)

    ''' <summary>
    ''' Raised by _chart_Zoom, which passes the chart's bZoom flag through unchanged.
    ''' </summary>
    Friend Event Zoom(ByVal sender As KinChartControl, ByVal zoom As Boolean)

#End Region

#Region "Members"
    ''' <summary>
    ''' Set by Init; a right-button press starts a new area selection only when this is True.
    ''' </summary>
    Protected _allowSelectionInChart As Boolean
    ''' <summary>
    ''' Id of the committed area selection, 0 when there is none; Selection and DeleteSelection test
    ''' it against 0, and mouse-up replaces it.
    ''' </summary>
    Protected _selectionId As Integer
    ''' <summary>
    ''' Id of the selection being dragged, nonzero only between a mouse-down that starts tracking
    ''' and the matching mouse-up, which resets it to 0.
    ''' </summary>
    Protected _trackSelectionId As Integer

    ''' <summary>
    ''' Id of the draggable vertical cursor from CreateMoveableVerticalCursor; the mouse handlers
    ''' compare hit ids against it, and GetVerticalCursorPosition reads its position.
    ''' </summary>
    Protected _verticalCursorId As Integer
    ' This value is present in the interval [_verticalCursorMinX, _verticalCursorMaxX]
    ' and only allowed x values are presented at the time if this class.
    Protected _verticalCursorMinX As Double
    Protected _verticalCursorMaxX As Double
    ''' <summary>
    ''' Holds _verticalCursorId while that cursor is being dragged and 0 otherwise; mouse-move
    ''' checks it first, and mouse-up clears it.
    ''' </summary>
    Protected _trackVerticalCursorId As Integer

    ''' <summary>
    ''' Pair of horizontal cursors kept at y and -y; dragging either one moves the other to the
    ''' opposite value.
    ''' </summary>
    Protected _horizMirrorCursorId1 As Integer
    Protected _horizMirrorCursorId2 As Integer
    ''' <summary>
    ''' Whichever of the two mirror cursors is being dragged, or 0 when neither is; cleared on
    ''' mouse-up.
    ''' </summary>
    Protected _trackHorizMirrorCursorId As Integer

    ''' <summary>
    ''' A single tool tip attached to the chart; mouse-move changes its text, and
    ''' ParentFormVisibleChanged blanks it.
    ''' </summary>
    Protected _toolTip As ToolTip
    ''' <summary>
    ''' Maps chart curve ids to the tip shown when the pointer is over that curve. AddCurveToolTip
    ''' fills it with Dictionary.Add, so registering the same id twice throws.
    ''' </summary>
    Protected _curveToolTipDictionary As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Maps cursor ids to tip text; only CreateFixedVerticalCursor fills it, and only when it is
    ''' given a non-empty tip.
    ''' </summary>
    Protected _cursorToolTipDictionary As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Ids of curves that ClearTemporary deletes from the chart in one call; the ODE and RIODE
    ''' creators add to it.
    ''' </summary>
    Protected _tempCurves As List(Of Integer)

    'Used to check if the left mouse button is down (or not)
    Protected _leftMouseButtonDown As Boolean

    ''' <summary>
    ''' When True, EndUpdate adds UseMarginY to the rescale flags; exposed through YAxisMargin.
    ''' </summary>
    Protected _yAxisScaleMargin As Boolean
#End Region

    ''' <summary>
    ''' Builds only the designer components; the collections and tool tip stay Nothing until Init
    ''' runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Methods "

    ''' <summary>
    ''' Must be called once before usage! Should contain everything that must never change once the control is displayed.
    ''' </summary>
    Friend Sub Init(ByVal xAxisQuantity As String, ByVal xAxisUnit As String, _
                    ByVal yAxisQuantity As String, ByVal yAxisUnit As String, _
                    ByVal allowSelectionsInChart As Boolean)
        ' Set up axis and ranges.
        With Me._chart
            ' Each LabelId assignment selects which chart label the following LabelText and
            ' LabelOrientation writes affect, so the id must be set before its text; swapping the
            ' order would write the text into the previously selected label.
            .LabelId = 6 ' xAxisQuantity
            .LabelText = xAxisQuantity
            .LabelId = 7 ' xAxisUnit
            .LabelText = xAxisUnit
            .LabelId = 0 ' yAxisUnit
            .LabelText = yAxisUnit
            .LabelId = 3 ' LabelDefYAxes
            .LabelOrientation = 3
            .LabelText = yAxisQuantity

            ' Set general properties.
            .AllowPopupMenu = True
            ' The dialog flags are Short values, and -1 is what True converts to in VB;
            ' AllowLegend reports the legend dialog as allowed whenever DlgLegend is nonzero.
            .DlgGridlines = CShort(-1)
            .DlgLegend = CShort(-1)
            .DlgScale = CShort(1)

            ' Initialize rescale mechanism as needed for Solrato.X100.Evaluation.Shared.BChart5Util.BChartRescale.
            BChart5Util.BChartRescaleInitialize(Me._chart)
        End With
        ' These objects are created here rather than in New, so calling Clear, ClearTemporary, the
        ' creators or the mouse handlers before Init fails with a NullReferenceException.
        Me._curveToolTipDictionary = New Dictionary(Of Integer, String)
        Me._cursorToolTipDictionary = New Dictionary(Of Integer, String)
        Me._tempCurves = New List(Of Integer)
        Me._allowSelectionInChart = allowSelectionsInChart
        Me._yAxisScaleMargin = False
        Me._toolTip = New ToolTip
        ' The delays are in milliseconds: a tip appears after one second of hovering, stays up for
        ' five seconds, and later tips wait half a second.
        Me._toolTip.AutoPopDelay = 5000
        Me._toolTip.InitialDelay = 1000
        Me._toolTip.ReshowDelay = 500
        Me._leftMouseButtonDown = False
    End Sub

    ''' <summary>
    ''' Clear the drawing area, forget all objects.
    ''' </summary>
    Friend Sub Clear()
        ' The tool-tip maps and the temporary list are emptied together with the drawing area, so
        ' no stale id is matched against curves or cursors that are gone.
        Me._curveToolTipDictionary.Clear()
        Me._cursorToolTipDictionary.Clear()
        Me._tempCurves.Clear()
        BChart5Util.BChartClear(Me._chart) ' Empty the draw area.
    End Sub

    ''' <summary>
    ''' Deletes every curve recorded by AddTemporaryCurve and throws BChartException on the first
    ''' nonzero return. The list is cleared only after the loop finishes, so after a failure the
    ''' failed id and those after it stay listed. Tool-tip entries for the deleted curves stay in
    ''' _curveToolTipDictionary.
    ''' </summary>
    Friend Sub ClearTemporary()
        Dim err As Integer
        For Each id As Integer In Me._tempCurves
            err = cCrvDelete(Me._chart.lChart, id)
            If (err <> 0) Then
                Throw New BChartException("cCrvDelete", err)
            End If
        Next
        Me._tempCurves.Clear()
    End Sub

    ''' <summary>
    ''' Turns off redrawing so a batch of curve and cursor changes is drawn once; pair each call
    ''' with EndUpdate, which rescales and then turns redrawing back on.
    ''' </summary>
    Public Sub BeginUpdate()
        'Need not call BChartRescale
        Me._chart.AutoRedraw = False
    End Sub

    ''' <summary>
    ''' xAxisOptions is always passed as the third argument. flags equals xAxisOptions plus
    ''' UseMarginY when YAxisMargin is True. For example, with the margin off, both arguments are
    ''' AutoScaleX Or LogScaleX Or UseFixScaleY.
    ''' </summary>
    Public Sub EndUpdate()
        'A function which rescales the X or Y axes for you dependant on the values of the respective flags.
        Dim xAxisOptions As Integer = BChart5.eAxisRescaleFlag.AutoScaleX Or _
                                    BChart5.eAxisRescaleFlag.LogScaleX Or _
                                    BChart5.eAxisRescaleFlag.UseFixScaleY
        Dim flags As Integer
        If _yAxisScaleMargin Then
            flags = xAxisOptions Or BChart5.eAxisRescaleFlag.UseMarginY
        Else
            flags = xAxisOptions
        End If
        ' The zoom-lock checkbox counts only while it is visible; a hidden box always passes
        ' False, whatever its Checked value.
        If Me._zoomLockChk.Visible Then
            BChart5Util.BChartRescale(Me._chart, Me._zoomLockChk.Checked, xAxisOptions, flags)
        Else
            BChart5Util.BChartRescale(Me._chart, False, xAxisOptions, flags)
        End If
        'Allows us to manipulate chart properties that cannot be changed when .AutoRedraw = True
        Me._chart.AutoRedraw = True
    End Sub

    'Associates the displayed curve with its curveToolTip text so that it can be displayed as a ToolTip in GUI
    Friend Sub AddCurveToolTip(ByVal curveToolTip As String, ByVal chartCurveId As Integer)
        ' Dictionary.Add throws ArgumentException if the id already has a tip, so each curve id
        ' may be registered only once until Clear runs.
        Me._curveToolTipDictionary.Add(chartCurveId, curveToolTip)
    End Sub

    'Add a curve to the collection of temporary curves in the chart.  
    'Temporary curves may be deleted all at once using BChartkinChartControl.ClearTemporary
    Friend Sub AddTemporaryCurve(ByVal chartCurveId As Integer)
        ' No duplicate check is made.
        Me._tempCurves.Add(chartCurveId)
    End Sub

    'Use this function get the fromx and tox of the AreaSelection
    Friend Function Selection(ByRef fromX As Double, ByRef toX As Double) As Boolean
        ' Returns True only when a selection exists and cSelAGetArea returns 0, which fills fromX
        ' and toX. If that call fails, execution runs past the If and the function returns
        ' Boolean's default, False. The two 0.0R literals stand in for the y bounds, which are not
        ' returned to the caller.
        If _selectionId <> 0 Then
            If cSelAGetArea(Me._chart.lChart, _selectionId, fromX, 0.0R, toX, 0.0R) = 0 Then
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Does nothing when there is no selection. On success it resets _selectionId and raises
    ''' SelectionChanged with False, because the id has just been set to 0.
    ''' </summary>
    Friend Sub DeleteSelection()
        If _selectionId <> 0 Then
            Dim err As Integer = cSelDelete(Me._chart.lChart, _selectionId)
            If (err <> 0) Then
                Throw New BChartException("cSelDelete", err)
            End If
            Me._selectionId = 0
            RaiseEvent SelectionChanged(Me, _selectionId <> 0)
        End If
    End Sub

    'Creates a new kinetic curve based on an existing template curve.  
    'This allows the user to have some independent variables in the the same X range as another curve
    'Returns a kinetic chartCurveId
    Friend Function CreateODECurve(ByVal templateCurveId As Integer, ByVal curveName As String, _
                                   ByVal expression As String, ByVal parameters As String, _
                                   ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
        ' Unlike the expression and RIODE creators, this method returns 0 on failure instead of
        ' throwing, so callers must test for 0. The curve is first created over xStart to xStop
        ' and then made to reuse the template curve's x values. It gets a tool tip and joins the
        ' temporary list only when both steps succeed.
        Dim chartCurveId As Integer = cCrvODECreate(Me._chart.lChart, curveName, _
                                                    expression, parameters, xStart, xStop, 0, 0, _
                                                    RGB(color.R, color.G, color.B))
        If chartCurveId < 0 Then
            Return 0
        ElseIf cCrvUseXValuesFromCrv(Me._chart.lChart, chartCurveId, templateCurveId) < 0 Then
            Return 0
        Else
            Me.AddCurveToolTip(curveName, chartCurveId)
            Me.AddTemporaryCurve(chartCurveId)
            Return chartCurveId
        End If
    End Function

    ''' <summary>
    ''' Unnamed variant: curveName is empty, no template x values are applied and no tool tip is
    ''' registered, but the curve still joins the temporary list so ClearTemporary removes it.
    ''' Returns 0 when cCrvODECreate gives a negative id.
    ''' </summary>
    Friend Function CreateODECurve(ByVal expression As String, ByVal parameters As String, _
                                   ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
        Dim curveName As String = ""
        Dim chartCurveId As Integer = cCrvODECreate(Me._chart.lChart, curveName, _
                                        expression, parameters, xStart, xStop, 0, 0, _
                                        RGB(color.R, color.G, color.B))
        If chartCurveId < 0 Then
            Return 0
        Else
            Me.AddTemporaryCurve(chartCurveId)
            Return chartCurveId
        End If
    End Function

    'Creates a curve based on these expression, parameters, and the desired independent variable
    'Returns a kinetic chartCurveId
    Friend Function CreateExpressionCurve(ByVal curveName As String, ByVal expression As String, _
                                  ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
        ' Throws on a negative id instead of returning 0. The curve gets a tool tip but is not
        ' added to the temporary list, so ClearTemporary leaves it in place.
        Dim chartCurveId As Integer = cCrvExprCreate(Me._chart.lChart, curveName, _
                                                     expression, xStart, xStop, _
                                                     0, 0, RGB(color.R, color.G, color.B))
        If chartCurveId < 0 Then
            Throw New BChartException("cCrvExprCreate", chartCurveId)
        End If
        Me.AddCurveToolTip(curveName, chartCurveId)
        Return chartCurveId
    End Function

    'Creates a 1D curve based on an existing template curve.
    'This allows the user to have a 1D curve in the same X range as another curve
    Friend Function CreateRIODECurve(ByVal templateCurveId As Integer, ByVal curveName As String, _
                                   ByVal expression As String, _
                                   ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
        Dim err As Integer
        ' The inner overload already adds the id to the temporary list and shows the curve in the
        ' legend. This overload then applies the template curve's x values and registers the tool
        ' tip, which the inner overload does not do. If cCrvUseXValuesFromCrv fails, the exception
        ' leaves the curve created and listed as temporary.
        Dim chartCurveId As Integer = CreateRIODECurve(curveName, expression, xStart, xStop, color, True)
        err = cCrvUseXValuesFromCrv(Me._chart.lChart, chartCurveId, templateCurveId)
        If (err < 0) Then
            Throw New BChartException("cCrvUseXValuesFromCrv", err)
        End If
        Me.AddCurveToolTip(curveName, chartCurveId)
        Return chartCurveId
    End Function

    'Creates a 1D curve based on the specified expression.  
    'This method also allows the user to decide whether or not the curve is shown in the legend
    'Returns a kinetic chartCurveId
    Friend Function CreateRIODECurve(ByVal curveName As String, ByVal expression As String, _
                                     ByVal xStart As Double, ByVal xStop As Double, _
                                     ByVal color As Color, ByVal showInLegend As Boolean) As Integer
        ' A negative return value is an error code. The id joins the temporary list before the
        ' legend call, so even if cCrvShowInLegend throws, the next ClearTemporary still deletes
        ' the curve.
        Dim chartCurveId As Integer = cCrvRIODECreate(Me._chart.lChart, curveName, _
                                                      expression, xStart, xStop, _
                                                      0, _
                                                      0, _
                                                      RGB(color.R, color.G, color.B))
        If chartCurveId < 0 Then
            Throw New BChartException("cCrvRIODECreate", chartCurveId)
        End If
        Me.AddTemporaryCurve(chartCurveId)
        Dim err As Integer = cCrvShowInLegend(Me._chart.lChart, chartCurveId, showInLegend)
        If err <> 0 Then
            Throw New BChartException("cCrvShowInLegend", err)
        End If
        Return chartCurveId
    End Function
    'Create a new curve to be used to display residual values.
    Friend Function CreateResidualCurve(ByVal curveName As String, ByVal xArray As Double(), _
              ByVal yArray As Double(), ByVal color As Color) As Integer
        ' Residual points use the eCrvTypeXYFail curve type and are then given star markers of
        ' size 7 in the curve colour. The curve gets a tool tip but is not temporary.
        Dim chartCurveId As Integer = cCrvCreate(Me._chart.lChart, curveName, -1, 0, _
                                                 eCrvType.eCrvTypeXYFail, _
                                                 0, _
                                                 RGB(color.R, color.G, color.B))
        Dim err As Integer
        If chartCurveId < 0 Then
            Throw New BChartException("cCrvCreate", chartCurveId)
        End If
        ' The handles supply the array type, point count and handle values that cCrvXYSetArrays
        ' needs. The point count comes from xHandle alone. The Finally block frees both handles
        ' whether or not a later step throws.
        Dim xHandle As New Handle(xArray)
        Dim yHandle As New Handle(yArray)
        Try
            err = cCrvXYSetArrays(Me._chart.lChart, chartCurveId, CType(xHandle.Type, BChart5.eXYType), _
                xHandle.NoPoints, xHandle.Handle, yHandle.Handle)
            If err <> 0 Then
                Throw New BChartException("cCrvXYSetArrays", err)
            End If
            'Set the marker/point to use Star
            err = cCrvSetMarker(Me._chart.lChart, chartCurveId, BChart5.eMarker4Type.eMarkerStar, 7, _
                        RGB(color.R, color.G, color.B))
            If err <> 0 Then
                Throw New BChartException("cCrvSetMarker", err)
            End If
            Me.AddCurveToolTip(curveName, chartCurveId)
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
        Return chartCurveId
    End Function

    'Create a curve based on these X and corresponding Y values.
    Friend Function CreateCurve(ByVal curveName As String, ByVal xArray As Double(), _
                                ByVal yArray As Double(), ByVal color As Color) As Integer
        Dim chartCurveId As Integer

        Dim xHandle As New Handle(xArray)
        Dim yHandle As New Handle(yArray)
        Try
            Dim chartCurveErr As Integer
            ' A non-negative result is the new curve id. It is copied into chartCurveId for the
            ' return, and the rest of the Try keeps using chartCurveErr as that id.
            chartCurveErr = cCrvCreate(Me._chart.lChart, curveName, -1, 0, eCrvType.eCrvTypeXY, 0, _
                    RGB(color.R, color.G, color.B))
            If chartCurveErr < 0 Then
                Throw New BChartException("cCrvCreate", chartCurveErr)
            End If
            chartCurveId = chartCurveErr
            Dim xyArraysErr As Integer
            xyArraysErr = cCrvXYSetArrays(Me._chart.lChart, chartCurveErr, CType(xHandle.Type, BChart5.eXYType), xHandle.NoPoints, _
                    xHandle.Handle, yHandle.Handle)
            If xyArraysErr <> 0 Then
                Throw New BChartException("cCrvXYSetArrays", xyArraysErr)
            End If
            Me.AddCurveToolTip(curveName, chartCurveErr)
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
        Return chartCurveId
    End Function

    ''' <summary>
    ''' Uses the same style value as the mirror cursors. The id is not stored, so this cursor can be
    ''' neither dragged nor given a tool tip. A zero or negative id counts as failure.
    ''' </summary>
    Public Sub CreateFixedHorizontalCursor(ByVal y As Double, ByVal color As Color)
        Dim cursorId As Integer = cCursorCreate(Me._chart.lChart, _
                                                2, RGB(color.R, color.G, color.B))
        If cursorId <= 0 Then
            Throw New BChartException("cCursorCreate", cursorId)
        End If
        Dim err As Integer = cCursorMove(Me._chart.lChart, cursorId, 0.0R, y)
        If err <> 0 Then
            Throw New BChartException("cCursorMove", err)
        End If
    End Sub

    ''' <summary>
    ''' The two cursors are placed symmetrically: y = 2.5 puts one at 2.5 and the other at -2.5.
    ''' Their ids overwrite any earlier pair, so the mouse handlers track only the latest pair. Only
    ''' a negative id counts as failure here, whereas the other cursor creators also reject 0.
    ''' </summary>
    Friend Sub CreateHorisontalMirrorCursors(ByVal y As Double, ByVal color As Color)
        Me._horizMirrorCursorId1 = cCursorCreate(Me._chart.lChart, _
                                        2, RGB(color.R, color.G, color.B))
        If Me._horizMirrorCursorId1 < 0 Then
            Throw New BChartException("cCursorCreate", Me._horizMirrorCursorId1)
        Else
            Dim err As Integer = cCursorMove(Me._chart.lChart, Me._horizMirrorCursorId1, 0.0R, y)
            If err <> 0 Then
                Throw New BChartException("cCursorMove", err)
            End If
        End If

        Me._horizMirrorCursorId2 = cCursorCreate(Me._chart.lChart, _
                                                2, RGB(color.R, color.G, color.B))

        If Me._horizMirrorCursorId2 < 0 Then
            Throw New BChartException("cCursorCreate", Me._horizMirrorCursorId2)
        Else
            Dim err As Integer = cCursorMove(Me._chart.lChart, Me._horizMirrorCursorId2, 0.0R, -y)
            If err <> 0 Then
                Throw New BChartException("cCursorMove", err)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The limits are stored only after the move succeeds. Mouse-move clamps drags to them, but
    ''' startX itself is not clamped. Calling this again replaces the tracked id.
    ''' </summary>
    Friend Sub CreateMoveableVerticalCursor(ByVal startX As Double, _
                                            ByVal minX As Double, ByVal maxX As Double, _
                                            ByVal color As Color)
        Me._verticalCursorId = cCursorCreate(Me._chart.lChart, _
                                             1, RGB(color.R, color.G, color.B))
        If Me._verticalCursorId <= 0 Then
            Throw New BChartException("cCursorCreate", Me._verticalCursorId)
        Else
            Dim err As Integer
            err = cCursorMove(Me._chart.lChart, Me._verticalCursorId, startX, 0.0R)
            If err <> 0 Then
                Throw New BChartException("cCursorMove", err)
            End If
            Me._verticalCursorMinX = minX
            Me._verticalCursorMaxX = maxX
        End If
    End Sub

    'Create a fixed vertical cursor. dotted = false by default.
    'Display a ToolTip on the cursor if a toolTip string is passed in. toolTip = "" by default
    Public Sub CreateFixedVerticalCursor(ByVal x As Double, ByVal color As Color, Optional ByVal dotted As Boolean = False, Optional ByVal toolTip As String = "")
        ' The dashed-dotted flag is ORed into the vertical style only when dotted is True. A tip
        ' is stored only for non-empty text, and Dictionary.Add throws if that cursor id already
        ' has one.
        Dim cursorId, style As Integer
        style = BChart5.eCursorType.eCursorTypeVertical
        If dotted Then
            style = style Or BChart5.eCursorType.eCursorTypeDasheddotted
        End If
        cursorId = cCursorCreate(Me._chart.lChart, _
                                             style, RGB(color.R, color.G, color.B))
        If cursorId <= 0 Then
            Throw New BChartException("cCursorCreate", cursorId)
        Else
            Dim err As Integer
            err = cCursorMove(Me._chart.lChart, cursorId, x, 0.0R)
            If err <> 0 Then
                Throw New BChartException("cCursorMove", err)
            End If
            If (toolTip <> "") Then
                Me._cursorToolTipDictionary.Add(cursorId, toolTip)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rewrites only the two x-axis labels; as in Init, LabelId is set before each text.
    ''' </summary>
    Friend Sub SetXAxisLabels(ByVal xAxisQuantity As String, ByVal xAxisUnit As String)
        With Me._chart
            .LabelId = 6 ' LabelDefXAxes
            .LabelText = xAxisQuantity
            .LabelId = 7 ' LabelDefXAxesUnit
            .LabelText = xAxisUnit
        End With
    End Sub

    'ZoomPushScale dialog doesn't work when there are no curves.  Copy and set the values instead.
    Friend Sub SetXRange(ByVal templateChart As KinChartControl)
        ' Pushes this chart's current scale first so PopScale can restore it. It then copies the
        ' scale read with index 0 from the template chart, both ranges and both scale types, and
        ' refreshes the chart.
        cZoomPushScale(Me._chart.lChart)
        Dim xStart, xStop, yStart, yStop As Double
        Dim xAxisScaleType, yAxisScaleType As Integer
        BChart5.cAxisGetScaleEx(templateChart.ChartId, 0, _
                                xStart, xStop, yStart, yStop, xAxisScaleType, yAxisScaleType)
        BChart5.cAxisSetScaleEx(Me._chart.lChart, 0, _
                                xStart, xStop, yStart, yStop, xAxisScaleType, yAxisScaleType)
        Me._chart.Refresh()
    End Sub

    'Reset zoom push scale.
    Friend Sub PopScale()
        ' Restores the scale saved by the most recent cZoomPushScale, such as the one SetXRange
        ' pushes.
        cZoomPopScale(Me._chart.lChart)
    End Sub

#End Region

#Region " Cursor handling "

    ''' <summary>
    ''' Helper for the drag code: any nonzero return becomes a BChartException, which the handlers'
    ''' Catch blocks show in a dialog.
    ''' </summary>
    Private Sub CursorMove(ByVal cursorId As Integer, ByVal x As Double, ByVal y As Double)
        Dim err As Integer = cCursorMove(Me._chart.lChart, cursorId, x, y)
        If err <> 0 Then
            Throw New BChartException("cCursorMove", err)
        End If
    End Sub

#End Region

#Region " Event handling "

    ' Event handler to be called when the parent wants to make sure the tool tip is not visible
    Friend Sub ParentFormVisibleChanged()
        ' Setting empty text on the chart hides its tip.
        Me._toolTip.SetToolTip(Me._chart, "")
    End Sub

    ''' <summary>
    ''' Decides what a press starts, in this order. A hit on the movable vertical cursor or a mirror
    ''' cursor starts a cursor drag and returns. Otherwise, a left press on the current selection
    ''' starts moving it, while a left press on another selection returns without tracking. A right
    ''' press, when allowed, hides the current selection and creates a new zero-size one at the
    ''' pointer. AutoZoom and the popup menu are turned off while tracking; mouse-up turns them back
    ''' on.
    ''' </summary>
    Protected Sub Chart_MouseDownEvent(ByVal sender As Object, _
                                       ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) _
                                            Handles _chart.MouseDownEvent
        Try
            ' Remembered so that mouse-move skips tool-tip updates while the left button is held.
            If e.button = 1 Then
                _leftMouseButtonDown = True
            End If
            'See if we are hitting a cursor.
            Dim bcursorType, bselType, i, trackCursorId As Integer
            ' First, try to pick up cursors.
            trackCursorId = cPt2Cursor(Me._chart.lChart, e.x, e.y)
            ' Only hits on the tracked cursor ids start a drag; other cursors, such as fixed ones,
            ' fall through to the selection checks.
            If trackCursorId > 0 Then
                If trackCursorId = Me._verticalCursorId Then
                    Me._trackVerticalCursorId = Me._verticalCursorId
                    Me._chart.MousePointer = MouseButtonConstants.VertSizeCursor
                    Me._chart.AutoZoom = False
                    Return
                End If
                If (trackCursorId = Me._horizMirrorCursorId1 Or _
                    trackCursorId = Me._horizMirrorCursorId2) Then
                    Me._trackHorizMirrorCursorId = trackCursorId
                    Me._chart.MousePointer = MouseButtonConstants.HorizSizeCursor
                    Me._chart.AutoZoom = False
                    Return
                End If
            End If
            ' Otherwise, if we are not about to start tracking a selection...
            If e.button = 1 And Me._trackSelectionId = 0 Then ' LMB
                'See if we can pick up the current selection anyway (to move it).
                trackCursorId = cPt2Sel(Me._chart.lChart, e.x, e.y, bselType)
                If trackCursorId > 0 Then
                    'See if the selection is actually selected.
                    If trackCursorId = Me._selectionId Then
                        'If our selection, start tracking again.
                        Me._trackSelectionId = Me._selectionId
                        Me._chart.AutoZoom = False
                        Me._chart.AllowPopupMenu = False
                    Else
                        Return
                    End If
                End If
            End If
            If e.button = 2 And Me._allowSelectionInChart Then  ' RMB
                ' Otherwise, try to start a new track selection.
                Me._chart.AutoZoom = False
                Me._chart.AllowPopupMenu = False
                If Me._selectionId > 0 Then
                    'Hide the current selection.
                    i = cSelShow(Me._chart.lChart, Me._selectionId, 0)
                End If
                ' The new selection starts and ends at the click point, so the drag grows it from
                ' there; bselType is then set to 68 for the start-track call below.
                Me._trackSelectionId = cSelACreate(Me._chart.lChart, _
                                                   CDbl(e.x), CDbl(e.y), CDbl(e.x), CDbl(e.y), 0, _
                                                   4, 1, 4)
                bselType = 68
            End If
            ' A nonzero result from cSelAStartTrack means the selection cannot be tracked from
            ' this point. The tracked selection is then deleted, a different previous selection is
            ' shown again, and zoom and the popup menu are restored.
            If Me._trackSelectionId <> 0 Then
                'See if the current selection is moveable/resizable.
                bcursorType = cSelAStartTrack(Me._chart.lChart, Me._trackSelectionId, e.x, e.y, bselType)
                If bcursorType <> 0 Then
                    'Not moveable/resizable, abort.
                    i = cSelDelete(Me._chart.lChart, Me._trackSelectionId)
                    If i <> 0 Then
                        MsgBox("Failed to Del Main ch Sel BCE=" & i)
                    End If
                    If Me._selectionId > 0 AndAlso Me._selectionId <> Me._trackSelectionId Then
                        'Show the current selection again.
                        cSelShow(Me._chart.lChart, Me._selectionId, CType(True, Integer)) '-1
                    End If
                    Me._trackSelectionId = 0
                    Me._chart.AutoZoom = True
                    Me._chart.AllowPopupMenu = True
                Else
                    ' The pointer shape depends on the selection type from the hit test;
                    ' mouse-move uses the same 136 test.
                    If bselType = 136 Then
                        Me._chart.MousePointer = MouseButtonConstants.Crosshair
                    Else
                        ' Otherwise, prevent a zoom (because we move on the zero-line + pos-x-axis only!).
                        Me._chart.MousePointer = MouseButtonConstants.VertSizeCursor
                    End If
                End If
            Else
                ' No tracking started, so zoom and the popup menu stay enabled.
                Me._trackSelectionId = 0
                Me._chart.AutoZoom = True
                Me._chart.AllowPopupMenu = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works in one of three modes. While the vertical cursor is dragged, it clamps and rounds x
    ''' and returns. While a mirror cursor is dragged, it moves both mirror cursors and returns.
    ''' Otherwise it grows a tracked selection, updates the pointer shape when no button is pressed,
    ''' and refreshes the tool tip unless the left button is down.
    ''' </summary>
    Protected Sub Chart_MouseMoveEvent(ByVal sender As Object, _
                                       ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) _
                                            Handles _chart.MouseMoveEvent


        Dim i, pointIndex, selType, cursorId As Integer
        Dim x, y As Double

        Try

            If Me._trackVerticalCursorId > 0 Then
                ' DP2UP fills x and y from the pixel position; x is then compared against the
                ' stored limits.
                Me._chart.DP2UP(e.x, e.y, x, y)

                ' Clamp, then round to one decimal: with limits 0 and 100, a drag to 123.46 puts
                ' the cursor at 100.0 and a drag to 12.34 at 12.3. Formatting and parsing both use
                ' the invariant culture, so the decimal separator round-trips whatever the user's
                ' locale.
                If x < Me._verticalCursorMinX Then
                    x = _verticalCursorMinX
                End If
                If x > Me._verticalCursorMaxX Then
                    x = _verticalCursorMaxX
                End If
                Dim roundedX As Double = Double.Parse((x).ToString("0.0", NumberFormatInfo.InvariantInfo), NumberFormatInfo.InvariantInfo)
                Me.CursorMove(Me._trackVerticalCursorId, roundedX, 0.0R)
                Return
            End If

            If Me._trackHorizMirrorCursorId > 0 Then
                Me._chart.DP2UP(e.x, e.y, x, y)
                ' The grabbed cursor follows the pointer and its partner moves to the negated
                ' value: dragging the second cursor to y = 1.2 puts the first at -1.2. The
                ' pointer's x is ignored and 0 is passed instead.
                If Me._trackHorizMirrorCursorId = Me._horizMirrorCursorId1 Then
                    Me.CursorMove(Me._horizMirrorCursorId1, 0.0R, y)
                    Me.CursorMove(Me._horizMirrorCursorId2, 0.0R, -y)
                Else
                    Me.CursorMove(Me._horizMirrorCursorId2, 0.0R, y)
                    Me.CursorMove(Me._horizMirrorCursorId1, 0.0R, -y)
                End If
                Return
            End If

            'Update the area selection.
            If Me._trackSelectionId > 0 Then
                ' The return value of cSelATrack is not checked.
                i = cSelATrack(Me._chart.lChart, _
                               _trackSelectionId, e.x, e.y)
            End If

            'See if we can pick up selections or cursors for pointer shape-change.
            If e.button = 0 Then
                Me._chart.MousePointer = MouseButtonConstants.DefaultCursor
                i = cPt2Sel(Me._chart.lChart, _
                            e.x, e.y, selType)
                If i > 0 Then
                    If selType = 136 Then
                        Me._chart.MousePointer = MouseButtonConstants.Crosshair
                    Else
                        Me._chart.MousePointer = MouseButtonConstants.VertSizeCursor
                    End If
                End If
                i = cPt2Cursor(Me._chart.lChart, e.x, e.y)
                If i > 0 Then
                    If i = Me._verticalCursorId Then
                        Me._chart.MousePointer = MouseButtonConstants.VertSizeCursor
                    ElseIf i = Me._horizMirrorCursorId1 Or _
                           i = Me._horizMirrorCursorId2 Then
                        Me._chart.MousePointer = MouseButtonConstants.HorizSizeCursor
                    End If
                End If
            End If
            ' Tool-tip text is chosen in this order: a point's Tag, then the curve's registered
            ' text, then the cursor's, else empty. Ids without an entry also give empty text.
            If Not Me._leftMouseButtonDown Then
                Dim chartCurveId As Integer
                Dim pointItem As BchartLib.IbcPointItem = Nothing
                chartCurveId = cPt2Crv(Me._chart.lChart, e.x, e.y, pointIndex)
                cursorId = cPt2Cursor(Me._chart.lChart, e.x, e.y)
                i = cPt2Point(Me._chart.lChart, e.x, e.y, pointItem)
                Dim toolTip As String
                If pointItem IsNot Nothing Then
                    toolTip = pointItem.Tag
                ElseIf chartCurveId <> 0 Then
                    If Me._curveToolTipDictionary.ContainsKey(chartCurveId) Then
                        toolTip = Me._curveToolTipDictionary(chartCurveId)
                    Else
                        toolTip = ""
                    End If
                ElseIf cursorId <> 0 Then
                    If Me._cursorToolTipDictionary.ContainsKey(cursorId) Then
                        toolTip = Me._cursorToolTipDictionary(cursorId)
                    Else
                        toolTip = ""
                    End If
                Else
                    toolTip = ""
                End If

                'If the mouse position has changed since the last method call, set the ToolTip's position and visibility
                Static iPrevX As Integer = Integer.MinValue
                Static iPrevY As Integer = Integer.MinValue
                If iPrevX <> e.x OrElse iPrevY <> e.y Then
                    Me._toolTip.SetToolTip(Me._chart, toolTip)
                    iPrevX = e.x
                    iPrevY = e.y
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ends whichever drag mouse-down started. For a selection, a positive result from
    ''' cSelAEndTrack becomes the committed selection, and a different previous selection is
    ''' deleted. Otherwise, an existing selection that was shrunk too small is removed entirely, or
    ''' a new one is discarded and the previous one shown again. SelectionChanged is raised after
    ''' each finished selection drag. The cursor drag ids, AutoZoom and the left-button flag are
    ''' reset on every release.
    ''' </summary>
    Protected Sub Chart_MouseUpEvent(ByVal sender As Object, _
                                     ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) _
                                         Handles _chart.MouseUpEvent
        Try
            If Me._trackSelectionId > 0 Then
                'End track area selection.
                Dim i As Integer
                i = cSelAEndTrack(Me._chart.lChart, _
                                  _trackSelectionId, e.x, e.y, 20, 20)
                If i > 0 Then
                    If Me._selectionId <> Me._trackSelectionId Then
                        cSelDelete(Me._chart.lChart, Me._selectionId)
                    End If
                    Me._selectionId = i
                Else
                    'If it is tracked to become "too small", then delete it permanently.
                    If Me._trackSelectionId = Me._selectionId Then
                        cSelDeleteAll(Me._chart.lChart)
                        Me._selectionId = 0
                    Else
                        'Restore/show the current/last selection.
                        cSelDelete(Me._chart.lChart, Me._trackSelectionId)
                        cSelShow(Me._chart.lChart, Me._selectionId, CType(True, Integer)) '-1
                    End If
                End If
                Me._trackSelectionId = 0
                Me._chart.AllowPopupMenu = True
                Me._chart.MousePointer = MouseButtonConstants.DefaultCursor
                Me._chart.Refresh()
                RaiseEvent SelectionChanged(Me, _selectionId <> 0)
            End If
            Me._trackVerticalCursorId = 0
            Me._trackHorizMirrorCursorId = 0
            Me._chart.AutoZoom = True
            Me._leftMouseButtonDown = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Static flag guards against re-entering while focus is being handed to the parent form; a
    ''' nested call returns at once.
    ''' </summary>
    Protected Sub _bChart_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chart.GotFocus
        Try
            Static assigningFocus As Boolean = False
            If assigningFocus Then
                Return
            End If
            'We choose not to allow focus on the BChart5 itself, unless we have a valid parent to set focus to.
            'The focus must go somewhere!
            assigningFocus = True
            If Me.ParentForm IsNot Nothing Then
                Me.ParentForm.Focus()
            End If
            assigningFocus = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    Private Sub _chart_Zoom(ByVal sender As System.Object, ByVal e As AxBchartLib._DBchartEvents_ZoomEvent) Handles _chart.Zoom
        Try
            ' An exception thrown by a Zoom subscriber is caught here and shown in a dialog.
            RaiseEvent Zoom(Me, e.bZoom)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Native chart handle passed to the c* functions; SetXRange reads another control's scale
    ''' through it.
    ''' </summary>
    Friend ReadOnly Property ChartId() As Integer
        Get
            Return Me._chart.lChart
        End Get
    End Property

    Friend Property AutoRedraw() As Boolean
        Get
            Return Me._chart.AutoRedraw
        End Get
        Set(ByVal Value As Boolean)
            Me._chart.AutoRedraw = Value
        End Set
    End Property

    Friend Property ZoomLockVisible() As Boolean
        Get
            Return Me._zoomLockChk.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me._zoomLockChk.Visible = Value
        End Set
    End Property
    ' Properties to get values of x-axis
    Friend ReadOnly Property XAxisAutoScale() As Boolean
        Get
            ' Each axis getter selects axis 0 first, in the same select-then-read pattern as
            ' LabelId. The selection stays set after the getter returns.
            Me._chart.AxisId = 0
            Return Me._chart.AxisAutoScale <> 0
        End Get
    End Property

    Friend ReadOnly Property XAxisLogScale() As Boolean
        Get
            Me._chart.AxisId = 0
            Return Me._chart.AxisLogScale
        End Get
    End Property

    Friend ReadOnly Property XAxisMin() As Single
        Get
            Me._chart.AxisId = 0
            Return Me._chart.AxisMin
        End Get
    End Property

    Friend ReadOnly Property XAxisMax() As Single
        Get
            Me._chart.AxisId = 0
            Return Me._chart.AxisMax
        End Get
    End Property

    Friend WriteOnly Property Title() As String
        Set(ByVal Value As String)
            ' Label id 1 is written with the same select-then-set pattern as the axis labels in
            ' Init.
            Me._chart.LabelId = 1
            Me._chart.LabelText = Value
        End Set
    End Property

    Friend ReadOnly Property GetVerticalCursorPosition() As Double
        Get
            Dim err As Integer, x As Double, y As Double
            ' Only the x coordinate is returned; y is discarded.
            err = cCursorGetPos(Me._chart.lChart, _
                                                           Me._verticalCursorId, x, y)
            If err <> 0 Then
                Throw New BChartException("cCursorGetPos", err)
            End If
            Return x
        End Get
    End Property

    Friend Property AllowLegend() As Boolean
        Get
            Return Me._chart.DlgLegend <> 0
        End Get
        Set(ByVal value As Boolean)
            ' CType(True, Integer) is -1 in VB, so the setter writes -1 or 0, the same values Init
            ' uses for the dialog flags.
            Me._chart.DlgLegend = CType(CType(value, Integer), Short)
        End Set
    End Property

    Public WriteOnly Property DisplayLegend() As Boolean
        Set(ByVal value As Boolean)
            ' Showing the legend also places it on the right; hiding it leaves the position
            ' unchanged.
            If value Then
                Me._chart.LegendVisible = True
                Me._chart.LegendPos = CType(eLegendPosType.eLegendPosRight, Short)
            Else
                Me._chart.LegendVisible = False
            End If
        End Set
    End Property

    'Used to change the Autorescale property.  Should remain False for Kinetics chart and True for Residuals chart
    Friend Property YAxisMargin() As Boolean
        Get
            Return _yAxisScaleMargin
        End Get
        Set(ByVal value As Boolean)
            Me._yAxisScaleMargin = value
        End Set
    End Property

#End Region

End Class
