' A SolratoException whose type string comes from InvalidArgumentExceptionType. Its constructors
' forward the enum member's name, an inner exception or string arguments to the base.
Imports Solrato.ExceptionManagement

Namespace Exceptions
	Public Class InvalidArgumentException
		Inherits SolratoException

		''' <summary>
		''' Type of InvalidArgumentException
		''' </summary>
		Public Overloads ReadOnly Property Type() As InvalidArgumentExceptionType
			Get
				' The parse is case-insensitive, so the stored string matches its member in any
				' letter case.
				Return CType([Enum].Parse(GetType(InvalidArgumentExceptionType), MyBase.Type, True), InvalidArgumentExceptionType)
			End Get
		End Property

		Public Sub New()
		End Sub

		Public Sub New(ByVal type As InvalidArgumentExceptionType)
			MyBase.New(type.ToString())
		End Sub

		Public Sub New(ByVal type As InvalidArgumentExceptionType, ByVal exception As Exception)
			MyBase.New(type.ToString(), exception)
		End Sub

		Public Sub New(ByVal type As InvalidArgumentExceptionType, ByVal ParamArray arguments As String())
			MyBase.New(type.ToString(), arguments)
		End Sub
	End Class
End Namespace
