''' <summary>
''' Implement IDefault parameters in not using parameter.
''' </summary>
Public Class EmptyParameters
  Implements IDefaultParameter

  ''' <summary>
  ''' Every interface member that reports the wizard reads this held result, including WizardId,
  ''' FormattedResults and Merge.
  ''' </summary>
  Private _wizardResult As WizardResult

  Public Sub New(ByVal wizardId As String)
    ' The public constructor always builds a string-typed result, so IsEmpty returns False for
    ' instances made this way.
    _wizardResult = New WizardResult("Wizard", wizardId, ResultType.StringResult)
  End Sub

  Friend Sub New(ByVal wizardResults As WizardResult)
    ' Stores the given result as is; passing Nothing here is the only way IsEmpty can return True.
    _wizardResult = wizardResults
  End Sub

  Public ReadOnly Property WizardResult() As WizardResult Implements IDefaultParameter.WizardResult
    Get
      Return _wizardResult
    End Get
  End Property

  Public ReadOnly Property WizardId() As String Implements IDefaultParameter.WizardId
    Get
      Return _wizardResult.Value
    End Get
  End Property

  Public ReadOnly Property FormattedResults() As String Implements IDefaultParameter.FormattedResults
    Get
      Dim sb As New System.Text.StringBuilder()
      sb.Append("Created with ")
      ' Text is "Created with " followed by WizardId, which is the Value of the held result.
      sb.Append(WizardId)

      Return sb.ToString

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

  'Almost same functionality as TestResults.IsEmpty().
  'IsEmpty information is to be used in result view tree sorting.
  Public Function IsEmpty() As Boolean Implements IDefaultParameter.IsEmpty
    Return _wizardResult Is Nothing
  End Function

  Public Function Merge(ByVal otherParameter As IDefaultParameter) As WizardResult Implements IDefaultParameter.Merge
    ' Own result is passed first and the other parameter's second; otherParameter is dereferenced,
    ' so it must not be Nothing.
    Return Common.MergeDefaultParameters(_wizardResult, otherParameter.WizardResult)
  End Function

End Class
