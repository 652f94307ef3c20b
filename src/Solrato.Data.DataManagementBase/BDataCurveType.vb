''' -----------------------------------------------------------------------------
''' Project	 : SOLRATO STUDIO
''' Class	 : BDataCurveType
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This is replica of the data access levels, and it is provided as a way of
''' avoiding the dependency on self-describing data objects.
''' </summary>
''' <remarks>Specifically, a curve is expected to always be of the same type.
''' So, for segmented curves, we don't expect to see a smooth curve. Also, smooth
''' curves are always of one type and shall not be expanded into Segmented.</remarks>
''' <history>   Approved  ? OR Pending for Review
''' 	10/7/2005	Created
''' </history>
''' -----------------------------------------------------------------------------
Public Enum BDataCurveType
    ''' <summary>
    ''' Explicit values start at 1, so a BDataCurveType left at its default of zero matches no named
    ''' member.
    ''' </summary>
    Segmented = 1
    XY = 2
    SegmentedCurve = Segmented
    Sensorgram = XY
    SpectrometerResponse = XY
    kineticsData = XY
    CURVE_ARBITRARY = XY
End Enum
