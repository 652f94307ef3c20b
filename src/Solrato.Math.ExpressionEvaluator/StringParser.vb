' Scans a single string through a cursor (MyCurrentChar) over its character array, reading
' numbers, names and quoted strings one token at a time. Each TryGet method starts at the cursor
' and moves the cursor past what it read only when it succeeds. On failure the cursor stays where
' it was, so the caller can try another kind of token at the same place. Past the end, reads
' return ControlChars.NullChar instead of throwing. Signs and the decimal separator come from the
' NumberFormatInfo given to the constructor and are matched as single characters.
Imports System.Text
Imports System.Globalization

Public Class StringParser
    Implements ICloneable

    Private _string As String
    Private _chars As Char()
    ''' <summary>
    ''' Cursor index. It may exceed _maxIndex, because NextChar keeps incrementing it, and every
    ''' reader treats such a value as end of input.
    ''' </summary>
    Protected MyCurrentChar As Integer
    ''' <summary>
    ''' Last valid index; it is -1 for an empty string, so any cursor counts as past the end.
    ''' </summary>
    Private _maxIndex As Integer
    Private _numberFormat As NumberFormatInfo
    ''' <summary>
    ''' Characters allowed after the first character of a name. It always holds the underscore
    ''' followed by AdditionalValidCharsInNames, and that property's setter keeps the two in step.
    ''' </summary>
    Private _additionalValidNameChars As String = "_."

    Public ReadOnly Property CurrentChar() As Char
        Get
            If MyCurrentChar > _maxIndex Then Return ControlChars.NullChar
            Return _chars(MyCurrentChar)
        End Get
    End Property

    Public ReadOnly Property CurrentCharIndex() As Integer
        Get
            ' Clamped to the last index once the cursor has run past the end; for an empty string
            ' that is -1.
            If MyCurrentChar > _maxIndex Then Return _maxIndex
            Return MyCurrentChar
        End Get
    End Property

    Private _userDefinedNameChars As String = "."
    Public Property AdditionalValidCharsInNames() As String
        Get
            Return _userDefinedNameChars
        End Get
        Set(ByVal value As String)
            ' Nothing is treated as no extra characters, which leaves the underscore as the only
            ' character allowed besides letters and digits.
            If value Is Nothing Then value = ""
            _userDefinedNameChars = value
            _additionalValidNameChars = "_" + _userDefinedNameChars
        End Set
    End Property

    Public Property StringToBeParsed() As String
        Get
            Return _string
        End Get
        Set(ByVal value As String)
            ' A new string rebuilds the character array and the bound, and rewinds the cursor to
            ' 0. The value must not be Nothing, because ToCharArray is called on it.
            _string = value
            _chars = _string.ToCharArray()
            _maxIndex = _string.Length - 1
            MyCurrentChar = 0
        End Set
    End Property

    Public Sub New(ByVal stringValue As String, ByVal numberFormat As NumberFormatInfo)
        _numberFormat = numberFormat
        StringToBeParsed = stringValue
    End Sub

    Public Sub New(ByVal numberFormat As NumberFormatInfo)
        _numberFormat = numberFormat
        StringToBeParsed = ""
    End Sub

    Public Function Clone() As StringParser
        Dim newStringParser As New StringParser(StringToBeParsed, _numberFormat)
        newStringParser.AdditionalValidCharsInNames = AdditionalValidCharsInNames
        ' The cursor is copied after construction because assigning StringToBeParsed in the
        ' constructor resets it to 0. MyCurrentChar is Protected, so this code can reach it on the
        ' new instance.
        newStringParser.MyCurrentChar = MyCurrentChar
        Return newStringParser
    End Function

    Public Sub WindToNonWhiteSpaceChar()
        ' Leaves the cursor on the first non-whitespace character, or just past the end if only
        ' whitespace remains.
        If MyCurrentChar > _maxIndex Then Return
        While Char.IsWhiteSpace(_chars(MyCurrentChar))
            MyCurrentChar += 1
            If MyCurrentChar > _maxIndex Then Exit While
        End While
    End Sub

    Public Function NextChar() As Char
        ' Advances first, then returns the new current character; repeated calls keep moving the
        ' cursor further past the end.
        MyCurrentChar += 1
        If MyCurrentChar > _maxIndex Then Return ControlChars.NullChar
        Return _chars(MyCurrentChar)
    End Function

    Public Function PeekChar(ByVal offset As Integer) As Char
        ' Looks offset characters ahead without moving the cursor; PeekChar(0) equals CurrentChar.
        If MyCurrentChar + offset > _maxIndex Then Return ControlChars.NullChar
        Return _chars(MyCurrentChar + offset)
    End Function

    Public Function IsEndReached() As Boolean
        Return MyCurrentChar > _maxIndex
    End Function

    Public Function TryGetDouble(ByRef value As Double) As Boolean

        If MyCurrentChar > _maxIndex Then Return False

        ' UnScannedIndex marks where the number text starts, PeekIndex walks ahead, and
        ' MyCurrentChar moves only on success.
        Dim currentCharacter As Char = _chars(MyCurrentChar)
        Dim UnScannedIndex As Integer = MyCurrentChar
        Dim PeekIndex As Integer = MyCurrentChar
        Dim hasDecimalSeparator As Boolean = False
        Dim hasDigits As Boolean = False
        Dim wasEndReachedInIntegralPart As Boolean = False

        '
        'Look for a sign.
        '
        If (currentCharacter = _numberFormat.NegativeSign) Or (currentCharacter = _numberFormat.PositiveSign) Then
            ' A lone sign at the end is not a number.
            PeekIndex += 1
            If PeekIndex > _maxIndex Then Return False
        End If

        '
        'Scan the integral part.
        '
        While True
            currentCharacter = _chars(PeekIndex)
            If Char.IsDigit(currentCharacter) Then
                hasDigits = True
            ElseIf currentCharacter = _numberFormat.NumberDecimalSeparator Then
                ' A second separator ends the number if digits were seen, so "1.2.3" reads 1.2 and
                ' leaves the cursor on the second separator. With no digits yet, as in "..",
                ' nothing is read.
                If hasDecimalSeparator Then 'more than one occurence of decimal separator 
                    If hasDigits Then
                        wasEndReachedInIntegralPart = True
                        Exit While
                    End If
                    Return False
                Else
                    hasDecimalSeparator = True
                End If
            ElseIf (currentCharacter = "e"c) Or (currentCharacter = "E"c) Then
                ' An e or E hands over to the exponent scan below without ending the number yet.
                Exit While
            Else
                ' Any other character ends the mantissa; for example, "12.5+x" stops at '+'.
                wasEndReachedInIntegralPart = True
                Exit While
            End If
            PeekIndex += 1
            If (PeekIndex > _maxIndex) Then
                wasEndReachedInIntegralPart = True
                Exit While
            End If
        End While

        If wasEndReachedInIntegralPart Then
            If hasDigits Then
                ' NumberStyles.Float accepts the leading sign, decimal separator and exponent that
                ' this scan allows. For "12.5+x" it parses "12.5" and leaves the cursor on '+'.
                value = [Double].Parse(_string.Substring(UnScannedIndex, PeekIndex - UnScannedIndex), NumberStyles.Float, _numberFormat)
                MyCurrentChar = PeekIndex
                Return True
            Else
                Return False
            End If
        End If

        Dim lastPumpedIndexBeforeExpDesignator As Integer = PeekIndex
        Dim hasValidExponent As Boolean = False

        ' When the e is the last character, as in "12e", only the mantissa 12 is read and the
        ' cursor stays on the e.
        If (PeekIndex >= _maxIndex) Then
            If hasDigits Then
                value = [Double].Parse(_string.Substring(UnScannedIndex, PeekIndex - UnScannedIndex), NumberStyles.Float, _numberFormat)
                MyCurrentChar = PeekIndex
                Return True
            Else
                Return False
            End If
        End If

        '
        'Look for exponent following mantissa.
        '
        PeekIndex += 1
        currentCharacter = _chars(PeekIndex)

        ' An exponent sign is stepped over only if a character follows it. Otherwise it stays
        ' current and, not being a digit, yields no exponent.
        If (currentCharacter = _numberFormat.NegativeSign) Or (currentCharacter = _numberFormat.PositiveSign) Then
            If (PeekIndex < _maxIndex) Then
                PeekIndex += 1
                currentCharacter = _chars(PeekIndex)
            End If
        End If
        While Char.IsDigit(currentCharacter)
            PeekIndex += 1
            hasValidExponent = True
            If (PeekIndex > _maxIndex) Then
                Exit While
            Else
                currentCharacter = _chars(PeekIndex)
            End If
        End While

        ' "1.5e-3*" reads 0.0015 with the cursor on '*'. Without exponent digits, as in "2ex",
        ' only the mantissa 2 is read and the cursor goes back to the e, leaving that text for the
        ' next token. With no mantissa digits, as in "e5" or ".e5", nothing is read.
        If hasDigits And hasValidExponent Then
            value = [Double].Parse(_string.Substring(UnScannedIndex, PeekIndex - UnScannedIndex), NumberStyles.Float, _numberFormat)
            MyCurrentChar = PeekIndex
            Return True
        ElseIf hasDigits Then
            value = [Double].Parse(_string.Substring(UnScannedIndex, lastPumpedIndexBeforeExpDesignator - UnScannedIndex), NumberStyles.Float, _numberFormat)
            MyCurrentChar = lastPumpedIndexBeforeExpDesignator
            Return True
        Else
            Return False
        End If

    End Function

    Public Function TryGetName(ByRef name As String) As Boolean
        Dim UnScannedIndex As Integer = MyCurrentChar
        Dim PeekIndex As Integer = MyCurrentChar

        If MyCurrentChar > _maxIndex Then Return False
        ' A name must start with a letter or an underscore; later characters may also be digits or
        ' any character in _additionalValidNameChars.
        If Not Char.IsLetter(_chars(PeekIndex)) AndAlso _chars(PeekIndex) <> "_"c Then Return False

        PeekIndex += 1

        ' With the default settings, "a.b_1+2" gives the name "a.b_1" and leaves the cursor on
        ' '+'.
        While (PeekIndex <= _maxIndex)
            If Not Char.IsLetterOrDigit(_chars(PeekIndex)) Then
                If (_additionalValidNameChars.Length > 0) AndAlso (_additionalValidNameChars.IndexOf(_chars(PeekIndex)) >= 0) Then
                    '
                    'Do not break
                Else
                    Exit While
                End If
            End If
            PeekIndex += 1
        End While

        name = _string.Substring(UnScannedIndex, PeekIndex - UnScannedIndex)
        MyCurrentChar = PeekIndex
        Return True

    End Function

    Public Function TryGetQuotedString(ByRef stringValue As String) As Boolean

        Dim startIndex As Integer = MyCurrentChar
        Dim PeekIndex As Integer = MyCurrentChar
        Dim sb As New StringBuilder(_maxIndex - MyCurrentChar + 2)

        '
        'Exit if we are already at the end.
        '
        If MyCurrentChar > _maxIndex Then Return False
        ' Only text that starts with a double quote at the cursor is read.
        If _chars(PeekIndex) <> """"c Then Return False

        '
        'Look for the terminating " while discarding double " chars.
        ' 
        PeekIndex += 1
        ' A lone quote at the very end is unterminated, so nothing is read.
        If PeekIndex > _maxIndex Then
            Return False
        Else
            While True
                If (_chars(PeekIndex) = """"c) Then
                    ' A doubled quote stands for one literal quote. A quote in the last position
                    ' cannot be doubled, so it closes the string.
                    If PeekIndex < _maxIndex Then
                        If _chars(PeekIndex + 1) = """"c Then
                            PeekIndex += 1
                            sb.Append(""""c)
                        Else
                            Exit While 'Found terminating double quote.
                        End If
                    Else
                        Exit While 'Found terminating double quote.
                    End If
                Else
                    sb.Append(_chars(PeekIndex))
                End If
                PeekIndex += 1
                ' Running off the end before a closing quote means the string is unterminated: the
                ' text collected so far is discarded and the cursor does not move.
                If PeekIndex > _maxIndex Then Return False
            End While
        End If
        ' The cursor goes just past the closing quote. The input "a""b" followed by a space yields
        ' a"b with the cursor on the space, and "" yields an empty string.
        MyCurrentChar = PeekIndex + 1
        stringValue = sb.ToString()
        Return True
    End Function

    Public Function GetRestOfString() As String
        ' Returns the unread remainder without moving the cursor, or an empty string once past the
        ' end.
        If (MyCurrentChar > _maxIndex) Then Return ""
        Return _string.Substring(MyCurrentChar)
    End Function

    ''' <summary>
    ''' Explicit ICloneable implementation, which lets the public Clone return the typed
    ''' StringParser.
    ''' </summary>
    Private Function Clone1() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

End Class
