' An exception that carries a NumberFormatterExceptionType. The base class stores the enum name as
' its type string, and Type parses that name back, ignoring case.
Imports Solrato.ExceptionManagement

Public Class NumberFormatterException
    Inherits SolratoException
    Public Overloads ReadOnly Property Type As NumberFormatterExceptionType
        Get
            Return CType([Enum].Parse(GetType(NumberFormatterExceptionType), MyBase.Type, True), NumberFormatterExceptionType)
        End Get
    End Property

    Public Sub New(type As NumberFormatterExceptionType)
        MyBase.New(type.ToString())
    End Sub
    Public Sub New(type As NumberFormatterExceptionType, exception As Exception)
        MyBase.New(type.ToString(), exception)
    End Sub
End Class
