''' <summary>
''' Define used type in custom report points type relative
''' times and point before and after start of cycle, injection or injection
''' dissociation end relative position
''' </summary>
Friend Enum CustomRptRelativePositionType
    ''' <summary>
    ''' CycleStart is zero, so an unassigned value of this type reads as cycle start.
    ''' </summary>
    CycleStart = 0
    CycleEnd = 1
    InjectionStart = 2
    InjectionStop = 3
    InjectionDissociationEnd = 4
End Enum
