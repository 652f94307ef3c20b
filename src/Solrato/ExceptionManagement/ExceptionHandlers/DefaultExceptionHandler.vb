Imports Solrato.LogManagement
Imports Solrato.ConfigurationManagement
Imports System.Text

Namespace ExceptionManagement.ExceptionHandlers

    Public Class DefaultExceptionHandler
        Implements IExceptionHandler

        ''' <summary>
        ''' Shared, yet assigned in the instance constructor. Each new handler reassigns the same
        ''' logger, and it is Nothing until the first instance exists.
        ''' </summary>
        Private Shared _log As log4net.ILog

        Public Sub New()
            _log = LogManagement.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
        End Sub

        ''' <summary>
        ''' Get the message corresponding to a defined exception.
        ''' </summary>
        ''' 
        Public Function GetMessage(ByVal exception As System.Exception, _
                                   ByVal exceptionTypeName As String) As ExceptionMessage Implements IExceptionHandler.GetMessage
            If _log.IsDebugEnabled Then
                _log.Debug("Handling exception type: " & exceptionTypeName)
            End If
            ' For a standard exception type - defined in framework exceptionMessages.config file
            ' Basic logging handling for exceptions, thrown by 3rd party code.
            Return ExceptionMessageManager.Instance.GetMessage(exceptionTypeName, exception.Message.ToString, exception)

        End Function

        Public Function GetDetailedMessage(ByVal exception As System.Exception, ByVal exceptionTypeName As String) As ExceptionMessage Implements IExceptionHandler.GetDetailedMessage
            If _log.IsDebugEnabled Then
                _log.Debug("Handling exception type: " & exceptionTypeName)
            End If
            ' For a standard exception type - defined in framework exceptionMessages.config file
            ' Basic logging handling for exceptions, thrown by 3rd party code.
            Dim originalMessage As ExceptionMessage = ExceptionMessageManager.Instance.GetMessage(exceptionTypeName, exception.Message.ToString, exception)

            ' Caption, Code and Measure are kept unchanged. Only the text grows, with vbCrLf and
            ' the full dump appended.
            Return New ExceptionMessage(originalMessage.Caption, originalMessage.Message + vbCrLf + FullExceptionDump(exception), originalMessage.Code, originalMessage.Measure)
        End Function

        ''' <summary>
        ''' Exception.ToString already contains the inner exceptions, so each inner exception
        ''' appears again under its own numbered header. Separators here are vbCr only.
        ''' </summary>
        Private Function FullExceptionDump(ByVal ex As Exception) As String
            Dim builder As New StringBuilder(1024)
            builder.Append(ex.ToString())
            ex = ex.InnerException
            Dim count As Integer = 1
            While Not (ex Is Nothing)
                builder.Append(vbCr)
                builder.Append("---Inner exception ")
                builder.Append(count.ToString())
                builder.Append("---")
                builder.Append(vbCr)
                builder.Append(ex.ToString())
                count += 1
                ex = ex.InnerException
            End While
            Return builder.ToString()
        End Function

    End Class

End Namespace
