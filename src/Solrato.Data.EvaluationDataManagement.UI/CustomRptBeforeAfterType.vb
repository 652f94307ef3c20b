''' <summary>
''' Define used type for computing before or after start of cycle, injection or injection
''' dissociation end relative position
''' </summary>
Friend Enum CustomRptBeforeAfterType
    ''' <summary>
    ''' Zero means before, and it is the default for an unset variable.
    ''' </summary>
    before = 0
    after = 1
End Enum
