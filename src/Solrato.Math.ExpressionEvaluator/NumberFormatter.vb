Imports System.Globalization
Imports System.Text

''' <summary>
''' Shared helpers that turn doubles into display text. Infinity and NaN always come back as "#"
''' followed by the culture's own text for them.
''' </summary>
Public Class NumberFormatter

    ''' <summary>
    ''' Formats the string to the specified significant digits.
    ''' </summary>
    ''' <remarks>
    ''' If the number contains more the the specified digits then it is rounded
    ''' to the significant number.
    ''' </remarks>
    ''' <param name="number">The value to format.</param>
    ''' <param name="numberOfSignificantDigits">The number of significant digits.</param>
    ''' <returns>The number formatted as string.</returns>
    Overloads Shared Function FormatToSignificantDigits(ByVal number As Double, ByVal numberOfSignificantDigits As Integer, Optional ByVal numberFormatInfo As NumberFormatInfo = Nothing) As String
        ' Check if the requested digit is in a valid range
        If numberOfSignificantDigits < 1 OrElse numberOfSignificantDigits > 15 Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.InvalidNumberOfDigits)
        End If
        If numberFormatInfo Is Nothing Then
            numberFormatInfo = System.Globalization.NumberFormatInfo.CurrentInfo
        End If

        ' The digit range is checked first, so an invalid digit count throws even for NaN or
        ' Infinity.
        If [Double].IsInfinity(number) OrElse [Double].IsNaN(number) Then Return "#" & number.ToString(numberFormatInfo)

        Dim orderOfMagnitude As Integer
        ' Zero needs its own case because Log10(0) is negative infinity, which CInt cannot
        ' convert.
        If number = 0.0 Then
            orderOfMagnitude = 0
        Else
            ' Int rounds down, giving floor(log10|x|): 1234.5 gives 3, and 0.00456 gives -3.
            orderOfMagnitude = CInt(Int(System.Math.Log10(System.Math.Abs(number))))
        End If
        Dim format As String

        ' Fixed notation is used for |x| from 1 up to 10^digits. The integer part is never
        ' shortened: 1234.5 with 6 digits gives "1234.50", and with 3 digits the format "0" gives
        ' "1235".
        If (orderOfMagnitude >= 0) AndAlso (System.Math.Abs(number) >= 0.0) AndAlso (System.Math.Abs(number) <= (10 ^ numberOfSignificantDigits)) Then
            If numberOfSignificantDigits <= (orderOfMagnitude + 1) Then
                format = "0"
            Else
                format = "0." & New String("0"c, numberOfSignificantDigits - orderOfMagnitude - 1)
            End If
            Return number.ToString(format, numberFormatInfo)
        ElseIf (orderOfMagnitude < 0) AndAlso (orderOfMagnitude >= -3) Then
            format = "0." & New String("0"c, -orderOfMagnitude + numberOfSignificantDigits - 1)
            Return number.ToString(format, numberFormatInfo)
        Else
            ' Exponent form. .NET writes a padded exponent such as "1.23E+006". The text is kept
            ' up to and including the exponent sign, and its exponent without padding is appended,
            ' so 1234567 with 3 digits gives "1.23E+6".
            format = String.Format("E{0}", numberOfSignificantDigits - 1)
            Dim mant As String
            Dim expd As String = number.ToString(format, numberFormatInfo)
            Dim e As Integer = expd.IndexOf("E"c)
            mant = expd.Substring(0, e + 2)
            Return mant + CInt(expd.Substring(e + 2)).ToString()
        End If
    End Function

    ''' <summary>
    ''' Formats a number for use in UI to no more than the specified number of digits
    ''' </summary>
    ''' <param name="number">The number to be formatted</param>
    ''' <param name="maxDigits">The maximum number of digits, inclusive of digits before and after the decimal point</param>
    ''' <param name="numberFormatInfo">The number format information to use for formatting such as the decimal and thousands separators, and localization support. The current format info is used if a value of Nothing is presented</param>
    ''' <returns>The number formatted as a string</returns>
    ''' <remarks>This routine supports localization of the decimal and thousands separators using the Current Culture by default.</remarks>
    Overloads Shared Function FormatToMaxDigits(ByVal number As Double, ByVal maxDigits As Integer, Optional ByVal numberFormatInfo As NumberFormatInfo = Nothing) As String
        Dim formattedNumber As String
        Dim decimalPosition As Integer

        If numberFormatInfo Is Nothing Then
            numberFormatInfo = System.Globalization.NumberFormatInfo.CurrentInfo
        End If

        If [Double].IsInfinity(number) OrElse [Double].IsNaN(number) Then Return "#" & number.ToString(numberFormatInfo)

        ' maxDigits is passed straight through, so it must also lie in 1..15.
        formattedNumber = NumberFormatter.FormatToSignificantDigits(number, maxDigits, numberFormatInfo)
        decimalPosition = formattedNumber.IndexOf(numberFormatInfo.NumberDecimalSeparator)
        ' Without a decimal separator the zeros are integer digits, so "1200" is returned
        ' unchanged.
        If decimalPosition >= 0 Then
            ' strip training zeros
            Dim ePosition As Integer = formattedNumber.IndexOf("E"c)
            Dim scientificFormat As String = Nothing
            Dim mantissa As String
            ' The exponent is set aside first because it may end in zeros. Otherwise "1.50E+20"
            ' would lose the exponent's 0 and read "1.50E+2"; split first, it becomes "1.5E+20".
            If ePosition > 0 Then
                ' In the case of scientific formats, strip off exponent (e.g. E-004)
                ' before stripping training zeros
                scientificFormat = formattedNumber.Substring(ePosition)
                mantissa = formattedNumber.Substring(0, ePosition)
            Else
                mantissa = formattedNumber
            End If
            While mantissa.EndsWith("0")
                mantissa = mantissa.Substring(0, mantissa.Length - 1)
            End While
            ' Drops a dangling separator, so "2.000" becomes "2".
            If mantissa.EndsWith(numberFormatInfo.NumberDecimalSeparator) Then
                mantissa = mantissa.Substring(0, mantissa.Length - 1)
            End If
            formattedNumber = mantissa + scientificFormat
        End If
        Return formattedNumber
    End Function

    ''' <summary>
    ''' Formats a number in engineering format to the specified number of digits and removes any trailing zeros and trailing period
    ''' </summary>
    ''' <param name="number">The number to be formatted.</param>
    ''' <param name="numberOfDigits">The number of digits, inclusive of digits before and after the decimal point.</param>
    ''' <param name="numberFormatInfo">The number format information to use for formatting such as the decimal and thousands separators, and localization support. The current format info is used if a value of Nothing is presented</param>
    ''' <returns>The number formatted as a string</returns>
    Overloads Shared Function FormatToEngineeringFormat(ByVal number As Double, ByVal numberOfDigits As Integer, ByVal removeEndingZeros As Boolean, Optional ByVal numberFormatInfo As NumberFormatInfo = Nothing) As String

        ' Check if the requested digit is in a valid range
        If numberOfDigits < 3 OrElse numberOfDigits > 15 Then
            Throw New ExpressionEvaluatorException(ExpressionEvaluatorExceptionType.InvalidNumberOfDigits)
        End If

        If numberFormatInfo Is Nothing Then
            numberFormatInfo = System.Globalization.NumberFormatInfo.CurrentInfo
        End If

        '  "Infinity" and "NaN" may be acceptable output for debugging, but otherwise we like a 
        '  better user-friendly way to display these. Which, at the moment, we don't have.
        If [Double].IsInfinity(number) OrElse [Double].IsNaN(number) Then Return "#" & number.ToString(numberFormatInfo)

        Dim orderOfMagnitude As Integer
        If number = 0.0 Then
            orderOfMagnitude = 0
        Else
            orderOfMagnitude = CInt(Int(System.Math.Log10(System.Math.Abs(number))))
        End If
        Dim format As String
        Dim stringValue As String

        ' Can this be formatted as a simple number instead of an exponential number, i.e.without the "E+nn" part at the end?
        If (orderOfMagnitude >= 0) AndAlso (System.Math.Abs(number) >= 0.0) AndAlso (System.Math.Abs(number) <= (10 ^ numberOfDigits)) Then
            If numberOfDigits <= orderOfMagnitude + 1 Then
                format = "0"
            Else
                format = "0." & New String("0"c, numberOfDigits - orderOfMagnitude - 1)
            End If

            stringValue = number.ToString(format, numberFormatInfo)
            If removeEndingZeros Then stringValue = ZapEndingZeros(stringValue, numberFormatInfo)
            Return stringValue
        End If

        ' This special case for numbers which the Engineering Format would like represent in the format "0.001234", but which we would
        ' prefer to see as "0.001234012", that is, with the full 9 digits available.
        If (orderOfMagnitude < 0) AndAlso (orderOfMagnitude >= -1) Then
            format = "0." & New String("0"c, -orderOfMagnitude + numberOfDigits - 1)
            stringValue = number.ToString(format, numberFormatInfo)
            If removeEndingZeros Then stringValue = ZapEndingZeros(stringValue, numberFormatInfo)
            Return stringValue
        End If

        ' VB's Mod keeps the sign of the dividend. For order -4, Mod gives -1, which is shifted to
        ' 2, so the exponent drops from -4 to -6, a multiple of 3.
        Dim modValue As Integer = orderOfMagnitude Mod 3 '3 is for "engineering format" mod 3 "E+n"
        If modValue < 0 Then modValue = 3 + modValue

        ' combine the number of digits before the decimal point with the number of decimal places to get the number of significant digits
        orderOfMagnitude -= modValue

        ' Adjust magnitude to the 1<=N<10 range
        Dim adjustedNumber As Double = number * 10 ^ (-orderOfMagnitude)

        ' Worked example: 0.000123 gives order -4, exponent -6 and adjusted value 123, so the
        ' value before "E" lies from 1 up to below 1000. ceil(log10(123)) gives 3 integer digits.
        ' With 5 digits the format is "000.00" and the result is "123.00E-6", or "123E-6" with
        ' zeros removed.
        Dim preDecimalPlaces As Integer = CInt(System.Math.Ceiling(System.Math.Log10(System.Math.Abs(adjustedNumber)))) ' # digits to the left of the decimal
        format = New String("0"c, System.Math.Max(1, preDecimalPlaces)) & "." & New String("0"c, System.Math.Max(0, numberOfDigits - preDecimalPlaces))

        stringValue = adjustedNumber.ToString(format, numberFormatInfo)
        If removeEndingZeros Then stringValue = ZapEndingZeros(stringValue, numberFormatInfo)
        Dim sb As New StringBuilder(stringValue, 32)

        ' add exponent
        sb.Append("E"c)
        ' ToString("0") writes "-" for negative exponents but no sign for positive ones, so "+" is
        ' added by hand.
        If orderOfMagnitude >= 0 Then sb.Append("+"c)
        sb.Append(orderOfMagnitude.ToString("0"))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Sweeps the no longer signficant zeros from the end of the string
    ''' </summary>
    ''' <param name="numberString">the formated number as a string.</param>
    ''' <param name="numberFormatInfo">The number format information</param>
    ''' <returns>The formated number string with the ending zeros removed</returns>
    Private Shared Function ZapEndingZeros(ByVal numberString As String, ByVal numberFormatInfo As NumberFormatInfo) As String
        ' Check if we have a fractional part, otherwise dont alter by-pass this
        If numberString.IndexOf(numberFormatInfo.NumberDecimalSeparator) <= 0 Then Return numberString

        While numberString.EndsWith("0")
            numberString = numberString.Substring(0, numberString.Length - 1)
        End While
        If numberString.EndsWith(numberFormatInfo.NumberDecimalSeparator) Then
            numberString = numberString.Substring(0, numberString.Length - 1)
        End If
        Return numberString
    End Function

End Class
