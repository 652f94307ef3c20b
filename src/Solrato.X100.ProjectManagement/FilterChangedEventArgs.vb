Imports Solrato.X100.SecurityManagement

''' <summary>
''' Handed to handlers when the selection filter changes. It carries the filter now in effect.
''' </summary>
Public Class FilterChangedEventArgs : Inherits EventArgs

#Region "Fields"
  Private _filter As Filter
#End Region


#Region "Properties"
  ''' <summary>
  ''' Return the new selection filter
  ''' </summary>
  ''' <value> Represent the filter</value>
  ''' <returns>selection filter </returns>
  ''' <remarks>new selection filter. </remarks>
  Public ReadOnly Property Filter() As Filter
    Get
      Return _filter
    End Get
  End Property

#End Region

#Region "Constructors"

  ''' <summary>
  ''' Contructs a new eventargs for a change of selection filter.
  ''' </summary>
  ''' <param name="filter">new selection filter. </param>
  ''' <remarks></remarks>
  Public Sub New(ByVal filter As Filter)
    ' The Filter reference is stored, not copied. Later Set... calls on the same instance are
    ' visible to handlers.
    _filter = filter
  End Sub
#End Region

End Class
