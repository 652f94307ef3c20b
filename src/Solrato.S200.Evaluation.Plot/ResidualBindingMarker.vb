''' <summary>
''' Residual binding markers; None is zero, so the default means no marker.
''' </summary>
Friend Enum ResidualBindingMarker
    None = 0
    Selective = 1
    General = 2
End Enum
