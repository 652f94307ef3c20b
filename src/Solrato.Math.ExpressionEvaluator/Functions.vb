Imports System.Math
Imports System.Globalization

''' <summary>
''' Used to raise custom exceptions in function calls.
''' </summary>
Public Class FunctionException
    Inherits ExpressionEvaluatorException

    ''' <summary>Convert the type from string to Type.</summary>
    Public Shadows ReadOnly Property Type() As FunctionExceptionType
        Get
            Return [Enum].Parse(GetType(FunctionExceptionType), myType, True)
        End Get
    End Property

    ''' <summary>
    ''' Creates an exception of the type and message specified, with the offending character index set
    ''' to the first character of the function; at this moment a function is all we have any control
    ''' over.
    ''' </summary>
    ''' <param name="type">FunctionExceptionType specifying the kind of problem the function found.</param>
    ''' <param name="tokenArray">The TokenArray that generated the exception.</param>
    Public Sub New(ByVal type As FunctionExceptionType,
                   ByVal tokenArray As TokenArray)
        ' The expression string is left empty, so GetExpressionWithOffendingCharMarked returns
        ' "" unless ExpressionString is set later. The index points at the function's first
        ' character.
        MyBase.New(type.ToString(), "", tokenArray.FunctionAtInfixCharIndex)
    End Sub

    ''' <summary>
    ''' Creates an exception of the type and message specified, with the offending character index
    ''' coming from the token that was deemed offending.
    ''' </summary>
    ''' <param name="type">FunctionExceptionType specifying the kind of problem the function found.</param>
    ''' <param name="offendingToken">The token that caused the problem.</param>
    Public Sub New(ByVal type As FunctionExceptionType,
                   ByVal offendingToken As Token)
        ' The token's text becomes the single message argument, and its start index marks the
        ' position.
        MyBase.New(type.ToString(), "", offendingToken.TokenStartCharIndex, offendingToken.GetString())
    End Sub
End Class

''' <summary>
''' Encapsulates all library functions so that they can be added to the Expression evaluator
''' function store.
''' </summary>
''' <remarks>
''' PLEASE PLEASE PLEASE, give me good names for the incoming parameters in the function
''' prototype, both variable and type names. This order and types are important, but good names
''' will make my life miles better the next time I have to dig in the code and fix/enhance stuff.
''' </remarks>
Public Module Functions

    ''' <summary>
    ''' Returns the average value.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' Can have a variable number of parameters, but there must be at least 1 (this is verified
    ''' within the ExpressionEvaluator class). Probably does not make much sense on 1 parameter...
    ''' </remarks>
    Public Function Average(ByVal caller As ExpressionEvaluator,
                            ByVal parameterArray As TokenArray) As Token
        Dim total As Double = 0.0
        Dim numberOfParameters As Integer

        ' The division below is done in Double. An empty parameter list therefore gives 0/0 =
        ' NaN rather than an exception. For example, 2, 4 and 9 give 15 / 3 = 5.
        numberOfParameters = parameterArray.Count
        For Each parameter As Token In parameterArray
            total += parameter.GetNumber(caller.NumberFormat)
        Next
        Return New Token(total / numberOfParameters)
    End Function 'Average

    ''' <summary>
    ''' Concatenates parameters back to back into a string.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' This can have a variable number of parameters, as long as there is at least more than 1.
    ''' </remarks>
    Public Function Concat(ByVal caller As ExpressionEvaluator,
                           ByVal parameterArray As TokenArray) As Token
        Dim concatBuffer As New System.Text.StringBuilder(256)

        ' The loop stops only when the array reports empty, so the parameters are consumed
        ' front to back and are no longer available afterwards.
        Do While Not parameterArray.IsEmpty
            concatBuffer.Append(parameterArray.Dequeue.GetString(caller.NumberFormat))
        Loop
        Return New Token(concatBuffer.ToString)
    End Function 'Concat

    ''' <summary>
    ''' Converts a decimal value passed as parameter to a hexadecimal value.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' Takes two parameters: value and precision with about the data type. See help file (.doc) for
    ''' further explanations.
    ''' </remarks>
    Public Function DecToHex(ByVal caller As ExpressionEvaluator,
                             ByVal parameterArray As TokenArray) As Token
        Dim hexadecimalValue As String
        Dim decimalValue As Double
        Dim precision As Integer

        ' Converting Double to Long rounds to the nearest value with ties to even, so 2.5
        ' becomes 2 and 3.5 becomes 4. A value outside the Long range throws
        ' OverflowException.
        decimalValue = parameterArray(0).GetNumber(caller.NumberFormat)
        ' Negative values come out as 16 two's complement digits, so -1 becomes
        ' "FFFFFFFFFFFFFFFF".
        hexadecimalValue = CType(decimalValue, Long).ToString("X", caller.NumberFormat)
        ' The conversion above runs before this check, so an overflow is reported ahead of too
        ' many parameters.
        If parameterArray.Count > 2 Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TooManyFunctionParameters, "", parameterArray(2))
        End If
        If parameterArray.Count = 2 Then
            precision = parameterArray(1).GetNumber(caller.NumberFormat)
            ' 16 is the number of hex digits in a Long. PadLeft never truncates, so 255 with
            ' precision 1 still gives "FF".
            If precision < 1 OrElse precision > 16 Then
                Throw New FunctionException(FunctionExceptionType.InvalidParameterValue, parameterArray(1))
            End If
            If CType(decimalValue, Long) < 0 Then
                ' Strips the sign-extension F digits, then pads back with F up to the
                ' precision. For example, -16 gives "FFFFFFFFFFFFFFF0", then "0", and with
                ' precision 4 becomes "FFF0". -1 trims to "" and pads to "FFFF".
                hexadecimalValue = hexadecimalValue.TrimStart("F"c)
                hexadecimalValue = hexadecimalValue.PadLeft(precision, "F"c)
            Else
                hexadecimalValue = hexadecimalValue.PadLeft(precision, "0"c)
            End If
        End If
        Return New Token(hexadecimalValue)
    End Function 'DecToHex

    ''' <summary>
    ''' Extracts an item from a delimited series of items, such as A;B;C;D. Optionally removes any
    ''' elemnets passed in before spliting the string.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' PLEASE provide names of input parameters in functions so they can be copied with reasonably
    ''' meaningful errors.
    ''' </remarks>
    Public Function ExtractItem(ByVal caller As ExpressionEvaluator,
                                ByVal parameterArray As TokenArray) As Token
        Dim elementToReplace As String
        Dim itemNumber As Integer
        Dim items() As String
        Dim compressedList As String

        ' Parameter 0 is the list, parameter 1 the one-based item number, and every parameter
        ' from index 2 on is a delimiter.
        compressedList = parameterArray(0).GetString(caller.NumberFormat)
        itemNumber = parameterArray(1).GetNumber(caller.NumberFormat)
        For index As Integer = 2 To parameterArray.Count - 1
            elementToReplace = parameterArray(index).GetString(caller.NumberFormat)
            ' Each delimiter is replaced by Chr(0) with case-insensitive matching, so several
            ' delimiters can be mixed. "A;B,C" with ";" and "," splits into three items.
            compressedList = Replace(compressedList,
                                     elementToReplace,
                                     Chr(0),
                                     1, -1, vbTextCompare)
        Next
        ' With no delimiter parameters nothing is replaced, and the whole string is item 1.
        items = compressedList.Split(Chr(0))
        ' Converts to a zero-based index. "A;B;C", 2, ";" gives "B". Zero or a number past the
        ' last item raises InvalidParameterValue on the item-number token.
        itemNumber -= 1
        If itemNumber < 0 OrElse itemNumber > items.GetUpperBound(0) Then
            Throw New FunctionException(FunctionExceptionType.InvalidParameterValue, parameterArray(1))
        End If
        Return New Token(items(itemNumber))
    End Function 'ExtractItem

    ''' <summary>
    ''' Formats a double number to string using engineering format, and current or invariant
    ''' culture.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' Use FormatToEngineeringFormat() within FormatToSignificantDigits(), as the formatting
    ''' engine, after preparing the engineering format picture (i.e. E+006).
    ''' </remarks>
    Public Function FormatToEngineeringFormat(ByVal caller As ExpressionEvaluator,
                                              ByVal parameterArray As TokenArray) As Token
        Dim formatInfo As NumberFormatInfo

        Dim result As String
        Dim value As Double
        Dim significantDigits As Double
        Dim switchDecimal As Boolean = False
        Dim commaAsDecimalPoint As Boolean

        ' The count is checked first, so the error marks the last parameter. The first three
        ' parameters are read unconditionally, and only the fourth is optional.
        If parameterArray.Count > 4 Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TooManyFunctionParameters, "", parameterArray(parameterArray.Count - 1))
        End If
        value = parameterArray(0).GetNumber(caller.NumberFormat)
        ' Int rounds down, so 3.9 becomes 3 and passes, while 2.9 becomes 2 and fails the 3 to
        ' 15 check.
        significantDigits = Int(parameterArray(1).GetNumber(caller.NumberFormat))
        commaAsDecimalPoint = parameterArray(2).GetBoolean()
        If parameterArray.Count = 4 Then
            switchDecimal = parameterArray(3).GetBoolean()
        End If
        If significantDigits < 3 Or significantDigits > 15 Then
            Throw New FunctionException(FunctionExceptionType.InvalidParameterValue, parameterArray(1))
        End If
        ' True selects the current thread culture. Otherwise the invariant culture is used,
        ' which always writes "." as the decimal point. caller.CultureInfo plays no part here.
        If switchDecimal Then
            formatInfo = NumberFormatInfo.CurrentInfo
        Else
            formatInfo = NumberFormatInfo.InvariantInfo
        End If
        result = NumberFormatter.FormatToEngineeringFormat(value, CType(significantDigits, Integer), commaAsDecimalPoint, formatInfo)
        Return New Token(result)
    End Function 'FormatToEngineeringFormat

    ''' <summary>
    ''' Formats a double number to string using max significant digits format, and current or
    ''' invariant culture.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' Use FormatToMaxDigits.
    ''' </remarks>
    Public Function FormatToMaxDigits(ByVal caller As ExpressionEvaluator,
                                      ByVal parameterArray As TokenArray) As Token
        Dim formatInfo As NumberFormatInfo

        Dim result As String
        Dim value As Double
        Dim maxDigits As Double
        Dim switchDecimal As Boolean = False

        ' The count is checked before any parameter is read, so the error marks the last
        ' parameter. Parameters 0 and 1 are required.
        If parameterArray.Count > 3 Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TooManyFunctionParameters, "", parameterArray(parameterArray.Count - 1))
        End If
        value = parameterArray(0).GetNumber(caller.NumberFormat)
        ' Rounded down with Int before the 1 to 15 check, so 0.5 becomes 0 and is rejected.
        maxDigits = Int(parameterArray(1).GetNumber(caller.NumberFormat))
        If parameterArray.Count = 3 Then
            switchDecimal = parameterArray(2).GetBoolean()
        End If
        If maxDigits < 1 Or maxDigits > 15 Then
            Throw New FunctionException(FunctionExceptionType.InvalidParameterValue, parameterArray(1))
        End If
        If switchDecimal Then
            formatInfo = NumberFormatInfo.CurrentInfo
        Else
            formatInfo = NumberFormatInfo.InvariantInfo
        End If
        result = NumberFormatter.FormatToMaxDigits(value, CType(maxDigits, Integer),
                                                   formatInfo)
        Return New Token(result)
    End Function 'FormatToMaxDigits

    ''' <summary>
    ''' Formats a double number to string using significant digits format, and current or invariant
    ''' culture.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' Likely to need external parameter to switch between current and invariant cultures.
    ''' </remarks>
    Public Function FormatToSignificantDigits(ByVal caller As ExpressionEvaluator,
                                              ByVal parameterArray As TokenArray) As Token
        Dim formatInfo As NumberFormatInfo

        Dim result As String
        Dim value As Double
        Dim significantDigits As Double
        Dim switchDecimal As Boolean = False

        ' The count is checked first, so the error marks the last parameter. The third
        ' parameter, the culture switch, is optional.
        If parameterArray.Count > 3 Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TooManyFunctionParameters, "", parameterArray(parameterArray.Count - 1))
        End If
        value = parameterArray(0).GetNumber(caller.NumberFormat)
        ' Rounded down with Int, so 15.7 becomes 15 and still passes the 1 to 15 check.
        significantDigits = Int(parameterArray(1).GetNumber(caller.NumberFormat))
        If parameterArray.Count = 3 Then
            switchDecimal = parameterArray(2).GetBoolean()
        End If
        If significantDigits < 1 Or significantDigits > 15 Then
            Throw New FunctionException(FunctionExceptionType.InvalidParameterValue, parameterArray(1))
        End If
        If switchDecimal Then
            formatInfo = NumberFormatInfo.CurrentInfo
        Else
            formatInfo = NumberFormatInfo.InvariantInfo
        End If
        result = NumberFormatter.FormatToSignificantDigits(value, CType(significantDigits, Integer),
                                                           formatInfo)
        Return New Token(result)
    End Function 'FormatToSignificantDigits

    ''' <summary>
    ''' Converts hexadecimal number to a decimal number.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' Accepts an optional 0x or &amp;H prefix.
    ''' </remarks>
    Public Function HexToDec(ByVal caller As ExpressionEvaluator,
                             ByVal parameterArray As TokenArray) As Token
        Dim hexadecimalStringArray() As Char
        Dim decimalValue, termValue As Long
        Dim hexadecimalString As String

        ' Trimmed and uppercased so that lowercase digits and prefixes are accepted. The
        ' string is read without the caller's number format.
        hexadecimalString = parameterArray(0).GetString().Trim.ToUpper
        If hexadecimalString.StartsWith("0X") Then
            hexadecimalString = hexadecimalString.Substring(2)
        End If
        ' The two prefix tests run one after the other, so "0x&H1F" also reduces to "1F".
        If hexadecimalString.StartsWith("&H") Then
            hexadecimalString = hexadecimalString.Substring(2)
        End If
        hexadecimalStringArray = hexadecimalString.ToCharArray
        decimalValue = 0L
        ' Each step multiplies before adding the digit. "1F" goes 0*16+1 = 1, then 1*16+15 =
        ' 31. An empty string gives 0.
        For Each digit As Char In hexadecimalStringArray
            'Get hex original hex value and isolate it's numeric value.
            decimalValue *= 16L
            If digit >= "0"c And digit <= "9"c Then
                termValue = Asc(digit) - Asc("0"c)
                decimalValue += termValue
            ElseIf digit >= "A"c And digit <= "F"c Then
                termValue = (Asc(digit) - Asc("A"c)) + 10
                decimalValue += termValue
            Else
                ' Any other character, including an inner space or a minus sign, raises the
                ' error on the parameter token.
                Throw New FunctionException(FunctionExceptionType.InvalidHexadecimalValue, parameterArray(0))
            End If
        Next
        Return New Token(decimalValue)
    End Function 'HexToDec

    ''' <summary>
    ''' Implements if-then-else for value determination.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' If given parameter is an error, then do not evaluate, just send it back up.
    ''' </remarks>
    Public Function IfThen(ByVal caller As ExpressionEvaluator,
                           ByVal parameterArray As TokenArray) As Token
        Dim result As Token
        Dim condition As Double = 0.0

        ' An error in the condition is rethrown as an exception rather than returned as a
        ' token.
        If parameterArray(0).IsError Then
            Throw parameterArray(0).GetExceptionData
        End If
        ' parameterArray(2) is read only when the condition is false. Only the chosen branch
        ' is checked for an error, and an error token in the other branch is ignored.
        If parameterArray(0).GetBoolean() Then
            result = parameterArray(1)
        Else
            result = parameterArray(2)
        End If
        If result.IsError Then
            Throw result.GetExceptionData
        End If
        Return result
    End Function  'IfThen

    ''' <summary>
    ''' Returns the intercept of a linear regression given a set of x and y.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' Takes a variable number of parameters, but must be at least 2. They should be pairs of
    ''' values in x, y format, i.e.:
    ''' <code>
    ''' Evaluate("Intercept(1, 20, 2, 25, 3, 28)")
    ''' </code>
    ''' </remarks>
    Public Function Intercept(ByVal caller As ExpressionEvaluator,
                              ByVal parameterArray As TokenArray) As Token
        Dim averageX As Double = 0.0
        Dim averageXY As Double = 0.0
        Dim numberOfPairs As Double
        Dim y As Double
        Dim x As Double
        Dim averageY As Double = 0.0
        Dim averageXX As Double = 0.0
        Dim interceptValue As Double = 0.0

        averageY = 0.0
        averageXX = 0.0
        ' An odd count is rejected and marks the last parameter. An empty list passes this
        ' check and ends in 0/0 = NaN.
        If parameterArray.Count Mod 2 = 1 Then
            Throw New FunctionException(FunctionExceptionType.OddNumberOfParametersNotAllowed, parameterArray(parameterArray.Count - 1))
        End If
        ' Despite their names, the accumulators below hold sums, not averages.
        numberOfPairs = parameterArray.Count \ 2
        For index As Integer = 0 To parameterArray.Count - 2 Step 2
            x = parameterArray(index).GetNumber(caller.NumberFormat)
            y = parameterArray(index + 1).GetNumber(caller.NumberFormat)
            averageX += x
            averageY += y
            averageXY += x * y
            averageXX += x * x
        Next
        ' This is the least-squares intercept (Σy·Σxx − Σx·Σxy) / (n·Σxx − (Σx)²). For the
        ' example above, n=3, Σx=6, Σy=73, Σxy=154 and Σxx=14 give 98/6 ≈ 16.33. When all x
        ' are equal the denominator is 0, and the result is infinite or NaN instead of an
        ' exception.
        interceptValue = (averageY * averageXX - averageX * averageXY) / (numberOfPairs * averageXX - averageX * averageX)
        Return New Token(interceptValue)
    End Function 'Intercept

    ''' <summary>
    ''' Returns whether a given Token is an error Token.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    Public Function IsError(ByVal caller As ExpressionEvaluator,
                            ByVal parameterArray As TokenArray) As Token
        Dim result As Boolean = False

        If parameterArray(0).IsError Then result = True ' To prevent resetting result to False.
        Return New Token(result)
    End Function 'IsError

    ''' <summary>
    ''' Returns a value or an error Token.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' If given paramrter is error, evaluates to the second parameter else to the value of the first
    ''' parameter.  
    ''' </remarks>
    Public Function ErrorValue(ByVal caller As ExpressionEvaluator,
                               ByVal parameterArray As TokenArray) As Token
        Dim result As Double = 0.0

        ' Returns the fallback token itself, unconverted, so its type passes through
        ' unchanged.
        If parameterArray(0).IsError Then Return parameterArray(1)
        Return parameterArray(0)
    End Function 'ErrorValue

    ''' <summary>
    ''' Maximum of a set of parameters.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' This function takes n parameters as long as they are more than one.
    ''' </remarks>
    Public Function Max(ByVal caller As ExpressionEvaluator,
                        ByVal parameterArray As TokenArray) As Token
        ' Index 0 is read unconditionally, so at least one parameter is needed. If any value
        ' is NaN, Math.Max makes the result NaN.
        Dim maximum As Double = parameterArray(0).GetNumber(caller.NumberFormat)

        For index As Integer = 1 To parameterArray.Count - 1
            maximum = System.Math.Max(parameterArray(index).GetNumber(caller.NumberFormat), maximum)
        Next
        Return New Token(maximum)
    End Function 'Max

    ''' <summary>
    ''' Minimum of a set of parameters.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' This function takes n parameters as long as they are more than one.
    ''' </remarks>
    Public Function Min(ByVal caller As ExpressionEvaluator,
                        ByVal parameterArray As TokenArray) As Token
        ' Index 0 is read unconditionally, so at least one parameter is needed. If any value
        ' is NaN, Math.Min makes the result NaN.
        Dim minimum As Double = parameterArray(0).GetNumber(caller.NumberFormat)

        For index As Integer = 1 To parameterArray.Count - 1
            minimum = System.Math.Min(parameterArray(index).GetNumber(caller.NumberFormat), minimum)
        Next
        Return New Token(minimum)
    End Function 'Min

    ''' <summary>
    ''' Mediam of a set of parameters.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' This function takes n parameters as long as they are more than one.
    ''' </remarks>
    Public Function Median(ByVal caller As ExpressionEvaluator,
                           ByVal parameterArray As TokenArray) As Token
        ' The values are sorted in this copy, so the parameter order is left untouched.
        Dim values(parameterArray.Count - 1) As Double
        Dim medianValue As Double

        For index As Integer = 0 To parameterArray.Count - 1
            values(index) = parameterArray(index).GetNumber(caller.NumberFormat)
        Next index
        Array.Sort(values)
        ' With an odd count the middle value is returned, so 3, 1, 2 gives 2. With an even
        ' count the two middle values are averaged, so 4, 1, 3, 2 gives 2.5. An empty list
        ' indexes values(-1) and throws.
        If parameterArray.Count Mod 2 = 1 Then
            Return New Token(values(parameterArray.Count \ 2))
        Else
            medianValue = (values(parameterArray.Count \ 2 - 1) + values(parameterArray.Count \ 2)) / 2.0
            Return New Token(medianValue)
        End If
    End Function 'Median

    ''' <summary>
    ''' Not boolean function.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' This function takes one parameter only.
    ''' </remarks>
    Public Function NotFunction(ByVal caller As ExpressionEvaluator,
                                ByVal parameterArray As TokenArray) As Token
        Return New Token((Not parameterArray(0).GetBoolean()))
    End Function 'NotFunction

    ''' <summary>
    ''' Rounds a given double.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' Must pass value and number of decimals.
    ''' </remarks>
    Public Function Round(ByVal caller As ExpressionEvaluator,
                          ByVal parameterArray As TokenArray) As Token
        Dim roundedValue As String
        Dim decimals As Double
        Dim formatString As String
        Dim value As Double
        Dim switchDecimal As Boolean = False

        ' The count is checked first, so the error marks the last parameter. The value and the
        ' number of decimals are both required.
        If parameterArray.Count > 3 Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TooManyFunctionParameters, "", parameterArray(parameterArray.Count - 1))
        End If
        value = parameterArray(0).GetNumber(caller.NumberFormat)
        decimals = Int(parameterArray(1).GetNumber(caller.NumberFormat))
        If parameterArray.Count = 3 _
          AndAlso parameterArray(2).GetBoolean Then
            switchDecimal = True
        End If
        ' decimals was rounded down with Int, so 2.9 is treated as 2. The allowed range is 0
        ' to 15.
        If decimals < 0 Or decimals > 15 Then
            Throw New FunctionException(FunctionExceptionType.InvalidParameterValue, parameterArray(1))
        End If
        Dim formatInfo As NumberFormatInfo = NumberFormatInfo.InvariantInfo
        If switchDecimal Then formatInfo = System.Globalization.NumberFormatInfo.CurrentInfo
        ' Builds one zero per decimal, so 2 gives "0.00" and 3.14159 becomes "3.14". With the
        ' culture switch set under a comma culture the result is "3,14". The result is a
        ' string token, not a number.
        formatString = "0." & New String("0"c, CType(decimals, Integer))
        roundedValue = value.ToString(formatString, formatInfo)
        Return New Token(roundedValue)
    End Function 'Round

    ''' <summary>
    ''' Returns the slope of a linear regressio given x, y pairs.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' Takes a variable number of parameters, but must be at least 2. They should be pairs of
    ''' values in the x, y format, i.e.:
    ''' <code>
    ''' Evaluate("Slope(1, 20, 2, 25, 3, 28)")
    ''' </code>
    ''' </remarks>
    Public Function Slope(ByVal caller As ExpressionEvaluator,
                          ByVal parameterArray As TokenArray) As Token
        Dim averageX As Double = 0.0
        Dim averageXY As Double = 0.0
        Dim numberOfPairs As Double
        Dim y As Double
        Dim x As Double
        Dim slopeValue As Double = 0.0
        Dim averageY As Double = 0.0
        Dim averageXX As Double = 0.0

        averageY = 0.0
        averageXX = 0.0
        ' An odd count is rejected and marks the last parameter. An empty list passes this
        ' check and ends in 0/0 = NaN.
        If parameterArray.Count Mod 2 = 1 Then
            Throw New FunctionException(FunctionExceptionType.OddNumberOfParametersNotAllowed, parameterArray(parameterArray.Count - 1))
        End If
        numberOfPairs = parameterArray.Count \ 2
        For index As Integer = 0 To parameterArray.Count - 2 Step 2
            x = parameterArray(index).GetNumber(caller.NumberFormat)
            y = parameterArray(index + 1).GetNumber(caller.NumberFormat)
            averageX += x
            averageY += y
            averageXY += x * y
            averageXX += x * x
        Next
        ' This is the least-squares slope (n·Σxy − Σx·Σy) / (n·Σxx − (Σx)²). For the data
        ' 1,20, 2,25, 3,28 it gives (462 − 438) / 6 = 4. Equal x values make the denominator
        ' 0.
        slopeValue = (numberOfPairs * averageXY - averageX * averageY) / (numberOfPairs * averageXX - averageX * averageX)
        Return New Token(slopeValue)
    End Function 'Slope

    ''' <summary>
    ''' Returns the standard deviation given a set of values. The standard deviation is calculated
    ''' directly from the values issuing from a sampling.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' The formula for the standard deviation is:
    ''' <code>
    '''                ____________________________________
    '''               /   -----      -----      -----
    '''              / n( E(i*i)) - ( E(i) ) * ( E(i) )
    '''             \/______________________________________
    '''                     n * ( n - 1 ) 
    ''' </code>
    ''' </remarks>
    Public Function StDev(ByVal caller As ExpressionEvaluator,
                          ByVal parameterArray As TokenArray) As Token
        Dim sum As Double = 0.0
        Dim sumSquares As Double = 0.0
        Dim value As Double
        Dim n As Integer
        Dim standardDeviation As Double

        ' This computes the sample deviation. For 2, 4, 4, 4, 5, 5, 7, 9: n=8, Σ=40 and
        ' Σ²=232, so (1856 − 1600) / 56 ≈ 4.571, whose square root is ≈ 2.138. A single value
        ' gives 0/0, so the result is NaN.
        n = parameterArray.Count
        For Each parameter As Token In parameterArray
            value = parameter.GetNumber(caller.NumberFormat)
            sum += value
            sumSquares += value * value
        Next
        standardDeviation = System.Math.Sqrt((n * sumSquares - sum * sum) / (n * (n - 1)))
        Return New Token(standardDeviation)
    End Function 'StDev

    ''' <summary>
    ''' Returns the standard deviation of the population.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' The formula for the standard deviation of the population is:
    ''' <code>
    '''                ____________________________________
    '''               /   -----      -----      -----
    '''              / n( E(i*i)) - ( E(i) ) * ( E(i) )
    '''             \/______________________________________
    '''                           n * n
    ''' </code>
    ''' </remarks>
    Public Function StDevP(ByVal caller As ExpressionEvaluator,
                           ByVal parameterArray As TokenArray) As Token
        Dim sum As Double = 0.0
        Dim sumSquares As Double = 0.0
        Dim value As Double
        Dim n As Integer
        Dim standardDeviation As Double

        ' For the same data, 256 / 64 = 4, whose square root is 2. An empty list gives 0/0 =
        ' NaN.
        n = parameterArray.Count
        For Each parameter As Token In parameterArray
            value = parameter.GetNumber(caller.NumberFormat)
            sum += value
            sumSquares += value * value
        Next
        standardDeviation = System.Math.Sqrt((n * sumSquares - sum * sum) / (n * n))
        Return New Token(standardDeviation)
    End Function 'StDevP

    ''' <summary>
    ''' Sums a set of parameters.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    ''' <remarks>
    ''' This function should take and sum n parameters >= 1.
    ''' </remarks>
    Public Function Sum(ByVal caller As ExpressionEvaluator,
                        ByVal parameterArray As TokenArray) As Token
        Dim total As Double = 0.0
        Dim n As Integer

        ' An empty list returns 0.
        n = parameterArray.Count
        For Each parameter As Token In parameterArray
            total += parameter.GetNumber(caller.NumberFormat)
        Next
        Return New Token(total)
    End Function 'Sum

    ''' <summary>
    ''' Converts a string into all lowercase.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    Public Function LCase(ByVal caller As ExpressionEvaluator,
                          ByVal parameterArray As TokenArray) As Token
        ' Casing follows caller.CultureInfo, so a Turkish culture maps "i" to "İ". The format
        ' functions use the thread or invariant culture instead.
        Return New Token(parameterArray(0).GetString(caller.NumberFormat).ToLower(caller.CultureInfo))
    End Function 'LCase

    ''' <summary>
    ''' Converts a string into all uppercase.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    Public Function UCase(ByVal caller As ExpressionEvaluator,
                          ByVal parameterArray As TokenArray) As Token
        Return New Token(parameterArray(0).GetString(caller.NumberFormat).ToUpper(caller.CultureInfo))
    End Function 'UCase

    ''' <summary>
    ''' Converts a string to an uppercase first letter followed by lowercase letters.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    Public Function PCase(ByVal caller As ExpressionEvaluator,
                          ByVal parameterArray As TokenArray) As Token
        Dim value As String
        Dim firstLetter As String

        ' The whole string is uppercased first, so a one-character string ends up uppercase.
        ' Only the first character of the whole string stays capital: "hELLO wORLD" becomes
        ' "Hello world".
        value = parameterArray(0).GetString(caller.NumberFormat).ToUpper(caller.CultureInfo)
        If value.Length > 1 Then
            firstLetter = value.Substring(0, 1)
            value = firstLetter & value.Substring(1).ToLower(caller.CultureInfo)
        End If
        Return New Token(value)
    End Function 'PCase

    ''' <summary>
    ''' Trimms a string of spaces and tabs on both ends and returns result.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    Public Function Trim(ByVal caller As ExpressionEvaluator,
                         ByVal parameterArray As TokenArray) As Token
        Dim chars() As Char

        ' One parameter trims spaces and tabs. A second parameter makes each of its characters
        ' a trim character, so "x--" with "-" gives "x". An empty second string makes
        ' String.Trim remove white space. More parameters raise an error with no marked
        ' position.
        Select Case parameterArray.Count
            Case 1
                chars = New Char() {" "c, Chr(9)}
            Case 2
                chars = parameterArray(1).GetString(caller.NumberFormat).ToCharArray
            Case Else
                Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TooManyFunctionParameters)
        End Select
        Return New Token(parameterArray(0).GetString(caller.NumberFormat).Trim(chars))
    End Function 'Trim

    ''' <summary>
    ''' Trimms a string of spaces and tabs on the left hand side and returns result.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    Public Function LTrim(ByVal caller As ExpressionEvaluator,
                          ByVal parameterArray As TokenArray) As Token
        Dim chars() As Char

        ' Uses the same parameter rules as Trim, but only the start of the string is trimmed.
        Select Case parameterArray.Count
            Case 1
                chars = New Char() {" "c, Chr(9)}
            Case 2
                chars = parameterArray(1).GetString(caller.NumberFormat).ToCharArray
            Case Else
                Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TooManyFunctionParameters)
        End Select
        Return New Token(parameterArray(0).GetString(caller.NumberFormat).TrimStart(chars))
    End Function 'LTrim

    ''' <summary>
    ''' Trimms a string of spaces and tabs on the right hand side and returns result.
    ''' </summary>
    ''' <param name="caller">Specifies the calling expression evaluator object.</param>
    ''' <param name="parameterArray">Specifies the array of parameter Tokens.</param>
    Public Function RTrim(ByVal caller As ExpressionEvaluator,
                          ByVal parameterArray As TokenArray) As Token
        Dim chars() As Char

        ' Uses the same parameter rules as Trim, but only the end of the string is trimmed.
        Select Case parameterArray.Count
            Case 1
                chars = New Char() {" "c, Chr(9)}
            Case 2
                chars = parameterArray(1).GetString(caller.NumberFormat).ToCharArray
            Case Else
                Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.TooManyFunctionParameters)
        End Select
        Return New Token(parameterArray(0).GetString(caller.NumberFormat).TrimEnd(chars))
    End Function 'RTrim

End Module
