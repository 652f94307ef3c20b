' Evaluates a model given as expression text by appending each curve parameter as name=value to
' the variable name and handing that string to CurveMathUtil.
Namespace ModelFit
  Public Class Expression
    Inherits ModelBase

    Public Sub New(ByVal expression As String, ByVal variable As String)
      MyBase.New(ModelType.Expression, expression, variable)
    End Sub

    Public Overrides Function Calculate(ByVal curveIndex As Integer, ByVal xArray() As Double) As Double()
      VerifyCurveIndex(curveIndex)

      Dim variables As String = _variable

      Dim iC As FitCurveParameter
      For Each iC In Me(curveIndex)
        ' G4 in the invariant culture keeps four significant digits, so variable x with A=2 and
        ' B=1234.567 gives x;A=2;B=1235.
        variables = variables & ";" & iC.Name & "=" & iC.Value.ToString("G4", System.Globalization.NumberFormatInfo.InvariantInfo)
      Next

      Return CurveMathUtil.CurveCalculateExpression(_expression, variables, xArray)
    End Function

    Public Overrides Function BChart5Expression(ByVal curveIndex As Integer) As String
      Dim tmpStr As String = _expression & "|" & _variable

      Dim iC As FitCurveParameter
      For Each iC In Me(curveIndex)
        tmpStr = tmpStr & "|" & iC.Name & "=" & iC.Value.ToString("G4", System.Globalization.NumberFormatInfo.InvariantInfo)
      Next

      Return tmpStr
    End Function
  End Class
End Namespace
