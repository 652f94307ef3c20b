''' <summary>
''' Screening item type that adds nothing to ScreeningItemBase.
''' </summary>
Public Class KineticScreen : Inherits ScreeningItemBase
End Class
