' Looks up message definitions by section and key in the calling assembly's XML configuration,
' builds Message objects from them, and then returns the object, returns only its text, or shows
' it in a dialog over an owner form. Each public lookup method works out the caller's config file
' name and folder itself and passes them to GetMessageNode, which fetches the matching message
' element. CreateMessageFromNode turns that element into either a standard or a custom-button
' Message, and ReplaceInMessage expands the newline marker and fills placeholders along the way.
' Display requests end in the owner-taking overloads, which settle on a usable owner form, wait
' until it is not minimized, and hand the message to MessageDialogBox. When a message is missing,
' retrieval methods return Nothing, while display methods report a MessageException through
' ExceptionManager and do not throw.
Imports System.ComponentModel.Design
Imports system.Collections.Specialized

Imports log4Net
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath

Imports Solrato.ConfigurationManagement
Imports Solrato.ExceptionManagement
Imports Solrato.LogManagement
Imports Solrato.Windows.Forms
Imports Solrato.XmlManagement

Namespace MessageManagement
	''' <summary>
	''' Singleton service: the constructor is private, so the only way to get an object is the
	''' shared Instance property.
	''' </summary>
	Public Class MessageManager
#Region " Constants "
        ''' <summary>
        ''' Root of the configuration path; GetMessageNode appends "/" and the caller's section name
        ''' to it, so sectionName "Orders" is looked up under "Solrato.MessageManagement/Orders".
        ''' </summary>
        Private Const _MESSAGE_CONFIG_SECTION As String = "Solrato.MessageManagement"
        ''' <summary>
        ''' The attribute names below describe the message element that CreateMessageFromNode reads:
        ''' key identifies it, while caption, icon and helpRef apply to every message.
        ''' </summary>
        Private Const _KEY_ATTRIBUTE As String = "key"
        Private Const _CAPTION_ATTRIBUTE As String = "caption"
        Private Const _ICON_ATTRIBUTE As String = "icon"
        ''' <summary>
        ''' buttons and defaultButton are read only for standard messages, that is, when
        ''' customButtons is absent.
        ''' </summary>
        Private Const _BUTTONS_ATTRIBUTE As String = "buttons"
        ''' <summary>
        ''' If this attribute is present, the message becomes a custom-button message, and the three
        ''' index attributes below are read in place of buttons and defaultButton.
        ''' </summary>
        Private Const _CUSTOM_BUTTONS_ATTRIBUTE As String = "customButtons"
        Private Const _DEFAULT_BUTTON_ATTRIBUTE As String = "defaultButton"
        Private Const _DEFAULT_BUTTON_INDEX_ATTRIBUTE As String = "defaultButtonIndex"
        Private Const _CANCEL_BUTTON_INDEX_ATTRIBUTE As String = "cancelButtonIndex"
        Private Const _CLOSE_BUTTON_INDEX_ATTRIBUTE As String = "closeButtonIndex"
        Private Const _HELPREF_ATTRIBUTE As String = "helpRef"
        ''' <summary>
        ''' Element name used in the XPath built by GetMessageNode, so every message definition must
        ''' be an element with exactly this name directly inside its section node.
        ''' </summary>
        Private Const _MESSAGE_NODE As String = "message"
		''' <summary>
		''' Visual Basic does not treat a backslash as an escape character, so this is the literal
		''' three-character sequence backslash, backslash, n as it is typed into the configuration
		''' text.
		''' </summary>
		Friend Const NEW_LINE_STRING As String = "\\n"
		''' <summary>
		''' Each occurrence of the marker becomes a single line feed character in the message text.
		''' </summary>
		Friend Const NEW_LINE_REPLACEMENT As String = vbLf
#End Region
#Region " Fields "
		''' <summary>
		''' Created lazily by Instance and reused for the life of the process.
		''' </summary>
		Private Shared _instance As MessageManager
		''' <summary>
		''' Shared, but assigned in the instance constructor, so it is set only after Instance has
		''' been read once; every method that logs reaches it through an instance obtained that way.
		''' </summary>
		Private Shared _log As ILog
		Private Shared _resourceManager As ResourceManager
#End Region
#Region " Interop Methods "
		''' <summary>
		''' Win32 call used to flash the title bar of a minimized owner so the user notices that a
		''' message is waiting; the handle is passed as a 32-bit integer.
		''' </summary>
		Private Declare Function FlashWindow Lib "user32" (ByVal hwnd As Integer, ByVal bInvert As Integer) As Integer
#End Region
#Region " Properties "
		''' <summary>
		''' Returns the one MessageManager, creating it on first use.
		''' </summary>
		Public Shared ReadOnly Property Instance() As MessageManager
			Get
				' The null check and the creation both sit inside the lock, so two threads that
				' make the first call at the same time still get the same single instance.
				SyncLock "instance"
					If (_instance Is Nothing) Then
						_instance = New MessageManager()
					End If
				End SyncLock
				Return _instance
			End Get
		End Property
#End Region

        ''' <summary>
        ''' Runs once, from Instance, and fills the shared logger and resource manager that the rest
        ''' of the class reads.
        ''' </summary>
        Private Sub New()
            _log = Solrato.LogManagement.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
            _resourceManager = New ResourceManager("MessageManagement", Me.GetType().Assembly())
        End Sub

#Region " Public Methods "
#Region " GetMessage Methods "
		''' <summary>
		''' Returns the Message defined for the key in the section, or Nothing when the section or
		''' key is not found; the text still has its newline marker expanded, but no placeholders
		''' are filled.
		''' </summary>
		Public Function GetMessage(ByVal sectionName As String, ByVal messageKey As String) As Message
			Dim configFileName As String
			' GetCallingAssembly reports the assembly of the method that called this one. That is
			' why every public overload repeats these steps itself: moving them into a shared
			' private helper would make the helper's caller, this class's own assembly, the
			' "calling assembly".
			Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
			' For example, a caller loaded from C:\App\Orders.dll gives the config name
			' "Orders.dll.config", and the next line narrows the location to the folder C:\App.
			configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
			callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

			If (_log.IsDebugEnabled) Then _log.Debug("GetMessage: CallingAssemblyConfigName=" & configFileName & _
					"" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

			' A missing message is not an error here; the caller gets Nothing and decides what to
			' do.
			If Not (messageNode Is Nothing) Then
				Return Me.CreateMessageFromNode(messageNode, Nothing)
			Else
				Return Nothing
			End If
		End Function

        ''' <summary>
        ''' Same lookup as the overload above, but the arguments are passed to String.Format, so
        ''' "{0}" in the text becomes arguments(0); a placeholder index beyond the array's length
        ''' makes String.Format throw a FormatException.
        ''' </summary>
        Public Function GetMessage(ByVal sectionName As String, ByVal messageKey As String, _
                                   ByVal arguments() As String) As Message
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then _log.Debug("GetMessage: CallingAssemblyConfigName=" & configFileName & _
                    "" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not (messageNode Is Nothing) Then
                Return Me.CreateMessageFromNode(messageNode, arguments)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns only the message body, trimmed, without building a Message. Unlike GetMessage,
        ''' this overload neither expands the newline marker nor formats placeholders.
        ''' </summary>
        Public Overloads Function GetMessageText(ByVal sectionName As String, ByVal messageKey As String) As String
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then _log.Debug("GetMessageText: CallingAssemblyConfigName=" & configFileName & _
                    "" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            ' The text is read from the element's first child node, so the message body must come
            ' first inside the element; the body must also be a node whose Value is set (text, for
            ' example) for this branch to return it.
            If Not messageNode Is Nothing AndAlso Not messageNode.FirstChild.Value Is Nothing Then
                Return messageNode.FirstChild.Value.Trim()
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Same as the overload above, except that the trimmed text is passed through
        ''' ReplaceInMessage, so newline markers are expanded and placeholders are filled from
        ''' arguments.
        ''' </summary>
        Public Overloads Function GetMessageText(ByVal sectionName As String, ByVal messageKey As String, _
                                    ByVal arguments() As String) As String
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then _log.Debug("GetMessageText: CallingAssemblyConfigName=" & configFileName & _
                    "" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing AndAlso Not messageNode.FirstChild.Value Is Nothing Then
                Return ReplaceInMessage(messageNode.FirstChild.Value.Trim(), arguments)
            Else
                Return Nothing
            End If
        End Function
#End Region
#Region " ShowDialog(...) Methods "
        ''' <summary>
        ''' Looks up the message and shows it modally over owner; a null owner is resolved later, in
        ''' ShowDialog(owner, message).
        ''' </summary>
        Public Overloads Function ShowDialog(ByVal owner As Form, ByVal sectionName As String, ByVal messageKey As String) As DialogResult
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then _log.Debug("ShowDialog: CallingAssemblyConfigName=" & configFileName & _
                    "" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, Nothing)
                Return Me.ShowDialog(owner, message)
            Else
                ' A missing key is reported to the user as a MessageNotFound exception carrying
                ' the section and key, and is not thrown to the caller.
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
            ' Reached only when the message was not found, so the caller sees Cancel both when the
            ' user cancels and when the definition is missing.
            Return System.Windows.Forms.DialogResult.Cancel
        End Function

		''' <summary>
		''' Non-modal counterpart of the ShowDialog overload above; a missing key is reported the
		''' same way, and nothing is returned.
		''' </summary>
		Public Overloads Sub Show(ByVal owner As Form, ByVal sectionName As String, ByVal messageKey As String)
			Dim configFileName As String
			Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
			configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
			callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

			If (_log.IsDebugEnabled) Then _log.Debug("Show: CallingAssemblyConfigName=" & configFileName & _
					"" & "  location:" & callingAssemblyLocation)

			Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

			If Not messageNode Is Nothing Then
				Dim message As Message = Me.CreateMessageFromNode(messageNode, Nothing)
				Me.Show(owner, message)
			Else
				ExceptionManager.Instance.ShowDialog(owner, _
													  New MessageException(MessageExceptionType.MessageNotFound, _
																		   New String() {sectionName, messageKey}))
			End If
		End Sub

		''' <summary>
		''' Ownerless variant: the topmost form becomes the owner, and the owner check is made
		''' before the configuration is read.
		''' </summary>
		Public Overloads Function ShowDialog(ByVal sectionName As String, ByVal messageKey As String) As DialogResult
			Dim configFileName As String
			Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
			configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
			Dim messageNode As XmlNode

			' Without any open form there is nothing to own the dialog, so this fails with
			' UnknownOwnerForm and never reaches the lookup or the not-found report.
			Dim owner As Form = DialogBoxManager.Instance.GetTopForm()
			If owner Is Nothing Then
				Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
			End If

			' The folder is taken only after the owner check has passed; the config file name was
			' already derived from the full path above.
			callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

			messageNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

			If Not messageNode Is Nothing Then
				Dim message As Message = Me.CreateMessageFromNode(messageNode, Nothing)
				Return Me.ShowDialog(owner, message)
			Else
				ExceptionManager.Instance.ShowDialog(owner, _
													  New MessageException(MessageExceptionType.MessageNotFound, _
																		   New String() {sectionName, messageKey}))
			End If
			Return System.Windows.Forms.DialogResult.Cancel
		End Function

		''' <summary>
		''' Non-modal ownerless variant with the same owner rule: the topmost form, or
		''' UnknownOwnerForm when there is none.
		''' </summary>
		Public Overloads Sub Show(ByVal sectionName As String, ByVal messageKey As String)
			Dim configFileName As String
			Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
			configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
			Dim messageNode As XmlNode

			Dim owner As Form = DialogBoxManager.Instance.GetTopForm()
			If owner Is Nothing Then
				Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
			End If

			callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

			messageNode = Me.GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

			If Not messageNode Is Nothing Then
				Dim message As Message = Me.CreateMessageFromNode(messageNode, Nothing)
				Me.Show(owner, message)
			Else
				ExceptionManager.Instance.ShowDialog(owner, _
													  New MessageException(MessageExceptionType.MessageNotFound, _
																			New String() {sectionName, messageKey}))
			End If
		End Sub

		''' <summary>
		''' arguments is a ParamArray, so callers can list values inline. When no extra values are
		''' given, an empty array is passed, not Nothing, and String.Format still runs, so text
		''' containing "{0}" then throws a FormatException.
		''' </summary>
		Public Overloads Function ShowDialog(ByVal owner As Form, ByVal sectionName As String, ByVal messageKey As String, ByVal ParamArray arguments() As String) As DialogResult
			Dim configFileName As String
			Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
			configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
			callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

			If (_log.IsDebugEnabled) Then _log.Debug("ShowDialog: CallingAssemblyConfigName=" & configFileName & _
					"" & "  location:" & callingAssemblyLocation)

			Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

			If Not messageNode Is Nothing Then
				Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
				Return Me.ShowDialog(owner, message)
			Else
				ExceptionManager.Instance.ShowDialog(owner, _
													  New MessageException(MessageExceptionType.MessageNotFound, _
																			New String() {sectionName, messageKey}))
			End If
			Return System.Windows.Forms.DialogResult.Cancel
		End Function

		''' <summary>
		''' Non-modal show with placeholder arguments; arguments here is an ordinary array, so
		''' passing Nothing leaves the text unformatted.
		''' </summary>
		Public Overloads Sub Show(ByVal owner As Form, ByVal sectionName As String, ByVal messageKey As String, ByVal arguments() As String)
			Dim configFileName As String
			Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
			configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
			callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

			If (_log.IsDebugEnabled) Then _log.Debug("ShowDialog: CallingAssemblyConfigName=" & configFileName & _
					"" & "  location:" & callingAssemblyLocation)

			Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

			If Not messageNode Is Nothing Then
				Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
				Me.Show(owner, message)
			Else
				ExceptionManager.Instance.ShowDialog(owner, _
													  New MessageException(MessageExceptionType.MessageNotFound, _
																		   New String() {sectionName, messageKey}))
			End If
		End Sub

		''' <summary>
		''' Ownerless modal show with placeholder arguments; the owner is resolved before the
		''' lookup, exactly as in the other ownerless overloads.
		''' </summary>
		Public Overloads Function ShowDialog(ByVal sectionName As String, ByVal messageKey As String, ByVal arguments() As String) As DialogResult
			Dim configFileName As String
			Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
			configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"

			Dim owner As Form = DialogBoxManager.Instance.GetTopForm()
			If owner Is Nothing Then
				Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
			End If

			callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

			If (_log.IsDebugEnabled) Then _log.Debug("ShowDialog: CallingAssemblyConfigName=" & configFileName & _
					"" & "  location:" & callingAssemblyLocation)

			Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

			If Not messageNode Is Nothing Then
				Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
				Return Me.ShowDialog(owner, message)
			Else
				ExceptionManager.Instance.ShowDialog(owner, _
													  New MessageException(MessageExceptionType.MessageNotFound, _
																			New String() {sectionName, messageKey}))
			End If
			Return System.Windows.Forms.DialogResult.Cancel
		End Function

		''' <summary>
		''' Ownerless non-modal show with placeholder arguments; it follows the same sequence of
		''' owner check, lookup, then display or not-found report.
		''' </summary>
		Public Overloads Sub Show(ByVal sectionName As String, ByVal messageKey As String, ByVal arguments() As String)
			Dim configFileName As String
			Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
			configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"

			Dim owner As Form = DialogBoxManager.Instance.GetTopForm()
			If owner Is Nothing Then
				Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
			End If

			callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

			If (_log.IsDebugEnabled) Then _log.Debug("ShowDialog: CallingAssemblyConfigName=" & configFileName & _
					"" & "  location:" & callingAssemblyLocation)

			Dim messageNode As XmlNode = Me.GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

			If Not messageNode Is Nothing Then
				Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
				Me.Show(owner, message)
			Else
				Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, New MessageException(MessageExceptionType.MessageNotFound, New String() {sectionName, messageKey}))
			End If

		End Sub


		''' <summary>
		''' Shows a message built directly from the given values; no configuration is read, and the
		''' text is used exactly as given, with no newline or placeholder handling in this class.
		''' </summary>
		Public Overloads Function ShowDialog(ByVal owner As Form, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal helpReference As String) As DialogResult
			Return Me.ShowDialog(owner, New Message(text, caption, buttons, icon, defaultButton, helpReference))
		End Function

		Public Overloads Sub Show(ByVal owner As Form, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal helpReference As String)
			Me.Show(owner, New Message(text, caption, buttons, icon, defaultButton, helpReference))
		End Sub


		''' <summary>
		''' Same as above, but placeholders are filled by Message.ReplaceInText rather than by this
		''' class's ReplaceInMessage.
		''' </summary>
		Public Overloads Function ShowDialog(ByVal owner As Form, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal helpReference As String, ByVal arguments() As String) As DialogResult
			Dim message As New Message(text, caption, buttons, icon, defaultButton, helpReference)
			' Formatting happens after construction and before display, so the dialog receives
			' text that is already filled in.
			message.ReplaceInText(arguments)

			Return Me.ShowDialog(owner, message)
		End Function

		Public Overloads Sub Show(ByVal owner As Form, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal helpReference As String, ByVal arguments() As String)
			Dim message As New Message(text, caption, buttons, icon, defaultButton, helpReference)
			message.ReplaceInText(arguments)

			Me.Show(owner, message)
		End Sub


		''' <summary>
		''' Every modal ShowDialog overload ends here. The steps are: resolve the owner, switch to
		''' the MDI parent if needed, wait while the owner is minimized, then show.
		''' </summary>
		Public Overloads Function ShowDialog(ByVal owner As Form, ByVal message As Message) As DialogResult
			' A null owner is allowed here and is replaced by the topmost form; only when no form
			' exists at all does the call fail.
			If owner Is Nothing Then
				owner = DialogBoxManager.Instance.GetTopForm()
				If owner Is Nothing Then
					Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
				End If
			End If
			If (_log.IsDebugEnabled) Then _log.Debug("owner:" & owner.Name)
			' An MDI child is swapped for its MDI parent, so the dialog is owned by the top-level
			' window rather than by a child inside it.
			If owner.IsMdiChild Then
				owner = owner.MdiParent
				If (_log.IsDebugEnabled) Then _log.Debug("owner.IsMdiChild using parent:" & owner.Name)
			End If
			' A dialog over a minimized owner would not be visible to the user, so display is held
			' back until the owner is restored.
			If owner.WindowState = FormWindowState.Minimized Then
				If (_log.IsDebugEnabled) Then _log.Debug("owner.WindowState = Windows.Forms.FormWindowState.Minimized")
				' A non-zero second argument toggles the caption highlight once, which draws
				' attention to the taskbar entry.
				FlashWindow(owner.Handle.ToInt32, -1)
				' The call blocks here, but DoEvents keeps the UI pumping messages, so the user
				' can restore the window; this method returns only after that happens.
				Do While owner.WindowState = FormWindowState.Minimized
					Application.DoEvents()
				Loop
			End If
			' The DialogResult comes straight from MessageDialogBox, which does the actual
			' display.
			Return MessageDialogBox.ShowDialog(owner, message)
		End Function

		''' <summary>
		''' Non-modal counterpart of ShowDialog(owner, message), using the same owner resolution and
		''' the same wait on a minimized owner before MessageDialogBox.Show.
		''' </summary>
		Public Overloads Sub Show(ByVal owner As Form, ByVal message As Message)
			If owner Is Nothing Then
				owner = DialogBoxManager.Instance.GetTopForm()
				If owner Is Nothing Then
					Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
				End If
			End If
			If (_log.IsDebugEnabled) Then _log.Debug("owner:" & owner.Name)
			If owner.IsMdiChild Then
				owner = owner.MdiParent
				If (_log.IsDebugEnabled) Then _log.Debug("owner.IsMdiChild using parent:" & owner.Name)
			End If
			If owner.WindowState = FormWindowState.Minimized Then
				If (_log.IsDebugEnabled) Then _log.Debug("owner.WindowState = Windows.Forms.FormWindowState.Minimized")
				FlashWindow(owner.Handle.ToInt32, -1)
				Do While owner.WindowState = FormWindowState.Minimized
					Application.DoEvents()
				Loop
			End If
			MessageDialogBox.Show(owner, message)
		End Sub
#End Region

#Region " CustomShowDialog(...) Methods "
        ''' <summary>
        ''' Shows a configured message through the custom-dialog path and returns the Integer that
        ''' CustomShowDialog(owner, message) returns.
        ''' </summary>
        Public Overloads Function CustomShowDialog(ByVal owner As Form, ByVal sectionName As String, ByVal messageKey As String) As Integer
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then _log.Debug("ShowCustomDialog: CallingAssemblyConfigName=" & configFileName & _
                    "" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, Nothing)
                Return CustomShowDialog(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
            ' Reached only when the message is missing; the Cancel value is returned as its
            ' underlying integer, 2.
            Return System.Windows.Forms.DialogResult.Cancel
        End Function

        ''' <summary>
        ''' Non-modal custom-dialog show of a configured message without arguments.
        ''' </summary>
        Public Overloads Sub CustomShow(ByVal owner As Form, ByVal sectionName As String, ByVal messageKey As String)
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then _log.Debug("ShowCustomDialog: CallingAssemblyConfigName=" & configFileName & _
                    "" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, Nothing)
                CustomShow(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
        End Sub

        ''' <summary>
        ''' Ownerless custom modal variant; the topmost form is required before the lookup runs.
        ''' </summary>
        Public Overloads Function CustomShowDialog(ByVal sectionName As String, ByVal messageKey As String) As Integer
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"

            Dim owner As Form = DialogBoxManager.Instance.GetTopForm()
            If owner Is Nothing Then
                Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
            End If

            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, Nothing)
                Return Me.CustomShowDialog(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
            Return System.Windows.Forms.DialogResult.Cancel
        End Function

        ''' <summary>
        ''' Ownerless custom non-modal variant; a missing top form throws before the configuration
        ''' is read.
        ''' </summary>
        Public Overloads Sub CustomShow(ByVal sectionName As String, ByVal messageKey As String)
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"

            Dim messageNode As XmlNode = Nothing
            Dim owner As Form = DialogBoxManager.Instance.GetTopForm()
            If owner Is Nothing Then
                Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
            End If

            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            messageNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, Nothing)
                Me.CustomShow(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
        End Sub

        ''' <summary>
        ''' Performs the same steps as CustomShowDialog(owner, sectionName, messageKey, arguments)
        ''' below.
        ''' </summary>
        <Obsolete("Use CustomShowDialog instead")> _
        Public Overloads Function ShowCustomDialog(ByVal owner As Form, ByVal sectionName As String, ByVal messageKey As String, ByVal arguments() As String) As Integer
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then _log.Debug("ShowCustomDialog: CallingAssemblyConfigName=" & configFileName & _
                    "" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
                Return CustomShowDialog(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
            Return System.Windows.Forms.DialogResult.Cancel
        End Function

        ''' <summary>
        ''' Custom modal show of a configured message, with arguments formatted into its text by
        ''' ReplaceInMessage.
        ''' </summary>
        Public Overloads Function CustomShowDialog(ByVal owner As Form, ByVal sectionName As String, ByVal messageKey As String, ByVal arguments() As String) As Integer
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then _log.Debug("ShowCustomDialog: CallingAssemblyConfigName=" & configFileName & _
                    "" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
                Return CustomShowDialog(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
            Return System.Windows.Forms.DialogResult.Cancel
        End Function

        ''' <summary>
        ''' Custom non-modal show of a configured message with placeholder arguments.
        ''' </summary>
        Public Overloads Sub CustomShow(ByVal owner As Form, ByVal sectionName As String, ByVal messageKey As String, ByVal arguments() As String)
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then _log.Debug("ShowCustomDialog: CallingAssemblyConfigName=" & configFileName & _
                    "" & "  location:" & callingAssemblyLocation)

            Dim messageNode As XmlNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
                CustomShow(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
        End Sub

        ''' <summary>
        ''' Performs the same steps as the ownerless CustomShowDialog(sectionName, messageKey,
        ''' arguments) below.
        ''' </summary>
        <Obsolete("Use CustomShowDialog instead")> _
        Public Overloads Function ShowCustomDialog(ByVal sectionName As String, ByVal messageKey As String, ByVal arguments() As String) As Integer
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"

            Dim messageNode As XmlNode
            Dim owner As Form = DialogBoxManager.Instance.GetTopForm()
            If owner Is Nothing Then
                Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
            End If

            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            messageNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
                Return Me.CustomShowDialog(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
            Return System.Windows.Forms.DialogResult.Cancel
        End Function

        ''' <summary>
        ''' Ownerless custom modal show with arguments; the topmost form becomes the owner.
        ''' </summary>
        Public Overloads Function CustomShowDialog(ByVal sectionName As String, ByVal messageKey As String, ByVal arguments() As String) As Integer
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"

            Dim messageNode As XmlNode
            Dim owner As Form = DialogBoxManager.Instance.GetTopForm()
            If owner Is Nothing Then
                Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
            End If

            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            messageNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
                Return Me.CustomShowDialog(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
            Return System.Windows.Forms.DialogResult.Cancel
        End Function

        ''' <summary>
        ''' Ownerless custom non-modal show with arguments.
        ''' </summary>
        Public Overloads Sub CustomShow(ByVal sectionName As String, ByVal messageKey As String, ByVal arguments() As String)
            Dim configFileName As String
            Dim callingAssemblyLocation As String = System.Reflection.Assembly.GetCallingAssembly().Location
            configFileName = Path.GetFileName(callingAssemblyLocation) + ".config"

            Dim messageNode As XmlNode
            Dim owner As Form = DialogBoxManager.Instance.GetTopForm()
            If owner Is Nothing Then
                Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
            End If

            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            messageNode = GetMessageNode(configFileName, callingAssemblyLocation, sectionName, messageKey)

            If Not messageNode Is Nothing Then
                Dim message As Message = Me.CreateMessageFromNode(messageNode, arguments)
                CustomShow(owner, message)
            Else
                ExceptionManager.Instance.ShowDialog(owner, _
                                                      New MessageException(MessageExceptionType.MessageNotFound, _
                                                                           New String() {sectionName, messageKey}))
            End If
        End Sub

        ''' <summary>
        ''' Performs the same owner resolution and minimized wait as CustomShowDialog(owner,
        ''' message), and returns its result.
        ''' </summary>
        <Obsolete("Use CustomShowDialog instead")> _
        Public Overloads Function ShowCustomDialog(ByVal owner As Form, ByVal message As Message) As Integer
            If owner Is Nothing Then
                owner = DialogBoxManager.Instance.GetTopForm()
                If owner Is Nothing Then
                    Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
                End If
            End If
            If (_log.IsDebugEnabled) Then _log.Debug("owner:" & owner.Name)
            If owner.IsMdiChild Then
                owner = owner.MdiParent
                If (_log.IsDebugEnabled) Then _log.Debug("owner.IsMdiChild using parent:" & owner.Name)
            End If
            If owner.WindowState = FormWindowState.Minimized Then
                If (_log.IsDebugEnabled) Then _log.Debug("owner.WindowState = Windows.Forms.FormWindowState.Minimized")
                FlashWindow(owner.Handle.ToInt32, -1)
                Do While owner.WindowState = FormWindowState.Minimized
                    Application.DoEvents()
                Loop
            End If
            Return MessageDialogBox.CustomShowDialog(owner, message)
        End Function

        ''' <summary>
        ''' Every custom modal path ends here; the owner handling matches ShowDialog(owner,
        ''' message), but display goes to MessageDialogBox.CustomShowDialog, whose Integer is
        ''' returned.
        ''' </summary>
        Public Overloads Function CustomShowDialog(ByVal owner As Form, ByVal message As Message) As Integer
            If owner Is Nothing Then
                owner = DialogBoxManager.Instance.GetTopForm()
                If owner Is Nothing Then
                    Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
                End If
            End If
            If (_log.IsDebugEnabled) Then _log.Debug("owner:" & owner.Name)
            If owner.IsMdiChild Then
                owner = owner.MdiParent
                If (_log.IsDebugEnabled) Then _log.Debug("owner.IsMdiChild using parent:" & owner.Name)
            End If
            If owner.WindowState = FormWindowState.Minimized Then
                If (_log.IsDebugEnabled) Then _log.Debug("owner.WindowState = Windows.Forms.FormWindowState.Minimized")
                FlashWindow(owner.Handle.ToInt32, -1)
                Do While owner.WindowState = FormWindowState.Minimized
                    Application.DoEvents()
                Loop
            End If
            Return MessageDialogBox.CustomShowDialog(owner, message)
        End Function

        ''' <summary>
        ''' Every custom non-modal path ends here, after the same owner resolution and minimized
        ''' wait as the other display methods.
        ''' </summary>
        Public Overloads Sub CustomShow(ByVal owner As Form, ByVal message As Message)
            If owner Is Nothing Then
                owner = DialogBoxManager.Instance.GetTopForm()
                If owner Is Nothing Then
                    Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
                End If
            End If
            If (_log.IsDebugEnabled) Then _log.Debug("owner:" & owner.Name)
            If owner.IsMdiChild Then
                owner = owner.MdiParent
                If (_log.IsDebugEnabled) Then _log.Debug("owner.IsMdiChild using parent:" & owner.Name)
            End If
            If owner.WindowState = FormWindowState.Minimized Then
                If (_log.IsDebugEnabled) Then _log.Debug("owner.WindowState = Windows.Forms.FormWindowState.Minimized")
                FlashWindow(owner.Handle.ToInt32, -1)
                Do While owner.WindowState = FormWindowState.Minimized
                    Application.DoEvents()
                Loop
            End If
            ' Nothing is returned, so the caller gets no result from the custom buttons on this
            ' path.
            MessageDialogBox.CustomShow(owner, message)
        End Sub
#End Region

#End Region

#Region " Private Methods "
		''' <summary>
		''' Finds the message element for a key, or returns Nothing when either the section or the
		''' key is absent.
		''' </summary>
		Private Function GetMessageNode(ByVal callingAssemblyConfigName As String, ByVal callingAssemblyLocation As String, ByVal sectionName As String, ByVal messageKey As String) As XmlNode
			' The configuration is located by the framework assembly together with the caller's
			' config file name and folder, and the section path combines the fixed root with
			' sectionName.
			Dim xmlSection As XmlSection = CType(ConfigurationManager.Instance.GetXmlSection(ConfigurationManager.Instance.FrameworkAssambly, callingAssemblyConfigName, callingAssemblyLocation, _MESSAGE_CONFIG_SECTION & "/" & sectionName), XmlSection)
			If Not xmlSection Is Nothing Then
				' Builds an XPath such as message[@key='SaveFailed'], relative to the section
				' node, so the key is matched exactly and case-sensitively.
				Return xmlSection.GetNode(_MESSAGE_NODE & "[@" & _KEY_ATTRIBUTE & "='" & messageKey & "']")
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Turns a message element into a Message; a null node gives Nothing. The presence of
		''' customButtons decides between the two Message constructors.
		''' </summary>
		Private Function CreateMessageFromNode(ByVal messageNode As XmlNode, ByVal arguments() As String) As Message
			If Not messageNode Is Nothing Then
				Dim attribute As XmlAttribute
				Dim text As String = Nothing
				Dim caption As String = Nothing
				Dim helpRef As String = Nothing
				Dim icon As MessageBoxIcon

				' The body is trimmed before formatting, so leading or trailing whitespace in the
				' XML never reaches the dialog; with arguments Nothing, only the newline marker is
				' expanded.
				text = Me.ReplaceInMessage(messageNode.FirstChild.Value.Trim(), arguments)

				attribute = messageNode.Attributes(_CAPTION_ATTRIBUTE)
				If Not attribute Is Nothing Then
					caption = attribute.Value
				End If

				' The icon is optional and defaults to None; it applies to both standard and
				' custom messages.
				attribute = messageNode.Attributes(_ICON_ATTRIBUTE)
				If Not (attribute Is Nothing) Then
					' Parsing ignores case, so icon="warning" gives MessageBoxIcon.Warning; a name
					' that is not a MessageBoxIcon member makes Enum.Parse throw an
					' ArgumentException.
					icon = CType(System.Enum.Parse(GetType(MessageBoxIcon), attribute.Value, True), MessageBoxIcon)
				Else
					icon = MessageBoxIcon.None
				End If

				attribute = messageNode.Attributes(_HELPREF_ATTRIBUTE)
				If Not (attribute Is Nothing) Then
					helpRef = attribute.Value
				End If

				attribute = messageNode.Attributes(_CUSTOM_BUTTONS_ATTRIBUTE)
				If Not attribute Is Nothing Then
					' custom message
					Dim customButtons As String
					' The three indices are integer positions into the custom button list; each
					' one defaults to 0 when its attribute is absent.
					Dim defaultButtonIndex, cancelButtonIndex, closeButtonIndex As Integer

					customButtons = attribute.Value

					attribute = messageNode.Attributes(_DEFAULT_BUTTON_INDEX_ATTRIBUTE)
					If Not attribute Is Nothing Then
						' The attribute string is converted with a Visual Basic conversion, so "2"
						' becomes 2, and non-numeric text throws an InvalidCastException.
						defaultButtonIndex = CType(attribute.Value, Integer)
					Else
						defaultButtonIndex = 0
					End If

					attribute = messageNode.Attributes(_CANCEL_BUTTON_INDEX_ATTRIBUTE)
					If Not attribute Is Nothing Then
						cancelButtonIndex = CType(attribute.Value, Integer)
					Else
						cancelButtonIndex = 0
					End If

					attribute = messageNode.Attributes(_CLOSE_BUTTON_INDEX_ATTRIBUTE)
					If Not attribute Is Nothing Then
						closeButtonIndex = CType(attribute.Value, Integer)
					Else
						closeButtonIndex = 0
					End If

					' Custom path: the raw customButtons string is passed on as it is, and any
					' buttons or defaultButton attributes on the element are ignored.
					Return New Message(text, caption, customButtons, defaultButtonIndex, cancelButtonIndex, closeButtonIndex, icon, helpRef)

				Else
					' standard message
					Dim buttons As MessageBoxButtons
					Dim defaultButton As MessageBoxDefaultButton

					attribute = messageNode.Attributes(_BUTTONS_ATTRIBUTE)
					If Not attribute Is Nothing Then
						' Parsed case-insensitively, so buttons="yesno" gives
						' MessageBoxButtons.YesNo; without the attribute, the message has a single
						' OK button.
						buttons = CType(System.Enum.Parse(GetType(MessageBoxButtons), attribute.Value, True), MessageBoxButtons)
					Else
						buttons = MessageBoxButtons.OK
					End If

					attribute = messageNode.Attributes(_DEFAULT_BUTTON_ATTRIBUTE)
					If Not attribute Is Nothing Then
						' defaultButton="button2" selects the second button; without the
						' attribute, Button1 is the default.
						defaultButton = CType(System.Enum.Parse(GetType(MessageBoxDefaultButton), attribute.Value, True), MessageBoxDefaultButton)
					Else
						defaultButton = MessageBoxDefaultButton.Button1
					End If

					' Standard path: the index attributes are not read here, even if they are
					' present on the element.
					Return New Message(text, caption, buttons, icon, defaultButton, helpRef)
				End If
			Else
				Return Nothing
			End If
		End Function

		''' <summary>
		''' Expands the newline marker into line feeds, then fills placeholders from arguments when
		''' arguments is not Nothing.
		''' </summary>
		Private Function ReplaceInMessage(ByVal message As String, ByVal arguments() As String) As String

			' Replace swaps every occurrence in one pass, and the line feed it inserts cannot form
			' a new marker, so the loop finishes after its first iteration.
			If message.IndexOf(NEW_LINE_STRING) > -1 Then
				Do While message.IndexOf(NEW_LINE_STRING) > -1
					message = message.Replace(NEW_LINE_STRING, NEW_LINE_REPLACEMENT)
				Loop
			End If

			' With Nothing, the text is returned unformatted, so literal braces survive; with an
			' array, doubled braces such as "{{" collapse to single ones.
			If Not arguments Is Nothing Then
				' For example, "Order {0} saved" with arguments {"42"} gives "Order 42 saved"; a
				' placeholder index at or beyond the array's length throws a FormatException.
				Return String.Format(message, arguments)
			Else
				Return message
			End If

		End Function
#End Region

    End Class
End Namespace
