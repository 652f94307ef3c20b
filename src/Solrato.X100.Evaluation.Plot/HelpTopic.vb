''' <summary>
''' Values follow declaration order, so insert new topics only at the end.
''' </summary>
Friend Enum HelpTopic
   Plot
   Settings
   Ranking
   ShowSensorgram
   TableColumns
End Enum
