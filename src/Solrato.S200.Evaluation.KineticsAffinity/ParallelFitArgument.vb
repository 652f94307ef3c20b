''' <summary>
''' A per-thread slot: the worker writes the model it is fitting and any exception it catches, and
''' Run reads both after Join to log and rethrow.
''' </summary>
Public Class ParallelFitArgument

    Private _ParallelFitModel As ParallelFitModel

    Private _Exception As Exception

    Public Sub New()
    End Sub

    Public Property ParallelFitModel() As ParallelFitModel
        Get
            Return _ParallelFitModel
        End Get
        Set(ByVal value As ParallelFitModel)
            _ParallelFitModel = value
        End Set
    End Property

    Public Property Exception() As Exception
        Get
            Return _Exception
        End Get
        Set(ByVal value As Exception)
            _Exception = value
        End Set
    End Property
End Class
