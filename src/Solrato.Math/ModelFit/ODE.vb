' ODE model that fits an expression against one variable and evaluates curves by handing the
' expression plus a parameter string to CurveMathUtil. Calculate and BChart5ParameterList build
' the same string: the variable followed by ";name=value" for each of the curve's parameters.
Namespace ModelFit
    
    Public Class ODE
        Inherits ModelBase
        
        Public Sub New(ByVal expression As String, ByVal variable As String)
            MyBase.New(ModelType.ODE, expression, variable)
        End Sub
        
        Public Overrides Function Calculate(ByVal curveIndex As Integer, ByVal xArray() As Double) As Double()
            ' Verify curve index.
            VerifyCurveIndex(curveIndex)
            ' Create parameter description with parameter values for the curve.
            Dim parameterDescription As String = _variable
            Dim parameter As FitCurveParameter
            For Each parameter In Me(curveIndex)
                ' Values use G4 with invariant culture, so only four significant digits reach the
                ' evaluator and the decimal point is always '.'; variable "t" with ka 0.0123456
                ' gives "t;ka=0.01235".
                parameterDescription &= ";" & parameter.Name & "=" & parameter.Value.ToString("G4", _
                   Globalization.NumberFormatInfo.InvariantInfo)
            Next parameter
            Return CurveMathUtil.CurveCalculateODE(_expression, parameterDescription, xArray)
        End Function
        
        Public Function BChart5ParameterList(ByVal curveIndex As Integer) As String
            ' Verify curve index.
            VerifyCurveIndex(curveIndex)
            Dim parameterDescription As String = _variable
            Dim parameter As FitCurveParameter
            For Each parameter In Me(curveIndex)
                parameterDescription &= ";" & parameter.Name & "=" & parameter.Value.ToString("G4", _
                   Globalization.NumberFormatInfo.InvariantInfo)
            Next parameter
            Return parameterDescription
        End Function
        
        Public Overrides Function BChart5Expression(ByVal curveIndex As Integer) As String
            ' Verify curve index.
            VerifyCurveIndex(curveIndex)
            ' Returns the expression unchanged; the fitted values travel separately through
            ' BChart5ParameterList.
            Return _expression
        End Function
    End Class
    
End Namespace
