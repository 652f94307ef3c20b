''' <summary>
''' Values are single bits starting at 1, so the default value 0 is not a named member.
''' </summary>
Public Enum CurveType
    Undefined = 1
    Active = 2
    Reference = 4
    ReferenceSubtracted = 8
    Corrected = 16
    SpotR = 32
End Enum

''' <summary>
''' Single-bit values; 64 is not used, and 0 is not a member.
''' </summary>
Public Enum CycleASP
    Other = 1
    StartUp = 2
    Conditioning = 4
    Sample = 8
    ControlSample = 16
    SolventCorrection = 32
    Calibration = 128
    Undefined = 256
End Enum

''' <summary>
''' Implicit values 0, 1 and 2.
''' </summary>
Public Enum FileTagType
    WizardName
    AssayFormat
    ConcUnit
End Enum

Public Enum DataManagementExceptionType
    ResultFileIsNotASolratoResultFile
    ResultFileIsIncompatibleVersion
    ResultFileIsIncompatibleFormat
    ResultFileNotFound
    ResultFileCannotBeAccessed
    ResultFileIsUnknownFileType
    ResultFileDoesNotContainAnySensorgrams
    FlowNotFound
    KeywordItemNotFound
    ReportPointItemAlreadyExist
    InvalidFileFormat
    InvalidFileNumber
    InjectionTimeNotValid
    CurveNameAlreadyExistsInCollection
    BDE_ErrorCode
End Enum

Public Enum InjectionType
    Undefined = 1
    Sample = 2
    CarryOver = 4
    Regeneration = 8
    SolventCorrection = 16
    Capture = 32
    Enhancement = 64
    Other = 128
    General = 256
End Enum

''' <summary>
''' Flags, so values can be combined. 0 is not named.
''' </summary>
<Flags()> Public Enum KeywordType
    Undefined = 1
    APROG = 2
    FlowCell = 4
    Spot = 8
    SampleName = 16
    DiodeRow = 32
    SampleConc = 64
    SampleMW = 128
    AssayStep = 256
    AssayStepPurpose = 512
    CycleType = 1024
    SampleDilution = 2048
    SampleD = 4096
    SampleBlank = 8192
    SampleLigand = 16384
End Enum

Public Enum KeywordValueType
    Undefined
    Numerical
    [String]
End Enum
