''' <summary>
''' Event data that carries a project item and a workflow. The constructor is Friend, so only code
''' in this assembly can set them, and the read-only properties expose them without letting them be
''' replaced.
''' </summary>
Public Class DisplayWizardResultEventArgs
    Inherits EventArgs

    Private _projectItem As ProjectItemNoLob
    Private _workflow As Workflow

    Friend Sub New(ByVal projectItem As ProjectItemNoLob, ByVal workflow As Workflow)
        _projectItem = projectItem
        _workflow = workflow
    End Sub
    Public ReadOnly Property ProjectItem() As ProjectItemNoLob
        Get
            Return _projectItem
        End Get
    End Property

    Public ReadOnly Property Workflow() As Workflow
        Get
            Return _workflow
        End Get
    End Property
End Class
