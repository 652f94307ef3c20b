''' <summary>
''' Names two ranking choices, One and Two, plus None.
''' </summary>
Friend Enum RankingType
   One
   Two
   None
End Enum
