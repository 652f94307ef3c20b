Imports Solrato.ExceptionManagement
Imports System.Windows.Forms
Imports System.Collections.ObjectModel


''' <summary>
''' A panel control which allows for control item selection based on mimicing default Window's control selection behavior.
''' </summary>
''' <remarks>
''' It is assumed that the child controls of this panel are <see cref="FlowLayoutSelectionItem"/> controls.
''' </remarks>
Partial Public Class FlowLayoutSelectionPanel
  Inherits FlowLayoutPanel
  Implements IMessageFilter

  ''' <summary>
  ''' Occurs when the <see cref="CurrentIndex"/> property has changed.
  ''' </summary>
  Public Event CurrentIndexChanged As EventHandler

  ''' <summary>
  ''' Occurs when the <see cref="SelectedIndexes"/> property has changed.
  ''' </summary>
  Public Event SelectedIndexesChanged As EventHandler

  ''' <summary>
  ''' Occurs when the <see cref="HoverIndex"/> property has changed.
  ''' </summary>
  Public Event HoverIndexChanged As EventHandler

  Private _currentIndex As Integer = -1

  ''' <summary>
  ''' Gets or sets the index of the currently selected control.
  ''' </summary>
  ''' <remarks>
  ''' Setting the <see cref="CurrentIndex"/> property scrolls that control into view.
  ''' </remarks>
  Public Property CurrentIndex() As Integer
    Get
      Return _currentIndex
    End Get
    Set(ByVal value As Integer)
      ' -1 means no current item. Any other value must name an existing child.
      If value < -1 OrElse value >= Controls.Count Then
        Throw New ArgumentOutOfRangeException("value")
      End If

      If _currentIndex <> value Then
        _currentIndex = value
        If value >= 0 Then
          ScrollControlIntoView(Controls(value))
        End If
        OnCurrentIndexChanged(EventArgs.Empty)
      End If
    End Set
  End Property

  Private _selection As New BitArray(0)

  ''' <summary>
  ''' Gets or sets the indexes of the currently selected controls.
  ''' </summary>
  ''' <remarks>
  ''' The control hierarchy is used as a template for the index. Therefore there is no guarantee, that the set indexes will be returned again in the same order.
  ''' </remarks>
  Public Property SelectedIndexes() As ReadOnlyCollection(Of Integer)
    Get
      ' Indexes come back in ascending order. Bits 0,1,0,1 give 1 and 3.
      If _selection IsNot Nothing Then
        Return New ReadOnlyCollection(Of Integer)( _
          (From s In _selection.Cast(Of Boolean)().Select(Function(b, i) New With {b, i}) _
            Where s.b).Select(Function(s) s.i).ToList)
      Else
        Return New ReadOnlyCollection(Of Integer)( _
          New List(Of Integer))
      End If
    End Get
    Set(ByVal value As ReadOnlyCollection(Of Integer))
      '
      ' check parameters
      '
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If

      '
      ' Update selection
      '
      If value.Any(Function(index) index < 0) Then
        Selection = New BitArray(Controls.Count)
      Else
        Dim sorted = (From i In value Order By i).ToArray()
        If sorted.Length > 0 Then
          If (sorted.First() < 0) OrElse (sorted.Last() >= Controls.Count) Then
           Throw New ArgumentOutOfRangeException("value") 
          End If
        End If
        Dim bits As New BitArray(Controls.Count)
        ' Duplicate indexes just set the same bit again.
        For Each i In sorted
          bits(i) = True
        Next
        Selection = bits
      End If
    End Set
  End Property

  ''' <summary>
  ''' Setter of selection saves consistency checks and sends update message to listeners.
  ''' </summary>
  ''' <exception cref="InvalidOperationException">
  ''' The <paramref name="Value"/> has an unexpected length.
  ''' </exception>
  ''' <exception cref="ArgumentNullException">
  ''' <paramref name="value"/> is empty.
  ''' </exception>
  Private Property Selection() As BitArray
    Get
      Return _selection
    End Get
    Set(ByVal value As BitArray)
      '
      ' Check parameters
      '
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If

      ' The new array must have the length of the current one. Only differing bits replace the
      ' field and raise the event, so assigning an equal selection stays silent.
      If Not _selection.Count = value.Count Then
        Throw New InvalidOperationException("Invalid count.")
      End If

      For i As Integer = 0 To _selection.Count - 1
        If Not _selection(i) = value(i) Then
          ' 
          ' only overwrite member and fire event, when modification is done
          '
          _selection = value
          OnSelectedIndexesChanged(EventArgs.Empty)
          Exit For
        End If
      Next
    End Set
  End Property

  Private _hoverIndex As Integer = -1

  ''' <summary>
  ''' Gets the index of the currently hovered control.
  ''' </summary>
  Public Property HoverIndex() As Integer
    Get
      Return _hoverIndex
    End Get
    Private Set(ByVal value As Integer)
      If value < -1 OrElse value >= Controls.Count Then
        Throw New ArgumentOutOfRangeException("value")
      End If

      If _hoverIndex <> value Then
        _hoverIndex = value
        OnHoverIndexChanged(EventArgs.Empty)
      End If
    End Set
  End Property

  Private _shiftSelectionStartIndex As Integer = -1

  Private _beforeShiftSelection As BitArray

  ''' <summary>
  ''' Property to come up with empty selection. E.g. in multi selection mode.
  ''' </summary>
  Public Property AllowEmptySelection As Boolean = False

  Public Sub New()
    InitializeComponent()
    
    ' The filter sees every message of the application thread. Dispose removes it again.
    Application.AddMessageFilter(Me)
  End Sub

  Private _disposedValue As Boolean = False        ' To detect redundant calls

  ''' <summary>
  ''' Initializes the control.
  ''' </summary>
  ''' <remarks>
  ''' This method should be called when all child item are set.
  ''' </remarks>
  Public Sub Initialize()
    ' Every child must be a FlowLayoutSelectionItem, otherwise the loop variable conversion
    ' throws.
    For Each item As FlowLayoutSelectionItem In Controls
      item.ForwardEvents(True)
      AddHandler item.MouseClick, AddressOf MouseClickHandler
      AddHandler item.PreviewKeyDown, AddressOf PreviewKeyDownHandler
      AddHandler item.KeyDown, AddressOf KeyDownHandler
    Next item

    ' The fields are set directly, so no events are raised and nothing scrolls.
    _currentIndex = -1
    ' The selection is sized to the children present now, so Initialize has to run after all items
    ' are added.
    _selection = New BitArray(Controls.Count)
    _shiftSelectionStartIndex = -1
    _beforeShiftSelection = Nothing
  End Sub

  ''' <summary>
  ''' Removes all controls from the child collection.
  ''' </summary>
  Public Sub Clear()
    ' Removing from the end keeps the remaining indexes valid while the loop runs.
    For i As Integer = Controls.Count - 1 To 0 Step -1
      Remove(i)
    Next i
  End Sub

  ''' <summary>
  ''' Removes a control from the child collection.
  ''' </summary>
  Public Sub Remove(ByVal index As Integer)
    Dim item As FlowLayoutSelectionItem = CType(Controls(index), FlowLayoutSelectionItem)
    item.ForwardEvents(False)
    RemoveHandler item.MouseClick, AddressOf MouseClickHandler
    RemoveHandler item.PreviewKeyDown, AddressOf PreviewKeyDownHandler
    RemoveHandler item.KeyDown, AddressOf KeyDownHandler
    Controls.Remove(item)
    ' The removed item is disposed here, so callers must not reuse it.
    item.Dispose()
    ' This keeps CurrentIndex on the same item. With current 4, removing item 2 makes it 3.
    If CurrentIndex = index Then
      CurrentIndex = -1
    ElseIf CurrentIndex > index Then
      CurrentIndex -= 1
    End If
    ' The selection drops the bit of the removed item and keeps the bits of the remaining items,
    ' so its length matches the remaining children.
    Dim remaining As New BitArray(Controls.Count)
    For i As Integer = 0 To Controls.Count - 1
      Dim j As Integer = If(i < index, i, i + 1)
      remaining(i) = j < _selection.Count AndAlso _selection(j)
    Next i
    _selection = remaining
    _shiftSelectionStartIndex = -1
    _beforeShiftSelection = Nothing
  End Sub
  
  ''' <summary>
  ''' Sets the selection value of the specified control.
  ''' </summary>
  ''' <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is does not represent a valid control.</exception>
  Public Sub SetSelected(ByVal index As Integer, ByVal value As Boolean)
    If index >= Controls.Count Then
      Throw New ArgumentOutOfRangeException("index")
    End If

    ' This writes the bit directly, bypassing the length check of Selection.
    If _selection(index) <> value Then
      _selection(index) = value
      OnSelectedIndexesChanged(EventArgs.Empty)
    End If
  End Sub

  ''' <summary>
  ''' Raises the <see cref="CurrentIndexChanged"/> event.
  ''' </summary>
  ''' <param name="e">Arguments for the event.</param>
  Protected Overridable Sub OnCurrentIndexChanged(ByVal e As EventArgs)
    RaiseEvent CurrentIndexChanged(Me, e)
  End Sub

  ''' <summary>
  ''' Raises the <see cref="SelectedIndexesChanged"/> event.
  ''' </summary>
  ''' <param name="e">Arguments for the event.</param>
  Protected Overridable Sub OnSelectedIndexesChanged(ByVal e As EventArgs)
    RaiseEvent SelectedIndexesChanged(Me, e)
  End Sub

  ''' <summary>
  ''' Raises the <see cref="HoverIndexChanged"/> event.
  ''' </summary>
  ''' <param name="e">Arguments for the event.</param>
  Protected Overridable Sub OnHoverIndexChanged(ByVal e As EventArgs)
    RaiseEvent HoverIndexChanged(Me, e)
  End Sub

  ''' <summary>
  ''' Raises the <see cref="Control.MouseClick"/> event.
  ''' </summary>
  ''' <param name="e">Arguments for the event.</param>
  ''' <remarks>
  ''' Set the focus to the current control.
  ''' </remarks>
  Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseClick(e)

    ' Focus goes to the current item so that its key events reach KeyDownHandler.
    If CurrentIndex >= 0 Then
      Controls(CurrentIndex).Focus()
    End If
  End Sub

  ''' <summary>
  ''' Adjusts the selection.
  ''' </summary>
  ''' <param name="index">The index of control.</param>
  ''' <param name="shiftPressed">A value, which indicates whether the ShiftKey was pressed.</param>
  ''' <param name="controlPressed">A value, which indicates whether the ControlKey was pressed.</param>
  ''' <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> does not represent a valid control.</exception>
  Private Sub SelectionHandler(ByVal index As Integer, ByVal shiftPressed As Boolean, ByVal controlPressed As Boolean)

    ' A plain click drops the anchor and snapshot and selects only the clicked item.
    If Not shiftPressed AndAlso Not controlPressed Then
      _shiftSelectionStartIndex = -1
      _beforeShiftSelection = Nothing
      CurrentIndex = index
      Dim newSelection As New BitArray(Controls.Count)
      newSelection(index) = True
      Selection = newSelection
      Return
    End If

    If shiftPressed Then

      ' The anchor stays fixed over repeated Shift actions until a plain or Ctrl-only action
      ' resets it to -1.
      If _shiftSelectionStartIndex < 0 Then
        _shiftSelectionStartIndex = CurrentIndex
      End If
      CurrentIndex = index
      ' When there was no current item, this Shift action only sets the current item, and it
      ' becomes the anchor next time.
      If _shiftSelectionStartIndex >= 0 Then
        Dim i1 As Integer
        Dim i2 As Integer
        ' The range is inclusive in both directions. With the anchor at 5 and index 2, items 2 to
        ' 5 are set.
        If _shiftSelectionStartIndex < index Then
          i1 = _shiftSelectionStartIndex
          i2 = index
        ElseIf index <= _shiftSelectionStartIndex Then
          i1 = index
          i2 = _shiftSelectionStartIndex
        End If
        ' Overwrite current selection
        Dim newSelection As BitArray
        If controlPressed Then
          ' The snapshot is taken on the first Ctrl+Shift action only. Later Ctrl+Shift actions
          ' start again from it, so the previous range is replaced instead of piling up.
          If _beforeShiftSelection Is Nothing Then _beforeShiftSelection = CType(_selection.Clone(), BitArray)
          newSelection = CType(_beforeShiftSelection.Clone(), BitArray)
        Else
          _beforeShiftSelection = Nothing
          newSelection = New BitArray(Controls.Count)
        End If

        For i As Integer = i1 To i2
          ' Hidden items inside the range end up unselected rather than selected.
          newSelection(i) = Controls(i).Visible
        Next

        Selection = newSelection

      End If

    ElseIf controlPressed Then
      _shiftSelectionStartIndex = -1
      _beforeShiftSelection = Nothing
      If Not _selection(index) Then
        CurrentIndex = index
        Dim newSelection As BitArray = CType(_selection.Clone(), BitArray)
        newSelection(index) = True
        Selection = newSelection
      Else
        Dim newSelection As BitArray = CType(_selection.Clone(), BitArray)
        newSelection(index) = False

        ' Check if all items are deselected
        If Not AllowEmptySelection AndAlso _
           Not newSelection.Cast(Of Boolean).Any(Function(b) b) Then
          ' Without AllowEmptySelection, Ctrl-clicking the only selected item leaves the selection
          ' unchanged.
          Exit Sub
        End If

        If index = CurrentIndex Then
          ' If deselecting of an item and the item has the focus, we set the focus on an item
          ' in the displayed control hierarchie
          Dim selectionsWithDist = From s In newSelection.Cast(Of Boolean)().Select(Function(b, i) New With {b, i, .Dist = System.Math.Abs(i - index)}) _
            Where s.b

          If selectionsWithDist.Count > 0 Then
            ' OrderBy is stable, so on a tie the lower index wins. Deselecting 5 with 3 and 7
            ' selected makes 3 current.
            CurrentIndex = (From s In selectionsWithDist Order By s.Dist).First().i
          Else
            ' This is reached only when AllowEmptySelection is True and the last selected item was
            ' deselected.
            CurrentIndex = -1
          End If
        End If
        Selection = newSelection
      End If
    End If
  End Sub

  ''' <summary>
  ''' Checks if the specified key is part of the system navigation keys, which should not be handled by the client.
  ''' </summary>
  ''' <param name="key">The specified key.</param>
  ''' <return>Returns <c>True</c> if <paramref name="key"/> is a system navigation key, otherwise <c>False</c>.</return>
  Private Shared Function IsNavigationKey(ByVal key As Keys) As Boolean
    Return key = Keys.Left OrElse key = Keys.Up OrElse key = Keys.Right OrElse key = Keys.Down OrElse key = Keys.Tab
  End Function

  ''' <summary>
  ''' Filters out a message before it is dispatched.
  ''' </summary>
  ''' <param name="m">The message to be dispatched.</param>
  ''' <value><c>True</c> to prevent the message from being dispatched. <c>False</c> to allow the message to continue to the next filter or control.</value>
  Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage

    Select Case m.Msg
      Case &H200 ' WM_MOUSEMOVE
        ' Hover is tracked only while this form holds focus and the context menu is closed.
        If (TopLevelControl IsNot Nothing AndAlso TopLevelControl.ContainsFocus AndAlso (ContextMenuStrip Is Nothing OrElse Not ContextMenuStrip.Visible)) Then
          Dim ctrlUnderMouse As Control = GetChildAtPoint(PointToClient(MousePosition))

          ' GetChildAtPoint returns Nothing off the children, and IndexOf then gives -1.
          Dim index As Integer = Controls.IndexOf(ctrlUnderMouse)

          If index >= 0 Then
            HoverIndex = index
          Else
            HoverIndex = -1
          End If
        End If

      Case &H2A3 ' WM_MOUSELEAVE
        HoverIndex = -1
    End Select

    ' Messages are only observed, never consumed.
    Return False
  End Function

  Private Sub MouseClickHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Try
      ' The modifier state is read when the handler runs, since MouseEventArgs does not carry it.
      Dim modifierKeys As Keys = Control.ModifierKeys
      If e.Button <> MouseButtons.Left Then
        Return
      End If

      Dim index As Integer = Controls.IndexOf(CType(sender, Control))
      Dim shiftPressed As Boolean = (modifierKeys And Keys.Shift) = Keys.Shift
      Dim controlPressed As Boolean = (modifierKeys And Keys.Control) = Keys.Control

      SelectionHandler(index, shiftPressed, controlPressed)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Indicates whether pressed key information is preprocessed, before it is sent only to the control that has focus.
  ''' Keys like 'CursorUp', 'CursorDown', 'CursorRight' AND 'CursorLeft' will NOT be processed. They are forwarded
  ''' to <see cref="KeyDownHandler"/>
  ''' </summary>
  Private Sub PreviewKeyDownHandler(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
    Try
      ' Marking arrows and Tab as input keys makes them reach KeyDown instead of the form's focus
      ' navigation.
      e.IsInputKey = IsNavigationKey(e.KeyCode)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Handles a key-down from some child control.
  ''' </summary>
  ''' <param name="sender">The child control.</param>
  ''' <param name="e">Arguments of the key event.</param>
  Private Sub KeyDownHandler(ByVal sender As Object, ByVal e As KeyEventArgs)
    Try
      If Not IsNavigationKey(e.KeyCode) Then
        Return
      End If

      Dim index As Integer = CurrentIndex

      ' Without a current item, navigation keys do nothing.
      If index < 0 Then
        Return
      End If

      Dim shift As Boolean
      ' AndAlso binds tighter than OrElse, so Left and Up always move backwards, while Tab moves
      ' backwards only together with Shift.
      If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Tab AndAlso e.Shift Then
        Do
          index -= 1
          If index < 0 Then
            index = Controls.Count - 1
          End If

          ' Do not skip to the current control. Otherwise there will be an endless loop between controls where the current control
          ' is surrounded only by non visible controls.
        Loop Until Controls(index).Visible OrElse index = CurrentIndex
        ' Shift with an arrow key extends the range from the anchor, but Shift+Tab only moves to
        ' the previous item and selects it alone.
        shift = e.Shift AndAlso e.KeyCode <> Keys.Tab
      ElseIf e.KeyCode = Keys.Right OrElse e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Tab AndAlso Not e.Shift Then
        Do
          index += 1
          If index = Controls.Count Then
            index = 0
          End If

          ' Do not skip to the current control. Otherwise there will be an a endless loop between controls where the current control
          ' is surrounded only by non visible controls.
        Loop Until Controls(index).Visible OrElse index = CurrentIndex
        ' Here Tab always arrives without Shift, so only Shift with Right or Down extends the
        ' range.
        shift = e.Shift
      End If

      SelectionHandler(index, shift, False)
      ' Marked handled so the key is not processed any further.
      e.Handled = True
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
End Class
