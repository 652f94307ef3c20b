''' <summary>
''' Event data carrying a page index; the Friend constructor sets it once inside this assembly, and
''' handlers can only read it.
''' </summary>
Public Class SelectedPageChangedEventArgs
  Inherits EventArgs

#Region " Private Fields "

  Private _currentPageIndex As Integer

#End Region

#Region " Constructors and destructor "

  Friend Sub New(ByVal currentPageIndex As Integer)
    _currentPageIndex = currentPageIndex
  End Sub

#End Region

#Region " Public properties "

  Public ReadOnly Property CurrentPageIndex() As Integer
    Get
      Return _currentPageIndex
    End Get
  End Property

#End Region

End Class
