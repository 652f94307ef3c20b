''' <summary>
''' Sort order for a sorted collection, and its exception kinds.
''' </summary>
Public Enum SortOrder
    AsDefined
    Ascending
    Descending
End Enum

Public Enum SortedCollectionExceptionType
    OutOfRange
    KeyAlreadyExist
    KeyDoesNotExist
    CouldNotClone
End Enum
