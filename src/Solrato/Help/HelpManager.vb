Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Solrato.ConfigurationManagement
Imports Solrato.ExceptionManagement
Imports Solrato.MessageManagement
Imports Solrato.Exceptions

Namespace Help
	''' ----------------------------------------------------------------
	''' <summary>
	''' This singleton class is used by applications to display
	''' help during the runtime of an application. Certain settings
	''' may be set in the applications configuration file using the
	''' following format: 
	'''		<appSettings>
	'''			<add key="helpFile" value="....file path..." />
	'''		</appSettings>
	''' </summary>
	''' ----------------------------------------------------------------
	Public Class HelpManager

	#Region "Singleton Pattern"

		Private Shared _instance As HelpManager

		''' ----------------------------------------------------------------
		''' <summary>
		''' Public accessor to the Manager. Ensures only
		''' 1 instance exists.
		''' </summary>
		''' <value>A HelpManager</value>
		''' ----------------------------------------------------------------
		Public Shared ReadOnly Property [Instance]() As HelpManager
			Get
				' The lock is held only while the instance is checked and created, so concurrent
				' first calls build a single HelpManager.
				Monitor.Enter(_MONITOR)
				Try
					If (_instance Is Nothing) Then
						_instance = New HelpManager
					End If
				Finally
					Monitor.Exit(_MONITOR)
				End Try

				Return _instance
			End Get
		End Property

	#End Region

	#Region "Properties"

		Private _helpFilePath As String

		''' ----------------------------------------------------------------
		''' <summary>
		''' Gets or sets the helpFilePath to the compiled help file.
		''' </summary>
		''' <Value>A string.</value>
		''' <remarks>
		''' If the file specified is not found, an InvalidArgumentException
		''' will be thrown. 
		''' 
		''' If there is no directory part to the path, the application
		''' startup directory will be used.
		''' </remarks>
		''' ----------------------------------------------------------------
		Public Property HelpFilePath() As String
			Get
				Return _helpFilePath
			End Get
			Set(ByVal Value As String)
				'if there is not directory part, then assume the application startup folder.
				If (Path.GetDirectoryName(Value) Is Nothing) OrElse (Path.GetDirectoryName(Value).Length = 0) Then
					' A bare name such as "lab.chm" becomes StartupPath\lab.chm.
					_helpFilePath = Application.StartupPath
					_helpFilePath &= Path.DirectorySeparatorChar & Value
				Else
					_helpFilePath = Value
				End If


				'make sure the file exists.
				If Not File.Exists(_helpFilePath) Then
					Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidDirectory, _helpFilePath)
				End If
			End Set
		End Property

	#End Region

	#Region "Private Methods"

		''' ----------------------------------------------------------------------
		''' <summary>
		''' [Constructor]
		''' - Finds the file helpFile if the settings is set.
		''' </summary>
		''' ----------------------------------------------------------------------
		Private Sub New()
			MyBase.New()

			' Resolves the "helpFile" application setting, if one is given.
			_helpFilePath = ConfigurationManager.Instance.GetDirectorySetting(_HELP_FILE)

			If _helpFilePath Is Nothing Then
				Try
					'look for <<executable path>>.chm
					'for convenience sake.
					_helpFilePath = String.Concat(Application.ExecutablePath, _HELP_FILE_EXTENSION)
				Catch ex As Exception
					ExceptionManager.Instance.LogException(ex)
					_helpFilePath = Nothing
				End Try

			Else

				' A configured bare file name is resolved against the startup folder, the same way
				' as the HelpFilePath setter.
				If (Path.GetDirectoryName(_helpFilePath) Is Nothing) OrElse (Path.GetDirectoryName(_helpFilePath).Length = 0) Then
					_helpFilePath = Application.StartupPath & Path.DirectorySeparatorChar & _helpFilePath
				End If

			End If

		End Sub

	#End Region

	#Region "Public methods"

	#Region "Show Help with no exception on file does not exist"
		''' ----------------------------------------------------------------------
		''' <summary>
		''' This method displays the default Microsoft help screen, the contents page.
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' ----------------------------------------------------------------------
		Public Sub ShowHelp(ByVal owner As Form)
			' Nothing means no path could be determined, which shows noHelpFile. A path that is
			' set but missing on disk shows helpFileDoesNotExist with the path.
			If _helpFilePath IsNot Nothing Then
				If (File.Exists(_helpFilePath)) Then
					System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath)
				Else
					MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _HELP_FILE_DOES_NOT_EXIST, _helpFilePath)
				End If
			Else
				MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _NO_HELP_FILE)
			End If
		End Sub
		''' ----------------------------------------------------------------
		''' <summary>
		''' This method displays the default Microsoft help screen, the contents page.
		'''	An exception is thrown if the help does not exist.
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' ----------------------------------------------------------------
		Public Sub ShowHelpWithException(ByVal owner As Form)
			' File.Exists returns False for Nothing, so an unset path also throws, with Nothing as
			' the argument.
			If (File.Exists(_helpFilePath)) Then
				System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath)
			Else
				Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidDirectory, _helpFilePath)
			End If
		End Sub
	#End Region

	#Region "Show Help from a specified keyword.. no exception on file does not exist"

		''' ----------------------------------------------------------------
		''' <summary>
		''' This method attempts to find a title from the specified
		''' table of contents that matches the string specified. If a suitable
		''' match is found, that topic is loaded into the Help viewer window.
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' <param name="keyword">The keyword to look up</param>
		''' ----------------------------------------------------------------
		Public Sub ShowHelp(ByVal owner As Form, ByVal keyword As String)
			If _helpFilePath IsNot Nothing Then
				If File.Exists(_helpFilePath) Then
					System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath, keyword)
				Else
					MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _HELP_FILE_DOES_NOT_EXIST, _helpFilePath)
				End If
			Else
				MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _NO_HELP_FILE)
			End If
		End Sub
		''' ----------------------------------------------------------------
		''' <summary>
		''' This method attempts to find a title from the specified
		''' table of contents that matches the string specified. If a suitable
		''' match is found, that topic is loaded into the Help viewer window.
		'''	An exception is thrown if the help does not exist.
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' <param name="keyword">The keyword to look up</param>
		''' ----------------------------------------------------------------
		Public Sub ShowHelpWithException(ByVal owner As Form, ByVal keyword As String)
			If File.Exists(_helpFilePath) Then
				System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath, keyword)
			Else
				Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidDirectory, _helpFilePath)
			End If
		End Sub
	#End Region

	#Region "Show Help for a specified file and navigator...no exception on file does not exist"
		''' <summary>
		''' This method displays help for topics in the specified
		''' table of contents. The user controls which topics are shown.
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' <param name="navigator">A HelpNavigator enumerated value.</param>
		''' <remarks>
		''' If no help file is found, a dialog message is shown.
		''' </remarks>
		Public Sub ShowHelp(ByVal owner As Form, ByVal navigator As HelpNavigator)
			If _helpFilePath IsNot Nothing Then
				If (File.Exists(_helpFilePath)) Then
					System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath, navigator)
				Else
					MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _HELP_FILE_DOES_NOT_EXIST, _helpFilePath)
				End If
			Else
				MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _NO_HELP_FILE)
			End If
		End Sub
		''' <summary>
		''' This method displays help for topics in the specified
		''' table of contents. The user controls which topics are shown.
		'''	An exception is thrown if the help does not exist.
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' <param name="navigator">A HelpNavigator enumerated value.</param>
		Public Sub ShowHelpWithException(ByVal owner As Form, ByVal navigator As HelpNavigator)
			If (File.Exists(_helpFilePath)) Then
				System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath, navigator)
			Else
				Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidDirectory, _helpFilePath)
			End If
		End Sub
	#End Region

	#Region "Show Help for a specified output and navigator...no exception on file does not exist"
		''' <summary>
		''' This method displays help for topics in the specified
		''' table of contents. The user controls which topics are shown.
		''' 
		'''   Navigator            Param
		'''     HelpNavigator.Find      Word to find in File or null 
		'''     HelpNavigator.Index    Word or string to be located in file, or null 
		'''     HelpNavigator.Topic     Name of topic in .chm file 
		'''     HelpNavigator.Keyword   Valid keyword listed in .chm file 
		'''     HelpNavigator.TableOfContents   File offset for the part of file to be shown (output only)
		''' 
		''' 
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' <param name="navigator">A HelpNavigator enumerated value.</param>
		''' <param name="param">
		''' An object whose meaning is dependent on the navigator object.
		''' Topics can be given either as their full display path (including the trailing
		''' .html) or as their path relative to the file. E.g, a call to show the application's
		'''	help file, (appName.chm) on topic help1.html would display as follows:
		'''   help1.html  or help1 or <<directory to appName.chm>>\appName.chm::/help1.html
		''' </param>
		''' <remarks>
		''' If no help file is found, a dialog message is shown.
		''' </remarks>
		Public Sub ShowHelp(ByVal owner As Form, ByVal navigator As HelpNavigator, ByVal param As Object)
			If _helpFilePath IsNot Nothing Then
				If (File.Exists(_helpFilePath)) Then
					' ugly hack but we need to ensure that if the html extension is not present we must add it.
					If navigator = HelpNavigator.Topic Then
						Dim tmp As String = param.ToString()

						' The check ignores case. "help1" becomes "help1.htm", while "help1.htm"
						' and "Help1.HTML" are passed unchanged.
						If Not tmp.ToLower().EndsWith(_HELP_TOPIC_EXTENSION) AndAlso Not tmp.ToLower().EndsWith(_FULL_HELP_TOPIC_EXTENSION) Then
							tmp &= _HELP_TOPIC_EXTENSION
						End If

						System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath, navigator, tmp)
					Else
						' For every navigator except Topic, the parameter is passed to the viewer
						' unchanged.
						System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath, navigator, param)
					End If
				Else
					MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _HELP_FILE_DOES_NOT_EXIST, _helpFilePath)
				End If
			Else
				MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _NO_HELP_FILE)
			End If
		End Sub
		''' <summary>
		''' This method displays help for topics in the specified
		''' table of contents. The user controls which topics are shown.
		''' 
		'''   Navigator            Param
		'''     HelpNavigator.Find      Word to find in File or null 
		'''     HelpNavigator.Index    Word or string to be located in file, or null 
		'''     HelpNavigator.Topic     Name of topic in .chm file 
		'''     HelpNavigator.Keyword   Valid keyword listed in .chm file 
		'''     HelpNavigator.TableOfContents   File offset for the part of file to be shown (output only)
		'''     
		'''	An exception is thrown if the help does not exist.
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' <param name="navigator">A HelpNavigator enumerated value.</param>
		''' <param name="param">
		''' An object whose meaning is dependent on the navigator object.
		''' Topics can be given either as their full display path (including the trailing
		''' .html) or as their path relative to the file. E.g, a call to show the application's
		'''	help file, (appName.chm) on topic help1.html would display as follows:
		'''   help1.html  or help1 or <<directory to appName.chm>>\appName.chm::/help1.html
		''' </param>
		Public Sub ShowHelpWithException(ByVal owner As Form, ByVal navigator As HelpNavigator, ByVal param As Object)
			If (File.Exists(_helpFilePath)) Then
				If navigator = HelpNavigator.Topic Then
					Dim tmp As String = param.ToString()

					If Not tmp.ToLower().EndsWith(_HELP_TOPIC_EXTENSION) AndAlso Not tmp.ToLower().EndsWith(_FULL_HELP_TOPIC_EXTENSION) Then
						tmp &= _HELP_TOPIC_EXTENSION
					End If

					System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath, navigator, tmp)
				Else
					System.Windows.Forms.Help.ShowHelp(owner, _helpFilePath, navigator, param)
				End If
			Else
				Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidDirectory, _helpFilePath)
			End If
		End Sub
	#End Region

	#Region "Show Help for Index... no exception on file does not exist"

		''' ----------------------------------------------------------------
		''' <summary>
		''' This method displays the index page of the help file.
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' ----------------------------------------------------------------
		Public Sub ShowHelpIndex(ByVal owner As Form)
			If _helpFilePath IsNot Nothing Then
				If File.Exists(_helpFilePath) Then
					System.Windows.Forms.Help.ShowHelpIndex(owner, _helpFilePath)
				Else
					MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _HELP_FILE_DOES_NOT_EXIST, _helpFilePath)
				End If
			Else
				MessageManager.Instance.ShowDialog(owner, _HELP_MESSAGES, _NO_HELP_FILE)
			End If
		End Sub
		''' ----------------------------------------------------------------
		''' <summary>
		''' This method displays the index page of the help file.
		'''	An exception is thrown if the help does not exist.
		''' </summary>
		''' <param name="owner">The owner of the new help form.</param>
		''' ----------------------------------------------------------------
		Public Sub ShowHelpIndexWithException(ByVal owner As Form)
			If File.Exists(_helpFilePath) Then
				System.Windows.Forms.Help.ShowHelpIndex(owner, _helpFilePath)
			Else
				Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidDirectory, _helpFilePath)
			End If
		End Sub
	#End Region

	#End Region

	#Region "Private constants"

		''' <summary>
		''' This string is used only as the lock object for creating the singleton.
		''' </summary>
		Private Const _MONITOR As String = "monitor"

		Private Const _HELP_FILE As String = "helpFile"
		Private Const _HELP_MESSAGES As String = "helpMessages"

		Private Const _NO_HELP_FILE As String = "noHelpFile"
		Private Const _HELP_FILE_DOES_NOT_EXIST As String = "helpFileDoesNotExist"

		'to support pure .chm file viewing, we need the correct extensions.
		Private Const _HELP_FILE_EXTENSION As String = ".chm"
		Private Const _HELP_TOPIC_EXTENSION As String = ".htm"
		''' <summary>
		''' This evaluates to ".html", so topics ending in either ".htm" or ".html" are left
		''' unchanged.
		''' </summary>
		Private Const _FULL_HELP_TOPIC_EXTENSION As String = _HELP_TOPIC_EXTENSION & "l"
	#End Region
	End Class
End Namespace
