''' <summary>
''' Names four failures in INI file handling: opening the file, a disallowed set, and opening or
''' reading a section.
''' </summary>
Public Enum IniFileExceptionTypes
    FailedToOpenFile
    SetNotAllowed
    ReadSectionOpenFileFailure
    ReadSectionReadFailure
End Enum
