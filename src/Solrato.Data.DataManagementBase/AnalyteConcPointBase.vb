''' <summary>
''' Base of an analyte concentration point. A derived class copies _concentration in its Clone.
''' </summary>
Public MustInherit Class AnalyteConcPointBase
    Protected _concentration As Double
End Class
