Imports Solrato.Data.DataManagementBase

Public Class DataManagementBaseTests

    ' A curve as the evaluation parts derive it: its points live in a BData2 curve.
    Private Class Curve
        Inherits CurveItemBase
        Public Sub New(ByVal x As Single(), ByVal y As Single())
            MyBase.New(Nothing)
            _bDataCurve = New BDataCurve(BDataCurveType.XY, BDataCurveClass.GenericCurve, BDataCurveDataType.Floats)
            _bDataCurve.SetArrays(x, y)
        End Sub
    End Class

    Private Class ReportPoint
        Inherits ReportPointItemBase
        Public Sub New(ByVal curve As CurveItemBase, ByVal time As Double, ByVal window As Double)
            MyBase.New("Rpt", time, window, False, curve)
        End Sub
        Public Function Calculate() As Boolean
            Return CalculateReportPoint(False, 0)
        End Function
    End Class

    ' y = 2x + 10 at x = 0..20; the window 8..12 leaves the points 9, 10 and 11 inside.
    Private Shared Function LineCurve() As Curve
        Dim x(20) As Single, y(20) As Single
        For i As Integer = 0 To 20
            x(i) = i
            y(i) = 2 * i + 10
        Next
        Return New Curve(x, y)
    End Function

    <Fact>
    Public Sub CalculatesReportPointOverItsWindow()
        Dim rpt As New ReportPoint(LineCurve(), 10, 4)
        Assert.True(rpt.Calculate())
        Assert.True(rpt.IsValid)
        Assert.Equal(30.0, rpt.AbsoluteResponse, 6)
        Assert.Equal(2.0, rpt.Slope, 6)
        Assert.Equal(2.0, rpt.SD, 6)
        Assert.Equal(0.0, rpt.LRSD, 6)
        Assert.Equal(28.0, rpt.Min, 6)
        Assert.Equal(32.0, rpt.Max, 6)
    End Sub

    ' A window reaching past the curve end leaves the point invalid, and its values throw.
    <Fact>
    Public Sub ReportPointPastCurveEndIsInvalid()
        Dim rpt As New ReportPoint(LineCurve(), 19, 4)
        Assert.False(rpt.Calculate())
        Dim ex = Assert.Throws(Of DataManagementBaseException)(Function() rpt.AbsoluteResponse)
        Assert.Equal(DataManagementBaseExceptionType.ReportPointValueNotValid, ex.Type)
    End Sub

    ' Single arrays go in through Handle and come back as Double arrays through Handle.
    <Fact>
    Public Sub CurveArraysRoundTripThroughHandles()
        Dim curve As New BDataCurve(BDataCurveType.XY, BDataCurveClass.GenericCurve, BDataCurveDataType.Floats)
        curve.SetArrays(New Single() {0.5F, 1.0F, 2.5F}, New Single() {-1.25F, 3.0F, 7.75F})
        Dim x As Double() = Nothing, y As Double() = Nothing
        curve.GetArrays(False, x, y)
        Assert.Equal(New Double() {0.5, 1.0, 2.5}, x)
        Assert.Equal(New Double() {-1.25, 3.0, 7.75}, y)
        curve.Dispose()
    End Sub

End Class
