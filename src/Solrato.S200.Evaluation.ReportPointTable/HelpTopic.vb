''' <summary>
''' Help topics; the form uses their member names to build help-topic strings.
''' </summary>
Friend Enum HelpTopic As Integer
    ReportPointTable = 0
    TableColumns = 1
End Enum
