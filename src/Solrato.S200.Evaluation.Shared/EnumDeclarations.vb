''' <summary>
''' Shared enumerations for sensorgram zeroing, adjustment kinds, axis labels, the CyASP sample
''' choice, control adjustment modes, message kinds, injection events and report type. Only
''' SensorgramAdjustmentType, HelpTopic and ReportType fix their numeric values; the rest count from
''' zero in declared order.
''' </summary>
Public Enum SensorgramAdjustmentType
    None = 0
    ZeroAtReportPoint = 1
    ZeroAtInjection = 2
End Enum


Public Enum HelpTopic
    TableColumns = 0
End Enum

Public Enum AdjustmentType
    None
    BlankSubtraction
    MWAdjustment
    CaptureAdjustment
    AFCAdjustment
    MedianFiltering
End Enum

Public Enum XAxisLabel
    Cycle
    FileAndCycle
End Enum

Public Enum CyASP
    Sample
    ControlSample
End Enum

Public Enum AdjustmentForControlsMode
    AdjustmentForControls
    RmaxAdjustment
End Enum

Public Enum MessageType
    IncluceExcludeCycles
    OnEditItem
End Enum

Public Enum InjectionEventType
    None
    AtStart
    AtStop
    AtDissociationEnd
End Enum

''' <summary>
''' Response type of no report point: None matches no ResponseType value.
''' </summary>
Public Enum ReportType
    None = -1
End Enum
