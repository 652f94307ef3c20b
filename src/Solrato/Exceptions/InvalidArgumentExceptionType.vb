' Declares eighteen named values for kinds of invalid argument, numbered implicitly from zero.
Namespace Exceptions


#Region " enums "
    Public Enum InvalidArgumentExceptionType
        ''' <summary>
        ''' IsNull is 0 and XmlNodeExpected is 17; moving a member changes the values of those after
        ''' it.
        ''' </summary>
        IsNull
        OutOfRange
        DoesNotImplementIComparable
        KeyDoesNotExist
        KeyAlreadyExist
        ObjectDoesNotExist
        InvalidFormat
        ToFewValues
        FileDoesNotExist
        ArrayIndexOutOfRange
        DuplicateItem
        DuplicateKey
        InvalidArgument_AlreadyExists
        InvalidArgument_NotFound
        InvalidDirectory
        InvalidProperty
        KeyNotFound
        XmlNodeExpected
    End Enum
#End Region


End Namespace
