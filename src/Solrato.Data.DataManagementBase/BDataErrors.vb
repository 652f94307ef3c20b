''' <summary>
''' BData error codes that callers compare with BDataException.BDataError.
''' </summary>
Public Enum BDataErrors
    BDataEmptyCurve = BDE_NOPTS
End Enum
