''' <summary>
''' Names the failure kinds an IniFile operation can report, covering file opening and section
''' reading.
''' </summary>
Public Enum IniFileExceptionTypes
    FailedToOpenFile
    SetNotAllowed
    ReadSectionOpenFileFailure
    ReadSectionReadFailure
End Enum
