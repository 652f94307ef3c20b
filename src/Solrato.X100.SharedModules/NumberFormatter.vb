Imports System.Text
Imports System.Globalization

#Region " NumberFormatter "

''' <summary>
''' Formats doubles as text using the given NumberFormatInfo, or the current culture when none is
''' passed. The digit-based methods return infinity and NaN prefixed with '#'.
''' </summary>
Public Class NumberFormatter

    ''' <summary>
    ''' Format a number to a fixed number of decimals.
    ''' </summary>
    ''' <param name="value">The value to be formatted.</param>
    ''' <param name="numberOfDecimals">The number of decimals to use.</param>
    ''' <returns>Returns a formatted string.</returns>
    Public Shared Function FormatDecimals(value As Double, numberOfDecimals As Integer, Optional numberFormatInfo As NumberFormatInfo = Nothing) As String
        If (numberFormatInfo Is Nothing) Then
            numberFormatInfo = NumberFormatInfo.CurrentInfo
        End If

        ' The pattern keeps at least one integer digit and exactly numberOfDecimals places,
        ' rounded. 3.14159 with 2 gives "3.14". With 0 the pattern is "0.", which prints no
        ' separator.
        Dim formatString As String = "0." + New String("0"c, numberOfDecimals)
        Return value.ToString(formatString, numberFormatInfo)
    End Function

    ''' <summary>
    ''' Format a number so that it contains a given number of significant digits.
    ''' </summary>
    ''' <param name="number">The value to be formatted.</param>
    ''' <param name="numberOfSignificantDigits">The number of significant digits to use.</param>
    ''' <param name="numberFormatInfo">The culture specific info to use when writing the number. If NULL then the current culture is used.</param>
    Public Shared Function FormatToSignificantDigits(number As Double, numberOfSignificantDigits As Integer, Optional numberFormatInfo As NumberFormatInfo = Nothing) As String
        ' Limited to 15, the number of decimal digits a Double keeps reliably.
        If (numberOfSignificantDigits < 1 OrElse numberOfSignificantDigits > 15) Then
            Throw (New NumberFormatterException(NumberFormatterExceptionType.InvalidNumberOfDigits))
        End If

        If (numberFormatInfo Is Nothing) Then
            numberFormatInfo = NumberFormatInfo.CurrentInfo
        End If

        Dim formattedNumber As String
        If (Double.IsInfinity(number) OrElse (Double.IsNaN(number))) Then
            formattedNumber = "#" + number.ToString(numberFormatInfo)
        Else
            Dim numberExponent As Integer

            If (number = 0.0) Then
                numberExponent = 0
            Else
                ' The exponent is floor(log10|x|): 1234 gives 3 and 0.05 gives -2.
                numberExponent = CInt(Int(System.Math.Log10(System.Math.Abs(number))))
            End If

            ' Values from 1 up to 10^digits are written in fixed notation, with decimals filling
            ' the remaining digits. 12.3456 with 4 digits has exponent 1 and pattern "0.00",
            ' giving "12.35".
            If (numberExponent >= 0 AndAlso System.Math.Abs(number) >= 0 AndAlso System.Math.Abs(number) <= System.Math.Pow(10, numberOfSignificantDigits)) Then
                Dim formatString As String
                If numberOfSignificantDigits <= (numberExponent + 1) Then
                    formatString = "0"
                Else
                    formatString = "0." + New String("0"c, numberOfSignificantDigits - numberExponent - 1)
                End If
                formattedNumber = number.ToString(formatString, numberFormatInfo)
            ElseIf (numberExponent < 0 AndAlso numberExponent >= -3) Then
                Dim formatNumberDefault As String = "0." + New String("0"c, -numberExponent + numberOfSignificantDigits - 1)
                formattedNumber = number.ToString(formatNumberDefault, numberFormatInfo)
            Else
                ' All other values use E notation with digits-1 decimals. The exponent sign is
                ' kept and its leading zeros are trimmed, so "1.23E+005" becomes "1.23E+5". An
                ' all-zero exponent is padded back to "0".
                Dim formatNumberDefault = [String].Format("E{0}", numberOfSignificantDigits - 1)
                Dim eNotationString = number.ToString(formatNumberDefault, numberFormatInfo)
                Dim idx As Integer = eNotationString.IndexOf("E"c)
                Dim expression As String = eNotationString.Substring(0, idx + 2)
                Dim numberString As String = eNotationString.Substring(idx + 2).TrimStart("0"c).PadLeft(1, "0"c)
                formattedNumber = expression + numberString
            End If
        End If

        Return formattedNumber
    End Function

    ''' <summary>
    ''' Format a number so that it has a max number of significant digits. 
    ''' No decimals will be shown if the number is a whole number and
    ''' the decimals (if any) are truncated
    ''' </summary>
    ''' <param name="number">The value to be formatted.</param>
    ''' <param name="maxDigits">The number og digits that are significant (the decimals).</param>
    ''' <param name="numberFormatInfo">The culture specific info to use when writing the number. If NULL then the current culture is used.</param>
    Public Shared Function FormatToMaxDigits(number As Double, maxDigits As Integer, Optional numberFormatInfo As NumberFormatInfo = Nothing) As String
        If (numberFormatInfo Is Nothing) Then
            numberFormatInfo = NumberFormatInfo.CurrentInfo
        End If

        If (Double.IsInfinity(number) OrElse (Double.IsNaN(number))) Then
            Return "#" + number.ToString(numberFormatInfo)
        Else
            ' Reuses the significant-digit formatting, so maxDigits must also lie between 1 and
            ' 15.
            Dim stringValue As String = FormatToSignificantDigits(number, maxDigits, numberFormatInfo)

            ' Zeros are trimmed only when a decimal separator is present, so whole numbers like
            ' "1200" keep theirs. In E notation only the mantissa is trimmed: "1.500E+7" becomes
            ' "1.5E+7".
            If (stringValue.IndexOf(numberFormatInfo.NumberDecimalSeparator) >= 0) Then
                ' Remove ending zeroes:
                Dim idx As Integer = stringValue.IndexOf("E"c)
                Dim exponentString As String = ""
                Dim texStr As String
                If idx > 0 Then
                    ' Process mantissa separately:
                    exponentString = stringValue.Substring(idx)
                    texStr = stringValue.Substring(0, idx)
                Else
                    ' No separate processing of exponent
                    texStr = stringValue
                End If

                While (texStr.EndsWith("0"))
                    texStr = texStr.Substring(0, texStr.Length - 1)
                End While

                ' Remove ending dot:
                If (texStr.EndsWith(numberFormatInfo.NumberDecimalSeparator)) Then
                    texStr = texStr.Substring(0, texStr.Length - 1)
                End If

                ' Combine adjusted mantissa and exponent:
                stringValue = texStr + exponentString
            End If

            Return stringValue
        End If
    End Function

    ''' <summary>
    ''' Format a number to a string compliant to the 'Engineering format' similar to scientific format, but with exponents divisible by 3
    ''' </summary>
    ''' <param name="number">The value to be formatted.</param>
    ''' <param name="numberOfDigits">The total number of digits that are significant (i.e. mantissa plus decimals, excluding sign and exponent).</param>
    ''' <param name="removeEndingZeros">If true, the 'removeEndingZeroes' method will be applied to the result. This may affect that the total number of significant digits is less than the number of digits specified</param>
    ''' <param name="numberFormatInfo">The culture specific info to use when writing the number. If NULL then the current culture is used.</param>
    Public Shared Function FormatToEngineeringFormat(number As Double, numberOfDigits As Integer, removeEndingZeros As Boolean, Optional numberFormatInfo As NumberFormatInfo = Nothing) As String
        ' At least 3 digits are required, because an engineering mantissa can have up to three
        ' integer digits.
        If (numberOfDigits < 3 OrElse numberOfDigits > 15) Then
            Throw (New NumberFormatterException(NumberFormatterExceptionType.InvalidNumberOfDigits))
        End If

        If (numberFormatInfo Is Nothing) Then
            numberFormatInfo = NumberFormatInfo.CurrentInfo
        End If

        Dim formattedNumber As String
        If (Double.IsInfinity(number) OrElse (Double.IsNaN(number))) Then
            formattedNumber = "#" + number.ToString(numberFormatInfo)
        Else

            Dim numberExponent As Integer
            If (number = 0.0) Then
                numberExponent = 0
            Else
                numberExponent = CInt(Int(System.Math.Log10(System.Math.Abs(number))))
            End If

            If (numberExponent >= 0 AndAlso System.Math.Abs(number) >= 0 AndAlso System.Math.Abs(number) <= System.Math.Pow(10, numberOfDigits)) Then
                Dim formatString As String
                If numberOfDigits <= (numberExponent + 1) Then
                    formatString = "0"
                Else
                    formatString = "0." + New String("0"c, numberOfDigits - numberExponent - 1)
                End If
                formattedNumber = number.ToString(formatString, numberFormatInfo)
                If (removeEndingZeros) Then
                    formattedNumber = ZapEndingZeros(formattedNumber, numberFormatInfo)
                End If
            ElseIf (numberExponent < 0 AndAlso numberExponent >= -1) Then
                Dim formatNumberDefault As String = "0." + New String("0"c, -numberExponent + numberOfDigits - 1)
                formattedNumber = number.ToString(formatNumberDefault, numberFormatInfo)
                If (removeEndingZeros) Then
                    formattedNumber = ZapEndingZeros(formattedNumber, numberFormatInfo)
                End If
            Else
                ' Rounds the exponent down to a multiple of 3, including for negatives. In VB, -5
                ' Mod 3 is -2; that is corrected to 1, giving -6.
                Dim modx As Int32 = numberExponent Mod 3
                If modx < 0 Then
                    modx = 3 + modx
                End If
                numberExponent = numberExponent - modx
                Dim d As Double = number * System.Math.Pow(10, -numberExponent)
                ' The ceiling of log10 counts integer digits. 0.0000456 scales to d = 45.6, which
                ' gives 2, and with 4 digits the pattern "00.00" yields "45.60E-6".
                Dim srcNumberOfIntegerDigits As Int32 = CInt(System.Math.Ceiling(System.Math.Log10(System.Math.Abs(d))))
                Dim formatNumberDefault As String = New String("0"c, System.Math.Max(1, srcNumberOfIntegerDigits)) + "." + New String("0"c, System.Math.Max(0, numberOfDigits - srcNumberOfIntegerDigits))

                formattedNumber = d.ToString(formatNumberDefault, numberFormatInfo)
                If (removeEndingZeros) Then
                    formattedNumber = ZapEndingZeros(formattedNumber, numberFormatInfo)
                End If
                ' The exponent is separated from the number with a plus sign if >= 0, and no separator if < 0
                Dim sb As New StringBuilder(formattedNumber, 32)
                sb.Append("E"c)
                If (numberExponent >= 0) Then
                    sb.Append("+"c)
                End If
                sb.Append(numberExponent.ToString("0"))
                formattedNumber = sb.ToString()
            End If
        End If

        Return formattedNumber
    End Function

    ''' <summary>
    ''' Strips trailing zeros and then a bare separator, but only when the separator comes after the
    ''' first character. "2.500" becomes "2.5" and "3.00" becomes "3".
    ''' </summary>
    Private Shared Function ZapEndingZeros(numberString As String, numberFormatInfo As NumberFormatInfo) As String
        If (numberString.IndexOf(numberFormatInfo.NumberDecimalSeparator) <= 0) Then
            Return numberString
        End If
        While (numberString.EndsWith("0"))
            numberString = numberString.Substring(0, numberString.Length - 1)
        End While

        ' Remove ending dot:
        If (numberString.EndsWith(numberFormatInfo.NumberDecimalSeparator)) Then
            numberString = numberString.Substring(0, numberString.Length - 1)
        End If
        Return numberString
    End Function


End Class

#End Region
