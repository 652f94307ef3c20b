''' <summary>
''' The two cases for restoring settings: while editing or when opening.
''' </summary>
Friend Enum RestoreSettings
    Edit
    Open
End Enum
