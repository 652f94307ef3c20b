''' <summary>
''' Builds a tree of setup questions from XML. Each question holds its text and a dictionary of
''' answers keyed by answer text. Each answer points either to a nested SetupQuestion, built
''' recursively from its Question child, or to a SetupRecommendation. Callers list AnswerOptions,
''' check the default AnswerLeadsTo property for a chosen answer, then call GetNextQuestion or
''' GetRecommendation to match; calling the wrong one throws.
''' </summary>
Friend Class SetupQuestion

    Private _question As String
    Private _type As SetupQuestionType
    ''' <summary>
    ''' Keyed by answer text, so two Answer nodes with the same text make the constructor fail on
    ''' Dictionary.Add with an ArgumentException.
    ''' </summary>
    Private _listOfAnswers As New Dictionary(Of String, Answers)

    Public Sub New(ByVal section As XmlManagement.XmlSection)
        _question = section.GetNode("text").InnerText
        ' A question without any Answer node is rejected, so every question in the tree offers at
        ' least one choice.
        If section.GetNodes("Answer").Count = 0 Then _
         Throw New SetupQuestionsException
        For Each node As Xml.XmlNode In section.GetNodes("Answer")
            Dim answerEntry As New Answers(New XmlManagement.XmlSection(node))
            _listOfAnswers.Add(answerEntry.AnswerString, answerEntry)
        Next
    End Sub

    Public ReadOnly Property Question() As String
        Get
            Return _question
        End Get
    End Property

    Public ReadOnly Property AnswerOptions() As String()
        Get
            ' Sized Count - 1 because VB array bounds are upper indices; with three answers this
            ' declares options(2), which has three slots.
            Dim options(_listOfAnswers.Count - 1) As String
            _listOfAnswers.Keys.CopyTo(options, 0)
            Return options
        End Get
    End Property

    ''' <summary>
    ''' Only reports which of the two methods below applies; an answer text not in the dictionary
    ''' throws rather than returning a default.
    ''' </summary>
    Default Public ReadOnly Property AnswerLeadsTo(ByVal answer As String) As AnswerActions
        Get
            If Not _listOfAnswers.ContainsKey(answer) Then _
             Throw New ArgumentException("Answer '" & answer & "' not defined.")

            If _listOfAnswers(answer).HasNextQuestion Then
                Return AnswerActions.NewQuestion
            Else
                Return AnswerActions.Recommendation
            End If
        End Get
    End Property

    Public Function GetNextQuestion(ByVal answer As String) As SetupQuestion
        If Not _listOfAnswers.ContainsKey(answer) Then _
         Throw New ArgumentException("Answer '" & answer & "' not defined.")

        Dim answerEntry As Answers = _listOfAnswers(answer)
        If Not answerEntry.HasNextQuestion Then _
         Throw New SetupQuestionsException(SetupQuestionsExceptionType.NextQuestionNotDefined)
        Return answerEntry.NextQuestion
    End Function

    ''' <summary>
    ''' Mirror of GetNextQuestion: only valid when the answer ends the branch, otherwise it throws
    ''' with RecommendationNotDefined.
    ''' </summary>
    Public Function GetRecommendation(ByVal answer As String) As SetupRecommendation
        If Not _listOfAnswers.ContainsKey(answer) Then _
         Throw New ArgumentException("Answer '" & answer & "' not defined.")

        Dim answerEntry As Answers = _listOfAnswers(answer)
        If answerEntry.HasNextQuestion Then _
         Throw New SetupQuestionsException(SetupQuestionsExceptionType.RecommendationNotDefined)
        Return answerEntry.Recommendation
    End Function

    Private Class Answers

        Private _answer As String
        Private _nextQuestion As SetupQuestion
        Private _recommendation As SetupRecommendation


        Public Sub New(ByVal answerSection As XmlManagement.XmlSection)

            _answer = answerSection.GetNode("text").InnerText

            ' A Question child is checked first, so an answer carrying both a Question and a
            ' Recommendation keeps only the question and exactly one field is set.
            If answerSection.GetNodes("Question").Count > 0 Then
                _nextQuestion = New SetupQuestion(answerSection.GetSection("Question"))
            ElseIf answerSection.GetNodes("Recommendation").Count > 0 Then
                _recommendation = New SetupRecommendation(answerSection.GetSection("Recommendation"))
            Else
                Throw New SetupQuestionsException(SetupQuestionsExceptionType.QuestionOrRecommendationExpected)
            End If
        End Sub

        Public ReadOnly Property AnswerString() As String
            Get
                Return _answer
            End Get
        End Property
        Public ReadOnly Property HasNextQuestion() As Boolean
            Get
                Return _nextQuestion IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property NextQuestion() As SetupQuestion
            Get
                Return _nextQuestion
            End Get
        End Property
        Public ReadOnly Property Recommendation() As SetupRecommendation
            Get
                Return _recommendation
            End Get
        End Property
    End Class
End Class
