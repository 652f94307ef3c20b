' Extends the base expression with fit results: a chi-square value and an iteration count kept
' next to the expression, variable and parameters. Fit validates and sorts a copy of the data,
' then builds a ModelFit.Expression and FitCurve from the parameters. It iterates until the fit
' reports completion, then writes each fitted value and standard error back into the parameters.
' ToXML and the XmlSection constructor round-trip this state, with the base class's section nested
' under the Expression element.
Imports Solrato.XmlManagement
Imports Solrato.Math.ModelFit
Imports System.Diagnostics.CodeAnalysis
Imports System.Globalization
Imports System.Threading

Namespace Expression

    <SuppressMessage("Microsoft.Reliability", "CA2004:RemoveCallsToGCKeepAlive")> _
    Public Class Expression

        Inherits ExpressionBase

        ' Holds the standard error for a fit
        Protected _chi2 As Double = Double.NaN
        ''' <summary>
        ''' The count handed to each DoIteration call in Fit. In this class it is set only by the
        ''' XML constructor and by Clone.
        ''' </summary>
        Protected _noIterations As Int32 = 0

        Private Const XML_NODE_CHI2 As String = "Chi2"
        Private Const XML_NODE_NUMBER_OF_ITERATIONS As String = "NumberOfIterations"
        Private Const XML_NODE_EXPRESSION_TYPE As String = "UserDefined"

        Protected Sub New()
        End Sub

        Public Sub New(ByVal expression As String, ByVal variable As String)
            MyBase.New(expression, variable)
        End Sub

        Public Sub New(ByVal xmlSection As XmlSection)
            MyBase.New(xmlSection.GetSection(XML_NODE_EXPRESSION))
            ' Chi2 is read with the invariant culture, and a missing or unparseable value becomes
            ' NaN rather than failing. The iteration count below must parse as an integer or
            ' construction throws.
            If Not Double.TryParse(xmlSection.GetString(XML_NODE_CHI2), NumberStyles.Float, NumberFormatInfo.InvariantInfo, _chi2) Then
                _chi2 = Double.NaN
            End If
            _noIterations = Int32.Parse(xmlSection.GetString(XML_NODE_NUMBER_OF_ITERATIONS))
        End Sub

        Public Overloads Sub AddParameter(ByVal name As String, ByVal value As Double)
            MyBase.AddParameter(name, value)
        End Sub

        ''' <summary>
        ''' Adds a parameter to be used in the ODEcalculation.
        ''' </summary>
        ''' <param name="name">The name of the parameter.</param>
        ''' <param name="fit">Fit or not.</param>
        ''' <param name="positive">Value should be positive when fitted or not? (The value will be forced to turn positive.)</param>
        ''' <param name="startValueExpression">An expression that gives make to the parameter initially.</param>
        Public Overloads Sub AddParameter(ByVal name As String, ByVal fit As ParameterFitType, ByVal positive As Boolean, ByVal startValueExpression As String)
            MyBase.AddParameter(name, fit, positive, startValueExpression)
        End Sub

        Public Overloads Function SyntaxCheck(ByRef parsedLength As Int32, ByRef errorMessage As String) As Boolean
            ' The native checker writes into a 200-character buffer of null characters. On failure
            ' that whole buffer is returned as errorMessage, untrimmed. The description passed
            ' holds names only, for example "X;a;b".
            Dim errorMessage2 As String = New String(ChrW(0), 200)
            Dim result As Int32 = Bmath2.mExpressionSyntaxCheck(_expression, ParameterDescription(False), parsedLength, _
                errorMessage2, 200)
            If result = 0 Then
                Return True
            Else
                errorMessage = errorMessage2
                Return False
            End If
        End Function

        Public ReadOnly Property Chi2() As Double
            Get
                Return _chi2
            End Get
        End Property

        Public ReadOnly Property NoIterations() As Int32
            Get
                Return _noIterations
            End Get
        End Property

        <SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")> _
        Public Overrides Sub Fit(ByVal xArrayIn As Double(), ByVal yArrayIn As Double())
            CheckArrays(xArrayIn, yArrayIn)
            ' Works on copies because Array.Sort below reorders arrays in place, so the caller's
            ' arrays keep their order.
            Dim xArray As Double() = New Double(xArrayIn.Length - 1) {}
            Dim yArray As Double() = New Double(yArrayIn.Length - 1) {}
            Array.Copy(xArrayIn, xArray, xArray.Length)
            Array.Copy(yArrayIn, yArray, yArray.Length)

            ' Counts the parameters marked Fit; at least that many distinct x values are needed.
            Dim noPoints As Int32 = 0
            For Each param As ExpressionParameter In _parameters
                If param.Fit = ParameterFitType.Fit Then
                    noPoints += 1
                End If
            Next

            CheckArrays(xArray, yArray)
            Array.Sort(Of Double, Double)(xArray, yArray)

            ' Count the unique x-values
            Dim noUniquePoints As Int32 = 1
            ' Counts distinct x values in the sorted data and stops as soon as there are enough.
            ' With x = {1, 1, 2} and two fitted parameters the count reaches 2 and the loop exits.
            ' With x = {1, 1, 1} the count stays 1 and the check below throws. With no fitted
            ' parameters any data pass.
            For i As Int32 = 0 To xArray.Length - 2
                If xArray(i) <> xArray(i + 1) Then noUniquePoints += 1
                If noUniquePoints >= noPoints Then Exit For
            Next

            If noUniquePoints < noPoints Then Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "There are not enough unique x-values.")

            Dim expr As New ModelFit.Expression(_expression, _variable)

            ' Constant maps to Fixed and Fit to FitLocal. Any other fit type adds no parameter to
            ' the model.
            For Each param As ExpressionParameter In _parameters
                Select Case param.Fit
                    Case ParameterFitType.Constant
                        expr.AddParameter(param.Name, ParameterFit.Fixed, param.Positive)

                    Case ParameterFitType.Fit
                        expr.AddParameter(param.Name, ParameterFit.FitLocal, param.Positive)
                End Select
            Next

            Try
                Dim dValue As Double
                Dim fitCurve As New ModelFit.FitCurve(xArray, yArray)

                For Each param As ExpressionParameter In _parameters
                    ' A start value that parses as an invariant number is used directly. Anything
                    ' else is evaluated as a characteristic expression over the sorted data, so it
                    ' can depend on the x and y values.
                    If Double.TryParse(param.StartValueExpression, NumberStyles.Float, NumberFormatInfo.InvariantInfo, dValue) Then
                        fitCurve.AddParameter(param.Name, dValue)
                    Else
                        dValue = CurveMathUtil.CurveCalcChar(param.StartValueExpression, xArray, yArray)
                        fitCurve.AddParameter(param.Name, dValue)
                    End If
                Next

                expr.AddCurve(fitCurve)
                expr.BeginFit()

                ' DoIteration is called with the stored count until it returns True, with a 100 ms
                ' pause between calls. EndFit in the Finally runs after success and after failure.
                Do While Not expr.DoIteration(_noIterations)
                    Thread.Sleep(100)
                Loop
            Catch ex As SolratoMathException
                ' A floating-point fault during fitting becomes FittingFailed. Other
                ' SolratoMathExceptions are rethrown unchanged, and other exception types are not
                ' caught here.
                If ex.Type = SolratoMathExceptionType.FloatingPointException Then
                    Throw New SolratoMathException(SolratoMathExceptionType.FittingFailed)
                Else
                    Throw
                End If
            Finally
                expr.EndFit()
            End Try

            ' Results are read from curve index 0, the single curve added above.
            For Each param As ExpressionParameter In _parameters
                param.SetValue(expr.GetParameterValue(0, param.Name))
                param.SetStandardError(expr.GetParameterStandardError(0, param.Name))
            Next

            _chi2 = expr.Chi2
        End Sub

        Public Overloads Overrides Function Clone() As ExpressionBase
            Dim cloneExpression As New Expression
            Clone(cloneExpression)

            Return cloneExpression
        End Function

        Protected Overloads Sub Clone(ByVal cloneTo As Expression)
            CloneExpressionBase(cloneTo)
            cloneTo._chi2 = _chi2
            cloneTo._noIterations = _noIterations
        End Sub

        Public Function ToXML() As XmlSection
            Dim xmlExpression As New XmlSection("<Expression></Expression>")
            xmlExpression.AddAttribute("TYPE", XML_NODE_EXPRESSION_TYPE)
            xmlExpression.AddChildNode(XML_NODE_CHI2, _chi2.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.ValueNode)
            xmlExpression.AddChildNode(XML_NODE_NUMBER_OF_ITERATIONS, _noIterations.ToString(), XmlSectionValueNodeType.ValueNode)

            xmlExpression.AddChildSection(MyBase.ToXML())

            Return xmlExpression
        End Function
    End Class

End Namespace
