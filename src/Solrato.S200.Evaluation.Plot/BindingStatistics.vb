''' <summary>
''' Holds counts set by callers, stored as given with no checks. The only derived value, the
''' percentage, is recomputed on every read from the current IncludedAbove and IncludedTotal, so set
''' both before reading it.
''' </summary>
Class BindingStatistics

#Region " Fields "

    Private _IncludedAbove As Integer
    Private _IncludedTotal As Integer

    Private _IncludedAboveWithoutMarkers As Integer

#End Region

#Region " Properties "
    Public Property IncludedAbove() As Integer
        Get
            Return _IncludedAbove
        End Get
        Set(ByVal value As Integer)
            _IncludedAbove = value
        End Set
    End Property

#End Region

#Region " Properties "
    Public Property IncludedTotal() As Integer
        Get
            Return _IncludedTotal
        End Get
        Set(ByVal value As Integer)
            _IncludedTotal = value
        End Set
    End Property

    ''' <summary>
    ''' Zero or negative total gives 0 rather than dividing by zero. Halves round up, so 1 of 8
    ''' (12.5) gives 13 and 1 of 3 gives 33.
    ''' </summary>
    Public ReadOnly Property IncludedPercentAbove() As Integer
        Get
            ' In Visual Basic the / operator divides as Double, so the fraction survives until
            ' rounding; for example 2 of 3 gives 66.67, which rounds to 67.
            Return If(IncludedTotal <= 0, 0, CInt(System.Math.Round(100 * IncludedAbove / IncludedTotal, MidpointRounding.AwayFromZero)))
        End Get
    End Property
#End Region

#Region " Properties "
    ''' <summary>
    ''' Kept apart from IncludedAbove; the percentage never reads it.
    ''' </summary>
    Public Property IncludedAboveWithoutMarkers() As Integer
        Get
            Return _IncludedAboveWithoutMarkers
        End Get
        Set(ByVal value As Integer)
            _IncludedAboveWithoutMarkers = value
        End Set
    End Property
#End Region

End Class
