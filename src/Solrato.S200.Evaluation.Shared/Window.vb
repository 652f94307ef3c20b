''' <summary>
''' Holds the sliding-window width for median filtering and keeps a precomputed median index in step
''' with it, so GetMedian can read the middle of a sorted window directly.
''' </summary>
Public Class Window

  Private _width As Integer
  Private _isEvan As Boolean
  Private _medianIndex As Integer

  Private Const _WIDTH_XML_NODE As String = "_widthXmlNode"
  Private Const _UPPER_LIMIT_XML_NODE As String = "_upperLimitXmlNode"
  Private Const _LOWER_LIMIT_XML_NODE As String = "_lowerLimitXmlNode"

  Private Const _MIN_WINDOW_WIDTH As Integer = 5
  Private Const _DEFAULT_WINDOW_WIDTH As Integer = 10

  Friend Shared ReadOnly Property MinWindowWidth() As Integer
    Get
      Return _MIN_WINDOW_WIDTH
    End Get
  End Property

  Public Property Width() As Integer
    Get
      Return _width
    End Get
    Set(ByVal value As Integer)
      ' The width is stored without range checks, and assigning it always recomputes parity and
      ' the median index.
      _width = value
      UpdateSettings()
    End Set
  End Property

  Friend ReadOnly Property MedianIndex() As Integer
    Get
      Return _medianIndex
    End Get
  End Property

  Public Sub New()
    _width = _DEFAULT_WINDOW_WIDTH
    UpdateSettings()
  End Sub

  Private Sub UpdateSettings()
    ' An even width of 10 gives index 4, and the median is the mean of entries 4 and 5. An odd
    ' width of 5 gives index 2, the single middle entry.
    If _width Mod 2 = 0 Then
      _isEvan = True
      _medianIndex = CInt(_width / 2 - 1)
    Else
      _isEvan = False
      _medianIndex = CInt((_width - 1) / 2)
    End If
  End Sub

  ''' <summary>
  ''' Expects the window to be sorted already. It must hold at least MedianIndex + 2 entries for an
  ''' even width, or MedianIndex + 1 for an odd width.
  ''' </summary>
  Friend Function GetMedian(ByVal sortedPointsWindow As List(Of PointItem)) As Double
    Dim median As Double

    ' sortedPointsWindow is sorted
    If _isEvan Then
      median = (sortedPointsWindow(_medianIndex).YValue + sortedPointsWindow(_medianIndex + 1).YValue) / 2
    Else
      median = sortedPointsWindow(_medianIndex).YValue
    End If

    Return median
  End Function

  Friend Sub Reset()
    _width = _DEFAULT_WINDOW_WIDTH
    UpdateSettings()
  End Sub

End Class
