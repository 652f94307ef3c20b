''' <summary>
''' Event data of ProjectManager's SearchKeyUpdated event: which search key was created, deleted or
''' modified.
''' </summary>
Public Class SearchKeyUpdatedEventArgs
    Inherits EventArgs

    Private _updateType As UpdateType
    Private _searchKey As SearchKey

    Public Sub New(ByVal updateType As UpdateType, ByVal searchKey As SearchKey)
        _updateType = updateType
        _searchKey = searchKey
    End Sub

    Public ReadOnly Property UpdateType() As UpdateType
        Get
            Return _updateType
        End Get
    End Property

    Public ReadOnly Property SearchKey() As SearchKey
        Get
            Return _searchKey
        End Get
    End Property
End Class
