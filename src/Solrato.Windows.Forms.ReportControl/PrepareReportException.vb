' Signals a failure while preparing a report, identified by a PrepareReportExceptionType. Every
' constructor passes the enum member's name to the base class as its type string, optionally with
' message arguments and an inner exception.
Imports Solrato.ExceptionManagement

Public Class PrepareReportException : Inherits SolratoException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal type As PrepareReportExceptionType)
        MyBase.New(type.ToString())
    End Sub

    Public Sub New(ByVal type As PrepareReportExceptionType, ByVal exception As System.Exception)
        MyBase.New(type.ToString(), exception)
    End Sub

    Public Sub New(ByVal type As PrepareReportExceptionType, ByVal ParamArray arguments As String())
        MyBase.New(type.ToString(), arguments)
    End Sub

    Public Sub New(ByVal type As PrepareReportExceptionType, ByVal arguments As String(), ByVal exception As System.Exception)
        MyBase.New(type.ToString(), arguments, exception)
    End Sub

    Public ReadOnly Property Type() As PrepareReportExceptionType
        Get
            ' Parses the base type string back, ignoring case. A string that is not a member name
            ' makes Enum.Parse throw.
            Return CType([Enum].Parse(GetType(PrepareReportExceptionType), MyBase.Type, True), PrepareReportExceptionType)
        End Get
    End Property
End Class
