''' <summary>
''' Declares the enumerations and delegate types shared by the kinetics and affinity evaluation,
''' covering view modes, parameter names, fit and result status codes, thumbnail and table options.
''' It also declares callbacks that read a ParameterResult from a ModelFit and format it.
''' CurveSelection is the only bit-flag set; the rest are sequential values that should not be
''' combined with Or.
''' </summary>
Friend Enum ParameterDialogMode
    None
    Simple
    Full
End Enum

Public Enum ParamName
    KA
    KD
    KA1
    KD1
    KA2
    KD2
    KD_AFFINITY
End Enum

Public Enum LimitTypeE
    Min
    Max
End Enum

''' <summary>
''' Bit flags: All is 1+2+4+8 = 15, and AllFlagsSet adds OnlySelected for 31. Test membership with
''' And; for example (Flagged Or Accepted) And Rejected gives 0.
''' </summary>
<Flags()> Public Enum CurveSelection
    None = 0
    Cleared = 1
    Flagged = 2
    Accepted = 4
    Rejected = 8
    All = Cleared Or Flagged Or Accepted Or Rejected
    OnlySelected = 16
    AllFlagsSet = Cleared Or Flagged Or Accepted Or Rejected Or OnlySelected
End Enum

Friend Enum ScreeningViewMode
    Edit
    Results
End Enum

Public Enum StatusDisplayMode
    Enabled
    Disabled
    Hidden
End Enum

Public Enum ParameterResultStatus
    None = 0
    OK
    FitNotAvailable
    ParameterNotAvailable
    ParameterLocal
    ParameterConstant
    MultipleValues
End Enum

''' <summary>
''' Sequential from None = 0, so Rejected is 1 and Cleared is 2, whereas CurveSelection has Cleared
''' = 1; converting between them needs a mapping, not a cast.
''' </summary>
Public Enum FitStatus
    None = 0
    Rejected
    Cleared
    Flagged
    Accepted
End Enum

Public Enum ModelType
    SINGLE_KAKD
    MULTIPLE_KAKD
    KD_AFFINITY
End Enum

Public Enum QCResultColor
    Green
    Yellow
    Red
    Blue
    None
End Enum

Public Enum ThumbnailBitmapType
    Standard
    Small
    CompactStandard
    SmallStandard
End Enum

Public Enum ThumbnailPlotType
    RespVsConc
    Sensorgram
End Enum

Public Enum ThumbnailScaleMode
    Individual
    SameAuto
    SameManual
End Enum

Public Enum ThumbnailSelectionMode
    MouseOver
    Click
End Enum

Public Enum UValueDirection
    ka
    kd
    Rmax
    kakd
    kaRmax
    kdRmax
End Enum

Friend Delegate Sub PrintGlobalVariables(ByVal eventArgs As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs, ByVal name As String, ByVal printTime As Date)
''' <summary>
''' The two delegates chain: ValueDelegate reads a named value with its unit from a ModelFit, and
''' FormatterDelegate turns that ParameterResult into text.
''' </summary>
Public Delegate Function ValueDelegate(ByVal modelFit As ModelFit, ByVal name As String, ByVal unit As String) As ParameterResult
Public Delegate Function FormatterDelegate(ByVal result As ParameterResult) As String

Public Enum Mode
    Small
    Compact
    Standard
End Enum

Public Enum LineStyle
    Solid
    Dash
    Dot
    DashDot
    DashDotDot
    Null
    InsideFrame
End Enum

Public Enum TableMode
    Selection
    KaKdPlot
    KDplot
End Enum

Public Enum PredefinedColumnsType
    Affinity
    Kinetics
    KineticsSummaryTable
    KineticsSummaryKaKd
    KineticsSummaryKD
End Enum
