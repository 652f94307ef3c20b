''' -----------------------------------------------------------------------------
''' Project	 : Instrument.DataTransfer
''' Class	 : EnvironmentVariableKeys
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This enumeration contains the various KEY values for the BIAEnvVariable COM
''' ojject.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
'''     3/12/2010   Created
''' </history>
''' -----------------------------------------------------------------------------
Public Enum EnvironmentVariableKeys
    ''' <summary>
    ''' Values are implicit and start at 0; the trailing comments record each member's position, so
    ''' inserting or reordering members shifts every later key value.
    ''' </summary>
    Application '0
    Version '1
    ModuleCnt '2
    ModuleInx '3
    UpdateCnt '4
    UpdateInx '5
    IFCType '6
    ProcessingUnit '7
    InstrumentId '8
    SystemId '9
    Timestamp '10
    RunGUID '11
    RunType '12
    RunTypeId '13
    EndTime '14
    AbnormalRunEndReason '15
    UserName '16
    SystemControllerId '17
    OSType '18
    OSVersion '19
    ServiceModeLevel '20
    MethodFile '21
    TemplateFile '22
    PublishedProcedureFile '23
    PublishedProcedureName '24
    PublishedProcedureVersion '25
    PublishedProcedureGUID '26
    ''' <summary>
    ''' Members from here on have no position comments but continue the sequence, so RunStart is 27
    ''' and each following member adds one.
    ''' </summary>
    RunStart
    RunEnd
    RunStopReason
    RunTypeName
    s200_RunTypeID
    MethodFileName
    InstrumentName
    InstrumentNumber
    InstrumentType
    InstrumentFlowCell
    InstrumentIFC
    InstrumentProcessingUnit
    IFC
    IFC_DefaultType
    BiaApplication
    BiaVersion
    ControlSoftwareName
    ControlSoftwareVersion
    EnvironmentType
    ResulfFileTime
    ResultFileType
    SchedulerMethod
    BatchScheduler
    ProcedureName
    ProcedureVersion
    ProcedureFile
    ReasonForUnexpectedEndOfRun
End Enum
