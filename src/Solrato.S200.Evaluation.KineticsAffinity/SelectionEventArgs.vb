''' <summary>
''' Holds information about a selection or similiar event
''' </summary>
Public Class SelectionEventArgs

  Inherits EventArgs

End Class

''' <summary>
''' Holds information about a selection or similiar event.
''' </summary>
Public Class SelectionEventArgs(Of T)
  Inherits SelectionEventArgs

  ''' <summary>
  ''' Handlers may replace Data, so the raiser can read a reply back after the event.
  ''' </summary>
  Public Property Data() As T
    Get
      Return _Data
    End Get
    Set(value As T)
      _Data = value
    End Set
  End Property
  Private _Data As T

  Public Sub New(ByVal data As T)
    Me.Data = data
  End Sub

End Class
