Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.S200.SharedModules

Public Class ColumnDialog
  Inherits Form

  ''' <summary>
  ''' Set while the grid is filled from code. PopulateGrid clears and rebuilds the grid selection,
  ''' and without this flag SelectionChanged would run DeselectAll and wipe the Selected flags
  ''' that the rebuild reads from.
  ''' </summary>
  Private _ignoreGridEvents As Boolean = False

  ''' <summary>
  ''' Grid column 0 is the row-header column hidden in InitGridSettings. Column 1 stays hidden so
  ''' that clicks outside the checkbox column can be sent there. _COLUMN_COUNT equals the last
  ''' data column index, since ColCount excludes column 0.
  ''' </summary>
  Private Const _HIDDEN_COLUMN As Integer = 1
  Private Const _SHOW_COLUMN As Integer = 2
  Private Const _NAME_COLUMN As Integer = 3
  Private Const _UNIT_COLUMN As Integer = 4
  Private Const _COLUMN_COUNT As Integer = 4

  Public ReadOnly Property Columns() As ColumnDefinitionList
    Get
      Return _cols
    End Get
  End Property

  ' Non modifiable copies of all lists of columns.
  Private ReadOnly _isKineticSummary As Boolean
  Private ReadOnly _initialCols As ColumnDefinitionList
  Private ReadOnly _factoryCols As ColumnDefinitionList
  Private ReadOnly _templateCols As ColumnDefinitionList

  ' Follows the changes to the columns.
  Private _cols As ColumnDefinitionList

  Private ReadOnly _initialAreCurrent As Boolean

  Public Sub New(ByVal isKineticSummary As Boolean _
    , ByVal initialColumns As ColumnDefinitionList _
    , ByVal factoryColumns As ColumnDefinitionList _
    , ByVal templateColumns As ColumnDefinitionList _
    , ByVal preferredColumnVisible As Boolean _
    , ByVal initialAreCurrent As Boolean)

    If initialColumns Is Nothing Then
      Throw New ArgumentNullException("initialColumns")
    ElseIf factoryColumns Is Nothing Then
      Throw New ArgumentNullException("factoryColumns")
    ElseIf templateColumns Is Nothing Then
      Throw New ArgumentNullException("templateColumns")
    Else
      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Set default values.
      _isKineticSummary = isKineticSummary
      _initialCols = initialColumns
      _factoryCols = factoryColumns
      _templateCols = templateColumns

      ' Cloned columns are manipulated in the dialog.
      _cols = initialColumns.Clone
      ' Clone sets the default to the first column, so the caller's data-label column is copied
      ' over explicitly.
      _cols.DefaultColumnNameAndUnit = initialColumns.DefaultColumnNameAndUnit

      ' Default column footer panel.
      _footerPanel.Visible = preferredColumnVisible
      If Not preferredColumnVisible Then
        ' Shrinks the bottom panel by the hidden footer's height so no empty gap remains above
        ' the buttons.
        _bottomPanel.Height -= _footerPanel.Height
      End If

      'Initial columns are current
      _initialAreCurrent = initialAreCurrent
    End If
  End Sub


  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    MyBase.OnLoad(e)

    ' This context menu is just empty so it won't show any 
    ' unwanted cut/copy/paste commands when doing right click
    ' with the mouse.
    _grid.ContextMenu = New ContextMenu

    ' Make sure that the empty drop down menu is properly
    ' disposed just like a usual ContextMenu.
    If components Is Nothing Then
      ' InitializeComponent never assigns components, so the container is created here; Dispose
      ' then disposes the menu with it.
      components = New System.ComponentModel.Container
    End If

    components.Add(_grid.ContextMenu)

    ' Initialize the grid control.
    _grid.BeginUpdate()
    _ignoreGridEvents = True

    Try
      ' The ContextMenu must be assigned before this call, because InitGridSettings passes
      ' grid.ContextMenu to AddCopyPasteMenu.
      InitGridSettings(_grid)

      _grid.ColCount = _COLUMN_COUNT

      ' Hide the placeholder column.
      _grid.Cols.Hidden(_HIDDEN_COLUMN) = True

      ' Headings
      _grid(0, _SHOW_COLUMN).Text = "Show"
      _grid.ColStyles(_SHOW_COLUMN).CellType = GridCellTypeName.CheckBox
      _grid.ColStyles(_SHOW_COLUMN).HorizontalAlignment = GridHorizontalAlignment.Center

      _grid(0, _NAME_COLUMN).Text = "Name"
      _grid.ColStyles(_NAME_COLUMN).CellType = GridCellTypeName.Static

      _grid(0, _UNIT_COLUMN).Text = "Unit"
      _grid.ColStyles(_UNIT_COLUMN).CellType = GridCellTypeName.Static

      ' Populate the grid
      PopulateGrid()

      ' Populate the default column combobox.
      _preferredColumnComboBox.Items.AddRange(_cols.ToArray)
      ' First throws if no column's NameAndUnit equals DefaultColumnNameAndUnit. The default
      ' must name a column in the list; a non-empty list filled through Add always has one.
      _preferredColumnComboBox.SelectedItem = _cols.First(Function(p) p.NameAndUnit = _cols.DefaultColumnNameAndUnit)

      _grid.ColWidths.ResizeToFit(GridRangeInfo.Table, GridResizeToFitOptions.ResizeCoveredCells)

      ' Compensate the resize of each column, known bug in syncfusion control.
      For colIndex As Integer = 1 To _COLUMN_COUNT
        _grid.ColWidths(colIndex) += 10
      Next

      'Set the name column width
      If _grid.ColWidths(_NAME_COLUMN) < 100 Then
        _grid.ColWidths(_NAME_COLUMN) = 100
      End If

    Finally
      _grid.EndUpdate()
      _grid.Refresh()
      _ignoreGridEvents = False
    End Try

    ' Let the buttons be enabled or disabled depending on the selection.
    EnableButtons()
  End Sub

  Private Shared Sub InitGridSettings(ByVal grid As GridControl)
    '''''''''''''''''''''''''''''''''''''''''
    ' Grid Settings
    '''''''''''''''''''''''''''''''''''''''''

    ' Initialize grid wrapper and add the CopyPasteMenu to be shown
    ' at right click.
    Dim gridWrapper As New Grid.GridWrapper(grid, Nothing)
    gridWrapper.RemoveYellowishColorToneInHeaders()
    gridWrapper.AddCopyPasteMenu(grid.ContextMenu, True, False, False, False, True)
    gridWrapper.ColumnsResizePreventZeroSizeColumns = True

    ' Remove the default yellowish color that is used in the CE grid theme.
    grid.Model.Properties.BackgroundColor = Color.White

    ' Increase the default row height to allow for larger text in rows with 
    ' child grids.
    grid.DefaultRowHeight += 2

    ' Single line border.
    grid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle

    ' Letter column headers. (Number row headers.)
    grid.NumberedColHeaders = False

    ' Hide left most column (corner column).
    grid.Cols.Hidden(0) = True

    ' Disable command stack
    grid.CommandStack.Enabled = False

    ' Only left mouse button clicks on header columns are handled to avoid
    ' unwanted changes in selection when right button clicking to get the
    ' context menu.
    grid.SelectCellsMouseButtonsMask = MouseButtons.Left

    'enable thumb scrolling
    grid.VerticalThumbTrack = True
    grid.HorizontalThumbTrack = True

    ' Single cell selection on clicking -- direct single click on checkbox.
    grid.ActivateCurrentCellBehavior = GridCellActivateAction.None

    ' Disable the grid as a drag source.
    grid.ControllerOptions = grid.ControllerOptions And Not GridControllerOptions.OleDataSource

    ' disable the drag and drop function for columns and rows.
    grid.AllowDragSelectedCols = False
    grid.AllowDragSelectedRows = False
    grid.AllowDrop = False

    ' Disable 'tab key' to avoid inplace editor.
    grid.WantTabKey = False

    ' Allow extended selection of several rows.
    grid.ListBoxSelectionMode = SelectionMode.MultiExtended
  End Sub

  Private Sub UpdateView()
    _grid.BeginUpdate()
    _ignoreGridEvents = True

    Try
      ' Update the grid and the combobox
      PopulateGrid()

      ' Populate the default column combobox.
      _preferredColumnComboBox.Items.Clear()
      _preferredColumnComboBox.Items.AddRange(_cols.ToArray)
      _preferredColumnComboBox.SelectedItem = _cols.First(Function(p) p.NameAndUnit = _cols.DefaultColumnNameAndUnit)

    Finally
      _grid.EndUpdate()
      _grid.Refresh()
      _ignoreGridEvents = False
    End Try

    ' Let the buttons be enabled or disabled depending on the selection.
    EnableButtons()
  End Sub

  Private Sub PopulateGrid()
    _grid.Selections.Clear()

    ' Add the rows.
    _grid.RowCount = _cols.Count

    For rowNum As Integer = 1 To _cols.Count
      Dim column As ColumnDefinition = _cols(rowNum - 1)

      ' Vertical allignment.
      _grid.RowStyles(rowNum).VerticalAlignment = GridVerticalAlignment.Middle

      _grid(rowNum, _SHOW_COLUMN).CellValue = If(column.Visible, GridCheckBoxCellInfo.Default.CheckedValue, GridCheckBoxCellInfo.Default.UncheckedValue)
      _grid(rowNum, _NAME_COLUMN).CellValue = column.Name
      _grid(rowNum, _UNIT_COLUMN).CellValue = column.Unit

      ' Show selected columns.
      If column.Selected Then
        _grid.Selections.Add(GridRangeInfo.Row(rowNum))
      End If
    Next
  End Sub

  Private Sub EnableButtons()
    ' An empty list has no selection, so AndAlso keeps First and Last from running on it. Up is
    ' disabled when the top row is selected and Down when the bottom row is, since that block
    ' cannot move further. OK needs at least one visible column.
    Dim selectedExists As Boolean = _cols.Any(Function(c) c.Selected)

    _upButton.Enabled = selectedExists AndAlso Not _cols.First.Selected
    _downButton.Enabled = selectedExists AndAlso Not _cols.Last.Selected
    _showSelectedButton.Enabled = selectedExists
    _hideSelectedButton.Enabled = selectedExists
    _okButton.Enabled = _cols.Any(Function(c) c.Visible)
  End Sub

  Private Sub _grid_CurrentCellActivating(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellActivatingEventArgs) Handles _grid.CurrentCellActivating
    Try
      If _ignoreGridEvents Then

        Exit Sub
      End If

      ' Any cell outside the checkbox column becomes current in the hidden column, so the name
      ' and unit cells never get an editor while row selection still works.
      If e.ColIndex <> _SHOW_COLUMN Then
        e.ColIndex = _HIDDEN_COLUMN
      End If
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _grid_CurrentCellMoving(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs) Handles _grid.CurrentCellMoving
    Try
      If _ignoreGridEvents Then
        Exit Sub
      End If

      ' Same redirect when the current cell is moved.
      If e.ColIndex <> _SHOW_COLUMN Then
        e.ColIndex = _HIDDEN_COLUMN
      End If

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _grid.SelectionChanged
    Try
      If _ignoreGridEvents Then
        Exit Sub
      End If

      ' Deselect all to avoid unwanted check marks.
      _cols.DeselectAll()

      ' Check the selected rows.
      For Each selectionRange As GridRangeInfo In _grid.Selections.GetSelectedRows(True, False)
        ' Row 0 is the header; grid row r maps to _cols(r - 1).
        For rowIndex As Integer = selectionRange.Top To selectionRange.Bottom
          If rowIndex > 0 Then
            _cols(rowIndex - 1).Selected = True
          End If
        Next
      Next

      ' Let the buttons be enabled or disabled depending on the selection.
      EnableButtons()

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Only the model is toggled here and the grid is not repopulated. Grid row r maps to _cols(r -
  ''' 1).
  ''' </summary>
  Private Sub _grid_CheckBoxClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles _grid.CheckBoxClick
    Try
      If _ignoreGridEvents Then
        Exit Sub
      End If

      ' Reverse the visibility.
      _cols(e.RowIndex - 1).Visible = Not _cols(e.RowIndex - 1).Visible

      ' Let the buttons be enabled or disabled depending on the selection.
      EnableButtons()

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _grid_CurrentCellDeleting(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridClearingCellsEventArgs) Handles _grid.ClearingCells
    Try
      If _ignoreGridEvents Then
        Exit Sub
      End If

      ' Marking the clear as handled keeps the name, unit and checkbox cells from being emptied.
      e.Handled = True
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _upButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _upButton.Click
    Try
      _cols.MoveSelectedUp()
      UpdateView()
      ' UpdateView rebuilds the grid selection from the Selected flags, which stay with the
      ' moved columns. First cannot fail because Up is enabled only with a selection. Scrolling
      ' to the topmost selected row keeps the moved block in view.
      Dim selectedIndex = _cols.Select(Function(c, i) New With {.Column = c, .Index = i}) _
                               .First(Function(s) s.Column.Selected).Index + 1

      ' The Grid control has a one based index column 0 in included that doesn't 
      ' have anything to do with _columnDefs.
      _grid.ScrollCellInView(GridRangeInfo.Row(selectedIndex))

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _downButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _downButton.Click
    Try
      _cols.MoveSelectedDown()
      UpdateView()
      ' Mirror of Up: scrolls to the lowest selected row.
      Dim selectedIndex = _cols.Select(Function(c, i) New With {.Column = c, .Index = i}) _
                               .Last(Function(s) s.Column.Selected).Index + 1

      ' The Grid control has a one based index column 0 in included that doesn't 
      ' have anything to do with _columnDefs.
      _grid.ScrollCellInView(GridRangeInfo.Row(selectedIndex))

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _showSelectedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _showSelectedButton.Click
    Try
      _cols.ShowSelected()
      UpdateView()

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _hideSelectedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _hideSelectedButton.Click
    Try
      _cols.HideSelected()
      UpdateView()

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _showAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _showAllButton.Click
    Try
      _cols.ShowAll()
      UpdateView()

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _hideAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _hideAllButton.Click
    Try
      _cols.HideAll()
      UpdateView()

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _templateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _templateButton.Click
    Try
      ' Cloning keeps the stored template unchanged by later edits. The clone carries no
      ' selection, and its data-label column becomes its first column.
      _cols = _templateCols.Clone
      UpdateView()

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _factoryButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _factoryButton.Click
    Try
      ' Same as the template restore: the factory list stays unchanged, selection is cleared and
      ' the first column becomes the data-label column.
      _cols = _factoryCols.Clone
      UpdateView()

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
    Try
      KineticsSummaryHelp = _isKineticSummary
      ShowHelpTopic(Me, If(_isKineticSummary, EnumsAndHelp.HelpTopic.EditColumns, EnumsAndHelp.HelpTopic.ScreeningEditColumns))
      UpdateView()
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub


  Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
    Try
      ' With nothing changed and no template to save, OK acts as Cancel and Columns returns
      ' Nothing, so the caller keeps its columns. When the initial columns are not current, the
      ' list is returned even if unchanged.
      If _initialAreCurrent _
        AndAlso _cols.VisibilityAndOrderEqual(_initialCols) _
        AndAlso String.Equals(_cols.DefaultColumnNameAndUnit, _initialCols.DefaultColumnNameAndUnit) _
        AndAlso Not _templateCheckBox.Checked Then

        _cancelButton_Click(Me, EventArgs.Empty)
      Else
        ' Selection is cleared before the list is saved as template or handed back.
        _cols.DeselectAll()

        If _templateCheckBox.Checked Then
          _cols.SaveTemplateColumns()
        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
      End If

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
    Try
      ' Columns returns Nothing after Cancel and after an unchanged OK, so callers check for
      ' Nothing before using it.
      _cols = Nothing
      DialogResult = System.Windows.Forms.DialogResult.Cancel

    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
    End Try
  End Sub

  Private Sub _preferredColumnComboBox_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _preferredColumnComboBox.SelectedValueChanged
    Try
      ' Clearing and refilling the items in UpdateView can leave SelectedItem Nothing; the guard
      ' keeps that from erasing the default. The list shows Name only, but the default is stored
      ' as NameAndUnit.
      If _preferredColumnComboBox.SelectedItem IsNot Nothing Then
        _cols.DefaultColumnNameAndUnit = DirectCast(_preferredColumnComboBox.SelectedItem, ColumnDefinition).NameAndUnit
      End If
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

End Class
