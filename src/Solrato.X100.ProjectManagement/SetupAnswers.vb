Imports System.Xml
Imports Solrato.XmlManagement

''' <summary>
''' The answers given to the setup questions of a new workflow, in question order, and the
''' recommendation (chip) chosen from them. Stored in the workflow's properties XML as
''' &lt;setupanswers&gt;&lt;recommendation&gt;text&lt;/recommendation&gt;
''' &lt;answer question="..."&gt;answer&lt;/answer&gt;...&lt;/setupanswers&gt;.
''' </summary>
Public Class SetupAnswers

    Private Const SECTION_NAME As String = "setupanswers"
    Private Const RECOMMENDATION_NAME As String = "recommendation"
    Private Const ANSWER_NAME As String = "answer"
    Private Const QUESTION_ATTRIBUTE As String = "question"

    Private _questionAndAnswers As New List(Of KeyValuePair(Of String, String))
    Private _selectedRecommendation As String = ""

    ''' <summary>
    ''' No answers (a workflow stored without them).
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal questionAndAnswers As List(Of KeyValuePair(Of String, String)), ByVal selectedRecommendation As String)
        _questionAndAnswers.AddRange(questionAndAnswers)
        _selectedRecommendation = selectedRecommendation
    End Sub

    ''' <summary>
    ''' Reads a setupanswers section as ToXmlSection writes it.
    ''' </summary>
    Public Sub New(ByVal section As XmlSection)
        Dim recommendation As XmlNode = section.GetNode(RECOMMENDATION_NAME)
        If recommendation IsNot Nothing Then
            _selectedRecommendation = recommendation.InnerText
        End If
        For Each answer As XmlElement In section.GetNodes(ANSWER_NAME)
            _questionAndAnswers.Add(New KeyValuePair(Of String, String)(answer.GetAttribute(QUESTION_ATTRIBUTE), answer.InnerText))
        Next
    End Sub

    Public ReadOnly Property QuestionAndAnswers() As List(Of KeyValuePair(Of String, String))
        Get
            Return _questionAndAnswers
        End Get
    End Property

    Public ReadOnly Property SelectedRecommendation() As String
        Get
            Return _selectedRecommendation
        End Get
    End Property

    Public Function ToXmlSection() As XmlSection
        Dim section As New XmlSection("<" & SECTION_NAME & "></" & SECTION_NAME & ">")
        section.AddChildNode(RECOMMENDATION_NAME, _selectedRecommendation, XmlSectionValueNodeType.Text)
        For Each questionAndAnswer As KeyValuePair(Of String, String) In _questionAndAnswers
            Dim answer As XmlNode = section.AddChildNode(ANSWER_NAME, questionAndAnswer.Value, XmlSectionValueNodeType.Text)
            section.AddAttribute(answer, QUESTION_ATTRIBUTE, questionAndAnswer.Key)
        Next
        Return section
    End Function

End Class
