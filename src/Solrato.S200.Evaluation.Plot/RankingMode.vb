''' <summary>
''' Ranking modes with explicit values; None is zero, the default when unset.
''' </summary>
Public Enum RankingMode
    None = 0
    Ranking = 1
    CutOff = 2
End Enum
