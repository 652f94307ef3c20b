''' <summary>
''' A single flag that Cancel sets and nothing clears, read by the worker loops, the fit view's
''' AbortFit and the dialog; the lock covers the reads and writes that cross threads.
''' </summary>
Public Class ParallelFitCancellation
    Private ReadOnly _lock As New Object

    Public Property IsCancellationRequested() As Boolean
        Get
            SyncLock _lock
                Return _IsCancellationRequested
            End SyncLock
        End Get
        Private Set(ByVal value As Boolean)
            SyncLock _lock
                _IsCancellationRequested = value
            End SyncLock
        End Set
    End Property
    Private _IsCancellationRequested As Boolean

    Public Sub Cancel()
        IsCancellationRequested = True
    End Sub
End Class
