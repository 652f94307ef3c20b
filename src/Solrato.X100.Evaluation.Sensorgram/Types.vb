''' <summary>
''' Enumerations naming injection event points, sensorgram zeroing modes and help topics.
''' </summary>
Friend Enum InjectionEventType
    None
    AtStart
    AtStop
    AtDissociationEnd
End Enum

Friend Enum SensorgramAdjustmentType
    None
    ZeroAtReportPoint
    ZeroAtInjection
End Enum

Friend Enum HelpTopic
    Sensorgram
    Adjustment
End Enum
