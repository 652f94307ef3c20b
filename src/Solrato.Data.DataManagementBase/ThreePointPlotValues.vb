''' -----------------------------------------------------------------------------
''' Project	 : Data
''' Class	 : ThreePointPlotValues
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' A structure to store a total of 3 points to be used to plot a line chart.
''' </summary>
''' <remarks>The three points can be considered to be left most point which represents
''' the first value in the array of points in a curve, the middle point which 
''' represents the current, user selected data point value, and the right most value
''' which is the last value in the array of points in a curve.
''' </remarks>
''' <history>
''' 1/31/2006	Modified, completely rewritten to conform to MS data structure
'''             guidelines
''' </history>
''' -----------------------------------------------------------------------------
Public Structure ThreePointPlotValues
    ''' <summary>
    ''' Left most point on the x-axis.
    ''' </summary>
    ''' <remarks></remarks>
    Public xLeft As Double
    ''' <summary>
    ''' Left most point on the y-axis.
    ''' </summary>
    ''' <remarks></remarks>
    Public yLeft As Double
    ''' <summary>
    ''' The mid point on the x-axis.
    ''' </summary>
    ''' <remarks></remarks>
    Public x As Double
    ''' <summary>
    ''' The mid point on the y-axis.
    ''' </summary>
    ''' <remarks></remarks>
    Public y As Double
    ''' <summary>
    ''' Right most point on the x-axis.
    ''' </summary>
    ''' <remarks></remarks>
    Public xRight As Double
    ''' <summary>
    ''' Right most point on the y-axis.
    ''' </summary>
    ''' <remarks></remarks>
    Public yRight As Double
End Structure
