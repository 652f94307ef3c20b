' Declares two dialog states: ShowDialogs is 0 and CloseAllDialogs is 1.
Namespace Windows.Forms
#Region " Enums "

    Public Enum ShowDialogState
        ShowDialogs
        CloseAllDialogs
    End Enum

#End Region
End Namespace
