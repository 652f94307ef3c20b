Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Runtime.InteropServices

Imports Solrato.ExceptionManagement

Namespace IO

	''' ----------------------------------------------------------------	
	''' <summary>
	''' Reads and writes an Ini file.
	''' </summary>
	''' ----------------------------------------------------------------	
	Public Class IniFile
		
		Private _fileName As String
		Private _readWriteMode As Boolean
		
		''' ----------------------------------------------------------------	
		''' <summary>
		''' Determine if the file is an Ini file based on its contents.
		''' Rules used:
		''' -- Tabs are replaced by spaces and empty lines are ignored.
		''' -- If the first significant line starts with a semicolon,
		''' the file is not accepted.
		''' -- If the first significant line starts with the character "[",
		''' then it is accepted as an Ini file.
		''' </summary>
		''' <param name="fileName"></param>
		''' <br />
		''' ----------------------------------------------------------------	
		Public Shared Function IsIniFile(ByVal fileName As String) As Boolean

			Try
				' Code page 1252 is used only when no byte order mark is found. A BOM in the file
				' overrides it.
				Dim sr As New StreamReader(fileName, Encoding.GetEncoding(1252), True)
				Dim sReadLine As String
				Try
					sReadLine = sr.ReadLine()
					While sReadLine IsNot Nothing
						sReadLine = sReadLine.Replace(vbTab, " ")
						If sReadLine IsNot Nothing AndAlso sReadLine.Trim().Length > 0 Then
							' Leading spaces are not trimmed before these checks, so an indented
							' first line such as "  [Main]" is rejected. An empty or all-blank
							' file also returns False.
							If Not sReadLine.StartsWith(";") Then
								If sReadLine.StartsWith("[") Then
									Return True
								Else
									Return False
								End If
							Else
								Return False
							End If
						End If
						sReadLine = sr.ReadLine()
					End While

					Return False
				Finally
					'Always close the file before we exit.
					sr.Close()
				End Try
			Catch ex As Exception
				' Any failure to open or read, including a null or invalid name, is logged and
				' then rethrown as FailedToOpenFile.
				ExceptionManager.Instance.LogException(ex)
				Throw New IniFileException(IniFileExceptionTypes.FailedToOpenFile, ex)
			End Try
		End Function

		''' ----------------------------------------------------------------	
		''' <summary>
		''' This is the private name of the Ini file
		''' </summary>
		''' <br />
		''' ----------------------------------------------------------------	
		Public ReadOnly Property FileName() As String
			Get
				Return _fileName
			End Get
		End Property

		''' ----------------------------------------------------------------	
		''' <summary>
		''' Constructor
		''' </summary>
		''' <param name="fileName">
		''' The file name of the file. An IniFileException 
		''' may be thrown if the file does not exist or 
		''' can't be found.
		''' </param>
		''' <param name="readWriteMode">
		''' True allows read/write access to the file, but uses
		''' file locking to prevent conflicts. False closes the
		''' file after each operation to avoid locking the file
		''' for extended periods of time..
		''' </param>
		''' <br />
		''' ----------------------------------------------------------------	
		Public Sub New(ByVal fileName As String, ByVal readWriteMode As Boolean)
			MyBase.New()
			' Nothing is opened or checked here. Each read or write goes to the file by name when
			' it is called.
			_fileName = fileName
			_readWriteMode = readWriteMode
		End Sub
		
		''' ----------------------------------------------------------------	
		''' <summary>
		''' Determines if the string can be converted to an integer.
		''' This replaces use of the 
		''' Microsoft.VisualBasic.IsNumeric() function, which does
		''' too much processing.
		''' </summary>
		''' <param name="integerString">
		''' The string to be checked
		''' </param>
		''' <returns>
		''' True if the string is an integer, False otherwise.
		''' </returns>
		''' <br />
		''' ----------------------------------------------------------------	
		Public Function IsInteger(ByVal integerString As String) As Boolean
			Dim c As Char()
			Dim i As Integer
			Dim firstIndex As Integer

			' Only a leading minus is allowed and spaces are trimmed, so " -12 " passes, while
			' "+5", "1.0" and "1,000" fail.
			integerString = integerString.Trim()

			'Check for Zero-Length strings
			If integerString.Length = 0 Then
				Return False
			End If

			c = integerString.ToCharArray()
			firstIndex = 0
			If c(0) = "-"c Then
				If c.GetUpperBound(0) = 0 Then
					'String is just a minus character, so return false.
					Return False
				End If
				firstIndex = 1
			End If

			For i = firstIndex To c.GetUpperBound(0)
				If Not Char.IsDigit(c(i)) Then
					Return False
				End If
			Next

			Return True
		End Function
		

		''' ----------------------------------------------------------------	
		''' <summary>
		''' Get a string value from the file.
		''' </summary>
		''' <param name="section">
		''' The section to read from. The brackets around the section 
		''' name in the file are not needed in this parameter.
		''' </param>
		''' <param name="keyName">
		''' The name of the key to read from.
		''' </param>
		''' <param name="defaultValue">
		''' The default value to use if the value could not be read.
		''' Optional.
		''' </param>
		''' <returns>
		''' The value of the key
		''' </returns>
		''' <br />
		''' ----------------------------------------------------------------	
		Public Function GetString(ByVal section As String, ByVal keyName As String, Optional ByVal defaultValue As String = "") As String
			Dim returnValue As String
			Dim result As Integer

			'Create a buffer of the maximum size
			'to be returned from the API
			returnValue = New String(Chr(0), 10240)

			result = GetPrivateProfileString(section, keyName, defaultValue, returnValue, returnValue.Length, _fileName)

			' The API returns the number of characters copied, not counting the terminating null,
			' so this cuts off the unused tail of the buffer. A missing key yields the default,
			' and with the default "" it yields an empty string.
			Return returnValue.Substring(0, result)
		End Function
		
		''' ----------------------------------------------------------------	
		''' <summary>
		''' Get an integer value from the file
		''' </summary>
		''' <param name="section">
		''' The section to read from. The brackets around the section
		''' name in the file are not needed in this parameter.
		''' </param>
		''' <param name="keyName">
		''' The name of the key to read from.
		''' </param>
		''' <param name="defaultValue">
		''' The default value to use if the value could not be read.
		''' </param>
		''' <returns>
		''' </returns>
		''' <br />
		''' ----------------------------------------------------------------	
		Public Function GetInteger(ByVal section As String, ByVal keyName As String, ByVal defaultValue As Integer) As Integer
			Dim strValue As String
			' The default is passed as text, so a missing key comes back as the default's digits
			' and passes IsInteger, for example "-5" gives -5.
			strValue = GetString(section, keyName, defaultValue.ToString)
			Dim intValue As Integer
			If IsInteger(strValue) AndAlso Integer.TryParse(strValue.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, intValue) Then
				Return intValue
			Else
				Return defaultValue
			End If
		End Function

		''' ----------------------------------------------------------------	
		''' <summary>
		''' Returns a boolean value from the file
		''' </summary>
		''' <param name="section">
		''' The section to read from. The brackets around the section
		''' name in the file are not needed in this parameter.
		''' </param>
		''' <param name="keyName">
		''' The name of the key to read from.
		''' </param>
		''' <param name="defaultValue">
		''' The default value to use if the value can not be read.
		''' </param>
		''' <returns>
		''' </returns>
		''' <br />
		''' ----------------------------------------------------------------	
		Public Function GetBoolean(ByVal section As String, ByVal keyName As String, ByVal defaultValue As Boolean) As Boolean
			Dim strValue As String
			Dim strFirstChar As String
			' The default is passed as "Y" or "N", so a missing key falls into the matching case
			' below and returns the default.
			strValue = GetString(section, keyName, CType(IIf(defaultValue, "Y", "N"), String))
			If strValue.Length = 0 Then
				Return defaultValue
			End If
			strFirstChar = strValue.Substring(0, 1).ToUpper()
			Select Case strFirstChar
				' Only the first character counts, in upper case, so "Yes", "true", "1" and "-1"
				' all read as True. SetBoolean writes "Yes" and "No", which read back correctly.
				Case "Y", "T", "1", "-"
					Return True
				Case "N", "F", "0"
					Return False
				' Any other first character, such as "x", returns the default instead of failing.
				Case Else
					Return defaultValue
			End Select
		End Function

		''' ----------------------------------------------------------------	
		''' <summary>
		''' Get a double value from the file.
		''' </summary>
		''' <param name="section">
		''' The section to read from. The brackets around the section
		''' name in the file are not needed in this parameter.
		''' </param>
		''' <param name="keyName">
		''' The name of the key to read from.
		''' </param>
		''' <param name="defaultValue">
		''' The default value to use if the value can not be read.
		''' </param>
		''' <returns>
		''' </returns>
		''' <br />
		''' ----------------------------------------------------------------	
		Public Function GetDouble(ByVal section As String, ByVal keyName As String, ByVal defaultValue As Double) As Double
			Dim dblReturnValue As Double
			Dim strValue As String
			' A missing key returns "", which fails TryParse, so the default is used.
			strValue = GetString(section, keyName, "")
			' Invariant culture matches SetDouble, so "1.5" reads as 1.5 whatever the machine's
			' locale. NumberStyles.Float allows a sign, a decimal point, an exponent and
			' surrounding spaces, so "1.5e3" gives 1500, but thousands separators are rejected.
			If Double.TryParse(strValue, System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, dblReturnValue) Then
				Return dblReturnValue
			Else
				Return defaultValue
			End If
		End Function

		''' ----------------------------------------------------------------	
		''' <summary>
		''' Get an entire section of the file as a string.
		''' </summary>
		''' <param name="section">
		''' The section name to read.
		''' </param>
		''' <returns>
		''' The string containing the section contents
		''' </returns>
		''' <br />
		''' ----------------------------------------------------------------	
		Public Function GetSection(ByVal section As String) As String
			Dim sReadLine As String
			Dim alReadLines As ArrayList
			Dim strReturnValue As StringBuilder
			
			' Returns Nothing both when the file is missing and when the section is absent, so
			' callers must check for Nothing before using the result.
			If Not File.Exists(_fileName) Then
				Return Nothing
			End If

			Try

				alReadLines = New ArrayList()
				Dim sr As New StreamReader(_fileName, Encoding.GetEncoding(1252), True)
				Try
					Dim sectionNotFound As Boolean = True
					section = "[" + section + "]"
					'Find the section
					sReadLine = sr.ReadLine()
					While sReadLine IsNot Nothing AndAlso sectionNotFound
						' A header is only recognised when the line starts with "[" with no
						' leading spaces. The comparison is on the trimmed line and ignores case,
						' so "[Setup]  " matches the section "setup".
						If sReadLine.StartsWith("[") AndAlso String.Compare(sReadLine.Trim(), section, True) = 0 Then
							sectionNotFound = False
						End If
						sReadLine = sr.ReadLine()
					End While

					'Return Nothing if the section wasn't found
					If sectionNotFound Then
						Return Nothing
					End If

					' Read all the lines until the next section or end of file.
					While sReadLine IsNot Nothing AndAlso Not sReadLine.StartsWith("[")
						If Not sReadLine.StartsWith(";") Then
							alReadLines.Add(sReadLine)
						End If
						sReadLine = sr.ReadLine()
					End While

					'Trim the number of lines down by discarding blank lines
					'at the end
					For i As Integer = alReadLines.Count - 1 To 0 Step -1
						sReadLine = CStr(alReadLines(i)).Trim()
						If sReadLine <> "" Then
							Exit For
						End If
						alReadLines.RemoveAt(i)
					Next i

					'Now copy the lines into a string.
					strReturnValue = New StringBuilder("", 2048)
					' Every kept line is followed by a line feed, the last one included, so "a=1",
					' "", "b=2", "" becomes "a=1\n\nb=2\n". A section with no entries returns "".
					For Each sReadLine In alReadLines
						strReturnValue.Append(sReadLine)
						strReturnValue.Append(ControlChars.Lf)
					Next
					Return strReturnValue.ToString()

				Catch ex As Exception
					Throw New IniFileException(IniFileExceptionTypes.ReadSectionReadFailure, ex)
				Finally
					'Always close the file before we exit.
					sr.Close()
				End Try
			Catch ex As IniFileException
				' A read error from the inner block reaches the caller as ReadSectionReadFailure.
				Throw
			Catch ex As Exception
				Throw New IniFileException(IniFileExceptionTypes.ReadSectionOpenFileFailure, ex)
			End Try
		End Function
		

		Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal sectionName As String, ByVal keyName As String, ByVal defaultValue As String, ByVal returnedString As String, ByVal maxSize As Integer, ByVal fileName As String) As Integer

		''' ----------------------------------------------------------------
		''' <summary>
		''' Sets or changes a string value in the file
		''' </summary>
		''' <param name="section">
		''' The section name. The brackets around the variable need not be included.
		''' </param>
		''' <param name="keyName">
		''' The name of the key to set.
		''' </param>
		''' <param name="value">
		''' The value to set the key to.
		''' </param>
		''' <remarks>
		''' </remarks>
		''' ----------------------------------------------------------------
		Public Sub SetString(ByVal section As String, ByVal keyName As String, ByVal value As String)
			Dim rtncode As Integer

			' When the instance was created without write access, this throws SetNotAllowed before
			' anything is written.
			If _readWriteMode Then
				rtncode = WritePrivateProfileString(section.ToString(), keyName, value, _fileName)
				' The API returns 0 when the file could not be opened or written.
				If rtncode = 0 Then
					Throw New IniFileException(IniFileExceptionTypes.FailedToOpenFile)
				End If
			Else
				Throw New IniFileException(IniFileExceptionTypes.SetNotAllowed)
			End If

		End Sub
		

		''' ----------------------------------------------------------------
		''' <summary>
		''' Sets or changes an integer value in the file
		''' </summary>
		''' <param name="section">
		''' The section name. The brackets around the variable need not be included.
		''' </param>
		''' <param name="keyName">
		''' The name of the key to set.
		''' </param>
		''' <param name="value">
		''' The value to set the key to.
		''' </param>
		''' <remarks>
		''' </remarks>
		''' ----------------------------------------------------------------
		Public Sub SetInteger(ByVal section As String, ByVal keyName As String, ByVal value As Integer)
			Dim rtncode As Integer

			If _readWriteMode Then
				rtncode = WritePrivateProfileString(section, keyName, value.ToString(), _fileName)
				If rtncode = 0 Then
					Throw New IniFileException(IniFileExceptionTypes.FailedToOpenFile)
				End If
			Else
				Throw New IniFileException(IniFileExceptionTypes.SetNotAllowed)
			End If

		End Sub

		''' ----------------------------------------------------------------
		''' <summary>
		''' Set a boolean value in the file.
		''' </summary>
		''' <param name="section">
		''' The section name. The brackets around the section name
		''' need not be specified.
		''' </param>
		''' <param name="keyName">
		''' The name of the key to set
		''' </param>
		''' <param name="value">
		''' The value to set
		''' </param>
		''' <remarks>
		''' </remarks>
		''' ----------------------------------------------------------------	
		Public Sub SetBoolean(ByVal section As String, ByVal keyName As String, ByVal value As Boolean)
			Dim rtncode As Integer
			Dim strValue As String
			If _readWriteMode Then
				If value Then
					strValue = "Yes"
					rtncode = WritePrivateProfileString(section, keyName, strValue, _fileName)
				Else
					strValue = "No"
					rtncode = WritePrivateProfileString(section, keyName, strValue, _fileName)
				End If
				If rtncode = 0 Then
					Throw New IniFileException(IniFileExceptionTypes.FailedToOpenFile)
				End If
			Else
				Throw New IniFileException(IniFileExceptionTypes.SetNotAllowed)
			End If
		End Sub

		''' ----------------------------------------------------------------
		''' <summary>
		''' Set a double value in the file.
		''' </summary>
		''' <param name="section">
		''' The section name. The brackets around the section name
		''' need not be specified.
		''' </param>
		''' <param name="keyName">
		''' The name of the key to set
		''' </param>
		''' <param name="value">
		''' The value to set
		''' </param>
		''' <remarks>
		''' </remarks>
		''' ----------------------------------------------------------------	
		Public Sub SetDouble(ByVal section As String, ByVal keyName As String, ByVal value As Double)
			Dim rtncode As Integer
			Dim strValue As String

			If _readWriteMode Then
				' Invariant formatting keeps the decimal point as "." so GetDouble can read the
				' value back on any locale.
				strValue = value.ToString(NumberFormatInfo.InvariantInfo)
				rtncode = WritePrivateProfileString(section, keyName, strValue, _fileName)
				If rtncode = 0 Then
					Throw New IniFileException(IniFileExceptionTypes.FailedToOpenFile)
				End If
			Else
				Throw New IniFileException(IniFileExceptionTypes.SetNotAllowed)
			End If
		End Sub

		Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal sectionName As String, ByVal keyName As String, ByVal valueString As String, ByVal fileName As String) As Integer
	End Class

    Public Class IniFileException
        Inherits SolratoException
        Public ReadOnly Property Type As IniFileExceptionTypes
            Get
                ' Every constructor passes type.ToString(), so parsing MyBase.Type back recovers
                ' the same member. The parse ignores case.
                Return CType([Enum].Parse(GetType(IniFileExceptionTypes), MyBase.Type, True), IniFileExceptionTypes)
            End Get
        End Property

        Public Sub New(type As IniFileExceptionTypes)
            MyBase.New(type.ToString())
        End Sub

        Public Sub New(type As IniFileExceptionTypes, exception As Exception)
            MyBase.New(type.ToString(), exception)
        End Sub

        Public Sub New(type As IniFileExceptionTypes, arguments As String())
            MyBase.New(type.ToString(), arguments)
        End Sub
    End Class

    Public Class TempFile
        Implements IDisposable

        Public Shared Function GetTempFileName(fileNamePrefix As String) As String
            Dim r As New Random()
            Dim tempStream As FileStream
            Dim tempInfo As FileInfo

            Dim nTries As Integer = 0
            Do
                Dim buffer As New StringBuilder(20)
                buffer.Append(fileNamePrefix)
                ' The upper bound is exclusive, so the suffix ranges from 0 to FFFE in hex. For
                ' example, prefix "lab" and 6703 give "lab1A2F.tmp" in the user's temp folder.
                buffer.Append(r.Next(0, 65535).ToString("X"))
                buffer.Append(".tmp")

                tempInfo = New FileInfo(Path.Combine(Path.GetTempPath(), buffer.ToString()))

                If Not tempInfo.Exists Then
                    Try
                        ' CreateNew fails if another process created the same name after the
                        ' Exists check. That failure is swallowed and another name is tried, and
                        ' the file left behind reserves the name.
                        tempStream = tempInfo.Open(FileMode.CreateNew)
                        tempStream.Close()
                        Return tempInfo.FullName
                    Catch ex As Exception
                    End Try
                End If

                nTries += 1
            Loop While nTries <= 100

            ' The fallback name ignores the prefix.
            Return Path.GetTempFileName()
        End Function

        Public Sub New(fileNamePrefix As String)
            MyBase.New()
            m_tempFileName = GetTempFileName(fileNamePrefix)
        End Sub

        Private m_tempFileName As String = ""
        Public ReadOnly Property TempFileName As String
            Get
                Return m_tempFileName
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            ' After a successful delete the name is Nothing, so calling Dispose again does
            ' nothing. If the delete fails the name is kept and a later Dispose tries again.
            If m_tempFileName Is Nothing Then Return

            Try
                If File.Exists(m_tempFileName) Then
                    File.Delete(m_tempFileName)
                End If

                m_tempFileName = Nothing
            Catch
            End Try
        End Sub
    End Class
End Namespace
