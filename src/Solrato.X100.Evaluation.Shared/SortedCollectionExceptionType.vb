''' <summary>
''' The type of exception generated in the SortedCollection
''' </summary>
Public Enum SortedCollectionExceptionType
    ''' <summary>
    ''' Index is outside bounds of collection
    ''' </summary>
    ''' <remarks></remarks>
    OutOfRange
    ''' <summary>
    ''' Tried to insert object with key that already exist in collection
    ''' </summary>
    ''' <remarks></remarks>
    KeyAlreadyExist
    ''' <summary>
    ''' Tried to access an invalid key
    ''' </summary>
    ''' <remarks></remarks>
    KeyDoesNotExist
    ''' <summary>
    ''' Unable to clone collection
    ''' </summary>
    ''' <remarks></remarks>
    CouldNotClone
End Enum
