''' <summary>
''' Possible service mode values for each user level
''' </summary>
Public Enum ServiceModeLevels
    ''' <summary>
    ''' Explicit values 0 to 4 keep the numbers stable if members are reordered.
    ''' </summary>
    None = 0
    User = 1
    Advanced = 2
    Service = 3
    Internal = 4
    Level2Privileges = 2
End Enum
