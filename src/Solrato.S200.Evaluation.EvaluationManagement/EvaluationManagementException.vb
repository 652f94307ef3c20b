' Stores the enum value's name in the base exception and turns it back into the enum through a
' case-insensitive parse.
Imports Solrato.ExceptionManagement

Public Class EvaluationManagementException
	Inherits SolratoException

	Friend Sub New(ByVal type As EvaluationManagementExceptionType)
		MyBase.New(type.ToString)
	End Sub

	Public ReadOnly Property Type() As EvaluationManagementExceptionType
		Get
			' This uninitialised local serves only to supply the enum type.
			Dim defaultEvaluationManagementExceptionType As EvaluationManagementExceptionType
			Return CType([Enum].Parse(defaultEvaluationManagementExceptionType.GetType, MyBase.Type, True), EvaluationManagementExceptionType)
		End Get
	End Property

End Class
