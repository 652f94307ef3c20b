#Region "Enums"


''' <summary>
''' Members get implicit values 0 to 4. Reordering them changes any stored or compared integer
''' value.
''' </summary>
Public Enum QCResultColor
	Green
	Yellow
	Red
	Blue
	None
End Enum

''' <summary>
''' Values run 0 to 5. The last three members combine two of the first three.
''' </summary>
Public Enum UValueDirection
	ka
	kd
	Rmax
	kakd
	kaRmax
	kdRmax
End Enum

''' <summary>
''' BChart5 mouse pointers set while the mouse is over a cursor or selection (bcMousePointer
''' numbers: 20 sizes left-right, 18 up-down).
''' </summary>
Public Enum MouseButtonConstants
	DefaultCursor = 0
	Crosshair = 2
	HorizSizeCursor = 18
	VertSizeCursor = 20
End Enum

''' <summary>
''' BChart5 line styles of a created curve: a solid line, or none (points only, as the residuals).
''' </summary>
Public Enum eCrvType
	eCrvTypeXY = 0
	eCrvTypeXYFail = 5
End Enum

''' <summary>
''' BChart5 legend position.
''' </summary>
Public Enum eLegendPosType
	eLegendPosRight = 2
End Enum


#End Region

''' <summary>
''' Each wizard step that needs to store settings in wizard settings should implement IWizStep. 
''' The save method can then be called by the wizard control for each wizard step.
''' </summary>
''' <remarks></remarks>
Friend Interface IWizStep

	Function OnNext() As Boolean
	Function OnBack() As Boolean
	Sub SaveWizStepSettings(ByVal wizardSettings As WizardSettingsItem)
	Sub LoadWizStepSettings(ByVal wizardSettings As WizardSettingsItem)

End Interface
