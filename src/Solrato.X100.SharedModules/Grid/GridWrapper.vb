' Wraps a Syncfusion GridControl and adds behavior that the bare control lacks. The constructor
' hooks the grid's paste, copy, column-resize and row-resize events, so the flags set through the
' properties take effect inside those handlers. Multi-column sorting copies each data row into a
' SortRow, sorts the copies, and writes each row's stored cell table back in the new order.
' _multiSortedCol and _sortDirection remember the last sort, so a later call without a column
' sorts that column again. The context-menu fields filled by AddCopyPasteMenu or
' GetContextMenuFrom are what ShowContextMenu displays. The copy routines build tab-separated text
' of the visible cells, and the metafile routines split the grid into page-sized tiles.
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Drawing
Imports System.ComponentModel

Imports System.Drawing.Imaging
Imports System.Drawing

Namespace Grid
	Public Class GridWrapper

		''' <summary>
		''' Signature of the optional error callback that the constructor stores in
		''' _errorHandlerCallback.
		''' </summary>
		Public Delegate Sub ErrorHandlerDelegate(ByVal message As String, ByVal e As Exception)
		Public Delegate Sub GridCellTextChangedEventHandler(ByVal sender As Object, ByVal row As Integer, ByVal col As Integer, ByVal text As String)

		''' <summary>
		''' Raised by FillDown once for each cell it writes, with the grid as sender and the written
		''' text.
		''' </summary>
		Public Event GridCellTextChanged As GridCellTextChangedEventHandler

		Private _grid As GridControl
		''' <summary>
		''' Read by ResizingColumnsEventHandler. The constructor sets it to False.
		''' </summary>
		Private _columnsResizeEnableAutoResizeOnDoubleClick As Boolean
		''' <summary>
		''' When True, ResizingColumnsEventHandler turns a requested width of 0 into 5.
		''' </summary>
		Private _columnsResizePreventZeroSizeColumns As Boolean
		''' <summary>
		''' Read by ResizingRowsEventHandler. The constructor sets it to True, so row resizing is
		''' blocked until a caller clears it.
		''' </summary>
		Private _preventRowHeightResize As Boolean
		''' <summary>
		''' When True, ClipboardPasteEventHandler sends pastes through FillDown.
		''' </summary>
		Private _cutPasteEnableFillDown As Boolean

		Private _errorHandlerCallback As ErrorHandlerDelegate

		''' <summary>
		''' Both brushes use the same two colors and differ only in gradient style.
		''' RemoveYellowishColorToneInHeaders applies this one to "Row Header" and the vertical one
		''' to "Header" and "Column Header".
		''' </summary>
		Private _cellHeaderInteriorHorizontalGradient As BrushInfo = New BrushInfo(CType(3, Syncfusion.Drawing.GradientStyle), System.Drawing.Color.FromArgb(203, 199, 184), System.Drawing.Color.FromArgb(236, 234, 230))
		Private _cellHeaderInteriorvERTICALGradient As BrushInfo = New BrushInfo(CType(4, Syncfusion.Drawing.GradientStyle), System.Drawing.Color.FromArgb(203, 199, 184), System.Drawing.Color.FromArgb(236, 234, 230))

		''' <summary>
		''' Starts as an empty menu, so ShowContextMenu has something to show before
		''' AddCopyPasteMenu is called.
		''' </summary>
		Private _theGridContextMenu As ContextMenu = New ContextMenu()
		''' <summary>
		''' When set, ShowContextMenu shows this strip instead of _theGridContextMenu.
		''' </summary>
		Private _theGridContextMenuStrip As ContextMenuStrip

		''' <summary>
		''' Set only by SetMultiColumnSortEnabled. While it is False, all three sort methods return
		''' without doing anything.
		''' </summary>
		Private _multiColSortEnabled As Boolean
		''' <summary>
		''' Column of the last sort, 0 until the first sort. MultiColumnSort uses it when it is
		''' called with col &lt;= 0.
		''' </summary>
		Private _multiSortedCol As Integer
		Private _sortDirection As ListSortDirection

		''' <summary>
		''' Snapshot of one data row for sorting: the values of columns 1..ColCount at list index
		''' col-1, the row's style, its stored cell table and its original row number. CompareTo
		''' orders rows by the sorted column and falls back to the original row number on ties, so
		''' ArrayList.Sort, which is not stable by itself, yields a deterministic order.
		''' </summary>
		Private Class SortRow : Implements IComparable


			Public ReadOnly Property Row() As GridStyleInfoStoreTable
				Get
					Return _row
				End Get
			End Property

			Public ReadOnly Property Values() As ArrayList
				Get
					Return _rowValues
				End Get
			End Property

			Public ReadOnly Property RowStyle() As GridStyleInfo
				Get
					Return _rowStyle
				End Get
			End Property

			Public ReadOnly Property RowNumber() As Integer
				Get
					Return Me._rowNumber
				End Get
			End Property


			Public Sub New(ByVal rowValues As ArrayList, ByVal styleInfo As GridStyleInfo, ByVal sortedCol As Integer, ByVal rowNumber As Integer, ByVal sortDirection As ListSortDirection, ByVal row As GridStyleInfoStoreTable)
				_rowValues = rowValues
				_rowNumber = rowNumber
				_sortedCol = sortedCol
				_sortDirection = sortDirection
				_rowStyle = styleInfo
				_row = row
			End Sub

			Private _rowValues As ArrayList
			Private _rowNumber As Integer
			Private _sortedCol As Integer
			Private _sortDirection As ListSortDirection
			Private _rowStyle As GridStyleInfo
			Private _row As GridStyleInfoStoreTable

			Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
				Dim rt As Integer
				Dim ret As Integer
				Dim sortedRow As ArrayList = CType(obj, SortRow).Values
				' _sortedCol is a 1-based grid column and the list starts at column 1, so column 3
				' is read from index 2.
				Dim leftValue As Object = _rowValues(_sortedCol - 1)
				Dim rightValue As Object = sortedRow(_sortedCol - 1)

				' A Double compared with a String counts as smaller, so numbers come before text
				' in ascending order. Because ret is flipped below for descending order, text
				' comes first in that case.
				If TypeOf leftValue Is Double AndAlso TypeOf rightValue Is String Then
					ret = -1
				ElseIf TypeOf leftValue Is String AndAlso TypeOf rightValue Is Double Then
					ret = 1
				Else
					' A Nothing value counts as larger than any value, so empty cells go to the
					' bottom in ascending order and to the top in descending order.
					If _rowValues(_sortedCol - 1) Is Nothing AndAlso sortedRow(_sortedCol - 1) Is Nothing Then
						ret = 0
					ElseIf _rowValues(_sortedCol - 1) Is Nothing Then
						ret = 1
					ElseIf sortedRow(_sortedCol - 1) Is Nothing Then
						ret = -1
					Else
						' In every other case the left value must implement IComparable and accept
						' the right value's type. Mixed types other than Double/String go straight
						' to this call.
						ret = CType(_rowValues(_sortedCol - 1), IComparable).CompareTo(sortedRow(_sortedCol - 1))
					End If
				End If

				' On a tie, the original row numbers are compared in ascending order and are never
				' flipped. Rows 5 and 7 with equal keys therefore stay 5 before 7 in both
				' directions.
				If ret <> 0 Then
					If _sortDirection = ListSortDirection.Ascending Then
						rt = ret
					Else
						rt = ret * (-1)
					End If
				Else
					rt = _rowNumber.CompareTo(CType(obj, SortRow).RowNumber)
				End If
				Return rt
			End Function
		End Class

		''' <summary>
		''' The AllowAppend assignments set flag values 512 and 1024 in the grid's ClipboardFlags.
		''' The four handlers are attached to the grid passed here. Assigning the Grid property
		''' later replaces only the _grid reference, so the handlers stay on this grid.
		''' </summary>
		Public Sub New(ByVal grid As GridControl, Optional ByVal errorHandler As ErrorHandlerDelegate = Nothing)
			Me._grid = grid
			Me._errorHandlerCallback = errorHandler
			Me._columnsResizeEnableAutoResizeOnDoubleClick = False
			Me._columnsResizePreventZeroSizeColumns = False
			Me._preventRowHeightResize = True
			Me._cutPasteEnableFillDown = False
			Me.AllowAppendRowsDuringPaste = False
			Me.AllowAppendColsDuringPaste = False

			AddHandler _grid.ClipboardPaste, AddressOf Me.ClipboardPasteEventHandler
			AddHandler _grid.ResizingColumns, AddressOf Me.ResizingColumnsEventHandler
			AddHandler _grid.ResizingRows, AddressOf Me.ResizingRowsEventHandler
			AddHandler _grid.ClipboardCopy, AddressOf GridClipboardCopy
		End Sub

		''' <summary>
		''' Set this property to true to prevent any hidden columns to be shown when 
		''' the border between two columns is double clicked.
		''' </summary>
		Public WriteOnly Property PreventHiddenColumsFromShowingOnDoubleClick() As Boolean
			Set(ByVal value As Boolean)
				' Setting True twice attaches ColsHiding twice, and each False detaches one copy.
				' The handler goes on whatever grid Grid returns at that moment.
				If value Then
					AddHandler Me.Grid.ColsHiding, AddressOf Me.ColsHiding
				Else
					RemoveHandler Me.Grid.ColsHiding, AddressOf Me.ColsHiding
				End If
			End Set
		End Property

		''' <summary>
		''' The setter only swaps the reference. Event handlers and menus already attached stay with
		''' the previous grid.
		''' </summary>
		Public Property Grid() As GridControl
			Get
				Return _grid
			End Get
			Set(ByVal Value As GridControl)
				_grid = Value
			End Set
		End Property

		Public Property ColumnsResizeEnableAutoResizeOnDoubleClick() As Boolean
			Get
				Return _columnsResizeEnableAutoResizeOnDoubleClick
			End Get
			Set(ByVal Value As Boolean)
				_columnsResizeEnableAutoResizeOnDoubleClick = Value
			End Set
		End Property

		Public Property ColumnsResizePreventZeroSizeColumns() As Boolean
			Get
				Return _columnsResizePreventZeroSizeColumns
			End Get
			Set(ByVal Value As Boolean)
				_columnsResizePreventZeroSizeColumns = Value
			End Set
		End Property

		Public Property PreventRowHeightResize() As Boolean
			Get
				Return _preventRowHeightResize
			End Get
			Set(ByVal Value As Boolean)
				_preventRowHeightResize = Value
			End Set
		End Property

		Public Property CutPasteEnableFillDown() As Boolean
			Get
				Return _cutPasteEnableFillDown
			End Get
			Set(ByVal Value As Boolean)
				_cutPasteEnableFillDown = Value
			End Set
		End Property

		Public Property AllowedCellSelection() As GridSelectionFlags
			Get
				Return _grid.Model.Options.AllowSelection
			End Get
			Set(ByVal Value As GridSelectionFlags)
				_grid.Model.Options.AllowSelection = Value
			End Set
		End Property

		Public Property UsedMouseButtonsForCellSelection() As System.Windows.Forms.MouseButtons
			Get
				Return _grid.Model.Options.SelectCellsMouseButtonsMask
			End Get
			Set(ByVal Value As System.Windows.Forms.MouseButtons)
				_grid.Model.Options.SelectCellsMouseButtonsMask = Value
			End Set
		End Property

		Public Property AllowAppendRowsDuringPaste() As Boolean
			Get
				' Appending is reported as allowed when flag value 512 is clear.
				Return (_grid.Model.CutPaste.ClipboardFlags And CType(512, GridClipboardFlags)) = 0
			End Get
			Set(ByVal Value As Boolean)
				If Value = True Then
					'allow
					If ((_grid.Model.CutPaste.ClipboardFlags And CType(512, GridClipboardFlags)) > 0) Then
						_grid.Model.CutPaste.ClipboardFlags = _grid.Model.CutPaste.ClipboardFlags - CType(512, GridClipboardFlags)
					End If
				Else
					'disallow
					_grid.Model.CutPaste.ClipboardFlags = _grid.Model.CutPaste.ClipboardFlags Or CType(512, GridClipboardFlags)
				End If
			End Set
		End Property

		Public Property AllowAppendColsDuringPaste() As Boolean
			Get
				' Same pattern as AllowAppendRowsDuringPaste, using flag value 1024.
				Return (_grid.Model.CutPaste.ClipboardFlags And CType(1024, GridClipboardFlags)) = 0
			End Get
			Set(ByVal Value As Boolean)
				If Value = True Then
					'allow
					If ((_grid.Model.CutPaste.ClipboardFlags And CType(1024, GridClipboardFlags)) > 0) Then
						_grid.Model.CutPaste.ClipboardFlags = _grid.Model.CutPaste.ClipboardFlags - CType(1024, GridClipboardFlags)
					End If
				Else
					'disallow
					_grid.Model.CutPaste.ClipboardFlags = _grid.Model.CutPaste.ClipboardFlags Or CType(1024, GridClipboardFlags)
				End If
			End Set
		End Property

#Region "multicolumn sorting"

		''' <summary>
		''' enable/disables the mutlicolumn sorting. If enabled the user can shift+left-click columnheaders to activate the multicolumsorting.
		''' </summary>
		''' <param name="enabled">new state of the sorting</param>
		''' <remarks></remarks>
		Public Sub SetMultiColumnSortEnabled(ByVal enabled As Boolean)
			' Enabling registers the "SortColumnHeader" cell model that MultiColumnSortInternal
			' assigns to the sorted column's header cell. Disabling removes that model again.
			_multiColSortEnabled = enabled
			If _multiColSortEnabled Then
				_grid.CellModels.Add("SortColumnHeader", New GridSortColumnHeaderCellModel(_grid.Model))
			Else
				_grid.CellModels.Remove("SortColumnHeader")
			End If
		End Sub

		''' <summary>
		''' multi-column-sort this grid
		''' </summary>
		''' <param name="useSameDirection">when true the headercell on which col the sorting should be applied is not changed</param>
		''' <param name="col">the column according to which this column should be sorted</param>
		''' <param name="userDefinedDirection">overwrite automatic/current soringdirection</param>
		''' <remarks></remarks>
		Public Sub MultiColumnSort(Optional ByVal useSameDirection As Boolean = False, Optional ByVal col As Integer = -1, Optional ByVal userDefinedDirection As ListSortDirection = ListSortDirection.Ascending)
			' Picks the column and direction, then leaves the work to MultiColumnSortInternal.
			' With the default Ascending argument, the direction toggles on each call. A column
			' with no tag sorts Ascending first, then Descending because the tag holds 0
			' (Ascending), then Ascending again. Passing Descending skips the toggle, while an
			' explicit Ascending cannot be told apart from the default and still toggles.
			If _multiColSortEnabled Then
				Dim sortCol As Integer
				Dim sortDirection As ListSortDirection

				If col <= 0 Then
					'take the last sorted direction
					If _multiSortedCol <= 0 Then Exit Sub
					sortCol = _multiSortedCol
				Else
					sortCol = col
				End If

				'when we have to stick to the last sort direction of the col
				If useSameDirection Then
					' Reads the direction stored in the Tag of the header cell at row
					' Rows.HeaderCount. Without a tag it uses Ascending.
					If _grid(_grid.Rows.HeaderCount, sortCol).HasTag Then
						sortDirection = CType(_grid(_grid.Rows.HeaderCount, sortCol).Tag, ListSortDirection)
					Else
						sortDirection = ListSortDirection.Ascending
					End If
				Else
					If userDefinedDirection = ListSortDirection.Ascending Then
						If _grid(_grid.Rows.HeaderCount, sortCol).HasTag Then
							If CType(_grid(_grid.Rows.HeaderCount, sortCol).Tag, Integer) = 0 Then
								sortDirection = ListSortDirection.Descending
							Else
								sortDirection = ListSortDirection.Ascending
							End If
						Else
							sortDirection = ListSortDirection.Ascending
						End If
					Else
						sortDirection = userDefinedDirection
					End If
				End If

				MultiColumnSortInternal(sortDirection, sortCol)

			End If
		End Sub

		''' <summary>
		''' multicolsort a grid (when there are multiple header rows.)
		''' </summary>
		''' <param name="sortHeaderRow">the headerrow the sorting has to be applied.</param>
		''' <param name="col">the column wished to be sorted</param>
		''' <remarks></remarks>
		Public Sub MultiColumnSortForMultipleHeaderRows(ByVal sortHeaderRow As Integer, Optional ByVal col As Integer = -1)
			' Unlike MultiColumnSort, this always toggles from the Tag of the given header row and
			' passes that row on, so the sort marker and Tag are written there.
			If _multiColSortEnabled Then
				Dim sortCol As Integer
				Dim sortDirection As ListSortDirection

				If col <= 0 Then
					'take the last sorted direction
					If _multiSortedCol <= 0 Then Exit Sub
					sortCol = _multiSortedCol
				Else
					sortCol = col
				End If

				If _grid(sortHeaderRow, sortCol).HasTag Then
					If CType(_grid(sortHeaderRow, sortCol).Tag, Integer) = 0 Then
						sortDirection = ListSortDirection.Descending
					Else
						sortDirection = ListSortDirection.Ascending
					End If
				Else
					sortDirection = ListSortDirection.Ascending
				End If

				MultiColumnSortInternal(sortDirection, sortCol, sortHeaderRow)

			End If
		End Sub

		''' <summary>
		''' ReadOnly is saved and cleared so that SetCells can write, then restored at the end. A
		''' positive col makes that column the current sort, resets every cell of headerRow to
		''' "Header" and marks the sorted column. Its Tag gets the direction that the next toggle
		''' reads. Rows Rows.HeaderCount + 1 through RowCount are sorted, for example rows
		''' 1..RowCount when HeaderCount is 0.
		''' </summary>
		Private Sub MultiColumnSortInternal(ByVal direction As ListSortDirection, Optional ByVal col As Integer = -1, Optional ByVal headerRow As Integer = 0)
			If _multiColSortEnabled Then
				Dim readonlyBack As Boolean = Me._grid.ReadOnly
				Dim startRow As Integer = _grid.Rows.HeaderCount + 1
				_grid.ReadOnly = False
				_grid.BeginUpdate()
				_grid.Focus()
				If col > 0 Then
					_multiSortedCol = col
					_sortDirection = direction

					For i As Integer = 0 To _grid.ColCount
						_grid(headerRow, i).CellType = "Header"
					Next i
					_grid(headerRow, _multiSortedCol).CellType = "SortColumnHeader"
					_grid(headerRow, _multiSortedCol).Tag = Me._sortDirection
				End If

				' Also runs when col is not positive, re-sorting the remembered column with the
				' remembered direction.
				If _multiSortedCol > 0 Then
					Dim sortRows As ArrayList = New ArrayList()
					Dim lineValues As ArrayList

					'put values in an array, and an other array for further swapping
					For row As Integer = startRow To _grid.RowCount
						lineValues = New ArrayList
						' Reuses the col parameter as the loop variable. The parameter's value is
						' no longer needed at this point.
						For col = 1 To _grid.ColCount
							lineValues.Add(_grid(row, col).CellValue)
						Next
						' Each snapshot gets the current sort column and direction, so every
						' comparison in the Sort call below uses the same key.
						sortRows.Add(New SortRow(lineValues, _grid.RowStyles(row), _multiSortedCol, row, _sortDirection, _grid.Rows.GetCells(row, row)))
					Next

					' Calls SortRow.CompareTo for each comparison.
					sortRows.Sort()

					'write array to grid
					For i As Integer = 1 To sortRows.Count
						lineValues = CType(sortRows(i - 1), SortRow).Values
						Dim sortRow As SortRow = CType(sortRows(i - 1), SortRow)
						' Writes the row's whole stored cell table, so styles move with the
						' values. The i-th sorted snapshot lands at row i + startRow - 1, so with
						' startRow 1 the first one goes to row 1.
						_grid.Rows.SetCells(i + startRow - 1, sortRow.Row)
					Next
				End If
				_grid.Refresh()
				_grid.ReadOnly = readonlyBack
				_grid.EndUpdate()
			End If

		End Sub

#End Region

		''' <summary>
		''' Adds the enabled entries in a fixed order: Copy, Paste, Cut, then a separator followed
		''' by Delete, then Copy Table. The separator appears only together with Delete. Items that
		''' are not enabled are created but never added. The menu passed in becomes the one
		''' ShowContextMenu uses.
		''' </summary>
		Public Sub AddCopyPasteMenu(ByVal theGridContexMenu As ContextMenu, ByVal copyEnabled As Boolean, ByVal pasteEnabled As Boolean, ByVal cutEnabled As Boolean, ByVal deleteEnabled As Boolean, ByVal copyTableEnabled As Boolean)


			Dim menuItemCut As MenuItem = New MenuItem()
			Dim menuItemCopy As MenuItem = New MenuItem()
			Dim menuItemPaste As MenuItem = New MenuItem()
			Dim menuSpace As MenuItem = New MenuItem()
			Dim menuItemDelete As MenuItem = New MenuItem()
			Dim menuItemCopyTable As MenuItem = New MenuItem()
			menuItemCut.Text = "Cu&t"
			menuItemCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX

			menuItemCopy.Text = "&Copy"
			menuItemCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC

			menuItemPaste.Text = "&Paste"
			menuItemPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV

			menuItemDelete.Text = "Delete..."
			menuItemCopyTable.Text = "Copy Table"

			If copyEnabled Then
				AddHandler menuItemCopy.Click, AddressOf CopyMenuItem_Click
				theGridContexMenu.MenuItems.Add(menuItemCopy)
			End If
			If pasteEnabled Then
				AddHandler menuItemPaste.Click, AddressOf PasteMenuItem_Click
				theGridContexMenu.MenuItems.Add(menuItemPaste)
			End If
			If cutEnabled Then
				AddHandler menuItemCut.Click, AddressOf CutMenuItem_Click
				theGridContexMenu.MenuItems.Add(menuItemCut)
			End If

			If deleteEnabled Then
				AddHandler menuItemDelete.Click, AddressOf DeleteMenuItem_Click
				theGridContexMenu.MenuItems.Add("-")
				theGridContexMenu.MenuItems.Add(menuItemDelete)
			End If
			If copyTableEnabled Then
				AddHandler menuItemCopyTable.Click, AddressOf CopyTableMenuItem_Click
				theGridContexMenu.MenuItems.Add(menuItemCopyTable)
			End If

			_theGridContextMenu = theGridContexMenu

		End Sub

		''' <summary>
		''' The same entries on a ContextMenuStrip: each runs the entry AddCopyPasteMenu makes.
		''' </summary>
		Public Sub AddCopyPasteMenu(ByVal theGridContexMenu As ContextMenuStrip, ByVal copyEnabled As Boolean, ByVal pasteEnabled As Boolean, ByVal cutEnabled As Boolean, ByVal deleteEnabled As Boolean, ByVal copyTableEnabled As Boolean)
			' Builds a temporary ContextMenu through the other overload and mirrors each entry on
			' the strip as a text item. Clicking a mirrored item calls PerformClick on the hidden
			' MenuItem, so both overloads share the same handlers. The shortcuts are not carried
			' over, and the inner call also leaves the temporary menu in _theGridContextMenu.
			Dim menu As New ContextMenu()
			AddCopyPasteMenu(menu, copyEnabled, pasteEnabled, cutEnabled, deleteEnabled, copyTableEnabled)
			For Each item As MenuItem In menu.MenuItems
				' A separate local per entry, so each lambda clicks its own item.
				Dim source As MenuItem = item
				If item.Text = "-" Then
					theGridContexMenu.Items.Add(New ToolStripSeparator())
				Else
					theGridContexMenu.Items.Add(item.Text, Nothing, Sub(s, a) source.PerformClick())
				End If
			Next
			_theGridContextMenuStrip = theGridContexMenu
		End Sub

		''' <summary>
		''' Takes over the context menu of another wrapper of the grid (none when it is Nothing).
		''' </summary>
		Public Sub GetContextMenuFrom(ByVal wrapper As GridWrapper)
			' Copies both references, so the two wrappers share the same menu objects. Passing
			' Nothing leaves the current menus unchanged.
			If wrapper IsNot Nothing Then _theGridContextMenu = wrapper._theGridContextMenu : _theGridContextMenuStrip = wrapper._theGridContextMenuStrip
		End Sub

		''' <summary>
		''' Acts only on the right mouse button and shows the menu at the click point, relative to
		''' the control that raised the event. The strip is preferred when one is set. A sender that
		''' is not a GridControlBase makes the CType throw.
		''' </summary>
		Public Sub ShowContextMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
			Dim curCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell
			Dim row, col As Integer
			If e.Button = System.Windows.Forms.MouseButtons.Right Then
				curCell = _grid.CurrentCell
				Dim clientPoint As New System.Drawing.Point(e.X, e.Y)
				Dim theGridControl As System.Windows.Forms.Control
				Dim theGridControlBase As GridControlBase = CType(sender, GridControlBase)

				' A Nothing sender falls back to the control of the current cell's renderer.
				If theGridControlBase Is Nothing Then
					theGridControl = curCell.Renderer.Control
					row = curCell.RowIndex
					col = curCell.ColIndex
				Else
					theGridControl = theGridControlBase
					theGridControlBase.PointToRowCol(clientPoint, row, col, -1)
				End If
				If _theGridContextMenuStrip IsNot Nothing Then _theGridContextMenuStrip.Show(theGridControl, clientPoint) Else _theGridContextMenu.Show(theGridControl, clientPoint)
			End If
		End Sub

		Private Sub CutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
			_grid.CutPaste.Cut()
		End Sub

		Private Sub CopyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
			' Copies the active selection as the tab-separated text built by ClipboardCopy.
			ClipboardCopy(False)
		End Sub

		Private Sub ColsHiding(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColHidingEventArgs)
			' Cancels the change whenever the first entry of e.Values is False and lets it through
			' otherwise.
			If Not e.Values(0) Then
				e.Cancel = True
			End If
		End Sub

		Private Sub PasteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
			' Pasting raises the grid's ClipboardPaste event, so fill-down applies here too when
			' it is enabled.
			_grid.CutPaste.Paste()
		End Sub

		Private Sub DeleteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim ranges As GridRangeInfoList = Nothing
			' Clears every range the grid reports as selected.
			_grid.Selections.GetSelectedRanges(ranges, True)
			_grid.ClearCells(ranges, True)
		End Sub

		Private Sub CopyTableMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
			ClipboardCopy(True)
		End Sub

		''' <summary>
		''' Copy the full table or only the selection to the clipboard
		''' </summary>
		''' <param name="fulltable"></param>
		Public Sub ClipboardCopy(ByVal fulltable As Boolean)
			' Builds text with a tab between cells and a NewLine after each row, then puts it on
			' the clipboard. Hidden rows, hidden columns and columns of zero width are left out
			' entirely, so no empty tab marks their place. A full-table copy starts at row 0 and
			' column 0, so the headers are included. An empty range leaves the clipboard
			' untouched.
			Dim rng As GridRangeInfo
			Dim firstCell As Boolean
			Dim totalValue As String = ""
			Dim val As String = ""

			If Not fulltable Then
				rng = _grid.Selections.Ranges.ActiveRange
				'Check if extra columns have to be copied.
				rng = rng.ExpandRange(0, 0, _grid.RowCount, _grid.ColCount)
			Else
				rng = New GridRangeInfo()
				rng = CreateCellRange(0, 0, _grid.RowCount, _grid.ColCount)
			End If

			If Not rng.IsEmpty Then
				For i As Integer = rng.Top To rng.Bottom
					If Not _grid.Rows.Hidden(i) Then
						firstCell = True
						For j As Integer = rng.Left To rng.Right

							If Not _grid.Cols.Hidden(j) And _grid.ColWidths(j) > 0 Then
								'only do this for the cells that are showed in the grid
								If Not firstCell Then
									totalValue = totalValue + vbTab
								Else
									firstCell = False
								End If

								val = _grid(i, j).FormattedText

								' A checkbox with a value becomes "Yes" or "No" instead of its
								' formatted text. A value that cannot be converted to Boolean
								' gives "No". A non-empty description is appended, so True with
								' description "x" gives "Yes, x".
								If _grid(i, j).CellType = "CheckBox" And Not _grid(i, j).CellValue Is Nothing Then
									Try
										'take combined value of formattedtext and description
										If CType(_grid(i, j).CellValue, Boolean) Then val = "Yes" Else val = "No"
									Catch ex As Exception
										val = "No"
									End Try
									If Not (_grid(i, j).Description Is Nothing) AndAlso _grid(i, j).Description.Length > 0 Then
										val = val + ", " + _grid(i, j).Description
									End If
								End If

								' Line feeds inside a cell become spaces, so a multi-line cell
								' does not break the row structure of the copied text.
								val = val.Replace(vbLf, " ")

								totalValue += val
							End If

						Next
						' Every copied row ends with NewLine, including the last. Two visible rows
						' of two cells give "a<tab>b" NewLine "c<tab>d" NewLine.
						totalValue += Environment.NewLine
					End If
				Next
				Clipboard.SetDataObject(totalValue)
			End If
		End Sub

		Private Sub GridClipboardCopy(ByVal sender As Object, ByVal e As GridCutPasteEventArgs)

			'by setting the clipboardcopy mode cells to values to formatted text there will be a display problem with multiline gridcells
			ClipboardCopy(False)
			' Marks the event handled so the grid does not also copy with its own format.
			e.Handled = True

		End Sub

		'Create a meta file for the objectrange
		Public Function CreateMetafile(ByVal range As GridRangeInfo, ByVal imgSize As Size) As Metafile
			' Draws the given cell range into a new metafile of imgSize pixels. The margins are
			' the total width of the columns left of the range and the total height of the rows
			' above it; they place GridBounds so drawing starts at the range. GridBounds is reset
			' afterward. TopRowIndex and LeftColIndex are left at the range, so the grid stays
			' scrolled there.
			Dim xLeftMargin As Integer = _grid.Model.ColWidths.GetTotal(0, range.Left - 1)
			Dim yTopMargin As Integer = _grid.Model.RowHeights.GetTotal(0, range.Top - 1)
			Dim rowHeaderWidth As Integer
			Dim colHeaderHeight As Integer
			Dim pageWidth As Integer
			Dim pageHeight As Integer
			Dim g As Graphics
			Dim hdc As IntPtr
			Dim rs As Metafile

			' Ranges that do not start at row 0 add the height of rows 0..HeaderCount, so the
			' column headers repeat on every page below the first.
			If range.Top > 0 Then
				'Defines the buttom height of the column headers we want to print on every single metafile
				colHeaderHeight = _grid.Model.RowHeights.GetTotal(0, _grid.Model.Rows.HeaderCount)
			Else
				colHeaderHeight = 0
			End If
			' The row-header width is added only when column 0 is visible and the range does not
			' already start at column 0. For columns 4..6 with a visible column 0, the page width
			' is the widths of 4..6 plus the width of column 0.
			If Not _grid.Model.Cols.Hidden(0) And range.Left > 0 Then
				'Defines the width of the Row header width
				rowHeaderWidth = _grid.Model.ColWidths.GetTotal(0, 0)
			Else
				rowHeaderWidth = 0
			End If
			pageWidth = _grid.Model.ColWidths.GetTotal(range.Left, range.Right) + rowHeaderWidth
			pageHeight = _grid.Model.RowHeights.GetTotal(range.Top, range.Bottom) + colHeaderHeight

			g = _grid.CreateGraphics()
			hdc = g.GetHdc()

			Dim frameUnit As MetafileFrameUnit = MetafileFrameUnit.Pixel
			' The screen graphics only serve as the reference device. The frame is imgSize in
			' pixels, and the HDC is released right after the metafile is created.
			rs = New Metafile(hdc, New Rectangle(0, 0, imgSize.Width, imgSize.Height), frameUnit)
			g.ReleaseHdc(hdc)
			g.Dispose()

			Dim rect As System.Drawing.Rectangle = New Rectangle(0, 0, pageWidth, pageHeight)

			_grid.GridBounds = New Rectangle(xLeftMargin, yTopMargin, pageWidth, pageHeight)

			_grid.TopRowIndex = range.Top
			_grid.LeftColIndex = range.Left

			' Drawing through a Graphics made from the metafile records into it. Disposing g below
			' ends the recording before the metafile is returned.
			g = Graphics.FromImage(rs)
			g.PageUnit = GraphicsUnit.Pixel
			_grid.DrawGrid(g, rect, False)

			g.Dispose()
			_grid.ResetGridBounds()

			Return rs
		End Function

		'Creates an array of metafiles for the complete grid
		Public Function CreateMetafiles(ByVal objectWidth As Integer, ByVal objectHeight As Integer) As ArrayList
			Dim currentColumn As Integer = 0
			Dim currentRow As Integer = 0
			Dim AllPages As ArrayList = New ArrayList()
			Dim g As Graphics
			Dim pageWidth As Integer
			Dim pageHeight As Integer
			Dim rangeCols As GridRangeInfo
			Dim rangeRows As GridRangeInfo
			Dim currentMetafile As Metafile

			g = _grid.CreateGraphics()
			pageWidth = CInt(System.Math.Floor(g.DpiX / 2.54 * (objectWidth / 100)))
			pageHeight = CInt(System.Math.Floor(g.DpiY / 2.54 * (objectHeight / 100)))

			' The loop always advances, because each fitted band ends at or after its start column
			' or row.
			While currentRow <= _grid.RowCount AndAlso currentColumn <= _grid.ColCount
				rangeCols = FitColumnsToPage(currentColumn, pageWidth)
				rangeRows = FitRowsToPage(currentRow, pageHeight)
				currentMetafile = CreateMetafile(GridRangeInfo.Cells(currentRow, currentColumn, rangeRows.Bottom, rangeCols.Right), New Size(pageWidth, pageHeight))
				AllPages.Add(currentMetafile)
				currentColumn = rangeCols.Right + 1
				' Once the last column band is done, the row band moves down and the columns start
				' over at 0.
				If currentColumn > _grid.ColCount Then
					currentColumn = 0
					currentRow = rangeRows.Bottom + 1
				End If
			End While
			g.Dispose()
			Return AllPages
		End Function

		''' <summary>
		''' Returns the columns from startOnColumn that fit in maxWidth, counting the row-header
		''' width only when starting after column 0, as CreateMetafile does. At least one column is
		''' always returned, even one wider than the page. With widths 30, 100, 100, 100 for columns
		''' 0..3 and maxWidth 250, the totals 130 and 230 fit and 330 does not, so the result is
		''' columns 0..2.
		''' </summary>
		Public Function FitColumnsToPage(ByVal startOnColumn As Integer, ByVal maxWidth As Integer) As GridRangeInfo
			Dim rowHeaderWidth As Integer
			If startOnColumn = 0 Then rowHeaderWidth = 0 Else rowHeaderWidth = _grid.Model.ColWidths.GetTotal(0, 0)
			Dim startColumn As Integer = 1
			If startOnColumn > startColumn Then startColumn = startOnColumn

			Dim lastColumn As Integer = startColumn
			For col As Integer = startColumn To _grid.Model.ColCount
				' Uses >=, so columns that exactly fill maxWidth already end the band.
				If (_grid.Model.ColWidths.GetTotal(startOnColumn, col) + rowHeaderWidth) >= maxWidth Then Exit For
				lastColumn = col
			Next

			Return GridRangeInfo.Cols(startOnColumn, lastColumn)
		End Function

		''' <summary>
		''' Same fitting as FitColumnsToPage, applied to rows. The height of header rows
		''' 0..HeaderCount is counted only when the band starts after row 0.
		''' </summary>
		Public Function FitRowsToPage(ByVal startOnRow As Integer, ByVal maxHeight As Integer) As GridRangeInfo
			Dim colHeaderHeight As Integer
			Dim startRow As Integer = 1
			If startOnRow > startRow Then startRow = startOnRow
			If startOnRow > 0 Then colHeaderHeight = _grid.Model.RowHeights.GetTotal(0, _grid.Model.Rows.HeaderCount) Else colHeaderHeight = 0

			Dim lastRow As Integer = startRow
			For row As Integer = startRow To _grid.Model.RowCount
				If (_grid.Model.RowHeights.GetTotal(startOnRow, row) + colHeaderHeight) >= maxHeight Then Exit For
				lastRow = row
			Next

			Return GridRangeInfo.Rows(startOnRow, lastRow)

		End Function

		Public Sub SetCellNumericalFormat(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal numericalFormat As String)
			_grid.Model(rowIndex, columnIndex).Format = numericalFormat
		End Sub

		Public Sub SetRowNumericalFormat(ByVal rowIndex As Integer, ByVal numericalFormat As String)
			_grid.Model.RowStyles(rowIndex).Format = numericalFormat
		End Sub

		Public Sub SetColumnNumericalFormat(ByVal columnIndex As Integer, ByVal numericalFormat As String)
			_grid.Model.ColStyles(columnIndex).Format = numericalFormat
		End Sub

		Public Shared Function CreateCellRange(ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer) As GridRangeInfo
			Return GridRangeInfo.Cells(top, left, bottom, right)
		End Function

		Public Sub SetBackgroundColor(ByVal col As System.Drawing.Color)
			_grid.Model.Properties.BackgroundColor = col
		End Sub

		Public Sub RemoveRow(ByVal row As Integer)
			' RemoveRange includes both ends, so this removes exactly one row.
			_grid.Model.Rows.RemoveRange(row, row)
		End Sub

		Public Sub RemoveRows(ByVal startRow As Integer, ByVal endRow As Integer)
			_grid.Model.Rows.RemoveRange(startRow, endRow)
		End Sub

		Public Sub RemoveColumn(ByVal col As Integer)
			_grid.Model.Cols.RemoveRange(col, col)
		End Sub

		Public Sub RemoveColumns(ByVal startCol As Integer, ByVal endCol As Integer)
			_grid.Model.Cols.RemoveRange(startCol, endCol)
		End Sub

		Public Sub SetCheckBoxOptions(ByVal valueWhenChecked As String, ByVal valueWhenUnchecked As String, ByVal valueWhenUnderemined As String, ByVal flatlook As Boolean)
			' Replaces the checkbox options of the table style. The three values are what
			' SetBaseStyleCheckBoxDefaultValue should match.
			_grid.TableStyle.CheckBoxOptions = New GridCheckBoxCellInfo(valueWhenChecked, valueWhenUnchecked, valueWhenUnderemined, flatlook)
		End Sub

		Public Sub SetCoveredCell(ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer, Optional ByVal cellText As String = Nothing)
			' The text, when given, is written to the top-left cell of the covered range. Passing
			' Nothing leaves any existing text in place.
			_grid.Model.CoveredRanges.Add(GridRangeInfo.Cells(top, left, bottom, right))
			If Not cellText Is Nothing Then
				_grid(top, left).Text = cellText
			End If
		End Sub

		Public Function ClearCellsInGrid(ByVal onlyText As Boolean) As Boolean
			' Works on the whole grid. The flag is negated before it reaches ClearCells, so
			' onlyText True passes False.
			Return _grid.ClearCells(_grid.GridCellsRange, Not onlyText)
		End Function

		Public Sub DisableDragNDrop()
			' Clears only bit value 4 of ControllerOptions and keeps the other options.
			_grid.ControllerOptions = _grid.ControllerOptions And Not CType(4, GridControllerOptions)
		End Sub

		Public Sub HideCurrentCellSelectionBorder()
			_grid.ShowCurrentCellBorderBehavior = CType(1, GridShowCurrentCellBorder)
		End Sub

		Public Sub ResizeColumnsToFitContents(ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer, ByVal includeHeaders As Boolean, ByVal includeCoveredCells As Boolean)
			' Maps the two switches to resize-to-fit option values 5, 4 or 1. With both off, the
			' overload without options is used.
			If (includeHeaders And includeCoveredCells) Then
				_grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), CType(5, GridResizeToFitOptions))
			ElseIf includeHeaders Then
				_grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), CType(4, GridResizeToFitOptions))
			ElseIf includeCoveredCells Then
				_grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), CType(1, GridResizeToFitOptions))
			Else
				_grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right))
			End If
		End Sub

		Public Sub ResizeRowsToFitContents(ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer, ByVal includeHeaders As Boolean, ByVal includeCoveredCells As Boolean)
			If (includeHeaders And includeCoveredCells) Then
				_grid.RowHeights.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), CType(5, GridResizeToFitOptions))
			ElseIf includeHeaders Then
				_grid.RowHeights.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), CType(4, GridResizeToFitOptions))
			ElseIf includeCoveredCells Then
				_grid.RowHeights.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), CType(1, GridResizeToFitOptions))
			Else
				_grid.RowHeights.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right))
			End If
		End Sub

		Public Sub CreateBaseStyle(ByVal baseStyleName As String)
			Dim baseStyle As GridBaseStyle = New GridBaseStyle(baseStyleName, False)
		End Sub

		''' <summary>
		''' default used to set checked, unchecked or undefined
		''' </summary>
		''' <param name="baseStyleName">basestyle used to define checkbox</param>
		''' <param name="defaultValue">value, must be linked to the settings made by SetCheckBoxOptions</param>
		''' <remarks></remarks>
		Public Sub SetBaseStyleCheckBoxDefaultValue(ByVal baseStyleName As String, ByVal defaultValue As String)
			' The named style must already exist in BaseStylesMap. This and the following setters
			' change that base style, so every cell using it picks up the change.
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.CellValue = defaultValue
		End Sub

		''' <summary>
		''' defined if the basestyle checkbox can goto to undefined or not.
		''' </summary>
		''' <param name="baseStyleName">the basestyle to set the tristate.</param>
		''' <param name="useTristate">checkbox can be undefined.</param>
		''' <remarks></remarks>
		Public Sub SetBaseStyleCheckBoxTristate(ByVal baseStyleName As String, ByVal useTristate As Boolean)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.TriState = useTristate
		End Sub

		Public Sub SetBaseStyleWrapText(ByVal baseStyleName As String, ByVal enabled As Boolean)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.WrapText = enabled
		End Sub

		Public Sub SetBaseStyleTextColor(ByVal baseStyleName As String, ByVal col As System.Drawing.Color)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.TextColor = col
		End Sub

		Public Sub SetBaseStyleAutosize(ByVal baseStyleName As String, ByVal autoSize As Boolean)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.AutoSize = autoSize
		End Sub

		Public Sub SetBaseStyleEnabled(ByVal baseStyleName As String, ByVal enabled As Boolean)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.Enabled = enabled
		End Sub

		Public Sub SetBaseStyleReadOnly(ByVal baseStyleName As String, ByVal onlyread As Boolean)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.ReadOnly = onlyread
		End Sub

		Public Sub SetBaseStyleBackColor(ByVal baseStyleName As String, ByVal col As System.Drawing.Color)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.BackColor = col
		End Sub

		Public Sub SetBaseStyleTextAlignment(ByVal baseStyleName As String, ByVal textAlignment As GridTextAlign)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.TextAlign = textAlignment
		End Sub

		Public Sub SetBaseStyleHorizontalAlignment(ByVal baseStyleName As String, ByVal alignment As GridHorizontalAlignment)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.HorizontalAlignment = alignment
		End Sub

		Public Sub SetBaseStyleVerticalAlignment(ByVal baseStyleName As String, ByVal alignment As GridVerticalAlignment)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.VerticalAlignment = alignment
		End Sub

		Public Sub SetBaseStyleCellBorders(ByVal baseStyleName As String, ByVal border As GridBorderStyle)
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.Borders.All = New GridBorder(border)
		End Sub

		Public Sub SetBaseStyleCellType(ByVal baseStyleName As String, ByVal celltype As GridCellType)
			' An enum member that CellTypeAsString does not map yields an empty cell-type string.
			Me._grid.BaseStylesMap(baseStyleName).StyleInfo.CellType = CellTypeAsString(celltype)
		End Sub

		Public Sub SetCellType(ByVal row As Integer, ByVal col As Integer, ByVal celltype As GridCellType)
			_grid.Item(row, col).CellType = CellTypeAsString(celltype)
		End Sub

		Public Sub SetColumnCellType(ByVal col As Integer, ByVal cellType As GridCellType)
			_grid.ColStyles(col).CellType = CellTypeAsString(cellType)
		End Sub

		Public Sub SetRowCellType(ByVal row As Integer, ByVal cellType As GridCellType)
			_grid.RowStyles(row).CellType = CellTypeAsString(cellType)
		End Sub

		Public Sub HideDefaultHeaderRow(ByVal hide As Boolean)
			' Row 0 is the default column-header row.
			Me._grid.Rows.Hidden(0) = hide
		End Sub

		Public Sub HideDefaultHeaderColumn(ByVal hide As Boolean)
			' Column 0 is the default row-header column.
			Me._grid.Cols.Hidden(0) = hide
		End Sub

		Public Sub SetRowEnabled(ByVal row As Integer, ByVal enabled As Boolean)
			Me._grid.RowStyles(row).Enabled = enabled
		End Sub

		Public Sub SetRowReadOnly(ByVal row As Integer, ByVal onlyRead As Boolean)
			Me._grid.RowStyles(row).ReadOnly = onlyRead
		End Sub

		Public Sub SetColumnEnabled(ByVal col As Integer, ByVal enabled As Boolean)
			Me._grid.ColStyles(col).Enabled = enabled
		End Sub

		Public Sub SetColumnReadOnly(ByVal col As Integer, ByVal onlyRead As Boolean)
			Me._grid.ColStyles(col).ReadOnly = onlyRead
		End Sub

		Public Sub HiddenColumn(ByVal col As Integer, ByVal hide As Boolean)
			Me._grid.Cols.Hidden(col) = hide
		End Sub

		Public Sub HiddenRow(ByVal row As Integer, ByVal hide As Boolean)
			Me._grid.Rows.Hidden(row) = hide
		End Sub

		Public Sub BeginUpdate()
			Me._grid.BeginUpdate()
		End Sub

		''' <summary>
		''' Pairs with BeginUpdate. The extra Refresh is optional.
		''' </summary>
		Public Sub EndUpdate(ByVal doRefresh As Boolean)
			Me._grid.EndUpdate()
			If doRefresh Then
				Me._grid.Refresh()
			End If
		End Sub

		Public Sub AddRowToGridModel()
			' Grows the data store by one row, then resets the grid's volatile data so the new
			' count is shown.
			Me._grid.Model.Data.RowCount += 1
			Me._grid.ResetVolatileData()
		End Sub

		Public Sub AddColToGridModel()
			Me._grid.Model.Data.ColCount += 1
			Me._grid.ResetVolatileData()
		End Sub

		Public Sub SetWrapRow()
			Me._grid.Model.Options.WrapCellBehavior = CType(1, GridWrapCellBehavior)
		End Sub


		''' <summary>
		''' Set the direction the focus should be moved after pressing enter in a cell.
		''' </summary>
		''' <param name="direction"></param>
		Public Sub SetEnterKeyBehaviour(ByVal direction As Syncfusion.Windows.Forms.Grid.GridDirectionType)
			Me._grid.EnterKeyBehavior = direction
		End Sub

		''' <summary>
		''' Set the behaviour if a cell is resized.
		''' </summary>
		''' <param name="resizeOption">Sizing option to set. Multiple sizing options can be set by adding / chaining together gridResizeCellsBehavior types</param>
		''' <param name="applyOnRow">When true sizing option is applied on the rows of the grid.</param>
		''' <param name="applyOnCol">When true sizing option is applied on the columns of the grid.</param>
		''' <param name="reset">when true, sizing options are reset.</param>
		''' <remarks>original function SetResizeOption from X100 codebase.</remarks>
		Public Sub SetResizeOption(ByVal resizeOption As Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior, ByVal applyOnRow As Boolean, ByVal applyOnCol As Boolean, ByVal reset As Boolean)

			' None is assigned directly, since ORing it in would change nothing. Any other value
			' is ORed in, so options build up: current A plus B gives A|B. Reset clears only the
			' given bits, so A|B reset with B leaves A, and reset with None changes nothing. Rows
			' and columns are handled independently.
			If applyOnRow Then
				If Not reset Then
					If resizeOption = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.None Then
						Me._grid.ResizeRowsBehavior = resizeOption
					Else
						Me._grid.ResizeRowsBehavior = Me._grid.ResizeRowsBehavior Or resizeOption
					End If
				Else
					'desable the resize option for the row on applyonrow
					Me._grid.ResizeRowsBehavior = Me._grid.ResizeRowsBehavior And Not resizeOption
				End If

			End If
			If applyOnCol Then
				If Not reset Then
					If resizeOption = Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior.None Then
						Me._grid.ResizeColsBehavior = resizeOption
					Else
						Me._grid.ResizeColsBehavior = Me._grid.ResizeColsBehavior Or resizeOption
					End If
				Else
					'desable the resize option for the column on applyoncol
					Me._grid.ResizeColsBehavior = Me._grid.ResizeColsBehavior And Not resizeOption
				End If
			End If
		End Sub

		Public Sub AllowResizeColumnsInsideGrid()
			' Adds option value 4 to the column resize behavior without touching the row behavior
			' or the other column options.
			SetResizeOption(CType(4, Syncfusion.Windows.Forms.Grid.GridResizeCellsBehavior), False, True, False)
		End Sub

		''' <summary>
		''' Enables Currentcell selection to behave like Excel.
		''' </summary>
		Public Sub EnableExcelLikeGrid()
			Me._grid.ActivateCurrentCellBehavior = CType(4, Syncfusion.Windows.Forms.Grid.GridCellActivateAction)
			Me._grid.ExcelLikeCurrentCell = True
			Me._grid.ExcelLikeSelectionFrame = True
		End Sub

		''' <summary>
		''' Header rows do not scroll off the top of the grid.
		''' </summary>
		Public Sub FreezeHeaderRows()
			Me._grid.Rows.FrozenCount = Me._grid.Rows.HeaderCount
		End Sub

		''' <summary>
		''' When only text is present in the clipboard,
		''' paste will always be text only and
		''' bypass any other type in the clipboard.
		''' </summary>
		Public Sub ForceTextOnlyPasteWhenCopyingMultipleCells()
			' Replaces all clipboard flags with value 8. This also clears bits 512 and 1024, so
			' both AllowAppend properties read True afterward until they are set again.
			Me._grid.Model.CutPaste.ClipboardFlags = CType(8, GridClipboardFlags)
		End Sub

		''' <summary>
		''' Remove yellowish color tone from standard Syncfusion grid colors to less confuse the user.
		''' </summary>
		Public Sub RemoveYellowishColorToneInHeaders()
			Me._grid.BaseStylesMap("Header").StyleInfo.Interior = _cellHeaderInteriorvERTICALGradient
			Me._grid.BaseStylesMap("Row Header").StyleInfo.Interior = _cellHeaderInteriorHorizontalGradient
			Me._grid.BaseStylesMap("Column Header").StyleInfo.Interior = _cellHeaderInteriorvERTICALGradient
		End Sub

		''' <summary>
		''' Maps the enum to the cell-type names that the grid's cell models are registered under.
		''' Members not listed here, for example a value added to the enum later, give "".
		''' </summary>
		Private Function CellTypeAsString(ByVal celltype As GridCellType) As String
			Dim rt As String = ""
			Select Case celltype
				Case GridCellType.checkBoxCell
					rt = "CheckBox"
				Case GridCellType.comboBoxCell
					rt = "ComboBox"
				Case GridCellType.controlCell
					rt = "Control"
				Case GridCellType.formulaCell
					rt = "Formula"
				Case GridCellType.maskEditCell
					rt = "MaskEdit"
				Case GridCellType.numericUpDownCell
					rt = "NumericUpDown"
				Case GridCellType.progressBarCell
					rt = "ProgressBar"
				Case GridCellType.pushButtonCell
					rt = "PushButton"
				Case GridCellType.richTextCell
					rt = "RichText"
				Case GridCellType.sortColumnHeaderCell
					rt = "SortColumnHeader"
				Case GridCellType.staticCell
					rt = "Static"
				Case GridCellType.textBoxCell
					rt = "TextBox"
			End Select
			Return rt
		End Function

#Region "EventHandlers"

		Private Sub ClipboardPasteEventHandler(ByVal sender As Object, ByVal e As GridCutPasteEventArgs)
			' Without fill-down the handler does nothing and the grid pastes normally.
			If _cutPasteEnableFillDown Then
				FillDown(sender, e)
			End If
		End Sub

		''' <summary>
		''' Clipboard text is split on line feeds, with a trailing empty piece dropped, and the
		''' first line is split on tabs to count columns. Only a single value, one row by one
		''' column, is filled. It goes into every cell of every selected range, with the carriage
		''' return trimmed, for example "42" CR LF gives "42". Larger clipboard blocks are left to
		''' the grid's own paste.
		''' </summary>
		Private Sub FillDown(ByVal sender As Object, ByVal e As GridCutPasteEventArgs)
			Dim data As System.Windows.Forms.DataObject = CType(Clipboard.GetDataObject(), System.Windows.Forms.DataObject)
			If data.GetDataPresent(DataFormats.Text) Then
				Dim text As String = CStr(data.GetData(DataFormats.Text))
				Dim rows() As String = text.Split(New Char() {ControlChars.Lf})
				Dim numberOfRows As Integer = rows.GetLength(0)
				' Text ending in a line feed leaves an empty last piece, which is not counted as a
				' row.
				If numberOfRows > 0 And rows(numberOfRows - 1).Length = 0 Then
					numberOfRows = numberOfRows - 1
				End If
				Dim numberOfColumns As Integer = 0
				If numberOfRows > 0 Then numberOfColumns = rows(0).Split(New Char() {ControlChars.Tab}).GetLength(0)
				If numberOfRows = 1 And numberOfColumns = 1 Then
					' Checks e.RangeList for content, but the cells written are taken from
					' _grid.Selections.
					If Not (e.RangeList Is Nothing) Then
						If e.RangeList.Count > 0 Then
							_grid.BeginUpdate()
							Dim selectionEnum As System.Collections.IEnumerator = Nothing
							Try
								selectionEnum = _grid.Selections.GetEnumerator()
								While selectionEnum.MoveNext()
									Dim range As GridRangeInfo = CType(selectionEnum.Current, GridRangeInfo)
									For row As Integer = range.Top To range.Bottom
										For col As Integer = range.Left To range.Right
											' The copied cell value goes into every cell of
											' every selected range, and the change is reported
											' once per cell.
											_grid(row, col).Text = rows(0).TrimEnd(ControlChars.Cr)
											RaiseEvent GridCellTextChanged(_grid, row, col, rows(0).TrimEnd(ControlChars.Cr))
										Next
									Next
								End While
							Finally
								' Disposes the enumerator even if writing a cell throws, as For
								' Each would.
								If TypeOf (selectionEnum) Is IDisposable Then
									CType(selectionEnum, IDisposable).Dispose()
								End If
							End Try
							_grid.EndUpdate()
							_grid.Refresh()
							' Marks the paste handled with a result, so the grid does not paste
							' the clipboard again over the filled cells.
							e.Handled = True
							e.Result = True
						End If
					End If
				End If
			End If
		End Sub


		Private Sub ResizingColumnsEventHandler(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingColumnsEventArgs)
			If Me._columnsResizePreventZeroSizeColumns Then
				If (e.Width = 0) Then
					' A column dragged to width 0 keeps 5 pixels instead of disappearing.
					e.Width = 5
				End If
			End If
			If Me._columnsResizeEnableAutoResizeOnDoubleClick = True Then
				' For resize reason value 5, the affected columns are resized to fit with option
				' value 5. The grid's own resize is then canceled.
				If e.Reason = CType(5, GridResizeCellsReason) Then
					_grid.ColWidths.ResizeToFit(e.Columns, CType(5, GridResizeToFitOptions))
					e.Cancel = True
				End If
			End If
		End Sub

		Private Sub ResizingRowsEventHandler(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingRowsEventArgs)
			' Cancels every row resize while the flag is set, which is the default from the
			' constructor.
			If Me._preventRowHeightResize Then
				e.Cancel = True
			Else
				e.Cancel = False
			End If
		End Sub

#End Region

		Public Sub SelectRow(ByVal row As Integer)
			Dim rng As GridRangeInfo = New GridRangeInfo()
			rng = New GridRangeInfo()
			rng = GridRangeInfo.Row(row)
			' Selects the full range of the given row.
			Me._grid.Selections.SelectRange(rng, True)
		End Sub

		Public Sub ClearSelections()
			Me._grid.Selections.Clear()
		End Sub

	End Class
End Namespace
