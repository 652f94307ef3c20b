''' -----------------------------------------------------------------------------
''' Project	 : Data
''' Class	 : BDataCurveDataType
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Enumerates the different data types that a curve can expose.
''' </summary>
''' <remarks></remarks>
''' <history>
''' 	12/27/2005	Created
''' </history>
''' -----------------------------------------------------------------------------
Public Enum BDataCurveDataType
    ''' <summary>
    ''' Values are explicit, so declaration order does not matter. Floats 1 and Doubles 2 match
    ''' HandleType.
    ''' </summary>
    Doubles = 2
    Floats = 1
    X100 = Floats
    BFloat = Floats
    singleType = Floats
    SingleNumber = Floats
    BDCCurveX = Floats
    doubleType = Doubles
    B_XY_DOUBLE = Doubles
    [Single] = Floats
    [Double] = Doubles
End Enum
