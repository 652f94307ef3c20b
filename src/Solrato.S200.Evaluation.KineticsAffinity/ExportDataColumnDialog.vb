' Hosts a dialog in which the user picks which export columns are shown and in what order, and
' where the choice applies. The working list is a clone of the initial columns and is the single
' source of truth: button handlers change it and then call UpdateView to rebuild the grid, while
' grid events write selection and visibility back into it. The _ignoreGridEvents flag is raised
' during each rebuild so that grid changes made in code are not fed back into the list. On OK the
' edited list stays readable through Columns, and Cancel sets it to Nothing.
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.S200.SharedModules
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.ExceptionManagement

Public Class ExportDataColumnDialog
  Inherits Form

  ''' <summary>
  ''' Grid column indexes. Column 0 is the row header and is hidden in InitGridSettings, so the
  ''' highest index, 4, is also the column count.
  ''' </summary>
  Private Const _HIDDEN_COLUMN As Integer = 1
  Private Const _SHOW_COLUMN As Integer = 2
  Private Const _NAME_COLUMN As Integer = 3
  Private Const _UNIT_COLUMN As Integer = 4
  Private Const _COLUMN_COUNT As Integer = 4

  ''' <summary>
  ''' Set during PopulateGrid so that the selections it adds do not reach _grid_SelectionChanged,
  ''' which would clear and reset the Selected flags of items the loop has not reached yet.
  ''' </summary>
  Private _ignoreGridEvents As Boolean = False
  Private ReadOnly _isKineticSummary As Boolean

  Private ReadOnly _initialCols As ExportDataColumnDefinitionList 'the original columns

  Private ReadOnly _factoryCols As ExportDataColumnDefinitionList
  Private ReadOnly _templateCols As ExportDataColumnDefinitionList
  Private _currentEditedColums As ExportDataColumnDefinitionList
  ''' <summary>
  ''' When False, OK always returns DialogResult.OK, even if the list was not changed.
  ''' </summary>
  Private ReadOnly _initialAreCurrent As Boolean

  Public ReadOnly Property Columns() As ExportDataColumnDefinitionList
    Get
      Return _currentEditedColums
    End Get
  End Property

  ''' <summary>
  ''' Starts as ApplyTo.Selected, which the constructor sets.
  ''' </summary>
  Public ReadOnly Property ApplyTo() As ApplyTo
    Get
      Return _applyToControl.ApplyTo
    End Get
  End Property

  Public Sub New(ByVal initialColumns As ExportDataColumnDefinitionList, _
                  ByVal factoryColumns As ExportDataColumnDefinitionList, _
                  ByVal templateColumns As ExportDataColumnDefinitionList, _
                  ByVal initialAreCurrent As Boolean, _
                  ByVal modelName As String)
    If initialColumns Is Nothing Then
      Throw New ArgumentNullException("initialColumns")
    End If
    If factoryColumns Is Nothing Then
      Throw New ArgumentNullException("factoryColumns")
    End If
    If templateColumns Is Nothing Then
      Throw New ArgumentNullException("templateColumns")
    End If
    InitializeComponent()
    _isKineticSummary = KinAffSettings.IsKineticSummary
    _initialCols = initialColumns
    _factoryCols = factoryColumns
    _templateCols = templateColumns
    ' The dialog edits a clone, so the caller's list stays unchanged if the user cancels.
    _currentEditedColums = initialColumns.Clone
    _initialAreCurrent = initialAreCurrent
    _applyToControl.CustomLabelText = "Only series with existing fits to the model '" & modelName & "' will be affected."
    _applyToControl.ApplyTo = ApplyTo.Selected
  End Sub

  Protected Overloads Overrides Sub OnLoad(ByVal e As EventArgs)
    MyBase.OnLoad(e)

    ' The new context menu is added to the form's component container, which owns it from then on.
    ' AddCopyPasteMenu in InitGridSettings fills this menu, so it must exist before that call.
    _grid.ContextMenu = New ContextMenu()
    If components Is Nothing Then
      components = New System.ComponentModel.Container()
    End If
    components.Add(_grid.ContextMenu)

    _grid.BeginUpdate()
    _ignoreGridEvents = True
    Try
      InitGridSettings(_grid)

      _grid.ColCount = _COLUMN_COUNT
      _grid.Cols.Hidden(_HIDDEN_COLUMN) = True
      _grid(0, _SHOW_COLUMN).Text = "Show"
      _grid.ColStyles(_SHOW_COLUMN).CellType = GridCellTypeName.CheckBox
      _grid.ColStyles(_SHOW_COLUMN).HorizontalAlignment = GridHorizontalAlignment.Center

      _grid(0, _NAME_COLUMN).Text = "Name"
      _grid.ColStyles(_NAME_COLUMN).CellType = GridCellTypeName.Static

      _grid(0, _UNIT_COLUMN).Text = "Unit"
      _grid.ColStyles(_UNIT_COLUMN).CellType = GridCellTypeName.Static

      PopulateGrid()
      ' Each column gets 10 extra pixels after fitting to its content, and Name is kept at least
      ' 100 pixels wide.
      _grid.ColWidths.ResizeToFit(GridRangeInfo.Table, CType(4, GridResizeToFitOptions))

      For i As Integer = 1 To _COLUMN_COUNT
        _grid.ColWidths.Item(i) = _grid.ColWidths.Item(i) + 10
      Next
      If _grid.ColWidths(_NAME_COLUMN) < 100 Then
        _grid.ColWidths(_NAME_COLUMN) = 100
      End If
    Finally
      _grid.EndUpdate()
      _grid.Refresh()
      _ignoreGridEvents = False
    End Try
    EnableButtons()
  End Sub

  Private Shared Sub InitGridSettings(ByVal grid As GridControl)
    Dim wrapper As New GridWrapper(grid, Nothing)
    wrapper.RemoveYellowishColorToneInHeaders()
    wrapper.AddCopyPasteMenu(grid.ContextMenu, True, False, False, False, True)
    wrapper.ColumnsResizePreventZeroSizeColumns = True
    grid.Model.Properties.BackgroundColor = Color.White
    ' Rows are two pixels taller than the grid default.
    grid.DefaultRowHeight = grid.DefaultRowHeight + 2
    grid.BorderStyle = BorderStyle.FixedSingle
    grid.NumberedColHeaders = False
    grid.Cols.Hidden(0) = True
    ' The grid keeps no undo history, because every change is made to the list and the grid is
    ' rebuilt from it.
    grid.CommandStack.Enabled = False
    grid.SelectCellsMouseButtonsMask = MouseButtons.Left
    grid.VerticalThumbTrack = True
    grid.HorizontalThumbTrack = True
    grid.ActivateCurrentCellBehavior = CType(0, GridCellActivateAction)
    'Disable row/col dragging
    grid.ControllerOptions = grid.ControllerOptions And Not CType(4, GridControllerOptions)
    grid.AllowDragSelectedCols = False
    grid.AllowDragSelectedRows = False
    grid.AllowDrop = False
    grid.WantTabKey = False
    grid.ListBoxSelectionMode = SelectionMode.MultiExtended
  End Sub

  Private Sub UpdateView()
    _grid.BeginUpdate()
    _ignoreGridEvents = True
    Try
      PopulateGrid()
    Finally
      _grid.EndUpdate()
      _grid.Refresh()
      _ignoreGridEvents = False
    End Try
    EnableButtons()
  End Sub

  ''' <summary>
  ''' Maps list item k to grid row k + 1, since row 0 is the header. The Show checkbox, Name and
  ''' Unit come from the item, and each item whose Selected flag is set becomes a selected whole
  ''' row.
  ''' </summary>
  Private Sub PopulateGrid()
    _grid.Selections.Clear()
    _grid.RowCount = _currentEditedColums.Count
    For i As Integer = 1 To _currentEditedColums.Count
      Dim colDef As ExportDataColumnDefinition = _currentEditedColums(i - 1)
      _grid.RowStyles(i).VerticalAlignment = GridVerticalAlignment.Middle

      _grid(i, _SHOW_COLUMN).CellValue = If(colDef.Visible, GridCheckBoxCellInfo.Default.CheckedValue, GridCheckBoxCellInfo.Default.UncheckedValue)

      _grid(i, _NAME_COLUMN).CellValue = colDef.Name
      _grid(i, _UNIT_COLUMN).CellValue = colDef.Unit
      If colDef.Selected Then
        _grid.Selections.Add(GridRangeInfo.Row(i))
      End If
    Next i
  End Sub

  ''' <summary>
  ''' Up is disabled when the first item is selected and Down when the last one is. For example,
  ''' with five items and item 0 selected, only Down is enabled. OK needs at least one visible
  ''' column.
  ''' </summary>
  Private Sub EnableButtons()
    Dim somethingSelected As Boolean = _currentEditedColums.Any(Function(c) c.Selected)
    _upButton.Enabled = somethingSelected AndAlso Not _currentEditedColums.First().Selected
    _downButton.Enabled = somethingSelected AndAlso Not _currentEditedColums.Last().Selected
    _showSelectedButton.Enabled = somethingSelected
    _hideSelectedButton.Enabled = somethingSelected

    _okButton.Enabled = _currentEditedColums.Any(Function(c) c.Visible)
  End Sub

  Private Sub _grid_CurrentCellActivating(ByVal sender As Object, ByVal e As GridCurrentCellActivatingEventArgs) Handles _grid.CurrentCellActivating
    Try
      If _ignoreGridEvents Then
        Return
      End If
      ' Redirecting to _SHOW_COLUMN - 1 puts the current cell on the hidden column 1. A click on
      ' Name or Unit therefore never activates that cell, and only the checkboxes can be edited.
      If e.ColIndex <> _SHOW_COLUMN Then
        e.ColIndex = _SHOW_COLUMN - 1 'marking column as hidden column is not enough...it will force col index to 0
      End If
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _grid_CurrentCellMoving(ByVal sender As Object, ByVal e As GridCurrentCellMovingEventArgs) Handles _grid.CurrentCellMoving
    Try
      If _ignoreGridEvents Then
        Return
      End If
      If e.ColIndex <> _SHOW_COLUMN Then
        e.ColIndex = _SHOW_COLUMN - 1 'marking column as hidden column is not enough...it will force col index to 0
      End If
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As GridSelectionChangedEventArgs) Handles _grid.SelectionChanged
    Try
      If _ignoreGridEvents Then
        Return
      End If
      ' Rebuilds every Selected flag from the grid. Row i maps to item i - 1 and header row 0 is
      ' skipped, so selecting grid rows 2 to 3 marks items 1 and 2.
      _currentEditedColums.DeselectAll()
      For Each row As GridRangeInfo In _grid.Selections.GetSelectedRows(True, False)
        For i As Integer = row.Top To row.Bottom
          If i > 0 Then
            _currentEditedColums(i - 1).Selected = True
          End If
        Next
      Next
      EnableButtons()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _grid_CheckBoxClick(ByVal sender As Object, ByVal e As GridCellClickEventArgs) Handles _grid.CheckBoxClick
    Try
      If _ignoreGridEvents Then
        Return
      End If
      ' Only the list is toggled. The checkbox cell already shows the new state, so the grid is
      ' not rebuilt.
      _currentEditedColums(e.RowIndex - 1).Visible = Not _currentEditedColums(e.RowIndex - 1).Visible
      EnableButtons()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _grid_CurrentCellDeleting(ByVal sender As Object, ByVal e As GridClearingCellsEventArgs) Handles _grid.ClearingCells
    Try
      If _ignoreGridEvents Then
        Return
      End If
      ' Marking the clear as handled stops Delete or similar keys from emptying cells, so the grid
      ' keeps matching the list.
      e.Handled = True
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _upButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _upButton.Click
    Try
      _currentEditedColums.MoveSelectedUp()
      UpdateView()
      ' Pairs each item with its zero-based index, takes the first selected one and adds 1 to get
      ' its grid row. If items 3 and 4 move up to 2 and 3, grid row 3 is scrolled into view. The
      ' button is enabled only while an item is selected, so a match exists.
      Dim rowToShow As Integer = _currentEditedColums.Select(Function(c, i) New With {.Column = c, .Index = i}).First(Function(s) s.Column.Selected).Index + 1
      _grid.ScrollCellInView(GridRangeInfo.Row(rowToShow))
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _downButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _downButton.Click
    Try
      _currentEditedColums.MoveSelectedDown()
      UpdateView()
      ' Same as Up but uses the last selected item, so the bottom of a moved block stays in view.
      Dim rowToShow As Integer = _currentEditedColums.Select(Function(c, i) New With {.Column = c, .Index = i}).Last(Function(s) s.Column.Selected).Index + 1
      _grid.ScrollCellInView(GridRangeInfo.Row(rowToShow))
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _showSelectedButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles _showSelectedButton.Click
    Try
      _currentEditedColums.ShowSelected()
      UpdateView()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _hideSelectedButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles _hideSelectedButton.Click
    Try
      _currentEditedColums.HideSelected()
      UpdateView()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _showAllButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles _showAllButton.Click
    Try
      _currentEditedColums.ShowAll()
      UpdateView()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _hideAllButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles _hideAllButton.Click
    Try
      _currentEditedColums.HideAll()
      UpdateView()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _templateButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles _templateButton.Click
    Try
      ' Assigns a clone rather than _templateCols itself, so later edits act on the clone and not
      ' on the stored template list. The same holds for the factory list.
      _currentEditedColums = _templateCols.Clone
      UpdateView()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _factoryButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles _factoryButton.Click
    Try
      _currentEditedColums = _factoryCols.Clone
      UpdateView()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _helpButton.Click
    Try
      KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ExportColumns)
      ' The list is not changed here, but the grid is rebuilt from it after the help topic is
      ' shown.
      UpdateView()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
    Try
      'make sure to only return OK if non empty list or table has been changed
      If Not _initialAreCurrent OrElse Not _currentEditedColums.VisibilityAndOrderEqual(_initialCols) _
          OrElse _templateCheckBox.Checked Then

        ' OK is returned in this branch when the list did not start as current, when its
        ' visibility or order differs from the initial list, or when the template box is checked.
        ' Selection flags are cleared before the list is handed back or saved.
        _currentEditedColums.DeselectAll()

        'save as template
        If _templateCheckBox.Checked Then
          _currentEditedColums.SaveTemplateColumns()
        End If
        DialogResult = DialogResult.OK
      ElseIf _currentEditedColums.GetVisibleColumns().Count > 0 Then
        DialogResult = DialogResult.OK
      Else 'cancel
        ' Reached only when the list is unchanged, the template box is unchecked and no column is
        ' visible. The dialog then closes as if Cancel were pressed.
        _cancelButton_Click(Me, EventArgs.Empty)
      End If
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
    Try
      ' Clearing the working list makes Columns return Nothing after Cancel, so callers must read
      ' it only when the result is OK.
      _currentEditedColums = Nothing
      DialogResult = DialogResult.Cancel
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

End Class
