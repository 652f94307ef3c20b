''' <summary>
''' Screening item for affinity data that adds nothing beyond the base class's parameterless
''' construction.
''' </summary>
Public Class AffinityScreen
	Inherits ScreeningItemBase

	Public Sub New()
		MyBase.New()
	End Sub
End Class
