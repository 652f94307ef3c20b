' Holds one exception message template, with its caption, code, measure and text, and fills the
' template's placeholders from a thrown exception. The template given at construction is kept as
' it is. ReplaceInMessage builds the visible Message from that template, so the same object can be
' filled again for another exception. Tokens are replaced in a fixed order: message, stack trace,
' class, method and newline. String.Format then runs with the exception's own arguments and then
' with any passed arguments. Serialization carries the five string fields but not the resource
' manager, which each constructor creates again.
Imports System.Diagnostics
Imports System.Resources
Imports System.Runtime.Serialization
Imports System.Reflection
Imports System.Xml
Imports Solrato.ExceptionManagement
Imports Solrato.LogManagement
Imports Solrato.ConfigurationManagement
Imports Solrato.Utilities
Imports System.Text
Imports Solrato.XmlManagement


Namespace ExceptionManagement
	<Serializable()> _
	Public Class ExceptionMessage
		Implements ISerializable
		''' <summary>
		''' Placeholders are matched as literal, case-sensitive substrings, and each Replace swaps
		''' every occurrence, not just the first.
		''' </summary>
		Private Const _MESSAGE_ARGUMENT As String = "{message}"
		Private Const _EXCEPTION_MESSAGE_ARGUMENT As String = "{exceptionMessage}"
		Private Const _INNER_MESSAGE_ARGUMENT As String = "{innerMessage}"
		Private Const _CLASS_ARGUMENT As String = "{class}"
		Private Const _METHOD_ARGUMENT As String = "{method}"
		Private Const _STACKTRACE_ARGUMENT As String = "{stacktrace}"
		''' <summary>
		''' The template must contain the literal characters of this constant, not a real line
		''' break; each occurrence becomes ControlChars.NewLine.
		''' </summary>
		Private Const _NEWLINE_ARGUMENT As String = "\\n"

		Private _caption As String
		''' <summary>
		''' Starts equal to the template and is what Message and ToString return; ReplaceInMessage
		''' overwrites it.
		''' </summary>
		Private _replacedMessage As String
		Private _orginalMessage As String
		Private _detailedMessage As String
		Private _code As String
		Private _measure As String
		''' <summary>
		''' Shared by all instances and rebuilt by every constructor; here it is only used to fetch
		''' the log text when formatting fails.
		''' </summary>
		Private Shared _resourceManager As ResourceManager
		Private Shared ReadOnly _log As log4net.ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

		Public Sub New(ByVal caption As String, ByVal message As String, _
					   ByVal code As String, ByVal measure As String)
			_caption = caption
			_orginalMessage = message
			_replacedMessage = message
			_code = code
			_measure = measure
			_resourceManager = New ResourceManager("ExceptionManagement", Me.GetType().Assembly)
		End Sub

		''' <summary>
		''' Deserialization counterpart of GetObjectData. The key strings must stay identical in
		''' both methods, or GetValue throws for the missing key.
		''' </summary>
		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			_caption = CType(info.GetValue("_caption", GetType(String)), String)
			_orginalMessage = CType(info.GetValue("_orginalMessage", GetType(String)), String)
			_replacedMessage = CType(info.GetValue("_replacedMessage", GetType(String)), String)
			_code = CType(info.GetValue("_code", GetType(String)), String)
			_measure = CType(info.GetValue("_measure", GetType(String)), String)
			_resourceManager = New ResourceManager("ExceptionManagement", Me.GetType().Assembly)
		End Sub

		Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, _
											 ByVal context As StreamingContext) _
											 Implements ISerializable.GetObjectData
			info.AddValue("_caption", _caption)
			info.AddValue("_orginalMessage", _orginalMessage)
			info.AddValue("_replacedMessage", _replacedMessage)
			info.AddValue("_code", _code)
			info.AddValue("_measure", _measure)
		End Sub

		Public ReadOnly Property Caption() As String
			Get
				Return _caption
			End Get
		End Property

		Public ReadOnly Property Message() As String
			Get
				Return _replacedMessage
			End Get
		End Property

		Public ReadOnly Property Code() As String
			Get
				Return _code
			End Get
		End Property

		Public ReadOnly Property Measure() As String
			Get
				Return _measure
			End Get
		End Property

		''' <summary>
		''' These checks read the template, so they still report a placeholder after Message has had
		''' it filled.
		''' </summary>
		Public ReadOnly Property ContainsMessageArgument() As Boolean
			Get
				Return _orginalMessage.IndexOf(_MESSAGE_ARGUMENT) > -1
			End Get
		End Property

		Public ReadOnly Property ContainsInnerMessageArgument() As Boolean
			Get
				Return _orginalMessage.IndexOf(_INNER_MESSAGE_ARGUMENT) > -1
			End Get
		End Property

		Public ReadOnly Property ContainsClassMessageArgument() As Boolean
			Get
				Return _orginalMessage.IndexOf(_CLASS_ARGUMENT) > -1
			End Get
		End Property

		Public ReadOnly Property ContainsMethodMessageArgument() As Boolean
			Get
				Return _orginalMessage.IndexOf(_METHOD_ARGUMENT) > -1
			End Get
		End Property

		Public ReadOnly Property ContainsStackTraceMessageArgument() As Boolean
			Get
				Return _orginalMessage.IndexOf(_STACKTRACE_ARGUMENT) > -1
			End Get
		End Property

		Public ReadOnly Property ContainsNewlineMessageArgument() As Boolean
			Get
				Return _orginalMessage.IndexOf(_NEWLINE_ARGUMENT) > -1
			End Get
		End Property

		Public Sub ReplaceInMessage(ByVal exception As Exception)
			ReplaceInMessage(exception, Nothing)
		End Sub

		''' <summary>
		''' Rebuilds Message from the template. The exception must not be Nothing, because its
		''' Message is read first. Example: template "{class}: {message}" with an
		''' InvalidOperationException saying "bad state" becomes "InvalidOperationException: bad
		''' state".
		''' </summary>
		Public Sub ReplaceInMessage(ByVal exception As Exception, ByVal arguments As String())
			Dim exMessage As String = exception.Message

			' Restarting from the template keeps repeated calls from stacking: a second call with
			' another exception fills the tokens again instead of working on the text from the
			' first call.
			If Not _replacedMessage.Equals(_orginalMessage) Then
				_replacedMessage = _orginalMessage
			End If

			' If the exception's Message is Nothing, the {message} token stays in the text.
			If _replacedMessage.IndexOf(_MESSAGE_ARGUMENT) > -1 And Not (exMessage Is Nothing) Then
				_replacedMessage = _replacedMessage.Replace(_MESSAGE_ARGUMENT, exMessage)
			End If
			If _replacedMessage.IndexOf(_STACKTRACE_ARGUMENT) > -1 Then
				' The trace starts on a new line at the token's position; a Nothing trace leaves
				' only the line break.
				_replacedMessage = _replacedMessage.Replace(_STACKTRACE_ARGUMENT, ControlChars.NewLine + exception.StackTrace)
			End If
			If _replacedMessage.IndexOf(_CLASS_ARGUMENT) > -1 Then
				' Uses the short type name, without its namespace.
				_replacedMessage = _replacedMessage.Replace(_CLASS_ARGUMENT, exception.GetType().Name)
			End If
			Dim i As Integer
			' Finds the first frame whose method is named LogException, matching on the name
			' alone, and uses the frame above it as the caller. A match in the last frame is
			' ignored: with 5 frames, a match at index 4 yields nothing. With no usable match,
			' {method} stays in the text.
			If _replacedMessage.IndexOf(_METHOD_ARGUMENT) > -1 Then
				Dim st As New StackTrace()
				Dim sf As StackFrame = Nothing
				Dim callingSf As StackFrame = Nothing
				For i = 0 To st.FrameCount - 1
					sf = st.GetFrame(i)
					If sf.GetMethod().Name.Equals("LogException") Then
						If i < st.FrameCount - 1 Then
							callingSf = st.GetFrame(i + 1)
							Exit For
						End If
					End If
				Next
				If Not (callingSf Is Nothing) Then
					_replacedMessage = _replacedMessage.Replace( _
									   _METHOD_ARGUMENT, _
									   callingSf.GetMethod().DeclaringType.FullName + _
									   "." + callingSf.GetMethod().Name)
				End If
			End If
			If _replacedMessage.IndexOf(_NEWLINE_ARGUMENT) > -1 Then
				' One pass is enough, because Replace already swaps every occurrence and the
				' inserted line break contains no backslash.
				While Message.IndexOf(_NEWLINE_ARGUMENT) > -1
					_replacedMessage = _replacedMessage.Replace(_NEWLINE_ARGUMENT, ControlChars.NewLine)
				End While
			End If
			' If SolratoException then use its stored arguments when formatting the string 
			Try
				' Format runs on the text that has already been substituted, so braces brought in
				' by the exception message or stack trace are read as format items too. Example:
				' "File {0} missing" with Arguments {"a.txt"} gives "File a.txt missing"; passed
				' arguments then format that result again.
				If TypeOf (exception) Is SolratoException Then
					Dim solratoEx As SolratoException = CType(exception, SolratoException)
					If Not solratoEx.Arguments Is Nothing Then
						_replacedMessage = String.Format(_replacedMessage, solratoEx.Arguments)
					End If
				End If
				If Not arguments Is Nothing Then
					_replacedMessage = String.Format(_replacedMessage, arguments)
				End If
			Catch ex As Exception
				' A FormatException, such as "{1}" with only one argument, is logged and not
				' rethrown. Message keeps the text from the last step that succeeded.
				_log.Error(String.Format(_resourceManager.GetString("INVALID_ARGUMENTS_IN_MESSAGE"), ex.Message, ex.GetType().FullName))
			End Try
		End Sub

		''' <summary>
		''' Wraps the raw values in fixed element names, with no escaping. The manager writes this
		''' string to its debug log for each message it parses.
		''' </summary>
		Public Overrides Function ToString() As String
			Dim sb As New StringBuilder()
			sb.Append("<ExceptionMessage>")
			sb.Append("<Caption>" + _caption + "</Caption>")
			sb.Append("<Code>" + _code + "</Code>")
			sb.Append("<Message>" + _replacedMessage + "</Message>")
			sb.Append("<Measure>" + _measure + "</Measure>")
			sb.Append("</ExceptionMessage>")
			Return sb.ToString()
		End Function
	End Class
End Namespace
