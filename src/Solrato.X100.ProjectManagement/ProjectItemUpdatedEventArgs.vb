''' <summary>
''' Event data of ProjectManager's ProjectItemUpdated event: which project item was created, deleted or
''' modified.
''' </summary>
Public Class ProjectItemUpdatedEventArgs
    Inherits EventArgs

    Private _updateType As UpdateType
    Private _projectItem As ProjectItem

    Public Sub New(ByVal updateType As UpdateType, ByVal projectItem As ProjectItem)
        _updateType = updateType
        _projectItem = projectItem
    End Sub

    Public ReadOnly Property UpdateType() As UpdateType
        Get
            Return _updateType
        End Get
    End Property

    Public ReadOnly Property ProjectItem() As ProjectItem
        Get
            Return _projectItem
        End Get
    End Property
End Class
