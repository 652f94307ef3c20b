''' <summary>
''' Bundles an evaluation item action with a main string parameter and an optional second string, so
''' the three can be passed around as one object. All three are set once in the constructor and only
''' read afterwards, and nothing checks their values.
''' </summary>
Friend Class EvaluationExplorerEventArgs

    Private _action As EvaluationItemAction
    Private _parameter As String
    Private _optionalParameter As String

    Sub New(ByVal action As EvaluationItemAction, ByVal parameter As String, Optional ByVal optionalParameter As String = "")
        _action = action
        _parameter = parameter
        _optionalParameter = optionalParameter
    End Sub

    ReadOnly Property Action() As EvaluationItemAction
        Get
            Return _action
        End Get
    End Property

    ReadOnly Property Parameter() As String
        Get
            Return _parameter
        End Get
    End Property

    ReadOnly Property OptionalParameter() As String
        Get
            Return _optionalParameter
        End Get
    End Property
End Class
