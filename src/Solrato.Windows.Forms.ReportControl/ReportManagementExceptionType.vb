''' <summary>With this enum all possible exeption types with the
''' corresponding message are defined.
''' </summary>

Public Enum ReportManagementExceptionType
  ''' <summary>
  ''' Members take implicit values from zero in declaration order, so inserting one shifts later
  ''' values.
  ''' </summary>
  LoadError_CouldNotOpenStorage
  InvalidFileTypeOfStorageFile
  LoadError_MissingSubStorage
  SaveError_DataManagerIsReadOnly
  SaveError_CouldNotWriteStorage

  InvalidPrinterName
  FailedToLoadLL
  OneOrMoreBRPFilesAreReadOnly_CannotAllowTheDesigner
  FailedToOpenPrinter
End Enum
