''' <summary>
''' Class for all Solrato exceptions related to the DatabaseInterface library.
''' </summary>
''' <remarks>
''' Generates a new exception derived from the SolratoException.
''' </remarks>
Public Class DatabaseInterfaceException : Inherits Solrato.ExceptionManagement.SolratoException
#Region "Constructors"
    ''' <summary>
    ''' The enum member name is passed to the base as the type string. The Type property parses
    ''' that name back, so it must stay a valid member name.
    ''' </summary>
    Public Sub New(ByVal type As DatabaseInterfaceExceptionType)
        MyBase.New(type.ToString())
    End Sub

    Public Sub New(ByVal exception As Exception)
        MyBase.New(exception)
    End Sub

    Public Sub New(ByVal type As DatabaseInterfaceExceptionType, ByVal exception As Exception)
        MyBase.new(type.ToString, exception)
    End Sub

    Public Sub New(ByVal type As DatabaseInterfaceExceptionType, ByVal arguments() As String)
        MyBase.New(type.ToString, arguments)
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' The Database Interface exception type
    ''' </summary>
    Public Overloads ReadOnly Property Type() As DatabaseInterfaceExceptionType
        Get
            ' Parsing ignores case. A base type string that is not a member of
            ' DatabaseInterfaceExceptionType makes Enum.Parse throw ArgumentException.
            Return CType(System.Enum.Parse(GetType(DatabaseInterfaceExceptionType), MyBase.Type, True), DatabaseInterfaceExceptionType)
        End Get
    End Property
#End Region

End Class
