Option Explicit On
Option Strict On

Imports System.Text
Imports System.Globalization

'''<summary>
''' A token representing part of an expression string parsed into tokens.
'''</summary>
Public Class Token
    Implements ICloneable

    'Note: some of the methods of this class assume the MyTokenType is correct, so check it before changing it,
    'And reset it if you change other fields.

    'Variables
    Protected MyTokenStartCharIndex As Integer = 0  'The index of the first character of the token in the original expression string (useful for error handling).
    ''' <summary>
    ''' There is no initializer, so a Token made with New() starts as TokenTypes.None. IsError
    ''' reports such a token as an error, and GetString returns "#UnknownVaraible" for it.
    ''' </summary>
    Protected MyTokenType As TokenTypes             'The kind of token.
    Protected MyDataType As TokenDataTypes = TokenDataTypes.None 'The kind of data value.
    Protected MyData As String = ""                 'The token's name, string operand value, name of operator or function. Unknown operands (variable names) have unknown data type, but their MyData may contain their name, or user app may want to leave it empty.
    Protected MyNumericData As Double               'The token's numerical value for numeric types.
    Protected MyBooleanData As Boolean              'The token's boolean value for boolean types.
    Protected MyObjectData As Object                'The token's Object value for objects.
    ''' <summary>
    ''' -1 means the priority has not been looked up yet; see Priority.
    ''' </summary>
    Protected MyPriority As Integer = -1           'Operator priority (call Priority property so that it gets initialized).

    ''' <summary>
    ''' -1 means the count has not been set.
    ''' </summary>
    Protected MyNumberOfFunctionParameters As Integer = -1         'The number of parameters in the parameter list (allow only when used on the postfix stack).
    Protected MyVariableNumberOfFunctionParameters As Boolean = False 'True if user may use any number of parameters with this function.
    Protected MyIsErrorHandlingFunction As Boolean = False            'True if this function token represents an error handling function.

    ''' <summary>
    ''' IsNA and the Get methods test DataType None, not this flag. SetNA sets both, but
    ''' SetTokenType gives DataType None with MyUnknown False, so such an operand is NA without
    ''' being Unknown.
    ''' </summary>
    Protected MyUnknown As Boolean = False 'True indicates that the operand value is not known, but might be known at evaluation time or for different data values. 
    '                                        MyData contains the variable name if available (it is up to user to put it in).
    '                                        #NA is used if name is not available. #NA errors are returned during evaluation.
    '                                        Operators and functions cannot be unknown.


    '<summary>
    ' Token's Start Character First Index. 
    ' Index of the first character of the token in the original expression string.
    ' This is useful for error handling.
    '</summary> 
    Public Property TokenStartCharIndex() As Integer
        Get
            Return MyTokenStartCharIndex
        End Get
        Set(ByVal Value As Integer)
            MyTokenStartCharIndex = Value
        End Set
    End Property

    '<summary>
    ' Token's Type, such as an operator symbol or a complex function, such as 
    ' "add;subtract; increment; add_months; call_custom_function; evaluate_another_expression;" etc...
    '</summary>
    Public Property TokenType() As TokenTypes
        Get
            Return MyTokenType
        End Get
        Set(ByVal Value As TokenTypes)
            MyTokenType = Value
            ' The cached priority belongs to the old type, so it is cleared and looked up
            ' again on the next Priority read.
            MyPriority = -1
        End Set
    End Property

    '<summary>
    ' Data type (for operands).
    '</summary>
    Public ReadOnly Property DataType() As TokenDataTypes
        Get
            Return MyDataType
        End Get
    End Property

    '<summary>
    ' The priority level (for operators). The operator priority level, from 0 to 20, or -1 if it is an operand.
    ' See the Expressions Guide document for a full list of operators and their priority levels.
    ' By constraining the allowable priority range between 0 and 20, there is plenty of room for users to add new operators and still maintain a 
    ' precedence order.  The absolute value of the priority level is not important, just the relative priority is important.  
    ' (The values are left spaced by 10's to help with this and make it easier to see where to add new operators).
    ' Priority is undefined for functions with parameters, so functions should either use [] or start nested execution with
    ' NormalLevel=0 priority to ensure that any expression within their parameter list is evaluated before the function is evaluated.
    '</summary>
    Public ReadOnly Property Priority() As Integer
        Get
            'If it's an operand, then return -1.
            If MyTokenType = TokenTypes.Operand Then
                Return -1
            End If

            'Return known value if it has already been initialized
            If MyPriority <> -1 Then
                Return MyPriority
            End If

            'Get and save the operator priority from the operator table.
            MyPriority = OperatorTable.GetOperatorPriority(MyData)
            Return MyPriority
        End Get
    End Property

    '<summary>
    ' The number of parameters in the the function token parameter list preceding the function operator.
    ' Value = -1 for all other tokens. 
    '</summary>
    Public Property NumberOfFunctionParameters() As Integer
        Get
            ' The stored count is exposed only for function operators. Every other token type
            ' reads -1, even if a count was set.
            If MyTokenType = TokenTypes.FunctionOperator Then
                Return MyNumberOfFunctionParameters
            End If

            Return -1
        End Get
        Set(ByVal Value As Integer)
            MyNumberOfFunctionParameters = Value
        End Set
    End Property

    '<summary>
    ' True if this function may have any number of parameters.
    '</summary>
    Public Property VariableNumberOfFunctionParameters() As Boolean
        Get
            Return MyVariableNumberOfFunctionParameters
        End Get
        Set(ByVal Value As Boolean)
            MyVariableNumberOfFunctionParameters = Value
        End Set
    End Property

    '<summary>
    ' True if error handling function.
    ' Error handling functions have the following properties.
    ' <ul> 
    ' <li>They can handle #NA, undefined function names, and exception values as input and return default results without gennerating exceptions.</li> 
    ' <li>They do not have [] as a nested execution boundary, so their parameters are evaluated before they are executed.
    ' However, they may be used within functions with [] boundaries to provide default values.</li>
    ' </ul>  
    ' Only one error handling function is provided with the expression evaluator, but user app may define more.
    ' The function is "IfError(test_value, error_value, normal_value)".
    ' Normally error_value and normal_value are the same, and test_value must also have the same type. It returns
    ' the test_value if it is not an error or NA value or an undefined function, otherwise the error_value is
    ' returned.
    ' However, error_value and normal_value may be any type (e.g. object) when test_value is #NA or a function name. 
    ' Then error_value is returned if test_value is an undefined function name or #NA. 
    ' And normal_value is returned if test_value is defined.
    '</summary>
    Public Property IsErrorHandlingFunction() As Boolean
        Get
            Return MyIsErrorHandlingFunction
        End Get
        Set(ByVal Value As Boolean)
            MyIsErrorHandlingFunction = Value
        End Set
    End Property

    '<summary>
    ' Return True if operand value is not known. In this case, the MyData contains the operand name or is empty.
    '</summary>
    Public Property Unknown() As Boolean
        Get
            Return MyUnknown
        End Get
        Set(ByVal Value As Boolean)
            MyUnknown = Value
        End Set
    End Property

    '<summary>
    ' Token Constructor
    '</summary>
    Sub New()
    End Sub

    '<summary>
    ' Token Constructor
    '</summary>
    Sub New(ByVal data As String)
        MyBase.New()
        SetValue(data)
    End Sub

    '<summary>
    ' Token Constructor.
    '</summary>
    Sub New(ByVal value As Double)
        MyBase.New()
        SetValue(value)
    End Sub

    '<summary>
    ' Token Constructor.
    '</summary>
    Sub New(ByVal value As Boolean)
        MyBase.New()
        SetValue(value)
    End Sub

    '<summary>
    ' Token Constructor
    '</summary>
    Sub New(ByVal value As Object)
        ' The overload is chosen by the argument's compile-time type. A String, Double or
        ' Boolean held in an Object variable therefore lands here and becomes ObjectData, not
        ' string, numeric or boolean data.
        MyBase.New()
        SetValue(value)
    End Sub

    '<summary>
    ' Token Constructor
    '</summary>
    Sub New(ByVal type As TokenTypes, ByVal data As String)
        MyBase.New()
        SetTokenType(type, data)
    End Sub

    '<summary>
    ' Token Constructor. MyObjectData is set to associateWithToken.
    '</summary>
    Sub New(ByVal type As TokenTypes, ByVal data As String, ByVal associateWithToken As Token)
        MyBase.New()
        SetTokenType(type, data)
        ' The associated token lives in MyObjectData, so a later SetValue(Object) or
        ' SetValue(Exception) replaces it.
        MyObjectData = associateWithToken
    End Sub

    '<summary>
    'Token Constructor
    '</summary>
    Sub New(ByVal ex As Exception)
        MyBase.New()
        SetValue(ex)
    End Sub

    '<summary>
    ' Create a "#NA" token or a named variable that is unknown.
    '</summary>
    Public Shared Function CreateNA(Optional ByVal variableName As String = "#NA") As Token
        Dim NewToken As New Token
        NewToken.SetNA(variableName)
        Return NewToken
    End Function

    '<summary>
    ' Return a copy of this token.
    '</summary>
    Public Function Clone() As Token
        Dim NewToken As New Token
        With NewToken
            .MyTokenStartCharIndex = MyTokenStartCharIndex
            .MyTokenType = MyTokenType
            .MyDataType = MyDataType
            .MyData = MyData
            .MyNumericData = MyNumericData
            .MyBooleanData = MyBooleanData
            ' Only the reference is copied, so the clone shares the same object, exception or
            ' associated token with the original.
            .MyObjectData = MyObjectData
            .MyPriority = MyPriority
            .MyUnknown = MyUnknown
            .MyNumberOfFunctionParameters = MyNumberOfFunctionParameters
            .MyVariableNumberOfFunctionParameters = MyVariableNumberOfFunctionParameters
            .MyIsErrorHandlingFunction = MyIsErrorHandlingFunction
        End With
        Return NewToken
    End Function

    '<summary>
    ' Set the token type. Type is operator or function if data is an operator or function name, else data is empty. 
    ' Resets datatype, data value, and token type fields. Does not affect function parameter fields.
    '</summary>
    Public Sub SetTokenType(ByVal type As TokenTypes, ByVal data As String)
        ' Numeric, boolean and object data are left untouched; only DataType None hides them.
        MyTokenType = type
        MyDataType = TokenDataTypes.None
        MyData = data
        MyPriority = -1
        MyUnknown = False
    End Sub

    '<summary>
    ' Set a new string operand value.
    '</summary>
    Public Sub SetValue(ByVal value As String)
        MyData = value
        MyDataType = TokenDataTypes.StringData
        MyTokenType = TokenTypes.Operand
        MyUnknown = False
    End Sub

    '<summary>
    ' Set a new double numeric operand value.
    '</summary>
    Public Sub SetValue(ByVal value As Double)
        MyNumericData = value
        MyDataType = TokenDataTypes.NumericData
        MyTokenType = TokenTypes.Operand
        MyUnknown = False
    End Sub

    '<summary>
    ' Set a new boolean operand value.
    '</summary>
    Public Sub SetValue(ByVal value As Boolean)
        MyBooleanData = value
        MyDataType = TokenDataTypes.BooleanData
        MyTokenType = TokenTypes.Operand
        MyUnknown = False
    End Sub

    '<summary>
    ' Set a new object operand value.
    '</summary>
    Public Sub SetValue(ByVal value As Object)
        MyObjectData = value
        MyDataType = TokenDataTypes.ObjectData
        MyTokenType = TokenTypes.Operand
        MyUnknown = False
    End Sub

    '<summary>
    ' Set a new error operand value.
    '</summary>
    Public Sub SetValue(ByVal value As Exception)
        MyObjectData = value
        MyDataType = TokenDataTypes.ErrorData
        MyTokenType = TokenTypes.Operand
        ' value must not be Nothing. The exception text is also kept in MyData so that
        ' GetString can return it.
        MyData = value.ToString
        MyUnknown = False
    End Sub

    '<summary>
    ' Set a name to be substituted for a #NA value in the original expression.
    '</summary>
    Public Sub SetNA(Optional ByVal variableName As String = "#NA")
        MyTokenType = TokenTypes.Operand
        MyDataType = TokenDataTypes.None
        ' The other value fields are kept. DataType None is what IsNA and IsError detect.
        MyData = variableName
        MyUnknown = True
    End Sub

    '<summary>
    ' Return True if this is an operator token and the data is the given operator character.
    '</summary>
    Public Function IsOperator(ByVal [operator] As Char) As Boolean
        ' Only one-character operator names can match, so longer names always give False. The
        ' length test also guards the (0) index against an empty name.
        If MyData.Length = 1 AndAlso [operator] = MyData.ToCharArray()(0) Then
            If (MyTokenType = TokenTypes.UnaryOperator OrElse MyTokenType = TokenTypes.BinaryOperator OrElse MyTokenType = TokenTypes.DualOperator OrElse MyTokenType = TokenTypes.FunctionOperator) Then
                Return True
            End If
        End If
        Return False
    End Function

    '<summary>
    ' Return True if token is a string value.
    '</summary>
    Public Function IsString() As Boolean
        If MyTokenType = TokenTypes.Operand AndAlso MyDataType = TokenDataTypes.StringData Then
            Return True
        End If
        Return False
    End Function

    '<summary>
    '  Return True if token is a numeric value.
    '</summary>
    Public Function IsNumber() As Boolean
        If MyTokenType = TokenTypes.Operand AndAlso MyDataType = TokenDataTypes.NumericData Then
            Return True
        End If
        Return False
    End Function

    '<summary>
    ' Return True if token is a numeric value or else can be converted to a numerical value using the given number format. 
    ' String numeric values with different number formatting can cause unpredictable results.
    '</summary>
    Public Function IsNumberOrCanBeConvertedToNumber(ByVal numberFormat As NumberFormatInfo) As Boolean
        If MyTokenType <> TokenTypes.Operand Then
            Return False
        End If

        If MyDataType = TokenDataTypes.NumericData Then
            Return True
        End If

        If MyDataType = TokenDataTypes.StringData Then
            Dim numberValue As Double = 0
            ' NumberStyles.Float accepts surrounding white space, a leading sign, a decimal
            ' point and an exponent, but no group separators. With the invariant format
            ' "-1.5e3" parses to -1500, while "1,000" fails.
            If Double.TryParse(MyData, NumberStyles.Float, numberFormat, numberValue) Then
                Return True
            End If
        End If

        Return False
    End Function

    '<summary>
    ' Return True if token is a boolean value.
    '</summary>
    Public Function IsBoolean() As Boolean
        If MyTokenType = TokenTypes.Operand AndAlso MyDataType = TokenDataTypes.BooleanData Then
            Return True
        End If
        Return False
    End Function

    '<summary>
    ' Return True if token is an object value.
    '</summary>
    Public Function IsObject() As Boolean
        If MyTokenType = TokenTypes.Operand AndAlso MyDataType = TokenDataTypes.ObjectData Then
            Return True
        End If
        Return False
    End Function

    '<summary>
    ' Return True if token represents an unknown value or is undefined.
    '</summary>
    Public Function IsError() As Boolean
        ' Every non-operand counts as an error, including operators and parentheses. So do
        ' unknown values and numbers that are NaN or infinite.
        If MyTokenType <> TokenTypes.Operand OrElse MyDataType = TokenDataTypes.ErrorData OrElse MyDataType = TokenDataTypes.None Then
            Return True
        End If
        If MyDataType = TokenDataTypes.NumericData Then
            If Double.IsInfinity(MyNumericData) OrElse Double.IsNaN(MyNumericData) OrElse Double.IsNegativeInfinity(MyNumericData) OrElse Double.IsPositiveInfinity(MyNumericData) Then
                Return True
            End If
        End If
        Return False
    End Function

    '<summary>
    ' Return True if token represents an unknown value.
    '</summary>
    Public Function IsNA() As Boolean
        If MyTokenType = TokenTypes.Operand AndAlso MyDataType = TokenDataTypes.None Then
            Return True
        End If
        Return False
    End Function

    '<summary>
    ' Return True if operator type token is a right associative operator. For example a**b**c = a**(b**c).
    '</summary>
    Public Function IsRightAssociatedOperator() As Boolean
        Return OperatorTable.IsOperatorRightAssociative(MyData)
    End Function

    '<summary>
    ' Return True if function parameter list has been evaluated and returned a valid parameter count.
    '</summary>
    Public Function AreFunctionParametersValid() As Boolean
        ' -1 is the initial value, so this stays False until a count of zero or more is set on
        ' a function operator.
        If NumberOfFunctionParameters < 0 Then
            Return False
        End If
        Return True
    End Function

    '<summary>
    ' Return value as string.
    ' Throws an exception if value is an object, which cannot be converted to a string.
    '</summary>
    Public Function GetString(Optional ByVal numberFormat As NumberFormatInfo = Nothing) As String
        If MyTokenType = TokenTypes.Operand Then
            Select Case MyDataType
                Case TokenDataTypes.NumericData
                    If numberFormat Is Nothing Then
                        numberFormat = NumberFormatInfo.InvariantInfo
                    End If
                    ' The invariant default prints 1.5 as "1.5" whatever the current culture.
                    ' A format whose decimal separator is a comma gives "1,5" instead.
                    Return MyNumericData.ToString(numberFormat)
                Case TokenDataTypes.BooleanData
                    If MyBooleanData Then
                        ' The text is fixed English and does not follow the culture.
                        Return "True"
                    End If
                    Return "False"
                Case TokenDataTypes.StringData
                    Return MyData
                Case TokenDataTypes.ObjectData
                    'Cannot convert object to string.
                    Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TypeMismatch, "", Me)
                ' This branch handles DataType None and ErrorData. It returns the variable
                ' name or exception text held in MyData, or else the enum name, e.g. "None".
                Case Else 'Unknown value.
                    If MyData.Length > 0 Then
                        Return MyData
                    End If
                    Return MyDataType.ToString
            End Select
        End If
        If MyTokenType = TokenTypes.None OrElse MyData.Length = 0 Then
            Return "#UnknownVaraible"
        End If
        Return MyData
    End Function

    '<summary>
    ' Return value as string, if possible, otherwise returns data type.
    ' Does not throw exceptions.
    '</summary>
    Friend Function SafeGetString() As String
        ' ObjectData is the only case in which GetString throws its own exception, so a fixed
        ' text is returned for it here instead.
        If MyDataType = TokenDataTypes.ObjectData Then
            Return "#Object"
        End If
        Return GetString(Nothing)
    End Function

    '<summary>
    ' Return value as double numeric if possible, else throw exception.
    ' _numberFormat is used to convert from string to numeric value.
    '</summary>
    Public Function GetNumber(Optional ByVal _numberFormat As NumberFormatInfo = Nothing) As Double
        If MyTokenType = TokenTypes.Operand Then
            If MyDataType = TokenDataTypes.NumericData Then
                If Double.IsInfinity(MyNumericData) Then
                    Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.Infinity, "", Me)
                End If
                ' NaN and infinity get their own exception types here, ahead of the general
                ' OperandError check below.
                If Double.IsNaN(MyNumericData) Then
                    Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.NaN, "", Me)
                End If
                Return MyNumericData
            End If
            If MyDataType = TokenDataTypes.StringData Then
                ' Strings are parsed only when a format is passed. With Nothing, a numeric
                ' string such as "2" ends in TypeMismatch, while
                ' IsNumberOrCanBeConvertedToNumber(Nothing) can return True for it because
                ' TryParse then uses the current culture.
                If _numberFormat IsNot Nothing Then
                    Dim number As Double
                    If Double.TryParse(MyData, NumberStyles.Float, _numberFormat, number) Then
                        Return number
                    End If
                End If
            End If
        End If
        ' NA must be tested before IsError, because IsError is also True for DataType None.
        ' Swapping the two checks would report OperandError instead of UnknownVariable for
        ' unknown variables.
        If IsNA() Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.UnknownVariable, "", Me)
        End If
        If IsError() Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.OperandError, "", Me)
        End If
        Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TypeMismatch, "", Me)
    End Function

    '<summary>
    ' Return value as boolean if possible, else throw exception.
    '</summary>
    Public Function GetBoolean() As Boolean
        ' There is no conversion from strings or numbers, so the text "True" or the number 1
        ' ends in TypeMismatch.
        If MyTokenType = TokenTypes.Operand AndAlso MyDataType = TokenDataTypes.BooleanData Then
            Return MyBooleanData
        End If
        If IsNA() Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.UnknownVariable, "", Me)
        End If
        If IsError() Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.OperandError, "", Me)
        End If
        Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TypeMismatch, "", Me)
    End Function

    '<summary>
    ' Return the object else throw exception if cannot.
    '</summary>
    Public Function GetObject() As Object
        If MyTokenType = TokenTypes.Operand AndAlso MyDataType = TokenDataTypes.ObjectData Then
            Return MyObjectData
        End If
        If IsNA() Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.UnknownVariable, "", Me)
        End If
        If IsError() Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.OperandError, "", Me)
        End If
        Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TypeMismatch, "", Me)
    End Function

    '<summary>
    ' Return exception data else throw exception if cannot.
    '</summary>
    Public Function GetExceptionData() As Exception
        If MyTokenType = TokenTypes.Operand AndAlso MyDataType = TokenDataTypes.ErrorData Then
            Return CType(MyObjectData, Exception)
        End If
        ' There is no IsError test here, so an operator or a NaN number also ends in
        ' TypeMismatch.
        If IsNA() Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.UnknownVariable, "", Me)
        End If
        Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TypeMismatch, "", Me)
    End Function

    '<summary>
    ' If a token is associated with this one, then return that token, else return Nothing.
    '</summary>
    Public Function GetAssociatedToken() As Token
        If MyObjectData Is Nothing Then
            Return Nothing
        End If
        ' This is valid only while MyObjectData is Nothing or a Token. For an object or error
        ' operand, CType throws InvalidCastException.
        Return CType(MyObjectData, Token)
    End Function

    '<summary>
    ' Return a concatenated string containing token type, data type, and data content values for logging.
    '</summary>
    Public Overloads Function ToString() As String
        ' Overloads hides Object.ToString instead of overriding it. This text appears only
        ' when the call is made through a Token-typed reference; String.Format or a call
        ' through an Object reference gives the type name.
        Dim SB As New StringBuilder(256)
        Dim TypeString As String = MyTokenType.ToString
        Dim PeriodIndex As Integer = TypeString.IndexOf("."c)
        ' Enum.ToString returns only the member name, such as "Operand". IndexOf then gives -1
        ' and Substring(0) keeps the whole name, so the strip changes nothing unless the name
        ' contains a period.
        TypeString = TypeString.Substring(PeriodIndex + 1) 'Remove the class name.
        SB.Append(TypeString)
        SB.Append(" "c)
        If MyTokenType = TokenTypes.Operand Then
            TypeString = MyDataType.ToString
            PeriodIndex = TypeString.IndexOf("."c)
            TypeString = TypeString.Substring(PeriodIndex + 1) 'Remove the class name.
            SB.Append(TypeString)
            SB.Append(" "c)
            Select Case MyDataType
                Case TokenDataTypes.BooleanData
                    SB.Append(MyBooleanData.ToString)
                Case TokenDataTypes.ErrorData
                    SB.Append("#Error=")
                    SB.Append(CType(MyObjectData, Exception).ToString)
                Case TokenDataTypes.None
                    SB.Append("#NA")
                Case TokenDataTypes.NumericData
                    SB.Append(MyNumericData.ToString)
                Case TokenDataTypes.StringData
                    SB.Append(MyData)
                Case TokenDataTypes.ObjectData
                    SB.Append(MyObjectData.ToString)
                Case Else
                    SB.Append("Unknown data")
            End Select
        Else
            SB.Append(MyData)
            SB.Append(" "c)
            SB.Append("Priority=")
            SB.Append(Priority.ToString)
            ' Parameter details are added only for function operators with a count of zero or
            ' more.
            If AreFunctionParametersValid() Then
                SB.Append(" ParameterCount=")
                SB.Append(MyNumberOfFunctionParameters.ToString)
                SB.Append(" VariableNumberOfParameters=")
                SB.Append(MyVariableNumberOfFunctionParameters.ToString)
            End If
            If MyIsErrorHandlingFunction Then
                SB.Append(" IsErrorHandlingFunction=True")
            End If
        End If
        If MyUnknown Then
            SB.Append(" Unknown")
        End If
        Return SB.ToString
    End Function

    ''' <summary>
    ''' The interface form returns Object, while the public Clone returns Token so callers need
    ''' no cast.
    ''' </summary>
    Private Function System_ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Class

'''<summary>
''' This is within tokens. A map of name-token pairs, grouped together into a hashtable. 
''' The name is just a string typically, and the value is a token. So (name, token) pairs are like: "Parameter", new Token(date as double).
''' Variables may be unknown, in which case they must be given MyUnknown=True in their token, and the name but no value.
''' Variable names may be checked when added, or created as needed when a variable name that is not in the TokenMap is parsed and found at evaluation time.
''' New variables may be added to the token map at evaluation time as needed.
''' Variables might be used to set up default exception values.
'''</summary>
Public Class TokenMap
    Implements ICloneable, System.Collections.IEnumerable


    ''' <summary>
    ''' Keys are always lowercased before use. Code that reaches this table directly must do the
    ''' same, or its lookups will miss.
    ''' </summary>
    Protected MyHashtable As New System.Collections.Hashtable
    Protected MyVariableNameCheck As StringParser
    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    '<summary>
    ' Getting: return the variable name checker.
    ' Setting: set variable name checker to a clone of a new name checker.
    '</summary> 
    Public Property VariableNameCheckStringParser() As StringParser
        Get
            Return MyVariableNameCheck
        End Get
        Set(ByVal Value As StringParser)
            ' The result of Clone is kept, not the caller's parser, and the checks overwrite
            ' StringToBeParsed on the kept instance. Unlike the constructor, this setter does
            ' not accept Nothing, because Value.Clone throws.
            MyVariableNameCheck = Value.Clone
        End Set
    End Property

    '<summary>
    ' Return number of tokens in token map. 
    '</summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return MyHashtable.Count
        End Get
    End Property

    '<summary>
    ' Enumeration of token values. 
    '</summary>
    Public ReadOnly Property Tokens() As System.Collections.ICollection
        Get
            ' Hashtable.Values is a live view of the table, not a copy. Changing the map while
            ' enumerating it throws InvalidOperationException.
            Return MyHashtable.Values
        End Get
    End Property

    '<summary>
    ' Enumeration of token string name keys (strings). 
    '</summary>
    Public ReadOnly Property Names() As System.Collections.ICollection
        Get
            ' The keys are the lowercased names, not the spelling that was passed in.
            Return MyHashtable.Keys
        End Get
    End Property

    '<summary>
    ' TokenMap Constructor.
    '</summary>
    Sub New()
        MyBase.New()
    End Sub

    '<summary>
    ' TokenMap Constructor. Creates a new map with variable names that must be checked by the given string parser when they are added.
    '</summary>
    Sub New(ByVal nameChecker As StringParser)
        MyBase.New()
        ' Nothing leaves the map without a name checker, so every name is then accepted.
        If nameChecker IsNot Nothing Then
            MyVariableNameCheck = nameChecker.Clone
        End If
    End Sub

    '<summary>
    ' Set or add a new variable to the token map. A new variable is created if there was not a variable with the same name previously,
    ' else the old value is changed.
    ' Throws ExpressionEvaluatorException if variable name has an invalid syntax.
    ' For example, the name "x" would be invalid for an expression evaluator, assuming "x" always represents a coordinate.
    ' Variable names are case-insensitive. i.e. "x"="X".
    '</summary>
    Public Sub SetVariableValue(ByVal name As String, ByVal token As Token)
        If _log.IsInfoEnabled Then
            ' The value is logged before the name check, so rejected names also appear in the
            ' log.
            _log.Info("SetVariableValue: " + name + "=" + token.SafeGetString())
        End If
        If MyVariableNameCheck IsNot Nothing Then
            MyVariableNameCheck.StringToBeParsed = name
            Dim parsedName As String = Nothing
            ' A name is accepted only when the parser reads a name and then has no characters
            ' left. Any text trailing a valid name is rejected.
            If Not MyVariableNameCheck.TryGetName(parsedName) Then
                Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.InvalidVariableName)
            End If
            If Not MyVariableNameCheck.IsEndReached() Then
                Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.InvalidVariableName)
            End If
        End If
        ' String.ToLower uses the current culture, so the stored key can depend on the culture
        ' in effect. The name check above still sees the original casing.
        name = name.ToLower 'Make comparisons case-insensitive.
        ' Assigning through Item replaces an existing entry instead of throwing as
        ' Hashtable.Add would. The caller's token instance is stored, not a copy, so later
        ' changes to it show up in the map.
        MyHashtable.Item(name) = token
    End Sub

    '<summary>
    ' Set or add a new string variable to the token map. See SetVariableValue(String, Token).
    '</summary>
    Public Sub SetVariableValue(ByVal name As String, ByVal value As String)
        SetVariableValue(name, New Token(value))
    End Sub

    '<summary>
    ' Set or add a new numeric variable to the token map. See SetVariableValue(String, Token).
    '</summary>
    Public Sub SetVariableValue(ByVal name As String, ByVal value As Double)
        SetVariableValue(name, New Token(value))
    End Sub

    '<summary>
    ' Set or add a new boolean variable to the token map. See SetVariableValue(String, Token).
    '</summary>
    Public Sub SetVariableValue(ByVal name As String, ByVal value As Boolean)
        SetVariableValue(name, New Token(value))
    End Sub

    '<summary>
    ' Get the variable value from the token map. 
    ' Return False if a token with that name does not exist.
    '</summary>
    Public Function GetVariableValue(ByVal name As String, ByRef token As Token) As Boolean
        name = name.ToLower 'Make comparisons case-insensitive.
        If Not MyHashtable.ContainsKey(name) Then
            Return False
        End If
        ' When the name is missing, token is left unchanged.
        token = CType(MyHashtable.Item(name), Token)
        Return True
    End Function

    '<summary>
    ' Return true if token map already contains the given variable name.
    '</summary>
    Public Function ContainsVariable(ByVal name As String) As Boolean
        ' The name is lowercased like the keys, so "X" finds "x".
        Return MyHashtable.ContainsKey(name.ToLower)
    End Function

    '<summary>
    ' Return true if the name has the correct syntax. For example, the name "x" would be false for an 
    ' expression evaluator that always interprets "x" as a coordinate value in math expressions.
    '</summary>
    Public Function IsVariableNameValid(ByVal name As String) As Boolean
        If MyVariableNameCheck IsNot Nothing Then
            MyVariableNameCheck.StringToBeParsed = name
            Dim parsedName As String = Nothing
            If Not MyVariableNameCheck.TryGetName(parsedName) Then
                Return False
            End If
            If Not MyVariableNameCheck.IsEndReached() Then
                Return False
            End If
        End If
        ' With no checker, every name is valid, including the empty string.
        Return True
    End Function

    '<summary>
    ' Delete an existing token from the token map.
    ' Throws an exception if a token with that name does not exist.
    '</summary>
    Public Sub RemoveVariable(ByVal name As String)
        name = name.ToLower 'Make comparisons case-insensitive.
        ' A missing name throws VariableNotFound instead of being ignored.
        If Not MyHashtable.ContainsKey(name) Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.VariableNotFound)
        End If
        MyHashtable.Remove(name)
    End Sub

    '<summary>
    ' Delete all tokens from the token map.
    '</summary>
    Public Sub Clear()
        MyHashtable.Clear()
    End Sub

    '<summary>
    ' Create a deep clone of each token in the hashtable.
    '</summary>
    Public Function Clone() As TokenMap
        ' The constructor clones the name checker once more.
        Dim NewTokenMap As New TokenMap(MyVariableNameCheck)
        Dim Entry As DictionaryEntry
        Dim NewToken As Token
        Dim MyEnumerator As System.Collections.IDictionaryEnumerator = MyHashtable.GetEnumerator()
        While MyEnumerator.MoveNext
            Entry = CType(MyEnumerator.Current, DictionaryEntry)
            NewToken = CType(Entry.Value, Token).Clone
            ' Keys are copied as stored, already lowercased, so they are not checked again.
            ' Each token is copied with Token.Clone, so its object data stays shared with the
            ' original.
            NewTokenMap.MyHashtable(CType(Entry.Key, String)) = NewToken
        End While
        Return NewTokenMap
    End Function

    '<summary>
    ' Return an Enumerator to iterate over all the name/token pairs using "For...Next".
    '</summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Items are DictionaryEntry values with lowercased string keys and Token values, in
        ' the Hashtable's unspecified order.
        Return MyHashtable.GetEnumerator()
    End Function

    '<summary>
    ' Dump the contents of this map to a logger  for debugging.
    '</summary>
    Public Sub LogDump(ByVal log As log4net.ILog)
        ' Returning early means no text is built when info logging is off.
        If Not log.IsInfoEnabled Then
            Exit Sub
        End If

        Dim Entry As DictionaryEntry
        Dim Token As Token
        ' Indexes number the entries in enumeration order, which is not insertion order and
        ' can change as the table changes.
        Dim Index As Integer = 0
        Dim MyEnumerator As System.Collections.IDictionaryEnumerator = MyHashtable.GetEnumerator()
        While MyEnumerator.MoveNext
            Entry = CType(MyEnumerator.Current, DictionaryEntry)
            Token = CType(Entry.Value, Token)
            log.Info(" " + Index.ToString + ": " + Entry.Key.ToString + "=" + Token.ToString)
            Index += 1
        End While
    End Sub

    '<summary>
    ' Dump contents of map to return to user app.
    '</summary>
    Public Function DumpString() As String
        Dim SB As New StringBuilder(1024)
        Dim Entry As DictionaryEntry
        Dim Token As Token
        ' As in LogDump, the indexes follow the Hashtable's enumeration order, not insertion
        ' order.
        Dim Index As Integer = 0
        Dim MyEnumerator As System.Collections.IDictionaryEnumerator = MyHashtable.GetEnumerator()
        While MyEnumerator.MoveNext
            Entry = CType(MyEnumerator.Current, DictionaryEntry)
            Token = CType(Entry.Value, Token)
            SB.Append(Index.ToString)
            SB.Append(": ")
            SB.Append(Entry.Key.ToString)
            SB.Append("="c)
            SB.Append(Token.ToString)
            SB.Append(vbCrLf)
            Index += 1
        End While
        Return SB.ToString
    End Function

    Private Function System_ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
End Class

'''<summary>
''' This is within tokens. A stack of token data, typically used for postfix expression evaluation. It is last in, first out (LIFO).
'''</summary>
Public Class TokenStack

    ''' <summary>
    ''' Microsoft.VisualBasic.Collection is 1-based: item 1 is the bottom of the stack and item
    ''' Count is the top.
    ''' </summary>
    Protected MyStackCollection As New Collection

    '<summary>
    ' TokenStack Constructor.
    '</summary>
    Sub New()
        MyBase.New()
    End Sub

    '<summary>
    ' Clone all tokens in stack.
    '</summary>
    Public Function Clone() As TokenStack
        Dim NewTokenStack As New TokenStack
        ' For Each runs from bottom to top, so adding in that order keeps the stack order.
        ' Each token is copied with Token.Clone.
        For Each Token As Token In MyStackCollection
            NewTokenStack.MyStackCollection.Add(Token.Clone)
        Next
        Return NewTokenStack
    End Function

    '<summary>
    ' Add a token to the end of the stack. Useful when building a postfix expression.
    '</summary>
    Public Sub Push(ByVal token As Token)
        MyStackCollection.Add(token)
    End Sub

    '<summary>
    ' Take the last added item off the end of the stack. Useful for evaluating a postfix stack.
    '</summary>
    Public Function Pop() As Token
        If MyStackCollection.Count <= 0 Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.PopEmptyStack)
        End If
        ' The top item is read before it is removed; Remove with the same index then drops it.
        Pop = CType(MyStackCollection.Item(MyStackCollection.Count), Token)
        MyStackCollection.Remove(MyStackCollection.Count)
    End Function

    '<summary>
    ' Return the next token on the end of the stack without removing it.
    '</summary>
    Public Function Peek() As Token
        If MyStackCollection.Count <= 0 Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.PeekAtEmptyStack)
        End If
        Peek = CType(MyStackCollection.Item(MyStackCollection.Count), Token)
    End Function

    '<summary>
    ' Add a token to the beginning of the stack. Useful when building a postfix expression.
    '</summary>
    Public Sub Put(ByVal token As Token)
        ' The token is inserted before item 1, so it becomes the bottom and is popped after
        ' all the others.
        MyStackCollection.Add(token, Nothing, 1, Nothing)
    End Sub

    '<summary>
    ' Delete a token stack of all data.
    '</summary>
    Public Sub Clear()
        MyStackCollection = New Collection
    End Sub

    '<summary>
    ' Return True if stack contains no items.
    '</summary>
    Public Function IsEmpty() As Boolean
        Return (MyStackCollection.Count = 0)
    End Function

    '<summary>
    ' Create string to dump contents of stack to return to user app.
    '</summary>
    Public Function DumpString() As String
        Dim SB As New StringBuilder(1024)
        Dim Index As Integer = 0
        ' Index 0 is the bottom of the stack, and the last line is the token Pop returns next.
        For Each Token As Token In MyStackCollection
            SB.Append(Index.ToString)
            SB.Append(": ")
            SB.Append(Token.ToString)
            SB.Append(vbCrLf)
            Index += 1
        Next
        Return SB.ToString
    End Function
End Class

'''<summary>
''' This is within tokens. It is an array of tokens, typically used for a parameter list.
''' It is special in that users may need references to the original token list from
''' the original infix string, so it has its own class that keeps track of the original
''' infix string and the index of the name of the function that has a parameter list in the string.
''' Users will not add tokens to this collection or iterate over it themselves. The expression 
''' evaluator will place the tokens in the collection automatically.
'''</summary>
Public Class TokenArray
    Inherits ArrayList


    'Variables
    Private _functionAtInfixCharIndex As Integer = -1 'Character index into the original expression string of the function name that will use this token array as a parameter list. This is useful for error handling.
    Private _expressionString As String = ""         'The original expression string of a math formula or empty.

    '<summary>
    ' Character index into the original expression string of the function name that uses this token array as a parameter list.
    '</summary>
    Public Property FunctionAtInfixCharIndex() As Integer
        Get
            Return _functionAtInfixCharIndex
        End Get
        Set(ByVal value As Integer)
            _functionAtInfixCharIndex = value
        End Set
    End Property

    '<summary>
    ' Get a parameter at a 0 based index into this token array.
    '</summary>
    Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As Token
        Get
            ' This indexer replaces ArrayList's only when called through a TokenArray
            ' reference. Through an ArrayList or IList reference the base indexer runs
            ' instead: it returns Object, and for a bad index it throws
            ' ArgumentOutOfRangeException rather than FunctionException.
            If index < 0 OrElse index >= MyBase.Count Then
                Throw New FunctionException(FunctionExceptionType.InvalidParameterIndexAddressed, Me)
            End If
            Return DirectCast(MyBase.Item(index), Token)
        End Get
    End Property

    '<summary>
    ' TokenArray Constructor.
    '</summary>
    Sub New()
        MyBase.New()
    End Sub

    '<summary>
    ' Add a parameter to the end of the list.
    '</summary>
    Public Overloads Sub Add(ByVal token As Token)
        ' Only Token values may go into this list, because Item reads entries with DirectCast,
        ' which throws InvalidCastException for anything else. ArrayList's Add(Object) can
        ' still be reached through the base type.
        MyBase.Add(token)
    End Sub

    '<summary>
    ' Get the first parameter from the token list and then remove it from the list.
    '</summary>
    Public Function Dequeue() As Token
        ' On an empty array, Item(0) throws InvalidParameterIndexAddressed before anything is
        ' removed. After RemoveAt the remaining items shift down, so the next call returns the
        ' following parameter.
        Dequeue = Me.Item(0)
        MyBase.RemoveAt(0)
    End Function

    '<summary>
    ' Return True if queue is empty. Users do not call this directly. Instead check for GetParameter error.
    '</summary>
    Public Function IsEmpty() As Boolean
        Return MyBase.Count = 0
    End Function
End Class

'<summary>
' Arguments of the UnknownFunction event.
'</summary>
Public Class UnknownFunctionEventArgs
    Inherits EventArgs

    Private _name As String
    Private _parameterArray As TokenArray
    Private _returnValue As Token

    '<summary>
    ' Name of the unknown function.
    '</summary>
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    '<summary>
    ' Token array of the parameters.
    '</summary>
    Public ReadOnly Property ParameterArray() As TokenArray
        Get
            Return _parameterArray
        End Get
    End Property

    '<summary>
    ' The default return value for this function. By default it is Nothing, which indicates an error.
    ' It can be set in the UnknownFunction event to supply a value.
    '</summary>
    Public Property ReturnValue() As Token
        Get
            Return _returnValue
        End Get
        Set(ByVal value As Token)
            _returnValue = value
        End Set
    End Property

    Friend Sub New(ByVal name As String, ByVal parameterArray As TokenArray)
        _name = name
        ' The caller's array instance is kept, not copied, so a handler that dequeues
        ' parameters changes the array the caller holds.
        _parameterArray = parameterArray
    End Sub

    '<summary>
    ' Return True if return value was set by the event handler.
    '</summary>
    Public Function IsDefined() As Boolean
        ' This only tests that a value was assigned; the token itself is not checked here.
        Return _returnValue IsNot Nothing
    End Function
End Class

'<summary>
' Arguments of the UnknownVariable event.
'</summary>
Public Class UnknownVariableEventArgs
    Inherits EventArgs

    Private _name As String
    Private _returnValue As Token

    '<summary>
    ' Name of the unknown variable.
    '</summary>
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    '<summary>
    ' The default return value for this variable. By default it is Nothing, which indicates an error.
    ' It can be set in the UnknownVariable event to supply a value.
    '</summary>
    Public Property ReturnValue() As Token
        Get
            Return _returnValue
        End Get
        Set(ByVal value As Token)
            _returnValue = value
        End Set
    End Property

    Friend Sub New(ByVal name As String)
        _name = name
    End Sub

    '<summary>
    ' Return True if default value was set by the event handler. 
    '</summary>
    Public Function IsDefined() As Boolean
        Return _returnValue IsNot Nothing
    End Function
End Class

'''<summary>
''' A fatal error occured during parsing or evaluation of a math expression.
'''</summary> 
Public Enum ExpressionEvaluatorExceptionType

    ''' <summary>
    ''' Members have no explicit values, so they are numbered from 0 in declaration order.
    ''' Inserting a member renumbers all the members after it.
    ''' </summary>
    MissingEndOfQuote

    'Expression infix syntax errors. Fatal
    InvalidCharacter
    UnmatchedRightParentesis
    ListSeparatorOutsideFunction
    ExpectedExpressionEnd
    DoubleUnaryOperatorsNotAllowed
    OperandExpected 'Fatal. For example "2+*3" is not valid. Usually means operator was added where there was no operand available.
    OperandError
    OperatorExpected
    OperandNotExpected
    ExpectedRightParentesis

    InternalErrorInvalidFunctionParameterDefinition
    InternalErrorUnrecognizedTokenType

    'Postfix evaluation errors. Fatal.
    InternalErrorMissingFunctionOnPostfixStack '"2 2 +" is a valid postfix, but "2 3" is not.
    InternalErrorInvalidOperator
    PostfixEvaluationStackIsNotEmpty

    TooManyFunctionParameters
    MissingFunctionParameter

    'Evaluation errors. Fatal.
    DivideByZero
    EvaluationException
    UnknownVariable
    Infinity
    NaN
    TypeMismatch
    InvalidNumberOfDigits
    InvalidVariableName
    InvalidVariableValueReturned 'UnknownVariable event returned an invalid value.

    InvalidUnknownFunctionReturnValue 'UnknownFunction event returned an invalid value.
    UnknownFunction 'Generated after UnknownFunction event completes. It may be set in the UnknownFunction event though.

    UnexpectedEndOfSubExpression
    UnexpectedEndOfPostfixStack

    'Variable map errors. Fatal. 
    PopEmptyStack
    PeekAtEmptyStack
    VariableNotFound

    'Function parameter list errors.
    InvalidParameterIndexAddressed
    OddNumberOfParametersNotAllowed
    InvalidParameterValue
    InvalidHexadecimalValue
    InvalidColumnName

    'Internal error
    InternalErrorInvalidFunctionType
End Enum

'''<summary>
''' A fatal error occured during a function call.
'''</summary> 
Public Enum FunctionExceptionType
    ''' <summary>
    ''' This is a separate enum, and the same names have different numeric values here than in
    ''' ExpressionEvaluatorExceptionType; for example, InvalidParameterIndexAddressed is 0 here.
    ''' Values must not be cast from one enum to the other.
    ''' </summary>
    InvalidParameterIndexAddressed
    OddNumberOfParametersNotAllowed
    InvalidParameterValue
    InvalidHexadecimalValue
    InvalidColumnName
End Enum

'''<summary>
''' Current value of a token on the expression evaluation stack. 
''' Usually it is the current result value of the expression, but there may be more than one on
''' the stack at once. Its type changes depending on what kind of token is on the expression's tree, 
''' and what kinds of values or operations are performed.
'''</summary>
Public Enum TokenDataTypes
    ''' <summary>
    ''' This is the first member, value 0, and so the default of an unset TokenDataTypes field.
    ''' IsNA and IsError treat an operand of this type as unknown.
    ''' </summary>
    None   'None or unknown (e.g. when it is operator type). Operand value is unknown (e.g. a variable).
    NumericData 'Double numeric value
    BooleanData
    StringData 'An actual string value. It is not the same as "2", which might be string or numeric
    ObjectData
    ErrorData  'Some kind of error occured, and the exception object is in the MyObjectData.
End Enum

'''<summary>
''' Type of token on the token stack.
'''</summary>
Public Enum TokenTypes
    ''' <summary>
    ''' This is value 0 and the default of an unset TokenTypes field, which is what a Token made
    ''' with New() has.
    ''' </summary>
    None   'Unknown or undefined. However, user tokens may have type none.
    EndOfExpression 'This is the end of the infix expression.
    LeftParenthesis 'This starts a subexpression.
    RightParenthesis 'This ends a subexpression.

    'Math operators
    UnaryOperator 'This takes one operand value. For example, negative "-".
    BinaryOperator ' This takes two operand values. For example, subtract "-".
    DualOperator 'This can take one or two operands depending on context. For example, minus "-".
    FunctionOperator 'This is a function operator. It may take zero or more operands depending upon how many parameters it has.
    Operand 'Token is an operand.

    'Expression tree token types used only during processing (Typically operator types or "None", otherwise).
    ParameterList 'This is the start of a parameter list. Normally not stored in tree. 
    ParameterSeparator 'This separates items in a parameter list. Normally not stored in tree.
End Enum
