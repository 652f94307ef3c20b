''' <summary>
''' Event arguments that carry a single SetupRecommendation, set once by the internal constructor
''' and exposed read-only.
''' </summary>
Friend Class NewSetupRecommendationEventArgs
    Inherits EventArgs

    Private _recommendation As SetupRecommendation

    Friend Sub New(ByVal recommendation As SetupRecommendation)
        MyBase.New()
        Me._recommendation = recommendation
    End Sub

    Public ReadOnly Property Recommendation() As SetupRecommendation
        Get
            Return _recommendation
        End Get
    End Property
End Class
