' Names the two failures an Excel export can report: one for a curve's arrays and one for its
' name.
Namespace ExportToExcel
    Public Enum ExportToExcelExceptionType
        FailedToGetCurveArrays
        FailedToGetCurveName
    End Enum 'ExportToExcelExceptionType
End Namespace
