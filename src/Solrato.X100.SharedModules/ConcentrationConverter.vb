''' <summary>
''' Converts a concentration between molar units (M, mM, µM, nM) and mass-per-volume units (g/l,
''' mg/ml, µg/ml, ng/ml), using the molecular weight whenever a conversion crosses between the two
''' kinds. RecalcConc picks an arithmetic expression string from a two-level Select on the source
''' and target units. It then evaluates that string with the variables old and mw bound. The result
''' comes back through the ByRef newValue, and the Boolean reports success.
''' </summary>
Public Module ConcentrationConverter

    ''' <summary>
    ''' Units match only by exact string equality with the symbols listed, including the µ
    ''' character. For an unrecognised unit pair the function returns False and leaves newValue
    ''' unchanged. When evaluation fails or gives a non-finite number, newValue is set to NaN and
    ''' the function returns False.
    ''' </summary>
    Public Function RecalcConc(ByVal oldValue As Double, ByVal oldUnit As String, ByRef newValue As Double, ByVal newUnit As String, ByVal MW As Double) As Boolean

        Dim theExpr As String
        Dim theExprMachine As New Solrato.Math.ExpressionEvaluator.ExpressionEvaluator()

        ' Identical units return straight away without evaluating anything. Even an unknown unit
        ' succeeds here, and MW is ignored.
        If oldUnit = newUnit Then
            newValue = oldValue
            Return True
        End If


        Select Case oldUnit
            Case "M"
                Select Case newUnit
                    Case "µM"
                        theExpr = "old*1e+6"
                    Case "nM"
                        theExpr = "old*1e9"
                    Case "mM"
                        theExpr = "old*1e3"
                    Case "mg/ml"
                        ' g/l and mg/ml are numerically equal, so both targets share one
                        ' expression; e.g. 0.002 M with MW 180 gives 0.36 mg/ml.
                        theExpr = "old*mw"
                    Case "g/l"
                        theExpr = "old*mw"
                    Case "µg/ml"
                        theExpr = "old*mw*1e+3"
                    Case "ng/ml"
                        theExpr = "old*mw*1e6"
                    Case Else
                        Return False
                End Select

            Case "mM"
                Select Case newUnit
                    Case "µM"
                        theExpr = "old*1e3"
                    Case "M"
                        theExpr = "old*1e-3"
                    Case "nM"
                        theExpr = "old*1e6"
                    Case "mg/ml"
                        theExpr = "old*mw*1e-3"
                    Case "g/l"
                        theExpr = "old*mw*1e-3"
                    Case "µg/ml"
                        theExpr = "old*mw"
                    Case "ng/ml"
                        theExpr = "old*mw*1e3"
                    Case Else
                        Return False
                End Select

            Case "nM"
                Select Case newUnit
                    Case "µM"
                        theExpr = "old*1e-3"
                    Case "M"
                        theExpr = "old*1e-9"
                    Case "mM"
                        theExpr = "old*1e-6"
                    Case "mg/ml"
                        theExpr = "old*mw*1e-9"
                    Case "g/l"
                        theExpr = "old*mw*1e-9"
                    Case "µg/ml"
                        theExpr = "old*mw*1e-6"
                    Case "ng/ml"
                        theExpr = "old*mw*1e-3"
                    Case Else
                        Return False
                End Select

            Case "µM"
                Select Case newUnit
                    Case "M"
                        theExpr = "old*1e-6"
                    Case "nM"
                        theExpr = "old*1e3"
                    Case "mM"
                        theExpr = "old*1e-3"
                    Case "mg/ml"
                        theExpr = "old*mw*1e-6"
                    Case "g/l"
                        theExpr = "old*mw*1e-6"
                    Case "µg/ml"
                        theExpr = "old*mw*1e-3"
                    Case "ng/ml"
                        theExpr = "old*mw"
                    Case Else
                        Return False
                End Select

            Case "g/l"
                Select Case newUnit
                    Case "µM"
                        ' Mass to molar divides by MW: 0.9 g/l with MW 180 is 0.005 M, and
                        ' multiplying by 1e+6 gives 5000 µM.
                        theExpr = "old*1e+6/mw"
                    Case "M"
                        theExpr = "old/mw"
                    Case "mM"
                        theExpr = "old/mw*1e3"
                    Case "nM"
                        theExpr = "old/mw*1e9"
                    Case "µg/ml"
                        theExpr = "old*1e+3"
                    Case "ng/ml"
                        theExpr = "old*1e+6"
                    Case "mg/ml"
                        ' Same magnitude as g/l, so the value passes through unchanged.
                        theExpr = "old"
                    Case Else
                        Return False
                End Select

            Case "µg/ml"
                Select Case newUnit
                    Case "µM"
                        theExpr = "old*1e+3/mw"
                    Case "M"
                        theExpr = "old*1e-3/mw"
                    Case "mM"
                        theExpr = "old/mw"
                    Case "nM"
                        theExpr = "old/mw*1e6"
                    Case "g/l"
                        theExpr = "old*1e-3"
                    Case "ng/ml"
                        theExpr = "old*1e+3"
                    Case "mg/ml"
                        theExpr = "old*1e-3"
                    Case Else
                        Return False
                End Select

            Case "ng/ml"
                Select Case newUnit
                    Case "µM"
                        ' ng/ml to µM needs no power of ten: ng/ml over MW in g/mol equals
                        ' nmol/ml, which is µmol/l. For example, 180 ng/ml with MW 180 gives 1 µM.
                        theExpr = "old/mw"
                    Case "M"
                        theExpr = "old/mw*1e-6"
                    Case "mM"
                        theExpr = "old/mw*1e-3"
                    Case "nM"
                        theExpr = "old/mw*1e3"
                    Case "g/l"
                        theExpr = "old*1e-6"
                    Case "µg/ml"
                        theExpr = "old*1e-3"
                    Case "mg/ml"
                        theExpr = "old*1e-6"
                    Case Else
                        Return False
                End Select

            Case "mg/ml"
                Select Case newUnit
                    Case "µM"
                        theExpr = "old*1e+6/mw"
                    Case "M"
                        theExpr = "old/mw"
                    Case "mM"
                        theExpr = "old/mw*1e3"
                    Case "nM"
                        theExpr = "old/mw*1e9"
                    Case "g/l"
                        theExpr = "old"
                    Case "µg/ml"
                        theExpr = "old*1e+3"
                    Case "ng/ml"
                        theExpr = "old*1e+6"
                    Case Else
                        Return False
                End Select

            ' An unknown source unit returns False before any evaluation and leaves newValue
            ' unchanged.
            Case Else
                Return False

        End Select

        'try to evalute
        theExprMachine.SetVariableValue("old", oldValue)
        ' mw is bound even when the chosen expression does not use it. Only the expressions that
        ' cross between molar and mass units multiply or divide by it.
        theExprMachine.SetVariableValue("mw", MW)
        Try
            ' Any exception from parsing or evaluating the expression becomes NaN with False
            ' instead of propagating to the caller.
            newValue = theExprMachine.EvaluateNumber(theExpr)
        Catch ex As Exception
            newValue = System.Double.NaN
            Return False
        End Try

        ' Non-finite results are treated as failure. From here on, a caller gets either a finite
        ' value with True or NaN with False.
        If System.Double.IsNaN(newValue) Or System.Double.IsInfinity(newValue) Then
            newValue = System.Double.NaN
            Return False
        Else
            Return True
        End If
    End Function

End Module
