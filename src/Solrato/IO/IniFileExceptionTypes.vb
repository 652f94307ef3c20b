' Declares four ini-file failure values, FailedToOpenFile through ReadSectionReadFailure as 0 to
' 3.
Namespace IO
    Public Enum IniFileExceptionTypes
        FailedToOpenFile
        SetNotAllowed
        ReadSectionOpenFileFailure
        ReadSectionReadFailure
    End Enum


End Namespace
