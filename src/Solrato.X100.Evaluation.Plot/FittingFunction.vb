''' <summary>
''' Defines the fitting functions.
''' </summary>
Friend Enum FittingFunction
   ''' <summary>
   ''' Values follow declaration order, so Linear is 0 and Parameter is 1.
   ''' </summary>
   Linear
   Parameter
End Enum
