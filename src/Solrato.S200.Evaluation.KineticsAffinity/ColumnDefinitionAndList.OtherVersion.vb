Public Class ColumnDefinitionList
  Inherits List(Of ColumnDefinition)

  Private _defaultColumnNameAndUnit As String
  Public Property DefaultColumnNameAndUnit() As String
    Get
      Return _defaultColumnNameAndUnit
    End Get
    Set(ByVal value As String)
      _defaultColumnNameAndUnit = value
    End Set
  End Property

  ''' <summary>
  ''' Overloads hides the base Add by signature. Only calls through a ColumnDefinitionList
  ''' reference get the null check and the default; through a List(Of ColumnDefinition) reference
  ''' the base Add runs.
  ''' </summary>
  Public Overloads Sub Add(ByVal item As ColumnDefinition)
    If item Is Nothing Then
      Throw New ArgumentNullException("item")
    End If

    ' The first column added becomes the data-label default, so a new or cleared list gets a
    ' default as soon as it holds a column. A default already set is kept.
    If String.IsNullOrEmpty(_defaultColumnNameAndUnit) Then
      _defaultColumnNameAndUnit = item.NameAndUnit
    End If

    MyBase.Add(item)
  End Sub


  Public Overloads Sub AddRange(ByVal collection As IEnumerable(Of ColumnDefinition))
    If collection Is Nothing Then
      Throw New ArgumentNullException("collection")
    Else
      For Each item As ColumnDefinition In collection
        Add(item)
      Next
    End If
  End Sub


  Public Sub DeselectAll()
    For Each column In Me
      column.Selected = False
    Next
  End Sub


  ' Follows the pattern of the GridControl
  ' Repeated selected sublists are concatenated top to bottom and
  ' then moved up. Order within the list regarding the selection
  ' is preserved.
  Public Sub MoveSelectedUp()
    Dim topNonSelectedIndex As Integer = 0

    ' The loop runs one past the last index so that bottom = Count acts as a closing
    ' non-selected row, and a selected run reaching the end of the list is handled too.
    For bottom As Integer = 0 To Count

      'Skip non selected lines
      If bottom >= Count OrElse Not Me(bottom).Selected Then

        'List of selected lines not yet empty
        If bottom > topNonSelectedIndex AndAlso topNonSelectedIndex > 0 Then
          'Current list
          For i As Integer = topNonSelectedIndex To bottom - 1
            MoveItemUp(i)
          Next i
        End If

        topNonSelectedIndex = bottom + 1
      End If
    Next bottom
  End Sub


    ' Follows the pattern of the GridControl
  ' Repeated selected sublists are concatenated bottom to top and
  ' then moved down. Order within the list regarding the selection
  ' is preserved.
  Public Sub MoveSelectedDown()
    Dim bottomNonSelectedIndex As Integer = Count - 1

    ' The loop runs down to -1 so that top = -1 closes a selected run that starts at the first
    ' row.
    For top As Integer = Count - 1 To -1 Step -1

      ' Skip non selected lines
      If top <= -1 OrElse Not Me(top).Selected Then

        'List of selected lines not yet empty
        If top < bottomNonSelectedIndex AndAlso bottomNonSelectedIndex < Count - 1 Then
          'Current list
          For i As Integer = bottomNonSelectedIndex To top + 1 Step -1
            MoveItemDown(i)
          Next i
        End If

        bottomNonSelectedIndex = top - 1
      End If
    Next top
  End Sub


  ''' <summary>
  ''' Index 0 has nothing above it and is left unchanged.
  ''' </summary>
  Public Sub MoveItemUp(ByVal index As Integer)
    ' Replace the item with the item immediately above it,
    ' then set the higher item to be the one to replace.  
    ' This is necessary for the bottom-to-top order.
    If index > 0 Then
      Dim columnToMoveUp As ColumnDefinition = Me(index)
      Dim columnToMoveDown As ColumnDefinition = Me(index - 1)
      Me(index) = columnToMoveDown
      Me(index - 1) = columnToMoveUp
    End If
  End Sub


  ''' <summary>
  ''' The last index has nothing below it and is left unchanged.
  ''' </summary>
  Public Sub MoveItemDown(ByVal index As Integer)
    ' Replace the item with the item immediately below it,
    ' then set the lower item to be the one to replace.
    ' This is necessary for the top-to-bottom order.
    If index < Count - 1 Then
      Dim columnToMoveDown As ColumnDefinition = Me(index)
      Dim columnToMoveUp As ColumnDefinition = Me(index + 1)
      Me(index) = columnToMoveUp
      Me(index + 1) = columnToMoveDown
    End If
  End Sub


  Public Sub ShowSelected()
    For Each column In Me
      If column.Selected Then
        column.Visible = True
      End If
    Next
  End Sub

  Public Sub HideSelected()
    For Each column In Me
      If column.Selected Then
        column.Visible = False
      End If
    Next
  End Sub

  Public Sub ShowAll()
    For Each column In Me
      column.Visible = True
    Next
  End Sub

  Public Sub HideAll()
    For Each column In Me
      column.Visible = False
    Next
  End Sub

  Public Sub SaveTemplateColumns()
    KineticsAffinity.SetTemplateColumns(Me)
  End Sub

  ''' <summary>
  ''' Shadows hides the base Clear. The default is reset only when called through a
  ''' ColumnDefinitionList reference, and the next Add then picks a new default.
  ''' </summary>
  Public Shadows Sub Clear()
    MyBase.Clear()
    _defaultColumnNameAndUnit = Nothing
  End Sub

  ''' <summary>
  ''' Unlike the IEnumerable overload, this one adds clones, so later edits do not reach the
  ''' source list. A ColumnDefinitionList argument binds here as the more specific overload.
  ''' </summary>
  Public Overloads Sub AddRange(ByVal collection As ColumnDefinitionList)
    If collection Is Nothing Then
      Throw New ArgumentNullException("collection")
    Else
      For Each column In collection
        Add(column.Clone)
      Next
    End If
  End Sub

  ''' <summary>
  ''' The copy gets no Selected flags and no Parent. Its default is the first column's
  ''' NameAndUnit, not this list's default, so callers that need the default copy it separately.
  ''' </summary>
  Public Overloads Function Clone() As ColumnDefinitionList
    Dim cols As New ColumnDefinitionList

    For Each column In Me
      cols.Add(column.Clone)
    Next

    Return cols
  End Function

  Public Function VisibilityAndOrderEqual(ByVal other As ColumnDefinitionList) As Boolean
    If other Is Nothing Then
      Throw New ArgumentNullException("other")

    ElseIf Count <> other.Count Then
      Return False

    Else
      ' Make sure that the columns and the order in this collection and in other are the same.
      Dim equal As Boolean = True

      For column As Integer = 0 To Count - 1
        If Not String.Equals(Me(column).NameAndUnit, other.Item(column).NameAndUnit) OrElse
          Me(column).Visible <> other.Item(column).Visible Then
          equal = False

          Exit For
        End If
      Next

      Return equal
    End If
  End Function

End Class


' Definition of a column in the results table.
Public Class ColumnDefinition
  Private _uniqueId As String

  Public Property UniqueID() As String
    Get
      Return _uniqueId
    End Get
    Set(ByVal value As String)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      Else
        If Not String.Equals(_uniqueId, value) Then
          _uniqueId = value
        End If
      End If
    End Set
  End Property

  Private _visible As Boolean
  Public Property Visible() As Boolean
    Get
      Return _visible
    End Get
    Set(ByVal value As Boolean)
      _visible = value
    End Set
  End Property

  Public Property Selected As Boolean

  Private _name As String
  Public Property Name() As String
    Get
      Return _name
    End Get
    Set(ByVal value As String)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      Else
        _name = value
      End If
    End Set
  End Property

  Private _unit As String
  Public Property Unit As String
    Get
      Return _unit
    End Get
    Set(ByVal value As String)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      Else
        _unit = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' This string identifies a column for the data-label default and for list comparisons. Name
  ''' "kd" and unit "1/s" give "kd (1/s)"; an empty unit gives the name alone.
  ''' </summary>
  Public ReadOnly Property NameAndUnit() As String
    Get
      If String.IsNullOrEmpty(_unit) Then
        Return _name

      Else
        Return String.Format(globalization.CultureInfo.InvariantCulture, "{0} ({1})", _name, _unit)
      End If
    End Get
  End Property

  ''' <summary>
  ''' Empty strings, not Nothing, so Name, Unit and NameAndUnit never return Nothing for a column
  ''' built this way.
  ''' </summary>
  Public Sub New()
    Me.New(String.Empty, String.Empty, String.Empty, False)
  End Sub

  Public Sub New(ByVal uniqueID As String, ByVal name As String, ByVal unit As String, ByVal visible As Boolean)
    If uniqueID Is Nothing Then
      Throw New ArgumentNullException("uniqueId")
    ElseIf name Is Nothing Then
      Throw New ArgumentNullException("name")
    ElseIf unit Is Nothing Then
      Throw New ArgumentNullException("unit")
    Else
      _uniqueId = uniqueID
      _name = name
      _unit = unit
      _visible = visible
    End If
  End Sub

  Public Shadows Function Clone() As ColumnDefinition
    Return New ColumnDefinition(Me.UniqueID, Me.Name, Me.Unit, Me.Visible)
  End Function


  ' Collection that this column belongs to.
  Friend Parent As ColumnDefinitionList

End Class
