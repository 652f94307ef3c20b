' An exception that carries one EvaluationManagementExceptionType, stored as the enum member's
' name in the base exception's Type text.
Imports Solrato.ExceptionManagement
#Region "Enumartions"

#End Region 'Enumerations

#Region "exception classes"

Public Class EvaluationManagementException
    Inherits SolratoException

#Region "constructors"

    Friend Sub New(ByVal type As EvaluationManagementExceptionType)
        MyBase.New(type.ToString)
    End Sub

#End Region 'constructors

#Region "public properites"

    Public ReadOnly Property Type() As EvaluationManagementExceptionType
        Get
            Dim type1 As EvaluationManagementExceptionType
            ' Parses that text back into the enum, ignoring case; type1 is used only to get the
            ' enum type.
            type1 = CType([Enum].Parse(type1.GetType, MyBase.Type, True), EvaluationManagementExceptionType)
            Return type1
        End Get
    End Property

#End Region 'public properties

End Class


#End Region 'exception classes
