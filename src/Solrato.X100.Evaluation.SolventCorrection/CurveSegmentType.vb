''' <summary>
''' Handles the segments of Double arrays for curves used during solvent correction.
''' </summary>
Friend Enum CurveSegmentType
    ''' <summary>
    ''' Each of the four curve variants has an X segment and a Y segment. Members are numbered 0
    ''' to 7 in declaration order.
    ''' </summary>
    referenceXValues
    referenceYValues
    referenceCorrectedXValues
    referenceCorrectedYValues
    referenceSubtractedXValues
    referenceSubtractedYValues
    referenceSubtractedCorrectedXValues
    referenceSubtractedCorrectedYValues
End Enum
