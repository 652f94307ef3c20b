''' <summary>
''' Parameters of a workflow action that only runs a method and needs no values: a root "Wizard"
''' node whose value is the wizard name, holding one "OnlyRun" node.
''' </summary>
Public Class OnlyRunParameters
    Implements IDefaultParameter

    ''' <summary>
    ''' Root of the result tree, whose Value is the wizard name that WizardId and FormattedResults
    ''' read; it is Nothing only when the second constructor is given Nothing.
    ''' </summary>
    Private _wizardResult As WizardResult
    Private Const RESULTS As String = "OnlyRun"

    Public Sub New(ByVal wizardName As String)
        ' Builds the tree that TryParse recognises: a "Wizard" root holding the wizard name, with
        ' one sub-result named and valued "OnlyRun".
        _wizardResult = New WizardResult("Wizard", wizardName, ResultType.StringResult)
        _wizardResult.AddSubResult(New WizardResult(RESULTS, RESULTS, ResultType.StringResult))
    End Sub

    ''' <summary>
    ''' Holds the given tree by reference; it may be Nothing (IsEmpty).
    ''' </summary>
    Public Sub New(ByVal wizardResults As WizardResult)
        _wizardResult = wizardResults
    End Sub

    Public Shared ReadOnly Property ResultsParameterId() As String
        Get
            Return RESULTS
        End Get
    End Property

    Public Shared Function TryParse(ByVal wizardResult As WizardResult) As Boolean
        ' Only tests the shape: True when an "OnlyRun" sub-result exists with the value "OnlyRun".
        ' AndAlso skips GetResult when the result is missing.
        Return wizardResult.ContainsResult(RESULTS) AndAlso wizardResult.GetResult(RESULTS).Value = RESULTS
    End Function

    Public Function Merge(ByVal otherParameter As IDefaultParameter) As WizardResult Implements IDefaultParameter.Merge
        Return Common.MergeDefaultParameters(_wizardResult, otherParameter.WizardResult)
    End Function

    Public ReadOnly Property WizardResult() As WizardResult Implements IDefaultParameter.WizardResult
        Get
            Return _wizardResult
        End Get
    End Property

    Public ReadOnly Property WizardId() As String Implements IDefaultParameter.WizardId
        Get
            ' Needs a tree, so call this only when IsEmpty is False.
            Return _wizardResult.Value
        End Get
    End Property

    Public ReadOnly Property FormattedResults() As String Implements IDefaultParameter.FormattedResults
        Get
            ' For example, wizard "Setup" gives "Created with Setup".
            Return "Created with " & WizardId
        End Get
    End Property

    Public ReadOnly Property HaveEditedValues() As Boolean Implements IDefaultParameter.HaveEditedValues
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Comment() As String Implements IDefaultParameter.Comment
        Get
            Return ""
        End Get
    End Property

    Public Function IsEmpty() As Boolean Implements IDefaultParameter.IsEmpty
        Return _wizardResult Is Nothing
    End Function

End Class
