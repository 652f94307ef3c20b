''' <summary>
''' Event data of ProjectManager's WorkflowUpdated event: which workflow was created, deleted or
''' modified.
''' </summary>
Public Class WorkflowUpdatedEventArgs
    Inherits EventArgs

    Private _updateType As UpdateType
    Private _workflow As Workflow

    Public Sub New(ByVal updateType As UpdateType, ByVal workflow As Workflow)
        _updateType = updateType
        _workflow = workflow
    End Sub

    Public ReadOnly Property UpdateType() As UpdateType
        Get
            Return _updateType
        End Get
    End Property

    Public ReadOnly Property Workflow() As Workflow
        Get
            Return _workflow
        End Get
    End Property
End Class
