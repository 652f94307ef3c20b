Imports System.Runtime.InteropServices
Imports AxBchartLib
Imports Solrato.Data.DataManagementBase.BChart5
imports Solrato.ExceptionManagement
imports Solrato.Data.DataManagementBase.Bdata2
Imports Syncfusion.XlsIO
Imports Syncfusion.Windows.Forms.Grid

Namespace ExportToExcel

	''' <summary>
	'''     Models a tab in a Microsoft Excel workbook.
	''' </summary>
	''' <remarks>
	''' </remarks>
	Public Class ExcelWorkSheet

		#Region "Construction"
		''' <summary>
		''' Friend, so sheets are only made through ExcelWorkBook.CreateWorkSheet. The cursor starts
		''' at cell (1, 1).
		''' </summary>
		Friend Sub New(ByVal workSheet As Syncfusion.XlsIO.IWorksheet)
			_myWorkSheet = workSheet
			_currentRow = 1
			_currentColumn = 1
		End Sub
		#End Region


		#Region "Properties"
		''' <summary>
		'''     The underlying SyncfusionWorksheet.
		''' <remarks>
		'''     Use with care in order not to bypass business logic, but allow deviation for 
		'''     customizations.
		''' </remarks>
		''' </summary>  
		Public ReadOnly Property SyncfusionWorksheet() As Syncfusion.XlsIO.IWorksheet
			get
				Return _myWorksheet
			end get
		End Property


		''' <summary>
		'''     The current row number. 
		''' </summary>  
		Public ReadOnly Property CurrentRowNumber() As Integer
			get
				Return _currentRow
			end get
		End Property

		''' <summary>
		'''     The current column number. 
		''' </summary>  
		Public ReadOnly Property CurrentColumnNumber() As Integer
			get
				Return _currentColumn
			end get
		End Property

		''' <summary>
		'''     The current cell, based on the current row and column number. 
		''' </summary>  
		Public ReadOnly Property CurrentCell() As ExcelCell
			get
				' Returns a new ExcelCell on each call, so a captured value does not follow later
				' cursor moves.
				Dim cell As New ExcelCell(_currentRow, _currentColumn)
				Return cell
			end get
		End Property

		''' <summary>
		'''     Changes the default position of the next item that will be inserted into the
		'''     worksheet. Note that VB cell indexes are one-based, such that cell(1, 1) designates a cell
		'''     at row 1 and column 1.
		''' </summary>
		''' <param name="newRow">The row index.</param>
		''' <param name="newColumn">The column index.</param>
		''' <remarks>
		''' </remarks>
		Public Sub SetCurrentCell (ByVal newRow As Integer, ByVal newColumn As Integer)
			'Never go back up the current row or column with this method 
			_currentRow = System.Math.Max(_currentRow, newRow)
			' Example: cursor (5, 3) and SetCurrentCell(2, 7) gives (5, 7). GotoNextRow,
			' InsertEmptyRows and InsertTabSeparatedText write the cursor fields directly instead.
			_currentColumn = System.Math.Max(_currentColumn, newColumn)
		End Sub
		#End Region


		#Region "Functions"
		''' <summary>
		'''     Inserts a new grid to the current cell location on the worksheet.
		''' </summary >
		''' <param name="grid">
		''' The gridtable to be inserted into the worksheet.
		''' </param>
		''' <param name="showHiddenRows">
		''' Should hidden rows be inserted into the worksheet? Default: False.
		''' </param>
		''' <param name="showHiddenColumns">
		''' Should hidden columns be inserted into the worksheet? Default: False.
		''' </param> 
		Public Sub InsertGrid (grid As GridControl, Optional showHiddenRows As Boolean = False, Optional showHiddenColumns As Boolean = False)
			InsertGrid (grid, CurrentCell, showHiddenRows, showHiddenColumns)
		End Sub

		''' <summary>
		'''     Inserts a new grid to the current cell location on the worksheet.
		''' </summary >
		''' <param name="dataBoundGrid">The gridtable to be inserted into the worksheet.</param>
		''' <param name="insertColumnDataAsText">The first column or row data inserted as text data.</param>
		''' <param name="columnHeaderForTextData">Column header name which is to be checked to insert data as text.</param> 
		Public Sub InsertGrid (dataBoundGrid As GridDataBoundGrid, Optional insertColumnDataAsText As Boolean = False, _
										Optional columnHeaderForTextData As String = "")
			InsertGrid (dataBoundGrid, CurrentCell, insertColumnDataAsText, columnHeaderForTextData)
		End Sub

		''' <summary>
		'''     Inserts a new grid to the specified cell location on the worksheet.
		''' </summary >
		''' <param name="grid">
		''' The gridtable to be inserted into the worksheet.
		''' </param>
		''' <param name="destinationLocation">
		''' The top left cell of the inserted table (Row and ColumnIndex).
		''' </param>
		''' <param name="showHiddenRows">
		''' Should hidden rows be inserted into the worksheet? Default: False.
		''' </param>
		''' <param name="showHiddenColumns">
		''' Should hidden columns be inserted into the worksheet? Default: False.
		''' </param>
		Public Sub InsertGrid (grid As GridControl, destinationLocation As ExcelCell, Optional showHiddenRows As Boolean = False _
										, Optional showHiddenColumns As Boolean = False)
			' Index 0 is included on both axes, so the grid's header row and header column are
			' exported too.
			InsertGrid (grid _
				   , Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells (0, 0, grid.RowCount, grid.ColCount) _
				   , destinationLocation _
				   , showHiddenRows _
				   , showHiddenColumns)
		End Sub 'InsertGrid

		''' <summary>
		'''     Inserts a new grid to the specified cell location on the worksheet.
		''' </summary >
		''' <param name="dataBoundGrid">The gridtable to be inserted into the worksheet.</param>
		''' <param name="destinationLocation">The top left cell of the inserted table (Row and ColumnIndex).</param>
		''' <param name="insertColumnDataAsText">The first column or row data inserted as text data.</param>
		''' <param name="columnHeaderForTextData">Column header name which is to be checked to insert data as text.</param>
		Public Sub InsertGrid (dataBoundGrid As GridDataBoundGrid, destinationLocation As ExcelCell, Optional insertColumnDataAsText As Boolean = False _
										, Optional columnHeaderForTextData As String = "")
			InsertGrid (dataBoundGrid _
				   , Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(0, 0, dataBoundGrid.Model.RowCount, dataBoundGrid.Model.ColCount) _
				   , destinationLocation _
				   , insertColumnDataAsText _
				   , columnHeaderForTextData)
		End Sub 'InsertGrid


		''' <summary>
		'''     Inserts a new grid to the specified cell location on the worksheet.
		''' </summary >
		''' <param name="grid">
		''' The gridtable to be inserted into the worksheet.
		''' </param>
		''' <param name="destinationLocation">
		''' The top left cell of the inserted table (Row and ColumnIndex).
		''' </param>
		''' <param name="showHiddenRows">
		''' Should hidden rows be inserted into the worksheet? Default: False.
		''' </param>
		''' <param name="showHiddenColumns">
		''' Should hidden columns be inserted into the worksheet? Default: False.
		''' </param>
		Public Sub InsertGrid (grid As GridControl, sourceRange As GridRangeInfo, destinationLocation As ExcelCell _
										, Optional showHiddenRows As Boolean = False, Optional showHiddenColumns As Boolean = False)
			' myRow and myCol count copied cells, not source indexes, so skipped hidden rows and
			' columns leave no gaps in the sheet.
			Dim myRow As Integer = 0
			Dim myCol As Integer

			For row As Integer = sourceRange.Top To sourceRange.Bottom
				If grid.HideRows.Item (row) = False Or showHiddenRows Then
					myCol = 0
					For col As Integer = sourceRange.Left To sourceRange.Right
						If grid.HideCols.Item (col) = False Or showHiddenColumns Then
							_myWorksheet.Range _
								   (destinationLocation.RowIndex + myRow _
									, destinationLocation.ColumnIndex + myCol).Value2 = grid.Item (row, col).CellValue

							myCol += 1
						End If
					Next
					myRow += 1
				End If
			Next

			' Leaves the cursor on the last written row, one column past the table. Example:
			' destination (1, 1) with 3 rows by 4 columns copied gives (3, 5). If no row is
			' copied, the row argument is one above the destination, and Math.Max keeps the old
			' row.
			SetCurrentCell (destinationLocation.RowIndex + myRow - 1, destinationLocation.ColumnIndex + myCol)
		End Sub 'InsertGrid


		''' <summary>
		'''     Inserts a new grid to the specified cell location on the worksheet.
		''' </summary >
		''' <param name="dataBoundGrid">The gridtable to be inserted into the worksheet.</param>
		''' <param name="destinationLocation">The top left cell of the inserted table (Row and ColumnIndex).</param>
		''' <param name="insertColumnDataAsText">The first column or row data inserted as text data.</param>
		''' <param name="columnHeaderForTextData">Column header name which is to be checked to insert data as text.</param>
		Public Sub InsertGrid (dataBoundGrid As GridDataBoundGrid, sourceRange As GridRangeInfo, _
									destinationLocation As ExcelCell, _
									Optional insertColumnDataAsText As Boolean = False, Optional columnHeaderForTextData As String = "")
			Dim firstTextDataLineNo As Integer = -1
			Dim myRow As Integer
			Dim myCol As Integer

			myRow = 0
			For row As Integer = sourceRange.Top To sourceRange.Bottom
				' Only hidden rows are skipped here. Hidden columns are exported.
				If dataBoundGrid.Model.Rows.Hidden (row) = False Then
					myCol = 0
					For col As Integer = sourceRange.Left To sourceRange.Right
						If insertColumnDataAsText Then
							' The text column is found by its header text in grid row 1. If
							' several headers match, later rows use the last match.
							If row = 1 And dataBoundGrid(row, col).Text = columnHeaderForTextData Then
								firstTextDataLineNo = col
							End If
							' The matching header cell is prefixed too, because it is checked
							' right after being found. Rows above row 1 never are.
							If col = firstTextDataLineNo Then
								' The leading apostrophe marks the value as text. Text is used
								' instead of CellValue so the displayed string is kept.
								_myWorkSheet.Range(destinationLocation.RowIndex + myRow _
								, destinationLocation.ColumnIndex + myCol).Value2 = "'" & dataBoundGrid(row, col).Text
							Else
								_myWorkSheet.Range(destinationLocation.RowIndex + myRow _
								, destinationLocation.ColumnIndex + myCol).Value2 = dataBoundGrid(row, col).CellValue
							End If
						Else
							_myWorkSheet.Range(destinationLocation.RowIndex + myRow _
								   , destinationLocation.ColumnIndex + myCol).Value2 = dataBoundGrid(row, col).CellValue
						End If
						myCol += 1
					Next
					myRow += 1
				End If
			Next

			' Same cursor rule as the GridControl overload: last written row, one column past the
			' table.
			SetCurrentCell (destinationLocation.RowIndex + myRow - 1, destinationLocation.ColumnIndex + myCol)
		End Sub 'InsertGrid

		''' <summary>
		'''     Inserts a new text line to the current cell location on the worksheet.
		'''		The current location will be irrelvant after this call - you always nead to call
		'''		GotoNextRow() to insert subsequent data.
		''' </summary >
		''' <param name="text">
		''' The text to be inserted.
		''' </param>
		Public Sub InsertText(text As String)
			InsertObject(text, CurrentCell)
		End Sub


		''' <summary>
		'''     Inserts a new text line to the specified cell location on the worksheet.
		'''		The current location will be irrelvant after this call - you always nead to call
		'''		GotoNextRow() to insert subsequent data.
		''' </summary >
		''' <param name="text">
		''' The text to be inserted.
		''' </param>
		''' <param name="destinationLocation">
		''' The cell (Row and ColumnIndex).
		''' </param>
		Public Sub InsertText(text As String, destinationLocation As ExcelCell)
			InsertObject(text, destinationLocation)
		End Sub


		''' <summary>
		'''     Inserts a new line of text at the current cell location. 
		'''		The insert location is moved to the beginning of the next row after the insert.
		''' </summary >
		''' <param name="text">
		''' The text to be inserted.
		''' </param>
		Public Sub InsertTextRow (text As String)
			InsertObject (text, CurrentCell)
			GotoNextRow
		End Sub

		''' <summary>
		'''     Inserts two new line of text at the current cell location. 
		'''		The insert location is moved to the beginning of the next row after the insert.
		''' </summary >
		Public Sub InsertTextRow (text1 As String, text2 As String)
			InsertObject (text1, CurrentCell)
			InsertObject (text2, CurrentCell)
			GotoNextRow
		End Sub

		''' <summary>
		'''     Inserts three new line of text at the current cell location. 
		'''		The insert location is moved to the beginning of the next row after the insert.
		''' </summary >
		Public Sub InsertTextRow (text1 As String, text2 As String, text3 As String)
			InsertObject (text1, CurrentCell)
			InsertObject (text2, CurrentCell)
			InsertObject (text3, CurrentCell)
			GotoNextRow
		End Sub

		''' <summary>
		'''     Inserts rows of text at the current cell location based on a string of line/columns 
		'''		feed separated values (TSV).
		'''		The insert location is moved to the beginning of the next row after the insert.
		''' </summary >
		Public Sub InsertTabSeparatedText (tabSeparatedText As String, _
										Optional insertColumnDataAsText As Boolean = False, Optional columnHeaderForTextData As String = "")
			' An empty string still yields one line with one empty field, which takes one row.
			Dim col As Integer = 0
			Dim firstColumnCount As Integer = 0
			Dim firstTextColumnPos As Integer = -1

			'Replace the Windows linebreak "\r\n" by the unix one "\n"
			tabSeparatedText = tabSeparatedText.Replace (ControlChars.CrLf, ControlChars.Lf)

			'Replace remaining carriage returns in the copied data by line feeds
			tabSeparatedText = tabSeparatedText.Replace (ControlChars.Cr, ControlChars.Lf)

			'Put all lines in a line array
			Dim lineArray As String() = tabSeparatedText.Split (New Char () {ControlChars.Lf})
			' After both replacements, CRLF, CR and LF all end a line. CRLF is replaced first so
			' it counts as one break, not two breaks with an empty row between. A trailing break
			' adds an empty last line that still takes a row.
			For Each line As String In lineArray
				'Split the line into column array 
				Dim columnArray As String() = line.Split (New Char () {ControlChars.Tab})

				If insertColumnDataAsText Then
					' firstColumnCount counts the lines seen so far. Only the first line is
					' searched for the header text.
					If firstColumnCount = 0 Then
						firstTextColumnPos = Array.IndexOf (columnArray, columnHeaderForTextData)
					End If

					' The header line itself is not prefixed. The bounds check skips lines too
					' short to reach the text column. If the header is not found, IndexOf gives -1
					' and nothing is prefixed.
					If firstColumnCount > 0 And firstTextColumnPos >= 0 And firstTextColumnPos < columnArray.Length Then
						columnArray(firstTextColumnPos) = "'" & columnArray(firstTextColumnPos)
					End If

					firstColumnCount += 1
				End If

				' col keeps only the last line's field count. ImportArray with False writes the
				' fields across the row, starting at the cursor.
				col = columnArray.Length
				' Insert the data at the right position starting with the first row
				_myWorksheet.ImportArray (columnArray, _currentRow, _currentColumn, False)
				' Example: three lines of four fields at (5, 1) fill rows 5 to 7. Afterwards the
				' cursor is (7, 5), and GotoNextRow is needed before the next insert.
				_currentRow += 1
			Next

			'Internally use current row as last row with data
			_currentRow -= 1
			'Move to last column with data
			_currentColumn += col
			'Use the GotoNextRow business method to move to the next row
		End Sub 'InsertTabSeparatedText


		''' <summary>
		'''     Inserts a new item to the current cell location on the worksheet.
		'''		The current location will be irrelvant after this call - you always nead to call
		'''		GotoNextRow() to insert subsequent data.
		''' </summary >
		''' <param name="value">
		''' The object (e.g. Double, DateTime, ...) to be inserted.
		''' </param>
		Public Sub InsertObject(value As Object)
			InsertObject(value, CurrentCell)
		End Sub

		''' <summary>
		'''     Inserts a new item to the specified cell location on the worksheet.
		'''		The current location will be irrelvant after this call - you always need to call
		'''		GotoNextRow() to insert subsequent data.
		''' </summary >
		''' <param name="value">
		''' The object (e.g. Double, DateTime, ...) to be inserted.
		''' </param>
		Public Sub InsertObject(value As Object, destinationLocation As ExcelCell)
			' The cursor moves to the next column on this row, or stays where it is if it is
			' already further on.
			_myWorkSheet(destinationLocation.RowIndex, destinationLocation.ColumnIndex).Value2 = value
			SetCurrentCell(destinationLocation.RowIndex, destinationLocation.ColumnIndex + 1)
		End Sub


		''' <summary>
		'''     Inserts a new chart (AxBchart) to the current cell location on the worksheet.
		''' </summary >
		''' <param name="chart">
		''' The chart to be inserted.
		''' </param>
		Public Sub InsertBChart (chart As AxBchartLib.AxBchart)
					InsertBChart (chart, CurrentCell)
		End Sub

		''' <summary>
		'''     Inserts a new chart (AxBchart) to the specified cell location on the worksheet.
		''' </summary >
		''' <param name="chart">
		''' The chart to be inserted.
		''' </param>
		''' <param name="destinationLocation">
		''' The top left cell of the inserted table (Row and ColumnIndex).
		''' </param>
		Public Sub InsertBChart(chart As AxBchartLib.AxBchart, destinationLocation As ExcelCell)
			' The default size is 20 rows by 15 columns from the corner. Example: corner (3, 1)
			' gives bottom right (23, 16).
			InsertBChart (chart, destinationLocation, New ExcelCell (destinationLocation.RowIndex + 20, destinationLocation.ColumnIndex + 15))
		End Sub

		''' <summary>
		'''     Inserts a new chart (AxBchart) to the specified cell rectangle on the worksheet.
		''' </summary >
		''' <param name="chart">
		''' The chart to be inserted.
		''' </param>
		''' <param name="topLeftPosition">
		''' The top left cell of the chart insertion rectangle (Row and ColumnIndex).
		''' </param>
		''' <param name="bottomRightPosition">
		''' The bottomRight cell of the chart insertion rectangle (Row and ColumnIndex).
		''' </param>
		Public Sub InsertBChart (chart As AxBchartLib.AxBchart, topLeftPosition As ExcelCell, bottomRightPosition As ExcelCell)
			Dim drawingSurface As System.Drawing.Graphics = Nothing
			Dim drawingsurfaceHandle As IntPtr
			Dim metafileHandle As Integer = Nothing
			Dim tempForm As Form = Nothing

			Try
				' The form only supplies a screen device context for cChartCreateMemEMF.
				tempForm = New Form
				drawingSurface = tempForm.CreateGraphics
				drawingsurfaceHandle = drawingSurface.GetHdc

				metafileHandle = cChartCreateMemEMF(chart.lChart, drawingsurfaceHandle.ToInt32, 2000, 2000)
				Dim metafileImage As Imaging.Metafile = New Imaging.Metafile(New IntPtr(metafileHandle), True)
				' The metafile image now owns the handle and deletes it when it is released.
				metafileHandle = Nothing

				InsertImage(metafileImage, topLeftPosition, bottomRightPosition)
			Finally
				' Nothing is 0 for an Integer, so deletion is skipped when no metafile handle is
				' left to delete.
				If Not metafileHandle = Nothing Then
					DeleteEnhMetaFile(metafileHandle)
				End If

				' GetHdc and ReleaseHdc come in pairs. The device context is released before the
				' Graphics is disposed.
				If Not drawingsurfaceHandle.Equals(IntPtr.Zero) Then
					drawingSurface.ReleaseHdc(drawingsurfaceHandle)
				End If
				If drawingSurface IsNot Nothing Then
					drawingSurface.Dispose()
					drawingSurface = Nothing
				End If
				If tempForm IsNot Nothing Then
					tempForm.Dispose()
				End If
			End Try
		End Sub

		''' <summary>
		'''     Inserts a new image (Image) to the specified cell location on the worksheet.
		''' </summary >
		''' <param name="image">
		''' The image to be inserted.
		''' </param>
		''' <param name="topLeftPosition">
		''' The top left cell of the chart insertion rectangle (Row and ColumnIndex).
		''' </param>
		''' <param name="bottomRightPosition">
		''' The bottomRight cell of the chart insertion rectangle (Row and ColumnIndex).
		''' </param>
		Public Sub InsertImage (image As System.Drawing.Image, topLeftPosition As ExcelCell, bottomRightPosition As ExcelCell)
			' The picture spans the cell rectangle between the two corner cells.
			_myWorkSheet.Pictures.AddPicture(topLeftPosition.RowIndex, topLeftPosition.ColumnIndex, bottomRightPosition.RowIndex, bottomRightPosition.ColumnIndex, image)
			' The cursor moves to the bottom row, in the first column right of the picture.
			SetCurrentCell(bottomRightPosition.RowIndex, bottomRightPosition.ColumnIndex + 1)
		End Sub


		''' <summary>
		''' Move the current location to the beginning of the next row. This is useful to ensure
		'''	the subsequent insert function will insert at a new line after an insert of
		'''	a new grid or chart.
		''' </summary>
		Public Sub GotoNextRow ()
			' The column resets to 1 directly, bypassing the never-move-back rule of
			' SetCurrentCell.
			_currentRow += 1
			_currentColumn = 1
		End Sub


		''' <summary>
		''' Move the current location to a number of rows below the current one. This is useful to ensure
		'''	that there is enough space from one insert to the next.
		''' </summary>
		Public Sub InsertEmptyRows(numberOfRows As Integer)
			GotoNextRow()
			' Example: current row 10 with numberOfRows 2 gives row 13, leaving rows 11 and 12
			' empty. A value of 0 acts like GotoNextRow.
			_currentRow += numberOfRows
		End Sub


		''' <summary>
		'''     Inserts curve data (x- and y-values and curve name) for a specified bdata curve.
		''' </summary >
		''' <param name="bdataCurveHandle">
		''' The bdata curve handle
		''' </param>
		Public Sub InsertBDataCurve(bdataCurveHandle As Integer)

			Dim bce As Integer
			' The 1024-character buffer receives the name. The call returns either a negative
			' error code or the name length, which is used to cut off the padding.
			Dim curveName As String = Space(1024)
			bce = dCrvGetName(bdataCurveHandle, curveName, curveName.Length)
			If bce < 0 Then
				Throw New ExportToExcelException(ExportToExcelExceptionType.FailedToGetCurveName, _
										   New String () _
										   {"BChart.Dll dCrvGetArrays: BCE=" & CStr (bce)})
			End If

			' Without a cycle name, the value cell next to "Cycle number:" stays empty.
			Me.InsertBDataCurve(bdataCurveHandle, "", curveName.Substring(0, bce))
		End Sub

		''' <summary>
		'''     Inserts curve data (cycle name and curve name, x- and y-values ) for a specified bdata curve.
		''' </summary >
		''' <param name="bdataCurveHandle">
		''' The bdata curve handle
		''' </param>
		''' <param name="cycleName">
		''' The name of the cycle to be inserted
		''' </param>
		''' <param name="curveName">
		''' The Name of the curve to be inserted
		''' </param>
		Public Sub InsertBDataCurve(bdataCurveHandle As Integer, cycleName As String, curveName As String)
			Me.InsertBDataCurve(bdataCurveHandle, cycleName, curveName, CurrentCell)
		End Sub

		''' <summary>
		'''     Inserts curve data (cycle name and curve name, x- and y-values ) for a specified bdata curve.
		''' </summary >
		''' <param name="bdataCurveHandle">
		''' The bdata curve handle
		''' </param>
		''' <param name="cycleName">
		''' The name of the cycle to be inserted
		''' </param>
		''' <param name="curveName">
		''' The Name of the curve to be inserted
		''' </param>
		''' <param name="destinationLocation">
		''' The cell (Row and ColumnIndex).
		''' </param>
		Public Sub InsertBDataCurve(bdataCurveHandle As Integer, cycleName As String, curveName As String, destinationLocation As ExcelCell)
			Dim xValues As Double() = Nothing
			Dim yValues As Double() = Nothing

			GetArrays(bdataCurveHandle, xValues, yValues)

			' Three label rows start at the destination cell. The x and y values then run down two
			' adjacent columns from the fourth row.
			_myWorkSheet.Item(destinationLocation.RowIndex , destinationLocation.ColumnIndex).Value2 = "Cycle number:"
			_myWorkSheet.Item(destinationLocation.RowIndex , destinationLocation.ColumnIndex + 1).Value2 = cycleName
			_myWorkSheet.Item(destinationLocation.RowIndex + 1 , destinationLocation.ColumnIndex).Value2 = "Curve name:"
			_myWorkSheet.Item(destinationLocation.RowIndex + 1 , destinationLocation.ColumnIndex + 1).Value2  = curveName
			_myWorkSheet.Item(destinationLocation.RowIndex + 2 , destinationLocation.ColumnIndex).Value2 = "Time [s]"
			_myWorkSheet.Item(destinationLocation.RowIndex + 2 , destinationLocation.ColumnIndex + 1).Value2  = "Response [RU]"

			_myWorkSheet.ImportArray(xValues, destinationLocation.RowIndex + 3, destinationLocation.ColumnIndex, True)
			_myWorkSheet.ImportArray(yValues, destinationLocation.RowIndex + 3, destinationLocation.ColumnIndex + 1, True)
			
			' Only the column moves, so several curves sit side by side. Example: at (1, 1) with
			' 100 points, rows 1 to 103 of columns 1 and 2 are filled, and the next curve starts
			' at column 3.
			SetCurrentCell(destinationLocation.RowIndex, destinationLocation.ColumnIndex + 2)
		End Sub
		#End Region

		#Region "Implementation"

		''' <summary>
		'''     Gets the x- and y-values of a bdata curve.
		''' </summary>
		''' <remarks>
		''' </remarks>
		Private Sub GetArrays( bDataCurveHandle As Integer, ByRef xValues As Double(), ByRef yValues As Double() )
			Dim xValuesHandle As Integer
			Dim yValuesHandle As Integer
			Dim numOfData As Integer

			' Any non-zero return counts as failure here, unlike dCrvGetName, where only negative
			' values do.
			Dim bce As Integer = dCrvGetArrays(bDataCurveHandle, 2, 0, 0.0, 0.0, xValuesHandle, yValuesHandle, numOfData)
			If bce <> 0 Then
				Throw New ExportToExcelException(ExportToExcelExceptionType.FailedToGetCurveArrays, _
										   New String () _
										   {"BChart.Dll dCrvGetArrays: BCE=" & CStr (bce)})
			End If

			'get raw sensorgram result data as double values 
			HandleToDoubleArray (xValuesHandle, numOfData, xValues)
			' Both arrays are copied into managed memory before the native buffers are freed.
			' Freeing first would read released memory.
			HandleToDoubleArray (yValuesHandle, numOfData, yValues)

			' The buffers are released with FreeCoTaskMem, so they must come from the COM task
			' allocator.
			Marshal.FreeCoTaskMem (New IntPtr(xValuesHandle))
			Marshal.FreeCoTaskMem (New IntPtr(yValuesHandle))
		End Sub


		''' <summary>
		'''     Converts BChart array handle to doubleArray.
		''' </summary>
		''' <param name="handle">Handle of the array manged by BChart</param>
		''' <param name="numberOfElements">Length of the array in elements.</param>
		''' <param name="doubleArray">Receives the array of doubles.</param>
		Private Sub HandleToDoubleArray( handle As Integer, numberOfElements As Integer, ByRef doubleArray As Double())

			' The handle points to a 32-bit cell holding the address of the doubles, so two reads
			' are needed. An Integer address only fits 32-bit pointers.
			Dim myIntPtr As New IntPtr(handle)
			' Copy data from buffer pointed to by the handle to 
			' a managed buffer.
			Dim addressBuffer(0 To 0) As Integer
			Marshal.Copy(myIntPtr, addressBuffer, 0, 1)

			Dim myArrayIntPtr As New IntPtr(addressBuffer(0))
			' A numberOfElements of 0 gives an empty array and copies nothing.
			doubleArray = New Double (numberOfElements - 1) {}
			Marshal.Copy (myArrayIntPtr, doubleArray, 0, doubleArray.Length)
		End Sub

		#End Region


		#Region "Automation functions"
		''' -------------------------------------------------------------------------------------
		''' <summary>
		''' Autofit all columns of the worksheet that are visible.
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------------
		Public Sub AutoFitColumns()
			' The range runs from the first visible row down to the last used row. Its columns run
			' from the first visible one up to Columns.Length.
			_myWorksheet.Range (_myWorksheet.FirstVisibleRow, _myWorksheet.FirstVisibleColumn _
								  , System.Math.Max(_myWorksheet.FirstVisibleRow, _myWorksheet.UsedRange.LastRow), _myWorksheet.Columns.Length).AutofitColumns ()
		End Sub

		''' -------------------------------------------------------------------------------------
		''' <summary>
		''' Autofit all columns of the worksheet starting with the given column up to fit the
		'''	content.
		''' </summary>
		''' <param name="firstColumn">First column to be modified (inclusive)</param>
		''' <param name="lastColumn">Last column to be modified (inclusive)</param>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------------
		Public Sub AutoFitColumns (firstColumn As Integer , lastColumn As Integer)
			' Both bounds are inclusive. The range covers the first visible row down to the last
			' used row.
			_myWorksheet.Range (_myWorksheet.FirstVisibleRow, firstColumn _
								  , System.Math.Max(_myWorksheet.FirstVisibleRow, _myWorksheet.UsedRange.LastRow), lastColumn).AutofitColumns ()
		End Sub


		''' -------------------------------------------------------------------------------------
		''' <summary>
		''' Autofit a specific column of the worksheet to fit the content.
		''' </summary>
		''' <param name="column"></param>
		''' <remarks>
		''' </remarks>
		''' -----------------------------------------------------------------------------------
		Public Sub AutoFitColumn(column As Integer)
			_myWorksheet.AutofitColumn (column)
		End Sub
		#End Region


		#Region "Fields"
		Private _myWorksheet As Syncfusion.XlsIO.IWorksheet

		' Present row and column in the Excel worksheet
		Private _currentRow As Integer
		Private _currentColumn As Integer

		''' <summary>
		''' 256 columns and 65536 rows are the limits of the XLS format that Save writes.
		''' </summary>
		Public Const MaxColumns As Integer = 256
		Public Const MaxRows As Integer = 65536

		Private Const _TEXT_VALUE_PREFIX As String = "'"

		<DllImport("gdi32", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, EntryPoint:="DeleteEnhMetaFile")> _
		Private Shared Function DeleteEnhMetaFile(hemf As Integer) As Integer
		End Function
		#End Region

	End Class 'ExcelWorksheet

End Namespace
