''' <summary>
''' Binding-behavior markers; None is zero, so an unset value means no marker.
''' </summary>
Friend Enum BindingBehaviorMarker
    None = 0
    Slope = 1
    SlowDiss = 2
    RLargerThanRMax = 3
End Enum
