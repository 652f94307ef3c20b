Imports Solrato.ExceptionManagement

''' <summary>
''' Exception which is thrown if we have some problems with the setup file (templates and methods) or missing files in setup.
''' </summary>
Public Class FileIOException
    Inherits SolratoException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal type As FileIOExceptionType)
        MyBase.New(type.ToString)
    End Sub

    Public Sub New(ByVal type As FileIOExceptionType, ByVal exception As System.Exception)
        MyBase.New(type.ToString, exception)
    End Sub

    Public Sub New(ByVal type As FileIOExceptionType, ByVal arguments() As String)
        MyBase.New(type.ToString, arguments)
    End Sub

    Public ReadOnly Property Type() As FileIOExceptionType
        Get
            Dim _exceptionType As FileIOExceptionType
            ' _exceptionType is only used for its type. The parse ignores case and throws
            ' ArgumentException unless MyBase.Type holds a FileIOExceptionType name, as the typed
            ' constructors store.
            Return CType([Enum].Parse(_exceptionType.GetType, MyBase.Type, True), FileIOExceptionType)
        End Get
    End Property

End Class
