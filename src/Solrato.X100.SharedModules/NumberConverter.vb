' Parses user-entered number strings against the current culture's separators.
' VerifyRegionalSettings copies the numeric and currency separators into shared fields, throws
' NumberConversionException when they clash, and then sets _initializing. String2Double and
' String2Integer call it only while _initializing is False, so the separators are captured once,
' and a later culture change is not seen unless VerifyRegionalSettings is called again. Both
' parsers reject grouped digits, turn a trailing scale letter into an exponent, and rethrow
' conversion failures as NumberConversionException. String2Single narrows the result of
' String2Double.
#Region " NumberFormatter "

Public Class NumberConverter
    Private Shared _decimalSeparator As String
    Private Shared _thousandSeparator As String
    Private Shared _monataryDecimcalSeparator As String
    Private Shared _monataryThousandSeparator As String
    Private Shared _separatorConflict As Boolean
    ''' <summary>
    ''' True once VerifyRegionalSettings has passed every check. While it is True, the parsers skip
    ''' the check.
    ''' </summary>
    Private Shared _initializing As Boolean

    ''' <summary>
    ''' Reports a problem by throwing, so True is the only value it returns. After a throw
    ''' _initializing stays False, so each later parse runs the check again and throws again.
    ''' </summary>
    Public Shared Function VerifyRegionalSettings() As Boolean
        _decimalSeparator = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        _thousandSeparator = System.Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator
        _monataryDecimcalSeparator = System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
        _monataryThousandSeparator = System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyGroupSeparator

        ' The numeric and currency decimal separators must match. The checks that follow require
        ' each group separator to differ from both decimal separators.
        If _decimalSeparator.Equals(_monataryDecimcalSeparator) = False Then
            Throw (New NumberConversionException(NumberConversionExceptionType.DecimalSeparatorCharacterConflict))

        End If
        If _thousandSeparator.Equals(_decimalSeparator) = True Then
            Throw (New NumberConversionException(NumberConversionExceptionType.InvalidNumericDigitGroupingCharacter))
        End If
        If _monataryDecimcalSeparator.Equals(_monataryThousandSeparator) = True Then
            Throw (New NumberConversionException(NumberConversionExceptionType.InvalidCurrencyDigitGroupingCharacter))
        End If
        If _monataryThousandSeparator.Equals(_decimalSeparator) = True Then
            Throw (New NumberConversionException(NumberConversionExceptionType.InvalidCurrencyDigitGroupingCharacter))
        End If
        If _thousandSeparator.Equals(_monataryDecimcalSeparator) = True Then
            Throw (New NumberConversionException(NumberConversionExceptionType.InvalidNumericDigitGroupingCharacter))
        End If


        _initializing = True
        Return True
    End Function

	''' ----------------------------------------------------------------------------
	''' <summary>
	''' Returns a string as double value, aware of thousand separators and currency symbols.
	''' </summary>
	''' <param name="value">String value.</param>
	''' <param name="regionalDecimalSeparator">True if defined by region, False if '.'</param>
	''' <returns>Double value.</returns>
	''' ----------------------------------------------------------------------------
	Public Shared Function String2Double(ByVal value As String, Optional ByVal regionalDecimalSeparator As Boolean = True) As Double
		If _initializing = False Then
			VerifyRegionalSettings()
		End If

		Dim MyDouble As Double
		' When regionalDecimalSeparator is False, the input uses '.' as its decimal point, and
		' only the first '.' is replaced in place by the culture's separator. In a culture with
		' ',' for decimals and '.' for grouping, '1.5' becomes '1,5', while '1.000.5' still holds
		' a '.' and is rejected as grouped.
		If Not regionalDecimalSeparator Then
			Dim decimal_pos As Integer = InStr(value, ".")
			If decimal_pos > 0 Then
				Mid(value, decimal_pos, 1) = _decimalSeparator
			End If
		End If
		value = Trim(value)
		' A group separator is rejected rather than removed. For example, '1,000' throws
		' DigitGroupSeparatorFound in a culture that groups with ','.
		If InStr(value, _thousandSeparator) > 0 Then
			Throw New NumberConversionException(NumberConversionExceptionType.DigitGroupSeparatorFound)
		End If

		Dim decimal_pos_idx As Integer
		If _separatorConflict = True Then
			If _decimalSeparator <> _monataryDecimcalSeparator Then
				If InStr(value, _monataryDecimcalSeparator) > 0 Then
					Throw (New NumberConversionException(NumberConversionExceptionType.InvalidStringValue))
				End If
			End If
			decimal_pos_idx = InStr(value, _decimalSeparator)
			While decimal_pos_idx > 0
				Mid(value, decimal_pos_idx, 1) = _monataryDecimcalSeparator
				decimal_pos_idx = InStr(decimal_pos_idx + 1, value, _decimalSeparator)
			End While


			If InStr(value, _monataryThousandSeparator) > 0 Then
				Throw (New NumberConversionException(NumberConversionExceptionType.InvalidStringValue))
			End If
		End If

		' A non-digit last character is read as a case-sensitive scale letter and replaced by an
		' exponent. For example, '4.7k' becomes '4.7e+3' (4700), '10m' becomes '10e-3' (0.01), and
		' 'M' means 1e6. Any other character is put back for CDbl to accept or reject.
		Dim LastPart As String = Right(value, 1)
		' asuming that only the scale specifier is used.
		If LastPart.Length > 0 AndAlso IsNumeric(LastPart) = False Then
			'--------------
			' Take out the last character so that the string can be converted
			'-----
			value = Left(value, Len(value) - 1)
			Select Case LastPart
				Case "a"
					value = value & "e-18"
				Case "f"
					value = value & "e-15"
				Case "p"
					value = value & "e-12"
				Case "n"
					value = value & "e-9"
				Case "u"
					value = value & "e-6"
				Case "m"
					value = value & "e-3"
				Case "k"
					value = value & "e+3"
				Case "M"
					value = value & "e+6"
				Case "G"
					value = value & "e+9"
				Case "T"
					value = value & "e+12"
				Case Else
					value = value & LastPart
			End Select
		End If
		Try

			' CDbl parses using the current culture. Any failure is rethrown as
			' InvalidStringValue, and the original exception is not kept.
			MyDouble = CDbl(value)
		Catch ex As Exception
			Throw (New NumberConversionException(NumberConversionExceptionType.InvalidStringValue))
		End Try

		Return (MyDouble)
	End Function

	''' ----------------------------------------------------------------------------
	''' <summary>
	''' Returns a string as single value, aware of thousand separators and currency symbols.
	''' </summary>
	''' <param name="value">String value.</param>
	''' <param name="regionalDecimalSeparator">True if defined by region, False if '.'</param>
	''' <returns>Single value.</returns>
	''' ----------------------------------------------------------------------------
	Public Shared Function String2Single(ByVal value As String, Optional ByVal regionalDecimalSeparator As Boolean = True) As Single
		' Goes through String2Double, so the same separator and suffix rules apply. Converting to
		' Single keeps only about seven significant digits.
		Return CSng(String2Double(value, regionalDecimalSeparator))
	End Function

	''' ----------------------------------------------------------------------------
	''' <summary>
	''' Returns a string as integer value, aware of thousand separators and currency symbols.
	''' </summary>
	''' <param name="Value">String value.</param>
	''' <returns>Integer value.</returns>
	''' ----------------------------------------------------------------------------
	Public Shared Function String2Integer(ByVal Value As String) As Integer

		Dim MyInteger As Integer

		If _initializing = False Then
			VerifyRegionalSettings()
		End If

		' An empty or blank string is rejected here before the suffix step.
		Value = Trim(Value)
		If Value.Equals("") = True Then
			Throw (New NumberConversionException(NumberConversionExceptionType.InvalidStringValue))
		End If

		' Both the numeric and the currency group separators are rejected.
		If InStr(Value, _thousandSeparator) > 0 Or InStr(Value, _monataryThousandSeparator) > 0 Then
			Throw (New NumberConversionException(NumberConversionExceptionType.DigitGroupSeparatorFound))
		End If

		' Only k, M and G are scale letters here. So '2k' becomes '2e+3', and '3G' becomes '3e+9',
		' which exceeds the Integer range and ends as the Overflow type. Other letters, such as
		' 'm', are put back for CInt to accept or reject.
		Dim LastPart As String = Right(Value, 1)

		If IsNumeric(LastPart) = False Then
			'--------------
			' Take out the last character so that the string can be converted
			'-----
			Value = Left(Value, Len(Value) - 1)
			Select Case LastPart
				Case "k"
					Value = Value & "e+3"
				Case "M"
					Value = Value & "e+6"
				Case "G"
					Value = Value & "e+9"
				Case Else
					Value = Value & LastPart
			End Select
		End If
		Try
			MyInteger = CInt(Value)
		Catch ex As OverflowException
			Throw (New NumberConversionException(NumberConversionExceptionType.Overflow))
		Catch ex As Exception
			Throw (New NumberConversionException(NumberConversionExceptionType.InvalidStringValue))
		End Try

		Return (MyInteger)
	End Function

End Class

#End Region
