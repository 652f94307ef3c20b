''' <summary>
''' Wraps a DataManagementExceptionType in the base exception by storing the enum member's name as
''' its type text, and recovers it through Type. Every constructor sets the log type to DomainError.
''' </summary>
Public Class DataManagementException
    Inherits Solrato.ExceptionManagement.SolratoException

    Private m_exceptionLogType As ExceptionManagement.ExceptionLogType

    Public Sub New(ByVal type As DataManagementExceptionType)
        MyBase.New(type.ToString)
        Me.m_exceptionLogType = ExceptionManagement.ExceptionLogType.DomainError
    End Sub

    Public Sub New(ByVal type As DataManagementExceptionType, ByVal arguments As String())
        MyBase.New(type.ToString, arguments)
        Me.m_exceptionLogType = ExceptionManagement.ExceptionLogType.DomainError
    End Sub

    Public Sub New(ByVal BiaDataErrorCode As Integer)
        ' The numeric code is passed twice, bare and prefixed, so code 5 gives the arguments "5"
        ' and "BDE=5".
        MyBase.New(DataManagementExceptionType.BDE_ErrorCode.ToString, _
                   New String() {BiaDataErrorCode.ToString, "BDE=" & BiaDataErrorCode.ToString})
        Me.m_exceptionLogType = ExceptionManagement.ExceptionLogType.DomainError
    End Sub

    Public ReadOnly Property Type() As DataManagementExceptionType
        Get
            Dim e As DataManagementExceptionType
            ' Parses the stored name back into the enum, ignoring case; e is declared only to
            ' obtain the enum type.
            Return DirectCast(System.Enum.Parse(e.GetType, MyBase.Type, True), DataManagementExceptionType)
        End Get
    End Property
End Class

Namespace Global.Solrato.ExceptionManagement
    ''' <summary>
    ''' How a DataManagementException is to be logged.
    ''' </summary>
    Friend Enum ExceptionLogType
        DomainError
    End Enum
End Namespace
