''' <summary>
''' Specifies the Custom Keyword Table help topics.
''' </summary>
Public Enum KeywordTableHelpTopic
    KeywordTable = 0
    ''' <summary>
    ''' Unnumbered members count up by one, so inserting one shifts later values;
    ''' KeywordTableQueryDelete is 5.
    ''' </summary>
    AddKeyword
    RenameKeyword
    RemoveKeyword

    ' Message boxes
    KeywordTableMessage
    KeywordTableQueryDelete
End Enum
