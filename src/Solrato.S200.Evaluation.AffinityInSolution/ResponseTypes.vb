''' <summary>
''' Response kinds, numbered from 1; SamplePointItem reads relative response or slope.
''' </summary>
Friend Enum ResponseTypes
    RelativeResponse = 1
    Slope = 2
End Enum
