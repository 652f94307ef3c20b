' Carries a message-handling failure kind by passing the enum member's name to the base exception,
' and Type parses that name back ignoring case; other overloads add an inner exception or string
' arguments.
Namespace MessageManagement
	Public Class MessageException

		Inherits ExceptionManagement.SolratoException

		'Properties
		Public Overloads ReadOnly Property Type() As MessageExceptionType
			Get
				Return CType([Enum].Parse(GetType(MessageExceptionType), MyBase.Type, True), MessageExceptionType)
			End Get
		End Property

		'Constructors
		Public Sub New(ByVal type As MessageExceptionType)
			MyBase.New(type.ToString())
		End Sub

		Public Sub New(ByVal type As MessageExceptionType, ByVal exception As Exception)
			MyBase.New(type.ToString(), exception)
		End Sub

		''' <summary>
		''' No kind is passed here, so Type succeeds only if the base class supplies a parseable
		''' name.
		''' </summary>
		Public Sub New(ByVal exception As Exception)
			MyBase.New(exception)
		End Sub

		Public Sub New(ByVal type As MessageExceptionType, ByVal arguments() As String)
			MyBase.New(type.ToString(), arguments)
		End Sub
	End Class
End Namespace
