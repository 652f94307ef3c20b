''' <summary>
''' Ranking types where None is 2, so the zero default is One.
''' </summary>
Friend Enum RankingType
    One = 0
    Two = 1
    None = 2
    CutOff = 3
End Enum
