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
    ' Names the callers use: the first four are other names of the types above.
    ActiveSensorgramm = Active
    RefSubSensorGramm = ReferenceSubtracted
    Reference_Subtracted = ReferenceSubtracted
    CorrectedSensorgram = Corrected
    ConcentrationSeries = ReferenceSubtracted ' the reference subtracted curves of a concentration series
    Absolute = 64
    AbsoluteResponse = 128
    Affinity = 256
    AnySensorgram = 512
    BaseLine = 1024
    Concentration = 2048
    DifferenceResponse = 8192
    Diffusion = 16384
    DoubleReferenced = 32768
    KineticsSingle = ReferenceSubtracted ' the reference subtracted curves the X100 kinetics/affinity wizard (021) offers
    ManualInjectionSeries = 131072
    ReferenceSubtractedResponse = 262144
    SensorDiagramMarker = 524288
    SolventCorrected = 1048576
    SourceStandard = 2097152
    Standard = 4194304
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
    ' Names the callers use. Other names of the ASPs above, and All of them:
    SampleCycle = Sample
    CalibrationCycle = Calibration
    ConditioningCycle = Conditioning
    ControlSampleCycle = ControlSample
    Control = ControlSample
    Controls = ControlSample
    Blank = ControlSample ' blank subtraction by sample name takes its blanks from these cycles
    GeneralLigAnalyte = Sample ' the ligand/analyte (kinetics and affinity) sample cycles
    MultipleRmax = Sample
    SolventCorrectionCycle = SolventCorrection
    StartupCycle = StartUp
    UndefinedCycle = Undefined
    All = 415
    ' Added to a DataSelection, so single bits:
    ReferenceInjection = 64
    ByCycle = 512
    Cutoff = 1024
    Injection = 2048
    None = 16384
    SampleAspirate = Sample ' the sample cycles a X100 kinetics/affinity method (021) is applied to
    ' Only compared, so consecutive values from 65536:
    ASP200Cycle = 65536
    Affinity
    BulkBuffer
    CleanScreen
    Concentration
    ControlSampleStart
    ControlSpecial
    InjectKick
    InjectKickAffinity
    Inject_Affinity
    Inject_Kinetic
    Low
    Mix
    NON
    NotChart
    PrimeSolvent
    RSCycle
    Regeneration
    SampleInjection
    SampleStart
    Sensor
    Sensorgram
    Standard
    Unknown
    X100Specific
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
    ' Names the callers use; the first ones are other names of the result file types above.
    FileIsNotExperimentFile = ResultFileIsNotASolratoResultFile
    NotAResultFile = ResultFileIsNotASolratoResultFile
    FileIsIncompatibleVersion = ResultFileIsIncompatibleVersion
    InvalidVersion = ResultFileIsIncompatibleVersion
    FileIsIncompatibleFormat = ResultFileIsIncompatibleFormat
    ' A storage file that is no result file (BDE -73): the X100 manager then opens it as an evaluation file.
    FileFormatNotRecognised = ResultFileIsUnknownFileType
    FileNotFound = ResultFileNotFound
    FileCannotBeAccessed = ResultFileCannotBeAccessed
    FileLocked = ResultFileCannotBeAccessed
    FileIsNotSolratoFile = ResultFileIsUnknownFileType
    OpenFileFailed = ResultFileIsUnknownFileType
    FileContainsNoSensorgramData = ResultFileDoesNotContainAnySensorgrams
    NoResultRecords = ResultFileDoesNotContainAnySensorgrams
    CouldNotFindItem = BDE_ErrorCode + 1
    DirectoryNotFound
    FileLockedByOtherProcess
    IncompatibleResultFile
    IncompatibleSoftwareVersion
    ObjectNotFound
    ResultfileUpdateNeeded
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
    ' Names the callers use; the first two are other names of the types above (a sample
    ' injection is the one followed by a dissociation).
    SampleInjection = Sample
    Dissociation = Sample
    Blank = 512
    Buffer = 1024
    CaptureStarted = 2048
    CaptureEnded = 4096
    CaptureInjection = 8192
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
    ' Names the callers use. Other names of the sample keywords and types above:
    SampleInjection = SampleName
    Sample = SampleName
    INJ_SAMPLE = SampleName
    Injection_Parameters_Sample_Name = SampleName
    Concentration = SampleConc
    Conc = SampleConc
    ConcentrationA = SampleConc
    SampleConcentration = SampleConc
    ANALYTE_CONC = SampleConc
    MolecularWeight = SampleMW
    MW = SampleMW
    MolWeight = SampleMW
    SampleMolecularWeight = SampleMW
    MOL_WEIGHT = SampleMW
    Dilution = SampleDilution
    DilutionFactor = SampleDilution
    DiffusionCoefficient = SampleD
    Diffusion = SampleD
    Ligand = SampleLigand
    FIA_NAME = SampleName
    SAM_Injection = SampleName
    CYCLE_NAME = SampleName
    ASSAY_STEP = AssayStep
    ' The type of the "Curve" and "File" variables:
    Variable = 32768
    SystemVariable = Variable
    [String] = Variable
    CurveName = 65536
    Cycle = 131072
    Baseline = 262144
    BiaInjectionKeywords = 524288
    CAL1Concentration = 1048576
    Coupling_VolumeFactor = 2097152
    HideCurveComment = 8388608
    MaterialKeywords = 16777216
    Misc = 33554432
    Numerical = 67108864
    Text = 268435456
    UserControlSampleIDString = 536870912
    cItem = 1073741824
End Enum

Public Enum KeywordValueType
    Undefined
    Numerical
    [String]
    ' Names the callers use for the two above
    Alphanumerical = [String]
    NoValue = Undefined
End Enum

''' <summary>
''' BData result codes tested by the collections (the BDE_ constants of Bdata2).
''' </summary>
Friend Enum BDataError
    StorageUnitNotFound = DataManagementBase.Bdata2.BDE_NEXIST
    EndOfFile = DataManagementBase.Bdata2.BDE_EOF
    RecordNotFound = DataManagementBase.Bdata2.BDE_MSNGREC
End Enum
