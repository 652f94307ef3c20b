' Reads and writes key/value settings in a Windows INI file through the ANSI kernel32
' profile-string functions, and reads the file directly for two other jobs: telling whether a file
' looks like an INI file, and returning a whole section as text. Each typed getter goes through
' GetString and falls back to its default when the text is missing or can't be parsed. Each setter
' first checks the read-write flag given to the constructor and writes text the matching getter
' parses back, such as Yes/No for booleans. Failures are wrapped in IniFileException.
Option Strict On

Imports Solrato.ExceptionManagement
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices


Public Class IniFile
#Region " API for accessing INI files "

    ''' <summary>
    ''' The A-suffixed entry points work with ANSI text, so Declare marshals each String as ANSI.
    ''' returnedString is a preallocated buffer that the function fills, and the result is the
    ''' number of characters copied, not counting the terminating null.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" _
    (ByVal sectionName As String, ByVal keyName As String, _
    ByVal defaultValue As String, ByVal returnedString As String, _
    ByVal maxSize As Integer, ByVal fileName As String) _
    As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" _
    (ByVal sectionName As String, ByVal keyName As String, _
    ByVal valueString As String, ByVal fileName As String) _
    As Integer

#End Region

#Region " Global helper functions "

    ' Check if , given the file name, it is an inifile
    Public Shared Function IsIniFile(ByVal fileName As String) As Boolean
        Try
            ' Reads the file as Windows-1252 unless a byte-order mark says otherwise, because the
            ' third argument turns on BOM detection.
            Dim sr As StreamReader = New StreamReader(fileName, System.Text.Encoding.GetEncoding(1252), True)
            Dim line As String
            Try
                line = sr.ReadLine()
                ' Skips leading blank lines so the first line with content decides the result; a
                ' file that holds only blank lines ends with line Nothing and returns False.
                Do Until line Is Nothing
                    line = line.Replace(vbTab, " ")
                    If line Is Nothing OrElse line.Trim().Length <= 0 Then
                        line = sr.ReadLine()
                        Continue Do
                    End If
                    Exit Do
                Loop
                If line Is Nothing Then
                    Return False
                End If
                ' The line is not trimmed, so '[' must be in the first column: '[Main]' gives
                ' True, while '  [Main]' or '; note' give False.
                If Not line.StartsWith(";") Then
                    If line.StartsWith("[") Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Finally
                sr.Close()
            End Try
        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
            Throw New IniFileException(IniFileExceptionTypes.FailedToOpenFile, ex)
        End Try
    End Function 'IsIniFile

#End Region

#Region " Properties "

    Private _fileName As String

    ' Get the filename associated with this instance of inifile.
    Public ReadOnly Property FileName() As String
        Get
            Return _fileName
        End Get
    End Property

#End Region

#Region " Constructors "

    ' Create a new file access or open an existing inifile
    Public Sub New(ByVal fileName As String, ByVal readWriteMode As Boolean)
        ' Nothing is opened or checked here; the file is only touched when a getter or setter
        ' runs.
        _fileName = fileName
        _readWriteMode = readWriteMode
    End Sub 'New

#End Region

#Region " Private helper functions "

    ' Validate String to be an Integer
    Public Function IsInteger(ByVal integerString As String) As Boolean
        ' Accepts surrounding spaces, one leading minus and then only digits: ' -42 ' gives True,
        ' while '-', '+5', '4 2' and '' give False. Range is not checked.
        integerString = integerString.Trim()

        If integerString.Length = 0 Then
            Return False
        End If

        Dim characters() As Char
        characters = integerString.ToCharArray()
        Dim startIndex As Integer = 0

        If characters(0) = "-"c Then
            If characters.GetUpperBound(0) = 0 Then
                Return False
            End If
            startIndex = 1
        End If

        Dim i As Integer
        For i = startIndex To characters.GetUpperBound(0)
            If Char.IsDigit(characters(i)) = False Then
                Return False
            End If
        Next i

        Return True
    End Function 'IsInteger

#End Region

#Region " Reading values from inifile "

    ' Get the value of a keyName stored under a section
    Public Function GetString(ByVal section As String, ByVal keyName As String, Optional ByVal defaultValue As String = "") As String
        ' The API copies at most maxSize - 1 characters plus a null, so values longer than 10239
        ' characters come back cut short. The returned count trims the buffer down to the real
        ' text, and a missing key yields defaultValue.
        Dim buffer As String = New String(CChar(vbNullChar), 10240)
        Dim bytesWritten As Integer = GetPrivateProfileString(section, keyName, defaultValue, buffer, buffer.Length, _fileName)
        Return buffer.Substring(0, bytesWritten)
    End Function 'GetString

    ' Get the value of a keyName stored under a section. The keyname's value must be an integer.
    Public Function GetInteger(ByVal section As String, ByVal keyName As String, ByVal defaultValue As Integer) As Integer
        Dim value As String = GetString(section, keyName, defaultValue.ToString())
        Dim result As Integer
        ' IsInteger rejects forms TryParse would allow, such as '+5', and TryParse rejects digits
        ' out of range: '99999999999' passes IsInteger but fails TryParse, so defaultValue is
        ' returned.
        If IsInteger(value) AndAlso Integer.TryParse(value, System.Globalization.NumberStyles.Integer, System.Globalization.NumberFormatInfo.InvariantInfo, result) Then
            Return result
        Else
            Return defaultValue
        End If
    End Function 'GetInteger

    ' Get the value of a keyName stored under a section. The keyname's value must be a boolean.
    Public Function GetBoolean(ByVal section As String, ByVal keyName As String, ByVal defaultValue As Boolean) As Boolean
        ' The default is passed as Y or N, so a missing key comes back as text that the Select
        ' below maps back to defaultValue.
        Dim defAsTextValue As String = CStr(IIf(defaultValue, "Y", "N"))
        Dim text As String = GetString(section, keyName, defAsTextValue)
        If text.Length = 0 Then
            Return defaultValue
        End If
        ' Only the first character counts, in any case: 'yes', 'True', '1' and '-' give True;
        ' 'no', 'false' and '0' give False; anything else, such as 'maybe', gives defaultValue.
        Dim value As String = text.Substring(0, 1).ToUpper()
        Select Case value
            Case "Y", "T", "1", "-"
                Return True
            Case "N", "F", "0"
                Return False
            Case Else
                Return defaultValue
        End Select
    End Function

    'Get the value of a keyName stored under a section. The keyname's value must be a double.
    Public Function GetDouble(ByVal section As String, ByVal keyName As String, ByVal defaultValue As Double) As Double
        ' No default is passed, so a missing key returns an empty string, which fails TryParse and
        ' yields defaultValue. With invariant culture, '1.5' parses but '1,5' does not.
        Dim value As String = GetString(section, keyName)
        Dim doubleValue As Double
        If Double.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo, doubleValue) Then
            Return doubleValue
        Else
            Return defaultValue
        End If
    End Function 'GetDouble

    ' Return whole section as a string
    Public Function GetSection(ByVal section As String) As String
        If Not File.Exists(_fileName) Then
            Return Nothing
        Else
            Try
                Dim eof As Boolean
                Dim line As String
                Dim arr As ArrayList = New ArrayList
                Dim sr As StreamReader = New StreamReader(_fileName, System.Text.Encoding.GetEncoding(1252), True)
                Try
                    eof = True
                    section = "[" + section + "]"
                    line = sr.ReadLine()
                    ' A header must start in column one and is compared trimmed and without regard
                    ' to case, so '[main]  ' matches a request for 'Main'. The loop reads one more
                    ' line after the match, so the header itself is never collected.
                    Do Until line Is Nothing OrElse eof = False
                        If line.StartsWith("[") Then
                            If 0 = String.Compare(line.Trim, section, True) Then
                                eof = False
                            End If
                        End If
                        line = sr.ReadLine
                    Loop
                    If eof = True Then
                        Return Nothing
                    End If
                    ' Collects lines up to the next line that begins with '[' or to the end of the
                    ' file, leaving out lines that begin with ';'.
                    Do Until line Is Nothing OrElse line.StartsWith("[") = True
                        If line.StartsWith(";") = False Then
                            arr.Add(line)
                        End If
                        line = sr.ReadLine
                    Loop
                    ' Removes only trailing blank lines; blank lines inside the section stay. A
                    ' section with no content lines returns an empty string, not Nothing.
                    For i As Integer = arr.Count - 1 To 0 Step -1
                        line = CStr(arr(i)).Trim
                        If line = "" Then
                            arr.RemoveAt(i)
                        Else
                            Exit For
                        End If
                    Next i
                    Dim str As StringBuilder = New StringBuilder("", 2048)
                    Dim o As Object
                    ' Each kept line is followed by a line feed, so lines a and b become a, LF, b,
                    ' LF.
                    For Each o In arr
                        line = CStr(o)
                        str.Append(line)
                        str.Append(ControlChars.Lf)
                    Next o
                    Return str.ToString
                Catch ex As Exception
                    Throw New IniFileException(IniFileExceptionTypes.ReadSectionReadFailure, ex)
                Finally
                    sr.Close()
                End Try
            Catch ex As IniFileException
                Throw
            Catch ex As Exception
                Throw New IniFileException(IniFileExceptionTypes.ReadSectionOpenFileFailure, ex)
            End Try
        End If
    End Function

#End Region

#Region " Writing values to a inifile (not necessaryly to an ini) "

    ''' <summary>
    ''' Set by the constructor; when False, each Set method throws SetNotAllowed before writing.
    ''' </summary>
    Private _readWriteMode As Boolean

    ' Store the value of a keyName under a section
    Public Sub SetString(ByVal section As String, ByVal keyName As String, ByVal value As String)
        If _readWriteMode = False Then
            Throw New IniFileException(IniFileExceptionTypes.SetNotAllowed)
        End If
        WritePrivateProfileString(section.ToString(), keyName, value, _fileName)
    End Sub 'SetString

    ' Store the value of a keyName under a section
    Public Sub SetInteger(ByVal section As String, ByVal keyName As String, ByVal value As Integer)
        If _readWriteMode = False Then
            Throw New IniFileException(IniFileExceptionTypes.SetNotAllowed)
        End If
        WritePrivateProfileString(section, keyName, value.ToString(), _fileName)
    End Sub 'SetInteger

    ' Store the value of a keyName under a section
    Public Sub SetBoolean(ByVal section As String, ByVal keyName As String, ByVal value As Boolean)
        If _readWriteMode = False Then
            Throw New IniFileException(IniFileExceptionTypes.SetNotAllowed)
        End If
        If value Then
            WritePrivateProfileString(section, keyName, "Yes", _fileName)
        Else
            WritePrivateProfileString(section, keyName, "No", _fileName)
        End If
    End Sub 'SetBoolean

    Public Sub SetDouble(ByVal section As String, ByVal keyName As String, ByVal value As Double)
        If _readWriteMode = False Then
            Throw New IniFileException(IniFileExceptionTypes.SetNotAllowed)
        End If
        ' Invariant culture keeps '.' as the decimal point, matching the invariant parse in
        ' GetDouble.
        WritePrivateProfileString(section, keyName, value.ToString(System.Globalization.NumberFormatInfo.InvariantInfo), _fileName)
    End Sub 'SetDouble

#End Region

End Class 'IniFile


Public Class IniFileException
    Inherits SolratoException

    Public Sub New(ByVal type As IniFileExceptionTypes)
        MyBase.New(type.ToString())
    End Sub

    Public Sub New(ByVal type As IniFileExceptionTypes, ByVal exception As Exception)
        MyBase.New(type.ToString(), exception)
    End Sub

    Public Sub New(ByVal type As IniFileExceptionTypes, ByVal arguments() As String)
        MyBase.New(type.ToString(), arguments)
    End Sub

    Public Shadows ReadOnly Property Type() As IniFileExceptionTypes
        Get
            ' Parses the base Type text back into the enum, ignoring case; each constructor here
            ' supplies that text through type.ToString().
            Return CType([Enum].Parse(GetType(IniFileExceptionTypes), MyBase.Type, True), IniFileExceptionTypes)
        End Get
    End Property

End Class
