' A SolratoException whose type string comes from InstantiationExceptionType. Each constructor
' passes the enum member's name to the base, together with any inner exception or string
' arguments.
Imports Solrato.ExceptionManagement

Namespace Exceptions
	Public Class InstantiationException
		Inherits SolratoException
		''' <summary>
		''' Type of InstantiationException
		''' Used when looking up correct message for the exception
		''' </summary>
		Public Overloads ReadOnly Property Type() As InstantiationExceptionType
			Get
				' Enum.Parse ignores case, but throws ArgumentException when the base string is
				' not a member name of this enum.
				Return CType([Enum].Parse(GetType(InstantiationExceptionType), MyBase.Type, True), InstantiationExceptionType)
			End Get
		End Property
		Public Sub New(ByVal type As InstantiationExceptionType)
			MyBase.New(type.ToString())
		End Sub

		Public Sub New(ByVal type As InstantiationExceptionType, ByVal exception As Exception)
			MyBase.New(type.ToString(), exception)
		End Sub

		Public Sub New(ByVal exception As Exception)
			MyBase.New(exception)
		End Sub

		''' <summary>
		''' ParamArray lets callers list the string arguments inline after the type.
		''' </summary>
		Public Sub New(ByVal type As InstantiationExceptionType, ByVal ParamArray arguments As String())
			MyBase.New(type.ToString(), arguments)
		End Sub

		Public Sub New(ByVal type As InstantiationExceptionType, ByVal arguments As String(), ByVal exception As Exception)
			MyBase.New(type.ToString(), arguments, exception)
		End Sub
	End Class
End Namespace
