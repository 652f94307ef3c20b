''' <summary>
''' Holds one numeric level of a filtering range, marked as either the lower or the upper side, and
''' announces each new level through the UpdateLevel event.
''' </summary>
Public Class RangeLimit

  Friend Enum RangeType
    Lower = 0
    Upper = 1
  End Enum

  Private _level As Double
  Private _id As Integer
  Private _rangeType As RangeType

  Friend Event UpdateLevel(ByVal level As Double)


  Public Property Level() As Double
    Get
      Return _level
    End Get
    Set(ByVal value As Double)
      ' Level can always be set
      _level = value
      ' The event fires on every assignment, even when the value does not change.
      RaiseEvent UpdateLevel(value)

    End Set
  End Property

  Friend ReadOnly Property Id() As Integer
    Get
      Return _id
    End Get
  End Property

  Friend Property TypeOfRange() As RangeType
    Get
      Return _rangeType
    End Get
    Set(ByVal value As RangeType)
      _rangeType = value
    End Set
  End Property

End Class
