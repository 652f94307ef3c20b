''' <summary>The possible statuses of a print report section.</summary>
Public Enum PrintInclusionStatus
	''' <summary>
	''' The print inclusion status of the section has not yet been initialized
	''' </summary>
	Uninitialized
	''' <summary>
	''' The section will not be printed
	''' </summary>
	No
	''' <summary>
	''' The section will be printed
	''' </summary>
	Yes
	''' <summary>
	''' The checkbox in the GUI is invisible and always existing sections are not printed
	''' </summary>
	InvisibleAndNo
	''' <summary>
	''' The checkbox in the GUI is invisible and always existing sections are printed
	''' </summary>
	InvisibleAndYes
	''' <summary>
	''' The names the printer dialog and the evaluation items use: a visible section is
	''' unchecked (No) or checked (Yes); the others are always printed, with or without checkbox.
	''' </summary>
	Visible = No
	Printed = Yes
	Included = Yes
	AlwaysChecked = Yes
	DefaultChecked = Yes
	ResultsAlwaysIncludeInMethod = Yes
	InclusiveNoSelect = InvisibleAndYes
	ForcedIn = InvisibleAndYes
End Enum

''' <summary>The class holding the printing section status information.</summary>
Public Class PrintSection

	''' <summary>
	''' Protected, so derived sections can set state without going through the properties.
	''' </summary>
	Protected _sectionName As String
	Protected _sectionDisplayName As String
	''' <summary>
	''' Uninitialized is the first member, so it is the enum's zero value.
	''' </summary>
	Protected _inclusion As PrintInclusionStatus

	''' <summary>
	''' Sets the section name.
	''' </summary>
	Public Property SectionName As String
		Get
			Return _sectionName
		End Get
		Set(ByVal value As String)
			_sectionName = value
		End Set
	End Property
	''' <summary>
	''' Gets the display section name.
	''' </summary>
	Public Property SectionDisplayName As String
		Get
			Return _sectionDisplayName
		End Get
		Set(ByVal value As String)
			_sectionDisplayName = value
		End Set
	End Property
	''' <summary>
	''' Gets the print inclusion status of the section.
	''' </summary>
	''' <value>Indicates inclusion, exclusion or uninitialized status of the section.</value>
	Public Property Inclusion As PrintInclusionStatus
		Get
			Return _inclusion
		End Get
		Set(ByVal value As PrintInclusionStatus)
			' Any status can be set, including a return to Uninitialized.
			_inclusion = value
		End Set
	End Property

	''' <summary>
	''' initialize the the status of the printing section
	''' </summary>
	Public Sub New()
		' The placeholder names match the Uninitialized inclusion status, so an unconfigured
		' section can be recognised from either.
		Me._sectionName = "Uninitialized"
		Me._sectionDisplayName = "Uninitialized"
		_inclusion = PrintInclusionStatus.Uninitialized
	End Sub
End Class
