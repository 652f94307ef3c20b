' Wraps a NumberConversionExceptionType as the base exception's text, optionally with an inner
' exception or arguments, and parses it back through Type.
Imports Solrato.ExceptionManagement


Public Class NumberConversionException
    Inherits SolratoException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal type As NumberConversionExceptionType)
        MyBase.New(type.ToString())
    End Sub

    Public Sub New(ByVal type As NumberConversionExceptionType, ByVal exception As Exception)
        MyBase.New(type.ToString(), exception)
    End Sub

    Public Sub New(ByVal type As NumberConversionExceptionType, ByVal arguments() As String)
        MyBase.New(type.ToString(), arguments)
    End Sub

    Public Shadows ReadOnly Property Type() As NumberConversionExceptionType
        Get
            ' Recovers the enum value, ignoring case, from the text that the typed constructors
            ' pass to the base.
            Return CType([Enum].Parse(GetType(NumberConversionExceptionType), MyBase.Type, True), NumberConversionExceptionType)
        End Get
    End Property

End Class
