Namespace Grid

    ''' <summary>
    ''' Class for grid cut and paste wrapper exception
    ''' </summary>
    Public Class GridWrapperCutPasteException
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
            ' Passing the inner exception on keeps the original cut or paste failure reachable for
            ' handlers.
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' Constructor with message and list of arguments
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal arguments() As String)
            ' The arguments array reaches the base type unchanged; this class adds no fields or
            ' formatting of its own.
            MyBase.New(message, arguments)
        End Sub

    End Class

End Namespace
