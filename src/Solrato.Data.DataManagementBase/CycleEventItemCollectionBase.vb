' Keeps cycle events in a List ordered by time. Add re-sorts after every insert, so the
' index-based Item and enumeration both return events in ascending time. Dispose disposes each
' contained event and then drops the list.
Imports System
Imports System.Collections.Generic


Public MustInherit Class CycleEventItemCollectionBase
    Implements IEnumerable, IDisposable

    Protected Sub New()
        MyBase.new()

        _cycleEvents = New List(Of CycleEventItemBase)
    End Sub

    Protected Overridable Sub Add(ByVal cycleEventItem As CycleEventItemBase)
        _cycleEvents.Add(cycleEventItem)
        ' Sort relies on CompareTo and is not stable, so events with equal millisecond times may
        ' swap places. Each insert costs a full sort.
        _cycleEvents.Sort()
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As CycleEventItemBase
        Get
            Return _cycleEvents.Item(index)
        End Get
    End Property

    Friend Sub Remove(ByVal index As Integer)
        ' Removing an element shifts later items down one index, and the order stays sorted.
        _cycleEvents.RemoveAt(index)
    End Sub


    Public ReadOnly Property Count() As Integer
        Get
            Return _cycleEvents.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _cycleEvents.GetEnumerator()
    End Function

#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _cycleEvents IsNot Nothing Then
                    Dim item As CycleEventItemBase
                    For Each item In _cycleEvents
                        item.Dispose()
                    Next
                    ' After this, Count, Item and GetEnumerator throw because the list is Nothing.
                    _cycleEvents = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region ' Ip Dispose_Pattern

    Protected _cycleEvents As List(Of CycleEventItemBase)
    Private disposedValue As Boolean = False    ' To detect redundant calls
End Class 'CycleEventItemCollectionBase
