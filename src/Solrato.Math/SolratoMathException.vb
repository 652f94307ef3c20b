' Raises math errors as a SolratoException, passing the SolratoMathExceptionType member name to
' the base constructor and parsing the base Type text back into that enum when read.
Imports Solrato.ExceptionManagement

Public Class SolratoMathException
    Inherits SolratoException

    Public Sub New(ByVal exType As SolratoMathExceptionType)
        MyBase.New(exType.ToString)
    End Sub

    Public Sub New(ByVal exType As SolratoMathExceptionType, ByVal message As String)
        MyBase.New(exType.ToString, message)
    End Sub

    Public ReadOnly Property Type() As SolratoMathExceptionType
        Get
            ' Enum.Parse throws if MyBase.Type names no SolratoMathExceptionType member.
            Return [Enum].Parse(New SolratoMathExceptionType().GetType(), MyBase.Type)
        End Get
    End Property
End Class
