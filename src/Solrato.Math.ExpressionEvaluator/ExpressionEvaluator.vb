Option Explicit On 
Option Strict On
Imports System.Globalization
Imports System.Collections.Specialized
Imports log4net
Imports System

''' <summary>
''' Used to convert a mathematical or string expression into a value.
''' Supports parenthesis operators, mathematical operators, relational operators, 
''' logical operators and named functions. 
''' To use the ExpressionEvaluator you need to instantiate it, set prepare the 
''' ExpressionEvaluator to recognize your variables and then call the 'Evaluate'
''' or similar functions or supply the expression string.
''' To supply variables that are used in the expression call 'SetVariableValue'.
''' </summary>
Public Class ExpressionEvaluator
    Implements ICloneable

#Region " Member variables, Properties and events "

    ''' <summary>
    ''' UnknownVariable is raised while parsing, and only by the Evaluate functions. UnknownFunction
    ''' is raised during evaluation, with the arguments already evaluated.
    ''' FindUnknownFunctionsAndVariables raises neither.
    ''' </summary>
    Public Event UnknownVariable(ByVal sender As Object, ByVal e As UnknownVariableEventArgs)
    Public Event UnknownFunction(ByVal sender As Object, ByVal e As UnknownFunctionEventArgs)

    ''' <summary>
    ''' A StringCollection containing the names of the variables that
    ''' needed resolving during the last evaluation. This collection is
    ''' populated during any call to FindUnknownFunctionsAndVariables
    ''' and Evaluate... functions.
    ''' </summary>
    Public ReadOnly Property UnknownVariables() As StringCollection
        Get
            ' The internal collection itself is returned. The next parse clears and refills it.
            Return _unknownVariables
        End Get
    End Property

    ''' <summary>
    ''' A StringCollection containing the names of the functions that
    ''' needed resolving during the last evaluation. This collection is
    ''' populated during any call to FindUnknownFunctionsAndVariables
    ''' and Evaluate... functions.
    ''' </summary>
    Public ReadOnly Property UnknownFunctions() As StringCollection
        Get
            Return _unknownFunctions
        End Get
    End Property

    ''' <summary>
    ''' The culture info that the expression is evaluated in.
    ''' </summary>
    Public Property CultureInfo() As CultureInfo
        Get
            Return _cultureInfo
        End Get
        Set(ByVal Value As CultureInfo)
            Me._cultureInfo = Value
            ' Only the first character of the culture's list separator is used. An empty separator
            ' makes ToCharArray()(0) throw.
            Me._listSeparatorChar = Me._cultureInfo.TextInfo.ListSeparator.ToCharArray()(0)
        End Set
    End Property

    ''' <summary>
    ''' The number format that the expression is evaluated in - for compatibility.
    ''' </summary>
    Public ReadOnly Property NumberFormat() As NumberFormatInfo
        Get
            Return Me._cultureInfo.NumberFormat
        End Get
    End Property

    ''' <summary>
    ''' An optional list of characters besides letters and numbers that 
    ''' can be used in variable names.
    ''' Default "." (dot).
    ''' </summary>
    Public Property AdditionalValidVariableCharacters() As String
        Get
            Return Me._additionalValidVariableCharacters
        End Get
        Set(ByVal Value As String)
            ' Each parse of an expression reads this value. The TokenMap's name-check parser keeps
            ' the value copied in the constructor.
            Me._additionalValidVariableCharacters = Value
        End Set
    End Property


    ''' <summary>
    ''' Contains the variables and their value.
    ''' </summary>
    Public Property Variables() As TokenMap
        Get
            Return Me._variables
        End Get
        Set(ByVal value As TokenMap)
            Me._variables = value
        End Set
    End Property

    ''' <summary>
    ''' Contains the functions that can be used in expressions.
    ''' </summary>
    Public Property Functions() As FunctionTable
        Get
            Return Me._functionTable
        End Get
        Set(ByVal value As FunctionTable)
            Me._functionTable = value
        End Set
    End Property

    Private _cultureInfo As CultureInfo
    Private _listSeparatorChar As Char
    Private _variables As TokenMap
    Private _functionTable As FunctionTable
    Private _additionalValidVariableCharacters As String = "."
    Private _unknownVariables As New StringCollection
    Private _unknownFunctions As New StringCollection
    ''' <summary>
    ''' Number of significant digits used by every numeric comparison operator via CompareDoubles.
    ''' </summary>
    Private Const _significantDigitsInDoubleCompares As Integer = 10

    Private Shared _log As ILog = LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)

#End Region

#Region " Construction and Cloning "

    Public Sub New()
        Me._cultureInfo = CultureInfo.InvariantCulture
        Me._listSeparatorChar = Me._cultureInfo.TextInfo.ListSeparator.ToCharArray()(0)
        ' The TokenMap's parser keeps this number format; setting CultureInfo later does not
        ' replace it.
        Me._variables = New TokenMap(New StringParser(Me._cultureInfo.NumberFormat))
        Me._variables.VariableNameCheckStringParser.AdditionalValidCharsInNames = Me._additionalValidVariableCharacters
        ' These are ordinary variables, so SetVariableValue can overwrite them, including "true"
        ' and "false".
        Me._variables.SetVariableValue("pi", New Token(3.141592653589793))
        Me._variables.SetVariableValue("e", New Token(2.718281828459045))
        Me._variables.SetVariableValue("true", New Token(True))
        Me._variables.SetVariableValue("false", New Token(False))
        Me._functionTable = New FunctionTable()
    End Sub

    ''' <summary>
    ''' Used by Clone. It does not add pi, e, true or false, so the passed variables must already
    ''' hold them.
    ''' </summary>
    Friend Sub New( _
        ByVal cultureInfo As CultureInfo, _
        ByVal variables As TokenMap, _
        ByVal functions As FunctionTable)
        Me._cultureInfo = cultureInfo
        Me._listSeparatorChar = Me._cultureInfo.TextInfo.ListSeparator.ToCharArray()(0)
        Me._variables = variables
        Me._functionTable = functions
    End Sub

    ''' <summary>
    ''' A deep copy of the ExpressionEvaluator.
    ''' This method does not clone the delegates assigned to the events.
    ''' </summary>
    Public Function Clone() As ExpressionEvaluator
        Dim clonedExpressionEvaluator As New ExpressionEvaluator( _
            CType(Me._cultureInfo.Clone, CultureInfo), _
            Me._variables.Clone, _
            Me._functionTable.Clone())
        With clonedExpressionEvaluator
            .AdditionalValidVariableCharacters = _
                Me.AdditionalValidVariableCharacters
            ' The unknown lists are copied so the clone reports the same last result.
            If Me._unknownVariables.Count > 0 Then
                Dim unknownVariable As String
                For Each unknownVariable In Me._unknownVariables
                    .UnknownVariables.Add(unknownVariable)
                Next
            End If
            If Me._unknownFunctions.Count > 0 Then
                Dim unknownFunction As String
                For Each unknownFunction In Me._unknownFunctions
                    .UnknownFunctions.Add(unknownFunction)
                Next
            End If
        End With
        Return clonedExpressionEvaluator
    End Function

#End Region

#Region " Evaluate Expression functions "

    ''' <summary>
    ''' Finds and returns the unknown function and variables in the expression without evaluating it.
    ''' </summary>
    ''' <param name="expression">The expression to be inspected.</param>
    ''' <param name="unknownFunctions">A StringCollection (reference) containing the functions found in the expression that could not be resolved.</param>
    ''' <param name="unknownVariables">A StringCollection (reference) containing the variables found in the expression that could not be resolved.</param>
    ''' <returns>A Boolean value indicating if there were any unknown functions or variables found in the expression.</returns>
    Public Function FindUnknownFunctionsAndVariables(ByVal expression As String, Optional ByRef unknownFunctions As StringCollection = Nothing, Optional ByRef unknownVariables As StringCollection = Nothing) As Boolean
        ' Parses without raising UnknownVariable and without evaluating, and the postfix is
        ' discarded. Syntax errors still throw ExpressionEvaluatorException.
        Dim postfixStack As TokenStack = Me.ConvertInfix2Postfix(expression, False)
        ' Fresh collections replace whatever the caller passed. Changing them does not touch the
        ' evaluator's own lists.
        unknownFunctions = New StringCollection
        Dim unknownFunction As String
        For Each unknownFunction In Me._unknownFunctions
            unknownFunctions.Add(unknownFunction)
        Next
        unknownVariables = New StringCollection
        Dim unknownVariable As String
        For Each unknownVariable In Me._unknownVariables
            unknownVariables.Add(unknownVariable)
        Next
        If Me._unknownFunctions.Count <= 0 AndAlso Me._unknownVariables.Count <= 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Evaluates the expression.
    ''' </summary>
    ''' <param name="expression">The expression to be evaluated.</param>
    ''' <returns>A Token containing the value of the expression.</returns>
    Public Function Evaluate(ByVal expression As String) As Token
        ' Parsing and evaluation happen on every call; nothing is kept between calls.
        Dim postfixStack As TokenStack = Me.ConvertInfix2Postfix(expression, True)
        Return Me.EvaluatePostfixExpression(expression, postfixStack)
    End Function

    ''' <summary>
    ''' Evaluates the expression and returns its value as a Double.
    ''' </summary>
    ''' <param name="expression">The expression to be evaluated.</param>
    ''' <returns>A Double containing the value of the expression.</returns>
    Public Function EvaluateNumber(ByVal expression As String) As Double
        Dim value As Token
        value = Me.Evaluate(expression)
        Return value.GetNumber(Me._cultureInfo.NumberFormat)
    End Function

    ''' <summary>
    ''' Evaluates the expression and returns its value as a Boolean.
    ''' This function is equivalent to calling the Evaluate function and then
    ''' reading the Boolean value of the Token returned by it.
    ''' </summary>
    ''' <param name="expression">The expression to be evaluated.</param>
    ''' <returns>A Boolean containing the value of the expression.</returns>
    Public Function EvaluateBoolean(ByVal expression As String) As Boolean
        Dim value As Token
        value = Me.Evaluate(expression)
        Return value.GetBoolean
    End Function

    ''' <summary>
    ''' Evaluates the expression and returns its value as a String.
    ''' This function is equivalent to calling the Evaluate function and then
    ''' reading the String value of the Token returned by it.
    ''' </summary>
    ''' <param name="expression">The expression to be evaluated.</param>
    ''' <returns>A String containing the value of the expression.</returns>
    Public Function EvaluateString(ByVal expression As String) As String
        Dim value As Token
        value = Me.Evaluate(expression)
        Return value.GetString()
    End Function

    ''' <summary>
    ''' Sets or creates the value for a variable. This variable
    ''' is then available in later expression evaluations.
    ''' </summary>
    ''' <param name="name">The name of the variable to set or create.</param>
    ''' <param name="value">The value of the variable.</param>
    Public Sub SetVariableValue(ByVal name As String, ByVal value As Double)
        Me._variables.SetVariableValue(name, New Token(value))
    End Sub

    ''' <summary>
    ''' Sets or creates the value for a variable. This variable
    ''' is then available in later expression evaluations.
    ''' </summary>
    ''' <param name="name">The name of the variable to set or create.</param>
    ''' <param name="value">The value of the variable.</param>
    Public Sub SetVariableValue(ByVal name As String, ByVal value As Boolean)
        Me._variables.SetVariableValue(name, New Token(value))
    End Sub

    ''' <summary>
    ''' Sets or creates the value for a variable. This variable
    ''' is then available in later expression evaluations.
    ''' </summary>
    ''' <param name="name">The name of the variable to set or create.</param>
    ''' <param name="value">The value of the variable.</param>
    Public Sub SetVariableValue(ByVal name As String, ByVal value As String)
        Me._variables.SetVariableValue(name, New Token(value))
    End Sub

    ''' <summary>
    ''' Sets or creates the value for a variable. This variable
    ''' is then available in later expression evaluations.
    ''' </summary>
    ''' <param name="name">The name of the variable to set or create.</param>
    ''' <param name="value">The value of the variable.</param>
    Public Sub SetVariableValue(ByVal name As String, ByVal value As Token)
        Me._variables.SetVariableValue(name, value)
    End Sub

#End Region

#Region " Private functions "

    ''' <summary>
    ''' None is the start of a sub-expression. Operand follows a value, a ")" or a complete function
    ''' call. Operator follows a binary operator, and UnaryOperator follows a sign.
    ''' </summary>
    Private Enum ExpressionStates
        None
        Operand
        [Operator]
        UnaryOperator
    End Enum

    ''' <summary>
    ''' Reads one token after skipping whitespace. Numeric values are unsigned here; a leading "-"
    ''' becomes the "±" operator during parsing.
    ''' </summary>
    Private Function GetToken(ByVal expressionParser As StringParser) As Token
        Dim result As New Token
        Dim currentChar As Char
        Dim numberOfFunctionParameters As Integer
        Dim hasVariableNumberOfFunctionParameters As Boolean
        Dim isErrorHandlingFunction As Boolean
        Dim possibleNumber As Double
        Dim possibleName As String
        Dim possibleString As String
        Dim lowerPossibleName As String
        Dim startCharIndex As Integer

        expressionParser.WindToNonWhiteSpaceChar()
        result.TokenStartCharIndex = expressionParser.CurrentCharIndex
        currentChar = expressionParser.CurrentChar
        Select Case currentChar
            ' A null character is read as the end of the expression.
            Case ControlChars.NullChar
                result.SetTokenType(TokenTypes.EndOfExpression, "")
                Return result
            Case "("c
                result.SetTokenType(TokenTypes.LeftParenthesis, "(")
                expressionParser.NextChar()
                Return result
            Case ")"c
                result.SetTokenType(TokenTypes.RightParenthesis, ")")
                expressionParser.NextChar()
                Return result
            ' This case is tested before the operator cases, so the culture's list separator
            ' character is always taken as a separator. With the invariant culture, that is ",".
            Case Me._listSeparatorChar
                result.SetTokenType(TokenTypes.ParameterSeparator, CStr(Me._listSeparatorChar))
                expressionParser.NextChar()
                Return result
            ' Whether these are signs or binary operators is decided later by the parser state.
            Case "+"c, "-"c
                result.SetTokenType(TokenTypes.DualOperator, CStr(expressionParser.CurrentChar))
                expressionParser.NextChar()
                Return result
            Case "*"c, "/"c, "^"c, "="c
                result.SetTokenType(TokenTypes.BinaryOperator, CStr(expressionParser.CurrentChar))
                expressionParser.NextChar()
                Return result
            Case "<"c
                ' The two-character forms consume one extra character before the shared NextChar.
                Select Case expressionParser.PeekChar(1)
                    Case "="c
                        result.SetTokenType(TokenTypes.BinaryOperator, "<=")
                        expressionParser.NextChar()
                    Case ">"c
                        result.SetTokenType(TokenTypes.BinaryOperator, "<>")
                        expressionParser.NextChar()
                    Case Else
                        result.SetTokenType(TokenTypes.BinaryOperator, "<")
                End Select
                expressionParser.NextChar()
                Return result
            Case ">"c
                If expressionParser.PeekChar(1) = "="c Then
                    result.SetTokenType(TokenTypes.BinaryOperator, ">=")
                    expressionParser.NextChar()
                Else
                    result.SetTokenType(TokenTypes.BinaryOperator, ">")
                End If
                expressionParser.NextChar()
                Return result
            Case """"c
                possibleString = Nothing
                If Not expressionParser.TryGetQuotedString(possibleString) Then
                    Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.MissingEndOfQuote, expressionParser)
                End If
                result.SetValue(possibleString)
                Return result
        End Select

        possibleName = Nothing
        startCharIndex = expressionParser.CurrentCharIndex
        ' Text that TryGetDouble accepts never reaches TryGetName.
        If expressionParser.TryGetDouble(possibleNumber) Then
            result.SetValue(possibleNumber)
            Return result
        End If

        If Not expressionParser.TryGetName(possibleName) Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.InvalidCharacter, expressionParser)
        End If

        ' The name is lowered with the evaluator's culture, so function names and the words "and",
        ' "or", "xor" and "mod" match in any case. Variables are looked up by the name as written.
        lowerPossibleName = possibleName.ToLower(Me._cultureInfo)
        If expressionParser.CurrentChar = "("c Then
            'Handle functions
            If Me._functionTable.ContainsFunction(lowerPossibleName, numberOfFunctionParameters, hasVariableNumberOfFunctionParameters, isErrorHandlingFunction) Then
                result.SetTokenType(TokenTypes.FunctionOperator, possibleName)
                result.NumberOfFunctionParameters = numberOfFunctionParameters
                result.VariableNumberOfFunctionParameters = hasVariableNumberOfFunctionParameters
                result.IsErrorHandlingFunction = isErrorHandlingFunction
                ' The "(" is consumed here, so a function call produces no LeftParenthesis token
                ' and leaves the enclosing parenthesis count untouched. Its ")" is consumed while
                ' parsing the parameters.
                expressionParser.NextChar()
                Return result
            Else
                ' A name not in the function table still parses as a call with any number of
                ' arguments. It is resolved during evaluation through UnknownFunction.
                result.SetTokenType(TokenTypes.FunctionOperator, possibleName)
                result.NumberOfFunctionParameters = 0
                result.VariableNumberOfFunctionParameters = True
                result.Unknown = True

                expressionParser.NextChar()
                Return result
            End If
        Else
            'Handle operators
            Select Case lowerPossibleName
                ' These words are operators only when not followed by "(". As a result, they
                ' cannot be used as variable names.
                Case "and", "or", "xor"
                    result.SetTokenType(TokenTypes.BinaryOperator, lowerPossibleName)
                    Return result

                Case "mod"
                    result.SetTokenType(TokenTypes.BinaryOperator, lowerPossibleName)
                    Return result
                Case Else
                    'Handle variables
                    If Not Me._variables.GetVariableValue(possibleName, result) Then
                        ' An unknown variable becomes an NA operand flagged Unknown. The parser
                        ' decides whether to raise UnknownVariable.
                        result.SetNA(possibleName)
                        result.Unknown = True
                    End If
                    ' The start index is set after GetVariableValue has filled result, so error
                    ' positions point at the name.
                    result.TokenStartCharIndex = startCharIndex
                    Return result
            End Select
        End If
    End Function

    ''' <summary>
    ''' Used to compare doubles up to the n'th significant digit.
    ''' The n'th digit is based on the largest of doubles.
    ''' this function is needed to overcome inaccuracies caused 
    ''' by rounding errors.
    ''' Consider using Decimals (instead of Doubles) for calculation
    ''' purposes whenever possible.
    ''' </summary>
    ''' <param name="value1">The first value to compare.</param>
    ''' <param name="value2">The second value to compare.</param>
    ''' <param name="precision">The number of significant 
    ''' digits to compare.</param>
    ''' <returns>-1 if value1 is smaller than value2, 0 if 
    ''' they are equal and +1 if value1 is larger than 
    ''' value2.</returns>
    Friend Function CompareDoubles( _
        ByVal value1 As Double, _
        ByVal value2 As Double, _
        ByVal precision As Integer) As Integer
        Dim poT1 As Double
        Dim poT2 As Double
        ' Zero gets exponent 0, while every nonzero value below 1 in magnitude gets a negative
        ' one. Together with the tolerance, zero only matches exact zero.
        If value1 = 0 Then
            poT1 = 0
        Else
            ' Int floors, so the exponent for 0.05 is Int(-1.30) = -2, and for 1234.5 it is 3.
            poT1 = Int(System.Math.Log10(System.Math.Abs(value1)))
        End If
        If value2 = 0 Then
            poT2 = 0
        Else
            poT2 = Int(System.Math.Log10(System.Math.Abs(value2)))
        End If
        ' Both exponents are whole numbers, so this is an equality test. Values on either side of
        ' a power of ten never compare equal: 9.9999999999 (exponent 0) and 10 (exponent 1) give
        ' LessThen.
        If System.Math.Abs(poT1 - poT2) < 10 ^ -10 Then
            'the two numbers have the same power of ten
            If System.Math.Abs(value1 - value2) < 10 ^ (poT1 - precision + 1) Then
                Return 0
            End If
        End If
        If value1 < value2 Then
            Return CompareResult.LessThen
        Else
            Return CompareResult.GreaterThan
        End If
    End Function

    ''' <summary>
    ''' Parses the arguments of one call, from after its "(" through the closing ")". It emits a
    ''' ParameterList marker, then each argument's postfix with a separator between arguments. The
    ''' marker and separators are all tied to functionToken, so evaluation can tell where this
    ''' call's arguments end.
    ''' </summary>
    Private Sub ConvertInfixFunctionParameters2Postfix( _
            ByVal expressionParser As StringParser, _
            ByVal functionToken As Token, _
            ByVal postfixStack As TokenStack, _
            ByVal fireEvents As Boolean, _
            ByVal missingItemsDictionary As StringDictionary)

        Dim proceed As Boolean
        Dim numberOfParameters As Integer = 0
        Dim parameterList As New Token(TokenTypes.ParameterList, "|", functionToken)
        Dim tokenType As TokenTypes
        Dim listToken As Token
        parameterList.IsErrorHandlingFunction = functionToken.IsErrorHandlingFunction
        postfixStack.Put(parameterList)

        expressionParser.WindToNonWhiteSpaceChar()
        ' "f()" has zero parameters, and its ")" is consumed here.
        If expressionParser.PeekChar(0) = ")"c Then
            listToken = Me.GetToken(expressionParser)
            If listToken.TokenType <> TokenTypes.RightParenthesis Then
                Throw New ExpressionEvaluatorException( _
                    ExpressionEvaluatorExceptionType.InternalErrorInvalidFunctionParameterDefinition, _
                    expressionParser.StringToBeParsed, _
                    listToken)
            End If
            proceed = False
        Else
            proceed = True
        End If
        While proceed
            numberOfParameters += 1
            ' Each argument is a separate sub-expression with its own operator stack. It stops at
            ' a separator, or at the ")" that has no matching "(" inside the argument.
            tokenType = Me.ConvertInfixSubExpression2Postfix(expressionParser, postfixStack, fireEvents, missingItemsDictionary)
            Select Case tokenType
                Case TokenTypes.ParameterSeparator
                    If functionToken.VariableNumberOfFunctionParameters = False AndAlso _
                        numberOfParameters > functionToken.NumberOfFunctionParameters Then
                        Throw New ExpressionEvaluatorException( _
                            ExpressionEvaluatorExceptionType.TooManyFunctionParameters, _
                            expressionParser)
                    End If
                    postfixStack.Put(New Token(TokenTypes.ParameterSeparator, CStr(Me._listSeparatorChar), functionToken))
                Case TokenTypes.RightParenthesis
                    proceed = False
                Case Else
                    ' The input ended inside the call.
                    If numberOfParameters < functionToken.NumberOfFunctionParameters Then
                        Throw New ExpressionEvaluatorException( _
                            ExpressionEvaluatorExceptionType.MissingFunctionParameter, _
                            expressionParser)
                    Else
                        Throw New ExpressionEvaluatorException( _
                            ExpressionEvaluatorExceptionType.ExpectedRightParentesis, _
                            expressionParser)
                    End If
            End Select
        End While
        If numberOfParameters < functionToken.NumberOfFunctionParameters Then
            Throw New ExpressionEvaluatorException( _
                ExpressionEvaluatorExceptionType.MissingFunctionParameter, _
                expressionParser)
        End If
        If functionToken.VariableNumberOfFunctionParameters = False AndAlso _
            numberOfParameters > functionToken.NumberOfFunctionParameters Then
            Throw New ExpressionEvaluatorException( _
                ExpressionEvaluatorExceptionType.TooManyFunctionParameters, _
                expressionParser)
        End If
        ' Records the actual count, which for variable-count and unknown functions may differ from
        ' the table's.
        functionToken.NumberOfFunctionParameters = numberOfParameters
    End Sub

    ''' <summary>
    ''' Converts tokens to postfix until a separator, the end of input or an unmatched ")". It
    ''' flushes its remaining operators, then returns which of these stopped it.
    ''' </summary>
    Private Function ConvertInfixSubExpression2Postfix( _
        ByVal expressionParser As StringParser, _
        ByVal postfixStack As TokenStack, _
        ByVal fireEvents As Boolean, _
        ByVal missingItemsDictionary As StringDictionary) As TokenTypes
        Dim parseState As ExpressionStates = ExpressionStates.None
        Dim operatorStack As New TokenStack
        Dim topOperatorStackToken As Token
        Dim expressionToken As Token
        Dim savedOperatorStackToken As Token
        Dim unknownName As String

        Dim parenthesesCount As Integer = 0
        Dim handled As Boolean

        'Loop till infix expression is done,
        'and all operators are on postfix stack
        While True
            expressionToken = Me.GetToken(expressionParser)
            handled = False
            'Handle the "+ and - as unary operators" case
            If expressionToken.TokenType = TokenTypes.DualOperator Then
                Select Case parseState
                    ' After a value, "+" or "-" is binary; anywhere else it is a sign.
                    Case ExpressionStates.Operand
                        'Current token is "+" or "-" 
                        expressionToken.TokenType = TokenTypes.BinaryOperator
                    ' A sign after a sign is rejected, so "--2", "+-2" and "-+2" fail. "-(-2)"
                    ' passes because "(" resets the state.
                    Case ExpressionStates.UnaryOperator
                        'Current token is "+" or "-" and the previous operator was also "+" or "-"
                        Throw New ExpressionEvaluatorException( _
                            ExpressionEvaluatorExceptionType.DoubleUnaryOperatorsNotAllowed, _
                            expressionParser)
                    Case Else
                        If expressionToken.IsOperator("-"c) Then
                            'Convert - (minus sign) character into a unary operator
                            expressionToken.SetTokenType(TokenTypes.UnaryOperator, "±")
                            ' The sign is pushed without popping anything, as it precedes its
                            ' operand.
                            operatorStack.Push(expressionToken)
                            parseState = ExpressionStates.UnaryOperator
                            handled = True
                        ElseIf expressionToken.IsOperator("+"c) Then
                            'Ignore any + (plus sign) without parsing the character
                            'as the user would not expect + (plus sign) to appear in the postfixStack
                            parseState = ExpressionStates.UnaryOperator
                            handled = True
                        Else
                            Throw New ExpressionEvaluatorException( _
                                ExpressionEvaluatorExceptionType.OperandExpected, _
                                expressionParser)
                        End If
                End Select
            End If

            If handled = False Then
                Select Case expressionToken.TokenType
                    ' Both end a sub-expression. The caller decides whether a separator is allowed
                    ' there.
                    Case TokenTypes.ParameterSeparator, TokenTypes.EndOfExpression
                        'The current token should be an operand, a formal definition of an
                        'expression is that every token must be followed by an operator
                        If parseState <> ExpressionStates.Operand Then
                            Throw New ExpressionEvaluatorException( _
                                ExpressionEvaluatorExceptionType.OperandExpected, _
                                expressionParser)
                        End If

                        ' Open parentheses cannot span a parameter separator, so "f((1,2))" fails
                        ' here.
                        If parenthesesCount > 0 Then
                            Throw New ExpressionEvaluatorException( _
                                ExpressionEvaluatorExceptionType.ExpectedRightParentesis, _
                                expressionParser)
                        End If

                        'An expression ending or a function parameter separator was encountered -
                        'pop the remaining operators from operator stack to postfix stack
                        While Not operatorStack.IsEmpty
                            postfixStack.Put(operatorStack.Pop)
                        End While

                        Return expressionToken.TokenType
                    Case TokenTypes.LeftParenthesis
                        'Token should not follow an operand
                        If parseState = ExpressionStates.Operand Then
                            Throw New ExpressionEvaluatorException( _
                                ExpressionEvaluatorExceptionType.OperatorExpected, _
                                expressionParser)
                        End If

                        If parseState = ExpressionStates.UnaryOperator Then
                            ' A "(" after a sign starts a fresh operand, so another sign may
                            ' follow it.
                            parseState = ExpressionStates.Operator
                        End If

                        'Put parenthesis on operator stack
                        operatorStack.Push(expressionToken)

                        parenthesesCount += 1

                    Case TokenTypes.RightParenthesis
                        'parenthesis should follow an operand
                        If parseState <> ExpressionStates.Operand Then
                            Throw New ExpressionEvaluatorException( _
                                ExpressionEvaluatorExceptionType.OperandExpected, _
                                expressionParser)
                        End If

                        'Expect at least one left parenthesis on operator stack
                        If parenthesesCount <= 0 Then
                            'Well, the default behaviour could be to assume that
                            'an infix expression starts with an implied parenthesis.
                            'That is "1+2)*3" which this component would treat as "(1+2)*3".
                            'But this behaviour is left out because it would mask errors.

                            'the user did not expect this faulty situation so we treat it
                            'as an expression ending.
                            'pop the remaining operators from operator stack to postfix stack
                            While Not operatorStack.IsEmpty
                                postfixStack.Put(operatorStack.Pop)
                            End While

                            ' In a function's parameter list, this return is how the closing
                            ' parenthesis ends the call. At top level, ConvertInfix2Postfix
                            ' reports it as unmatched.
                            Return TokenTypes.RightParenthesis
                        End If

                        'Pop operators until left parenthesis is encountered and put operators on
                        'postfix stack (this automatically keeps track of order of execution)
                        While Not operatorStack.IsEmpty
                            savedOperatorStackToken = operatorStack.Pop
                            If savedOperatorStackToken.TokenType = TokenTypes.LeftParenthesis Then
                                Exit While
                            End If
                            postfixStack.Put(savedOperatorStackToken)
                        End While

                        parenthesesCount -= 1
                        'Set state to operand since a right parenthesis is like an operand
                        parseState = ExpressionStates.Operand

                    Case TokenTypes.UnaryOperator, TokenTypes.BinaryOperator
                        If expressionToken.TokenType = TokenTypes.UnaryOperator Then
                            If parseState = ExpressionStates.Operand Then
                                'encountering a unary operator should not follow an operand
                                Throw New ExpressionEvaluatorException( _
                                    ExpressionEvaluatorExceptionType.OperandNotExpected, _
                                    expressionParser)
                            End If
                            'Other parse states are okay (example OperandNotExpected)
                        Else
                            'A binary operator must follow an operand
                            If parseState <> ExpressionStates.Operand Then
                                Throw New ExpressionEvaluatorException( _
                                    ExpressionEvaluatorExceptionType.OperandExpected, _
                                    expressionParser)
                            End If
                        End If

                        'The idea here is to prioritize operators so that they are executed
                        'in their mathematical order. The actual priorities can be found in
                        'the Token.Priority property
                        '
                        'This is handled by popping all operators from the operatorStack that have
                        'a higher priority. All the popped operators are then put on the postfixStack.
                        'When an operator with a higher priority than the current is encountered,
                        'pushing the current operator on the operatorStack should ensure that
                        'higher priority operators are done before lower priority operators. 
                        'Because all the popped operators are put on the postfixStack in the order
                        'they are popped of the operatorStack.
                        '
                        'Push current binary operator on the operatorStack
                        'according to priority
                        While Not operatorStack.IsEmpty
                            topOperatorStackToken = operatorStack.Peek
                            ' For "2-3-4", the second "-" has equal priority and pops the first.
                            ' This gives postfix 2 3 - 4 -, which evaluates to -5.
                            If topOperatorStackToken.Priority < expressionToken.Priority Then
                                Exit While
                            ElseIf topOperatorStackToken.Priority = expressionToken.Priority AndAlso _
                                        expressionToken.IsRightAssociatedOperator Then
                                'Right associated binary operators are put on the
                                'operatorStack in the same order
                                'as they appear in the infix string. They should not push
                                'down previously entered operators of equal priority
                                Exit While
                            ElseIf topOperatorStackToken.TokenType = TokenTypes.LeftParenthesis Then
                                Exit While
                            Else
                                postfixStack.Put(operatorStack.Pop)
                            End If
                        End While

                        operatorStack.Push(expressionToken)
                        parseState = ExpressionStates.Operator

                    Case TokenTypes.FunctionOperator
                        If parseState = ExpressionStates.Operand Then
                            'encountering a function operator should not follow an operand
                            Throw New ExpressionEvaluatorException( _
                                ExpressionEvaluatorExceptionType.OperandNotExpected, _
                                expressionParser)
                        End If

                        If expressionToken.AreFunctionParametersValid() = False Then
                            Throw New ExpressionEvaluatorException( _
                                ExpressionEvaluatorExceptionType.InternalErrorInvalidFunctionParameterDefinition, _
                                expressionParser)
                        End If

                        'The idea here is to prioritize operators so that they are executed
                        'in their mathematical order. The actual priorities can be found in
                        'the Token.Priority property
                        '
                        'This is handled by popping all operators from the operatorStack that have
                        'a higher priority. All the popped operators are then put on the postfixStack.
                        'When an operator with a higher priority than the current is encountered,
                        'pushing the current operator on the operatorStack should ensure that
                        'higher priority operators are done before lower priority operators. 
                        'Because all the popped operators are put on the postfixStack in the order
                        'they are popped of the operatorStack.
                        '
                        'Push current function operator on the operatorStack
                        'according to priority
                        While Not operatorStack.IsEmpty
                            topOperatorStackToken = operatorStack.Peek
                            If topOperatorStackToken.Priority < expressionToken.Priority Then
                                Exit While
                            ElseIf topOperatorStackToken.Priority = expressionToken.Priority AndAlso _
                                        expressionToken.IsRightAssociatedOperator Then
                                'Right associated binary operators are put on the
                                'operatorStack in the same order
                                'as they appear in the infix string. They should not push
                                'down previously entered operators of equal priority
                                Exit While
                            ElseIf topOperatorStackToken.TokenType = TokenTypes.LeftParenthesis Then
                                Exit While
                            Else
                                postfixStack.Put(operatorStack.Pop)
                            End If
                        End While

                        'Save current function operator on postfix stack
                        'First save parameters to the function
                        Me.ConvertInfixFunctionParameters2Postfix(expressionParser, expressionToken, postfixStack, fireEvents, missingItemsDictionary)

                        ' Unknown functions are stored with a "()" suffix. This lets them share
                        ' the dictionary with variables without clashing with a variable of the
                        ' same name. Keys are lower case, so each name is recorded once, in its
                        ' first spelling.
                        If expressionToken.Unknown Then
                            unknownName = expressionToken.GetString() & "()"
                            If missingItemsDictionary.ContainsKey(unknownName.ToLower) = False Then
                                missingItemsDictionary.Add(unknownName.ToLower, unknownName)
                            End If
                        End If

                        postfixStack.Put(expressionToken)
                        parseState = ExpressionStates.Operand

                    Case TokenTypes.Operand
                        If expressionToken.Unknown Then
                            unknownName = expressionToken.GetString()

                            ' The handler is asked once per occurrence. Nothing here stores its
                            ' value, so "x+x" raises the event twice.
                            If fireEvents Then
                                Dim eventArgs As New UnknownVariableEventArgs(unknownName)
                                _log.Info("RaiseEvent UnknownVariable name=" & unknownName)
                                RaiseEvent UnknownVariable(Me, eventArgs)
                                If eventArgs.IsDefined Then
                                    If _log.IsInfoEnabled Then
                                        _log.Info(" UnknownVariable returned " & eventArgs.ReturnValue.ToString)
                                    End If
                                    If eventArgs.ReturnValue.IsNumber OrElse _
                                        eventArgs.ReturnValue.IsString OrElse _
                                        eventArgs.ReturnValue.IsBoolean Then
                                        ' The handler's token replaces the unknown operand in the
                                        ' postfix, so evaluation uses it.
                                        expressionToken = eventArgs.ReturnValue
                                    Else
                                        Throw New ExpressionEvaluatorException( _
                                            ExpressionEvaluatorExceptionType.InvalidVariableValueReturned, _
                                            expressionParser.StringToBeParsed, _
                                            expressionToken)
                                    End If
                                Else
                                    ' The name is recorded as missing, and the NA token stays in
                                    ' the postfix.
                                    If missingItemsDictionary.ContainsKey(unknownName.ToLower) = False Then
                                        missingItemsDictionary.Add(unknownName.ToLower, unknownName)
                                    End If
                                End If
                            Else
                                ' Without events, as in FindUnknownFunctionsAndVariables, every
                                ' unknown variable is only recorded.
                                If missingItemsDictionary.ContainsKey(unknownName.ToLower) = False Then
                                    missingItemsDictionary.Add(unknownName.ToLower, unknownName)
                                End If
                            End If
                        End If
                        postfixStack.Put(expressionToken)
                        parseState = ExpressionStates.Operand

                    Case Else
                        Throw New ExpressionEvaluatorException( _
                            ExpressionEvaluatorExceptionType.InternalErrorUnrecognizedTokenType, _
                            expressionParser)
                End Select
            End If
        End While
    End Function

    ''' <summary>
    ''' Parses the whole expression. Only a stop at the end of input is accepted.
    ''' </summary>
    Private Function ConvertInfix2Postfix(ByVal infixExpression As String, ByVal fireEvents As Boolean) As TokenStack

        Dim postfixStack As New TokenStack
        Dim missingItemsDictionary As New StringDictionary
        Dim expressionParser As New StringParser(infixExpression, Me._cultureInfo.NumberFormat)
        ' The lists are cleared before parsing and filled only after a successful parse. After a
        ' syntax error, both lists are empty.
        Me._unknownVariables.Clear()
        Me._unknownFunctions.Clear()

        expressionParser.AdditionalValidCharsInNames = Me._additionalValidVariableCharacters
        Dim finalTokenType As TokenTypes
        finalTokenType = Me.ConvertInfixSubExpression2Postfix(expressionParser, postfixStack, fireEvents, missingItemsDictionary)
        Select Case finalTokenType
            ' A ")" with no open "(" at top level.
            Case TokenTypes.RightParenthesis
                Throw New ExpressionEvaluatorException( _
                    ExpressionEvaluatorExceptionType.UnmatchedRightParentesis, _
                    expressionParser)
            ' A separator at top level.
            Case TokenTypes.ParameterSeparator
                Throw New ExpressionEvaluatorException( _
                    ExpressionEvaluatorExceptionType.ListSeparatorOutsideFunction, _
                    expressionParser)
            Case TokenTypes.EndOfExpression
                'do nothing
            Case Else
                Throw New ExpressionEvaluatorException( _
                    ExpressionEvaluatorExceptionType.ExpectedExpressionEnd, _
                    expressionParser)
        End Select

        Dim unknownName As String
        ' StringDictionary does not keep insertion order, so the lists need not follow the order
        ' of names in the expression.
        For Each unknownName In missingItemsDictionary.Values
            If unknownName.EndsWith("()") Then
                unknownName = unknownName.Substring(0, unknownName.Length - 2)
                Me._unknownFunctions.Insert(0, unknownName)
            Else
                Me._unknownVariables.Insert(0, unknownName)
            End If
        Next
        Return postfixStack
    End Function

    ''' <summary>
    ''' Evaluates postfix tokens until the stack is empty, a parameter separator appears, or a
    ''' function token appears, and returns which. The single value left is handed back in
    ''' returnToken.
    ''' </summary>
    Private Function EvaluatePostfixSubExpression(ByRef returnToken As Token, ByVal infixExpression As String, ByVal postfixStack As TokenStack) As TokenTypes
        Dim LHToperand As Double
        Dim RHToperand As Double
        Dim LHT As Token
        Dim RHT As Token
        Dim bLHToperand As Boolean
        Dim bRHToperand As Boolean
        Dim tok As New Token
        Dim finalTokenType As TokenTypes = TokenTypes.EndOfExpression
        Dim evaluateStack As New TokenStack
        Dim returnType As TokenTypes
        Dim functionParameters As TokenArray
        Dim popToken As Token
        Dim peekToken As Token
        Dim functionParameterToken As Token
        Try
            While postfixStack.IsEmpty = False
                tok = postfixStack.Pop
                Select Case tok.TokenType
                    Case TokenTypes.Operand
                        evaluateStack.Push(tok)
                    Case TokenTypes.ParameterList
                        functionParameters = New TokenArray
                        functionParameterToken = Nothing
                        'A ParameterList can be followed by a FunctionOperator or just be the
                        'parameter list of a function.
                        peekToken = postfixStack.Peek
                        If peekToken.TokenType = TokenTypes.FunctionOperator Then
                            'the token is an implicit Func(1.0,2.0, "a string")
                            'called with a specific function in mind.
                            'The parameters may be of any type, depending on the
                            'implementation of the function and there is know way 
                            'to validate or check them before the execution of the function.
                            returnType = TokenTypes.FunctionOperator
                        Else
                            ' For an error-handling function, a parameter whose evaluation throws
                            ' becomes an exception token instead of failing the call. The rest of
                            ' that parameter's tokens are discarded up to the next separator tied
                            ' to this call, which continues the loop, or up to this call's own
                            ' function token, which is put back and ends the loop. Separators of
                            ' nested calls carry their own function token, so they are skipped
                            ' over.
                            Dim isErrorHandlingFunction As Boolean = tok.IsErrorHandlingFunction
                            If isErrorHandlingFunction Then
                                Do
                                    Try
                                        returnType = Me.EvaluatePostfixSubExpression(functionParameterToken, infixExpression, postfixStack)
                                    Catch exc As Exception
                                        Dim funcToken As Token = tok.GetAssociatedToken
                                        Do
                                            popToken = postfixStack.Pop
                                            returnType = popToken.TokenType
                                            If popToken Is funcToken Then
                                                'push the token back 
                                                postfixStack.Push(popToken)
                                                Exit Do
                                            End If
                                            If popToken.GetAssociatedToken Is funcToken Then
                                                Exit Do
                                            End If
                                        Loop
                                        functionParameterToken = New Token(exc)
                                    End Try
                                    functionParameters.Add(functionParameterToken)
                                Loop While returnType = TokenTypes.ParameterSeparator
                            Else
                                Do
                                    ' Each recursive call consumes one parameter. It reports a
                                    ' separator when more follow, or the function token after the
                                    ' last one.
                                    returnType = Me.EvaluatePostfixSubExpression(functionParameterToken, infixExpression, postfixStack)
                                    functionParameters.Add(functionParameterToken)
                                Loop While returnType = TokenTypes.ParameterSeparator
                            End If

                        End If

                        If returnType = TokenTypes.FunctionOperator Then
                            popToken = postfixStack.Pop
                            tok = popToken
                            Dim returnToken2 As Token
                            If Me._functionTable.ContainsFunction(popToken.GetString) Then
                                returnToken2 = Me._functionTable.Evaluate(popToken.GetString, Me, functionParameters)
                                returnToken2.TokenStartCharIndex = popToken.TokenStartCharIndex
                            Else
                                Dim funcName As String = popToken.GetString
                                Dim eventArgs As New UnknownFunctionEventArgs(funcName, functionParameters)
                                _log.Info("RaiseEvent UnknownFunction name=" & funcName)
                                RaiseEvent UnknownFunction(Me, eventArgs)
                                If eventArgs.IsDefined Then
                                    If _log.IsInfoEnabled Then
                                        _log.Info(" UnknownFunction returned " & eventArgs.ReturnValue.ToString)
                                    End If
                                    If eventArgs.ReturnValue.IsNumber OrElse _
                                        eventArgs.ReturnValue.IsString OrElse _
                                        eventArgs.ReturnValue.IsBoolean Then
                                        returnToken2 = eventArgs.ReturnValue
                                        returnToken2.TokenStartCharIndex = popToken.TokenStartCharIndex
                                    Else
                                        Throw New ExpressionEvaluatorException( _
                                            ExpressionEvaluatorExceptionType.InvalidUnknownFunctionReturnValue, _
                                            infixExpression, _
                                            popToken)
                                    End If
                                Else
                                    Throw New ExpressionEvaluatorException( _
                                        ExpressionEvaluatorExceptionType.UnknownFunction, _
                                        infixExpression, popToken)
                                End If
                            End If
                            evaluateStack.Push(returnToken2)
                        Else
                            'Something went wrong in the evaluation
                            Throw New ExpressionEvaluatorException( _
                                ExpressionEvaluatorExceptionType.InternalErrorMissingFunctionOnPostfixStack)
                        End If

                    Case TokenTypes.ParameterSeparator
                        'Return here since a function could be expecting to get
                        'parameters from the ParameterList
                        finalTokenType = TokenTypes.ParameterSeparator
                        Exit While
                    Case TokenTypes.FunctionOperator
                        'If evaluating during the execution of a function
                        'the infix expression may depend on operators in the postfix
                        'expression, therefore return the function operator
                        'to allow function parameters to be evaluated
                        postfixStack.Push(tok)
                        finalTokenType = TokenTypes.FunctionOperator
                        Exit While
                    Case Else
                        'Evaluate binary operators
                        Select Case tok.GetString()
                            Case "-"
                                ' The right operand is popped first because it was pushed last.
                                ' For "5-2" the stack holds 5 then 2, giving 5 - 2 = 3.
                                RHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                LHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                ' The operator token itself is reused to carry the result.
                                ' Evaluation therefore changes the postfix tokens, and a postfix
                                ' stack can be evaluated only once. Evaluate always parses anew.
                                tok.SetValue(LHToperand - RHToperand)
                                evaluateStack.Push(tok)

                            Case "+"
                                RHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                LHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                tok.SetValue(LHToperand + RHToperand)
                                evaluateStack.Push(tok)

                            Case "*"
                                RHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                LHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                tok.SetValue(LHToperand * RHToperand)
                                evaluateStack.Push(tok)

                            Case "/"
                                RHT = CType(evaluateStack.Pop(), Token)
                                RHToperand = RHT.GetNumber(Me._cultureInfo.NumberFormat)
                                LHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                ' Double division by zero yields Infinity or NaN rather than
                                ' throwing, so a zero divisor is checked explicitly and reported
                                ' at the divisor's position.
                                If RHToperand = 0 Then
                                    Throw New ExpressionEvaluatorException( _
                                        ExpressionEvaluatorExceptionType.DivideByZero, _
                                        infixExpression, _
                                        RHT)
                                End If
                                tok.SetValue(LHToperand / RHToperand)
                                evaluateStack.Push(tok)

                            Case "^"
                                RHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                LHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                tok.SetValue(LHToperand ^ RHToperand)
                                evaluateStack.Push(tok)

                            ' The sign operator takes a single operand.
                            Case "±"
                                RHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                tok.SetValue(-RHToperand)
                                evaluateStack.Push(tok)

                            Case "="
                                RHT = CType(evaluateStack.Pop(), Token)
                                LHT = CType(evaluateStack.Pop(), Token)
                                ' The left operand alone decides whether the comparison is by text
                                ' or by number. The right operand is converted to match.
                                If LHT.IsString() Then
                                    ' The comparison ignores case, so "abc" = "ABC" is true.
                                    If String.Compare(LHT.GetString(), RHT.GetString(), True, Me._cultureInfo) = 0 Then
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                Else
                                    ' With 10 significant digits, 0.1+0.2 (0.30000000000000004)
                                    ' and 0.3 share exponent -1 and differ by far less than 1e-10,
                                    ' so "=" is true.
                                    If CompareDoubles( _
                                            LHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            RHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            _significantDigitsInDoubleCompares) = CompareResult.Equal Then
                                        'Two numbers are being compared
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                End If

                                evaluateStack.Push(tok)

                            Case "<"
                                RHT = CType(evaluateStack.Pop(), Token)
                                LHT = CType(evaluateStack.Pop(), Token)
                                If LHT.IsString Then
                                    If String.Compare(LHT.GetString(), RHT.GetString(), True, Me._cultureInfo) < 0 Then
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                Else
                                    If CompareDoubles( _
                                            LHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            RHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            _significantDigitsInDoubleCompares) = CompareResult.LessThen Then
                                        'Two numbers are being compared
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                End If
                                evaluateStack.Push(tok)

                            Case ">"
                                RHT = CType(evaluateStack.Pop(), Token)
                                LHT = CType(evaluateStack.Pop(), Token)
                                If LHT.IsString Then
                                    If String.Compare(LHT.GetString(), RHT.GetString(), True, Me._cultureInfo) > 0 Then
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                Else
                                    If CompareDoubles( _
                                            LHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            RHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            _significantDigitsInDoubleCompares) = CompareResult.GreaterThan Then
                                        'Two numbers are being compared
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                End If
                                evaluateStack.Push(tok)

                            Case "<>"
                                RHT = CType(evaluateStack.Pop(), Token)
                                LHT = CType(evaluateStack.Pop(), Token)
                                If LHT.IsString Then
                                    If String.Compare(LHT.GetString(), RHT.GetString(), True, Me._cultureInfo) <> 0 Then
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                Else
                                    If CompareDoubles( _
                                            LHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            RHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            _significantDigitsInDoubleCompares) <> CompareResult.Equal Then
                                        'Two numbers are being compared
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                End If
                                evaluateStack.Push(tok)

                            Case "<="
                                RHT = CType(evaluateStack.Pop(), Token)
                                LHT = CType(evaluateStack.Pop(), Token)
                                If LHT.IsString Then
                                    If String.Compare(LHT.GetString(), RHT.GetString(), True, Me._cultureInfo) <= 0 Then
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                Else
                                    If CompareDoubles( _
                                            LHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            RHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            _significantDigitsInDoubleCompares) <= CompareResult.Equal Then
                                        'Two numbers are being compared
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                End If
                                evaluateStack.Push(tok)

                            Case ">="
                                RHT = CType(evaluateStack.Pop(), Token)
                                LHT = CType(evaluateStack.Pop(), Token)
                                If LHT.IsString Then
                                    If String.Compare(LHT.GetString(), RHT.GetString(), True, Me._cultureInfo) >= 0 Then
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                Else
                                    If CompareDoubles( _
                                            LHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            RHT.GetNumber(Me._cultureInfo.NumberFormat), _
                                            _significantDigitsInDoubleCompares) >= 0 Then
                                        'Two numbers are being compared
                                        tok.SetValue(True)
                                    Else
                                        tok.SetValue(False)
                                    End If
                                End If
                                evaluateStack.Push(tok)

                            ' Both operands are already evaluated, so AndAlso does not skip
                            ' evaluating the right side of the expression.
                            Case "and"
                                bRHToperand = evaluateStack.Pop.GetBoolean()
                                bLHToperand = evaluateStack.Pop.GetBoolean()
                                tok.SetValue(bLHToperand AndAlso bRHToperand)
                                evaluateStack.Push(tok)

                            Case "or"
                                bRHToperand = evaluateStack.Pop.GetBoolean()
                                bLHToperand = evaluateStack.Pop.GetBoolean()
                                tok.SetValue(bLHToperand OrElse bRHToperand)
                                evaluateStack.Push(tok)

                            Case "xor"
                                bRHToperand = evaluateStack.Pop.GetBoolean()
                                bLHToperand = evaluateStack.Pop.GetBoolean()
                                tok.SetValue(bLHToperand Xor bRHToperand)
                                evaluateStack.Push(tok)

                            Case "mod"
                                RHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                LHToperand = evaluateStack.Pop.GetNumber(Me._cultureInfo.NumberFormat)
                                ' A zero right operand gives NaN here, and no exception is raised.
                                tok.SetValue(LHToperand Mod RHToperand)
                                evaluateStack.Push(tok)

                            Case Else
                                'error
                                Throw New ExpressionEvaluatorException( _
                                    ExpressionEvaluatorExceptionType.InternalErrorInvalidOperator, _
                                    infixExpression, tok)

                        End Select
                End Select
            End While
        Catch expressionEvaluatorExc As ExpressionEvaluatorException
            ' Adds the expression text and rethrows the same exception.
            expressionEvaluatorExc.ExpressionString = infixExpression
            Throw
        Catch dbzExc As DivideByZeroException
            Dim expressionEvaluatorExc As New ExpressionEvaluatorException( _
                ExpressionEvaluatorExceptionType.DivideByZero, dbzExc)
            With expressionEvaluatorExc
                .ExpressionString = infixExpression
                ' tok is the last token popped, so the position points at the operator or function
                ' that failed.
                .OffendingExpressionCharIndex = tok.TokenStartCharIndex
            End With
            Throw expressionEvaluatorExc
        Catch exc As Exception
            Dim expressionEvaluatorExc As New _
                ExpressionEvaluatorException( _
                    ExpressionEvaluatorExceptionType.EvaluationException, exc)
            With expressionEvaluatorExc
                .ExpressionString = infixExpression
                .OffendingExpressionCharIndex = tok.TokenStartCharIndex
            End With
            Throw expressionEvaluatorExc
        End Try

        'Here when empty or when function is asking for parameters
        'from paramterlist
        returnToken = evaluateStack.Pop
        ' More than one value left means operands without an operator between them.
        If evaluateStack.IsEmpty = False Then
            Throw New ExpressionEvaluatorException( _
                ExpressionEvaluatorExceptionType.PostfixEvaluationStackIsNotEmpty, _
                infixExpression, _
                returnToken)
        End If
        Return finalTokenType
    End Function

    Private Function EvaluatePostfixExpression(ByVal infixExpression As String, ByVal postfixStack As TokenStack) As Token
        Dim postfixExpressionTokenType As TokenTypes
        Dim returnToken As Token = Nothing
        postfixExpressionTokenType = EvaluatePostfixSubExpression(returnToken, infixExpression, postfixStack)
        ' A separator or function token at top level would mean malformed postfix.
        If postfixExpressionTokenType <> TokenTypes.EndOfExpression Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.UnexpectedEndOfSubExpression)
        End If

        ' An unknown variable that nobody supplied and that forms the whole result, as in "x", is
        ' reported here.
        If returnToken.IsNA Then
            Throw New ExpressionEvaluatorException( _
                ExpressionEvaluatorExceptionType.UnknownVariable, _
                infixExpression, returnToken)
        End If

        If postfixStack.IsEmpty = False Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.UnexpectedEndOfPostfixStack)

        End If
        Return returnToken
    End Function

#End Region

#Region " ICloneable support "

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

#End Region

End Class
