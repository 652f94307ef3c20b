''' <summary>
''' Numbers three steps from 1, so the enum's default value 0 names no member.
''' </summary>
Friend Enum WizardStep
    Import = 1
    Overview = 2
    Result = 3
End Enum
