''' ----------------------------------------------------------------------------
''' Project	: DataManager
''' Class	: FileTagItemCollectionBase
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Represents a collection of FileTagItems.
''' </summary>
''' ----------------------------------------------------------------------------
Public MustInherit Class FileTagItemCollectionBase
    Implements System.Collections.IEnumerable
    Implements System.IDisposable

#Region "Private Members"
    ''' <summary>Holds the file tags as List.</summary>
    Protected _fileTags As Generic.List(Of FileTagItemBase)
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new FileTagItemCollection instance.
    ''' </summary>
    Protected Sub New()
        ' A plain list without keys, so duplicate tags are allowed and insertion order is kept.
        _fileTags = New Generic.List(Of FileTagItemBase)
    End Sub
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Adds a FileTagItem object to the collection.
    ''' </summary>
    ''' <param name="fileTag">The object to be added to the collection.</param>
    Protected Sub Add(ByVal fileTag As FileTagItemBase)
        ' Appends without any duplicate check.
        _fileTags.Add(fileTag)
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Gets the item at the given index.
    ''' </summary>
    ''' <value>item index.</value>
    ''' <returns>The item at index.</returns>
    Default Public ReadOnly Property Item(ByVal index As Integer) As FileTagItemBase
        Get
            ' An out-of-range index throws ArgumentOutOfRangeException.
            Return _fileTags.Item(index)
        End Get
    End Property

    ''' <summary>
    ''' Removes a file tag item by the given index.
    ''' </summary>
    ''' <param name="index">index.</param>
    Protected Sub Remove(ByVal index As Integer)
        ' Later tags move down one index. The removed tag is not disposed.
        _fileTags.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Gets the number of items in the collection.
    ''' </summary>
    ''' <returns>number of file tag items in the collection.</returns>
    Public ReadOnly Property Count() As Integer
        Get
            Return _fileTags.Count
        End Get
    End Property

#End Region

#Region "Interface Implementation"

#Region "IEnumerable"
    ''' <summary>
    ''' Gets a FileTagItemEnumerator object.
    ''' </summary>
    ''' <returns>FileTagItemEnumerator object.</returns>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Yields tags in insertion order. Changing the list while enumerating makes the enumerator
        ' throw InvalidOperationException.
        Return _fileTags.GetEnumerator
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
                If _fileTags IsNot Nothing Then
                    ' Disposes every tag before dropping the list. The collection owns its items.
                    For Each item As FileTagItemBase In _fileTags
                        item.Dispose()
                    Next
                    _fileTags = Nothing
                End If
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
