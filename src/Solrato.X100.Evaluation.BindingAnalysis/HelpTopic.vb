''' <summary>
''' Help topics passed when a tab is selected: 0 for the chart tab and 1 for the table tab.
''' </summary>
Friend Enum HelpTopic
    Binding_Analysis = 0
    Binding_Analysis_Table = 1
End Enum
