' Declares a single value, UnknownOwnerForm, which takes the implicit value 0.
Namespace Windows.Forms
    Public Enum DialogBoxExceptionType
        UnknownOwnerForm
    End Enum
End Namespace
