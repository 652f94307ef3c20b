''' <summary>
''' Grouping choices numbered 0 to 5, with the same names and numbers as the first six ColorBy
''' values.
''' </summary>
Friend Enum GroupBy
    Cycle = 0
    File = 1
    FileAndCycle = 2
    ReportPoint = 3
    SampleName = 4
    Curve = 5
End Enum
