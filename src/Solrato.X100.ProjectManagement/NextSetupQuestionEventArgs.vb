''' <summary>
''' Event data that carries the SetupQuestion to show next; it is set once by the constructor and
''' exposed read-only through NextSetupQuestion.
''' </summary>
Friend Class NextSetupQuestionEventArgs
    Inherits EventArgs


#Region " Private attributes "
    Private _nextQuestion As SetupQuestion
#End Region


#Region " Constructors "
    Friend Sub New(ByVal nextStep As SetupQuestion)
        _nextQuestion = nextStep
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property NextSetupQuestion() As SetupQuestion
        Get
            Return _nextQuestion
        End Get
    End Property

#End Region

End Class
