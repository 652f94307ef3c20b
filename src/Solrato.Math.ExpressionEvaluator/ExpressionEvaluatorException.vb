Imports Solrato.ExceptionManagement

''' <summary>
''' This class implements exceptions associated to expression evaluation.
''' </summary>
Public Class ExpressionEvaluatorException
    Inherits SolratoException

    ''' <summary>
    ''' -1 means no offending character is known. GetExpressionWithOffendingCharMarked then puts
    ''' an empty brace pair in front of the whole expression.
    ''' </summary>
    Private _offendingExpressionCharIndex As Integer = -1

    ''' <summary>
    ''' Starts as "" rather than Nothing, so the Length test in
    ''' GetExpressionWithOffendingCharMarked also works for exceptions built without an
    ''' expression.
    ''' </summary>
    Private _expressionString As String = ""

    ''' <summary>Convert the type from string to Type.</summary>
    Public Shadows ReadOnly Property Type() As ExpressionEvaluatorExceptionType
        Get
            ' The base class keeps the type as a string. The parse ignores case and throws if
            ' that string is not a member name of ExpressionEvaluatorExceptionType, which is
            ' why FunctionException shadows this property with its own enum.
            Return [Enum].Parse(GetType(ExpressionEvaluatorExceptionType), MyBase.Type, True)
        End Get
    End Property

    ''' <summary>Gets or sets the character index within the expression string that specifies the offending expression character.</summary>
    Public Property OffendingExpressionCharIndex() As Integer
        Get
            Return _offendingExpressionCharIndex
        End Get
        Set(ByVal Value As Integer)
            _offendingExpressionCharIndex = Value
        End Set
    End Property

    ''' <summary>Gets or sets the string containing the expression.</summary>
    Public Property ExpressionString() As String
        Get
            Return _expressionString
        End Get
        Set(ByVal Value As String)
            _expressionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates an exception of the type specified without specifying an offending character within the expression.
    ''' </summary>
    ''' <param name="type">The type of expression exception.</param>
    Public Sub New(ByVal type As ExpressionEvaluatorExceptionType)
        MyBase.new(type.ToString())
    End Sub

    ''' <summary>
    ''' Creates an exception of the type specified without specifying an offending character within the expression, wrapping the given exception.
    ''' </summary>
    ''' <param name="type">The type of expression exception.</param>
    ''' <param name="exception">The lower-level exception.</param>
    Public Sub New(ByVal type As ExpressionEvaluatorExceptionType, ByVal exception As Exception)
        MyBase.new(type.ToString, exception)
    End Sub

    ''' <summary>
    ''' Creates an exception of the type specified and an offending character index from the specified String parser.
    ''' </summary>
    ''' <param name="type">The type of expression exception.</param>
    ''' <param name="expressionParser">The parser in charge of the expression string.</param>
    Public Sub New(ByVal type As ExpressionEvaluatorExceptionType, ByVal expressionParser As StringParser)
        MyBase.New(type.ToString())
        ' Takes the parser position at construction time, so create the exception before the
        ' parser moves past the bad character.
        _offendingExpressionCharIndex = expressionParser.CurrentCharIndex
        _expressionString = expressionParser.StringToBeParsed
    End Sub

    Protected Sub New(ByVal type As String, ByVal expressionString As String, ByVal charIndex As Integer)
        MyBase.New(type)
        _expressionString = expressionString
        _offendingExpressionCharIndex = charIndex
    End Sub

    Protected Sub New(ByVal type As String, ByVal expressionString As String, ByVal charIndex As Integer, ByVal argument As String)
        ' The single argument reaches the base class as a one-element array.
        MyBase.New(type, New String(0) {argument})
        _expressionString = expressionString
        _offendingExpressionCharIndex = charIndex
    End Sub

    ''' <summary>
    ''' Creates an exception from the type, infix expression, and offending token specified.
    ''' </summary>
    ''' <param name="type">The exception type.</param>
    ''' <param name="infixExpression">The infix expression.</param>
    ''' <param name="offendingToken">The token.</param>
    Public Sub New(ByVal type As ExpressionEvaluatorExceptionType, ByVal infixExpression As String, ByVal offendingToken As Token)
        ' The index is the token's start, so only the first character of a multi-character
        ' token gets marked.
        MyBase.New(type.ToString(), New String(0) {offendingToken.SafeGetString})
        _expressionString = infixExpression
        _offendingExpressionCharIndex = offendingToken.TokenStartCharIndex
    End Sub

    ''' <summary>Gets the expression with offending expression character index marked.</summary>
    Public Function GetExpressionWithOffendingCharMarked() As String
        Dim newExpressionString As String
        Dim outputString As System.Text.StringBuilder
        Dim offendingToken As String
        Dim rightString As String

        ' An exception without an expression string yields "" whatever the index holds.
        If _expressionString.Length = 0 Then Return ""
        If _offendingExpressionCharIndex < 0 Then
            rightString = ""
            offendingToken = ""
            newExpressionString = _expressionString
        Else
            If _offendingExpressionCharIndex = 0 Then
                rightString = ""
            Else
                ' This is the text before the mark. For "1+*2" with index 2 this gives "1+",
                ' then "{*}", then "2", so the result is "1+{*}2".
                rightString = _expressionString.Substring(0, _offendingExpressionCharIndex)
            End If
            ' Exactly one character is marked. An index at or beyond the expression length
            ' makes Substring throw.
            offendingToken = _expressionString.Substring(_offendingExpressionCharIndex, 1)
            ' When the mark is on the last character, no text follows it.
            If _offendingExpressionCharIndex >= _expressionString.Length - 1 Then
                newExpressionString = ""
            Else
                newExpressionString = _expressionString.Substring(_offendingExpressionCharIndex + 1)
            End If
        End If
        ' The capacity covers the expression plus the two braces.
        outputString = New System.Text.StringBuilder(rightString, _expressionString.Length + 3)
        outputString.Append("{"c)
        outputString.Append(offendingToken)
        outputString.Append("}"c)
        outputString.Append(newExpressionString)
        Return outputString.ToString()
    End Function

End Class
