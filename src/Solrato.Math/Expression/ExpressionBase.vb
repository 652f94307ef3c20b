' Holds an expression string, the name of its variable and an ordered parameter list. It turns
' them into the semicolon- or bar-separated descriptions the native routines expect. Calculate and
' EstimateX evaluate the expression with the current parameter values. Fit and Clone are left to
' subclasses, which use CheckArrays and CloneExpressionBase as helpers. The XmlSection constructor
' reads the element names that ToXML writes.
Imports Solrato.Math.ModelFit
Imports Solrato.XmlManagement
Imports System.Globalization
Imports System.Collections.Generic
Imports System.Diagnostics.CodeAnalysis

Namespace Expression

    <SuppressMessage("Microsoft.Reliability", "CA2004:RemoveCallsToGCKeepAlive")> _
    Public MustInherit Class ExpressionBase

        Protected _expression As String = ""
        Protected _variable As String = ""
        ''' <summary>
        ''' Order matters: it fixes the order of names and values in every description string and in
        ''' the XML.
        ''' </summary>
        Protected _parameters As New List(Of ExpressionParameter)

        Friend Const XML_NODE_EXPRESSION_BASE As String = "ExpressionBase"
        Friend Const XML_NODE_EXPRESSION As String = "Expression"
        Private Const XML_NODE_VARIABLE As String = "Variable"
        Private Const XML_NODE_PARAMETERS As String = "Parameters"

        Public MustOverride Sub Fit(ByVal xArray As Double(), ByVal yArray As Double())
        Public MustOverride Function Clone() As ExpressionBase

        Protected Sub New()

        End Sub

        Protected Sub New(ByVal expression As String, ByVal variable As String)
            Me.New()
            _expression = expression
            _variable = variable
        End Sub

        Public Sub New(ByVal xmlSection As XmlSection)
            _expression = xmlSection.GetString(XML_NODE_EXPRESSION)
            _variable = xmlSection.GetString(XML_NODE_VARIABLE)
            _parameters = New List(Of ExpressionParameter)
            Dim parameter As Xml.XmlNode
            ' Each child of the Parameters element becomes one ExpressionParameter, in document
            ' order.
            For Each parameter In xmlSection.GetChildNodes(XML_NODE_PARAMETERS)
                _parameters.Add(New ExpressionParameter(New XmlSection(parameter)))
            Next
        End Sub

        ''' <summary>
        ''' Writes an Expression element of type ExpressionBase, with Expression and Variable value
        ''' nodes and a Parameters child; this is the layout the XmlSection constructor reads.
        ''' Parameters is written even when the list is empty.
        ''' </summary>
        Protected Function ToXML() As XmlSection
            Dim xmlExpression As New XmlSection("<Expression></Expression>")
            xmlExpression.AddAttribute("TYPE", XML_NODE_EXPRESSION_BASE)
            xmlExpression.AddChildNode(XML_NODE_EXPRESSION, _expression, XmlSectionValueNodeType.ValueNode)
            xmlExpression.AddChildNode(XML_NODE_VARIABLE, _variable, XmlSectionValueNodeType.ValueNode)

            Dim xmlParameters As New XmlSection("<Parameters></Parameters>")
            If _parameters.Count > 0 Then
                For Each expressionParam As ExpressionParameter In _parameters
                    xmlParameters.AddChildSection(expressionParam.ToXML())
                Next
            End If
            xmlExpression.AddChildSection(xmlParameters)

            Return xmlExpression
        End Function

        ''' <summary>
        ''' Rejects missing or empty arrays, unequal lengths, fewer than two points, and any
        ''' infinite or NaN value in either array. Each case has its own BadInData message.
        ''' </summary>
        Protected Sub CheckArrays(ByVal xArray As Double(), ByVal yArray As Double())
            If xArray Is Nothing OrElse xArray.Length = 0 Then
                Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "No x-values.")
            End If
            If yArray Is Nothing OrElse yArray.Length = 0 Then
                Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "No y-values.")
            End If

            If xArray.Length <> yArray.Length Then
                Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "Arrays does not have the same length")
            End If

            If xArray.Length < 2 Then
                Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "There are too few data points.")
            End If

            For Each value As Double In xArray
                If Double.IsInfinity(value) Then Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "The x-array contains infinity values.")
                If Double.IsNaN(value) Then Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "The x-array contains NaN values.")
            Next

            For Each value As Double In yArray
                If Double.IsInfinity(value) Then Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "The y-array contains infinity values.")
                If Double.IsNaN(value) Then Throw New SolratoMathException(SolratoMathExceptionType.BadInData, "The y-array contains NaN values.")
            Next
        End Sub

        Protected Overloads Sub AddParameter(ByVal name As String, ByVal value As Double)
            Dim p As New ExpressionParameter(name, value)
            _parameters.Add(p)
        End Sub

        ''' <summary>
        ''' Adds a parameter to be used in the Calculation.
        ''' </summary>
        ''' <param name="name">The name of the parameter.</param>
        ''' <param name="fit">Fit or not.</param>
        ''' <param name="positive">Value should be positive when fitted or not? (The value will be forced to turn positive.)</param>
        ''' <param name="startValueExpression">An expression that gives make to the parameter initially.</param>
        Protected Overloads Sub AddParameter(ByVal name As String, ByVal fit As ParameterFitType, ByVal positive As Boolean, ByVal startValueExpression As String)
            Dim p As New ExpressionParameter(name, fit, positive, startValueExpression)
            _parameters.Add(p)
        End Sub

        ''' <summary>
        ''' Puts the variable first, then the parameters. For variable X with a = 2 and b = 0.5 it
        ''' gives "X;a;b" without values and "X;a=2;b=0.5" with them. Values use the invariant
        ''' culture, so the decimal separator is '.'.
        ''' </summary>
        Protected Function ParameterDescription(ByVal includeValues As Boolean) As String
            Dim paramDescr As String = _variable
            For Each parameter As ExpressionParameter In _parameters
                paramDescr += ";" & parameter.Name
                If includeValues Then
                    paramDescr &= "=" & parameter.Value.ToString(NumberFormatInfo.InvariantInfo)
                End If
            Next

            Return paramDescr
        End Function

        ''' <summary>
        ''' The clone gets a new list filled with each parameter's Clone(), so adding or removing
        ''' parameters on one object leaves the other's list unchanged.
        ''' </summary>
        Protected Sub CloneExpressionBase(ByVal clone As ExpressionBase)
            clone._expression = _expression
            clone._variable = _variable
            clone._parameters = New List(Of ExpressionParameter)
            For Each parameter As ExpressionParameter In _parameters
                clone._parameters.Add(parameter.Clone())
            Next
        End Sub

        ''' <summary>
        ''' Passes the description with current values, y and the range xStart to xEnd to the native
        ''' estimator. A floating-point fault or a Newton–Raphson failure sets xEst to NaN and
        ''' returns False; any other non-zero code throws.
        ''' </summary>
        Public Overridable Function EstimateX(ByVal y As Double, ByVal xStart As Double, ByVal xEnd As Double, ByRef xEst As Double) As Boolean
            Dim result As Int32 = Bmath2.mExprEstimateX(_expression, ParameterDescription(True), y, xStart, xEnd, _
                xEst)

            Select Case result
                Case 0
                    Return True

                Case Bmath2.BME_FPE, Bmath2.BME_NEWTON_RAPHSON
                    xEst = Double.NaN
                    Return False

                Case Else
                    Throw New BMath2Exception("mCrvEstimateX", result)
            End Select
        End Function

        ''' <summary>
        ''' Returns the list itself, not a copy, so the caller's changes alter this expression's
        ''' parameters.
        ''' </summary>
        Public Function Parameters() As List(Of ExpressionParameter)
            Return _parameters
        End Function

        ''' <summary>
        ''' Linear search that returns the first parameter whose name equals parameterName, or
        ''' Nothing when none does.
        ''' </summary>
        Public Function GetParameter(ByVal parameterName As String) As ExpressionParameter
            For Each parameter As ExpressionParameter In _parameters
                If parameter.Name = parameterName Then
                    Return parameter
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Evaluates one x through the array overload using one-element arrays.
        ''' </summary>
        Public Function Calculate(ByVal x As Double) As Double
            Dim xValue As Double() = New Double(0) {}
            Dim yValue As Double() = New Double(0) {}
            xValue(0) = x
            yValue = Calculate(xValue)

            Return yValue(0)
        End Function

        ''' <summary>
        ''' Builds the same name=value string as ParameterDescription(True).
        ''' CurveCalculateExpression then splits it back into names and values, and rejects a null,
        ''' empty or non-finite x there, though unsorted values are accepted.
        ''' </summary>
        Public Function Calculate(ByVal xArray As Double()) As Double()
            Dim paramDescr As String = _variable
            For Each parameter As ExpressionParameter In _parameters
                paramDescr &= ";" & parameter.Name & "=" & parameter.Value.ToString(NumberFormatInfo.InvariantInfo)
            Next

            Return CurveMathUtil.CurveCalculateExpression(_expression, paramDescr, xArray)
        End Function

        Public Function ParameterDescription() As String
            Return ParameterDescription(True)
        End Function

        ''' <summary>
        ''' Bar-separated form: the expression, the variable, then name=value pairs. For expression
        ''' a*X+b with a = 2 and b = 0.5 it gives "a*X+b|X|a=2|b=0.5".
        ''' </summary>
        Public ReadOnly Property BChart5Expression() As String
            Get
                Dim expr As String = _expression & "|" & _variable
                For Each parameter As ExpressionParameter In _parameters
                    expr &= "|" & parameter.Name & "=" & parameter.Value.ToString(NumberFormatInfo.InvariantInfo)
                Next

                Return expr
            End Get
        End Property

        Public ReadOnly Property Expression() As String
            Get
                Return _expression
            End Get
        End Property

        Public ReadOnly Property Variable() As String
            Get
                Return _variable
            End Get
        End Property
    End Class
End Namespace
