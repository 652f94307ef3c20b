' Represents one response-versus-time curve taken from a cycle, with its own copy of the template
' curve's points, report points and keywords, and draws it in a chart. Cycle data such as the file
' and cycle numbers, injections and events is read live from the cycle given at construction.
' XCut, Transform and the curve arithmetic rewrite the point arrays in place. XCut then
' recalculates the report points. DisplayInChart records the chart id that the drawing call
' returns.
Imports Solrato.Data
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Math

''' <summary>
''' A SensorgramCurveItem is a curve that displays the response vs time.
''' </summary>
Public Class SensorgramCurveItem
    Inherits CurveItemBase

    Sub New(ByVal templateCurve As CurveItem)
        MyBase.New(templateCurve.Window)
        Dim xData As Single() = Nothing
        Dim yData As Single() = Nothing

        ' The name is stored twice so that OriginalName keeps the template's name after Name is
        ' changed.
        _name = templateCurve.Name
        _originalName = templateCurve.Name
        _cycle = templateCurve.Cycle
        ' The data curve is disposed and replaced by a fresh XY curve of single-precision values
        ' before the template's points are copied in.
        _bDataCurve.Dispose()
        _bDataCurve = New BDataCurve( _
            BDataCurveType.XY, _
            BDataCurveClass.Normal, _
            BDataCurveDataType.SingleNumber)
        Try
            templateCurve.GetArrays(xData, yData)
            _bDataCurve.SetArrays(xData, yData)
        Catch e As BDataException
            'no Data for this curve. Leave _bDataCurve empty.
        End Try

        ' Report points and keywords are cloned with Me passed in, rather than shared with the
        ' template curve.
        _reportPoints = templateCurve.ReportPoints.Clone(Me)
        _keywords = templateCurve.KeyWords.Clone(Me)
    End Sub

    Private _name As String
    Private _originalName As String
    Private _color As Color
    Private _cycle As CycleItem
    ''' <summary>
    ''' Stays -1 until DisplayInChart stores the id returned by the chart.
    ''' </summary>
    Private _sensorgramCurveId As Integer = -1
    Private _isAdjusted As Boolean = False
    Private _xOffset As Double

    Public ReadOnly Property Cycle() As CycleItem
        Get
            Return _cycle
        End Get
    End Property

    ''' <summary>
    ''' Unique key that distinguishes this SensorgramCurve from all other
    '''  SensorgramCurves in a file set.
    '''  Used for the key in a dictionary.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            ' A curve from file 3, cycle 12 gets the key "3-12".
            Return _cycle.FileNumber.ToString & "-" & _cycle.CycleNumber.ToString
        End Get
    End Property

    Public ReadOnly Property Keywords() As KeywordItemCollection
        Get
            Return _keywords
        End Get
    End Property

    Public ReadOnly Property Reportpoints() As ReportPointItemCollection
        Get
            Return _reportPoints
        End Get
    End Property

    Public ReadOnly Property Injections() As InjectionItemCollection
        Get
            Return _cycle.Injections
        End Get
    End Property

    Public ReadOnly Property FileNumber() As Integer
        Get
            Return _cycle.FileNumber
        End Get
    End Property

    Public ReadOnly Property CycleNumber() As Integer
        Get
            Return _cycle.CycleNumber
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Public ReadOnly Property OriginalName() As String
        Get
            Return _originalName
        End Get
    End Property

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal Value As Color)
            _color = Value
        End Set
    End Property

    Public ReadOnly Property IntegerColor() As Integer
        Get
            ' VB's RGB packs the colour as R + G*256 + B*65536, so pure red (255,0,0) gives 255.
            Return RGB(_color.R, _color.G, _color.B)
        End Get
    End Property

    Public ReadOnly Property CycleASP() As CycleASP
        Get
            Return _cycle.CycleASP
        End Get
    End Property

    Public ReadOnly Property CycleEvents() As CycleEventItemCollection
        Get
            Return _cycle.CycleEvents
        End Get
    End Property


    ''' <summary>
    ''' Determines if curve is offset from other curves.
    ''' Needed when curve is created by operations and is used for Flow curves only.
    ''' for detach curve created by competition analysis is Flow Adjusted
    ''' </summary>
    Public Property IsAdjusted() As Boolean
        Get
            Return _isAdjusted
        End Get
        Set(ByVal Value As Boolean)
            _isAdjusted = Value
        End Set

    End Property

    Public Property XOffset() As Double
        Get
            Return _xOffset
        End Get
        Set(ByVal Value As Double)
            _xOffset = Value
        End Set
    End Property

    Public Sub XCut(ByVal fromX As Double, ByVal toX As Double)
        ' An empty curve has no min or max to compare, so there is nothing to cut.
        If _bDataCurve.NumberOfPoints = 0 Then
            Return
        End If

        Dim currentMinimumX As Double
        Dim currentMaximumX As Double
        Dim currentMinimumY As Double
        Dim currentMaximumY As Double

        _bDataCurve.GetMinMax( _
            currentMinimumX, _
            currentMaximumX, _
            currentMinimumY, _
            currentMaximumY)

        ' If the whole curve lies strictly inside the cut range, every point goes. The curve is
        ' cleared without calling ZapXRange.
        If currentMinimumX > fromX And _
           currentMaximumX < toX Then
            _bDataCurve.Clear()
            CalculateReportPoints()
            Return
        End If

        Dim doKeep As Boolean
        ' doKeep is True only when the cut range lies within the curve's x span. For a curve
        ' spanning 0 to 100, a cut from 20 to 30 gives True, while a cut from 50 to 150 gives
        ' False because 100 < 150.
        If currentMinimumX > fromX Or _
           currentMaximumX < toX Then
            doKeep = False
        Else
            doKeep = True
        End If

        Dim xData As Single() = Nothing
        Dim yData As Single() = Nothing

        _bDataCurve.GetArrays(False, xData, yData)
        Try
            CurveMathUtil.ZapXRange(xData, yData, doKeep, fromX, toX)
            _bDataCurve.SetArrays(xData, yData)
        Catch e As SolratoMathException
            ' A cut that removes every point is treated as an empty curve. Any other math error is
            ' passed on to the caller.
            If e.Type = SolratoMathExceptionType.NoPointsLeftInCurve Then
                _bDataCurve.Clear()
            Else
                Throw
            End If
        End Try
        ' The report points are recalculated after any change to the points.
        CalculateReportPoints()
    End Sub

    Public Sub Transform(ByVal xOffset As Double, ByVal yOffset As Double)
        MyBase.Transform(xOffset, yOffset)
    End Sub

    ''' <summary>
    ''' Offset the curve. This is used for flow correction, and should only be used for FLOW curves.
    ''' </summary>
    ''' <param name="yExpression">The expression to apply in the Y dimension.
    ''' It must end with an addition sign or a subtraction sign.</param>
    Public Sub Transform(ByVal xOffset As Double, ByVal yExpression As String)
        Dim xData As Single() = Nothing
        Dim yData As Single() = Nothing

        _bDataCurve.GetArrays(False, xData, yData)
        ' CurveTransform applies the Y expression to the copied arrays, which are then written
        ' back. The X shift is then made through the numeric overload with a Y offset of 0.
        CurveMathUtil.CurveTransform(xData, yData, yExpression)
        _bDataCurve.SetArrays(xData, yData)
        Transform(xOffset, 0)
    End Sub

    Public Sub GetPointFromX(ByVal fromX As Double, ByRef x As Double, ByRef y As Double)
        _bDataCurve.GetPointFromX(fromX, x, y)
    End Sub

    Public Sub InterpolateY(ByVal fromX As Double, ByRef interpolatedY As Double)
        _bDataCurve.InterpolateY(fromX, interpolatedY)
    End Sub

    Public ReadOnly Property XUnit() As String
        Get
            Return _bDataCurve.XUnit
        End Get
    End Property

    Public ReadOnly Property YUnit() As String
        Get
            Return _bDataCurve.YUnit
        End Get
    End Property

    Public ReadOnly Property SensorgramCurveId() As Integer
        Get
            Return _sensorgramCurveId
        End Get
    End Property

    Friend Sub Add(ByVal curve2 As SensorgramCurveItem)
        Math(curve2, "+")
    End Sub

    Public Sub Subtract(ByVal curve2 As SensorgramCurveItem)
        Math(curve2, "-")
    End Sub

    Public Sub Math(ByVal curve As SensorgramCurveItem, ByVal op As String)
        Dim x1InterpolatedArray As Handle = Nothing
        Dim y1InterpolatedArray As Handle = Nothing
        Dim y2InterpolatedArray As Handle = Nothing
        ' Fills one x array and two interpolated y arrays, one for this curve and one for the
        ' other, as native handles.
        _bDataCurve.GetOverlappingInterpolatedArrays( _
            curve._bDataCurve, _
            x1InterpolatedArray, _
            y1InterpolatedArray, _
            y2InterpolatedArray)
        Dim xData As Single()
        Dim yData As Single()
        Dim crv2YData As Single()

        Try
            xData = x1InterpolatedArray.ToSingleArray
            yData = y1InterpolatedArray.ToSingleArray
            crv2YData = y2InterpolatedArray.ToSingleArray
        Finally
            x1InterpolatedArray.Free()
            y1InterpolatedArray.Free()
            y2InterpolatedArray.Free()
        End Try

        ' op is placed between the two y names, so "-" gives the expression "Y-Y_Crv2". The
        ' result, with the shared x array, replaces this curve's points.
        CurveMathUtil.CurveMath(xData, yData, crv2YData, "Y" & op & "Y_Crv2")
        _bDataCurve.SetArrays(xData, yData)
    End Sub

    Public Sub Average(ByVal curve As SensorgramCurveItem)
        Add(curve)
        ' Y values of 4 and 6 sum to 10 in Add, and the rescale then gives 5.
        _bDataCurve.Rescale(1, 0.5) 'Y = Y / 2
    End Sub

    ''' <summary>
    ''' These values match the Windows GDI pen-style numbers for dotted and inside-frame pens.
    ''' </summary>
    Const PS_DOT As Integer = 2
    'The outer frame is added because the curve could be offset 
    'and we want to see that it is offset.
    Const PS_INSIDEFRAME As Integer = 6

    Public Function DisplayInChart(ByVal chart As AxBchartLib.AxBchart, ByVal displayReportPointMarkers As Boolean, ByVal displayMarkersAndIds As Boolean) As Integer
        ' Uses the curve's own Color, packed by IntegerColor.
        Return DisplayInChart(chart, displayReportPointMarkers, displayMarkersAndIds, IntegerColor)
    End Function

    Public Function DisplayInChart(ByVal chart As AxBchartLib.AxBchart, ByVal displayReportPointMarkers As Boolean, ByVal displayMarkersAndIds As Boolean, ByVal color As Integer) As Integer
        Dim displayStyle As Integer
        ' Curves from included cycles are drawn with the framed pen, and curves from excluded
        ' cycles are drawn dotted.
        If _cycle.IsIncluded Then
            displayStyle = PS_INSIDEFRAME
        Else
            displayStyle = PS_DOT
        End If

        ' The id returned by the chart is kept so that SensorgramCurveId can report it later.
        _sensorgramCurveId = MyBase.DisplayInChart( _
            chart.lChart, _
            _name, _
            False, _
            color, _
            0, _
            False, _
            displayStyle, _
            displayReportPointMarkers, _
            displayMarkersAndIds)

        Return _sensorgramCurveId
    End Function
End Class
