Imports Solrato.Math

' Fits through Solrato.Math (003) and the Bmath2 stand-in, on curves made from known values plus noise.
Public Class FitTests

    ''' <summary>
    ''' The fixed seed 7 makes the noise repeat from run to run, so the InRange bounds hold.
    ''' </summary>
    Private ReadOnly _random As New Random(7)

    Private Function Noise(ByVal sd As Double) As Double
        ' Box–Muller: sqrt(-2 ln U1)·cos(2πU2) is standard normal; 1 - NextDouble lies in (0, 1],
        ' so Log never gets 0.
        Return sd * System.Math.Sqrt(-2 * System.Math.Log(1 - _random.NextDouble())) * System.Math.Cos(2 * System.Math.PI * _random.NextDouble())
    End Function

    <Fact>
    Public Sub LinearFitRecoversSlopeAndIntercept()
        ' x(19) declares 20 elements, indexes 0 to 19.
        Dim x(19), y(19) As Double
        For i As Integer = 0 To 19
            x(i) = i
            y(i) = 2.5 * i - 3 + Noise(0.1)
        Next
        Dim line As New Expression.Expression("a*x+b", "x")
        line.AddParameter("a", Expression.ParameterFitType.Fit, False, "1")
        ' a starts at "1", and b starts from the curve value "YAtXMin", which is about -3 here.
        line.AddParameter("b", Expression.ParameterFitType.Fit, False, "YAtXMin")
        line.Fit(x, y)
        Assert.InRange(line.GetParameter("a").Value, 2.48, 2.52)
        Assert.InRange(line.GetParameter("b").Value, -3.15, -2.85)
        ' With noise sd 0.1 and Σ(x-9.5)² = 665 over x = 0..19, the slope error is about 0.1/√665
        ' ≈ 0.0039, inside this range.
        Assert.InRange(line.GetParameter("a").StandardError, 0.0005, 0.02)
    End Sub

    ' Start values come from the curve (YAtXMax, YAtXMin, XMedian); EstimateX then inverts the fit.
    <Fact>
    Public Sub FourParameterFitRecoversParametersAndEstimateXInvertsIt()
        Dim x(11), y(11) As Double
        For i As Integer = 0 To 11
            ' x doubles from 0.1 up to 0.1·2^11 = 204.8, the range passed to EstimateX.
            x(i) = 0.1 * 2 ^ i
            ' Top 100, bottom 100 - 95 = 5, midpoint 8 and slope 1.3, the values the asserts on
            ' Rhi, Rlo, A1 and A2 expect.
            y(i) = 100 - 95 / (1 + (x(i) / 8) ^ 1.3) + Noise(0.5)
        Next
        Dim curve As New Expression.FourParameterExpression()
        curve.Fit(x, y)
        Assert.InRange(curve.GetParameter("Rhi").Value, 98, 102)
        Assert.InRange(curve.GetParameter("Rlo").Value, 4, 6)
        Assert.InRange(curve.GetParameter("A1").Value, 7.6, 8.4)
        Assert.InRange(curve.GetParameter("A2").Value, 1.2, 1.4)

        Dim xEst As Double
        Assert.True(curve.EstimateX(curve.Calculate(20.0), 0.1, 204.8, xEst))
        Assert.Equal(20.0, xEst, 6)
        ' 150 lies above the top of about 100, so no x gives it; EstimateX returns False and
        ' leaves xEst NaN.
        Assert.False(curve.EstimateX(150, 0.1, 204.8, xEst))
        Assert.True(Double.IsNaN(xEst))
    End Sub

    ' 1:1 binding, injection 60 s to 240 s: the model text as the model editor and ModelKinetics lay it out.
    <Fact>
    Public Sub RIODEFitOfThreeConcentrationsRecoversKaKdRmax()
        Const ka As Double = 200000.0, kd As Double = 0.002, rmax As Double = 80
        Dim model As New ModelFit.RIODE("0 + AB;$1=ka*Conc*B - kd*AB;B=0 - ($1)|RMax;AB=0 + ($1)|0;" & _
            "@t;ka;kd;Conc;RMax@ka=ka;kd=kd;Conc=Conc#0;RMax=RMax;@Conc=Conc#1;@Conc=Conc#0;")
        model.AddParameter("ka", ParameterFit.FitGlobal, True)
        model.AddParameter("kd", ParameterFit.FitGlobal, True)
        model.AddParameter("RMax", ParameterFit.FitGlobal, True)
        ' The Conc parameters are fixed, and each curve gives its own value below.
        model.AddParameter("Conc#0", ParameterFit.Fixed, False)
        model.AddParameter("Conc#1", ParameterFit.Fixed, False)
        For Each conc As Double In New Double() {0.000000025, 0.0000001, 0.0000004}
            ' Worked: for conc 1e-7, kobs = 0.02 + 0.002 = 0.022 and req = 0.02·80/0.022 ≈ 72.7.
            Dim kobs As Double = ka * conc + kd, req As Double = ka * conc * rmax / kobs
            Dim x(359), y(359) As Double
            For i As Integer = 0 To 359
                x(i) = i
                ' Zero until 60 s, rise toward req until 240 s, then decay from the level reached
                ' after 180 s of contact.
                If i > 240 Then
                    y(i) = req * (1 - System.Math.Exp(-kobs * 180)) * System.Math.Exp(-kd * (i - 240))
                ElseIf i > 60 Then
                    y(i) = req * (1 - System.Math.Exp(-kobs * (i - 60)))
                End If
                y(i) += Noise(0.3)
            Next
            Dim curve As New ModelFit.FitCurve(x, y)
            curve.AddParameter("ka", 50000.0)
            curve.AddParameter("kd", 0.01)
            curve.AddParameter("RMax", 50)
            curve.AddParameter("Conc#0", 0)
            curve.AddParameter("Conc#1", conc)
            ' The restart points are the injection start and end, where the curve changes phase.
            curve.AddRestartPoint(60)
            curve.AddRestartPoint(240)
            model.AddCurve(curve)
        Next
        model.BeginFit()
        ' Finally makes EndFit run even when an iteration throws.
        Try
            Dim iterations As Integer
            ' DoIteration returns True when the fit has ended.
            Do Until model.DoIteration(iterations)
            Loop
        Finally
            model.EndFit()
        End Try
        For c As Integer = 0 To 2
            ' The parameters are fitted globally, so each of the three curves must show the same
            ' values.
            Assert.InRange(model.GetParameterValue(c, "ka"), 190000.0, 210000.0)
            Assert.InRange(model.GetParameterValue(c, "kd"), 0.0019, 0.0021)
            Assert.InRange(model.GetParameterValue(c, "RMax"), 79, 81)
        Next
        ' The noise variance, 0.3² = 0.09, lies in this range.
        Assert.InRange(model.Chi2, 0.06, 0.12)
        Assert.InRange(model.GetParameterStandardError(0, "ka"), 1, 5000)
    End Sub

    ' Two-state reaction whose second step is fast (ka2, kd2 ~ 10000/s: a stiff ODE): the data are its fast limit, 1:1
    ' binding with ka1 and kd1/(1+ka2/kd2). The fit must end in seconds and give ka1 and that dissociation rate.
    <Fact>
    Public Sub TwoStateFitWithAFastSecondStepEndsAndRecoversKaKd()
        Const ka As Double = 200000.0, kd As Double = 0.002, rmax As Double = 80
        Dim model As New ModelFit.RIODE("0 + AB + AB2;$1=ka1*Conc*B - kd1*AB;$2=ka2*AB - kd2*AB2;B=0 - ($1)|RMax;AB=($1) - ($2)|0;AB2=0 + ($2)|0;" & _
            "@t;ka1;kd1;ka2;kd2;Conc;RMax@ka1=ka1;kd1=kd1;ka2=ka2;kd2=kd2;Conc=Conc#0;RMax=RMax;@Conc=Conc#1;@Conc=Conc#0;")
        For Each name As String In New String() {"ka1", "kd1", "ka2", "kd2", "RMax"}
            model.AddParameter(name, ParameterFit.FitGlobal, True)
        Next
        model.AddParameter("Conc#0", ParameterFit.Fixed, False)
        model.AddParameter("Conc#1", ParameterFit.Fixed, False)
        For Each conc As Double In New Double() {0.0000000125, 0.00000005, 0.0000002}
            Dim kobs As Double = ka * conc + kd, req As Double = ka * conc * rmax / kobs
            ' 800 points at 0.5 s steps cover 0 to 399.5 s.
            Dim x(799), y(799) As Double
            For i As Integer = 0 To 799
                x(i) = i / 2
                ' Min freezes the rise at 120 s of contact, and Max starts the decay at 180 s.
                y(i) = If(x(i) <= 60, 0, req * (1 - System.Math.Exp(-kobs * (System.Math.Min(x(i), 180) - 60))) * System.Math.Exp(-kd * System.Math.Max(0, x(i) - 180))) + Noise(0.3)
            Next
            Dim curve As New ModelFit.FitCurve(x, y)
            ' ka2 and kd2 both start at 10000, so ka2/kd2 starts at 1.
            For Each start As KeyValuePair(Of String, Double) In New Dictionary(Of String, Double) From {{"ka1", 100000.0}, {"kd1", 0.001}, {"ka2", 10000}, {"kd2", 10000}, {"RMax", 70}, {"Conc#0", 0}, {"Conc#1", conc}}
                curve.AddParameter(start.Key, start.Value)
            Next
            curve.AddRestartPoint(60)
            curve.AddRestartPoint(180)
            model.AddCurve(curve)
        Next
        ' The fit is timed, and it must end within 10 s.
        Dim watch As Stopwatch = Stopwatch.StartNew()
        model.BeginFit()
        Try
            Dim iterations As Integer
            Do Until model.DoIteration(iterations)
            Loop
        Finally
            model.EndFit()
        End Try
        Assert.InRange(watch.Elapsed.TotalSeconds, 0, 10)
        Assert.InRange(model.GetParameterValue(0, "ka1"), 194000.0, 206000.0)
        ' The fast-limit dissociation rate, kd1/(1+ka2/kd2), must lie within 3% of 0.002.
        Assert.InRange(model.GetParameterValue(0, "kd1") / (1 + model.GetParameterValue(0, "ka2") / model.GetParameterValue(0, "kd2")), 0.00194, 0.00206)
    End Sub

    <Fact>
    Public Sub ExpressionSyntaxErrorIsReported()
        Dim wrong As New Expression.Expression("a*x+*b", "x")
        wrong.AddParameter("a", 1)
        wrong.AddParameter("b", 2)
        Dim position As Integer, message As String = ""
        Assert.False(wrong.SyntaxCheck(position, message))
        ' In "a*x+*b", the "*" after "+" is at zero-based index 4; the message gives it one-based
        ' as position 5.
        Assert.Equal(4, position)
        Assert.Contains("position 5", message)
    End Sub

    ' x symmetric around zero (sum of x is 0): the least-squares line is well defined.
    <Fact>
    Public Sub LinearRegressionFitsXSymmetricAroundZero()
        Dim line As New Expression.LinearRegressionExpression()
        ' The points lie exactly on y = 2x + 3, so slope 2 and intercept 3 must hold to 10 digits.
        line.Fit(New Double() {-2, -1, 0, 1, 2}, New Double() {-1, 1, 3, 5, 7})
        Assert.Equal(2.0, line.Slope, 10)
        Assert.Equal(3.0, line.Intercept, 10)
    End Sub

    ' Parameter "k" listed before "kd": each "=name" gets its own value, not a piece of the shorter name's.
    <Fact>
    Public Sub RIODEModelWithValuesKeepsNamesThatStartWithAnotherName()
        Dim model As New ModelFit.RIODE("AB;AB=k*(1-AB) - kd*AB|0;@t;k;kd@k=k;kd=kd;@k=k;")
        Dim parameters As New List(Of ModelFit.FitCurveParameter) From {New ModelFit.FitCurveParameter("k", 1000), New ModelFit.FitCurveParameter("kd", 0.002)}
        ' "=k" and "=kd" each take their own value, and the list {60} appears as "@60;" before the
        ' last section.
        Assert.Equal("AB;AB=k*(1-AB) - kd*AB|0;@t;k;kd@k=1000;kd=0.002;@60;k=1000;", model.ModelWithValues(parameters, New List(Of Double) From {60}))
    End Sub

End Class
