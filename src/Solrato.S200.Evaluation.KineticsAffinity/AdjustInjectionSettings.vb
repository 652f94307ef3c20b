''' <summary>
''' Holds a sample subset, its original start and stop values, and adjustments to both.
''' </summary>
Friend Class AdjustInjectionSettings
    Public Property SubSet() As SampleSubSetItem
    Public Property OriginalStart() As Double
    Public Property OriginalStop() As Double
    Public Property StartAdjustment() As Double
    Public Property StopAdjustment() As Double
End Class
