''' <summary>
''' Supplies an item name and an evaluation name by calling the two delegates passed to the
''' constructor. They are called on every read of the properties, so each read shows the current
''' value behind the delegates, not a stored copy.
''' </summary>
Public Class ItemAndEvaluationName
    Private _itemNameDelegate As Func(Of String)
    Private _evaluationNameDelegate As Func(Of String)


    Public ReadOnly Property ItemName() As String
        Get
            Return _itemNameDelegate()
        End Get
    End Property

    Public ReadOnly Property EvaluationName() As String
        Get
            Return _evaluationNameDelegate()
        End Get
    End Property

    Public Sub New(ByVal itemNameDelegate As Func(Of String), ByVal evaluationNameDelegate As Func(Of String))
        _itemNameDelegate = itemNameDelegate
        _evaluationNameDelegate = evaluationNameDelegate
    End Sub
End Class
