''' -----------------------------------------------------------------------------
''' Project	 : BIA.Data
''' Class	 : HandleType
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' HandleType
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	2/1/2006	Created
''' </history>
''' -----------------------------------------------------------------------------
Public Enum HandleType As Short
    ''' <summary>
    ''' Explicit values: 1 and 2 equal the Floats and Doubles values of BDataCurveDataType.
    ''' </summary>
    BDT_FLT = 1
    BDT_DBL = 2
    Floats = BDT_FLT
    Doubles = BDT_DBL
End Enum
