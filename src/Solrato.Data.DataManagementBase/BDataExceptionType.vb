Imports Solrato.Framework

''' -----------------------------------------------------------------------------
''' Project	 : Data
''' Class	 : BDataExceptionType
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Error Numbers
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 12/29/2005	Created
''' </history>
''' -----------------------------------------------------------------------------
Public Enum BDataExceptionType

    ''' <summary>
    ''' Members have no explicit values, so BDataErrorCode is 0 and InvalidCurveType is 3.
    ''' </summary>
    BDataErrorCode
    NullBDataHandle
    NoPointsInCurve
    InvalidCurveType

End Enum
