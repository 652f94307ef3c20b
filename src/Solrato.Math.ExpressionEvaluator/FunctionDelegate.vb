''' <summary>
''' Stores function, either external or internal, that can be called from expression evaluator
''' script.
''' </summary>
''' <remarks>
''' The actual function pointer may be to a localized external function, e.g.:
''' <code>
''' Private Shared Function IsError(ByVal caller As Solrato.Math.ExpressionEvaluator.ExpressionEvaluator, ByVal parameterArray As Solrato.Math.ExpressionEvaluator.TokenArray) As Solrato.Math.ExpressionEvaluator.Token
''' End Function
''' </code>
''' The function can be stored in the Functions module as follows:
''' <code>
''' FunctionStore.AddFunction(New FunctionDelegate("IsError", AddressOf IsError, 1))
''' </code>
''' </remarks>
Public Class FunctionDelegate
    Inherits FunctionBase

    ''' <summary>
    ''' Records which of the three delegate fields the constructor filled. Evaluate calls only
    ''' that delegate, and the other two stay Nothing.
    ''' </summary>
    Private Enum FunctionDelegateType
        OneDoubleParameterDoubleReturn
        OneDoubleParameterIntegerReturn
        ExpressionEvaluator
    End Enum

    ''' <summary>Define a signature for an expression evaluator function delegate, that can be normal
    ''' function, anonymous function or lambda expression.</summary>
    Delegate Function ExpressionEvaluatorFunction(ByVal caller As solrato.math.expressionevaluator.expressionevaluator, _
                                                  ByVal parameterArray As solrato.math.expressionevaluator.tokenarray) _
                                                  As solrato.math.expressionevaluator.token


    ''' <summary>Define a signature for a simplified function delegate that takes one double parameter
    ''' and returns a double, that can be normal function, anonymous function or lambda expression.
    ''' </summary>
    Delegate Function OneDoubleParameterDoubleReturnFunction(ByVal parameter As Double) As Double

    ''' <summary>Define a signature for a simplified function delegate that takes one double parameter
    ''' and returns an integer, that can be normal function, anonymous function or lambda expression.
    ''' </summary>
    Delegate Function OneDoubleParameterIntegerReturnFunction(ByVal parameter As Double) As Integer

    ''' <summary>
    ''' Every constructor sets exactly one delegate field together with the matching type value.
    ''' </summary>
    Dim _functionDelegateType As FunctionDelegateType
    Dim _expressionEvaluatorFunction As ExpressionEvaluatorFunction
    Dim _oneDoubleParameterDoubleReturnFunction As OneDoubleParameterDoubleReturnFunction
    Dim _oneDoubleParameterItegerReturnFunction As OneDoubleParameterIntegerReturnFunction

    ''' <summary>Initialize a function with delegate to external function that takes TokenArray as
    ''' parameters and returns a Token.</summary>
    Public Sub New(ByVal name As String, _
                   ByVal expressionEvaluatorFunction As ExpressionEvaluatorFunction, _
                   ByVal numberOfParameter As Integer, _
                   Optional ByVal variableNumberOfParameters As Boolean = False)
        ' This form never marks the function as an error handler. Use the five-argument
        ' constructor for that.
        MyBase.New(name, numberOfParameter, variableNumberOfParameters)
        _expressionEvaluatorFunction = expressionEvaluatorFunction
        _functionDelegateType = FunctionDelegateType.ExpressionEvaluator
    End Sub

    ''' <summary>Initialize a function with delegate to external function that takes TokenArray as
    ''' parameters and returns a Token.</summary>
    Public Sub New(ByVal name As String, _
                   ByVal expressionEvaluatorFunction As ExpressionEvaluatorFunction, _
                   ByVal numberOfParameter As Integer, _
                   ByVal variableNumberOfParameters As Boolean, _
                   ByVal isErrorHandler As Boolean)
        MyBase.new(name, numberOfParameter, variableNumberOfParameters, isErrorHandler)
        _expressionEvaluatorFunction = expressionEvaluatorFunction
        _functionDelegateType = FunctionDelegateType.ExpressionEvaluator
    End Sub

    ''' <summary>Initialize a simplified function with delegate to a external function that takes one
    ''' double parameter and returns a double value.</summary>
    Public Sub New(ByVal name As String, _
                   ByVal oneDoubleParameterDoubleReturn As OneDoubleParameterDoubleReturnFunction)
        ' Simplified delegates always take exactly one parameter, never a variable number, and
        ' are never error handlers.
        MyBase.new(name, 1, False)
        _oneDoubleParameterDoubleReturnFunction = oneDoubleParameterDoubleReturn
        _functionDelegateType = FunctionDelegateType.OneDoubleParameterDoubleReturn
    End Sub

    ''' <summary>Initialize a simplified function with delegate to a external function that takes one
    ''' double parameter and returns an integer value.</summary>
    Public Sub New(ByVal name As String, _
                   ByVal oneDoubleParameterIntegerReturn As OneDoubleParameterIntegerReturnFunction)
        MyBase.new(name, 1, False)
        _oneDoubleParameterItegerReturnFunction = oneDoubleParameterIntegerReturn
        _functionDelegateType = FunctionDelegateType.OneDoubleParameterIntegerReturn
    End Sub

    ''' <summary>Evaluates the function.</summary>
    ''' <param name="parameterArray">The array storing all parameter tokens.</param>
    Public Overrides Function Evaluate(ByVal caller As ExpressionEvaluator, _
                                       ByVal parameterArray As TokenArray) As Token
        ' Dispatches on the type recorded at construction. Adding a new delegate kind needs a
        ' new enum member, a constructor and a branch here.
        Select Case _functionDelegateType
            Case FunctionDelegateType.ExpressionEvaluator
                Return _expressionEvaluatorFunction(caller, parameterArray)
            Case FunctionDelegateType.OneDoubleParameterDoubleReturn
                ' Only the first parameter is read, converted with the caller's number format.
                ' The Double result is wrapped in a new Token.
                Return New Token(_oneDoubleParameterDoubleReturnFunction(parameterArray(0).GetNumber(caller.NumberFormat)))
            Case FunctionDelegateType.OneDoubleParameterIntegerReturn
                ' Same as above, but the delegate returns an Integer, which is wrapped in the
                ' Token.
                Return New Token(_oneDoubleParameterItegerReturnFunction(parameterArray(0).GetNumber(caller.NumberFormat)))
            Case Else
                ' Reached only if the type field holds a value that none of the branches
                ' handle.
                Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.InternalErrorInvalidFunctionType)
        End Select
    End Function

End Class
