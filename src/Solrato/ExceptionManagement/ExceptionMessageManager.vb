' Reads exception message templates from XML config sections named after exception types, and
' serves them by message type such as "default" or "detailed". The single instance, created
' through Instance, first loads the System.Exception and SolratoException messages and fills
' missing System.Exception ones from resource strings. Every GetMessage overload resolves a config
' file and location, either the caller's or the framework's own. It then looks up or loads the
' type's table in GetExceptionMessage under a lock. The public overloads then copy the template
' and fill it through ExceptionMessage.ReplaceInMessage. A type with no config section falls back
' to the System.Exception table.
Imports System.IO
Imports System.Resources
Imports System.Threading
Imports System.Xml
Imports Solrato.ConfigurationManagement
Imports Solrato.LogManagement
Imports Solrato.Utilities
Imports Solrato.XmlManagement
Imports System.Reflection

Namespace ExceptionManagement
	''' <summary>
	''' Process-wide cache from exception type name to a table that maps lowercased message type to
	''' ExceptionMessage. The overloads that substitute return a copy; the others return the cached
	''' instances themselves.
	''' </summary>
	Public Class ExceptionMessageManager

#Region "Config variables"
		''' <summary>
		''' A type's section path is this name, "/" and the type's full name, for example
		''' "Solrato.ExceptionManagement/System.IO.IOException".
		''' </summary>
		Private Const _EXCEPTION_CONFIG_SECTION As String = "Solrato.ExceptionManagement"
		Private Const _MESSAGE_NODE As String = "message"
		Private Const _MESSAGE_CAPTION_ATTRIBUTE As String = "caption"
		Private Const _MESSAGE_TYPE_ATTRIBUTE As String = "type"
		Private Const _MESSAGE_CODE_ATTRIBUTE As String = "code"
		Private Const _MESSAGE_MEASURE_ATTRIBUTE As String = "measure"

		''' <summary>
		''' Message-type keys are stored lowercased, so these constants must stay lowercase to
		''' match.
		''' </summary>
		Public Const DEFAULT_TYPE As String = "default"
		Public Const DETAILED_TYPE As String = "detailed"
		Public Const WRAPPED_DETAILED_TYPE As String = "wrappeddetailed"

		Private Const _ROOT_EXCEPTION_MESSAGE_CONFIG_SECTION As String = "Solrato.ExceptionManagement/System.Exception"
		Private Const _ROOT_EXCEPTION_TYPE As String = "System.Exception"
		Private Const _SOLRATO_EXCEPTION_TYPE As String = "Solrato.ExceptionManagement.SolratoException"

#End Region

		''' <summary>
		''' Shared, but set only by the private constructor, so GetMessages and the GetMessage
		''' overloads depend on Instance having run first.
		''' </summary>
		Private Shared _log As log4net.ILog
		Private Shared _resourceManager As ResourceManager
		''' <summary>
		''' Maps exception type name to a Hashtable from lowercased message type to
		''' ExceptionMessage. It is also the lock object for lookups. Types without their own
		''' section share the System.Exception table object.
		''' </summary>
		Private _exceptionTypeHashtable As New Hashtable()
		Private Shared _instance As ExceptionMessageManager
		Private Const _MONITOR As String = "monitor"

		''' <summary>
		''' Loads the System.Exception and SolratoException sections from this assembly's own
		''' config in the application base directory. On return the System.Exception entry always
		''' holds "default" and "detailed" messages; lookups fall back to it without checking.
		''' </summary>
		Private Sub New()
			_resourceManager = New ResourceManager("ExceptionManagement", Me.GetType().Assembly)
			_log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
			Dim configPath As String
			Dim exMessage As ExceptionMessage
			Dim exceptionSection As XmlSection
			Dim defaultExceptionTypeHashtable As Hashtable
			' The file searched is the executing assembly's name followed by ".dll.config", in the
			' application base directory.
			configPath = AppDomain.CurrentDomain.BaseDirectory
			Dim assemblyConfigName As String = Reflection.Assembly.GetExecutingAssembly().GetName().Name + ".dll.config"

			If _log.IsDebugEnabled Then
				_log.Debug("New: AssemblyConfigName=" + assemblyConfigName + "  location:" + configPath)
			End If

			exceptionSection = CType(ConfigurationManager.Instance.GetXmlSection( _
							   ConfigurationManager.Instance.FrameworkAssambly, assemblyConfigName, _
							   configPath, _ROOT_EXCEPTION_MESSAGE_CONFIG_SECTION), XmlSection)
			If Not (exceptionSection Is Nothing) Then
				defaultExceptionTypeHashtable = GetMessages(exceptionSection, _ROOT_EXCEPTION_TYPE)
				' A System.Exception section without a "default" message is logged and not cached;
				' the block below then builds both fallbacks from resources.
				If Not defaultExceptionTypeHashtable Is Nothing AndAlso defaultExceptionTypeHashtable.ContainsKey(DEFAULT_TYPE) Then
					_exceptionTypeHashtable.Add(_ROOT_EXCEPTION_TYPE, defaultExceptionTypeHashtable)
				Else
					_log.Error(_resourceManager.GetString("DEFAULT_MESSAGES_DOES_NOT_EXIST"))
				End If
			Else
				_log.Error(_resourceManager.GetString("DEFAULT_MESSAGES_DOES_NOT_EXIST"))
			End If

			exceptionSection = CType(ConfigurationManager.Instance.GetXmlSection( _
							   ConfigurationManager.Instance.FrameworkAssambly, _
							   assemblyConfigName, _
							   configPath, _
							   _EXCEPTION_CONFIG_SECTION + "/" + _SOLRATO_EXCEPTION_TYPE), XmlSection)
			If Not (exceptionSection Is Nothing) Then
				defaultExceptionTypeHashtable = GetMessages(exceptionSection, _SOLRATO_EXCEPTION_TYPE)
				' SolratoException messages are cached here only with a "default" entry. Otherwise
				' the first lookup of that name goes through GetExceptionMessage like any other
				' type.
				If Not defaultExceptionTypeHashtable Is Nothing AndAlso defaultExceptionTypeHashtable.ContainsKey(DEFAULT_TYPE) Then
					_exceptionTypeHashtable.Add(_SOLRATO_EXCEPTION_TYPE, defaultExceptionTypeHashtable)
				Else
					_log.Error(_resourceManager.GetString("SOLRATO_MESSAGES_DOES_NOT_EXIST"))
				End If
			Else
				_log.Error(_resourceManager.GetString("SOLRATO_MESSAGES_DOES_NOT_EXIST"))
			End If

			' If default-messages has not been declared in config-file, set default message
			If Not _exceptionTypeHashtable.ContainsKey(_ROOT_EXCEPTION_TYPE) Then
				defaultExceptionTypeHashtable = New Hashtable()
				exMessage = New ExceptionMessage(_resourceManager.GetString("DEFAULT_MESSAGE_TITLE"), _
														_resourceManager.GetString("DEFAULT_MESSAGE_MESSAGE"), _
														_resourceManager.GetString("DEFAULT_MESSAGE_CODE"), _
														_resourceManager.GetString("DEFAULT_MESSAGE_MEASURE"))
				defaultExceptionTypeHashtable.Add(DEFAULT_TYPE, exMessage)
				exMessage = New ExceptionMessage(_resourceManager.GetString("DEFAULT_MESSAGE_TITLE"), _
														_resourceManager.GetString("DEFAULT_MESSAGE_DETAILED_MESSAGE"), _
														_resourceManager.GetString("DEFAULT_MESSAGE_CODE"), _
														_resourceManager.GetString("DEFAULT_MESSAGE_MEASURE"))
				defaultExceptionTypeHashtable.Add(DETAILED_TYPE, exMessage)
				_exceptionTypeHashtable.Add(_ROOT_EXCEPTION_TYPE, defaultExceptionTypeHashtable)
			Else
				' Even if default messages are declared in config-file, default or detailed might not be declared
				defaultExceptionTypeHashtable = CType(_exceptionTypeHashtable(_ROOT_EXCEPTION_TYPE), Hashtable)
				If Not defaultExceptionTypeHashtable.ContainsKey(DEFAULT_TYPE) Then
					exMessage = New ExceptionMessage(_resourceManager.GetString("DEFAULT_MESSAGE_TITLE"), _
															_resourceManager.GetString("DEFAULT_MESSAGE_MESSAGE"), _
															_resourceManager.GetString("DEFAULT_MESSAGE_CODE"), _
															_resourceManager.GetString("DEFAULT_MESSAGE_MEASURE"))
					defaultExceptionTypeHashtable.Add(DEFAULT_TYPE, exMessage)
				End If

				' A config that declares only "default" gets its "detailed" message from resources
				' here.
				If Not defaultExceptionTypeHashtable.ContainsKey(DETAILED_TYPE) Then
					exMessage = New ExceptionMessage(_resourceManager.GetString("DEFAULT_MESSAGE_TITLE"), _
															_resourceManager.GetString("DEFAULT_MESSAGE_DETAILED_MESSAGE"), _
															_resourceManager.GetString("DEFAULT_MESSAGE_CODE"), _
															_resourceManager.GetString("DEFAULT_MESSAGE_MEASURE"))
					defaultExceptionTypeHashtable.Add(DETAILED_TYPE, exMessage)
				End If

			End If
		End Sub

		Public Shared ReadOnly Property Instance() As ExceptionMessageManager
			Get
				' Construction runs inside the lock, so concurrent first calls create one
				' instance, and the constructor's config reads happen while the lock is held.
				Monitor.Enter(_MONITOR)
				Try
					If _instance Is Nothing Then
						_instance = New ExceptionMessageManager
					End If
				Finally
					Monitor.Exit(_MONITOR)
				End Try
				Return _instance
			End Get
		End Property

		''' <summary>
		''' The public overloads return a fresh, filled copy, so the caller may keep or change it
		''' without touching the cache.
		''' </summary>
		Public Function GetMessage(ByVal callingAssemblyConfigName As String, _
			ByVal callingAssemblyLocation As String, ByVal exceptionTypeName As String, _
			ByVal type As String, ByVal exception As Exception) As ExceptionMessage

			' Messageversion requested
			' Check if exception-type messages are cached
			' If not find them, parse messages and replace vars and cache them.
			Dim exMessage As ExceptionMessage = Me.GetExceptionMessage(callingAssemblyConfigName, callingAssemblyLocation, exceptionTypeName, type)
			' Substitution goes into a copy of the cached template, so the cached instance and
			' the messages other calls returned keep their text.
			exMessage = New ExceptionMessage(exMessage.Caption, exMessage.Message, exMessage.Code, exMessage.Measure)
			exMessage.ReplaceInMessage(exception)
			Return exMessage
		End Function

		''' <summary>
		''' The cache key is exceptionType.FullName. It shares an entry with string lookups only
		''' when those pass exactly that spelling, including "+" for nested types.
		''' </summary>
		Public Function GetMessage(ByVal callingAssemblyConfigName As String, _
			ByVal callingAssemblyLocation As String, ByVal exceptionType As Type, _
			ByVal type As String, ByVal exception As Exception) As ExceptionMessage

			' Messageversion requested
			' Check if exception-type messages are cached
			' If not find them, parse messages and replace vars and cache them.
			Dim exMessage As ExceptionMessage = Me.GetExceptionMessage(callingAssemblyConfigName, callingAssemblyLocation, exceptionType, type)
			exMessage = New ExceptionMessage(exMessage.Caption, exMessage.Message, exMessage.Code, exMessage.Measure)
			exMessage.ReplaceInMessage(exception)
			Return exMessage
		End Function

		''' <summary>
		''' No substitution here. Message holds the template of this cached instance.
		''' </summary>
		Friend Function GetMessage(ByVal callingAssemblyConfigName As String, _
			ByVal callingAssemblyLocation As String, _
			ByVal exceptionTypeName As String, _
			ByVal type As String) As ExceptionMessage

			' Messageversion requested
			' Check if exception-type messages are cached
			' If not find them, parse messages and cache them.
			Return Me.GetExceptionMessage(callingAssemblyConfigName, callingAssemblyLocation, exceptionTypeName, type)
		End Function

		''' <summary>
		''' Uses the framework assembly's config name and location instead of a caller's, and
		''' returns the cached instance. The copying overloads build their templates from the cached
		''' Message, so filling this instance would change their output too.
		''' </summary>
		Friend Function GetMessage(ByVal exceptionTypeName As String, ByVal type As String) As ExceptionMessage
			Dim assemblyLocation As String = ConfigurationManager.Instance.FrameworkAssemblyLocation
			Dim frameworkAssemblyConfigName As String = ConfigurationManager.Instance.FrameworkAssamblyConfigName

			If _log.IsDebugEnabled Then
				_log.Debug("GetMessage: FrameworkAssemblyConfigName=" + frameworkAssemblyConfigName + "  location:" + assemblyLocation)
			End If

			Return GetExceptionMessage(frameworkAssemblyConfigName, assemblyLocation, exceptionTypeName, type)
		End Function

		Public Function GetMessage(ByVal exceptionTypeName As String, _
								   ByVal type As String, _
								   ByVal exception As Exception) As ExceptionMessage

			' Like the Friend overload above, this one reads from the framework's own config, then
			' copies and fills the template.
			Dim assemblyLocation As String = ConfigurationManager.Instance.FrameworkAssemblyLocation
			Dim frameworkAssemblyConfigName As String = ConfigurationManager.Instance.FrameworkAssamblyConfigName

			If _log.IsDebugEnabled Then
				_log.Debug("GetMessage: FrameworkAssemblyConfigName=" + frameworkAssemblyConfigName + "  location:" + assemblyLocation)
			End If

			Dim exMessage As ExceptionMessage = GetExceptionMessage(frameworkAssemblyConfigName, assemblyLocation, exceptionTypeName, type)
			exMessage = New ExceptionMessage(exMessage.Caption, exMessage.Message, exMessage.Code, exMessage.Measure)
			exMessage.ReplaceInMessage(exception)
			Return exMessage
		End Function

		''' <summary>
		''' Passed arguments are applied by String.Format after any the exception carries itself.
		''' </summary>
		Public Function GetMessage(ByVal callingAssemblyConfigName As String, _
								   ByVal callingAssemblyLocation As String, _
								   ByVal exceptionTypeName As String, _
			 ByVal type As String, ByVal exception As Exception, _
			 ByVal arguments As String()) As ExceptionMessage

			' Messageversion requested
			' Check if exception-type messages are cached
			' If not find them, parse messages and replace vars and cache them.
			Dim exMessage As ExceptionMessage = Me.GetExceptionMessage(callingAssemblyConfigName, callingAssemblyLocation, exceptionTypeName, type)
			exMessage = New ExceptionMessage(exMessage.Caption, exMessage.Message, exMessage.Code, exMessage.Measure)
			exMessage.ReplaceInMessage(exception, arguments)
			Return exMessage
		End Function

		Public Function GetMessage(ByVal exceptionTypeName As String, _
								   ByVal type As String, _
								   ByVal exception As Exception, _
								   ByVal arguments As String()) As ExceptionMessage

			Dim assemblyLocation As String = ConfigurationManager.Instance.FrameworkAssemblyLocation
			Dim frameworkAssemblyConfigName As String = ConfigurationManager.Instance.FrameworkAssamblyConfigName

			If _log.IsDebugEnabled Then
				_log.Debug("GetMessage: FrameworkAssemblyConfigName=" + frameworkAssemblyConfigName + "  location:" + assemblyLocation)
			End If

			Dim exMessage As ExceptionMessage = GetExceptionMessage(frameworkAssemblyConfigName, assemblyLocation, exceptionTypeName, type)
			exMessage = New ExceptionMessage(exMessage.Caption, exMessage.Message, exMessage.Code, exMessage.Measure)
			exMessage.ReplaceInMessage(exception, arguments)
			Return exMessage
		End Function

		''' <summary>
		''' The cache key is the name exactly as given, case-sensitive. The first lookup of a name
		''' decides for all later callers whichever config file they pass. Fallback order is the
		''' requested type, then this exception's "default", then the System.Exception "default".
		''' For example, "Detailed" requested from a section that has only "default" returns that
		''' "default". The lock is released in a Finally block on every path.
		''' </summary>
		Private Function GetExceptionMessage(ByVal callingAssemblyConfigName As String, _
			ByVal callingAssemblyLocation As String, ByVal exceptionTypeName As String, _
			ByVal type As String) As ExceptionMessage

			' Messageversion requested
			' Check if exception-type messages are cached
			' If not find them, parse messages and cache them.
			Dim exceptionSection As XmlSection
			Dim exceptionTypeHashtable As Hashtable
			' The lock also covers the config read and GetMessages parsing, so the first load of
			' one type blocks lookups for every other type.
			Monitor.Enter(_exceptionTypeHashtable)
			Try
			' type must not be Nothing. Lowercasing matches the keys from GetMessages, so
			' "Detailed" and "DETAILED" find the same entry.
			type = type.ToLower()
			If _exceptionTypeHashtable.ContainsKey(exceptionTypeName) Then
				exceptionTypeHashtable = CType(_exceptionTypeHashtable(exceptionTypeName), Hashtable)
			Else
				' Only the first request for a name reads config, using the file and location that
				' this caller passed.
				exceptionSection = CType(ConfigurationManager.Instance.GetXmlSection( _
					ConfigurationManager.Instance.FrameworkAssambly, _
					callingAssemblyConfigName, _
					callingAssemblyLocation, _
					_EXCEPTION_CONFIG_SECTION + "/" + exceptionTypeName), XmlSection)
				If Not (exceptionSection Is Nothing) Then
					' There are messages for exceptiontype in assembly-config-file
					exceptionTypeHashtable = GetMessages(exceptionSection, exceptionTypeName)
					' GetMessages returns an empty table rather than Nothing when no node parses.
					' Such a type is cached with that empty table, and each lookup for it ends at
					' the System.Exception "default".
					If Not exceptionTypeHashtable Is Nothing Then
						_exceptionTypeHashtable.Add(exceptionTypeName, exceptionTypeHashtable)
					Else
						exceptionTypeHashtable = CType(_exceptionTypeHashtable(_ROOT_EXCEPTION_TYPE), Hashtable)
					End If
				Else
					' With no section, the name is mapped to the shared System.Exception table.
					' Config is not searched again for it, and a request for "detailed" returns
					' the root "detailed".
					exceptionTypeHashtable = CType(_exceptionTypeHashtable(_ROOT_EXCEPTION_TYPE), Hashtable)
					_exceptionTypeHashtable.Add(exceptionTypeName, exceptionTypeHashtable)
				End If
			End If

			If exceptionTypeHashtable.ContainsKey(type) Then
				Return CType(exceptionTypeHashtable(type), ExceptionMessage)
			Else
				' A type's own "default" is preferred over the root one, so a section with only
				' "default" answers every message type itself.
				If exceptionTypeHashtable.ContainsKey(DEFAULT_TYPE) Then
					Return CType(exceptionTypeHashtable(DEFAULT_TYPE), ExceptionMessage)
				Else
					exceptionTypeHashtable = CType(_exceptionTypeHashtable(_ROOT_EXCEPTION_TYPE), Hashtable)
					Return CType(exceptionTypeHashtable(DEFAULT_TYPE), ExceptionMessage)
				End If
			End If
			Finally
				Monitor.Exit(_exceptionTypeHashtable)
			End Try
		End Function

		Private Function GetExceptionMessage(ByVal callingAssemblyConfigName As String, _
			 ByVal callingAssemblyLocation As String, ByVal exceptionType As Type, _
			 ByVal type As String) As ExceptionMessage

			' Messageversion requested
			' Check if exception-type messages are cached
			' If not find them, parse messages and cache them.
			Dim exceptionSection As XmlSection
			Dim exceptionTypeHashtable As Hashtable
			' Apart from keying by FullName, this overload follows the same steps as the string
			' overload.
			Dim exceptionTypeName As String = exceptionType.FullName
			Monitor.Enter(_exceptionTypeHashtable)
			Try
			type = type.ToLower()
			If _exceptionTypeHashtable.ContainsKey(exceptionTypeName) Then
				exceptionTypeHashtable = CType(_exceptionTypeHashtable(exceptionTypeName), Hashtable)
			Else
				exceptionSection = CType(ConfigurationManager.Instance.GetXmlSection( _
								 ConfigurationManager.Instance.FrameworkAssambly, _
								 callingAssemblyConfigName, _
								 callingAssemblyLocation, _
								 _EXCEPTION_CONFIG_SECTION + "/" + exceptionTypeName), XmlSection)
				If Not (exceptionSection Is Nothing) Then
					' There are messages for exceptiontype in assembly-config-file
					exceptionTypeHashtable = GetMessages(exceptionSection, exceptionTypeName)
					If Not exceptionTypeHashtable Is Nothing Then
						_exceptionTypeHashtable.Add(exceptionTypeName, exceptionTypeHashtable)
					Else
						exceptionTypeHashtable = CType(_exceptionTypeHashtable(_ROOT_EXCEPTION_TYPE), Hashtable)
					End If
				Else
					exceptionTypeHashtable = CType(_exceptionTypeHashtable(_ROOT_EXCEPTION_TYPE), Hashtable)
					_exceptionTypeHashtable.Add(exceptionTypeName, exceptionTypeHashtable)
				End If
			End If

			If exceptionTypeHashtable.ContainsKey(type) Then
				Return CType(exceptionTypeHashtable(type), ExceptionMessage)
			Else
				If exceptionTypeHashtable.ContainsKey(DEFAULT_TYPE) Then
					Return CType(exceptionTypeHashtable(DEFAULT_TYPE), ExceptionMessage)
				Else
					exceptionTypeHashtable = CType(_exceptionTypeHashtable(_ROOT_EXCEPTION_TYPE), Hashtable)
					Return CType(exceptionTypeHashtable(DEFAULT_TYPE), ExceptionMessage)
				End If
			End If
			Finally
				Monitor.Exit(_exceptionTypeHashtable)
			End Try
		End Function

		''' <summary>
		''' Builds a table from each "message" node. The node text is the template, "type" gives the
		''' lowercased key, "code" and "measure" are required and "caption" is optional. Returns an
		''' empty table when the section is Nothing or has no child nodes.
		''' </summary>
		Private Function GetMessages(ByVal exceptionSection As XmlSection, ByVal exceptionTypeName As String) As Hashtable
			Dim exceptionTypeHashtable As New Hashtable()
			Dim exceptionNode As XmlNode
			Dim captionAttribute As XmlAttribute
			Dim caption As String
			Dim code As String
			Dim message As String
			Dim messageType As String
			Dim measure As String
			Dim exMessage As ExceptionMessage
			Dim i As Integer
			If Not exceptionSection Is Nothing Then
				If exceptionSection.HasChildNodes Then
					Dim exceptionNodes As XmlNodeList = exceptionSection.GetNodes(_MESSAGE_NODE)
					' Set before the loop so the Catch can log the node that failed; from then on
					' it holds the current node.
					exceptionNode = Nothing
					For i = 0 To exceptionNodes.Count - 1
						Try
							exceptionNode = exceptionNodes.Item(i)
							' InnerText flattens any child elements into plain text.
							message = exceptionNode.InnerText
							captionAttribute = exceptionNode.Attributes(_MESSAGE_CAPTION_ATTRIBUTE)
							If Not captionAttribute Is Nothing Then
								caption = captionAttribute.Value
							Else
								caption = Nothing
							End If
							' A missing type, code or measure attribute makes Attributes return
							' Nothing, and reading Value throws. The Catch logs that node and
							' parsing goes on with the next one.
							messageType = exceptionNode.Attributes(_MESSAGE_TYPE_ATTRIBUTE).Value
							code = exceptionNode.Attributes(_MESSAGE_CODE_ATTRIBUTE).Value
							measure = exceptionNode.Attributes(_MESSAGE_MEASURE_ATTRIBUTE).Value
							exMessage = New ExceptionMessage(caption, message, code, measure)
							' A second node with the same type, in any letter case, makes
							' Hashtable.Add throw ArgumentException. That exception is not caught
							' here and leaves GetMessages.
							exceptionTypeHashtable.Add(messageType.ToLower(), exMessage)
							If _log.IsDebugEnabled Then
								_log.Debug("Found message:" + exMessage.ToString())
							End If
						Catch ex As NullReferenceException
							_log.Error(String.Format(_resourceManager.GetString("INVALID_MESSAGE_NODE"), XmlSection.Node2Xml(exceptionNode), exceptionTypeName))
						End Try
					Next
				End If
			End If
			Return exceptionTypeHashtable
		End Function

	End Class

End Namespace
