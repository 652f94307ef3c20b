''' <summary>With this enum all possible exeption types with the
''' corresponding message are defined.
''' </summary>

Public Enum ReportManagementExceptionType
  ''' <summary>
  ''' Members take implicit values from zero in declaration order, so inserting one shifts later
  ''' values.
  ''' </summary>
  FailedToOpenStorageFile
  InvalidFileTypeOfStorageFile
  ErrorReadingStorageFile
  SaveError_DataManagerIsReadOnly
  FailedToSaveStorageFile

  InvalidPrinterName
  FailedToLoadLL
  OneOrMoreBRPFilesAreReadOnly_CannotAllowTheDesigner
  FailedToOpenPrinter
End Enum
