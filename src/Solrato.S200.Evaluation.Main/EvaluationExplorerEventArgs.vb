' Immutable carrier of an evaluation item action and its string arguments, fixed in the
' constructor and exposed through read-only properties.
Option Explicit On
Option Strict On

Friend Class EvaluationExplorerEventArgs

    ''' <summary>
    ''' optionalParameter defaults to an empty string, so OptionalParameter is Nothing only when a
    ''' caller passes Nothing explicitly.
    ''' </summary>
    Public Sub New(ByVal action As EvaluationItemAction, ByVal parameter As String, Optional ByVal optionalParameter As String = "")
        _Action = action
        _Parameter = parameter
        _OptionalParameter = optionalParameter
    End Sub

    Private ReadOnly _Action As EvaluationItemAction
    Public ReadOnly Property Action() As EvaluationItemAction
        Get
            Return _Action
        End Get
    End Property

    Private ReadOnly _Parameter As String
    Public ReadOnly Property Parameter() As String
        Get
            Return _Parameter
        End Get
    End Property

    Private ReadOnly _OptionalParameter As String
    Public ReadOnly Property OptionalParameter() As String
        Get
            Return _OptionalParameter
        End Get
    End Property
End Class
