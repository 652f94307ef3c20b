''' <summary>
''' Enumerates the help topics; members take default values counting up from zero, in the order
''' listed.
''' </summary>
Public Enum HelpTopic
    FileProperties
    Print
    KaKdForm
    KDForm
    Table
    Thumbnails
    StartView
End Enum
