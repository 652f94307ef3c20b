''' <summary>
''' Identifies the x, y and reference y array segments, each in raw and corrected form.
''' </summary>
Friend Enum SegmentType
    xValues
    yValues
    referenceYValues
    correctedXValues
    correctedYValues
    correctedReferenceYValues
End Enum
