' Codes for why report preparation fails: bad names or printer, variable handling errors, and
' unknown file formats.
Imports combit.ListLabel14

Public Enum PrepareReportExceptionType
  InvalidApplicationName
  InvalidReportSectionName
  InvalidReportLayoutName
  InvalidPrinterSelection

  FailedToCreateReferenceDC
  VariableNameNotFound
  VariableValueCannotBeNothing
  InvalidVariableContentType
  VariableIsNotUsedInLayout

  UnknownFileFormat
End Enum
