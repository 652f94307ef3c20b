''' <summary>
''' Names four help topics; Import, Overview and Results take 1 to 3, matching WizardStep's numbers.
''' </summary>
Friend Enum HelpTopic
    Thermodynamics = 0
    Import = 1
    Overview = 2
    Results = 3
End Enum
