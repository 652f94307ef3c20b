''' <summary>
''' Event data asking the host to show the dialog where the parameters of a workflow action are
''' entered by hand. The handler sets DialogResult and, on OK, the entered WizardResult.
''' </summary>
Public Class DisplayEnterParametersManuallyDialogBoxEventArgs
    Inherits EventArgs

    Private _wizardId As String
    Private _wizardResult As WizardResult
    Private _workflow As Workflow
    Private _dialogResult As DialogResult = DialogResult.Cancel

    Public Sub New(ByVal wizardId As String, ByVal wizardResult As WizardResult, ByVal workflow As Workflow)
        _wizardId = wizardId
        _wizardResult = wizardResult
        _workflow = workflow
    End Sub

    Public ReadOnly Property WizardId() As String
        Get
            Return _wizardId
        End Get
    End Property

    ''' <summary>
    ''' The action's current result when raised (may be Nothing), the entered one after OK.
    ''' </summary>
    Public Property WizardResult() As WizardResult
        Get
            Return _wizardResult
        End Get
        Set(ByVal value As WizardResult)
            _wizardResult = value
        End Set
    End Property

    Public ReadOnly Property Workflow() As Workflow
        Get
            Return _workflow
        End Get
    End Property

    Public Property DialogResult() As DialogResult
        Get
            Return _dialogResult
        End Get
        Set(ByVal value As DialogResult)
            _dialogResult = value
        End Set
    End Property
End Class
