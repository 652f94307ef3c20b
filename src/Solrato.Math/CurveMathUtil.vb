' Wraps the native Bmath2 curve routines so that .NET callers can pass plain Double or Single
' arrays. Each public overload wraps the caller's arrays in Handle objects and calls a private
' worker. The worker invokes the native routine and turns its return code into a
' SolratoMathException or a BMath2Exception. The overload then reads the arrays back from the
' handles and frees every handle in a Finally block. The expression, ODE and Runge–Kutta
' evaluators work differently: they receive a native result handle, wrap it with the input point
' count, copy it to a Double array and free it. CurveCalculateExpression and CurveCalculateODE
' validate x first through VerifyXArray.
Imports Solrato.Math.ModelFit

Public Module CurveMathUtil

    ' ----------------------------------------------------------------
    ' General curve math
    ' ----------------------------------------------------------------

    ' ----------------------------------------------------------------
    ' Delete part of curve
    ' ----------------------------------------------------------------
    Private Sub ZapXRange(ByVal xHandle As Handle, ByVal yHandle As Handle, ByVal markAsBad As Boolean, ByVal fromX As Double, _
        ByVal toX As Double)

        ' Both public overloads share this worker. The x handle's type tells the native routine
        ' whether the data are Double or Single. markAsBad goes through CInt, so False becomes 0
        ' and True becomes -1. The return code is the only error signal.
        Dim Result As Int32 = Bmath2.mCrvZapXRange(CShort(xHandle.Type), xHandle.NoPoints, xHandle.HandleValue, yHandle.HandleValue, CInt(markAsBad), fromX, toX)
        ' The y handle takes the x handle's point count after the call, so the later read-back
        ' takes the same number of points from both curves.
        yHandle.NoPoints = xHandle.NoPoints

        ' Zero is success. BME_NOPTS maps to NoPointsLeftInCurve, and any other code is reported
        ' together with the routine name.
        Select Case Result
            Case 0

            Case Bmath2.BME_NOPTS
                Throw New SolratoMathException(SolratoMathExceptionType.NoPointsLeftInCurve)

            Case Else
                Throw New BMath2Exception("mCrvZapXRange", Result)
        End Select
    End Sub

    ''' <summary>
    ''' The arrays are passed ByRef because, on success, the caller's references are replaced by new
    ''' arrays read back from the handles. If the worker throws, the references are not reassigned
    ''' and both handles are still freed.
    ''' </summary>
    Public Sub ZapXRange(ByRef xArray As Double(), ByRef yArray As Double(), ByVal markAsBad As Boolean, ByVal fromX As Double, _
        ByVal toX As Double)

        Dim xHandle As New Handle(xArray)
        Dim yHandle As New Handle(yArray)
        Try
            ZapXRange(xHandle, yHandle, markAsBad, fromX, toX)
            xArray = xHandle.ToDoubleArray()
            yArray = yHandle.ToDoubleArray()
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the Double overload, but the results are read back with ToSingleArray so the
    ''' element type is kept.
    ''' </summary>
    Public Sub ZapXRange(ByRef xArray As Single(), ByRef yArray As Single(), ByVal markAsBad As Boolean, ByVal fromX As Double, _
        ByVal toX As Double)

        Dim xHandle As New Handle(xArray)
        Dim yHandle As New Handle(yArray)
        Try
            ZapXRange(xHandle, yHandle, markAsBad, fromX, toX)
            xArray = xHandle.ToSingleArray()
            yArray = yHandle.ToSingleArray()
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
    End Sub

    ' ----------------------------------------------------------------
    ' Transform a curve with a characteriztic expression
    ' ----------------------------------------------------------------
    Private Sub CurveTransform(ByVal xHandle As Handle, ByVal yHandle As Handle, ByVal expression As String)
        ' Applies the expression to the curve in one native call. BME_FUNCDESCR (an expression the
        ' routine rejects) and BME_FPE (a floating-point fault) each map to their own
        ' SolratoMathException type.
        Dim result As Int32 = Bmath2.mCrvTransform(CShort(xHandle.Type), xHandle.NoPoints, xHandle.HandleValue, yHandle.HandleValue, expression)
        yHandle.NoPoints = xHandle.NoPoints

        Select Case result
            Case 0

            Case Bmath2.BME_FUNCDESCR
                Throw New SolratoMathException(SolratoMathExceptionType.InvalidExpression)

            Case Bmath2.BME_FPE
                Throw New SolratoMathException(SolratoMathExceptionType.FloatingPointException)

            Case Else
                Throw New BMath2Exception("mCrvTransform", result)
        End Select
    End Sub

    ''' <summary>
    ''' Wraps both arrays, runs the transform and, on success, replaces the caller's references with
    ''' the read-back arrays. The handles are freed whether or not the expression fails.
    ''' </summary>
    Public Sub CurveTransform(ByRef xArray As Double(), ByRef yArray As Double(), ByVal expression As String)
        Dim xHandle As New Handle(xArray)
        Dim yHandle As New Handle(yArray)
        Try
            CurveTransform(xHandle, yHandle, expression)
            xArray = xHandle.ToDoubleArray()
            yArray = yHandle.ToDoubleArray()
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
    End Sub

    Public Sub CurveTransform(ByRef xArray As Single(), ByRef yArray As Single(), ByVal expression As String)
        Dim xHandle As New Handle(xArray)
        Dim yHandle As New Handle(yArray)
        Try
            CurveTransform(xHandle, yHandle, expression)
            xArray = xHandle.ToSingleArray()
            yArray = yHandle.ToSingleArray()
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
    End Sub

    ' ----------------------------------------------------------------
    ' Perform math on two curves
    ' ----------------------------------------------------------------
    Private Sub CurveMath(ByVal xHandle As Handle, ByVal yHandle As Handle, ByVal y2Handle As Handle, ByVal expression As String)
        ' Combines two y curves that share one x axis. Only the x handle's type and point count
        ' reach the native routine; no separate count or type is passed for y or y2.
        Dim result As Int32 = Bmath2.mCrvMath(CShort(xHandle.Type), xHandle.NoPoints, xHandle.HandleValue, yHandle.HandleValue, y2Handle.HandleValue, _
            expression)
        yHandle.NoPoints = xHandle.NoPoints

        Select Case result
            Case 0

            Case Bmath2.BME_FUNCDESCR
                Throw New SolratoMathException(SolratoMathExceptionType.InvalidExpression)

            Case Bmath2.BME_FPE
                Throw New SolratoMathException(SolratoMathExceptionType.FloatingPointException)

            Case Else
                Throw New BMath2Exception("mCrvMath", result)
        End Select
    End Sub

    ''' <summary>
    ''' All three arrays are passed ByRef and reassigned from their handles after the call, y2
    ''' included. On success every caller reference therefore points at a freshly read array.
    ''' </summary>
    Public Sub CurveMath(ByRef xArray As Double(), ByRef yArray As Double(), ByRef y2Array As Double(), ByVal expression As String)
        Dim xHandle As New Handle(xArray)
        Dim yHandle As Handle
        Dim y2Handle As Handle

        yHandle = New Handle(yArray)
        y2Handle = New Handle(y2Array)
        Try
            CurveMath(xHandle, yHandle, y2Handle, expression)
            xArray = xHandle.ToDoubleArray()
            yArray = yHandle.ToDoubleArray()
            y2Array = y2Handle.ToDoubleArray()
        Finally
            xHandle.Free()
            yHandle.Free()
            y2Handle.Free()
        End Try
    End Sub

    Public Sub CurveMath(ByRef xArray As Single(), ByRef yArray As Single(), ByRef y2Array As Single(), ByVal expression As String)
        Dim xHandle As New Handle(xArray)
        Dim yHandle As Handle
        Dim y2Handle As Handle

        yHandle = New Handle(yArray)
        y2Handle = New Handle(y2Array)
        Try
            CurveMath(xHandle, yHandle, y2Handle, expression)
            xArray = xHandle.ToSingleArray()
            yArray = yHandle.ToSingleArray()
            y2Array = y2Handle.ToSingleArray()
        Finally
            xHandle.Free()
            yHandle.Free()
            y2Handle.Free()
        End Try
    End Sub

    ' ----------------------------------------------------------------
    ' Calculate a characteristic expression
    ' ----------------------------------------------------------------
    Public Function CurveCalcCharSyntaxCheck(ByVal expression As String) As Boolean
        ' Calls the characteristic-expression routine with zero points and zero handles, so no
        ' curve data is involved. Any non-zero return code, whatever its cause, gives False.
        Dim result As Int32 = Bmath2.mCrvCalcChar(2, 0, 0, 0, expression, 0)
        If result = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Calculates a characteristic expression for the given coordinate array.
    ''' </summary>
    ''' <param name="expression"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' The calculated expression must return a scalar.</remarks>
    Public Function CurveCalcChar(ByVal expression As String, ByVal xArray As Double(), ByVal yArray As Double()) As Double
        ' Both arrays must be non-empty and of equal length before any handle is created, so a
        ' rejected call creates no handles.
        If xArray Is Nothing OrElse xArray.Length = 0 Then
            Throw New SolratoMathException(SolratoMathExceptionType.XArray)
        End If

        If yArray Is Nothing OrElse yArray.Length = 0 Then
            Throw New SolratoMathException(SolratoMathExceptionType.YArray)
        End If

        If xArray.Length <> yArray.Length Then
            Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "Arrays have different length.")
        End If

        Dim xHandle As New Handle(xArray)
        Dim yHandle As New Handle(yArray)
        Try
            Dim result As Double
            ' The native routine writes the scalar into result, which is returned only on a zero
            ' code. The Finally block frees both handles on that return path as well as on every
            ' throw.
            Dim r As Int32 = Bmath2.mCrvCalcChar(CShort(xHandle.Type), xHandle.NoPoints, xHandle.HandleValue, yHandle.HandleValue, expression, _
                result)
            Select Case r
                Case 0
                    Return result

                Case Bmath2.BME_FUNCDESCR
                    Throw New SolratoMathException(SolratoMathExceptionType.InvalidExpression)

                Case Bmath2.BME_FPE
                    Throw New SolratoMathException(SolratoMathExceptionType.FloatingPointException)

                Case Else
                    Throw New BMath2Exception("mCrvCalcChar", r)
            End Select
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
    End Function

    ' ----------------------------------------------------------------
    ' Calculate a characteriztic expression
    ' ----------------------------------------------------------------
    ''' <summary>
    ''' Calculates the Expression for the given x-values.
    ''' </summary>
    ''' <param name="expression">The Expression.</param>
    ''' <param name="prmDescription">Description of the expression e.g. it's variable and parameters. They are separate by ';'</param>
    ''' <param name="xArray">The x-values.</param>
    ''' <returns>The result of the expression calculation.</returns>
    ''' <remarks>The variable in the expression must be named 'X'.</remarks>
    Public Function CurveCalculateExpression(ByVal expression As String, ByVal prmDescription As String, ByVal xArray As Double()) As Double()
        ' Order is not checked here, unlike CurveCalculateODE. Only Nothing, an empty array, and
        ' infinite or NaN values are rejected.
        VerifyXArray(xArray, False)

        Dim yArrayHandle As Int32
        Dim prmDescriptionOut As String = ""
        Dim prmValues As Double()
        Dim prmList As New System.Collections.Generic.List(Of Double)
        ' Splits the description into names and values. For "X;a=2;b=0.5" the name string becomes
        ' "X;a;b;" and the value list holds 2 and 0.5. Leading and trailing semicolons are trimmed
        ' first. An empty description gives one empty entry, so the name string is just ";".
        For Each parameter As String In prmDescription.Trim(";"c).Split(";"c)

            If parameter.Contains("=") Then
                prmDescriptionOut &= parameter.Substring(0, parameter.IndexOf("=")) & ";"
                ' The value is parsed with the invariant culture, so '.' is the decimal separator
                ' in any locale; this matches how ExpressionBase formats values. A non-numeric
                ' value throws FormatException. The name before '=' is kept untrimmed.
                prmList.Add(Double.Parse(parameter.Substring(parameter.IndexOf("=") + 1), System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo))

            Else
                ' An entry without '=' is a bare name, such as the variable. It is added to the
                ' name string but contributes no value, so the values keep the order of the
                ' entries that carried them.
                prmDescriptionOut &= parameter.Trim & ";"
            End If

        Next

        ReDim prmValues(prmList.Count - 1)
        prmValues = prmList.ToArray
        ' Save number of parameters
        Dim noParam As Int32 = prmValues.Length

        Dim xHandle As New Handle(xArray)
        Try
            Dim r As Int32
            ' The values are handed over starting at their first element, which an empty array
            ' does not have. With no parameters, a literal 0.0 is passed instead, together with a
            ' count of zero.
            If noParam = 0 Then
                r = Bmath2.mCrvExprCalculate(expression, prmDescriptionOut, 0, 0.0, _
                    xHandle.NoPoints, xHandle.HandleValue, yArrayHandle)
            Else
                r = Bmath2.mCrvExprCalculate(expression, prmDescriptionOut, noParam, prmValues(0), xHandle.NoPoints, xHandle.HandleValue, yArrayHandle)
            End If
            ' Only negative codes count as errors here, unlike the zero-only success checks above.
            ' BME_FPE maps to FloatingPointException and every other negative code to
            ' BMath2Exception.
            If r < 0 Then
                If r = Bmath2.BME_FPE Then
                    Throw New SolratoMathException(SolratoMathExceptionType.FloatingPointException)
                Else
                    Throw New BMath2Exception("mCrvCalculate", r)
                End If
            End If

            ' The native routine hands back a new buffer through yArrayHandle. It is wrapped as
            ' Double data with the input point count, copied to a managed array and freed in the
            ' inner Finally; the outer Finally frees the x handle.
            Dim yHandle As New Handle(yArrayHandle, xHandle.NoPoints, DataType.BDT_DBL)
            Try
                Return yHandle.ToDoubleArray()
            Finally
                yHandle.Free()
            End Try
        Finally
            xHandle.Free()
        End Try
    End Function

    ' ----------------------------------------------------------------------
    ' Calculates ODE
    ' ----------------------------------------------------------------------
    ''' <summary>
    ''' Calculates the Ordinary Differential Equation for the given x-values.
    ''' </summary>
    ''' <param name="expression">The Expression.</param>
    ''' <param name="prmDescription">Description of the expression e.g. it's variable and parameters. They are separate by ';'</param>
    ''' <param name="xArray">The x-values.</param>
    ''' <returns>The result of the expression calculation.</returns>
    ''' <remarks>
    ''' The variable in the Expression is 'T'. The expression contains the derived function.
    ''' </remarks>
    Public Function CurveCalculateODE(ByVal expression As String, ByVal prmDescription As String, ByVal xArray As Double()) As Double()
        ' Here x must also be in non-decreasing order, on top of being non-empty and finite. Equal
        ' neighbouring values pass.
        VerifyXArray(xArray, True)

        Dim yArrayHandle As Int32
        Dim xHandle As New Handle(xArray)
        Try
            ' The description is passed through unchanged, without the name/value splitting that
            ' CurveCalculateExpression performs.
            Dim r As Int32 = Bmath2.mCrvODECalculateComp(expression, prmDescription, xHandle.NoPoints, xHandle.HandleValue, _
                yArrayHandle, 0, 0)
            If r < 0 Then
                If r = Bmath2.BME_FPE Then
                    Throw New SolratoMathException(SolratoMathExceptionType.FloatingPointException)
                Else
                    Throw New BMath2Exception("mCrvODECalculate", r)
                End If
            End If

            Dim yHandle As New Handle(yArrayHandle, xHandle.NoPoints, DataType.BDT_DBL)
            Try
                Return yHandle.ToDoubleArray()
            Finally
                yHandle.Free()
            End Try
        Finally
            xHandle.Free()
        End Try
    End Function

    ' ----------------------------------------------------------------------
    ' Calculates RIODE
    ' ----------------------------------------------------------------------
    ''' <summary>
    ''' Calculates the Runge Kutta Integrator of an Ordinary Differential Equation for the given x-values.
    ''' </summary>
    ''' <param name="expression">The Expression.</param>
    ''' <param name="xArray">The x-values.</param>
    ''' <returns>The result of the expression calculation.</returns>
    ''' <remarks>
    ''' The variable in the function is 'T', parameters already defined in module ControlRIODE.
    ''' </remarks>
    Public Function CurveCalculateRIODE(ByVal expression As String, ByVal xArray As Double()) As Double()
        ' The x array goes to the native routine as given. The returned buffer is read back with
        ' the input point count and freed, and the x handle is freed in Finally.
        Dim yArrayHandle As Int32
        Dim xHandle As New Handle(xArray)
        Try
            Dim r As Int32 = Bmath2.mCrvRIODECalculate(expression, xHandle.NoPoints, xHandle.HandleValue, yArrayHandle)
            If r < 0 Then
                If r = Bmath2.BME_FPE Then
                    Throw New SolratoMathException(SolratoMathExceptionType.FloatingPointException)
                Else
                    Throw New BMath2Exception("mCrvRIODECalculate", r)
                End If
            End If

            Dim yHandle As New Handle(yArrayHandle, xHandle.NoPoints, DataType.BDT_DBL)
            Try
                Return yHandle.ToDoubleArray()
            Finally
                yHandle.Free()
            End Try
        Finally
            xHandle.Free()
        End Try
    End Function

    ' ----------------------------------------------------------------------
    ' Calculates RIODE and gives components
    ' ----------------------------------------------------------------------
    Public Sub CurveCalculateRIODEComp(ByVal expression As String, ByVal xArray As Double(), ByRef yArray As Double(), ByRef yComp As System.Collections.Generic.List(Of Double()))

        Dim xHandle As New Handle(xArray)
        ' Room for 20 component handles. noMaxComponents carries that capacity to the native
        ' routine, which receives the handle buffer from its first element.
        Dim yCompArrayHandle(19) As Int32
        Dim noMaxComponents As Int32 = 20
        Dim yArrayHandle As Int32
        Try
            Dim r As Int32 = Bmath2.mCrvRIODECalculateComp(expression, xHandle.NoPoints, xHandle.HandleValue, yArrayHandle, noMaxComponents, yCompArrayHandle(0))
            If r < 0 Then
                If r = Bmath2.BME_FPE Then
                    Throw New SolratoMathException(SolratoMathExceptionType.FloatingPointException)
                Else
                    Throw New BMath2Exception("mCrvRIODECalculate", r)
                End If
            End If

            Dim yHandle As New Handle(yArrayHandle, xHandle.NoPoints, DataType.BDT_DBL)
            Try
                yArray = yHandle.ToDoubleArray()
            Finally
                yHandle.Free()
            End Try

            yComp = New System.Collections.Generic.List(Of Double())
            ' Each slot up to noMaxComponents is wrapped with the x point count, copied, and its
            ' handle freed straight after the copy. yComp is rebuilt from a new list, so anything
            ' the caller passed in is replaced.
            For i As Integer = 0 To noMaxComponents - 1
                Dim yCompHandle As New Handle(yCompArrayHandle(i), xHandle.NoPoints, DataType.BDT_DBL)
                Try
                    yComp.Add(yCompHandle.ToDoubleArray())
                Finally
                    yCompHandle.Free()
                End Try
            Next

        Finally
            xHandle.Free()
        End Try
    End Sub

    ''' <summary>
    ''' Shared x validation: rejects Nothing, an empty array and any infinite or NaN value, then
    ''' optionally checks the order.
    ''' </summary>
    Private Sub VerifyXArray(ByVal xArray As Double(), ByVal verifySorted As Boolean)
        If xArray Is Nothing Then
            Throw New SolratoMathException(SolratoMathExceptionType.XArray, "X-array is Nothing.")
        End If

        If xArray.Length = 0 Then
            Throw New SolratoMathException(SolratoMathExceptionType.XArray, "X-array does not contain any values.")
        End If

        For Each value As Double In xArray
            If Double.IsInfinity(value) Then Throw New SolratoMathException(SolratoMathExceptionType.XArray, "X-array contains infinity value.")
            If Double.IsNaN(value) Then Throw New SolratoMathException(SolratoMathExceptionType.XArray, "X-array contains NaN value.")
        Next

        ' One value is always in order, so the pairwise check needs at least two. The method also
        ' stops here when no order check was requested.
        If xArray.Length = 1 Or Not verifySorted Then Exit Sub

        For index As Int32 = 1 To xArray.Length - 1
            ' Only a strict decrease fails. {1, 2, 2, 3} passes, while {1, 3, 2} throws at the
            ' pair 3, 2.
            If xArray(index - 1) > xArray(index) Then
                Throw New SolratoMathException(SolratoMathExceptionType.XArray, "X-array is not sorted in increasing order.")
            End If
        Next
    End Sub

End Module
