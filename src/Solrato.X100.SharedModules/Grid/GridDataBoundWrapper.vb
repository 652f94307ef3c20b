' Wraps a Syncfusion GridDataBoundGrid so host forms can configure it and opt into extra
' behaviour: a filter bar whose selection is saved and restored, multi-column header sorting, a
' copy/cut/paste/delete context menu, numeric input and paste checks, hover tooltips and paging
' into metafiles for printing. A host constructs it with a grid, binds data with
' FillGridAndWireFilterBar, then calls the Event* methods, which only attach handlers. Handlers
' get the bound table by raising GetDataTable. The filter row index set at binding separates
' header rows from data rows, and grid column c is read as table column c - 1.
Imports System.ComponentModel
Imports System.Globalization
Imports Syncfusion
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms

Namespace Grid
    '''
    ''' IMPORTATNT NOTE:
    ''' 
    ''' Function awaits that the column army has the following order:
    ''' 1. Col: Enable, Magnitue and one hidden column which contains the concentration value. The hidden column will at the moment not be shown in grid.
    ''' 2. Col: Cycle Name
    ''' 3. Col: Cycle Type
    ''' 4. Cols: Infinity times the unit of the concentration value e.g ug/ml, ul, n
    ''' 4. last Col: Sample Type
    ''' 
    ''' For this grid the setup needs to be dynamic so that is no option / definition of the column army.
    ''' Then possibility should be offered by this class to add rows of different type at differrent positions.
    ''' All wrapper methods of the grid class must be included into this class.
    ''' 
    Public Class GridDataBoundWrapper
#Region " Members, constants and enums"

        ''' <summary>
        ''' Passed to SaveCurrentRowFilter: removeColumn and renameColumn rewrite the saved filter
        ''' string, and addColumn makes the snapshot loop visit one more grid column than none does.
        ''' </summary>
        Public Enum ColumnCorretions
            none = 0
            addColumn = 1
            removeColumn = 2
            renameColumn = 3
        End Enum

        Private Enum UpdateStatus
            addColumn = 0
            removeColumn = 1
            updateColumn = 2
        End Enum

        ''' <summary>
        ''' Both sort suffixes start with a space so they can be appended straight to a column name,
        ''' e.g. "Cycle" &amp; SORT_ASC gives the DataView sort term "Cycle ASC";
        ''' GetSortingDirection returns the suffix with its space, so its result compares equal to
        ''' these constants.
        ''' </summary>
        Private Const SORT_ASC As String = " ASC"
        Private Const SORT_DESC As String = " DESC"
        Private Const SYSTEM_TYPE_DOUBLE As String = "System.Double"
        Private Const SYSTEM_TYPE_STRING As String = "System.String"
        ''' <summary>
        ''' Grid column index (column 0 is the row header) that ValidateString, ValidateKey,
        ''' InterruptDeletingCurrentCell and InterruptClearingSelectedCells protect: empty input,
        ''' deletion, clearing and Ctrl+V are refused there.
        ''' </summary>
        Private Const COLUMN_CYCLE_TYPE As Integer = 3
        ''' <summary>
        ''' Header row indexes used by the sort, copy, tooltip and printing code; ROW_FIRST_HEADER
        ''' is also passed as column 0 in several range calls.
        ''' </summary>
        Private Const ROW_FIRST_HEADER As Integer = 0
        Private Const ROW_SECOND_HEADER As Integer = 1

        Private _grid As GridDataBoundGrid
        Private _theFilterBar As GridFilterBar
        Private _columnsResizePreventZeroSizeColumns As Boolean
        Private _selectedFilterString As String
        Private _selectedSortString As String
        Private _dataTypeOfLastCopiedCells As String

        Private _currentFilterText As String
        ''' <summary>
        ''' Header gradients applied by RemoveYellowishColorToneInHeaders: this one to the row
        ''' header style, the vertical one below to the header and column header styles.
        ''' </summary>
        Private _cellHeaderInteriorHorizontalGradient As Syncfusion.Drawing.BrushInfo = New Syncfusion.Drawing.BrushInfo(CType(3, Syncfusion.Drawing.GradientStyle), Color.FromArgb(203, 199, 184), Color.FromArgb(236, 234, 230))
        Private _cellHeaderInteriorvERTICALGradient As Syncfusion.Drawing.BrushInfo = New Syncfusion.Drawing.BrushInfo(CType(4, Syncfusion.Drawing.GradientStyle), Color.FromArgb(203, 199, 184), Color.FromArgb(236, 234, 230))
        ''' <summary>
        ''' Back colour given to grid columns bound to read-only table columns by
        ''' SetLayoutOfReadOnlyColumns.
        ''' </summary>
        Private _disabledColumnColour As Color = Color.FromArgb(236, 234, 230)
        ''' <summary>
        ''' Ordered list of DataView sort terms such as "Name ASC"; UpdateSortingOrder moves the
        ''' last clicked column to the end and CreateColumnSortingString reverses the list, so the
        ''' last click becomes the primary sort key.
        ''' </summary>
        Private _sortingColumns As ArrayList = New ArrayList
        ''' <summary>
        ''' Rebuilt on each right click by MouseDown with the column 1 tag of every row inside the
        ''' selected row ranges.
        ''' </summary>
        Private _selectedRowsTag As ArrayList = New ArrayList
        Private _theGridContextMenu As ContextMenu = New ContextMenu
        ''' <summary>
        ''' True only when AddCopyPasteMenu added a Paste item; Cut and Copy record the copied
        ''' column's data type only then, for the Ctrl+V check in ValidateKey.
        ''' </summary>
        Private _contextMenuContainsPaste As Boolean
        ''' <summary>
        ''' Guard set by SetFilteringSelection while it rewrites RowFilter, so FilterBarListChanged
        ''' ignores the list changes that rewrite causes instead of merging and reapplying the
        ''' filter again.
        ''' </summary>
        Private _filterIsUpdating As Boolean = False
        ''' <summary>
        ''' Cached host table: ValidatePaste fetches it only while it is Nothing, ValidateKey
        ''' refetches it on every key press.
        ''' </summary>
        Private _theDataTable As DataTable
        ''' <summary>
        ''' Row index of the filter bar; rows at or above it count as header rows, rows below it as
        ''' data.
        ''' </summary>
        Private _rowNumberOfFilter As Integer
        ''' <summary>
        ''' Last hovered cell; starting at -1 makes the first mouse move over any cell count as a
        ''' change in ShowToolTip.
        ''' </summary>
        Private _hooverRow As Integer = -1
        Private _hooverColumn As Integer = -1
        Private _toolTip As ToolTip
        ''' <summary>
        ''' Maps a column mapping name to its sort direction; SetSortingTagsOfColumnsFormHashtable
        ''' turns it back into header cell tags.
        ''' </summary>
        Private _theTagSortingHashtable As Hashtable = New Hashtable
        ''' <summary>
        ''' Keys are grid column indexes compared with e.ColIndex in SetDBGridDisabled, so they must
        ''' be boxed Integers; a Long or String key with the same number does not match.
        ''' </summary>
        Private _columnsToNotDisable As Hashtable = New Hashtable
        ''' <summary>
        ''' .NET numeric format string applied by UpdateFilterBar to Double values before they are
        ''' listed in the filter bar.
        ''' </summary>
        Private _numericalDecimalRoundOff As String

        ''' <summary>
        ''' Snapshots of the filter row written by SaveCurrentRowFilter: entry i holds the text, and
        ''' the tag below holds the tag, of grid column i + 1; SetFilteringSelection writes them
        ''' back into the filter row.
        ''' </summary>
        Public _filterText As Specialized.StringCollection = New Specialized.StringCollection
        Public _filterTag As Specialized.StringCollection = New Specialized.StringCollection

        ''' <summary>
        ''' One instance per item for the whole wrapper; AddCopyPasteMenu sets text and shortcut and
        ''' attaches a Click handler to each item it adds.
        ''' </summary>
        Private _cutMenuItem As MenuItem = New MenuItem
        Private _copyMenuItem As MenuItem = New MenuItem
        Private _pasteMenuItem As MenuItem = New MenuItem
        Private _lineMenuItem As MenuItem = New MenuItem
        Private _deleteMenuItem As MenuItem = New MenuItem
        Private _copyTableMenuItem As MenuItem = New MenuItem

        Private Const MENUITEM_COPY As String = "&Copy"
        Private Const MENUITEM_CUT As String = "Cu&t"
        Private Const MENUITEM_PASTE As String = "&Paste"
        Private Const MENUITEM_DELETE As String = "Delete..."
        Private Const MENUITEM_COPYTABLE As String = "Copy table"

        ''' <summary>
        ''' Tooltip timings in milliseconds, applied by EventToolTip.
        ''' </summary>
        Private Const TOOLTIP_AUTO_POP_DELAY As Integer = 5000

        Private Const TOOLTIP_INITIAL_DELAY As Integer = 1000

        Private Const TOOLTIP_RESHOW_DELAY As Integer = 500

        ''' <summary>
        ''' Raised whenever a handler needs the bound table; the handler must assign
        ''' currentDataTable for the given grid name, because every caller in this class uses the
        ''' returned table directly.
        ''' </summary>
        Public Event GetDataTable(ByRef currentDataTable As DataTable, ByVal gridName As String)

        ''' <summary>
        ''' Raised by ShowToolTip with the hovered grid column and the tag found for it in the
        ''' header cell's hashtable; the handler sets currentToolTip, and an unchanged empty string
        ''' shows an empty tip.
        ''' </summary>
        Public Event GetToolTipText(ByRef currentToolTip As String, ByVal currentColumn As Integer, ByVal cellTag As String)

        ''' <summary>
        ''' Raised when the user changes the text of a filter bar cell, after the filter is applied.
        ''' </summary>
        Public Event FilterTextUpdated As EventHandler(Of GridFilterBarTextChangedEventArgs)

#End Region

#Region "Public Properties"

        Public ReadOnly Property Grid() As GridDataBoundGrid
            Get
                Return _grid
            End Get
        End Property

        Public ReadOnly Property FilterBar() As GridFilterBar
            Get
                Return _theFilterBar
            End Get
        End Property

        Public Property NumericalDecimalRoundOff() As String
            Get
                Return _numericalDecimalRoundOff
            End Get
            Set(ByVal value As String)
                _numericalDecimalRoundOff = value
            End Set
        End Property

#End Region

#Region "Functions - Initialization of Components, Global Changes (affecting all columns)"

        ''' <summary>
        ''' Only stores the grid and attaches the zero-width guard for column resizing; filter bar,
        ''' sorting, menus, validation and tooltips stay off until the matching methods are called.
        ''' </summary>
        Public Sub New(ByVal grid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid)
            _grid = grid

            AddHandler _grid.ResizingColumns, AddressOf ResizingColumnsEventHandler
        End Sub

        ''' <summary>
        ''' Rebinds the grid and replaces the filter bar. The order matters: the old bar loses its
        ''' filter and is unwired before the new table is bound, the header count is set before the
        ''' new bar is wired, and the saved filter selection is restored last, once the new bar is
        ''' live. The filter row index must be passed here because the header, sort, clipboard and
        ''' disable handlers all measure against it.
        ''' </summary>
        Public Sub FillGridAndWireFilterBar(ByVal table As DataTable, ByVal rowNumberOfFilter As Integer)
            Try
                'must know at wich position is the filterbar
                _rowNumberOfFilter = rowNumberOfFilter

                If Not _theFilterBar Is Nothing Then
                    If _theFilterBar.Wired = True Then
                        _theFilterBar.RowFilter = ""
                        _theFilterBar.UnwireGrid()
                    End If
                End If

                SetDataSource(table)
                _grid.Model.Rows.HeaderCount = 1

                'create new instance of filterbar class
                _theFilterBar = New GridFilterBar
                ' Both filter bar strings are replaced before WireGrid, so the new bar starts with
                ' them.
                _theFilterBar.GridFilterBarStrings(0) = "(All)"
                _theFilterBar.GridFilterBarStrings(1) = ""
                _theFilterBar.WireGrid(_grid)
                AddHandler _theFilterBar.FilterBarTextChanged, AddressOf FilterBarTextChanged

                ' Passing False restores the saved filter string and the text and tags of the
                ' filter row instead of clearing them.
                SetFilteringSelection(False)

            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Forwards the filter bar's text change to FilterTextUpdated with the wrapper as sender.
        ''' </summary>
        Private Sub FilterBarTextChanged(ByVal sender As Object, ByVal e As GridFilterBarTextChangedEventArgs)
            RaiseEvent FilterTextUpdated(Me, e)
        End Sub

        ''' <summary>
        ''' Applies a saved row filter of the filter bar, keeping only the terms whose column the
        ''' bound table still has; PARTIALLY_APPLIED tells that terms were left out.
        ''' </summary>
        Public Function ApplyFilter(ByVal rowFilter As String) As FilterStatus
            ' Example: if SplitRowFilter yields two terms and the first key returned by
            ' ParseRowFilter names a column of the table for only one of them, just that term is
            ' applied and PARTIALLY_APPLIED is returned. When no term survives, the row filter
            ' becomes an empty string. An empty filter, no filter bar or a data source that is not
            ' a DataTable return APPLIED without changing anything.
            Dim table As DataTable = TryCast(_grid.DataSource, DataTable)
            If String.IsNullOrEmpty(rowFilter) OrElse _theFilterBar Is Nothing OrElse table Is Nothing Then
                Return FilterStatus.APPLIED
            End If
            Dim terms() As String = GridFilterParser.SplitRowFilter(rowFilter)
            Dim keptTerms As New List(Of String)
            For Each term As String In terms
                If table.Columns.Contains(GridFilterParser.ParseRowFilter(term)(0).Key) Then keptTerms.Add(term)
            Next
            _theFilterBar.RowFilter = String.Join(" and ", keptTerms.ToArray)
            If keptTerms.Count < terms.Length Then Return FilterStatus.PARTIALLY_APPLIED
            Return FilterStatus.APPLIED
        End Function

        ''' <summary>
        ''' Overwrites the interior of the three named base styles, so every header cell using them
        ''' switches to the stored gradients.
        ''' </summary>
        Public Sub RemoveYellowishColorToneInHeaders()
            _grid.BaseStylesMap("Header").StyleInfo.Interior = _cellHeaderInteriorvERTICALGradient
            _grid.BaseStylesMap("Row Header").StyleInfo.Interior = _cellHeaderInteriorHorizontalGradient
            _grid.BaseStylesMap("Column Header").StyleInfo.Interior = _cellHeaderInteriorvERTICALGradient
        End Sub

        Public Sub TurnOnUndo()
            ' Enables the grid model's command stack, which records changes for undo.
            _grid.Model.CommandStack.Enabled = True
        End Sub

        Public Sub SetCurrentCellBorderBehavior(ByVal boardBehavior As GridShowCurrentCellBorder)
            _grid.ShowCurrentCellBorderBehavior = boardBehavior
        End Sub

        Public Sub TurnOffColumnSelection()
            ' The flags list rows, table, cells, multiple, shift and keyboard selection but not
            ' whole columns, so clicking a column header no longer selects the column.
            _grid.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.Table Or GridSelectionFlags.Cell Or GridSelectionFlags.Multiple Or GridSelectionFlags.Shift Or GridSelectionFlags.Keyboard Or GridSelectionFlags.AlphaBlend
        End Sub

        Public Sub ScrollImmediately()
            ' With thumb tracking the rows scroll while the scroll bar thumb is dragged, not only
            ' when it is released.
            _grid.VerticalThumbTrack = True
        End Sub

        Public Sub DisableDragAndDrop()
            ' Clears only the OleDataSource flag and keeps every other controller option.
            Grid.ControllerOptions = Grid.ControllerOptions And Not GridControllerOptions.OleDataSource
        End Sub

        Public Sub DisableDragColumns()
            _grid.AllowDragSelectedCols = False
        End Sub


        Public Sub SetToCopyRowsAndHeaders()
            _grid.Model.CutPaste.ClipboardFlags = _grid.Model.CutPaste.ClipboardFlags Or 3
        End Sub

        Public Sub EventUpdateFilterBar()
            ' Refills the filter bar choice list each time a filter row cell is activated, see
            ' UpdateFilterBar.
            AddHandler _grid.CurrentCellActivating, AddressOf UpdateFilterBar
        End Sub

        Public Sub EventColumnSortHandler()
            ' Both handlers are needed together: CellClick performs the multi-column sort, the
            ' mouse-down handler moves the current cell out of the header rows and cancels plain
            ' clicks on row 0.
            AddHandler _grid.CellClick, AddressOf ColumnSortHandler
            AddHandler _grid.GridControlMouseDown, AddressOf CancelFirstHeaderSelection
        End Sub

        Public Sub EventSetViewStyle()
            AddHandler _grid.PrepareViewStyleInfo, AddressOf SetViewStyleInfo
        End Sub

        Public Sub EventValidateInput()
            AddHandler _grid.CurrentCellValidateString, AddressOf ValidateString
            AddHandler _grid.KeyDown, AddressOf ValidateKey
        End Sub

        Public Sub EventShowContextMenu()
            ' Right clicks select the clicked cell if needed and then open the menu built by
            ' AddCopyPasteMenu.
            AddHandler _grid.MouseDown, AddressOf MouseDown
        End Sub

        Public Sub EventCancelClear()
            Dim theGridModel As GridModel = New GridModel
            ' Deleting the current cell and clearing selected cells are both intercepted, see the
            ' two Interrupt handlers.
            AddHandler _grid.CurrentCellDeleting, AddressOf InterruptDeletingCurrentCell
            AddHandler _grid.Model.ClearingCells, AddressOf InterruptClearingSelectedCells
        End Sub

        Public Sub EventPasteEvent()
            ' PasteCellText checks each pasted cell; ClipboardPaste lets FillDown spread a single
            ' copied value over the whole selection.
            AddHandler _grid.Model.PasteCellText, AddressOf ValidatePaste
            AddHandler _grid.Model.ClipboardPaste, AddressOf FillDown
        End Sub

        Public Sub EventFilterBarListChanged()
            ' The DataView is taken from a new BindingContext for the grid's current data source
            ' and member, so the data source must be bound before this is called; its ListChanged
            ' events feed FilterBarListChanged.
            Dim theBindingContext As BindingContext = New BindingContext
            Dim theFilterView As DataView = CType(CType(theBindingContext(_grid.DataSource, _grid.DataMember), CurrencyManager).List, DataView)

            AddHandler theFilterView.ListChanged, AddressOf FilterBarListChanged
        End Sub

        Public Sub EventToolTip()
            ' The tooltip is created only here; ShowToolTip does nothing while it is Nothing.
            _toolTip = New ToolTip

            _toolTip.AutoPopDelay = TOOLTIP_AUTO_POP_DELAY
            _toolTip.InitialDelay = TOOLTIP_INITIAL_DELAY
            _toolTip.ReshowDelay = TOOLTIP_RESHOW_DELAY

            AddHandler _grid.MouseMove, AddressOf ShowToolTip
        End Sub

        Public Sub EventResizeColumnOnDblClickOnHeader()
            AddHandler _grid.CellClick, AddressOf ResizeColumnWidthEventHandler
        End Sub

        Public Sub HideColumn(ByVal columnNumber As Integer)
            _grid.Model.Cols.Hidden(columnNumber) = True
        End Sub

        Public Sub HideRow(ByVal rowNumber As Integer)
            _grid.Model.Rows.Hidden(rowNumber) = True
        End Sub

        Public Sub SetHeaderTextOfColumn(ByVal column As Integer, ByVal newHeaderText As String)
            ' Indexes the binder's bound columns, not grid columns; elsewhere in this class grid
            ' column c corresponds to binder column c - 1.
            _grid.Binder.InternalColumns(column).HeaderText = newHeaderText
        End Sub

        Public Sub AllowResizeToFit(ByVal resizeToFit As Boolean)
            _grid.AllowResizeToFit = resizeToFit
        End Sub

        Public Sub AllowToResizeOnAnyCellBorder()
            _grid.ResizeColsBehavior = CType(4, GridResizeCellsBehavior)
        End Sub

        Public Sub SetRowHeight(ByVal newHeight As Integer, ByVal currentRow As Integer)
            _grid.Model.RowHeights(currentRow) = newHeight
        End Sub

        Public Sub MergeColumns(ByVal currentRow As Integer, ByVal firstColumn As Integer, ByVal lastColumn As Integer)
            ' Adds a covered range over one row from firstColumn to lastColumn;
            ' RemoveMergedColumns must be given the same three values to remove it.
            _grid.Model.CoveredRanges.Add(GridRangeInfo.Cells(currentRow, firstColumn, currentRow, lastColumn))
        End Sub

        Public Sub RemoveMergedColumns(ByVal currentRow As Integer, ByVal firstColumn As Integer, ByVal lastColumn As Integer)
            _grid.Model.CoveredRanges.Remove(GridRangeInfo.Cells(currentRow, firstColumn, currentRow, lastColumn))
        End Sub


#End Region

#Region "Functions - Grid Updates and Appereance"


        ''' <summary>
        ''' BeginInit/EndInit and BeginUpdate/EndUpdate must each be called in pairs; the update
        ''' pair suspends model painting and refreshes on EndUpdate.
        ''' </summary>
        Public Sub BeginInit()
            _grid.BeginInit()
        End Sub

        Public Sub EndInit()
            _grid.EndInit()
        End Sub

        Public Sub BeginUpdate()
            _grid.Model.BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            _grid.Model.EndUpdate()
        End Sub

        Public Sub UnwireGrid()
            ' Also drops the filter bar reference, so WireGrid cannot follow this call until
            ' FillGridAndWireFilterBar creates a new bar.
            _theFilterBar.UnwireGrid()
            _theFilterBar = Nothing
        End Sub

        Public Sub WireGrid()
            _theFilterBar.WireGrid(_grid)
        End Sub

        Public Sub ChangeColourOfColumn(ByVal columnNumber As Integer, ByVal newColour As Color)
            ' ColStyles takes grid column indexes, where column 0 is the row header.
            _grid.Model.ColStyles(columnNumber).BackColor = newColour
        End Sub

        Public Sub DisableColumns(ByVal columnNumber As Integer)
            _grid.Model.ColStyles(columnNumber).Enabled = False
        End Sub

        Public Sub SetBaseStyleEnabled(ByVal baseStyleName As String, ByVal enabled As Boolean)
            _grid.BaseStylesMap(baseStyleName).StyleInfo.Enabled = enabled
        End Sub

        Public Sub CreateBaseStyle(ByVal baseStyleName As String)
            Dim newBaseStyle As New Syncfusion.Windows.Forms.Grid.GridBaseStyle(baseStyleName, False)
        End Sub




        ''' <summary>
        ''' Table column i maps to grid column i + 1 because grid column 0 is the row header; for
        ''' example a read-only table column 2 disables and recolours grid column 3.
        ''' </summary>
        Public Sub SetLayoutOfReadOnlyColumns(ByVal theDataTable As DataTable)
            Dim i As Integer

            For i = 0 To (theDataTable.Columns.Count - 1)

                If theDataTable.Columns(i).ReadOnly = True Then

                    DisableColumns(i + 1)
                    ChangeColourOfColumn(i + 1, _disabledColumnColour)

                End If
            Next i

        End Sub

#End Region

#Region "Functions - Filtering and Sorting"

        ''' <summary>
        ''' Read by ResizingColumnsEventHandler; when True a column dragged to zero width is given
        ''' width 5 instead.
        ''' </summary>
        Public Property ColumnsResizePreventZeroSizeColumns() As Boolean
            Get
                Return _columnsResizePreventZeroSizeColumns
            End Get
            Set(ByVal value As Boolean)
                _columnsResizePreventZeroSizeColumns = value
            End Set
        End Property

        ''' <summary>
        ''' Sets the saved filter string directly; the next SetFilteringSelection(False) applies it
        ''' to the filter bar.
        ''' </summary>
        Public WriteOnly Property SetSelectedFilterString() As String
            Set(ByVal value As String)
                _selectedFilterString = value
            End Set
        End Property

        Public Property FilterText() As Specialized.StringCollection
            Get
                Return _filterText
            End Get
            Set(ByVal theStringCollection As Specialized.StringCollection)
                ' The setter keeps a reference to the caller's collection, so SaveCurrentRowFilter
                ' later writes into that same collection.
                _filterText = New Specialized.StringCollection
                _filterText = theStringCollection
            End Set
        End Property

        Public Property FilterTag() As Specialized.StringCollection
            Get
                Return _filterTag
            End Get
            Set(ByVal theStringCollection As Specialized.StringCollection)
                _filterTag = New Specialized.StringCollection
                _filterTag = theStringCollection
            End Set
        End Property

        ''' <summary>
        ''' True clears the filter bar and the saved string. False reapplies the saved state: the
        ''' bar's filter is emptied, each filter row cell gets back its saved text and tag (grid
        ''' column i from entry i - 1), and the saved filter string is set again. When the snapshots
        ''' are not empty they must hold at least ColCount entries.
        ''' </summary>
        Public Sub SetFilteringSelection(ByVal resetRowFilter As Boolean)
            Dim theHasthable As Hashtable = New Hashtable

            If Not _theFilterBar Is Nothing Then

                If resetRowFilter Then

                    'resets Filterbar
                    _theFilterBar.RowFilter = ""
                    _selectedFilterString = ""
                Else
                    'sets filter "Nothing" otherwise the filter in filter bar is not set (selected) correctly
                    _filterIsUpdating = True
                    _theFilterBar.RowFilter = ""
                    _theFilterBar.RowFilter = Nothing

                    If _filterText.Count <> 0 And _filterTag.Count <> 0 Then
                        Dim i As Integer
                        For i = 1 To _grid.Model.ColCount
                            If Not _grid.Model(_rowNumberOfFilter, i) Is Nothing Then
                                _grid.Model(_rowNumberOfFilter, i).Text = _filterText(i - 1)
                                _grid.Model(_rowNumberOfFilter, i).Tag = _filterTag(i - 1)
                            End If
                        Next
                    End If

                    _theFilterBar.RowFilter = _selectedFilterString

                    _filterIsUpdating = False

                End If
            End If
        End Sub

        ''' <summary>
        ''' Treats the saved filter as terms of the form [name] op 'value' joined by " and ", and
        ''' rebuilds it without the terms of nameOfColumn. Example: "[A] = 'x' and [B] = 'y'" with
        ''' nameOfColumn "B" finds A between positions 1 and 3 and its value ending at quote
        ''' position 9, keeps the first 9 characters, skips the B term, and after trimming the final
        ''' " and " leaves "[A] = 'x'". Removing the only term leaves an empty string.
        ''' </summary>
        Private Sub RemoveTagFromSelectedFilter(ByVal nameOfColumn As String)
            Dim positionStart As Integer
            Dim positionEnd As Integer
            Dim theFirstChar As String = "["
            Dim theSecondChar As String = "]"
            Dim theThirdChar As String = "'"
            Dim newFilterString As String = ""
            Dim nameOfColumnInSelectedFilterString As String

            If _selectedFilterString.Length > 0 Then
                For i As Integer = 1 To _selectedFilterString.Length
                    positionStart = InStr(i, _selectedFilterString, theFirstChar)
                    positionEnd = InStr(positionStart, _selectedFilterString, theSecondChar)
                    nameOfColumnInSelectedFilterString = _selectedFilterString.Substring(positionStart, positionEnd - positionStart - 1)

                    ' Moving the loop variable to the closing bracket and then to the closing
                    ' quote makes the next search start after the current term.
                    i = positionEnd

                    positionEnd = InStr(InStr(i, _selectedFilterString, theThirdChar) + 1, _selectedFilterString, theThirdChar)
                    i = positionEnd

                    'if filterstring of column has not been removed --> store it
                    If nameOfColumnInSelectedFilterString <> nameOfColumn Then
                        newFilterString = newFilterString & _selectedFilterString.Substring(positionStart - 1, (positionEnd - positionStart + 1)) & " and "

                    End If
                Next

                ' Each kept term is followed by " and ", so the last five characters are removed
                ' once.
                If newFilterString.Length > 0 AndAlso newFilterString.Substring(newFilterString.Length - 5, 5) = " and " Then
                    newFilterString = newFilterString.Substring(0, newFilterString.Length - 5)

                End If

                _selectedFilterString = newFilterString
            End If


        End Sub

        ''' <summary>
        ''' Same parsing as RemoveTagFromSelectedFilter, but the matching term is rebuilt with the
        ''' new name and its quoted value, and the others are kept as written. Example: renaming A
        ''' to C in "[A] = 'x' and [B] = 'y'" reads value "x" between the quotes and gives "[C] =
        ''' 'x' and [B] = 'y'"; the rebuilt term always uses the = operator.
        ''' </summary>
        Private Sub RenameTagInSelectedFilter(ByVal oldNameOfColumn As String, ByVal newNameOfColumn As String)
            Dim positionStart As Integer
            Dim positionValueStart As Integer
            Dim positionEnd As Integer
            Dim theFirstChar As String = "["
            Dim theSecondChar As String = "]"
            Dim theThirdChar As String = "'"
            Dim newFilterString As String = ""
            Dim columnsValue As String
            Dim nameOfColumnInSelectedFilterString As String

            If _selectedFilterString.Length > 0 Then
                For i As Integer = 1 To _selectedFilterString.Length
                    positionStart = InStr(i, _selectedFilterString, theFirstChar)
                    positionEnd = InStr(positionStart, _selectedFilterString, theSecondChar)
                    nameOfColumnInSelectedFilterString = _selectedFilterString.Substring(positionStart, positionEnd - positionStart - 1)

                    i = positionEnd

                    positionValueStart = InStr(i, _selectedFilterString, theThirdChar)
                    positionEnd = InStr(positionValueStart + 1, _selectedFilterString, theThirdChar)
                    columnsValue = _selectedFilterString.Substring(positionValueStart, positionEnd - positionValueStart - 1)
                    i = positionEnd

                    If nameOfColumnInSelectedFilterString <> oldNameOfColumn Then
                        newFilterString = newFilterString & _selectedFilterString.Substring(positionStart - 1, positionEnd - positionStart + 1) & " and "
                    Else
                        newFilterString = newFilterString & "[" & newNameOfColumn & "] = " & "'" & columnsValue & "'" & " and "

                    End If

                Next

                If newFilterString.Length > 0 AndAlso newFilterString.Substring(newFilterString.Length - 5, 5) = " and " Then
                    newFilterString = newFilterString.Substring(0, newFilterString.Length - 5)

                End If

                _selectedFilterString = newFilterString

            End If

        End Sub


        ''' <summary>
        ''' Parses a filter string of [name] op 'value' terms into a Hashtable of name to value;
        ''' Hashtable.Add throws when the same column name appears twice, and an empty string
        ''' returns an empty table.
        ''' </summary>
        Private Function RetrieveFilteredColumns(ByVal filteringString As String) As Hashtable
            Dim theHashTable As Hashtable = New Hashtable
            Dim theKey As String
            Dim theValue As String
            Dim positionStart As Integer
            Dim positionEnd As Integer
            Dim theFirstChar As String = "["
            Dim theSecondChar As String = "]"
            Dim theThirdChar As String = "'"

            If filteringString.Length > 0 Then
                For i As Integer = 1 To filteringString.Length
                    positionStart = InStr(i, filteringString, theFirstChar)
                    positionEnd = InStr(positionStart, filteringString, theSecondChar)
                    theKey = filteringString.Substring(positionStart, positionEnd - positionStart - 1)

                    i = positionEnd

                    positionStart = InStr(i, filteringString, theThirdChar)
                    positionEnd = InStr(positionStart + 1, filteringString, theThirdChar)
                    theValue = filteringString.Substring(positionStart, positionEnd - positionStart - 1)
                    theHashTable.Add(theKey, theValue)

                    i = positionEnd
                Next

            End If

            Return (theHashTable)

        End Function

        Public Function GetSavedFilterSelection() As String
            Return _selectedFilterString
        End Function

        ''' <summary>
        ''' Reads the row filter of the host table's DefaultView, obtained through GetDataTable,
        ''' instead of the filter bar.
        ''' </summary>
        Public Function GetCurrentFilterSelection() As String
            Dim theDataTable As DataTable = Nothing

            RaiseEvent GetDataTable(theDataTable, _grid.Name)

            Return (theDataTable.DefaultView.RowFilter)

        End Function

        ''' <summary>
        ''' Saves the filter state in two parts: the filter string (from the bar when one exists,
        ''' else the parameter), corrected for a removed or renamed column, and a per-column
        ''' snapshot of the filter row. The snapshot loop reads grid column i + 1 for i from 0 to
        ''' ColCount, plus one more with addColumn; with ColCount 5 and addColumn it reads grid
        ''' columns 1 to 7. A tag is kept only when its text occurs in the saved filter string,
        ''' otherwise Nothing is stored.
        ''' </summary>
        Public Sub SaveCurrentRowFilter(ByVal columnCorrection As ColumnCorretions, Optional ByVal selectedFilterString As String = "", Optional ByVal columnToRemove As String = "", Optional ByVal newNameOfColumn As String = "")
            Dim i As Integer = 1


            If _theFilterBar Is Nothing Then
                _selectedFilterString = selectedFilterString
            Else
                _selectedFilterString = _theFilterBar.RowFilter
            End If


            If _selectedFilterString <> "" Then

                If columnCorrection = ColumnCorretions.removeColumn Then
                    RemoveTagFromSelectedFilter(columnToRemove)
                ElseIf columnCorrection = ColumnCorretions.renameColumn Then
                    RenameTagInSelectedFilter(columnToRemove, newNameOfColumn)
                End If

            End If

            If _grid.Model.ColCount > 0 Then
                Dim possibleCount As Integer

                ' Only none and addColumn set the extra count; removeColumn and renameColumn keep
                ' the Integer default 0, the same range as none.
                Select Case columnCorrection
                    Case ColumnCorretions.none
                        possibleCount = 0
                    Case ColumnCorretions.addColumn
                        possibleCount = 1

                End Select
                For i = 0 To _grid.Model.ColCount + possibleCount
                    ' The collections grow only while they are shorter than the index being
                    ' written; existing entries are overwritten in place.
                    If _filterText.Count <= i Then
                        _filterText.Add(_grid.Model(_rowNumberOfFilter, i + 1).Text)
                        If _grid.Model(_rowNumberOfFilter, i + 1).Tag IsNot Nothing Then
                            If InStr(_selectedFilterString, _grid.Model(_rowNumberOfFilter, i + 1).Tag.ToString) <> 0 Then
                                _filterTag.Add(_grid.Model(_rowNumberOfFilter, i + 1).Tag.ToString)
                            Else
                                _filterTag.Add(Nothing)
                            End If
                        Else
                            _filterTag.Add(Nothing)
                        End If
                    Else
                        ''delete both strings and recreate them
                        _filterText(i) = Nothing
                        _filterTag(i) = Nothing
                        _filterText(i) = _grid.Model(_rowNumberOfFilter, i + 1).Text
                        If _grid.Model(_rowNumberOfFilter, i + 1).Tag IsNot Nothing Then
                            If InStr(_selectedFilterString, _grid.Model(_rowNumberOfFilter, i + 1).Tag.ToString) <> 0 Then
                                _filterTag(i) = _grid.Model(_rowNumberOfFilter, i + 1).Tag.ToString
                            Else
                                _filterTag(i) = Nothing
                            End If
                        Else
                            _filterTag(i) = Nothing
                        End If
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Sorting is saved and restored through the host table's DefaultView.Sort, not through the
        ''' header sort list kept by this class.
        ''' </summary>
        Public Sub SaveCurrentSorting()
            Dim theDataTable As DataTable = Nothing

            RaiseEvent GetDataTable(theDataTable, _grid.Name)

            _selectedSortString = theDataTable.DefaultView.Sort

        End Sub

        Public Sub SetSorting(ByVal sortingString As String)
            Dim theDataTable As DataTable = Nothing

            RaiseEvent GetDataTable(theDataTable, _grid.Name)

            theDataTable.DefaultView.Sort = sortingString
        End Sub

        Public Function GetSavedSorting() As String
            Return _selectedSortString
        End Function

        ''' <summary>
        ''' Switches off thumb tracking, insert/remove optimisation and list-changed handling before
        ''' bulk changes; UnPrepareGridForChanges sets all three to True rather than restoring
        ''' earlier values.
        ''' </summary>
        Public Sub PrepareGridForChanges()
            _grid.HorizontalThumbTrack = False
            _grid.OptimizeInsertRemoveCells = False
            _grid.UseListChangedEvent = False
        End Sub

        Public Sub UnPrepareGridForChanges()
            _grid.HorizontalThumbTrack = True
            _grid.OptimizeInsertRemoveCells = True
            _grid.UseListChangedEvent = True
        End Sub

#End Region

#Region "Functions - Grid Column Style"

        ''' <summary>
        ''' Looks the column up by its name and makes it an exclusive combo box over the given
        ''' strings, so only listed values can be chosen; its value type is String.
        ''' </summary>
        Public Sub SetComboBoxOfColumn(ByVal columnName As String, ByVal comboBoxCollection As Specialized.StringCollection)
            Dim theGridStyle As GridStyleInfo = _grid.Binder.InternalColumns(columnName).StyleInfo
            theGridStyle.CellType = "ComboBox"
            theGridStyle.CellValueType = Type.GetType(SYSTEM_TYPE_STRING)
            theGridStyle.ChoiceList = comboBoxCollection
            theGridStyle.DisplayMember = "DisplayValue"
            theGridStyle.ValueMember = "id"
            theGridStyle.DropDownStyle = GridDropDownStyle.Exclusive
            theGridStyle.ShowButtons = CType(4, GridShowButtons)

        End Sub

        Public Sub SetCheckBoxInColumn(ByVal columnName As String)
            Dim theGridStyle As GridStyleInfo = _grid.Binder.InternalColumns(columnName).StyleInfo
            theGridStyle.CellType = "CheckBox"
            theGridStyle.HorizontalAlignment = CType(2, GridHorizontalAlignment)
            theGridStyle.VerticalAlignment = GridVerticalAlignment.Middle
        End Sub

        Public Sub SetColumnWidth(ByVal columnNo As Integer, ByVal columnWidth As Integer)
            _grid.Model.ColWidths(columnNo) = columnWidth
        End Sub

        Public Sub SetDefaultColumnWidth(ByVal columnWidth As Integer)
            _grid.DefaultColWidth = columnWidth
        End Sub
#End Region

#Region "Functions - Grid Properites"
        ''' <summary>
        ''' Both counts come from the grid model and exclude header rows and the row header column.
        ''' </summary>
        Public Function GetNoOfRowsOfGrid() As Integer
            Return (_grid.Model.RowCount)

        End Function

        Public Function GetNoOfColcOfGrid() As Integer
            Return (_grid.Model.ColCount)

        End Function

        Public Sub SetDataSource(ByVal currentDataTable As DataTable)
            _grid.DataSource = currentDataTable
        End Sub

        ''' <summary>
        ''' Builds the menu in a fixed order: Copy, Cut, Paste, a separator, Delete..., Copy table,
        ''' each only when enabled. ShowContextMenu toggles items 1 and 2 as Cut and Paste, which
        ''' matches only when Copy, Cut and Paste are all added to an empty menu. Each call attaches
        ''' another Click handler to the same shared items, so it should run once per wrapper.
        ''' </summary>
        Public Sub AddCopyPasteMenu(ByRef theGridContexMenu As ContextMenu, Optional ByVal copyEnabled As Boolean = True, Optional ByVal pasteEnabled As Boolean = True, Optional ByVal cutEnabled As Boolean = True, Optional ByVal deleteEnabled As Boolean = True, Optional ByVal copyTableEnabled As Boolean = True)
            Dim theClipBoardMenuItems(2) As MenuItem
            Dim theGridModel As GridModel

            _contextMenuContainsPaste = False

            _cutMenuItem.Text = MENUITEM_CUT
            _cutMenuItem.Shortcut = Shortcut.CtrlX

            _copyMenuItem.Text = MENUITEM_COPY
            _copyMenuItem.Shortcut = Shortcut.CtrlC

            _pasteMenuItem.Text = MENUITEM_PASTE
            _pasteMenuItem.Shortcut = Shortcut.CtrlV

            _deleteMenuItem.Text = MENUITEM_DELETE
            _copyTableMenuItem.Text = "Copy Table"


            If copyEnabled Then
                theGridModel = New GridModel
                ' Besides the menu item, the model's ClipboardCopy event is routed to
                ' Grid_ClipboardCopy, so keyboard copies also go through the custom ClipboardCopy
                ' below.
                With _grid.Model
                    AddHandler _copyMenuItem.Click, AddressOf CopyMenuItem_Click

                    'note: automatic clipboard behavior controls with key "STRG+c" if the data will be copied in clipboard
                    '      Override event "ClipboardCopy" to overwrite the clipboard content with the content of the grid

                    'note: with override of event you can control which selections and format will be copied in the clipboard,
                    '      formats in clipboard could be: Text, Unicode Text, OEM Text, HTLM, RTF, Bitmap, All
                    AddHandler .ClipboardCopy, AddressOf Grid_ClipboardCopy

                End With
                theGridContexMenu.MenuItems.Add(_copyMenuItem)

            End If

            If cutEnabled Then

                AddHandler _cutMenuItem.Click, AddressOf CutMenuItem_Click
                theGridContexMenu.MenuItems.Add(_cutMenuItem)


            End If


            If pasteEnabled Then
                AddHandler _pasteMenuItem.Click, AddressOf PasteMenuItem_Click
                theGridContexMenu.MenuItems.Add(_pasteMenuItem)
                _contextMenuContainsPaste = True
            End If

            If deleteEnabled Then
                AddHandler _deleteMenuItem.Click, AddressOf DeleteMenuItem_Click
                theGridContexMenu.MenuItems.Add("-")
                theGridContexMenu.MenuItems.Add(_deleteMenuItem)
            End If

            If copyTableEnabled Then
                AddHandler _copyTableMenuItem.Click, AddressOf CopyTableMenuItem_Click
                theGridContexMenu.MenuItems.Add(_copyTableMenuItem)

            End If

            ' Kept so ShowContextMenu can change item visibility and show this menu.
            _theGridContextMenu = theGridContexMenu
        End Sub

        ''' <summary>
        ''' Argument order is top, left, bottom, right, the same as GridRangeInfo.Cells.
        ''' </summary>
        Public Shared Function CreateCellRange(ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer) As GridRangeInfo
            Return GridRangeInfo.Cells(top, left, bottom, right)

        End Function


        Public Sub EnableAddNewRow(ByVal addRow As Boolean)
            _grid.Binder.EnableAddNew = addRow
        End Sub

        Public Sub SetBorderStyle(ByVal theBorderStyle As BorderStyle)
            _grid.BorderStyle = theBorderStyle
        End Sub

        Public Sub SetBackgroundColour(ByVal newColour As Color)
            _grid.Model.Properties.BackgroundColor = newColour

        End Sub

        Public Sub SetSortBehavior(ByVal theSortBehavior As GridSortBehavior)
            _grid.SortBehavior = theSortBehavior
        End Sub

        Public Sub SetXPThemes()
            _grid.ThemesEnabled = True

        End Sub

        Public Sub SetEnterKeyBehaviour(ByVal direction As GridDirectionType)
            _grid.Model.Options.EnterKeyBehavior = direction
        End Sub


        Public Sub SetWrapRow()
            _grid.Model.Options.WrapCellBehavior = GridWrapCellBehavior.WrapRow

        End Sub

        Public Sub SetColumnNumericalFormat(ByVal columnIndex As Integer, ByVal numericalFormat As String)
            _grid.Binder.InternalColumns(columnIndex).StyleInfo.Format = numericalFormat
        End Sub

        Public Function GetTopRowIndex() As Integer
            Return (_grid.TopRowIndex)
        End Function

        Public Sub SetTopRowIndex(ByVal topRowIndex As Integer)
            _grid.TopRowIndex = topRowIndex
        End Sub

        Public Function GetLeftColumnIndex() As Integer
            Return (_grid.LeftColIndex)
        End Function

        Public Sub SetLeftColumnIndex(ByVal leftColumnIndex As Integer)
            _grid.LeftColIndex = leftColumnIndex
        End Sub

        Public Sub SetFrozenRows(ByVal numberOfFrozenCells As Integer)
            _grid.Model.Rows.FrozenCount = numberOfFrozenCells
        End Sub

        Public Sub SetFrozenColumns(ByVal numberOfFrozenColumns As Integer)
            _grid.Model.Cols.FrozenCount = numberOfFrozenColumns
        End Sub

        Public Sub EnableExcelLikeGrid()
            _grid.ActivateCurrentCellBehavior = CType(4, GridCellActivateAction)
            _grid.ExcelLikeCurrentCell = True
            _grid.ExcelLikeSelectionFrame = True
        End Sub

        Public Sub SetLeftButtonForSelection()
            _grid.Model.Options.SelectCellsMouseButtonsMask = MouseButtons.Left

        End Sub

        Public Sub TurnOffSorting()
            _grid.SortBehavior = GridSortBehavior.None
        End Sub

        ''' <summary>
        ''' Disabling is applied while cell styles are prepared for drawing, so rows below the
        ''' filter row appear disabled without changing stored styles; each call attaches another
        ''' handler and replaces the exception table.
        ''' </summary>
        Public Sub SetGridDisabled(Optional ByVal columnsToNotDisable As Hashtable = Nothing)
            _columnsToNotDisable = columnsToNotDisable
            AddHandler _grid.PrepareViewStyleInfo, AddressOf SetDBGridDisabled
        End Sub

        Public Sub GridCellActivateActionNone()
            _grid.ActivateCurrentCellBehavior = GridCellActivateAction.None
        End Sub

#End Region

#Region "Functions - Grid Tag, Grid Rows and Columns"

        ''' <summary>
        ''' Parameters come as column then row, but the grid indexer takes row then column.
        ''' </summary>
        Public Sub AddTagToCell(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal tagString As String)
            'note: tag can be used to informations like a column number which is not seen by the user

            _grid.Item(rowIndex, columnIndex).Tag = tagString

        End Sub

        Public Sub AddTagToCell(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal theHashtable As Hashtable)
            'note: tag of a cell can also contains an object like a hashtable "collection"

            _grid.Item(rowIndex, columnIndex).Tag = theHashtable

        End Sub

        ''' <summary>
        ''' The tag is returned as String, so this overload is meant for tags set from strings.
        ''' </summary>
        Public Function GetCellTag(ByVal rowIndex As Integer, ByVal columnIndex As Integer) As String

            GetCellTag = _grid.Item(rowIndex, columnIndex).Tag

        End Function

        'if the cell contains a hash table of cell tags, pass celletag(zb 5 )
        'the tag of the column ( Zb. cell key). you use the int-tag
        'hash table of the int-keys and mapping names of the column.
        'this function retrieve the mapping name and fetchces the 
        'value of the cell by the cell header (mapping name values)
        Public Function GetCellTagOutOfHashtable(ByVal columnIndex As Integer, ByVal rowIndexOfHashTable As Integer, ByVal colIndexOfHashTable As Integer) As String
            Dim theCellTagHashTable As New System.Collections.Hashtable
            Dim theColumnIndex As Integer
            Dim theColumnMappingName As String
            Dim theCellTagInHashtable As String
            Dim theValue As String = ""

            theCellTagHashTable = _grid(rowIndexOfHashTable, colIndexOfHashTable).Tag

            If Not theCellTagHashTable Is Nothing Then
                If theCellTagHashTable.Count <> 0 Then
                    theColumnIndex = _grid.Binder.ColIndexToField(columnIndex)
                    theColumnMappingName = _grid.Binder.InternalColumns(theColumnIndex).MappingName

                    theCellTagInHashtable = theCellTagHashTable.Item(theColumnMappingName)
                    theValue = theCellTagInHashtable

                End If
            End If

            Return theValue

        End Function

        Public Function NumberOfColumns() As Integer
            Return (_grid.Model.ColCount)

        End Function

        Public Sub RefreshGrid()
            _grid.Refresh()
        End Sub

        Public Function GetCurrentRow() As Integer
            Return (_grid.CurrentCell.RowIndex)

        End Function

        Public Function GetCurrentColumn() As Integer
            Return (_grid.CurrentCell.ColIndex)
        End Function

        Public Sub SetCurrentCell(ByVal currentRow As Integer, ByVal currentColumn As Integer)
            ' MoveTo takes row first and column second, the reverse of AddTagToCell.
            _grid.CurrentCell.MoveTo(currentRow, currentColumn)
        End Sub

#End Region

#Region "Functions - Grid to DataGridView Linking"

        Public Sub SetOptimizeListChangedEvent(ByVal optimize As Boolean)
            _grid.Binder.OptimizeListChangedEvent = optimize
        End Sub

        Public Sub SetGridReadOnly(ByVal setToReadOnly As Boolean)
            'this code line will only make the grid no editable but not disable it
            _grid.Binder.EnableEdit = Not setToReadOnly
        End Sub

#End Region

#Region "Functions - Grid Sorting"

        ''' <summary>
        ''' Builds a new table holding only the given column, so after a non-removing call the
        ''' stored directions contain this column alone; for example clicking column "Cycle" leaves
        ''' {Cycle: Descending}. With removeColumn, the table is emptied only when the column was
        ''' present.
        ''' </summary>
        Public Sub UpdateTagSortingHashtable(ByVal currentColumn As Integer, ByVal removeColumn As Boolean, Optional ByVal sortingDirection As System.ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending)
            Dim theHashtable As New System.Collections.Hashtable
            Dim theColumnIndex As Integer
            Dim theColumnMappingName As String
            Dim columnIsAvailable As Boolean

            theColumnIndex = _grid.Binder.ColIndexToField(currentColumn)
            theColumnMappingName = _grid.Binder.InternalColumns.Item(theColumnIndex).MappingName

            columnIsAvailable = _theTagSortingHashtable.ContainsKey(theColumnMappingName)

            If Not removeColumn Then

                If columnIsAvailable Then
                    theHashtable.Item(theColumnMappingName) = sortingDirection
                Else
                    theHashtable.Add(theColumnMappingName, sortingDirection)

                End If
                _theTagSortingHashtable = theHashtable

            Else
                'is always a descending direction but has to be removed since otherwise the sorting would not be done
                If removeColumn And columnIsAvailable Then
                    _theTagSortingHashtable = theHashtable
                End If
            End If

        End Sub

        ''' <summary>
        ''' First sets every header cell in headerRow to SortOrder.None, then puts each stored
        ''' direction on the grid column found for its mapping name. Each stored name must still
        ''' exist in the host table, because GetColumnNoOfColumnName reads its ordinal.
        ''' </summary>
        Public Sub SetSortingTagsOfColumnsFormHashtable(ByVal headerRow As Integer)
            Dim columnNumberToSort As Integer
            Dim theDataTable As DataTable = Nothing
            Dim i As Integer

            RaiseEvent GetDataTable(theDataTable, _grid.Name)

            For i = 1 To _grid.Model.ColCount
                _grid.Model(headerRow, i).Tag = SortOrder.None
            Next

            If Not _theTagSortingHashtable Is Nothing Then
                For Each theColumnName As String In _theTagSortingHashtable.Keys
                    columnNumberToSort = GetColumnNoOfColumnName(theColumnName, theDataTable)
                    _grid.Model(headerRow, columnNumberToSort).Tag = _theTagSortingHashtable.Item(theColumnName)

                Next

            End If

        End Sub

        Public Sub SortColumn(ByVal columnIndex As Integer)
            _grid.SortColumn(columnIndex)
        End Sub

        ''' <summary>
        ''' Converts the table column's ordinal into a grid column index through the binder, so
        ''' hidden or reordered bound columns are accounted for.
        ''' </summary>
        Public Function GetColumnNoOfColumnName(ByVal columnName As String, ByVal theDataTable As DataTable) As Integer
            Dim theDataTableColumnIndex As Integer

            theDataTableColumnIndex = theDataTable.Columns(columnName).Ordinal

            'returns a datagridview column index
            Return (_grid.Binder.FieldToColIndex(theDataTableColumnIndex))

        End Function

        ''' <summary>
        ''' Removes the DESC form of the column if present, otherwise the ASC form, so only one
        ''' entry is removed; the list is then copied without blank entries.
        ''' </summary>
        Public Sub RemoveColumnFromSortingArrayList(ByVal sortingColumn As String)
            Dim i As Integer
            Dim theSortingColumns As ArrayList = New ArrayList
            Dim columnDeleted As Boolean = False

            If _sortingColumns.Contains(sortingColumn & SORT_DESC) Then
                _sortingColumns.Remove(sortingColumn & SORT_DESC)
                columnDeleted = True
            ElseIf _sortingColumns.Contains(sortingColumn & SORT_ASC) Then
                _sortingColumns.Remove(sortingColumn & SORT_ASC)
                columnDeleted = True
            End If

            'remove empty strings in arraylist
            If columnDeleted Then

                For i = 0 To _sortingColumns.Count - 1
                    If _sortingColumns(i).ToString.Trim = "" Then
                        'jump over empty strings
                    Else
                        theSortingColumns.Add(_sortingColumns(i))
                    End If
                Next

                _sortingColumns = theSortingColumns
            End If

        End Sub

        ''' <summary>
        ''' Renames the column in both sort stores, keeping its direction. In the tag table a stored
        ''' value whose text is "Ascending" becomes SortOrder.Ascending and anything else becomes
        ''' SortOrder.Descending; the table is then copied without empty keys.
        ''' </summary>
        Public Sub RenameColumnsForSorting(ByVal oldName As String, ByVal newName As String)
            Dim theKeyString As String
            Dim theSortingDirection As SortOrder
            Dim theNewHashTable As New Hashtable

            If _sortingColumns.Contains(oldName & SORT_DESC) Then
                _sortingColumns.Item(_sortingColumns.IndexOf(oldName & SORT_DESC)) = newName & SORT_DESC

            ElseIf _sortingColumns.Contains(oldName & SORT_ASC) Then
                _sortingColumns.Item(_sortingColumns.IndexOf(oldName & SORT_ASC)) = newName & SORT_ASC

            End If

            ' only occurs if the column could be sorted

            If _theTagSortingHashtable.ContainsKey(oldName) Then

                If _theTagSortingHashtable.Item(oldName).ToString = "Ascending" Then
                    theSortingDirection = SortOrder.Ascending
                Else
                    theSortingDirection = SortOrder.Descending
                End If

                _theTagSortingHashtable.Remove(oldName)
                _theTagSortingHashtable.Add(newName, theSortingDirection)

                For Each theKeyString In _theTagSortingHashtable.Keys
                    If theKeyString <> "" Then theNewHashTable.Add(theKeyString, _theTagSortingHashtable.Item(theKeyString))

                Next theKeyString

                _theTagSortingHashtable = theNewHashTable

            End If

        End Sub

#End Region

#Region "Functions - Grid Selecting Columns and Rows"

        Public Function GetDataSource() As Object
            Return (_grid.DataSource)
        End Function

        Public Sub SelectColumn(ByVal column As Integer)
            ' GridRangeInfo.Col gives the whole column, and True adds it to the current selection.
            Dim theGridRangeInfo As GridRangeInfo = New GridRangeInfo
            theGridRangeInfo = New GridRangeInfo
            theGridRangeInfo = GridRangeInfo.Col(column)

            _grid.Selections.SelectRange(theGridRangeInfo, True)

        End Sub


#End Region

#Region "Functions - Eventhandler"

        Public Sub PasteMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim theMergedSelectedRowsGridRangeInfoList As GridRangeInfoList = GridRangeInfoList.Empty

            Try
                _grid.Selections.GetSelectedRanges(theMergedSelectedRowsGridRangeInfoList, True)

                'make sure that the active range contains values otherwise the following followings of code will terminate
                If theMergedSelectedRowsGridRangeInfoList.ActiveRange.Top > _rowNumberOfFilter Then
                    _grid.Model.CutPaste.Paste()
                End If

            Catch ex As Exception
                'no range selected
            End Try
        End Sub

        Public Sub SortAscending(ByVal columnName As String)
            ' Sets a single ascending sort on the bound view; the sort list and header tags kept
            ' by this class stay unchanged.
            Dim theFilterView As DataView = CType(CType(_grid.BindingContext(_grid.DataSource, _grid.DataMember), CurrencyManager).List, DataView)

            theFilterView.Sort = columnName & SORT_ASC

        End Sub

        ''' <summary>
        ''' Resets the tags of row 1, the row where ColumnSortHandler puts its direction tags.
        ''' </summary>
        Public Sub ClearSortingColumns()
            Dim i As Integer

            _sortingColumns.Clear()

            For i = 1 To _grid.Model.ColCount
                _grid.Model(1, i).Tag = SortOrder.None
            Next

        End Sub

        ''' <summary>
        ''' Shows the menu at the mouse point in the sender's coordinates. Cut and Paste are hidden
        ''' when the current cell's bound column is a combo box, and Cut alone when the host table
        ''' column is Double. The current cell is used, which MouseDown has already moved to the
        ''' clicked cell when that cell was outside the selection.
        ''' </summary>
        Private Sub ShowContextMenu(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim theCurrentCell As GridCurrentCell
            Dim theDataTable As DataTable = Nothing

            Dim enableCut As Boolean = True
            Dim enablePaste As Boolean = True

            If e.Button = MouseButtons.Right Then

                theCurrentCell = _grid.CurrentCell

                Dim p As New Point(e.X, e.Y)
                Dim theGridControl As Control
                Dim theMousePointRowIndex As Integer
                Dim theMousePointColumnIndex As Integer

                Dim sender2 As GridControlBase = DirectCast(sender, GridControlBase)

                If sender2 Is Nothing Then
                    theGridControl = theCurrentCell.Renderer.Control
                    theMousePointRowIndex = theCurrentCell.RowIndex
                    theMousePointColumnIndex = theCurrentCell.ColIndex
                Else
                    theGridControl = sender2
                    sender2.PointToRowCol(p, theMousePointRowIndex, theMousePointColumnIndex, -1)
                End If

                If Not theCurrentCell Is Nothing Then
                    If theCurrentCell.HasCurrentCell Then

                        If _grid.Binder.InternalColumns(theCurrentCell.ColIndex - 1).StyleInfo.CellType = "ComboBox" Then
                            enableCut = False
                            enablePaste = False
                        End If

                    End If

                End If

                ' Items 1 and 2 are Cut and Paste in the order AddCopyPasteMenu adds them; smaller
                ' menus are shown unchanged.
                If _theGridContextMenu.MenuItems.Count > 2 Then
                    RaiseEvent GetDataTable(theDataTable, _grid.Name)
                    If theDataTable.Columns(theCurrentCell.ColIndex - 1).DataType Is Type.GetType(SYSTEM_TYPE_DOUBLE) Then
                        enableCut = False
                    End If

                    _theGridContextMenu.MenuItems.Item(1).Visible = enableCut
                    _theGridContextMenu.MenuItems.Item(2).Visible = enablePaste
                End If

                _theGridContextMenu.Show(theGridControl, p)
            End If

        End Sub

        ''' <summary>
        ''' Right clicks only. PointToRowCol gives -1 outside cells, and then nothing happens. A
        ''' click outside every selected range replaces the selection with the clicked cell, so the
        ''' menu acts on what was clicked; a click inside the selection keeps it. The column 1 tags
        ''' of all selected rows are collected before the menu opens.
        ''' </summary>
        Private Sub MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim theClickCell As GridRangeInfo = New GridRangeInfo
            Dim theMousePointRowIndex As Integer
            Dim theMousePointColumnIndex As Integer
            Dim theSelectedRowsGridRangeInfoList As GridRangeInfoList = New GridRangeInfoList
            Dim theMergedSelectedRowsGridRangeInfoList As GridRangeInfoList = New GridRangeInfoList

            If e.Button = MouseButtons.Right Then

                _grid.Update()
                _grid.PointToRowCol(New Point(e.X, e.Y), theMousePointRowIndex, theMousePointColumnIndex)

                If Not (theMousePointRowIndex = -1 Or theMousePointColumnIndex = -1) Then
                    ' Painting is suspended while the selection is changed and collected, and
                    ' resumed before the menu is shown.
                    _grid.BeginUpdate()
                    _grid.Selections.GetSelectedRanges(theSelectedRowsGridRangeInfoList, True)

                    If Not theSelectedRowsGridRangeInfoList.AnyRangeIntersects(CreateCellRange(theMousePointRowIndex, theMousePointColumnIndex, theMousePointRowIndex, theMousePointColumnIndex)) Then
                        _grid.Selections.Clear()

                        _grid.CurrentCell.MoveTo(theMousePointRowIndex, theMousePointColumnIndex)
                        _grid.Selections.GetSelectedRanges(theSelectedRowsGridRangeInfoList, True)
                        _grid.Refresh()
                    End If

                    _selectedRowsTag.Clear()
                    theMergedSelectedRowsGridRangeInfoList = _grid.Selections.GetSelectedRows(False, True)
                    For i As Integer = 0 To theMergedSelectedRowsGridRangeInfoList.Count - 1

                        With theMergedSelectedRowsGridRangeInfoList.Item(i)
                            For y As Integer = .Top To .Bottom
                                _selectedRowsTag.Add(_grid.Item(y, 1).Tag)
                            Next
                        End With

                    Next

                    _grid.EndUpdate()
                    ShowContextMenu(sender, e)

                End If


            End If
        End Sub

        ''' <summary>
        ''' Runs only when a filter row cell is activated. It commits pending edits, takes the
        ''' filter cell's choice table, and writes the distinct non-blank values of the matching
        ''' host table column into it from row 1 on, overwriting existing rows before adding new
        ''' ones. Values come from every row of the table, including rows the current filter hides.
        ''' Doubles are reformatted first, so with format "0.00" the values 4.32113 and 4.3249 both
        ''' become "4.32" and the second is skipped as a duplicate.
        ''' </summary>
        Private Sub UpdateFilterBar(ByVal sender As Object, ByVal e As GridCurrentCellActivatingEventArgs)

            Dim theCurrentDataTable As DataTable = New DataTable
            Dim theFilterBarDataTable As DataTable = New DataTable
            Dim theFilterBarValueHashTable As New Hashtable
            Dim i As Integer
            Dim j As Integer = 1
            Dim theValueOfFilterBarColumn As String
            Dim theValueOfFirstDecimalPlace As Double
            Dim theDataRow As DataRow

            If e.RowIndex = _rowNumberOfFilter Then

                _grid.Binder.EndEdit()

                RaiseEvent GetDataTable(theCurrentDataTable, _grid.Name)

                theFilterBarDataTable = _grid.Item(_rowNumberOfFilter, e.ColIndex).DataSource

                If Not theFilterBarDataTable Is Nothing Then

                    For i = 0 To theCurrentDataTable.Rows.Count - 1

                        theValueOfFilterBarColumn = theCurrentDataTable.Rows(i).Item(e.ColIndex - 1).ToString()

                        'rounds the values in the filterbar column to the configured number format
                        'for example: filterbar column in teh values change col.: 4.32113 -> filterbar value shows 4.32

                        If theCurrentDataTable.Columns(e.ColIndex - 1).DataType Is Type.GetType(SYSTEM_TYPE_DOUBLE) AndAlso _
                            Double.TryParse(theValueOfFilterBarColumn, NumberStyles.Float, System.Globalization.NumberFormatInfo.CurrentInfo, theValueOfFirstDecimalPlace) Then
                            ' The value was produced with the current culture by ToString and is
                            ' parsed back with the same culture, so the round trip keeps the
                            ' separator consistent.
                            theValueOfFilterBarColumn = theValueOfFirstDecimalPlace.ToString(_numericalDecimalRoundOff)
                        End If

                        If Not theValueOfFilterBarColumn.Trim = "" AndAlso Not theFilterBarValueHashTable.Contains(theValueOfFilterBarColumn) Then

                            theFilterBarValueHashTable.Add(theValueOfFilterBarColumn, 0)

                            'the first row is an empty string 
                            If (j + 1) <= theFilterBarDataTable.Rows.Count Then
                                theFilterBarDataTable.Rows(j).Item(0) = theValueOfFilterBarColumn
                                j = j + 1
                            Else

                                'rows begin with 1 because first row is part of the projected row and first row (empty string) cannot be accessed by the programmer
                                theDataRow = theFilterBarDataTable.NewRow
                                theDataRow(0) = theValueOfFilterBarColumn
                                theFilterBarDataTable.Rows.Add(theDataRow)
                                j = j + 1

                            End If

                        End If

                    Next i

                End If

            End If
            _grid.Refresh()
        End Sub

        ''' <summary>
        ''' A click sorts only on the last header row, row 1 with two header rows or row 0 with one,
        ''' and not on the row header column. UpdateSortingOrder toggles the clicked column's
        ''' direction and the combined sort string is set on the view. Example: with "Cycle DESC"
        ''' already sorted, clicking Name gives the sort "Name ASC, Cycle DESC". The direction tag
        ''' always goes to row 1, then the current cell moves to the first data row.
        ''' </summary>
        Private Sub ColumnSortHandler(ByVal sender As Object, ByVal e As GridCellClickEventArgs)
            Dim binder As GridModelDataBinder
            Dim col As Integer
            Dim colname As String

            Dim newSortDir As String = ""

            If _grid.Model.Rows.HeaderCount = 2 And e.RowIndex = ROW_FIRST_HEADER Then
                'if sorting is off the cancel event argument have to be set true even if there is no sorting possible
                'in case of second header row there would be an column changing whilst clicking on header even if the grid is read only

                e.Cancel = True

            End If

            If Not _grid Is Nothing Then

                If (_grid.Model.Rows.HeaderCount = 2 AndAlso e.RowIndex = ROW_SECOND_HEADER AndAlso e.ColIndex > 0) Or (_grid.Model.Rows.HeaderCount = 1 AndAlso e.RowIndex = ROW_FIRST_HEADER AndAlso e.ColIndex > 0) Then
                    'handle the GridModel DataBinder properly

                    binder = _grid.Binder

                    '' get the datafield for the Column
                    col = binder.ColIndexToField(e.ColIndex)
                    ' ColIndexToField returns a negative value for grid columns without a bound
                    ' field, and those clicks are ignored.
                    If col >= 0 Then

                        '' Get the column information
                        colname = binder.InternalColumns(col).MappingName

                        Dim theBindingContext As BindingContext = New BindingContext
                        Dim theFilterView As DataView = CType(CType(theBindingContext(_grid.DataSource, _grid.DataMember), CurrencyManager).List, DataView)

                        UpdateSortingOrder(colname, newSortDir)

                        theFilterView.Sort = CreateColumnSortingString()

                        ' sets the arrow on the click column
                        Dim sortingDirection As System.ComponentModel.ListSortDirection

                        If newSortDir = SORT_ASC Then
                            sortingDirection = System.ComponentModel.ListSortDirection.Ascending
                        Else
                            sortingDirection = System.ComponentModel.ListSortDirection.Descending
                        End If

                        UpdateTagSortingHashtable(e.ColIndex, False, sortingDirection)

                        For i As Integer = 1 To _grid.Model.ColCount
                            _grid.Model(1, i).Tag = SortOrder.None
                        Next

                        _grid.Model(1, e.ColIndex).Tag = sortingDirection

                        ''The event takes over the sorting, therefore "e.cancel = true"
                        e.Cancel = True

                        'moves activation to the first cell below the first header
                        _grid.CurrentCell.MoveTo(_rowNumberOfFilter + 1, e.ColIndex)

                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns the text from the last space to the end, e.g. "Cycle Type DESC" has spaces at
        ''' positions 6 and 11 and yields " DESC", which compares equal to SORT_DESC.
        ''' </summary>
        Private Function GetSortingDirection(ByVal column As String) As String
            Dim theStartCharacter As Integer
            Dim positions As Integer

            For i As Integer = 1 To column.Length
                positions = InStr(i, column, " ")
                If positions <> 0 Then
                    theStartCharacter = positions
                    i = positions
                End If
            Next

            Return (column.Substring(theStartCharacter - 1, column.Length - theStartCharacter + 1))

        End Function

        ''' <summary>
        ''' Builds the sort string in reverse list order, e.g. ["Cycle DESC", "Name ASC"] gives
        ''' "Name ASC, Cycle DESC", then removes the final ", ". The list must not be empty;
        ''' ColumnSortHandler calls it right after UpdateSortingOrder has added an entry.
        ''' </summary>
        Private Function CreateColumnSortingString() As String
            Dim sortingString As String = ""
            Dim i As Integer
            For i = 0 To _sortingColumns.Count - 1
                sortingString = _sortingColumns.Item(i) & ", " & sortingString
            Next
            sortingString = sortingString.Substring(0, sortingString.Length - 2)
            Return sortingString
        End Function

        ''' <summary>
        ''' Draws every cell of row 0 with the Header cell type, whatever its column style says.
        ''' </summary>
        Private Sub SetViewStyleInfo(ByVal sender As Object, ByVal e As GridPrepareViewStyleInfoEventArgs)
            If e.RowIndex = 0 Then

                e.Style.CellType = "Header"

            End If

        End Sub

        ''' <summary>
        ''' Disables only data rows, those below the filter row; columns whose index is a key in the
        ''' exception table stay enabled.
        ''' </summary>
        Private Sub SetDBGridDisabled(ByVal sender As Object, ByVal e As GridPrepareViewStyleInfoEventArgs)
            If _columnsToNotDisable Is Nothing Then
                If e.RowIndex > _rowNumberOfFilter Then
                    e.Style.Enabled = False
                End If
            Else
                If e.RowIndex > _rowNumberOfFilter And Not _columnsToNotDisable.Contains(e.ColIndex) Then
                    e.Style.Enabled = False

                End If
            End If
        End Sub

        ''' <summary>
        ''' Cancels the edit when a Double column outside the filter row gets text with invalid
        ''' characters, or when the cycle type column is left empty. The current grid column minus
        ''' one gives the table column.
        ''' </summary>
        Private Sub ValidateString(ByVal sender As Object, ByVal e As GridCurrentCellValidateStringEventArgs)
            Dim theDataTable As DataTable = Nothing
            Dim theDataColumnIndex As Integer

            theDataColumnIndex = _grid.CurrentCell.ColIndex - 1

            RaiseEvent GetDataTable(theDataTable, _grid.Name)

            If theDataTable.Columns(theDataColumnIndex).DataType.FullName = SYSTEM_TYPE_DOUBLE And _grid.CurrentCell.RowIndex <> _rowNumberOfFilter Then

                If StringContainsInValidNumericalCharacter(e.Text) Then

                    e.Cancel = True

                End If

            End If

            If _grid.CurrentCell.ColIndex = COLUMN_CYCLE_TYPE And e.Text = "" Then
                e.Cancel = True
            End If

        End Sub


        ''' <summary>
        ''' Returns True when the text is not acceptable as a number. The first character may not be
        ''' E, e, comma, minus or dot; only digits, comma, dot, minus and E/e are allowed; E, minus
        ''' and one decimal separator (comma or dot together) may appear once each. So "1,5E-3"
        ''' passes, while "-1" and "1.2.3" fail; an empty string passes.
        ''' </summary>
        Private Function StringContainsInValidNumericalCharacter(ByVal theString As String) As Boolean
            Dim theActualChar As String
            Dim foundE As Boolean = False
            Dim foundMinus As Boolean = False
            Dim foundComma As Boolean = False

            'checks if the all Chars of the String are valid numerical chars: "E","-","," and numbers from 0 to 9
            For i As Integer = 0 To theString.Length - 1

                theActualChar = theString.Substring(i, 1)

                If i = 0 And (theActualChar = "E" Or theActualChar = "e" Or theActualChar = "," Or theActualChar = "-" Or theActualChar = ".") Then
                    Return (True)
                End If

                If theActualChar <> "0" And theActualChar <> "1" And theActualChar <> "2" And theActualChar <> "3" And _
                    theActualChar <> "4" And theActualChar <> "5" And theActualChar <> "6" And theActualChar <> "7" And _
                    theActualChar <> "8" And theActualChar <> "9" And theActualChar <> "," And theActualChar <> "." And theActualChar <> "-" And _
                    theActualChar <> "E" And theActualChar <> "e" Then
                    Return (True)
                End If

                'checks if "E" is spelled twice
                If foundE And (theActualChar = "E" Or theActualChar = "e") Then
                    Return (True)
                End If

                If theActualChar = "E" Or theActualChar = "e" Then
                    foundE = True
                End If

                'checks if "-" is spelled twice
                If foundMinus And theActualChar = "-" Then
                    Return (True)
                End If

                If theActualChar = "-" Then
                    foundMinus = True
                End If

                'checks if "," is spelled twice
                If foundComma And (theActualChar = "," Or theActualChar = ".") Then
                    Return (True)
                End If

                If theActualChar = "," Or theActualChar = "." Then
                    foundComma = True
                End If

            Next

            Return (False)

        End Function

        ''' <summary>
        ''' Cancels a pasted cell that lies beyond the last row, or whose Double column receives
        ''' text IsNumeric rejects. The table is fetched only while the cached field is Nothing.
        ''' </summary>
        Private Sub ValidatePaste(ByVal sender As Object, ByVal e As GridPasteCellTextEventArgs)
            If e.RowIndex > _grid.Model.RowCount Then
                e.Cancel = True
            End If

            If _theDataTable Is Nothing Then
                RaiseEvent GetDataTable(_theDataTable, _grid.Name)

            End If

            If _theDataTable.Columns(e.ColIndex - 1).DataType Is Type.GetType(SYSTEM_TYPE_DOUBLE) Then
                If Not IsNumeric(e.Text) Then
                    e.Cancel = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Handles pasting one copied value into a larger selection. The clipboard text is split
        ''' into lines and tab fields, ignoring a trailing empty line: "5" followed by CRLF gives
        ''' one line "5\r", trimmed to "5". That value is written into every cell of every selected
        ''' range. Clipboard data with more than one cell leaves the event unhandled.
        ''' </summary>
        Private Sub FillDown(ByVal sender As Object, ByVal e As GridCutPasteEventArgs)
            If _grid.Selections.Count > 0 Then
                ' Get the DataObject from the clipboard.
                Dim dataObj As DataObject = CType(Clipboard.GetDataObject(), DataObject)
                If dataObj.GetDataPresent(DataFormats.Text) Then


                    Dim theDataString As String = CType(dataObj.GetData(DataFormats.Text), String)

                    Dim lines() As String = theDataString.Split(vbLf)
                    Dim rows As Integer = lines.GetLength(0)
                    If rows > 0 And lines(rows - 1).Length = 0 Then rows -= 1
                    Dim cols As Integer = 0
                    If rows > 0 Then cols = lines(0).Split(vbTab).GetLength(0)

                    If rows = 1 And cols = 1 Then
                        Dim theCellValue As String = lines(0).TrimEnd(ControlChars.Cr)

                        If Not e.RangeList Is Nothing Then
                            _grid.BeginUpdate()
                            Dim theDataTable As DataTable = Nothing

                            RaiseEvent GetDataTable(theDataTable, _grid.Name)

                            For Each theList As GridRangeInfo In _grid.Selections
                                For r As Integer = theList.Top To theList.Bottom

                                    For c As Integer = theList.Left To theList.Right

                                        ' A non-numeric value stops at the first Double column
                                        ' reached; cells already written keep the value and the
                                        ' event is not marked handled.
                                        If InputIsNumerical(theCellValue) = False And theDataTable.Columns(c - 1).DataType Is GetType(Double) Then
                                            _grid.EndUpdate()
                                            Exit Sub
                                        End If

                                        _grid.Item(r, c).Text = theCellValue

                                    Next c
                                Next r
                            Next

                            _grid.EndUpdate()

                            _grid.Refresh()

                            ' Marking the event handled and setting Result tells the grid the
                            ' paste was done here.
                            CType(e, Syncfusion.ComponentModel.SyncfusionHandledEventArgs).Handled = True

                            e.Result = True
                        End If


                    End If

                End If

            End If
        End Sub
        ''' <summary>
        ''' Relies on the implicit String to Double conversion, which follows the current culture;
        ''' any exception, including one from an empty string, gives False.
        ''' </summary>
        Private Function InputIsNumerical(ByVal inPutString As String) As Boolean
            Dim returnValue As Boolean = True

            Try
                Dim doubleValue As Double = inPutString

            Catch ex As Exception
                returnValue = False

            End Try

            Return (returnValue)

        End Function

        ''' <summary>
        ''' Cancels deleting the current cell when it is in the cycle type column.
        ''' </summary>
        Private Sub InterruptDeletingCurrentCell(ByVal sender As Object, ByVal e As CancelEventArgs)
            If _grid.CurrentCell.ColIndex = COLUMN_CYCLE_TYPE Then
                e.Cancel = True
            End If
        End Sub

        ''' <summary>
        ''' Setting Handled stops the clear when the current cell is in the cycle type column or
        ''' when the active selection starts at or above the filter row.
        ''' </summary>
        Private Sub InterruptClearingSelectedCells(ByVal sender As Object, ByVal e As GridClearingCellsEventArgs)
            Dim theSelectedRowsGridRangeInfoList As GridRangeInfoList = GridRangeInfoList.Empty

            If _grid.CurrentCell.ColIndex = COLUMN_CYCLE_TYPE Then
                CType(e, Syncfusion.ComponentModel.SyncfusionHandledEventArgs).Handled = True
            Else
                _grid.Selections.GetSelectedRanges(theSelectedRowsGridRangeInfoList, True)
                If theSelectedRowsGridRangeInfoList.ActiveRange.Top <= _rowNumberOfFilter Then
                    CType(e, Syncfusion.ComponentModel.SyncfusionHandledEventArgs).Handled = True
                End If
            End If
        End Sub


        ''' <summary>
        ''' Runs on every mouse down on the grid control and first moves the current cell to the
        ''' first data row: row 2 or 2 plus the header count when the filter is row 0, otherwise the
        ''' row after the filter. A click on row 0 is then cancelled only when the points at x and x
        ''' + 2 fall in the same column, so clicks within two pixels of a column border still reach
        ''' resizing.
        ''' </summary>
        Private Sub CancelFirstHeaderSelection(ByVal sender As Object, ByVal e As CancelMouseEventArgs)
            Dim theMouseRowIndex1 As Integer
            Dim theMouseRowIndex2 As Integer
            Dim theMouseColIndex1 As Integer
            Dim theMouseColIndex2 As Integer
            Dim theCurrentRow As Integer

            _grid.PointToRowCol(New Point(e.MouseEventArgs.X, e.MouseEventArgs.Y), theMouseRowIndex1, theMouseColIndex1)
            _grid.PointToRowCol(New Point(e.MouseEventArgs.X + 2, e.MouseEventArgs.Y), theMouseRowIndex2, theMouseColIndex2)

            If _rowNumberOfFilter = ROW_FIRST_HEADER And _grid.Model.Rows.HeaderCount = 0 Then
                'make sure that the current cell is always in Row 2 above filter row which is row 0
                theCurrentRow = 2
            ElseIf _rowNumberOfFilter = ROW_FIRST_HEADER And _grid.Model.Rows.HeaderCount <> 0 Then
                'make sure that the current cell is always in Row 2 above filter row which is row 0
                theCurrentRow = 2 + _grid.Model.Rows.HeaderCount
            Else
                theCurrentRow = _rowNumberOfFilter + 1
            End If
            _grid.CurrentCell.MoveTo(theCurrentRow, theMouseColIndex1)

            If theMouseRowIndex1 = ROW_FIRST_HEADER And theMouseColIndex1 = theMouseColIndex2 Then

                e.Cancel = True

            End If
        End Sub

        ''' <summary>
        ''' Fetches the table on every key. Ctrl+V is swallowed on the cycle type column or when the
        ''' active range starts at or above the filter row. Ctrl+C and Ctrl+X record the current
        ''' column's data type, e.g. "System.String", and a later Ctrl+V into a Double column is
        ''' swallowed when that recorded type was String.
        ''' </summary>
        Private Sub ValidateKey(ByVal sender As Object, ByVal e As KeyEventArgs)
            Dim theSelectedRowsGridRangeInfoList As GridRangeInfoList

            RaiseEvent GetDataTable(_theDataTable, _grid.Name)

            'If the first header row is selected then paste is not be allowed
            theSelectedRowsGridRangeInfoList = GridRangeInfoList.Empty

            _grid.Selections.GetSelectedRanges(theSelectedRowsGridRangeInfoList, True)

            If e.Control And e.KeyCode = Keys.V And (_grid.CurrentCell.ColIndex = COLUMN_CYCLE_TYPE Or theSelectedRowsGridRangeInfoList.ActiveRange.Top <= _rowNumberOfFilter) Then
                e.Handled = True
            Else

                If e.Control And (e.KeyCode = Keys.C Or e.KeyCode = Keys.X) Then

                    _dataTypeOfLastCopiedCells = _theDataTable.Columns(_grid.CurrentCell.ColIndex - 1).DataType.ToString

                ElseIf e.Control And e.KeyCode = Keys.V Then


                    If _theDataTable.Columns(_grid.CurrentCell.ColIndex - 1).DataType Is Type.GetType(SYSTEM_TYPE_DOUBLE) And _
                        _dataTypeOfLastCopiedCells = Type.GetType(SYSTEM_TYPE_STRING).ToString Then


                        e.Handled = True

                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Records the data type of the cut column for the Ctrl+V check only when the menu has a
        ''' Paste item, then cuts through the grid's own cut.
        ''' </summary>
        Private Sub CutMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)


            If _contextMenuContainsPaste Then
                Dim theDataTable As DataTable = Nothing

                RaiseEvent GetDataTable(theDataTable, _grid.Name)

                _dataTypeOfLastCopiedCells = theDataTable.Columns(_grid.CurrentCell.ColIndex - 1).DataType.ToString()
            End If

            _grid.Model.CutPaste.Cut()


        End Sub


        ''' <summary>
        ''' Covers both the Copy menu item and keyboard copies raised through the model's
        ''' ClipboardCopy event.
        ''' </summary>
        Private Sub Grid_ClipboardCopy(ByVal sender As Object, ByVal e As GridCutPasteEventArgs)
            '' all copy events coming from the context menu as well as the ctrl+c and ctrl+insert are handled here
            CopyMenuItem_Click(sender, e)

            '' Indicate that the clipboard is taken over by the program and copy is done manually
            CType(e, Syncfusion.ComponentModel.SyncfusionHandledEventArgs).Handled = True
        End Sub

        Private Sub CopyMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)


            If _contextMenuContainsPaste Then
                Dim theDataTable As DataTable = Nothing

                RaiseEvent GetDataTable(theDataTable, _grid.Name)


                _dataTypeOfLastCopiedCells = theDataTable.Columns(_grid.CurrentCell.ColIndex - 1).DataType.ToString()


            End If

            ClipboardCopy(False)

        End Sub

        ''' <summary>
        ''' Copies the active selection, or the current cell when nothing is selected, or the whole
        ''' grid including row 0 and column 0 when fulltable is True. Hidden rows and columns are
        ''' skipped, cells are joined with tabs and rows with NewLine, and the last NewLine (two
        ''' characters) is cut off, so two visible rows of two cells give "a\tb\r\nc\td".
        ''' FormattedText copies what the cell shows, not its raw value.
        ''' </summary>
        Private Sub ClipboardCopy(ByVal fulltable As Boolean)
            Dim r As GridRangeInfo
            Dim sCopy As String = ""
            Dim bFirstCol As Boolean

            If Not fulltable Then
                r = _grid.Selections.Ranges.ActiveRange
                'support situation when range is empty, by taking current cell as the range
                If r.IsEmpty Then
                    r = _grid.CurrentCell.RangeInfo
                End If


                ' ExpandRange bounds row, column and table selections by row 0, column 0 and the
                ' model's row and column counts, so they become cell ranges the loops can walk.
                r = r.ExpandRange(ROW_FIRST_HEADER, 0, _grid.Model.RowCount, _grid.Model.ColCount)
            Else

                ' the whole table is copied, not only the selection
                r = New GridRangeInfo
                r = CreateCellRange(ROW_FIRST_HEADER, 0, _grid.Model.RowCount, _grid.Model.ColCount)

            End If

            If r.IsEmpty = False Then
                ' iterate for each row
                For i As Integer = r.Top To r.Bottom
                    If Not _grid.Model.Rows.Hidden(i) Then

                        bFirstCol = True

                        For j As Integer = r.Left To r.Right

                            ' iterate through for each column
                            If Not _grid.Model.Cols.Hidden(j) Then

                                If Not bFirstCol Then
                                    sCopy = sCopy & vbTab

                                Else
                                    bFirstCol = False

                                End If

                                ' copy to clipboard
                                sCopy = sCopy & _grid.Item(i, j).FormattedText

                            End If

                        Next
                        sCopy = sCopy & Environment.NewLine
                    End If
                Next
                sCopy = sCopy.Substring(0, sCopy.Length - 2)
                Clipboard.SetDataObject(sCopy)
            End If

        End Sub

        Private Sub DeleteMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)

            Dim theMergedSelectedRowsGridRangeInfoList As GridRangeInfoList = GridRangeInfoList.Empty

            _grid.Selections.GetSelectedRanges(theMergedSelectedRowsGridRangeInfoList, True)
            ' Clears every selected range in one call through the grid model.
            _grid.Model.ClearCells(theMergedSelectedRowsGridRangeInfoList, True)

        End Sub

        Private Sub CopyTableMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

            ClipboardCopy(True)

        End Sub

        Private Sub Refresh(ByVal sender As Object, ByVal e As ControlEventArgs)
            _grid.Refresh()
        End Sub

        ''' <summary>
        ''' Skipped while SetFilteringSelection is rewriting the filter. A blank saved or bar filter
        ''' makes the bar's filter the saved one, so clearing the bar clears the saved string. Two
        ''' different non-blank filters are joined: saved "[A] = 'x'" and bar "[B] = 'y'" give "[A]
        ''' = 'x' and [B] = 'y'". The result is then reapplied to the bar.
        ''' </summary>
        Private Sub FilterBarListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)

            If _filterIsUpdating = False Then

                If _selectedFilterString Is Nothing Then
                    _selectedFilterString = _theFilterBar.RowFilter
                ElseIf _selectedFilterString.Trim = "" Or _theFilterBar.RowFilter.Trim = "" Then

                    _selectedFilterString = _theFilterBar.RowFilter
                ElseIf _theFilterBar.RowFilter.Trim <> "" And _theFilterBar.RowFilter <> _selectedFilterString Then

                    _selectedFilterString = _selectedFilterString & " and " & _theFilterBar.RowFilter

                End If

                SetFilteringSelection(False)
            End If
        End Sub

        ''' <summary>
        ''' Acts only when the hovered cell changes and the tooltip is active. The tag comes from
        ''' the Hashtable stored on cell (0, 0), looked up by the hovered column's mapping name; a
        ''' non-blank tag lets the host supply the text, a blank or missing one clears it. The
        ''' tooltip is switched off and on around SetToolTip each time the text changes.
        ''' </summary>
        Private Sub ShowToolTip(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim theRow As Integer
            Dim theColumn As Integer
            Dim theNewToolTip As String = ""
            Dim theCellTag As String = ""

            ' PointToRowCol returns False when the mouse is not over a cell, and the hover state
            ' is then left unchanged.
            If Not (_grid.PointToRowCol(New Point(e.X, e.Y), theRow, theColumn)) Then
                'do nothing
            ElseIf Not theColumn = _hooverColumn Or Not theRow = _hooverRow Then
                _hooverColumn = theColumn
                _hooverRow = theRow

                If Not _toolTip Is Nothing Then
                    If _toolTip.Active Then
                        theCellTag = GetCellTagOutOfHashtable(_hooverColumn, ROW_FIRST_HEADER, ROW_FIRST_HEADER)

                        If Not theCellTag Is Nothing Then

                            If theCellTag.Trim <> "" Then

                                RaiseEvent GetToolTipText(theNewToolTip, _hooverColumn, theCellTag)

                                _toolTip.Active = False

                                _toolTip.SetToolTip(_grid, theNewToolTip)
                                _toolTip.Active = True
                            Else
                                _toolTip.Active = False
                                _toolTip.SetToolTip(_grid, "")
                                _toolTip.Active = True
                            End If
                        Else
                            _toolTip.Active = False
                            _toolTip.SetToolTip(_grid, "")
                            _toolTip.Active = True
                        End If
                    End If
                End If

            End If
        End Sub

#End Region

#Region "Functions - Sorting"
        ''' <summary>
        ''' Rebuilds the sort list without the clicked column's entry and without any literal "Cycle
        ''' ASC" entry, then appends the clicked column: DESC becomes ASC, ASC becomes DESC, and a
        ''' new column starts with ASC. Example: ["Name ASC"] and a click on Name gives ["Name
        ''' DESC"] and sortDir " DESC". The chosen suffix is returned through sortDir.
        ''' </summary>
        Private Sub UpdateSortingOrder(ByVal newSortingColumn As String, ByRef sortDir As String)
            Dim i As Integer
            Dim theNewSortingColumnList As ArrayList = New ArrayList

            Dim foundColumn As Boolean = False

            Dim theCurrentSortingColumn As String = ""

            For i = 0 To _sortingColumns.Count - 1

                ' filters out the matched column. Last click will be active
                ' skips "Cycle ASC" if present in the arraylist
                If Not (newSortingColumn & SORT_DESC) = _sortingColumns.Item(i) And Not (newSortingColumn & SORT_ASC) = _sortingColumns.Item(i) Then

                    If _sortingColumns.Item(i) <> "Cycle ASC" Then
                        theNewSortingColumnList.Add(_sortingColumns.Item(i))

                    End If

                Else
                    ' keeps the sorting direction of the matched column
                    theCurrentSortingColumn = CType(_sortingColumns.Item(i), String)
                    foundColumn = True

                End If

            Next i

            If foundColumn = True Then

                If GetSortingDirection(theCurrentSortingColumn) = SORT_DESC Then

                    theNewSortingColumnList.Add(newSortingColumn & SORT_ASC)
                    sortDir = SORT_ASC

                Else
                    theNewSortingColumnList.Add(newSortingColumn & SORT_DESC)
                    sortDir = SORT_DESC
                End If
            Else
                theNewSortingColumnList.Add(newSortingColumn & SORT_ASC)
                sortDir = SORT_ASC

            End If

            _sortingColumns = theNewSortingColumnList

        End Sub
#End Region

#Region "Resizing Columns"
        ''' <summary>
        ''' Attached to CellClick: any click on a row above the filter row resizes that column to
        ''' fit and cancels the click.
        ''' </summary>
        Private Sub ResizeColumnWidthEventHandler(ByVal sender As Object, ByVal e As GridCellClickEventArgs)
            Dim theGridRangeInfo As GridRangeInfo = New GridRangeInfo

            theGridRangeInfo = New GridRangeInfo
            theGridRangeInfo = GridRangeInfo.Col(e.ColIndex)

            ' the column is resized to fit when a header row above the filter row is clicked
            If e.RowIndex < _rowNumberOfFilter Then
                _grid.Model.ColWidths.ResizeToFit(theGridRangeInfo, CType(12, GridResizeToFitOptions))
                e.Cancel = True
            End If

        End Sub

        ''' <summary>
        ''' Picks one of four resize-to-fit option values from the two flags; with neither flag the
        ''' grid's default options are used.
        ''' </summary>
        Public Sub ResizeColumnsToFitContents(ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer, ByVal includeHeaders As Boolean, ByVal includeCoveredCells As Boolean)

            If includeHeaders And includeCoveredCells = True Then

                _grid.Model.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), CType(5, GridResizeToFitOptions))

            ElseIf includeHeaders = True Then

                _grid.Model.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), GridResizeToFitOptions.IncludeHeaders)

            ElseIf includeCoveredCells = True Then

                _grid.Model.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), CType(1, GridResizeToFitOptions))

            Else
                _grid.Model.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right))

            End If

        End Sub
#End Region
#Region "Printing"

        ''' <summary>
        ''' Draws a cell range into a new metafile of imgSize pixels. The offsets sum the widths of
        ''' the columns before range.Left and the heights of the rows before range.Top. Header
        ''' height is added when the range does not start at row 0, and the row header width when
        ''' column 0 is visible and the range starts after it. The grid is scrolled to the range's
        ''' top-left cell for drawing and stays scrolled there afterwards, so callers that need the
        ''' view back should save it with GetTopRowIndex and GetLeftColumnIndex.
        ''' </summary>
        Public Function CreateMetafile(ByVal range As GridRangeInfo, ByVal imgSize As Size) As Imaging.Metafile
            Dim yoffset As Integer
            Dim xoffset As Integer
            Dim clientWidth As Integer
            Dim clientHeight As Integer
            Dim g As Graphics
            Dim hDC As IntPtr
            Dim theXTopCoordinate As Integer = 0
            Dim theYTopCoordinate As Integer = 0
            Dim theWidthHeaderRow As Integer = 0
            Dim theHeightHeaderColumn As Integer = 0

            'Calaculate some sizes
            xoffset = _grid.Model.ColWidths.GetTotal(0, range.Left - 1)
            ' GetTotal sums sizes over an inclusive index range, e.g. columns 0 to 2 with widths
            ' 40, 60 and 60 give an xoffset of 160 for range.Left 3.
            yoffset = _grid.Model.RowHeights.GetTotal(0, range.Top - 1)

            If range.Top > 0 Then

                theHeightHeaderColumn = 0
                theHeightHeaderColumn = _grid.Model.RowHeights.GetTotal(0, _grid.Model.Rows.HeaderCount - 1)
            End If

            If _grid.Model.Cols.Hidden(0) = False And range.Left > 0 Then
                theWidthHeaderRow = 0
                theWidthHeaderRow = _grid.Model.ColWidths.GetTotal(0, ROW_FIRST_HEADER)
            End If

            clientWidth = _grid.Model.ColWidths.GetTotal(range.Left, range.Right) + theWidthHeaderRow
            clientHeight = _grid.Model.RowHeights.GetTotal(range.Top, range.Bottom) + theHeightHeaderColumn

            ' create a metafile
            g = _grid.CreateGraphics()
            hDC = g.GetHdc()

            Dim theMetaFile As Imaging.Metafile = New Imaging.Metafile(hDC, New Rectangle(theXTopCoordinate, theYTopCoordinate, imgSize.Width, imgSize.Height), Imaging.MetafileFrameUnit.Pixel)

            ' The device context is released right after the metafile is created; drawing then
            ' uses a Graphics made from the metafile itself.
            g.ReleaseHdc(hDC)
            g.Dispose()

            'rectangle defining the clipping region
            Dim bounds As Rectangle = New Rectangle(theXTopCoordinate, theYTopCoordinate, clientWidth, clientHeight)

            'printing region
            _grid.GridBounds = New Rectangle(xoffset, yoffset, clientWidth, clientHeight)
            _grid.TopRowIndex = range.Top
            _grid.LeftColIndex = range.Left

            g = Graphics.FromImage(theMetaFile)
            g.PageUnit = GraphicsUnit.Pixel
            _grid.DrawGrid(g, bounds, False)
            g.Dispose()

            ' Gives the grid back its normal bounds after drawing with the temporary ones.
            _grid.ResetGridBounds()

            Return theMetaFile


        End Function

        ''' <summary>
        ''' Splits the grid into page-sized metafiles, column bands left to right and then the next
        ''' band of rows, each band starting again at column 0. Page sizes are converted with pixels
        ''' per centimetre times size / 100, so at 96 dpi an objectWidth of 1500 gives floor(37.795
        ''' * 15) = 566 pixels.
        ''' </summary>
        Public Function CreateMetafiles(ByVal objectWidth As Integer, ByVal objectHeight As Integer) As ArrayList
            Dim leftColumBound As Integer = 0
            Dim topRowBound As Integer = 0
            Dim theListOfimages As New ArrayList
            Dim widthPageInPixel As Integer
            Dim heightPageInPixel As Integer

            Dim g As Graphics = _grid.CreateGraphics()
            widthPageInPixel = CInt(System.Math.Floor((g.DpiX / 2.54) * (objectWidth / 100)))
            heightPageInPixel = CInt(System.Math.Floor((g.DpiY / 2.54) * (objectHeight / 100)))

            ' The loop ends once the next band would start below the last row; each tile adds at
            ' least one row and one column, so it always moves forward.
            While (topRowBound <= GetNoOfRowsOfGrid() AndAlso leftColumBound <= GetNoOfColcOfGrid())

                Dim theColumnRangeInfo As GridRangeInfo = FitColumnsToPage(leftColumBound, widthPageInPixel)
                Dim theRowRangeInfo As GridRangeInfo = FitRowsToPage(topRowBound, heightPageInPixel)

                Dim theMetaFile As Imaging.Metafile = CreateMetafile(GridRangeInfo.Cells(topRowBound, leftColumBound, theRowRangeInfo.Bottom, theColumnRangeInfo.Right), New Size(widthPageInPixel, heightPageInPixel))
                theListOfimages.Add(theMetaFile)

                leftColumBound = theColumnRangeInfo.Right + 1

                If leftColumBound > GetNoOfColcOfGrid() Then
                    leftColumBound = 0
                    topRowBound = theRowRangeInfo.Bottom + 1

                End If

            End While

            g.Dispose()

            Return theListOfimages

        End Function

        ''' <summary>
        ''' Adds columns from max(1, startOnColumn) while the total width from startOnColumn to i,
        ''' plus the row header width when not starting at 0, stays below maxWidth. Example: widths
        ''' 30, 100, 100, 100 for columns 0 to 3 and maxWidth 250 give 130, then 230, then 330 and
        ''' return columns 0 to 2. At least one column is always returned, even when it is wider
        ''' than the page.
        ''' </summary>
        Public Function FitColumnsToPage(ByVal startOnColumn As Integer, ByVal maxWidth As Integer) As GridRangeInfo
            Dim widthHeaderRowBefore As Integer = 0
            Dim i As Integer
            Dim start As Integer = 1

            Dim returnEndingColumn As Integer

            'Search for a Header
            If Not startOnColumn = 0 Then
                widthHeaderRowBefore = _grid.Model.ColWidths.GetTotal(ROW_FIRST_HEADER, ROW_FIRST_HEADER)
            Else
                widthHeaderRowBefore = 0
            End If
            If startOnColumn > start Then start = startOnColumn
            returnEndingColumn = start

            For i = start To _grid.Model.ColCount

                If _grid.Model.ColWidths.GetTotal(startOnColumn, i) + widthHeaderRowBefore >= maxWidth Then Exit For
                returnEndingColumn = i

            Next i

            Return GridRangeInfo.Cols(startOnColumn, returnEndingColumn)

        End Function

        ''' <summary>
        ''' Same fitting for rows, but the height of all header rows is always added. At least one
        ''' row is returned even when it alone exceeds maxHeight.
        ''' </summary>
        Public Function FitRowsToPage(ByVal startOnRow As Integer, ByVal maxHeight As Integer) As GridRangeInfo
            'Search for a column header
            Dim headerHeight As Integer = _grid.Model.RowHeights.GetTotal(ROW_FIRST_HEADER, _grid.Model.Rows.HeaderCount - 1)

            Dim start As Integer = 1

            Dim returnEndingRow As Integer

            If startOnRow > start Then start = startOnRow
            returnEndingRow = start
            Dim i As Integer
            For i = start To _grid.Model.RowCount

                If _grid.Model.RowHeights.GetTotal(startOnRow, i) + headerHeight >= maxHeight Then Exit For
                returnEndingRow = i

            Next i

            Return GridRangeInfo.Rows(startOnRow, returnEndingRow)

        End Function
#End Region

#Region "Others"
        ''' <summary>
        ''' When the flag is set, a column dragged down to zero width is given width 5 so it stays
        ''' visible and can be grabbed again.
        ''' </summary>
        Private Sub ResizingColumnsEventHandler(ByVal sender As Object, ByVal e As GridResizingColumnsEventArgs)
            If _columnsResizePreventZeroSizeColumns Then
                If e.Width = 0 Then
                    e.Width = 5
                End If
            End If
        End Sub
#End Region


    End Class

End Namespace
