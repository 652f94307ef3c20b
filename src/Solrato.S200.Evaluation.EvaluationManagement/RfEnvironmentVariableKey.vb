''' <summary>
''' Keys valued 0 to 23 in order; shared names carry other numbers than in EnvironmentVariableKey,
''' e.g. UserName is 10 here, 2 there.
''' </summary>
Public Enum RfEnvironmentVariableKey
	Application
	Version
	IFCType
	ProcessingUnit
	InstrumentId
	Timestamp
	RunType
	RunTypeId
	EndTime
	AbnormalRunEndReason
	UserName
	SystemControllerId
	OSType
	OSVersion
	ServiceModeLevel
	DegasserWorkingTime
	DegasserIdleTime
	DegasserErrors
	MethodFile
	TemplateFile
	ModuleCnt
	ModuleInx
	UpdateCnt
	UpdateInx
End Enum
