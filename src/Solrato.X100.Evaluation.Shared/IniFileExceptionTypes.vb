''' <summary>
''' Members number 0 to 3 in declaration order; the two ReadSection members separate failing to
''' open the file from failing to read it.
''' </summary>
Public Enum IniFileExceptionTypes
    ''' <summary>
    ''' The INI file could not be opened
    ''' </summary>
    ''' <remarks></remarks>
    FailedToOpenFile
    ''' <summary>
    ''' An attempt was made to change an entry that should not be changed, such as an alternate section header or protected key. The key name, section header name and exe name can be retrieved from the exception object
    ''' </summary>
    ''' <remarks></remarks>
    SetNotAllowed
    ''' <summary>
    ''' An attempt to open the file in preparation for reading a section of the INI file failed
    ''' </summary>
    ''' <remarks></remarks>
    ReadSectionOpenFileFailure
    ''' <summary>
    ''' An attempt to read from the file failed. This could mean that the file was corrupted
    ''' and the desired section could not be found
    ''' </summary>
    ''' <remarks></remarks>
    ReadSectionReadFailure
End Enum
