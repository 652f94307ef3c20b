' Holds the models still to be fitted and hands each one out once to whichever worker thread asks,
' with one lock guarding both the count and removal.
Imports System.Collections.Generic

''' <exception cref="ArgumentNullException"> <paramref name="items"> is a null reference. </paramref> </exception>
Public Class ParallelFitQueue

    Private ReadOnly _lock As New Object

    Public ReadOnly Property Count() As Integer
        Get
            SyncLock _lock
                Return _items.Count
            End SyncLock
        End Get
    End Property

    Private ReadOnly _items As Queue(Of ParallelFitModel)

    Public Sub New(ByVal items As IEnumerable(Of ParallelFitModel))
        _items = New Queue(Of ParallelFitModel)(items)
    End Sub

    Public Function TryDequeue(ByRef item As ParallelFitModel) As Boolean
        SyncLock _lock
            ' Checking and dequeuing under the same lock means two workers cannot both see one
            ' last item and both try to take it.
            If _items.Count = 0 Then
                item = Nothing
                Return False
            Else
                item = _items.Dequeue()
                Return True
            End If
        End SyncLock
    End Function
End Class
