Imports System.Globalization
Imports Solrato.Math.ExpressionEvaluator

Public Class MathTests

    <Fact>
    Public Sub EvaluatesFormulaWithVariablesAndFunctions()
        Dim evaluator As New ExpressionEvaluator()
        evaluator.SetVariableValue("Rmax", 100)
        evaluator.SetVariableValue("conc", 3)
        evaluator.SetVariableValue("KD", 1)
        ' With Rmax 100, conc 3 and KD 1: 100*3/(1+3) = 75, Max(sqrt(4), 2) = 2, and 75 + 2 - 2 =
        ' 75. The comparison is to 10 decimal places.
        Assert.Equal(75.0, evaluator.EvaluateNumber("Rmax*conc/(KD+conc) + Max(sqrt(4), 2) - 2"), 10)
    End Sub

    <Fact>
    Public Sub ReportsUnknownVariable()
        Dim evaluator As New ExpressionEvaluator()
        evaluator.SetVariableValue("ka", 2)
        ' kd was never set, so evaluation throws, and the evaluator keeps the names it could not
        ' resolve, here only kd.
        Dim ex = Assert.Throws(Of ExpressionEvaluatorException)(Function() evaluator.EvaluateNumber("ka*kd"))
        Assert.Equal(ExpressionEvaluatorExceptionType.UnknownVariable, ex.Type)
        Assert.Equal(New String() {"kd"}, evaluator.UnknownVariables.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub FormatsToSignificantDigits()
        Dim inv = NumberFormatInfo.InvariantInfo
        ' 12.3456 to four significant digits rounds to 12.35. 1234567 to three digits switches to
        ' exponent form, 1.23E+6.
        Assert.Equal("12.35", NumberFormatter.FormatToSignificantDigits(12.3456, 4, inv))
        Assert.Equal("0.00123", NumberFormatter.FormatToSignificantDigits(0.00123456, 3, inv))
        Assert.Equal("1.23E+6", NumberFormatter.FormatToSignificantDigits(1234567, 3, inv))
    End Sub

    ' Rounding up into the next power of ten must carry into the exponent.
    <Fact>
    Public Sub SignificantDigitsRoundingCarriesIntoExponent()
        ' Two digits of 9990000 are 9.99 rounded up to 10, so the mantissa falls back to 1.0 and
        ' the exponent rises from 6 to 7.
        Assert.Equal("1.0E+7", NumberFormatter.FormatToSignificantDigits(9990000, 2, NumberFormatInfo.InvariantInfo))
    End Sub

    ' Handle is Friend in Solrato.Math; its array goes through the kernel32 GlobalAlloc handle.
    <Fact>
    Public Sub HandleRoundTripsAnArray()
        Dim handleType = GetType(Solrato.Math.Statistics).Assembly.GetType("Solrato.Math.Handle")
        ' 3.0E+300 lies near the top of the Double range, so the round trip must keep large
        ' magnitudes, not just small ones.
        Dim data = New Double() {1.5, -2.25, 3.0E+300}
        Dim h = Activator.CreateInstance(handleType, New Object() {data})
        Assert.Equal(data, CType(handleType.GetMethod("ToDoubleArray").Invoke(h, Nothing), Double()))
        ' Free is called after the array is read back, so the memory behind the handle is
        ' released.
        handleType.GetMethod("Free").Invoke(h, Nothing)
    End Sub

End Class
