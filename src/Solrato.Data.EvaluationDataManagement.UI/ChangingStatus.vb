''' <summary>
''' Declares two Friend enums that number add, edit and remove kinds from zero.
''' </summary>
Friend Enum ChangingStatus
    Add = 0
    Edit = 1
    Remove = 2
End Enum

Friend Enum UpdateArrayList
    PredifinedKeywords = 0
    EditKeywords = 1
    RemoveKeywords = 2
End Enum
