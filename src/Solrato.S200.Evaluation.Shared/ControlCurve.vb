''' <summary>
''' Collects curve components, fits a linear or second-degree polynomial through their
''' cycle/response pairs, and draws the results on a BChart control. Components are added with
''' AddControlCurveComponent. Fit then copies each component's Cycle and ResponseOriginal into
''' parallel x-sorted arrays and builds the expression that GetResponseAt evaluates and
''' DrawOriginalCurve plots. The fitting status decides whether the fitted line is drawn.
''' DrawAdjustedCurve draws a flat line at a given y with the adjusted points.
''' </summary>
Public Class ControlCurve


    Private _curves As List(Of AFCCurveItem)
    Private _expression As Solrato.Math.Expression.ExpressionBase
    Private _xValues() As Double
    Private _yValues() As Double
    Private _curveName As String
    ''' <summary>
    ''' Starts as Undefined, is forced to FittingFail at the start of each Fit, and becomes vaild
    ''' only when the chosen fit completes.
    ''' </summary>
    Private _fittingStatus As FittingStatus
    Private Const _BAD_DATA As String = " Bad indata"
    Private Const _NOT_ENOUGH_POINTS_LINEAR As String = "At least two points are required for linear fitting."
    Private Const _NOT_ENOUGH_POINTS_POLYNOMIAL As String = "At least three points are required for polynomial fitting."
    Private Const _LINE_WIDTH As Integer = 1

    Friend ReadOnly Property CurveName() As String
        Get
            Return _curveName
        End Get
    End Property



    Friend ReadOnly Property Curves() As List(Of AFCCurveItem)
        Get
            Return _curves
        End Get
    End Property

    Friend Property CurveFittingStatus() As FittingStatus
        Get
            Return _fittingStatus
        End Get
        Set(ByVal value As FittingStatus)
            _fittingStatus = value
        End Set
    End Property

    Friend ReadOnly Property Expression() As Solrato.Math.Expression.ExpressionBase
        Get
            Return _expression
        End Get
    End Property

    Friend Sub New(ByVal curveName As String)
        _curves = New List(Of AFCCurveItem)
        _curveName = curveName
        _fittingStatus = FittingStatus.Undefined
    End Sub

    Friend Sub AddControlCurveComponent(ByVal curve As AFCCurveItem)
        _curves.Add(curve)
    End Sub


    ''' <summary>
    ''' Rebuilds the arrays from the current components, clears the old expression and marks the
    ''' status failed before dispatching, so any False return leaves FittingFail. Linear selects
    ''' FitLinear; every other model uses the second-degree polynomial. Math errors other than
    ''' FittingFailed propagate to the caller.
    ''' </summary>
    Friend Function Fit(ByVal model As Model, ByRef message As MessageItem) As Boolean
        Initialize()
        _expression = Nothing
        _fittingStatus = FittingStatus.FittingFail
        Select Case model
            Case Model.Linear
                Return FitLinear(message)
            Case Else
                Return FitPolynomial(message)
        End Select
    End Function

    ''' <summary>
    ''' Wraps x in a one-element array, evaluates the fitted expression and narrows the first result
    ''' to Single; throws while no expression has been built.
    ''' </summary>
    Friend Function GetResponseAt(ByVal x As Single) As Single
        If _expression Is Nothing Then
            Throw New Exception("")
        End If
        Dim xval(0) As Double
        xval(0) = x
        Return CSng(_expression.Calculate(xval)(0))
    End Function

    ''' <summary>
    ''' Draws the fitted expression from firstCycle to lastCycle only when drawLine is set and the
    ''' last fit was vaild. It registers tooltip text (legend, curve name, first component's name)
    ''' keyed by the chart's curve id. Returns that id, or 0 when no line was drawn.
    ''' </summary>
    Friend Function DrawOriginalCurve(ByVal chart As AxBchartLib.AxBchart, ByVal legendText As String, _
                                      ByVal color As Color, ByVal firstCycle As Integer, ByVal lastCycle As Integer, _
                                      ByVal drawLine As Boolean, Optional ByVal toolTipTable As Dictionary(Of Integer, String) = Nothing) As Integer
        Dim style As LineStyle = LineStyle.Solid

        Dim curveId As Integer
        Dim pointId As Integer
        If drawLine And _fittingStatus = FittingStatus.vaild Then
            curveId = BChart5.cCrvExprCreate(chart.lChart, legendText, _expression.BChart5Expression, _
            firstCycle, lastCycle, style, _LINE_WIDTH, RGB(color.R, color.G, color.B))
            ' BChart reports errors as negative ids.
            If curveId < 0 Then
                Throw New BChartException("cCrvExprCreate", curveId)
            End If
            toolTipTable.Add(curveId, legendText + ", " + _curveName + ", " + _curves(0).CurveName)
        End If
        For Each curve As AFCCurveItem In _curves
            Dim point As PlotPoint = curve.PlotPointOriginal
            ' Only points flagged visible with a numeric y are plotted, each recolored and marked
            ' exportable first.
            If point.IsVisible <> 0 Then
                If Not Single.IsNaN(point.y) Then
                    point.AllowExport = -1
                    point.Color = color
                    pointId = BChart5.cPointAdd(chart.lChart, point)
                    If pointId < 0 Then
                        Throw New BChartException("cPointAdd", pointId)
                    End If
                End If
            End If
        Next
        Return curveId
    End Function

    Private Function FitLinear(ByRef message As MessageItem) As Boolean
        ' Requires two distinct x values, checked in two stages: the raw count, then a scan that
        ' stops at the second distinct value. For x = {4, 4, 4} the count passes but only one
        ' distinct value exists, so the fit is refused.
        If _xValues.Length < 2 Then
            message.AppendMessage(_NOT_ENOUGH_POINTS_LINEAR)
            _fittingStatus = FittingStatus.FittingFail
            Return False
        End If

        Dim xValuesSortList As New ArrayList()
        For Each value As Double In _xValues
            If xValuesSortList.Contains(value) = False Then
                xValuesSortList.Add(value)
            End If
            If xValuesSortList.Count >= 2 Then
                Exit For
            End If
        Next
        If xValuesSortList.Count < 2 Then
            message.AppendMessage(_NOT_ENOUGH_POINTS_LINEAR)
            _fittingStatus = FittingStatus.FittingFail
            Return False
        End If
        _expression = New Solrato.Math.Expression.LinearRegressionExpression()
        Try
            _expression.Fit(_xValues, _yValues)
        Catch ex As Solrato.Math.SolratoMathException
            If ex.Type = Solrato.Math.SolratoMathExceptionType.FittingFailed Then
                'skip data with bad X
                _fittingStatus = FittingStatus.FittingFail
                message.AppendMessage(_BAD_DATA)
                Return False
            Else
                Throw
            End If
        End Try
        _fittingStatus = FittingStatus.vaild
        Return True

    End Function

    Private Function FitPolynomial(ByRef message As MessageItem) As Boolean

        ' Same two-stage check for three distinct x values; the status is left at the FittingFail
        ' set by Fit. With x = {1, 1, 2, 2} the count passes but only two distinct values exist,
        ' so Bad indata is reported.
        If _xValues.Length < 3 Then
            message.AppendMessage(_NOT_ENOUGH_POINTS_POLYNOMIAL)
            Return False
        End If

        Dim xValuesSortList As New ArrayList()
        For Each value As Double In _xValues
            If xValuesSortList.Contains(value) = False Then
                xValuesSortList.Add(value)
            End If
            If xValuesSortList.Count >= 3 Then
                Exit For
            End If
        Next
        If xValuesSortList.Count < 3 Then
            message.AppendMessage(_BAD_DATA)
            Return False
        End If
        _expression = New Solrato.Math.Expression.SecondDegreePolynomial
        Try
            _expression.Fit(_xValues, _yValues)
        Catch ex As Solrato.Math.SolratoMathException
            If ex.Type = Solrato.Math.SolratoMathExceptionType.FittingFailed Then
                'skip data with bad X
                message.AppendMessage(_BAD_DATA)
                Return False
            Else
                Throw
            End If
        End Try
        _fittingStatus = FittingStatus.vaild
        Return True
        
    End Function

    ''' <summary>
    ''' Draws a dotted horizontal line as the expression 0.0*x+yValue. The invariant format keeps a
    ''' point decimal separator, so 1.5 becomes "0.0*x+1.5|x". Adjusted points are colored and
    ''' plotted when y is numeric, without the visibility check used for original points. Returns
    ''' the line id, or 0.
    ''' </summary>
    Friend Function DrawAdjustedCurve(ByVal chart As AxBchartLib.AxBchart, ByVal legendText As String, ByVal yValue As Single, _
                                ByVal color As Color, ByVal firstCycle As Integer, ByVal lastCycle As Integer, _
                                ByVal drawLine As Boolean, Optional ByVal toolTipAdjustedTable As Dictionary(Of Integer, String) = Nothing) As Integer

        Dim curveId As Integer
        If drawLine Then
            curveId = BChart5.cCrvExprCreate(chart.lChart, legendText, _
                      "0.0*x+" + yValue.ToString(Globalization.NumberFormatInfo.InvariantInfo) + "|x", _
                      firstCycle, lastCycle, LineStyle.Dot, 0, _
                      RGB(color.R, color.G, color.B))
            If curveId < 0 Then
                Throw New BChartException("cCrvExpr...", curveId)
            End If
            toolTipAdjustedTable.Add(curveId, legendText + ", " + _curveName)
        End If
        For Each curve As AFCCurveItem In _curves
            Dim point As PlotPoint = curve.PlotPointAdjusted
            point.Color = color
            If Not Single.IsNaN(point.y) Then
                AddPointToChart(chart, point)
            End If
        Next
        Return curveId

    End Function

    Private Shared Sub AddPointToChart(ByVal chart As AxBchartLib.AxBchart, ByVal point As BchartLib.IbcPointItem)
        Dim pointId As Integer = BChart5.cPointAdd(chart.lChart, point)
        If pointId < 0 Then
            Throw New BChartException("cPointAdd", pointId)
        End If
    End Sub

    ''' <summary>
    ''' Sizes both arrays to the component count, then Array.Sort(keys, items) sorts by x and keeps
    ''' pairs aligned. For example, cycles {3, 1} with responses {30, 10} become {1, 3} and {10,
    ''' 30}.
    ''' </summary>
    Private Sub Initialize()
        ReDim _xValues(_curves.Count - 1)
        ReDim _yValues(_curves.Count - 1)
        Dim index As Integer
        For Each curve As AFCCurveItem In _curves
            _xValues(index) = curve.Cycle
            _yValues(index) = curve.ResponseOriginal
            index += 1
        Next
        Array.Sort(_xValues, _yValues)
    End Sub

End Class
