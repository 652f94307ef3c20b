''' <summary>
''' Event data asking for a project item to be opened in a given OpenProjectItemWith mode; all
''' values are set once by the Friend constructors and are read-only afterwards. The three-argument
''' constructor also records the workflow the item belongs to. With the two-argument form,
''' PartOfWorkflow stays Nothing. IsPartOfWorkflow is True only when a non-Nothing workflow was
''' supplied.
''' </summary>
Public Class OpenProjectItemEventArgs
    Inherits EventArgs


#Region " Private attributes "
    Private _projectItem As ProjectItem
    Private _openWith As OpenProjectItemWith
    Private _partOfWorkflow As Workflow = Nothing
#End Region


#Region " Constructors "
    Friend Sub New(ByVal project As ProjectItem, ByVal openWithMode As OpenProjectItemWith)
        _projectItem = project
        _openWith = openWithMode
    End Sub

    Friend Sub New(ByVal project As ProjectItem, ByVal parentWorkflow As Workflow, ByVal openWithMode As OpenProjectItemWith)
        _projectItem = project
        _openWith = openWithMode
        _partOfWorkflow = parentWorkflow

    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property ProjectItem() As ProjectItem
        Get
            Return _projectItem
        End Get
    End Property


    Public ReadOnly Property OpenWith() As OpenProjectItemWith
        Get
            Return _openWith
        End Get
    End Property

    Public ReadOnly Property PartOfWorkflow() As Workflow
        Get
            Return _partOfWorkflow
        End Get
    End Property
#End Region

#Region " Public Methods "
    Public Function IsPartOfWorkflow() As Boolean
        Return _partOfWorkflow IsNot Nothing
    End Function
#End Region

End Class
