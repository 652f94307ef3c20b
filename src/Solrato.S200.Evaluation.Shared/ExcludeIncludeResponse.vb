''' <summary>
''' Outcome of an exclude/include action: cancelled, accepted, or invalidated.
''' </summary>
Public Enum ExcludeIncludeResponse
	Cancel
	Ok
	Invalidated
End Enum
