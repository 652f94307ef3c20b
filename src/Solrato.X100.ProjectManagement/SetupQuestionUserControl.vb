' Presents one SetupQuestion as a label and a combo box of its answer options, and turns each
' selection into an event. NextSetupQuestion carries the follow-up question and NewRecommendation
' carries the final recommendation, so a host can walk the question tree one control at a time.
Imports Solrato.ExceptionManagement

Partial Friend Class SetupQuestionUserControl

    Private _setupQuestion As SetupQuestion

    Public Event NextSetupQuestion(ByVal sender As Object, _
     ByVal e As NextSetupQuestionEventArgs)
    Public Event NewRecommendation(ByVal sender As Object, _
     ByVal e As NewSetupRecommendationEventArgs)

    Public Sub New(ByVal setupQuestion As SetupQuestion)
        InitializeComponent()
        _setupQuestion = setupQuestion

        ' fill labels and list boxes with SetupQuestion attributes
        _questionLabel.Text = _setupQuestion.Question
        _answersComboBox.Items.AddRange(_setupQuestion.AnswerOptions)
    End Sub

    Private Sub _answersComboBox_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _answersComboBox.SelectedValueChanged
        Try
            Dim answer As String = _answersComboBox.SelectedItem.ToString
            ' AnswerLeadsTo picks the branch, so the matching getter below does not hit the
            ' wrong-branch exception.
            Dim action As AnswerActions = _setupQuestion.AnswerLeadsTo(answer)
            Select Case action
                Case AnswerActions.NewQuestion
                    RaiseEvent NextSetupQuestion(Me, _
                     New NextSetupQuestionEventArgs(_setupQuestion.GetNextQuestion(answer)))
                Case AnswerActions.Recommendation
                    RaiseEvent NewRecommendation(Me, _
                     New NewSetupRecommendationEventArgs(_setupQuestion.GetRecommendation(answer)))
                Case Else
                    ' do nothing
            End Select
        Catch ex As Exception
            ' Errors, including those thrown by event handlers, are shown in a dialog owned by the
            ' hosting form instead of propagating.
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Public ReadOnly Property Question() As String
        Get
            Return _questionLabel.Text
        End Get
    End Property

    Public Property Answer() As String
        Get
            If _answersComboBox.SelectedItem Is Nothing Then Return String.Empty
            Return _answersComboBox.SelectedItem.ToString()
        End Get
        Set(ByVal value As String)
            ' Setting an answer that is one of the options changes the selection and so raises the
            ' same events as a user choice.
            _answersComboBox.SelectedItem = value
        End Set
    End Property

End Class
