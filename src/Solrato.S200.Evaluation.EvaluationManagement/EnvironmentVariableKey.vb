''' <summary>
''' Keys for this assembly only, valued 0 to 11 in declared order.
''' </summary>
Friend Enum EnvironmentVariableKey
	Application
	Version
	UserName
	PublishedMode
	SystemControllerId
	OSType
	OSVersion
	MethodFile
	ModuleCnt
	ModuleInx
	UpdateCnt
	UpdateInx
End Enum
