Imports System.Collections.Generic
Imports System.Linq
Imports Solrato.EvaluationDataManagement
Imports Solrato.XmlManagement

''' <summary>
''' Decides which model fits are shown; rejected fits are hidden only when RejectedVisible is False.
''' </summary>
Public Class ModelFitFilter

    Private Const _REJECTED_VISIBLE_NODE As String = "rejectedVisible"

#Region "Construction"

    Public Sub New()
        ' By default every fit is shown, rejected ones included.
        Me.RejectedVisible = True
    End Sub

    ''' <exception cref="ArgumentNullException"> <paramref name="section"> is a null reference. </paramref> </exception>

    Public Sub New(ByVal section As XmlSection)
        If section Is Nothing Then Throw New ArgumentNullException("section")
        ' Load and Save use the same node name, so a saved section reloads the same setting.
        Me.RejectedVisible = section.GetBoolean(_REJECTED_VISIBLE_NODE)
    End Sub


    ''' <exception cref="ArgumentNullException"> <paramref name="section"> is a null reference. </paramref> </exception>

    Public Sub Save(ByVal section As XmlSection)
        If section Is Nothing Then Throw New ArgumentNullException("section")
        section.AddChildNode(_REJECTED_VISIBLE_NODE, Me.RejectedVisible)
    End Sub

#End Region

    Public Property RejectedVisible() As Boolean

    ''' <exception cref="ArgumentNullException"> <paramref name="modelFits"> is a null reference. </paramref> </exception>
    Public Function BuildQuery(ByVal modelFits As IEnumerable(Of ModelFit)) As IEnumerable(Of ModelFit)
        If modelFits Is Nothing Then Throw New ArgumentNullException("modelFits")
        ' Where is deferred, so RejectedVisible is read when the result is enumerated, not when
        ' the query is built.
        Return modelFits.Where(Function(m As ModelFit) IsVisible(m))
    End Function

    ''' <exception cref="ArgumentNullException"> <paramref name="modelFit"> is a null reference. </paramref> </exception>
    Public Function IsVisible(ByVal modelFit As ModelFit) As Boolean
        If modelFit Is Nothing Then Throw New ArgumentNullException("modelFit")
        ' When RejectedVisible is True every fit is visible; otherwise only fits whose status is
        ' not Rejected.
        Return Me.RejectedVisible OrElse modelFit.FitStatus <> FitStatus.Rejected
    End Function

End Class
