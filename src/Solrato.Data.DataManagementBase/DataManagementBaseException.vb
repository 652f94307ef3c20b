' Wraps data-management failures in a SolratoException that carries the name of a
' DataManagementBaseExceptionType value as its base type string, and the Type property parses that
' name back into the enum.
Imports Solrato.ExceptionManagement

''' ----------------------------------------------------------------------------
''' Project	: 
''' Class	: DataManagementBaseException
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Exception class for the DataManagementBaseException
''' </summary>
''' ----------------------------------------------------------------------------
<Serializable()> _
Public Class DataManagementBaseException : Inherits SolratoException

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal type As DataManagementBaseExceptionType)
        MyBase.New(type.ToString)
    End Sub

    Public Sub New(ByVal type As DataManagementBaseExceptionType, ByVal exception As Exception)
        MyBase.New(type.ToString, exception)
    End Sub

    ''' <summary>
    ''' The enum name and the extra string arguments are passed unchanged to the SolratoException
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal type As DataManagementBaseExceptionType, ByVal ParamArray arguments() As String)
        MyBase.New(type.ToString, arguments)
    End Sub
#End Region

#Region "Public Properties"
    Public ReadOnly Property Type() As DataManagementBaseExceptionType
        Get
            ' This instance exists only to supply the enum's runtime type to Enum.Parse.
            Dim exceptionType As New DataManagementBaseExceptionType
            ' Parsing ignores case, and a base type string that names no enum member makes
            ' Enum.Parse throw ArgumentException.
            Return CType([Enum].Parse(exceptionType.GetType, MyBase.Type, True), DataManagementBaseExceptionType)
        End Get
    End Property
#End Region
End Class
