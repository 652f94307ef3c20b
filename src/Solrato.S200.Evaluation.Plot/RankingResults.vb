''' <summary>
''' Finds which ranking band a plot point falls in. RankingAndValue carries a ranking name and its
''' value as text, and RankingResults.Calculate picks the band from a RankingCutOff's ranking list
''' or returns NA.
''' </summary>
Friend Class RankingAndValue
    Private ReadOnly _ranking As String
    Private ReadOnly _value As String

    Public ReadOnly Property Ranking() As String
        Get
            Return _ranking
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            Return _value
        End Get
    End Property

    Public Sub New(ByVal ranking As String, ByVal value As String)
        _ranking = ranking
        _value = value
    End Sub
End Class

Friend Class RankingResults

    Private Shared ReadOnly _notAvailable As New RankingAndValue("NA", "NA")

    Public Shared Function Calculate(ByVal point As [Shared].PlotPoint, ByVal rankingCutOff As RankingCutOff) As RankingAndValue
        If rankingCutOff.RankingMode <> RankingMode.Ranking _
                OrElse point.DiscardedInAdjustment _
                OrElse rankingCutOff.RankingList.Count = 0 Then

            Return _notAvailable
        End If

        ' Starts from the lowest-points band; its level is NaN, so the comparison never picks it
        ' and it serves only as the default result.
        Dim rankingAndValueRet As New RankingAndValue(rankingCutOff.LowestPointsRanking.Name, rankingCutOff.LowestPointsRanking.Value.ToString())
        For Each rankingItem As Ranking In From r In rankingCutOff.RankingList
                                           Order By r.Level
            ' Walking levels upward, the last band at or below y wins: with levels 10, 20 and 30,
            ' y = 25 gives the level-20 band and y = 5 keeps the lowest-points band.
            If point.y >= rankingItem.Level Then
                rankingAndValueRet = New RankingAndValue(rankingItem.Name, rankingItem.Value.ToString())
            End If
        Next
        Return rankingAndValueRet
    End Function
End Class
