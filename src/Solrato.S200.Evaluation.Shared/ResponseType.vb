''' <summary>
''' Kinds of response value, and whether values show in decimal format.
''' </summary>
Public Enum ResponseType
    AbsoluteResponse
    RelativeResponse
    Slope
    BaselineDifference
End Enum

Public Enum ValueFormat
    DecimalValue
    None
End Enum
