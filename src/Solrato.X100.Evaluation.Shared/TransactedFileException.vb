' Carries a TransactedFileExceptionTypes value by passing its name as the base exception's type
' string.
Imports Solrato.ExceptionManagement

''' <exclude />
Public Class TransactedFileException

    Inherits SolratoException

    Public Sub New(ByVal type As TransactedFileExceptionTypes)

        MyBase.New(type.ToString())

    End Sub

    Public Sub New(ByVal type As TransactedFileExceptionTypes, ByVal exception As System.Exception)

        MyBase.New(type.ToString(), exception)

    End Sub


    Public Overloads ReadOnly Property Type() As TransactedFileExceptionTypes
        Get
            ' Parses that name back case-insensitively; Enum.Parse throws if the stored string
            ' names no member.
            Return CType(System.Enum.Parse(GetType(TransactedFileExceptionTypes), MyBase.Type, True), _
                    TransactedFileExceptionTypes)
        End Get

    End Property

End Class
