''' ----------------------------------------------------------------------------
''' Project	: DataManager
''' Class	: CycleItemCollectionBase
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Base class for the CycleItemCollection. It should be used to 
''' enforce a programmatical interface between the DataManager and the 
''' CycleItemCollection.
''' </summary>
''' ----------------------------------------------------------------------------
Public MustInherit Class CycleItemCollectionBase
    Implements System.Collections.IEnumerable
    Implements System.IDisposable

#Region "Private Members"
    ''' <summary>Holds the cycles as List.</summary>
    Protected _cyclesList As Generic.List(Of CycleItemBase)

    ''' <summary>Holds the cycles as Dictionary.</summary>
    Protected _cyclesDictionary As Generic.Dictionary(Of String, CycleItemBase)
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new CycleItemCollection instance.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        _cyclesList = New Generic.List(Of CycleItemBase)
        ' Keys compare case-insensitively with invariant culture. This only matters if a derived
        ' cycle overrides Key with non-numeric text.
        _cyclesDictionary = New Generic.Dictionary(Of String, CycleItemBase)(System.StringComparer.InvariantCultureIgnoreCase)
    End Sub
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Adds a CycleItem object to the collection.
    ''' </summary>
    ''' <param name="cycleItem">The object to be added to the collection.</param>
    Protected Friend Sub Add(ByVal cycleItem As CycleItemBase)
        ' The dictionary add runs first. A duplicate key then throws ArgumentException before the
        ' list is touched, so the list and the dictionary never get out of step.
        _cyclesDictionary.Add(cycleItem.Key, cycleItem)
        _cyclesList.Add(cycleItem)
        ' Re-sorts after every add, so the list is always in ascending cycle-number order. Index
        ' access follows that order, not insertion order.
        _cyclesList.Sort()
    End Sub
#End Region

#Region "Public Methods & Properties"
    ''' <summary>
    ''' Checks whether a particular cycle exists in the collection.
    ''' </summary>
    ''' <param name="cycleName">cycle name to check for.</param>
    ''' <returns>True if cycle exists; otherwise False.</returns>
    Public Function ContainsKey(ByVal cycleName As String) As Boolean
        Return _cyclesDictionary.ContainsKey(cycleName)
    End Function

    ''' <summary>
    ''' Gets the item at the given index.
    ''' </summary>
    ''' <value>item index.</value>
    ''' <returns>The item at index.</returns>
    Default Public ReadOnly Property Item(ByVal index As Integer) As CycleItemBase
        Get
            ' The index is a position in the sorted list. An out-of-range value throws
            ' ArgumentOutOfRangeException.
            Return _cyclesList(index)
        End Get
    End Property

    ''' <summary>
    ''' Gets the items for the given key.
    ''' </summary>
    ''' <value>item key.</value>
    ''' <returns>The item with key cycleKey.</returns>
    Default Public ReadOnly Property Item(ByVal cycleKey As String) As CycleItemBase
        Get
            ' An unknown key throws KeyNotFoundException. Call ContainsKey first if the key may be
            ' absent.
            Return _cyclesDictionary(cycleKey)
        End Get
    End Property

    ''' <summary>
    ''' Removes a cycle item by the given index.
    ''' </summary>
    ''' <param name="index">index.</param>
    Protected Friend Sub Remove(ByVal index As Integer)
        ' An out-of-range index throws here, before anything is removed. The removed item is not
        ' disposed, so the caller takes it over.
        Dim cycleItem As CycleItemBase = Item(index)
        _cyclesList.Remove(cycleItem)
        _cyclesDictionary.Remove(cycleItem.Key)
    End Sub

    ''' <summary>
    ''' Removes a cycle item by the given Key.
    ''' </summary>
    ''' <param name="cycleKey">Key.</param>
    Protected Friend Sub Remove(ByVal cycleKey As String)
        ' An unknown key is ignored silently, unlike the index overload, which throws.
        If Not ContainsKey(cycleKey) Then
            Exit Sub
        End If
        Dim cycleItem As CycleItemBase = Item(cycleKey)
        _cyclesList.Remove(cycleItem)
        _cyclesDictionary.Remove(cycleKey)
    End Sub

    ''' <summary>
    ''' Gets the number of items in the collection.
    ''' </summary>
    ''' <returns>number of cycle items in the collection.</returns>
    Public ReadOnly Property Count() As Integer
        Get
            Return _cyclesList.Count
        End Get
    End Property

#End Region

#Region "Interface Implementation"

#Region "IEnumerable"
    ''' <summary>
    ''' Gets a CycleItemEnumerator object.
    ''' </summary>
    ''' <returns>CycleItemEnumerator object.</returns>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Yields cycles in cycle-number order. Adding or removing while enumerating makes the
        ' enumerator throw InvalidOperationException.
        Return _cyclesList.GetEnumerator
    End Function
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False		' To detect redundant calls

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    ''' <param name="disposing">Indicates whether the object is being disposed.</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _cyclesList IsNot Nothing Then
                    ' Each cycle is disposed once through the list. The dictionary holds the same
                    ' objects and is only cleared.
                    For Each item As CycleItemBase In _cyclesList
                        item.Dispose()
                    Next
                End If
                _cyclesList = Nothing
                _cyclesDictionary = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean)
        ' above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
