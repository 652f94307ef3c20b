''' <summary>
''' Ini file key defintions for X100EvalForm
''' </summary>
Friend Enum ConfigKeys
	SetTemperatureDecimals
	ActualTemperatureDecimals
	LastDockedChipType
	LastDockedChipDisplayName
	FullServiceMenu
	'Rack compartment settings
	RackCompartmentAutoCloseTime
	RackCompartmentAutoCloseAlertTime
	'Editor Enums
	Count
End Enum
''' <summary>
''' X100EvalSettings reads and writes the fit statistics preference in this section.
''' </summary>
Friend Enum ConfigSections
	Preferences
End Enum
