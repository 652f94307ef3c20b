''' <summary>
''' The scale style on x-axis
''' </summary>
Friend Enum XAxisScaleEnum

   ''' <summary>
   ''' Scale labels to e.g. 4.6 (default)
   ''' </summary>
   DoubleLabel = 0

   ''' <summary>
   ''' Scale labels to integers e.g. >5, >6
   ''' </summary>
   IntegerLabel = 1

   ''' <summary>
   ''' No x-axis labels will be shown
   ''' </summary>
   Hidden = 2

   ''' <summary>
   ''' Default
   ''' </summary>
   IsNothing = 3
End Enum
