' Codes for report configuration faults: duplicate display names, Nothing objects, missing layouts
' or sections.
Imports Solrato.Collections
Imports System
Imports System.Drawing.Imaging


Public Enum ReportConfigurationExceptionType
  DisplayNameIsNotUnique
  InvalidReportConfiguration_ObjectIsNothing
  ReportLayoutNotSpecified
  ReportSectionNotFound
End Enum
