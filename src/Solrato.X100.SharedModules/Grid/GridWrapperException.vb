Namespace Grid

    ''' <summary>
    ''' Class for grid wrapper exception
    ''' </summary>
    Public Class GridWrapperException
        Inherits ExceptionManagement.SolratoException

        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Constructor with message
        ''' </summary>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Constructor with message and inner exception
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            ' Forwarding the inner exception keeps the underlying cause for handlers.
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' Constructor with message and list of arguments
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal arguments() As String)
            ' Same constructors as the cut-paste exception; only the type differs, letting catch
            ' blocks separate general grid failures.
            MyBase.New(message, arguments)
        End Sub

    End Class

End Namespace
