''' -----------------------------------------------------------------------------
''' Project	 : Data
''' Class	 : BDataCurveClass
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Enumerates the possible curve classes.
''' </summary>
''' <param name="None">This enumerator reserved for backward compatibility.</param>
''' <param name="Sensorgram">A sensorgram curve.</param>
''' <param name="Temperature">A temperature curve.</param>
''' <param name="TextFileCurve">An XY curve read from a text file.</param>
''' <param name="BIAlogueCurve">A curve read from a BIAlogue application.</param>
''' <param name="TemporaryCurve">A temporary curve.</param>
''' <param name="GenericCurve">A generic curve. Replacement for the <c>XY.</c></param>
''' <param name="RMinCurve">An R Min curve.</param>
''' <remarks>This enumeration is used by the <c>Class </c> property of all curves,
''' including the BDataCurve</remarks>
''' <history>
''' 	10/7/2005	Created
''' </history>
Public Enum BDataCurveClass
    ''' <summary>
    ''' Values are explicit and have gaps, so a new member needs an explicit value that no existing
    ''' member uses.
    ''' </summary>
    None = 0
    Sensorgram = 1
    Temperature = 2
    TextFileCurve = 7
    BIAlogueCurve = 8
    TemporaryCurve = 9
    GenericCurve = 18
    RMinCurve = 21
    ''' <summary>
    ''' Dip and ResponseDifference continue at 22 and 23 after RMinCurve.
    ''' </summary>
    Dip = 22
    ResponseDifference = 23
    Float = Sensorgram
    Normal = Sensorgram
    Raw = Sensorgram
    times = Sensorgram
    NoCalculationCurve = Sensorgram
    BDATACURVE_CLS_ARBITRARY = GenericCurve
End Enum
