''' <summary>
''' Coloring choices numbered 0 to 7; values 0 to 5 have the same names and numbers as GroupBy.
''' </summary>
Friend Enum ColorBy
    Cycle = 0
    File = 1
    FileAndCycle = 2
    ReportPoint = 3
    SampleName = 4
    Curve = 5
    Conc = 6
    AssayStepPurpose = 7
End Enum
