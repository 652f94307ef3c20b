''' <summary>
''' Names the kind of change to a record: none, add, edit, delete.
''' </summary>
Friend Enum UpdateAction
    None = 0
    Add = 1
    Edit = 2
    Delete = 3
End Enum
