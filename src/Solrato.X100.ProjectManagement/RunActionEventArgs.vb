''' <summary>
''' Event arguments for running a workflow action, optionally with a project item that holds a
''' template. Workflow, DisplayText and WizardId are read from the action on each access, so a
''' Nothing action makes them throw. UseTemplate is true exactly when a template item was given, and
''' the one-argument constructor passes Nothing for that item.
''' </summary>
Public Class RunActionEventArgs
    Inherits EventArgs

    Dim _action As WorkflowAction
    Dim _projectItemContainingTemplate As ProjectItem

    Public Sub New(ByVal action As WorkflowAction)
        Me.New(action, Nothing)
    End Sub

    Public Sub New(ByVal action As WorkflowAction, ByVal projectItemContainingTemplate As ProjectItem)
        Me._action = action
        Me._projectItemContainingTemplate = projectItemContainingTemplate
    End Sub

    Public ReadOnly Property Action() As WorkflowAction
        Get
            Return _action
        End Get
    End Property
    Public ReadOnly Property Workflow() As Workflow
        Get
            Return _action.Workflow
        End Get
    End Property

    Public ReadOnly Property DisplayText() As String
        Get
            Return _action.DisplayText
        End Get
    End Property
    Public ReadOnly Property WizardId() As String
        Get
            Return _action.WizardId
        End Get
    End Property

    Public ReadOnly Property UseTemplate() As Boolean
        Get
            Return Me._projectItemContainingTemplate IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ProjectItemContainingTemplate() As ProjectItem
        Get
            Return Me._projectItemContainingTemplate
        End Get
    End Property
End Class
