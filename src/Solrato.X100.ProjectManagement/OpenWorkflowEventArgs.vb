''' <summary>
''' Event data for a request to open a workflow.
''' </summary>
Public Class OpenWorkflowEventArgs
    Inherits EventArgs

    Private _workflow As Workflow

    Public Sub New(ByVal workflow As Workflow)
        _workflow = workflow
    End Sub

    Public ReadOnly Property Workflow() As Workflow
        Get
            Return _workflow
        End Get
    End Property
End Class
