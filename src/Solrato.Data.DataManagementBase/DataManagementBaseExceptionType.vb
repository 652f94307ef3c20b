' Enumerates failure kinds for curve math, chart curves, file open and save, stream versions and
' value checks, so callers can tell these errors apart.
Imports Solrato.Framework

''' -----------------------------------------------------------------------------
''' Project	 : Data
''' Class	 : DataManagementBaseException
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Defines the DataManagementBaseException types.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 10/12/2005	Created
''' </history>
''' -----------------------------------------------------------------------------
Public Enum DataManagementBaseExceptionType
    ''' <summary>
    ''' No values are assigned, so this member is 0 and each later one counts up by one; reordering
    ''' changes every following value.
    ''' </summary>
    CurveMathFailed
    ReportPointValueNotValid
    FailedToCreateBChartCurve
    FailedToCloneBChartCurve
    InvalidFileFormat
    InvalidStreamVersion
    FileSaveError
    FileOpenError
    FileOpenedAsReadOnly_CantSave
    FileOpenAbortedByUser
    NoMethodScaleAvailable
    NoTickSizeAvailable
    BChartError
    ChartError
    InvalidValue
    NeedInPolicy
End Enum
