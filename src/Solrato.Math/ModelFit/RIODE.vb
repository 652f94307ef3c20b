' RIODE model whose expression carries its own sections separated by '@'. Calculate and
' BChart5Expression both build a per-curve copy of that expression with parameter values and
' restart points filled in by ModelWithValues, and Calculate then passes it to CurveMathUtil for
' evaluation.
Imports System.Collections.Generic

Namespace ModelFit
    
    Public Class RIODE
        Inherits ModelBase
        
        Public Sub New(ByVal expression As String)
            MyBase.New(ModelType.RIODE, expression, "")
        End Sub
        
        Public Overrides Function Calculate(ByVal curveIndex As Integer, ByVal xArray() As Double) As Double()
            ' Verify curve index.
            VerifyCurveIndex(curveIndex)
            Dim parameterDescription As String = BChart5Expression(curveIndex)
            Return CurveMathUtil.CurveCalculateRIODE(parameterDescription, xArray)
        End Function
        
        Public Function ModelWithValues(ByVal parameters As List(Of FitCurveParameter), ByVal restartPoints As List(Of Double)) As String
            ' Replace parameter values
            Dim pos1 As Integer = _expression.IndexOf("@")
            Dim pos2 As Integer = _expression.IndexOf("@", (pos1 + 1))
            Dim retString As String = _expression.Substring(0, (pos2 + 1))
            Dim restString As String = _expression.Substring((pos2 + 1))
            Dim parameter As FitCurveParameter
            For Each parameter In parameters.OrderByDescending(Function(p) p.Name.Length)
                restString = restString.Replace(("=" & parameter.Name), ("=" & parameter.Value.ToString("G4", System.Globalization.NumberFormatInfo.InvariantInfo)))
            Next parameter
            pos1 = restString.IndexOf("@")
            retString &= restString.Substring(0, pos1)
            ' Add restart points
            Dim i As Integer = 0
            Dim differentialEquation As String
            Do 
                pos2 = restString.IndexOf("@", (pos1 + 1))
                If pos2 > 0 Then
                    differentialEquation = restString.Substring(pos1, (pos2 - pos1))
                Else
                    differentialEquation = restString.Substring(pos1).Trim
                End If
                ' The loop stops at an empty segment or when restart points run out, and segments
                ' beyond that point are not appended to the result.
                If ((differentialEquation = "") _
                            Or (i >= restartPoints.Count)) Then
                    Exit Do
                End If
                differentialEquation = differentialEquation.Insert(1, restartPoints(i).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & ";")
                retString &= differentialEquation
                If pos2 < 0 Then
                    Exit Do
                Else
                    i += 1
                    pos1 = pos2
                End If
            Loop
            Return retString
        End Function
        
        Public Overrides Function BChart5Expression(ByVal curveIndex As Integer) As String
            ' Verify curve index.
            VerifyCurveIndex(curveIndex)
            Dim parameters As List(Of FitCurveParameter) = Me(curveIndex)
            Dim restartPoints As List(Of Double) = _curves(curveIndex).RestartPoints
            Return ModelWithValues(parameters, restartPoints)
        End Function
    End Class
    
End Namespace
