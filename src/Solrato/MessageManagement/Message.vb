Imports System
Imports System.Windows.Forms

Namespace MessageManagement
	''' <summary>
	'''   Message class.
	''' </summary>
	Public Class Message
		Private _caption As String
		Private _replacedText As String
		''' <summary>
		''' The unmodified template. ReplaceInText always starts from it, so repeated calls do not
		''' build on earlier replacements.
		''' </summary>
		Private _orginalText As String

		Private _icon As MessageBoxIcon
		Private _buttons As MessageBoxButtons
		Private _customButtons As String
		Private _defaultButtonIndex As Integer
		Private _cancelButtonIndex As Integer
		Private _closeButtonIndex As Integer
		Private _defaultButton As MessageBoxDefaultButton
		Private _helpReference As String

		''' <summary>
		'''   Gets the caption.
		''' </summary>
		Public ReadOnly Property Caption() As String
			Get
				Return _caption
			End Get
		End Property

		''' <summary>
		'''   Gets the message text.
		''' </summary>
		Public ReadOnly Property Text() As String
			Get
				Return _replacedText
			End Get
		End Property

		''' <summary>
		'''   Gets the icon.
		''' </summary>
		Public ReadOnly Property Icon() As MessageBoxIcon
			Get
				Return _icon
			End Get
		End Property

		''' <summary>
		'''   Gets the buttons.
		''' </summary>
		Public ReadOnly Property Buttons() As MessageBoxButtons
			Get
				Return _buttons
			End Get
		End Property

		''' <summary>
		'''   Gets the custom buttons.
		''' </summary>
		Public ReadOnly Property CustomButtons() As String
			Get
				Return _customButtons
			End Get
		End Property

		''' <summary>
		'''   Gets the index of the custom button that is the default button.
		''' </summary>
		Public ReadOnly Property DefaultButtonIndex() As Integer
			Get
				Return _defaultButtonIndex
			End Get
		End Property

		''' <summary>
		'''   Gets the index of the custom button that is the cancel button.
		''' </summary>
		Public ReadOnly Property CancelButtonIndex() As Integer
			Get
				Return _cancelButtonIndex
			End Get
		End Property

		''' <summary>
		'''   Gets the index of the custom button that is the close button.
		''' </summary>
		Public ReadOnly Property CloseButtonIndex() As Integer
			Get
				Return _closeButtonIndex
			End Get
		End Property

		''' <summary>
		'''   Gets the default button.
		''' </summary>
		Public ReadOnly Property DefaultButton() As MessageBoxDefaultButton
			Get
				Return _defaultButton
			End Get
		End Property

		''' <summary>
		'''   Gets the help reference.
		''' </summary>
		Public ReadOnly Property HelpReference() As String
			Get
				Return _helpReference
			End Get
		End Property

		''' <summary>
		'''   Initialize a new instance.
		''' </summary>
		''' <param name="text">Message text.</param>
		''' <param name="caption">Caption text for message window.</param>
		''' <param name="icon">Icon type.</param>
		''' <param name="buttons">Button type.</param>
		''' <param name="defaultButton">Default button.</param>
		''' <param name="helpReference">HTML type help reference.</param>
		Public Sub New(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, _
		 ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal helpReference As String)
			_caption = caption
			_orginalText = text
			_replacedText = text
			_icon = icon
			_buttons = buttons
			' Standard-button messages have no custom buttons, and all custom indexes are 0.
			_customButtons = ""
			_defaultButtonIndex = 0
			_cancelButtonIndex = 0
			_closeButtonIndex = 0
			_defaultButton = defaultButton
			_helpReference = helpReference
		End Sub

		''' <summary>
		'''   Initialize a new instance.
		''' </summary>
		''' <param name="text">Message text.</param>
		''' <param name="caption">Caption text for message window.</param>
		''' <param name="customButtons">Comma separated strings representing custom button texts.</param>
		''' <param name="defaultButtonIndex">Index of the default custom button.</param>
		''' <param name="cancelButtonIndex">Index of the cancel custom button.</param>
		''' <param name="closeButtonIndex">Index of the close custom button.</param>
		''' <param name="icon">Icon type.</param>
		''' <param name="helpReference">HTML type help reference.</param>
		Public Sub New(ByVal text As String, ByVal caption As String, ByVal customButtons As String, ByVal defaultButtonIndex As Integer, ByVal cancelButtonIndex As Integer, ByVal closeButtonIndex As Integer, _
		 ByVal icon As MessageBoxIcon, ByVal helpReference As String)
			_caption = caption
			_orginalText = text
			_replacedText = text
			_icon = icon
			' Custom-button messages fix Buttons to OK and the default to Button1. The button
			' texts and indexes carry the actual choice.
			_buttons = MessageBoxButtons.OK
			_customButtons = customButtons
			_defaultButtonIndex = defaultButtonIndex
			_cancelButtonIndex = cancelButtonIndex
			_closeButtonIndex = closeButtonIndex
			_defaultButton = MessageBoxDefaultButton.Button1
			_helpReference = helpReference
		End Sub

		''' <summary>
		'''   Replaces argument placeholders in the message text.
		''' </summary>
		''' <param name="arguments">Arguments to insert into the message text.</param>
		Public Sub ReplaceInText(ByVal arguments As String())
			'Restore the original text
			If Not (_replacedText.Equals(_orginalText)) Then
				_replacedText = _orginalText
			End If

			'Handle the (old) replacement string
			If _replacedText.IndexOf("\\n") > -1 Then
				' VB strings have no escape sequences, so the pattern is the literal three
				' characters backslash, backslash, n. Each occurrence becomes a line feed,
				' Chr(10).
				While (_replacedText.IndexOf("\\n") > -1)
					_replacedText = _replacedText.Replace("\\n", Chr(10))
				End While
			End If

			'Replace the argument texts in the message string
			If (arguments IsNot Nothing) Then
				' Placeholders are {0}, {1} and so on. An index beyond the arguments array, or a
				' single literal brace, throws FormatException. With Nothing the text keeps its
				' placeholders.
				_replacedText = String.Format(_replacedText, arguments)
			End If
		End Sub
	End Class
End Namespace
