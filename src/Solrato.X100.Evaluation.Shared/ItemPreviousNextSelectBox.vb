' Shows a grid of rows in a borderless popup form next to a given control, lets the user pick one
' or more rows, and reports each picked row by the value in its key column (or by "first-second"
' when a second key column is set). Callers build the columns with AddColumn, fill rows with
' AddItem or AddItems, then call DoModeless, which places the form, blocks while pumping messages
' until the form is hidden or closed, and hands back GetSelection. The form comes from the form
' provider, and the grid is created first and handed to that provider. GetSelection and
' StoreSelections produce keys in the format that SetSelection(ArrayList) matches. That lets
' header-click sorting and callers restore a selection after rows move. The SetSelection overloads
' that take a select type step the selection through the rows, wrapping past either end.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.SharedModules.Grid
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports System.Collections.Generic

#Region "ItemPreviousNextSelectBox"


Public Class ItemPreviousNextSelectBox
    Implements IDisposable

#Region "Class fields"

    Private _minWidth As Integer
    Private _gridWrapper As GridWrapper
    Private _model As GridModel
    Private _uniqueColumn As Integer
    ''' <summary>
    ''' Zero means no second key column. Column 0 is hidden by InitializeGrid, so it is never a real
    ''' key column.
    ''' </summary>
    Private _secondUniqueColumn As Integer
    ''' <summary>
    ''' Keyed by header text. AddColumn fills it and ClearColumns empties it. A repeated header
    ''' makes Dictionary.Add throw.
    ''' </summary>
    Private _numericalColumns As Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Captured once in the constructor. ResizeColumnsAndForm resets the form to this size before
    ''' measuring, so each resize starts from the same height and scrollbar state.
    ''' </summary>
    Private ReadOnly _initialFormSize As System.Drawing.Size
    Private _formProvider As ItemPreviousNextFormProvider
    Private _Enabled As Boolean = True
    Private components As System.ComponentModel.IContainer
    Private WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl

    ''' <summary>
    ''' Applied to the popup form only when DoModeless runs, so a change made while the popup is
    ''' open has no effect until the next call.
    ''' </summary>
    Public Property Enabled As Boolean
        Get
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value
        End Set
    End Property

#End Region

#Region "Disposing"

    Public Sub Dispose() Implements IDisposable.Dispose
        _grid?.Dispose()
        ' Fields are set to Nothing after disposal, so a second Dispose call does nothing.
        _grid = Nothing

        _formProvider?.Dispose()
        _formProvider = Nothing
    End Sub

#End Region

#Region "Component initialization"

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 0)
        Me._grid.Name = "_grid"
        Me._grid.Size = New System.Drawing.Size(296, 432)
        Me._grid.SmartSizeBox = False
        Me._grid.TabIndex = 1
        Me._grid.Text = "GridControl1"
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region

#Region "Public methods"

    Public Sub New(ByVal uniqueColumn As Integer, Optional ByVal additionalUniqueColumn As Integer = 0)
        InitializeComponent()

        ' Must come before FindForm below, because FindForm gets the form through this provider.
        _formProvider = New ItemPreviousNextFormProvider(_grid)

        Dim form As ItemPreviousNextForm = FindForm()
        ' Read before InitializeGrid or any resize, so it holds the form's size before this class
        ' changes it.
        _initialFormSize = form.Size
        _numericalColumns = New Dictionary(Of String, Boolean)
        _uniqueColumn = uniqueColumn
        _secondUniqueColumn = additionalUniqueColumn
        InitializeGrid()
    End Sub

    ''' <summary>
    ''' Blocks the caller without a modal dialog: the form is shown modelessly and the loop below
    ''' pumps messages until the form is no longer visible. The selection is returned through
    ''' selectedItems, and the result is always True.
    ''' </summary>
    Public Function DoModeless(ByVal controlToDock As Control, _
                        ByRef selectedItems As ArrayList, _
                        ByVal minWidth As Integer _
                        ) As Boolean

        Dim form As ItemPreviousNextForm = FindForm()

        form.Text = ""
        form.ControlBox = False
        form.MinimizeBox = False
        form.MaximizeBox = False
        form.Icon = Nothing
        form.ShowInTaskbar = False
        form.Enabled = Enabled

        _minWidth = minWidth

        ResizeColumnsAndForm()

        ' Runs after the resize, because the placement decision uses the form's final height and
        ' width.
        SetFormPosition(controlToDock)

        'get the parent form of controlToDock
        Dim parentForm As Form = controlToDock.FindForm

        'if parent form is MDI child get MDI parent here
        If parentForm.IsMdiChild Then
            ' The owner is set to the MDI parent so the popup belongs to the top-level window
            ' rather than to an MDI child.
            parentForm = parentForm.MdiParent
        End If

        form.Owner = parentForm
        form.AutoScaleMode = AutoScaleMode.None

        ' The grid is disabled only while Show runs, and Finally restores its earlier state even
        ' if Show throws.
        Dim prevEnabledState As Boolean = _grid.Enabled
        _grid.Enabled = False
        Try
            form.Show()
        Finally
            _grid.Enabled = prevEnabledState
        End Try
        ' Mono does not activate a form on Show, and the box closes on deactivation.
        form.Activate()

        ' Closing the form (a body click in single-select mode or a double-click) or hiding it
        ' ends this loop. The 10 ms sleep keeps the loop from spinning a CPU core.
        Do While form.Visible
            Threading.Thread.Sleep(10)
            Application.DoEvents()
        Loop

        ' Detaching the owner lets the same form be reused by a later DoModeless call with a
        ' different parent.
        parentForm.RemoveOwnedForm(form)
        form.Owner = Nothing

        selectedItems = GetSelection
        Return True

    End Function

    ''' <summary>
    ''' Matches header text in row 0 without regard to case, and hides only the first matching
    ''' column. An unknown header changes nothing.
    ''' </summary>
    Public Sub HideColumn(ByVal colHeader As String)

        For i As Integer = 0 To _grid.ColCount
            If String.Equals(_grid.Item(0, i).Text, colHeader, StringComparison.InvariantCultureIgnoreCase) Then
                _gridWrapper.HiddenColumn(i, True)
                _gridWrapper.ColumnsResizeEnableAutoResizeOnDoubleClick = True
                Exit For
            End If
        Next i

    End Sub

    Public Sub ClearColumns()
        _grid.ColCount = 0
        _numericalColumns.Clear()
    End Sub

    ''' <summary>
    ''' The new column is appended, so after AddColToGridModel its index equals ColCount. For
    ''' example, a third AddColumn writes styles and a header to column 3.
    ''' </summary>
    Public Sub AddColumn(ByVal columnHeader As String, ByVal numericalColum As Boolean)

        BeginUpdate()

        _gridWrapper.AddColToGridModel()
        ' A header already in the dictionary makes Add throw ArgumentException.
        _numericalColumns.Add(columnHeader, numericalColum)

        If numericalColum Then
            _grid.ColStyles(_grid.ColCount).HorizontalAlignment = GridHorizontalAlignment.Right
            ' Numeric columns are typed as Double. SetSelection(ArrayList) relies on this when it
            ' formats such cells with the invariant culture.
            _model.ColStyles(_grid.ColCount).CellValueType = GetType(Double)
        Else
            _grid.ColStyles(_grid.ColCount).HorizontalAlignment = GridHorizontalAlignment.Left
        End If
        _grid.Item(0, _grid.ColCount).Text = columnHeader

        EndUpdate()

    End Sub

    ''' <summary>
    ''' Each element of rows must be an ArrayList. The first element sets the column count, so an
    ''' empty rows list throws on Item(0). Value i of a row goes to column i+1, because column 0 is
    ''' the hidden header column and row 0 holds the headers.
    ''' </summary>
    Public Sub AddItems(ByVal rows As ArrayList)

        Dim value As Object
        Dim CurrentRow As Integer = 0

        BeginUpdate()

        _grid.RowCount = rows.Count
        ' Overwrites any column count set through AddColumn. A row shorter than the first row
        ' makes row.Item throw.
        _grid.ColCount = CType(rows.Item(0), ArrayList).Count

        For Each row As ArrayList In rows
            CurrentRow = CurrentRow + 1

            For Index As Integer = 0 To _grid.ColCount - 1
                'retrieve value from array according to the header column
                value = row.Item(Index)
                _grid.Item(CurrentRow, Index + 1).CellValue = value
            Next Index
        Next

        EndUpdate()

    End Sub

    ''' <summary>
    ''' Appends one row and fills it by matching each column header to a dictionary key. A missing
    ''' key throws KeyNotFoundException, which is caught, so that cell stays empty. A value of
    ''' Nothing is skipped in the same way.
    ''' </summary>
    Public Sub AddItem(ByVal items As Dictionary(Of String, Object))

        BeginUpdate()

        _gridWrapper.AddRowToGridModel()

        For i As Integer = 1 To _grid.ColCount
            Dim columnHeader As String = _grid.Item(0, i).Text
            Dim value As Object
            Try
                value = items.Item(columnHeader)
            Catch ex As Exception
                'no value found for column
                value = Nothing
            End Try
            If Not value Is Nothing Then
                _grid.Item(_grid.RowCount, i).CellValue = value
            End If
        Next i

        EndUpdate()

    End Sub

    ''' <summary>
    ''' Setting this rebinds the WithEvents handlers below to the new grid. The wrapper and model
    ''' captured in InitializeGrid are not replaced.
    ''' </summary>
    Public Property SpinSelectorList() As GridControl
        Get
            Return _grid
        End Get
        Set(ByVal Value As GridControl)
            _grid = Value
        End Set
    End Property

    Public Sub ClearItems()
        _grid.RowCount = 0
    End Sub

    ''' <summary>
    ''' Returns one key per selected row, top to bottom within each selected range. The key is the
    ''' raw cell value in the unique column or, when a second key column is set, the string
    ''' "first-second". For example, cells "C1" and "S4" give the key "C1-S4".
    ''' </summary>
    Public Function GetSelection() As ArrayList
        Dim selectedRows As GridRangeInfoList

        Dim selectedItems As ArrayList = New ArrayList()
        selectedItems = New ArrayList()
        selectedRows = _grid.Selections.GetSelectedRows(True, False)

        For Each gri As GridRangeInfo In selectedRows
            For i As Integer = gri.Top To gri.Bottom
                If _secondUniqueColumn <> 0 Then
                    selectedItems.Add(CType(_grid.Item(i, _uniqueColumn).CellValue, String) & "-" & CType(_grid.Item(i, _secondUniqueColumn).CellValue, String))
                Else
                    selectedItems.Add(_grid.Item(i, _uniqueColumn).CellValue)
                End If
            Next i
        Next gri

        Return selectedItems

    End Function

    ''' <summary>
    ''' With 5 rows and row 5 selected, SelectNext gives 6, which wraps to 1. With row 1 selected,
    ''' SelectPrevious gives 0, which wraps to 5. With nothing selected, row 1 is chosen. A select
    ''' type matched by no Case leaves 0, which wraps to the last row.
    ''' </summary>
    Public Sub SetSelection(ByVal spinSelection As ItemPreviousNextSelectType)

        'to find the item in the current row
        Dim nextSelectedItem As Integer

        If spinSelection = ItemPreviousNextSelectType.All Then
            _grid.Selections.Clear()
            _grid.Selections.SelectRange(GridRangeInfo.Rows(1, _grid.RowCount), True)
            Return
        End If
        If _grid.Selections.Count > 0 Then
            Select Case spinSelection
                Case ItemPreviousNextSelectType.SelectNext
                    ' Only the top of the first selected range is used, so a multi-row selection
                    ' collapses to a single row next to it.
                    nextSelectedItem = _grid.Selections.GetSelectedRows(True, False).Item(0).Top
                    nextSelectedItem = nextSelectedItem + 1

                Case ItemPreviousNextSelectType.SelectPrevious
                    nextSelectedItem = _grid.Selections.GetSelectedRows(True, False).Item(0).Top
                    nextSelectedItem = nextSelectedItem - 1

                Case ItemPreviousNextSelectType.SelectFirst
                    nextSelectedItem = 1

            End Select
        Else
            nextSelectedItem = 1
        End If

        Try
            If nextSelectedItem > _grid.RowCount Then
                nextSelectedItem = 1
            ElseIf nextSelectedItem = 0 Then
                nextSelectedItem = _grid.RowCount
            End If

            Dim gr As New GridRangeInfo
            gr = GridRangeInfo.Rows(nextSelectedItem, nextSelectedItem)

            _grid.Selections.Clear()
            _grid.Selections.SelectRange(gr, True)
        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the overload above, SelectNext steps from the bottom of the last selected range. For
    ''' example, with rows 3 to 5 selected it moves to row 6. SelectPrevious steps from the top of
    ''' the first range. The new selection is returned through selectedItems.
    ''' </summary>
    Public Sub SetSelection(ByVal spinSelection As ItemPreviousNextSelectType, ByRef selectedItems As ArrayList)
        Dim intTopRowSelection As Integer

        Try
            ' SelectFirst gives row 1. Any other value leaves 0, which the wrap below turns
            ' into the last row.
            Select Case spinSelection
                Case ItemPreviousNextSelectType.SelectFirst
                    intTopRowSelection = 1
                Case ItemPreviousNextSelectType.SelectNext
                    intTopRowSelection = _grid.Selections.GetSelectedRows(True, False).Item(_grid.Selections.GetSelectedRows(True, False).Count - 1).Bottom
                    intTopRowSelection = intTopRowSelection + 1
                Case ItemPreviousNextSelectType.SelectPrevious
                    intTopRowSelection = _grid.Selections.GetSelectedRows(True, False).Item(0).Top
                    intTopRowSelection = intTopRowSelection - 1
            End Select
        Catch
            ' If reading the current selection throws, stepping starts again at row 1.
            intTopRowSelection = 1
        End Try

        Try
            If intTopRowSelection > _grid.RowCount Then
                intTopRowSelection = 1
            ElseIf intTopRowSelection = 0 Then
                intTopRowSelection = _grid.RowCount
            End If

            _grid.Selections.Clear()
            _grid.Selections.SelectRange(GridRangeInfo.Rows(intTopRowSelection, intTopRowSelection), True)

            selectedItems = GetSelection()

        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' The getter checks only the flag that the True branch of the setter adds. Single-select mode
    ''' also makes a body click close the popup (see _grid_MouseUp).
    ''' </summary>
    Public Property AllowMultiSelect() As Boolean
        Get
            Return ((CInt(_grid.AllowSelection) And 16) > 0)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _grid.AllowSelection = _grid.AllowSelection Or CType(16, GridSelectionFlags) Or CType(64, GridSelectionFlags)
                _grid.ListBoxSelectionMode = SelectionMode.MultiExtended
            Else
                _grid.AllowSelection = _grid.AllowSelection And (Not CType(16, GridSelectionFlags)) And (Not CType(32, GridSelectionFlags)) And (Not CType(64, GridSelectionFlags))
                _grid.ListBoxSelectionMode = SelectionMode.One
            End If
        End Set
    End Property

    ''' <summary>
    ''' The grid is made writable only while sorting. ReadOnly is restored on success.
    ''' ResizeColumnsAndForm runs because sorting can change the fitted column widths. The direction
    ''' argument is always Ascending, and useSameSortDirection is passed through to the wrapper.
    ''' </summary>
    Public Sub SortCol(ByVal sortColumn As Integer, Optional ByVal useSameSortDirection As Boolean = False)
        Try
            _grid.Focus()
            _grid.ReadOnly = False
            _grid.BeginUpdate()

            _gridWrapper.MultiColumnSort(useSameSortDirection, sortColumn, System.ComponentModel.ListSortDirection.Ascending)

            ResizeColumnsAndForm()

            _grid.EndUpdate()
            _grid.ReadOnly = True
            _grid.Refresh()

        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Wraps one key in a list, so it follows the matching rules of SetSelection(ArrayList).
    ''' </summary>
    Public Sub SetSelection(ByVal uniqueColValue As Object)
        Dim selectedItems As ArrayList = New ArrayList

        selectedItems.Add(uniqueColValue)
        SetSelection(selectedItems)

    End Sub

    ''' <summary>
    ''' Selects every row whose key matches an item in selectedItems, with at most the first
    ''' matching row per item. The keys use the formats that GetSelection produces. Matching rows
    ''' are merged into contiguous ranges before they are selected.
    ''' </summary>
    Public Sub SetSelection(ByVal selectedItems As ArrayList)

        Dim nextSelectedItem As Object
        Dim selectedIndexes As ArrayList = New ArrayList
        Dim firstIndex As Integer
        Dim intValue As Integer
        Dim uniqueColForCompare As String = "", secondUniqueColForCompare As String = ""
        ' Index 0 is never filled, because grid data rows start at 1.
        Dim itemsFromGridUnique(_grid.RowCount) As String
        Dim itemsFromGridSecondUnique(_grid.RowCount) As String
        Dim valueFromGrid As Object
        Dim doubleValue As Double

        'find all item(s) in the POPUP LIST
        For selectedItem As Integer = 1 To _grid.RowCount

            'clean previous search
            itemsFromGridUnique(selectedItem) = ""
            itemsFromGridSecondUnique(selectedItem) = ""

            valueFromGrid = _grid.Item(selectedItem, _uniqueColumn).CellValue
            If TypeOf valueFromGrid Is Double Then
                doubleValue = CType(valueFromGrid, Double)
                ' Double cells are turned into text with the invariant culture, so a string key
                ' such as "1.5" matches whatever the current culture's decimal separator is.
                itemsFromGridUnique(selectedItem) = doubleValue.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
            Else
                ' An empty key cell holding Nothing would throw here.
                itemsFromGridUnique(selectedItem) = valueFromGrid.ToString
            End If

            'only if SPIN is keeping two unique columns like ChipName & SpotName
            If _secondUniqueColumn <> 0 Then
                valueFromGrid = _grid.Item(selectedItem, _secondUniqueColumn).CellValue
                If TypeOf valueFromGrid Is Double Then
                    doubleValue = CType(valueFromGrid, Double)
                    itemsFromGridSecondUnique(selectedItem) = doubleValue.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                Else
                    itemsFromGridSecondUnique(selectedItem) = valueFromGrid.ToString
                End If
            End If
        Next selectedItem

        Try
            _grid.BeginUpdate()

            ' Change events are held back while the selection is rebuilt, and resumed below after
            ' all ranges are set.
            _grid.Model.SuspendChangeEvents()
            _grid.Selections.Clear()

            For Each uniqueColItem As Object In selectedItems

                For selectedItem As Integer = 1 To _grid.RowCount

                    uniqueColForCompare = itemsFromGridUnique(selectedItem)

                    'in case of 2 unique columns like SPOT & CHIP
                    If _secondUniqueColumn <> 0 Then
                        secondUniqueColForCompare = itemsFromGridSecondUnique(selectedItem)

                        ' In two-key mode, the item is compared with the same "first-second"
                        ' string that GetSelection builds.
                        If uniqueColItem.Equals(CType(_grid.Item(selectedItem, _uniqueColumn).CellValue, String) & "-" & CType(_grid.Item(selectedItem, _secondUniqueColumn).CellValue, String)) Then
                            'keep array of index values
                            selectedIndexes.Add(selectedItem)
                            Exit For
                        End If
                    ElseIf TypeOf uniqueColItem Is String Then

                        ' String keys are compared with the text form prepared in the first pass.
                        If uniqueColItem.Equals(uniqueColForCompare) Then
                            'keep array of index values
                            selectedIndexes.Add(selectedItem)
                            Exit For
                        End If
                    Else
                        ' Keys that are not strings are compared with the raw cell value through
                        ' Equals, so the key type must match the cell's type. For example, an
                        ' Integer 5 does not equal a Double 5.0.
                        If uniqueColItem.Equals(_grid.Item(selectedItem, _uniqueColumn).CellValue) Then
                            'keep array of index values
                            selectedIndexes.Add(selectedItem)
                            Exit For
                        End If
                    End If
                Next selectedItem
            Next uniqueColItem
        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.AbortRetryIgnore)
        End Try

        If selectedIndexes.Count <> 0 Then

            'sort the collection - to help find 
            'if consecutive rows need to be selected
            selectedIndexes.Sort()
            'get index to first item to be selected
            firstIndex = CType(selectedIndexes.Item(0), Integer)

            ' For example, sorted indexes 2, 3, 4, 7, 9 select the ranges 2-4 and 7-7 inside the
            ' loop. After the loop intValue equals Count, which is 5, so the last statement
            ' selects 9-9.
            If selectedIndexes.Count < 2 Then
                'only one item index in selectedIndexes(0)
                _grid.Selections.SelectRange(GridRangeInfo.Row(firstIndex), True)
            Else

                'more than one item index in selectedIndexes(0)
                'check for consecutive rows to be selected
                For intValue = 1 To selectedIndexes.Count - 1
                    If CType(selectedIndexes.Item(intValue), Integer) > CType(selectedIndexes.Item(intValue - 1), Integer) + 1 Then
                        _grid.Selections.SelectRange(GridRangeInfo.Rows(firstIndex, CType(selectedIndexes.Item(intValue - 1), Integer)), True)
                        firstIndex = CType(selectedIndexes.Item(intValue), Integer)
                    End If
                Next

                _grid.Selections.SelectRange(GridRangeInfo.Rows(firstIndex, CType(selectedIndexes.Item(intValue - 1), Integer)), True)
            End If
        End If

        _grid.Model.ResumeChangeEvents()

        _grid.EndUpdate()
        _grid.Refresh()

    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' The wrapper is created here and the model is cached, and both are used by the column, row
    ''' and sort methods. The grid starts with no rows or columns and with column 0 hidden.
    ''' </summary>
    Private Sub InitializeGrid()

        _grid.BeginUpdate()

        _gridWrapper = New GridWrapper(_grid, Nothing)
        _gridWrapper.SetMultiColumnSortEnabled(True)
        _model = _grid.Model

        ' Registers the header cell model that the wrapper's multi-column sort uses to draw
        ' sortable headers.
        _grid.CellModels.Add("ColumnHeaderCell", New GridSortColumnHeaderCellModel(_grid.Model))
        _grid.BorderStyle = BorderStyle.FixedSingle
        _grid.NumberedRowHeaders = False

        _grid.DefaultColWidth = 50
        _grid.TableStyle.HorizontalAlignment = GridHorizontalAlignment.Center
        ' Column 0 stays hidden. The current-cell handlers at the end keep the current cell in
        ' this column.
        _grid.HideCols(0) = True
        _grid.ColCount = 0
        _grid.RowCount = 0
        _grid.Model.Properties.BackgroundColor = System.Drawing.Color.White
        _grid.ListBoxSelectionMode = SelectionMode.MultiExtended
        _grid.HScrollBehavior = CType(0, GridScrollbarMode)
        _grid.VerticalThumbTrack = True
        _grid.HorizontalThumbTrack = True
        _grid.ActivateCurrentCellBehavior = GridCellActivateAction.None

        _grid.AllowSelection = CType(1, GridSelectionFlags)
        _grid.AllowSelection = CType(253, GridSelectionFlags)
        _grid.ControllerOptions = _grid.ControllerOptions And Not CType(4, GridControllerOptions)
        _gridWrapper.ColumnsResizePreventZeroSizeColumns = True
        _gridWrapper.PreventRowHeightResize = True
        _grid.EndUpdate()

    End Sub

    ''' <summary>
    ''' Places the form below the control when it fits. Otherwise it uses the side with more room
    ''' and shrinks the form's height to fit. For example, with the working area ending at 1040, a
    ''' control spanning 870 to 900 and a form 300 high, there are 140 pixels below and 870 above,
    ''' so the form goes above at top 570.
    ''' </summary>
    Private Sub SetFormPosition(ByVal controlToDock As Control)
        Dim screenRect As Rectangle, showUnder As Boolean = True

        'calculate coordinates of controlToDock
        screenRect = controlToDock.RectangleToScreen(New Rectangle(0, 0, controlToDock.Width, controlToDock.Height))
        Dim currentScreen As Screen = Screen.FromRectangle(screenRect)

        Dim form As ItemPreviousNextForm = FindForm()

        If form.Height > (currentScreen.WorkingArea.Bottom - screenRect.Bottom) Then
            showUnder = (currentScreen.WorkingArea.Bottom - screenRect.Bottom) > (screenRect.Top - currentScreen.WorkingArea.Top)
        End If

        form.StartPosition = FormStartPosition.Manual

        If showUnder Then
            form.Height = System.Math.Min(form.Height, (currentScreen.WorkingArea.Bottom - screenRect.Bottom))
            form.Top = screenRect.Bottom
        Else
            form.Height = System.Math.Min(form.Height, (screenRect.Top - currentScreen.WorkingArea.Top))
            form.Top = screenRect.Top - form.Height
        End If

        ' If a left-aligned form would pass the screen's right edge, its right edge is aligned
        ' with the control's right edge instead.
        If (currentScreen.WorkingArea.Right - screenRect.Left - form.Width) < 0 Then
            form.Left = screenRect.Right - form.Width
        Else
            form.Left = screenRect.Left
        End If
    End Sub

    ''' <summary>
    ''' Must be paired with EndUpdate. The grid is writable only between the two calls, and the
    ''' command stack is turned off so programmatic changes are not recorded on it.
    ''' </summary>
    Private Sub BeginUpdate()
        _grid.ReadOnly = False
        _grid.CommandStack.Enabled = False
        _grid.BeginUpdate()
    End Sub

    Private Sub EndUpdate()
        _grid.EndUpdate()
        _grid.Refresh()
        _grid.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Builds the same keys as GetSelection. _grid_MouseUp uses these keys to reselect the same
    ''' items after a sort moves rows.
    ''' </summary>
    Private Function StoreSelections() As ArrayList
        'store all item(s) currently selected within grid
        Dim selectedRows As GridRangeInfoList

        Dim selectedItems As New ArrayList

        selectedRows = _grid.Selections.GetSelectedRows(True, False)

        For Each gri As GridRangeInfo In selectedRows
            For i As Integer = gri.Top To gri.Bottom
                'if there is a secondUniqueColumn configured split Unique key by a minus sign 
                If _secondUniqueColumn <> 0 Then
                    selectedItems.Add(CType(_grid.Item(i, _uniqueColumn).CellValue, String) & "-" & CType(_grid.Item(i, _secondUniqueColumn).CellValue, String))
                Else
                    selectedItems.Add(_grid.Item(i, _uniqueColumn).CellValue)
                End If

            Next i
        Next gri

        Return selectedItems
    End Function

    ''' <summary>
    ''' Sizes the form to fit the columns and rows. For example, columns totalling 180 with a
    ''' vertical scrollbar 17 wide give a width of 180 + 22 = 202. A single column with a minimum
    ''' width of 250 makes the form 250 wide and widens column 1 to 228.
    ''' </summary>
    Private Sub ResizeColumnsAndForm()
        Dim formWidth As Integer
        Dim formHeight As Integer

        Dim form As ItemPreviousNextForm = FindForm()
        ' Resetting to the initial size first means the VScroll check below sees the same starting
        ' height on every call.
        form.Size = _initialFormSize

        _grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(1, 1, _grid.RowCount, _grid.ColCount), CType(5, GridResizeToFitOptions))

        If _grid.VScroll Then
            formWidth = SystemInformation.VerticalScrollBarWidth + 5
        Else
            formWidth = 0
        End If

        form.Width = _grid.ColWidths.GetTotal(0, _grid.ColCount) + formWidth

        If form.Width < _minWidth And _grid.ColCount = 1 Then
            form.Width = _minWidth
            _grid.ColWidths.SetSize(1, form.Width - formWidth)
        End If

        formHeight = _grid.RowHeights.GetTotal(0, _grid.RowCount)
        ' Keeps the non-grid part of the form and replaces the grid height with the total row
        ' height plus 2.
        form.Height = form.Height - _grid.Height + formHeight + 2
    End Sub

    ''' <summary>
    ''' Every caller gets the form through the provider, which reuses an existing form or creates a
    ''' new one.
    ''' </summary>
    Private Function FindForm() As ItemPreviousNextForm

        Return _formProvider.GetExistingOrCreateNewForm()

    End Function


    ''' <summary>
    ''' A header click sorts by that column and restores the earlier selection by key. A body click
    ''' in single-select mode closes the form, which ends the DoModeless loop.
    ''' </summary>
    Private Sub _grid_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _grid.MouseUp
        Try
            'check if column HEADER was pressed 
            Dim ptMouse As New Point(e.X, e.Y)
            Dim row As Integer, col As Integer
            ' Clicks outside any cell are ignored.
            If Not _grid.PointToRowCol(ptMouse, row, col) Then Exit Sub
            If row = 0 Then
                'keep selection of item(s) before sorting 
                Dim selectedItems As ArrayList = StoreSelections()
                'sort the column
                SortCol(col)

                'select items BEFORE sort within grid
                SetSelection(selectedItems)
            Else
                'else row body was pressed -> check for multiselection
                If Not Me.AllowMultiSelect Then
                    FindForm.Close()
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try

    End Sub

    Private Sub _grid_CellDoubleClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles _grid.CellDoubleClick
        Try
            ' Double-clicking a header does nothing. Double-clicking any other row closes the
            ' popup, even in multi-select mode.
            If e.RowIndex = 0 Then
                Exit Sub
            Else
                FindForm.Close()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try

    End Sub

    ''' <summary>
    ''' A selection that starts on the header row is cut so it starts at row 1. For example,
    ''' dragging from the header down to row 4 selects rows 1 to 4, so GetSelection never sees the
    ''' header row.
    ''' </summary>
    Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _grid.SelectionChanged
        Try
            Dim newRowActiveRange As New GridRangeInfo
            If e.Range.Top = 0 And e.Range.Bottom <> 0 Then
                newRowActiveRange = GridRangeInfo.Rows(1, e.Range.Bottom)
                _grid.Selections.ChangeSelection(e.Range, newRowActiveRange)
                _grid.Refresh()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try

    End Sub

    Private Sub _grid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _grid.KeyDown
        Try
            'HACK!!! Disable ESC key - passed down to the popupframe, closing the owner dialog (popup list)
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try

    End Sub

    Private Sub _grid_CurrentCellActivating(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellActivatingEventArgs) Handles _grid.CurrentCellActivating
        Try
            ' Moves activation to the hidden column 0, so no visible cell becomes the current
            ' cell.
            e.ColIndex = 0

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try


    End Sub

    Private Sub _grid_CurrentCellMoving(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs) Handles _grid.CurrentCellMoving
        Try
            ' Applies the same rule as the activation handler when keyboard or mouse navigation
            ' moves the current cell.
            e.ColIndex = 0

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try

    End Sub

#End Region

End Class

#End Region
