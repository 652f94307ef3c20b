''' <summary>
''' Groups ColumnItem objects into lists under string keys. Add creates a key's list on first use
''' and then appends to it, so each list keeps insertion order and any duplicates. The indexer
''' returns Nothing for an unknown key instead of throwing. ColumnItems returns the live dictionary,
''' so changes a caller makes to it affect this collection. Keys use the dictionary's default
''' comparison, which is case-sensitive.
''' </summary>
Public Class ColumnItemCollection
    Private _columnItems As Dictionary(Of String, List(Of ColumnItem))

    Friend Sub New()
        _columnItems = New Dictionary(Of String, List(Of ColumnItem))
    End Sub

    Default Public ReadOnly Property Item(ByVal key As String) As List(Of ColumnItem)
        Get
            Dim items As List(Of ColumnItem)
            If _columnItems.ContainsKey(key) Then
                items = _columnItems(key)
            Else
                items = Nothing
            End If
            Return items
        End Get
    End Property

    Public ReadOnly Property ColumnItems() As Dictionary(Of String, List(Of ColumnItem))
        Get
            Return _columnItems
        End Get
    End Property

    Friend Sub Add(ByVal key As String, ByVal columnItem As ColumnItem)
        If Not _columnItems.ContainsKey(key) Then
            _columnItems.Add(key, New List(Of ColumnItem))
        End If
        _columnItems(key).Add(columnItem)
    End Sub
End Class
