Imports Solrato.ExceptionManagement

Namespace ExceptionManagement.ExceptionHandlers
#Region " Interfaces "
    ''' <summary>
    ''' Holds methods to manage using the user interface.
    ''' </summary>
    Public Interface IExceptionHandler

#Region " Methods "

        ''' <summary>
        ''' Gets the preffered message for an exception.
        ''' </summary>
        ''' <param name="exception">The exception to handle.</param>
        ''' <param name="exceptionTypeName">The name of the type of the exception.</param>
        Function GetMessage(ByVal exception As Exception, ByVal exceptionTypeName As String) As ExceptionMessage

        ''' <summary>
        ''' Gets the preffered detailed message for an exception.
        ''' </summary>
        ''' <param name="exception">The exception to handle.</param>
        ''' <param name="exceptionTypeName">The name of the type of the exception.</param>
        Function GetDetailedMessage(ByVal exception As Exception, ByVal exceptionTypeName As String) As ExceptionMessage

#End Region

    End Interface
#End Region
End Namespace
