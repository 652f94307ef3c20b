Imports Solrato.LogManagement
Imports Solrato.ConfigurationManagement

Imports System.IO
Imports System.Resources
Imports System.Text
Imports System.Reflection

Namespace ExceptionManagement.ExceptionHandlers

    Friend Class SolratoExceptionHandler
        Implements IExceptionHandler

#Region " Variables "
        Private Shared ReadOnly _log As log4net.ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
        ''' <summary>
        ''' The resource manager handler for the exception
        ''' </summary>
        Private Shared _resourceManager As New ResourceManager("ExceptionManagement", Assembly.GetExecutingAssembly())

#End Region
        ''' <summary>
        ''' Get the message corresponding to a Solrato defined exception.
        ''' </summary>
        ''' 
        Public Function GetMessage(ByVal exception As System.Exception, _
                                   ByVal exceptionTypeName As String) As ExceptionMessage Implements IExceptionHandler.GetMessage
            Dim configName As String
            Dim location As String

            ' For "Solrato" type names the messages come from the exception assembly's own config
            ' file. Example: a type from Foo.dll gives configName "Foo.dll.config" and that file's
            ' folder as location. Other names use the framework config.
            If exceptionTypeName.StartsWith("Solrato") Then
                location = System.Reflection.Assembly.GetAssembly(exception.GetType()).Location
                configName = System.IO.Path.GetFileName(location) & ".config"
                location = System.IO.Path.GetDirectoryName(location)
            Else
                configName = ConfigurationManager.Instance.FrameworkAssamblyConfigName
                location = ConfigurationManager.Instance.FrameworkAssemblyLocation
            End If

            If _log.IsDebugEnabled Then
                _log.Debug("GetMessage: AssemblyConfigName=" & configName & "  location:" & location)
            End If

            If _log.IsDebugEnabled Then
                _log.Debug("Handling exception type: " & exception.GetType().FullName)
            End If

            ' Reached only after the config lookup. Any exception that is not a SolratoException
            ' is reported as a ConfigurationException naming this handler and the actual type.
            If Not (TypeOf exception Is SolratoException) Then
                Throw New ConfigurationManagement.ConfigurationException(String.Format(_resourceManager.GetString("INVALID_EXCEPTION_TYPE_FOR_HANDLER"), "SolratoExceptionHandler", exception.GetType().FullName))
            End If

            ' For Solrato defined exceptions not using resource files.
            Dim customException As SolratoException = CType(exception, SolratoException)
            ' Looks up by exceptionTypeName plus the exception's Type key.
            Return ExceptionMessageManager.Instance.GetMessage(configName, location, exceptionTypeName, customException.Type, exception)

        End Function

        Public Function GetDetailedMessage(ByVal exception As System.Exception, ByVal exceptionTypeName As String) As ExceptionMessage Implements IExceptionHandler.GetDetailedMessage
            Dim configName As String
            Dim location As String

            If exceptionTypeName.StartsWith("Solrato") Then
                location = System.Reflection.Assembly.GetAssembly(exception.GetType()).Location
                configName = System.IO.Path.GetFileName(location) & ".config"
                location = System.IO.Path.GetDirectoryName(location)
            Else
                configName = ConfigurationManager.Instance.FrameworkAssamblyConfigName
                location = ConfigurationManager.Instance.FrameworkAssemblyLocation
            End If

            If _log.IsDebugEnabled Then
                _log.Debug("GetMessage: AssemblyConfigName=" & configName & "  location:" & location)
            End If

            If _log.IsDebugEnabled Then
                _log.Debug("Handling exception type: " & exception.GetType().FullName)
            End If

            If Not (TypeOf exception Is SolratoException) Then
                Throw New ConfigurationManagement.ConfigurationException(String.Format(_resourceManager.GetString("INVALID_EXCEPTION_TYPE_FOR_HANDLER"), "SolratoExceptionHandler", exception.GetType().FullName))
            End If

            ' For Solrato defined exceptions not using resource files.
            Dim customException As SolratoException = CType(exception, SolratoException)
            ' Unlike GetMessage, this looks up by the runtime type name instead of
            ' exceptionTypeName.
            Dim originalMessage As ExceptionMessage = ExceptionMessageManager.Instance.GetMessage(configName, location, exception.GetType().FullName, customException.Type, exception)

            ' Caption, Code and Measure are kept unchanged, and the dump with arguments is
            ' appended after vbCrLf.
            Return New ExceptionMessage(originalMessage.Caption, originalMessage.Message + vbCrLf + FullExceptionDump(customException), originalMessage.Code, originalMessage.Measure)
        End Function

        ''' <summary>
        ''' Appends the Arguments line after the top exception and after each inner
        ''' SolratoException. Inner exceptions are numbered from 1.
        ''' </summary>
        Private Function FullExceptionDump(ByVal topException As Exception) As String
            Dim builder As New StringBuilder(1024)
            Dim count As Integer = 1
            builder.Append(topException.ToString())
            Try
                builder.Append(vbCrLf)
                If (TypeOf topException Is SolratoException) Then
                    AppendArguments(builder, CType(topException, SolratoException))
                End If
                Dim ex As Exception = topException.InnerException
                While Not (ex Is Nothing)
                    builder.Append(vbCrLf)
                    builder.Append("---Inner exception ")
                    builder.Append(count.ToString())
                    builder.Append("---")
                    builder.Append(vbCrLf)
                    builder.Append(ex.ToString())
                    If (TypeOf ex Is SolratoException) Then
                        builder.Append(vbCrLf)
                        AppendArguments(builder, CType(ex, SolratoException))
                    End If
                    count += 1
                    ex = ex.InnerException
                End While
                Return builder.ToString()
            Catch fatal As Exception
                ' If anything goes wrong here, we probably don't want another exception
                '            thrown which would replace the current exception.
                Return builder.ToString()
            End Try
        End Function

        ''' <summary>
        ''' Example: arguments "a" and "b" give "Arguments: {a,b}". Nothing or an empty array gives
        ''' "Arguments: {}".
        ''' </summary>
        Private Sub AppendArguments(ByVal builder As StringBuilder, ByVal source As SolratoException)
            builder.Append("Arguments: {")
            If (Not (source.Arguments Is Nothing)) Then
                For Each arg As String In source.Arguments
                    builder.Append(arg)
                    builder.Append(",")
                Next
                ' Removes the trailing comma only when at least one argument was appended.
                If source.Arguments.Length > 0 Then
                    builder.Remove(builder.Length - 1, 1)
                End If
            End If
            builder.Append("}")
        End Sub

    End Class

End Namespace
