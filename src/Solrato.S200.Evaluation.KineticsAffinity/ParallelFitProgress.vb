' Forwards finished models from worker threads to a callback on the thread that created this
' object.
Imports System.Threading

Public Class ParallelFitProgress
    Private ReadOnly _lock As New Object

    Private ReadOnly _syncContext As SynchronizationContext

    Private ReadOnly _callback As Action(Of ParallelFitModel)

    Public Sub New(ByVal callback As Action(Of ParallelFitModel))
        _lock = New Object()
        _syncContext = SynchronizationContext.Current
        _callback = callback
    End Sub

    Public Sub Report(ByVal value As ParallelFitModel)
        SyncLock _lock
            ' Post queues the callback and returns at once, so workers do not wait for the UI.
            _syncContext.Post(Sub() _callback(value), Nothing)
        End SyncLock
    End Sub
End Class
