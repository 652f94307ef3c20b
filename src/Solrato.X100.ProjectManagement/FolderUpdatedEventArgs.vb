''' <summary>
''' Event data of ProjectManager's FolderUpdated event: which folder was created, deleted or
''' modified.
''' </summary>
Public Class FolderUpdatedEventArgs
    Inherits EventArgs

    Private _updateType As UpdateType
    Private _folder As Project

    Public Sub New(ByVal updateType As UpdateType, ByVal folder As Project)
        _updateType = updateType
        _folder = folder
    End Sub

    Public ReadOnly Property UpdateType() As UpdateType
        Get
            Return _updateType
        End Get
    End Property

    Public ReadOnly Property Folder() As Project
        Get
            Return _folder
        End Get
    End Property
End Class
