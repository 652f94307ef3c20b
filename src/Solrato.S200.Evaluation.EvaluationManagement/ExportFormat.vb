''' <summary>
''' This enumeration represents what export formats that are supported.
''' </summary>
''' <remarks></remarks>
Public Enum ExportFormat
	''' <summary>
	'''	Represents an Excel export format.
	''' </summary>
	''' <remarks></remarks>
	Excel

	''' <summary>
	'''	Represents an XML export format.
	''' </summary>
	''' <remarks></remarks>
	XML
End Enum
