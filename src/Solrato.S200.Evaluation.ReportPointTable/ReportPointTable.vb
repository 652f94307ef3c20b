' Builds a read-only table with one row per report point of every curve in every cycle, and shows
' it in a filterable Syncfusion grid: fixed measurement columns come first, then keyword columns,
' then injection-tagged keyword groups. The column set lives in three pieces of shared state:
' _valueGridColumnListFull (the columns on offer), _valueGridColumnListChecked (the columns
' actually built) and _columnType (Double or String per column name). InitiateGridColumnList fills
' them from the data, LoadSettings restores them from XML and SaveSettings writes them back.
' LoadReportPointTableDataSet rebuilds _theDataSet from the checked list, and UpdateResultForm
' binds a copy of it to the grid, then formats the tag row, the headers, the number formats and
' the saved filter. Creation runs OnCreate, then InitiateGridColumnList, then
' InitiateReportPointGrid, then UpdateResultForm. Printing and the XML and Excel exports read the
' grid model rather than _theDataSet.
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.SharedModules
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Windows.Forms.ReportControl
Imports System.Collections.Specialized
Imports Solrato.XmlManagement
Imports Solrato.S200.Evaluation.Shared

''' <summary>
''' Evaluation item whose persistent state is the two column lists, the type map and the filter
''' string; the form and grid wrapper are created on demand and dropped by DisconnectFromView.
''' </summary>
Public Class ReportPointTable

       Inherits EvaluationItemBase

#Region "Local variables and constants"

       '-----------------------------------------------------------------------------------------
       '
       ' Local variables and constants
       '
       '-----------------------------------------------------------------------------------------
       Private WithEvents _reportPointTableForm As ReportPointTableForm
       ''' <summary>
       ''' Created once per form in UpdateResultForm. Its GetDataTable event is handled through
       ''' WithEvents, and its FilterTextUpdated event is wired there by AddHandler.
       ''' </summary>
       Private WithEvents _gridWrapperForm As Solrato.X100.SharedModules.Grid.GridDataBoundWrapper
       ''' <summary>
       ''' Holds a single table named REPORT_POINT_TABLE that is replaced completely on every
       ''' reload; the grid, FormatHeaders and GetDataTable all work on copies of it, never on the
       ''' table itself.
       ''' </summary>
       Private _theDataSet As DataSet
       ''' <summary>
       ''' Set to False whenever more than one result file is open, and nothing here sets it back to
       ''' True; while it is True, the default column lists leave out the File column.
       ''' </summary>
       Private _onlyOneFileIsOpened As Boolean = True
       ''' <summary>
       ''' Written at the end of FormatHeaders from its atLeastOneSampleInject flag, which is set
       ''' only when the grid has two or more injection tag groups.
       ''' </summary>
       Private _fileContainsAtLeastTwoSampleInject As Boolean
       ''' <summary>
       ''' Appended in brackets to concentration headers; it holds "Varies" when the result files
       ''' disagree on their unit.
       ''' </summary>
       Private _concentrationUnit As String
       ''' <summary>
       ''' Every column the user can pick from: fixed column names plus raw keyword keys, in display
       ''' order.
       ''' </summary>
       Private _valueGridColumnListFull As ArrayList
       ''' <summary>
       ''' The columns actually created in the data table, in order; keyword entries are stored by
       ''' display name, not raw key.
       ''' </summary>
       Private _valueGridColumnListChecked As ArrayList
       ''' <summary>
       ''' Keyed by fixed column name or keyword display name. AddColumnsToDataTable reads it with
       ''' the indexer for every checked name, so every checked name must be a key here or the load
       ''' fails.
       ''' </summary>
       Private _columnType As Dictionary(Of String, Type)
       ''' <summary>
       ''' The grid filter bar's RowFilter text, kept up to date by GridFilterBarTextChanged, saved
       ''' in the FilterInformation section and reapplied on every UpdateResultForm.
       ''' </summary>
       Private _filterInformation As String
       ''' <summary>
       ''' Set by LoadSettings when a saved checked column is missing from the data of an opened
       ''' method; cleared once the warning has been shown.
       ''' </summary>
       Private _missingColmnsInEvalMethod As Boolean = False

       ''' <summary>
       ''' Lets the partial-filter warning appear only once per load: UpdateResultForm clears it
       ''' after showing the warning, and LoadFilterInformation sets it again.
       ''' </summary>
       Private _enableWarningMessage As Boolean = True
       Private Const REPORT_POINT_TABLE As String = "Report Point Table"
       Private Const SYSTEM_TYPE_STRING As String = "System.String"
       Private Const SYSTEM_TYPE_DOUBLE As String = "System.Double"
       ''' <summary>
       ''' Four significant digits; used both to round the stored SD, Slope and LRSD values and to
       ''' format their display, e.g. 1234.5678 becomes 1235.
       ''' </summary>
       Friend Const NUMERICAL_ROUND_OFF As String = "G4"

       'Statistic data
       Private Const COLUMN_FILE As String = "File"
       Private Const COLUMN_CYCLE As String = "Cycle"
       Private Const COLUMN_FLOWCELL As String = "Fc"
       Private Const COLUMN_TIME As String = "Time"
       Private Const COLUMN_WINDOW As String = "Window"
       Private Const COLUMN_ABS_RESP As String = "AbsResp"
       Private Const COLUMN_SD As String = "SD"
       Private Const COLUMN_SLOPE As String = "Slope"
       Private Const COLUMN_LRSD As String = "LRSD"
       Private Const COLUMN_BASELINE As String = "Baseline"
       Private Const COLUMN_REL_RESP As String = "RelResp"
       Private Const COLUMN_REPORT_POINT As String = "Report Point"
       ''' <summary>
       ''' BlockName and BlockType arrive as keyword columns; FormatHeaders shows them as "Assay
       ''' Step" and "Assay Step Purpose".
       ''' </summary>
       Private Const COLUMN_BLOCKNAME As String = "BlockName"
       Private Const COLUMN_BLOCKTYPE As String = "BlockType"
       Private Const KEYWORD_CONCENTRATION As String = "Conc"
       Private Const KEYWORD_CONC1 As String = "Conc1"
       Private Const KEYWORD_CONC2 As String = "Conc2"
       Private Const KEYWORD_CONCB As String = "ConcB"
       Private Const KEYWORD_MW As String = "MW"
       Private Const KEYWORD_ASSAY_STEP_NAME As String = "Assay Step"
       Private Const KEYWORD_ASSAY_STEP_PURPOSE As String = "Assay Step Purpose"

       ''' <summary>
       ''' Grid column 0 holds row numbers, so data table column n appears at grid column n + 1. Row
       ''' 0 is the merged tag row, row 1 holds the column headers, and row 2 holds the filter bar,
       ''' which is why FillGridAndWireFilterBar receives ROW_FOR_TAG_NUMBER + 1.
       ''' </summary>
       Private Const COL_FIRST As Integer = 0
       Private Const COL_FILE As Integer = 1
       Private Const ROW_FOR_TAG_NUMBER As Integer = 1
       Private Const ROW_FILTER As Integer = 2

       'Tags for detecting injections
       Private Const SAMPLE_INJECT As String = "Sample_"
       Private Const GENERAL_INJECT As String = "General_"
       Private Const CAPTURE_INJECT As String = "Capture_"
       Private Const ENHANCEMENT_INJECT As String = "Enhancement_"

       ''' <summary>
       ''' Element names read by LoadSettings; SaveSettings writes the same names as literal tags,
       ''' so any rename must change both places.
       ''' </summary>
       Private Const REPORT_POINT_TABLE_XML_SECTION As String = "ReportPointTable"
       Private Const REPORT_POINT_TABLE_EVALUATION_ITEM As String = "ReportPointTableName"

       Private Const TOOLTIP_AUTO_POP_DELAY As Integer = 5000
       Private Const TOOLTIP_INITIAL_DELAY As Integer = 1000
       Private Const TOOLTIP_RESHOW_DELAY As Integer = 500

       Private Const NO_REPORT_POINT_DATA_EXISTS As String = "The file does not contain report point data."
       Private Const MISSING_COLUMN_OR_FILTER_DATA As String = "The filter(s) might have not been applied to one or more columns."

       'The following constants are used for saving and restoring informaiton
       Private Const _VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION As String = "ValueGridColumnListFull"
       Private Const _VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION As String = "ValueGridColumnListChecked"
       Private Const _VALUE_GRID_COLUMN_NAME_XML_NODE As String = "ValueGridColumnName"
       Private Const _COLUMN_KEY_AND_TYPE_PAIR_XML_SECTION As String = "ColumnKeyAndTypePair"
       Private Const _COLUMN_KEY_AND_FILTER_XML_SECTION As String = "FilterInformation"
       Private Const _COLUMN_KEY_AND_FILTER_XML_STRING As String = "FullFIlterString"
       Private Const _COLUMN_KEY_NODE As String = "ColumnKey"
       Private Const _COLUMN_TYPE_NODE As String = "ColumnType"

       ''' <summary>
       ''' Compared against the grid model's row count in ValidateExcelExportDataLimit before an
       ''' Excel export.
       ''' </summary>
       Private Const MAX_ROWS_LIMIT_FOR_REPORT_POINT_TABLE As Integer = 65536

#End Region

#Region "Constructor"

       '*********************************************************************************************
       ' Constructor
       '*********************************************************************************************
       Public Sub New()
       End Sub

#End Region

#Region "Events"

       '*********************************************************************************************
       ' Events
       '*********************************************************************************************
       Friend Event OnShow(ByVal MDIParent As MdiParentBaseForm)
       Friend Event OnCloseWindow()

#End Region

#Region "Properties"

       '-----------------------------------------------------------------------------------------
       '
       ' Properties
       '
       '-----------------------------------------------------------------------------------------
       Friend Property ValueGridColumnListFull() As ArrayList
           Get
               Return _valueGridColumnListFull
           End Get
           Set(ByVal Value As ArrayList)
               _valueGridColumnListFull = Value
           End Set
       End Property

       ''' <summary>
       ''' Hands out the same instance that AddColumnsToDataTable and AddRowsToDataTable read, so
       ''' edits made through it take effect on the next rebuild.
       ''' </summary>
       Friend Property ValueGridColumnListChecked() As ArrayList
           Get
               Return _valueGridColumnListChecked
           End Get
           Set(ByVal value As ArrayList)
               _valueGridColumnListChecked = value
           End Set
       End Property

#End Region

#Region "Methods"

#Region "Initiate and Load Results"

       '-----------------------------------------------------------------------------------------
       '
       ' Initiate and Load result
       '
       '-----------------------------------------------------------------------------------------
       Friend Function InitiateReportPointGrid(ByVal createMode As Boolean) As Boolean
           Dim theContextMenu As New ContextMenu
           If createMode Then
               Return LoadReportPointTableDataSet()
           Else
               Return True
           End If
       End Function

       ''' <summary>
       ''' Builds the default column lists when they are Nothing, then adds keyword columns found in
       ''' the data and finally the injection groups. With openFromTemplate True, new keywords are
       ''' added to the full list and to _columnType but not to the checked list, so a checked list
       ''' restored from settings keeps exactly its saved columns.
       ''' </summary>
       Private Sub InitiateGridColumnList(ByVal openFromTemplate As Boolean)

           ' Runs only for a fresh item, or when the settings held no list. The order of the Add
           ' calls below sets the left-to-right order of the fixed columns, and File comes first
           ' only for multi-file data.
           If _valueGridColumnListFull Is Nothing Then
               _valueGridColumnListFull = New ArrayList
               If _columnType Is Nothing Then
                   _columnType = New Dictionary(Of String, Type)
               End If
               If _onlyOneFileIsOpened = False Then
                   _valueGridColumnListFull.Add(COLUMN_FILE)
                   ' File is typed Double so that it sorts numerically; FormatColumnNumbers shows
                   ' it with no decimals.
                   _columnType.Add(COLUMN_FILE, Type.GetType(SYSTEM_TYPE_DOUBLE))
               End If


               _valueGridColumnListFull.Add(COLUMN_CYCLE)
               _columnType.Add(COLUMN_CYCLE, Type.GetType(SYSTEM_TYPE_DOUBLE))
               _valueGridColumnListFull.Add(COLUMN_FLOWCELL)
               _columnType.Add(COLUMN_FLOWCELL, Type.GetType(SYSTEM_TYPE_STRING))
               _valueGridColumnListFull.Add(COLUMN_REPORT_POINT)
               _columnType.Add(COLUMN_REPORT_POINT, Type.GetType(SYSTEM_TYPE_STRING))
               _valueGridColumnListFull.Add(COLUMN_TIME)
               _columnType.Add(COLUMN_TIME, Type.GetType(SYSTEM_TYPE_DOUBLE))
               _valueGridColumnListFull.Add(COLUMN_WINDOW)
               _columnType.Add(COLUMN_WINDOW, Type.GetType(SYSTEM_TYPE_DOUBLE))
               _valueGridColumnListFull.Add(COLUMN_ABS_RESP)
               _columnType.Add(COLUMN_ABS_RESP, Type.GetType(SYSTEM_TYPE_DOUBLE))
               _valueGridColumnListFull.Add(COLUMN_SD)
               _columnType.Add(COLUMN_SD, Type.GetType(SYSTEM_TYPE_DOUBLE))
               _valueGridColumnListFull.Add(COLUMN_SLOPE)
               _columnType.Add(COLUMN_SLOPE, Type.GetType(SYSTEM_TYPE_DOUBLE))
               _valueGridColumnListFull.Add(COLUMN_LRSD)
               _columnType.Add(COLUMN_LRSD, Type.GetType(SYSTEM_TYPE_DOUBLE))
               _valueGridColumnListFull.Add(COLUMN_REL_RESP)
               _columnType.Add(COLUMN_REL_RESP, Type.GetType(SYSTEM_TYPE_DOUBLE))
               _valueGridColumnListFull.Add(COLUMN_BASELINE)
               _columnType.Add(COLUMN_BASELINE, Type.GetType(SYSTEM_TYPE_STRING))
           End If

           ' By default every fixed column in the full list is also checked.
           If _valueGridColumnListChecked Is Nothing Then
               _valueGridColumnListChecked = New ArrayList
               If _onlyOneFileIsOpened = False Then
                   _valueGridColumnListChecked.Add(COLUMN_FILE)
               End If
               _valueGridColumnListChecked.Add(COLUMN_CYCLE)
               _valueGridColumnListChecked.Add(COLUMN_FLOWCELL)
               _valueGridColumnListChecked.Add(COLUMN_REPORT_POINT)
               _valueGridColumnListChecked.Add(COLUMN_TIME)
               _valueGridColumnListChecked.Add(COLUMN_WINDOW)
               _valueGridColumnListChecked.Add(COLUMN_ABS_RESP)
               _valueGridColumnListChecked.Add(COLUMN_SD)
               _valueGridColumnListChecked.Add(COLUMN_SLOPE)
               _valueGridColumnListChecked.Add(COLUMN_LRSD)
               _valueGridColumnListChecked.Add(COLUMN_REL_RESP)
               _valueGridColumnListChecked.Add(COLUMN_BASELINE)
           End If

           Dim currentKeyword As String
		Dim currentDisplayName As String

		Dim currentCurve As CurveItem
		Dim keywordList As New List(Of String)
		' Keywords are sorted within each cycle and appended after those of earlier cycles, so the
		' overall order is not fully alphabetical. For example, cycle 1 with B and A gives A, B,
		' and cycle 2 adding C and AA then gives A, B, AA, C.
		For Each cycle As CycleItem In _dataReader.Cycles
			keywordList.Clear()
			' Only the curve returned by AnyCurve is read for each cycle, so a keyword that exists
			' only on other curves of that cycle gets no column here.
			currentCurve = cycle.Curves.AnyCurve
			' Skips keys that contain any injection prefix, keys already offered and hidden keys;
			' the injection keys are handled later by AddInjectionColumns.
			For Each currentKeywordItem As KeywordItem In currentCurve.KeyWords
				'Injection keywords are added separately
				If InStr(currentKeywordItem.Key, SAMPLE_INJECT) = 0 And _
				InStr(currentKeywordItem.Key, GENERAL_INJECT) = 0 And _
				InStr(currentKeywordItem.Key, CAPTURE_INJECT) = 0 And _
				InStr(currentKeywordItem.Key, ENHANCEMENT_INJECT) = 0 And _
				_valueGridColumnListFull.Contains(currentKeywordItem.Key) = False AndAlso _
				ReportPointTableConfigSettings.HideKeyword(currentKeywordItem.Key) = False Then
					If Not keywordList.Contains(currentKeywordItem.Key) Then
						'Add to a temportary list, and sort the list later, then add the list to column list
						keywordList.Add(currentKeywordItem.Key)
					End If
				End If
			Next
			keywordList.Sort()

			For Each currentKeyword In keywordList
				' The full list keeps the raw key, while the checked list and _columnType use the
				' display name, because AddRowsToDataTable looks up data table columns by display
				' name.
				currentDisplayName = ReportPointTableConfigSettings.GetDisplayName(currentKeyword)
				' Checking both forms stops a renamed keyword from being offered twice when either
				' its key or its display name is already listed.
				If _valueGridColumnListFull.Contains(currentKeyword) = False And _
				_valueGridColumnListFull.Contains(currentDisplayName) = False Then
					_valueGridColumnListFull.Add(currentKeyword)
				End If
				If openFromTemplate = False Then
					_valueGridColumnListChecked.Add(currentDisplayName)
				End If
				' The type comes from the raw key, since NumericalKeywordNames is matched against
				' keyword keys.
				If _columnType.ContainsKey(currentDisplayName) = False Then
					_columnType.Add(currentDisplayName, GetKeywordSystemType(currentKeyword))
				End If
			Next
		Next

		'Grouping the injection keywords
		AddInjectionColumns(SAMPLE_INJECT, openFromTemplate)
		AddInjectionColumns(GENERAL_INJECT, openFromTemplate)
		AddInjectionColumns(CAPTURE_INJECT, openFromTemplate)
		AddInjectionColumns(ENHANCEMENT_INJECT, openFromTemplate)
	End Sub

	''' <summary>
	''' Collects keys that start with injectionName from the AnyCurve of every cycle and sorts them
	''' across all cycles at once. Because the sort is on the whole string, "Sample_10_Conc" comes
	''' before "Sample_2_Conc", and all columns of one injection stay together.
	''' </summary>
	Private Sub AddInjectionColumns(ByVal injectionName As String, ByVal openFromTemplate As Boolean)
		Dim currentCurve As CurveItem
		Dim sortKeywordList As New List(Of String)
		For Each cycle As CycleItem In _dataReader.Cycles
			currentCurve = cycle.Curves.AnyCurve
			For Each keyword As KeywordItem In currentCurve.KeyWords
				If _valueGridColumnListFull.Contains(keyword.Key) = False And _
				InStr(keyword.Key, injectionName) = 1 AndAlso _
				ReportPointTableConfigSettings.HideKeyword(keyword.Key) = False Then
					If Not sortKeywordList.Contains(keyword.Key) Then
						sortKeywordList.Add(keyword.Key)
					End If
				End If
			Next
		Next

		' Sorting keeps columns that share a RetrieveInjectionName value next to each other; a gap
		' would split their tag into two merged cells.
		sortKeywordList.Sort()

		Dim currentDisplayName As String
		For Each currentKeyword As String In sortKeywordList
			currentDisplayName = ReportPointTableConfigSettings.GetDisplayName(currentKeyword)
			If _valueGridColumnListFull.Contains(currentKeyword) = False And _
			_valueGridColumnListFull.Contains(currentDisplayName) = False Then
				_valueGridColumnListFull.Add(currentKeyword)
			End If
			If openFromTemplate = False Then
				_valueGridColumnListChecked.Add(currentDisplayName)
			End If
			If _columnType.ContainsKey(currentDisplayName) = False Then
				_columnType.Add(currentDisplayName, GetKeywordSystemType(currentKeyword))
			End If
		Next
	End Sub

	''' <summary>
	''' Takes file 1's unit, treating Nothing as empty, then compares each further file
	''' case-insensitively. For example, "nM" and "NM" keep "nM", while "nM" and "µM" give "Varies"
	''' and stop the scan. It runs only from Initialize, so files added later do not change the
	''' unit.
	''' </summary>
	Private Sub GetConcentrationUnit()
		_concentrationUnit = _dataReader.GetConcentrationUnit(1, Nothing)
		If _concentrationUnit Is Nothing Then
			_concentrationUnit = ""
		End If
		If _dataReader.NumberOfResultFiles > 1 Then
			Dim tmpStr As String
			For i As Integer = 2 To _dataReader.NumberOfResultFiles
				tmpStr = _dataReader.GetConcentrationUnit(i, Nothing)
				If tmpStr Is Nothing Then
					tmpStr = ""
				End If
                   If String.Equals(tmpStr, _concentrationUnit, StringComparison.InvariantCultureIgnoreCase) = False Then
                       _concentrationUnit = "Varies"
                       Exit For
                   End If
               Next
           End If
       End Sub

       ''' <summary>
       ''' Writes the header text into grid row 1 and builds the merged tag cells in row 0.
       ''' Non-injection columns share one merged tag cell; injection columns are merged into runs
       ''' with the same RetrieveInjectionName. For example, table columns 5 Sample_1_Conc, 6
       ''' Sample_1_MW and 7 Sample_2_Conc give a run over grid columns 6–7 labelled "Sample 1 ",
       ''' then grid column 8 labelled "Sample 2 ". The table copy is used only to read column
       ''' names.
       ''' </summary>
       Private Sub FormatHeaders(ByVal gridWrapper As GridDataBoundWrapper, ByVal currentGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid)
           Dim myDataTable As DataTable = _theDataSet.Tables(REPORT_POINT_TABLE).Copy()
           ' Starts at the column count, so when no injection column exists the second loop is
           ' empty and the merge below covers every column.
           Dim firstInjectionColumn As Integer = myDataTable.Columns.Count
           Dim firstInjectionColumnPosition As Integer, currentColumn As Integer, lastInjectionColumnPostion As Integer
           Dim currentInjection As String = ""
           Dim currentHeader As String
           Dim previousInjection As String = ""
           Dim atLeastOneSampleInject As Boolean = False

           'Remove any previous merging of columns (because of tags)
           gridWrapper.RemoveMergedColumns(0, 0, myDataTable.Columns.Count)

           'Check whether it is the first, second etc. injection
           For currentColumn = 0 To myDataTable.Columns.Count - 1
               ' The first column starting with an injection prefix ends this loop. When none
               ' exists, firstInjectionColumn stays at the column count and the second loop does
               ' not run.
               If InStr(myDataTable.Columns(currentColumn).ColumnName, SAMPLE_INJECT) = 1 Or _
               InStr(myDataTable.Columns(currentColumn).ColumnName, GENERAL_INJECT) = 1 Or _
               InStr(myDataTable.Columns(currentColumn).ColumnName, CAPTURE_INJECT) = 1 Or _
               InStr(myDataTable.Columns(currentColumn).ColumnName, ENHANCEMENT_INJECT) = 1 Then

                   firstInjectionColumn = currentColumn
                   firstInjectionColumnPosition = firstInjectionColumn
                   lastInjectionColumnPostion = firstInjectionColumn
                   Exit For
               Else
                   'Following Col and Row numbers have to be increased, since first column is used for row numbers
                   If myDataTable.Columns(currentColumn).ColumnName = COLUMN_BLOCKNAME Then
                       ' The grid header shows a friendlier label while the data table column
                       ' keeps the keyword name.
                       currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = KEYWORD_ASSAY_STEP_NAME
                   ElseIf myDataTable.Columns(currentColumn).ColumnName = COLUMN_BLOCKTYPE Then
                       currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = KEYWORD_ASSAY_STEP_PURPOSE
                   Else
                       currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = myDataTable.Columns(currentColumn).ColumnName
                   End If

				' Units are added to ordinary and Sample_ columns but never to a column whose name
				' contains General_, Capture_ or Enhancement_.
				If myDataTable.Columns(currentColumn).ColumnName.IndexOf(GENERAL_INJECT) = -1 And _
					myDataTable.Columns(currentColumn).ColumnName.IndexOf(CAPTURE_INJECT) = -1 And _
					myDataTable.Columns(currentColumn).ColumnName.IndexOf(ENHANCEMENT_INJECT) = -1 Then

					AddUnitToHeader(currentGrid, currentColumn)
				End If
			End If
		Next

           'Merge the tag row above the columns in front of the first injection column
           gridWrapper.MergeColumns(ROW_FOR_TAG_NUMBER - 1, COL_FILE, firstInjectionColumn)
           ' The row-number column gets a blank header instead of the bound field name.
           gridWrapper.SetHeaderTextOfColumn(COL_FIRST, " ")

           'Set the column names of the injection columns and merge the tag row per injection
           For currentColumn = firstInjectionColumn To myDataTable.Columns.Count - 1
               'Following Col and Row numbers have to be increased, since first column is used for row numbers
               currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = myDataTable.Columns(currentColumn).ColumnName

               If myDataTable.Columns(currentColumn).ColumnName.IndexOf(GENERAL_INJECT) = -1 And _
                   myDataTable.Columns(currentColumn).ColumnName.IndexOf(CAPTURE_INJECT) = -1 And _
                   myDataTable.Columns(currentColumn).ColumnName.IndexOf(ENHANCEMENT_INJECT) = -1 Then

                   AddUnitToHeader(currentGrid, currentColumn)
               End If

               currentHeader = myDataTable.Columns(currentColumn).ColumnName
               'Test if injections are sorted
               currentInjection = RetrieveInjectionName(currentHeader)
               ' previousInjection starts empty, so the first injection column always differs; it
               ' only seeds the run, which was already set to that column above.
               If currentInjection = previousInjection Then
                   'Still the same tag, merge
                   firstInjectionColumnPosition = System.Math.Min(firstInjectionColumnPosition, currentColumn)
                   lastInjectionColumnPostion = System.Math.Max(lastInjectionColumnPostion, currentColumn)
               ElseIf currentColumn <> firstInjectionColumn Then
                   'End of current tag merge
                   gridWrapper.MergeColumns(ROW_FOR_TAG_NUMBER - 1, firstInjectionColumnPosition + 1, lastInjectionColumnPostion + 1)
                   gridWrapper.SetHeaderTextOfColumn(firstInjectionColumnPosition, RemoveUnderscoreFromInjectionName(previousInjection))
                   If currentColumn <> myDataTable.Columns.Count Then
                       'Not the last file
                       firstInjectionColumnPosition = currentColumn
                       lastInjectionColumnPostion = currentColumn
                   End If
                   'Test if there are columns with no Tag. Since the columns are sorted, it is enough to test the first column
                   If currentInjection <> "" Then
                       atLeastOneSampleInject = True
                   End If
               End If
               If currentColumn <> myDataTable.Columns.Count Then
                   previousInjection = currentInjection
               End If
           Next

           'This merging will span over the last column also
           gridWrapper.MergeColumns(ROW_FOR_TAG_NUMBER - 1, firstInjectionColumnPosition + 1, lastInjectionColumnPostion + 1)
           gridWrapper.SetHeaderTextOfColumn(firstInjectionColumnPosition, RemoveUnderscoreFromInjectionName(previousInjection))

           ' Without at least two tag groups the tag row carries no information, so row 0 is
           ' hidden.
           If atLeastOneSampleInject = False Then
               gridWrapper.HideRow(ROW_FOR_TAG_NUMBER - 1)
           End If
           _fileContainsAtLeastTwoSampleInject = atLeastOneSampleInject
       End Sub

       ''' <summary>
       ''' Maps each grid column to its data field through the binder and, for Double columns with a
       ''' fixed name, sets the display format. File, Cycle and Window use F0; Time, AbsResp and
       ''' RelResp use F1 (123.456 shows as 123.5); SD, Slope and LRSD use G4. Keyword columns keep
       ''' the grid's default format.
       ''' </summary>
       Private Sub FormatColumnNumbers(ByVal currentGridWrapper As GridDataBoundWrapper)
           Dim myDataTable As DataTable = _theDataSet.Tables(REPORT_POINT_TABLE).Copy()
           For currentColumn As Integer = 1 To currentGridWrapper.Grid.Model.ColCount
               With currentGridWrapper
                   Dim FieldNumber As Integer = .Grid.Binder.ColIndexToField(currentColumn)
                   If myDataTable.Columns(FieldNumber).DataType Is Type.GetType(SYSTEM_TYPE_DOUBLE) Then
                       Select Case myDataTable.Columns(FieldNumber).ColumnName
                           Case COLUMN_FILE
                               currentGridWrapper.SetColumnNumericalFormat(FieldNumber, "F0")
                           Case COLUMN_CYCLE
                               currentGridWrapper.SetColumnNumericalFormat(FieldNumber, "F0")
                           Case COLUMN_TIME
                               currentGridWrapper.SetColumnNumericalFormat(FieldNumber, "F1")
                           Case COLUMN_WINDOW
                               currentGridWrapper.SetColumnNumericalFormat(FieldNumber, "F0")
                           Case COLUMN_ABS_RESP
                               currentGridWrapper.SetColumnNumericalFormat(FieldNumber, "F1")
                           Case COLUMN_SD
                               currentGridWrapper.SetColumnNumericalFormat(FieldNumber, NUMERICAL_ROUND_OFF)
                           Case COLUMN_SLOPE
                               currentGridWrapper.SetColumnNumericalFormat(FieldNumber, NUMERICAL_ROUND_OFF)
                           Case COLUMN_LRSD
                               currentGridWrapper.SetColumnNumericalFormat(FieldNumber, NUMERICAL_ROUND_OFF)
                           Case COLUMN_REL_RESP
                               currentGridWrapper.SetColumnNumericalFormat(FieldNumber, "F1")
                           Case Else
                       End Select
                   End If
               End With
           Next
       End Sub

       ''' <summary>
       ''' Reads the header text in row 1 and appends a unit. The concentration suffixes are tested
       ''' first, so "Sample_1_Conc" becomes "Sample_1_Conc [nM]" when the unit is nM. Next, a
       ''' case-sensitive "MW" suffix gets [Da]. Time and Window get [s], AbsResp and RelResp get
       ''' [RU], and Slope gets [RU/s]; these last names are compared without regard to case.
       ''' </summary>
       Private Sub AddUnitToHeader(ByVal currentGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid, ByVal currentColumn As Integer)
           If currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_CONCENTRATION) Or _
               currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_CONCB) Or _
               currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_CONC1) Or _
               currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_CONC2) Or _
			currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.Contains("Conc_#") Then

			currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [" & _concentrationUnit & "]"
		ElseIf currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_MW.ToUpper) Then
			currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [Da]"
		ElseIf currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_TIME.ToUpper Or _
		currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_WINDOW.ToUpper Then
			currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [s]"
		ElseIf currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_ABS_RESP.ToUpper Or _
		currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_REL_RESP.ToUpper Then
			currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [RU]"
		ElseIf currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_SLOPE.ToUpper Then
			currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid.Item(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [RU/s]"
		End If
	End Sub

	''' <summary>
	''' Replaces _theDataSet with a new one holding one table. It returns True only when at least
	''' one report point produced a row. On an exception it shows the stack trace and returns the
	''' default False.
	''' </summary>
	Private Function LoadReportPointTableDataSet() As Boolean
		Try
			_theDataSet = New DataSet
			Dim myDataTable As DataTable
			' Add the Databable to the DataSet
			myDataTable = _theDataSet.Tables.Add(REPORT_POINT_TABLE)

			AddColumnsToDataTable(myDataTable)

			Return AddRowsToDataTable(myDataTable)
		Catch exc As Exception
			Util.EvalMessageBox("ReportPointTable: LoadReportPointTableDataSet: " & exc.StackTrace, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End Try
	End Function

	''' <summary>
	''' Creates one column per checked name, in checked-list order. When the type map holds Nothing
	''' for a name, the column is typed Double.
	''' </summary>
	Private Sub AddColumnsToDataTable(ByVal currentDataTable As DataTable)
		Dim currentValueGrid As New ArrayList
		For Each KeywordString As String In _valueGridColumnListChecked
			currentValueGrid.Add(KeywordString)

			'For laptops with HCI font-set, column type has to be informed
			Dim stype As Type = _columnType(KeywordString)
			If stype Is Nothing Then
				stype = Type.GetType(SYSTEM_TYPE_DOUBLE)
			End If
			AddColumn(currentDataTable, KeywordString, stype)
		Next
	End Sub

	''' <summary>
	''' Adds one row per report point of every curve in every cycle; unlike keyword discovery, this
	''' covers all curves, not just AnyCurve. A cell is filled only when its column is checked,
	''' because setting a column the table lacks throws. Cells that are never set stay DBNull and
	''' show empty. The return value says whether any report point was seen.
	''' </summary>
	Private Function AddRowsToDataTable(ByVal currentDataTable As DataTable) As Boolean
		Dim currentCurve As CurveItem
		Dim datarow As DataRow
		Dim fileNumber As Integer
		Dim cycleNumber As Integer
		Dim dataExist As Boolean = False

		For Each cycle As CycleItem In _dataReader.Cycles
			fileNumber = cycle.FileNumber
			cycleNumber = cycle.CycleNumber
			For Each currentCurve In cycle.Curves
				For Each reportPoint As ReportPointItem In currentCurve.ReportPoints
					dataExist = True
					Dim currentReportPoint As ReportPointItem = reportPoint
					datarow = currentDataTable.NewRow
					If _valueGridColumnListChecked.Contains(COLUMN_FILE) Then
						datarow.Item(COLUMN_FILE) = fileNumber
					End If
					If _valueGridColumnListChecked.Contains(COLUMN_CYCLE) Then
						datarow.Item(COLUMN_CYCLE) = cycleNumber
					End If
					If _valueGridColumnListChecked.Contains(COLUMN_FLOWCELL) Then
						' Drops the first three characters of the curve name, e.g. "Fc 2-1"
						' becomes "2-1"; the name must be at least three characters long.
						datarow.Item(COLUMN_FLOWCELL) = currentCurve.Name.Substring(3, currentCurve.Name.Length - 3)
					End If
					If _valueGridColumnListChecked.Contains(COLUMN_REPORT_POINT) Then
						datarow.Item(COLUMN_REPORT_POINT) = currentReportPoint.Name
					End If
					If _valueGridColumnListChecked.Contains(COLUMN_TIME) Then
						' Rounding through Format before storing means sorting and filtering work
						' on the displayed value, e.g. 12.34 is stored as 12.3. Format and CDbl
						' both use the current culture, so the round trip matches.
						datarow.Item(COLUMN_TIME) = CDbl(Format(currentReportPoint.Time, "F1"))
					End If
					If _valueGridColumnListChecked.Contains(COLUMN_WINDOW) Then
						datarow.Item(COLUMN_WINDOW) = currentReportPoint.Window
					End If

					'Other columns only exist for valid points
					If currentReportPoint.IsValid Then
						' AbsResp, SD, Slope and LRSD stay DBNull for invalid points, so those
						' cells show blank rather than zero.
						If _valueGridColumnListChecked.Contains(COLUMN_ABS_RESP) Then
							datarow.Item(COLUMN_ABS_RESP) = CDbl(Format(currentReportPoint.AbsoluteResponse, "F1"))
						End If
						If _valueGridColumnListChecked.Contains(COLUMN_SD) Then
							datarow.Item(COLUMN_SD) = CDbl(Format(currentReportPoint.SD, NUMERICAL_ROUND_OFF))
						End If
						If _valueGridColumnListChecked.Contains(COLUMN_SLOPE) Then
							datarow.Item(COLUMN_SLOPE) = CDbl(Format(currentReportPoint.Slope, NUMERICAL_ROUND_OFF))
						End If
						If _valueGridColumnListChecked.Contains(COLUMN_LRSD) Then
							datarow.Item(COLUMN_LRSD) = CDbl(Format(currentReportPoint.LRSD, NUMERICAL_ROUND_OFF))
						End If
					End If
					If _valueGridColumnListChecked.Contains(COLUMN_BASELINE) Then
						' Baseline is a String column holding "Yes" or "No".
						datarow.Item(COLUMN_BASELINE) = IIf(currentReportPoint.IsBaseline, "Yes", "No")
					End If

					'Relative response depends on different conditions
					If currentReportPoint.IsRelativeResponseValid Then
						' RelResp is filled only when the point reports a valid relative response;
						' otherwise it stays blank.
						If _valueGridColumnListChecked.Contains(COLUMN_REL_RESP) Then
							datarow.Item(COLUMN_REL_RESP) = CDbl(Format(currentReportPoint.RelativeResponse, "F1"))
						End If
					End If
					currentReportPoint = Nothing
					Dim stringKeyword As String
					' Keyword values come from this curve, so each row shows the values of its own
					' curve. Keys go through the same hide and display-name rules used when the
					' columns were created, so they match the column names.
					For Each currentKeywordItem As KeywordItem In currentCurve.KeyWords
						If ReportPointTableConfigSettings.HideKeyword(currentKeywordItem.Key) = False Then
							stringKeyword = ReportPointTableConfigSettings.GetDisplayName(currentKeywordItem.Key)
							If _valueGridColumnListChecked.Contains(stringKeyword) Then

								'Numeric keyword items have to be retrieved as numeric values to enable sorting
								If currentDataTable.Columns.Item(stringKeyword).DataType Is Type.GetType(SYSTEM_TYPE_DOUBLE) Then
									' Numeric keyword cells stay DBNull when the value is empty.
									' Val reads the leading number with '.' as the decimal point,
									' so "12.5 nM" gives 12.5 and text with no number gives 0.
									If currentKeywordItem.Value <> "" Then
										datarow.Item(stringKeyword) = Val(currentKeywordItem.Value)
									End If
								Else
									' String keyword cells take the raw value, including an empty
									' one.
									datarow.Item(stringKeyword) = currentKeywordItem.Value
								End If
							End If
						End If
					Next
					' The row is added only after all its cells are set.
					currentDataTable.Rows.Add(datarow)
				Next
			Next
		Next
		Return dataExist
	End Function
#End Region

#Region "Save and Open"
	''' <summary>
	''' Writes a ReportPointTable section with the item name, the full and checked lists as
	''' ValueGridColumnName0, 1, … nodes, the type map as ColumnKey1/ColumnType1 pairs counted from
	''' 1, and the filter. On an exception it shows the stack trace and nothing is added to section.
	''' </summary>
	Private Sub SaveSettings(ByRef section As XmlSection)
		Try

			' This tag must equal REPORT_POINT_TABLE_XML_SECTION, because LoadSettings looks the
			' section up by that constant.
			Dim reportPointSection As New XmlSection("<ReportPointTable></ReportPointTable>")
			reportPointSection.AddChildNode(REPORT_POINT_TABLE_EVALUATION_ITEM, _name, XmlSectionValueNodeType.String)
			Dim valueRowSection As New XmlSection("<ValueGridColumnListFull></ValueGridColumnListFull>")
			Dim i As Integer = 0
			Dim currentKeyword As String

			' List nodes are numbered from 0, but LoadSettings reads every child node in document
			' order without looking at the number.
			For Each currentKeyword In _valueGridColumnListFull
				valueRowSection.AddChildNode(_VALUE_GRID_COLUMN_NAME_XML_NODE & i, currentKeyword, XmlSectionValueNodeType.String)
				i = i + 1
			Next
			reportPointSection.AddChildSection(valueRowSection)

			valueRowSection = New XmlSection("<ValueGridColumnListChecked></ValueGridColumnListChecked>")
			i = 0
			For Each currentKeyword In _valueGridColumnListChecked
				valueRowSection.AddChildNode(_VALUE_GRID_COLUMN_NAME_XML_NODE & i, currentKeyword, XmlSectionValueNodeType.String)
				i = i + 1
			Next
			reportPointSection.AddChildSection(valueRowSection)

			Dim columnTypeSection As XmlSection = New XmlSection("<ColumnKeyAndTypePair></ColumnKeyAndTypePair>")
			' Pairs are numbered from 1 without gaps, because LoadSettings counts up from 1 and
			' stops at the first missing ColumnKey node.
			i = 1
			Dim key As Type
			For Each kvp As KeyValuePair(Of String, Type) In _columnType
				columnTypeSection.AddChildNode(_COLUMN_KEY_NODE & i, kvp.Key, XmlSectionValueNodeType.String)
				key = kvp.Value
				' Only Double and String types write a ColumnType node; a key with any other type
				' is written without one.
				If key Is Type.GetType(SYSTEM_TYPE_DOUBLE) Then
					columnTypeSection.AddChildNode(_COLUMN_TYPE_NODE & i, SYSTEM_TYPE_DOUBLE, XmlSectionValueNodeType.String)
				ElseIf key Is Type.GetType(SYSTEM_TYPE_STRING) Then
					columnTypeSection.AddChildNode(_COLUMN_TYPE_NODE & i, SYSTEM_TYPE_STRING, XmlSectionValueNodeType.String)
				End If
				i += 1

			Next
			reportPointSection.AddChildSection(columnTypeSection)

			SaveFilterInformation(reportPointSection)

			section.AddChildSection(reportPointSection)
		Catch exc As Exception
			Util.EvalMessageBox("ReportPointsTable: Save: " & exc.StackTrace, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End Try
	End Sub

	''' <summary>
	''' The FilterInformation section is written only when a filter exists, so an unfiltered table
	''' saves no filter at all.
	''' </summary>
	Private Sub SaveFilterInformation(ByRef rptSection As XmlSection)
		If Not String.IsNullOrEmpty(_filterInformation) Then
			Try
				Dim columnKeyAndFilterTextPair As XmlSection = New XmlSection("<FilterInformation></FilterInformation>")
				columnKeyAndFilterTextPair.AddChildNode(_COLUMN_KEY_AND_FILTER_XML_STRING, _filterInformation, XmlSectionValueNodeType.String)
				rptSection.AddChildSection(columnKeyAndFilterTextPair)
			Catch exc As Exception
				Util.EvalMessageBox("ReportPointsTable: Save: " & exc.StackTrace, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End Try
		End If
	End Sub

	''' <summary>
	''' Restores the name, the column lists, the type map and the filter from the ReportPointTable
	''' section. With openFromMethod True, saved column names are kept only if they occur in the
	''' current data (GetKeywordList), and the first checked name that is missing sets
	''' _missingColmnsInEvalMethod. With False, every saved name is kept.
	''' </summary>
	Private Sub LoadSettings(ByRef section As XmlSection, ByVal openFromMethod As Boolean)
		Dim RptPointSection, currentSection As XmlSection
		Dim keywordList As New List(Of String)
		RptPointSection = section.GetSection(REPORT_POINT_TABLE_XML_SECTION)
		currentSection = New XmlSection(RptPointSection.GetNode(REPORT_POINT_TABLE_EVALUATION_ITEM))
		_name = currentSection.GetString

		If openFromMethod = True Then
			' Left empty when opening a template; the OrElse conditions below then skip the
			' membership test.
			keywordList = GetKeywordList()
		End If
		' Add value keyword list
		If RptPointSection.ContainsSetting(_VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION) Then
			currentSection = RptPointSection.GetSection(_VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION)
			If Not currentSection Is Nothing Then
				_valueGridColumnListFull = New ArrayList
				Dim importedColumn As XmlSection

				For Each currentNode As System.Xml.XmlNode In currentSection.GetChildNodes("")
					importedColumn = New XmlSection(currentNode)
					'Only load keyword if exists in evaluation methods
					If openFromMethod = False OrElse keywordList.Contains(importedColumn.GetString) Then
						_valueGridColumnListFull.Add(importedColumn.GetString)
					End If
				Next
			End If
		End If
           ' Cleared before the scan so that a warning from an earlier load is not repeated.
           _missingColmnsInEvalMethod = False
           If RptPointSection.ContainsSetting(_VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION) Then
               Dim warningIsPrompted As Boolean = False
               currentSection = RptPointSection.GetSection(_VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION)
               If Not currentSection Is Nothing Then
                   _valueGridColumnListChecked = New ArrayList
                   Dim importedColumn As XmlSection

                   For Each currentNode As System.Xml.XmlNode In currentSection.GetChildNodes("")
                       importedColumn = New XmlSection(currentNode)
                       Dim keyWordExists As Boolean = keywordList.Contains(importedColumn.GetString)
                       'Only load keyword if exists in evaluation methods
                       If openFromMethod = False OrElse keyWordExists Then
                           _valueGridColumnListChecked.Add(importedColumn.GetString)
                       End If

                       If Not warningIsPrompted Then
                           ' Only the first missing checked column sets the flag;
                           ' warningIsPrompted stops the test for the later ones.
                           If openFromMethod = True And keyWordExists = False Then

                               _missingColmnsInEvalMethod = True
                               warningIsPrompted = True
                           End If
                       End If
                   Next
               End If
           End If
           ' Add keyword type
           If RptPointSection.ContainsSetting(_COLUMN_KEY_AND_TYPE_PAIR_XML_SECTION) Then
			currentSection = RptPointSection.GetSection(_COLUMN_KEY_AND_TYPE_PAIR_XML_SECTION)
			Dim i As Integer = 1
               ' The type map is replaced whenever the section is listed, even if GetSection then
               ' returns Nothing.
               _columnType = New Dictionary(Of String, Type)
			If Not currentSection Is Nothing Then
				' Reads ColumnKey1/ColumnType1, then 2, and so on, until the first missing key. A
				' numbering gap ends the read early: keys 1, 2 and 4 load only 1 and 2. A repeated
				' key throws from Dictionary.Add.
				While True
					Dim key As String = currentSection.GetString(_COLUMN_KEY_NODE & i)
					Dim typeName As String = currentSection.GetString(_COLUMN_TYPE_NODE & i)
					If key Is Nothing Then
						Exit While
					End If
					' "System.Double" and "System.String" resolve through Type.GetType without an
					' assembly name.
					_columnType.Add(key, Type.GetType(typeName))
					i += 1
				End While
			End If
		End If

		LoadFilterInformation(RptPointSection, openFromMethod)

		' If still null then initiate the column list.
		If _valueGridColumnListFull Is Nothing And _
		_valueGridColumnListChecked Is Nothing And _
		_columnType Is Nothing Then
			' Builds the defaults only when none of the three sections was restored; partly
			' restored state is kept as it is.
			InitiateGridColumnList(False)
		End If
	End Sub

	''' <summary>
	''' Sets _enableWarningMessage again so a partial-filter warning can show after this load, then
	''' reads the text of the saved filter node. When the section or node is absent,
	''' _filterInformation keeps its previous value.
	''' </summary>
	Private Sub LoadFilterInformation(ByRef reportPointTableSection As XmlSection, ByVal openFromMethod As Boolean)
		Dim keywordList As New List(Of String)
		Dim currentSection As XmlSection
		_enableWarningMessage = True

		currentSection = reportPointTableSection.GetSection(_COLUMN_KEY_AND_FILTER_XML_SECTION)
		If Not currentSection Is Nothing Then
			Dim currentNode As System.Xml.XmlNode = currentSection.GetNode(_COLUMN_KEY_AND_FILTER_XML_STRING)
			If Not currentNode Is Nothing Then
				_filterInformation = currentNode.FirstChild.Value
			End If
		End If
	End Sub

	''' <summary>
	''' Returns the display names of all non-hidden keywords on the AnyCurve of each cycle, plus
	''' every fixed column name. LoadSettings uses it only for membership tests, so order and the
	''' chance of a fixed name appearing twice make no difference.
	''' </summary>
	Private Function GetKeywordList() As List(Of String)
		Dim KeywordList As New List(Of String)
		Dim currentCurve As CurveItem
		Dim keywordName As String
		For Each cycle As CycleItem In _dataReader.Cycles
			currentCurve = cycle.Curves.AnyCurve
			For Each currentKeywordItem As KeywordItem In currentCurve.KeyWords
				' Stored by display name because the checked list holds display names; the hide
				' test still uses the raw key.
				keywordName = ReportPointTableConfigSettings.GetDisplayName(currentKeywordItem.Key)
				If KeywordList.Contains(keywordName) = False Then
					If ReportPointTableConfigSettings.HideKeyword(currentKeywordItem.Key) = False Then
						KeywordList.Add(keywordName)
					End If
				End If
			Next
		Next

		'For the body of the grid
		KeywordList.Add(COLUMN_FILE)
		KeywordList.Add(COLUMN_CYCLE)
		KeywordList.Add(COLUMN_FLOWCELL)
		KeywordList.Add(COLUMN_TIME)
		KeywordList.Add(COLUMN_WINDOW)
		KeywordList.Add(COLUMN_ABS_RESP)
		KeywordList.Add(COLUMN_SD)
		KeywordList.Add(COLUMN_SLOPE)
		KeywordList.Add(COLUMN_LRSD)
		KeywordList.Add(COLUMN_BASELINE)
		KeywordList.Add(COLUMN_REL_RESP)
		KeywordList.Add(COLUMN_REPORT_POINT)

		Return KeywordList
       End Function

#End Region

#Region "Update content"

       ''' <summary>
       ''' Creates the form on first use, then refills the grid from a copy of the table inside
       ''' BeginUpdate/EndUpdate. FormatHeaders and FormatColumnNumbers run after
       ''' FillGridAndWireFilterBar because they write into the header cells and the bound columns
       ''' that call creates. The saved filter is applied after formatting, and the columns are
       ''' sized after that. Any pending missing-column warning and the user privileges are handled
       ''' at the end.
       ''' </summary>
       Friend Sub UpdateResultForm(Optional ByVal savedFilter As String = "", Optional ByVal savedFilterText As StringCollection = Nothing, Optional ByVal savedFilterTag As StringCollection = Nothing)
           Dim theContextMenu As New ContextMenu
           Dim table As New DataTable
           ' Initiate form if not created, and initialize if a new Result form is created.
           If _reportPointTableForm Is Nothing Then
               _reportPointTableForm = New ReportPointTableForm
               _reportPointTableForm.Initialize(Me, _name)
           End If

           ' Copy tables to view table
           table = _theDataSet.Tables(REPORT_POINT_TABLE).Copy

           ' Initiate wrapper
		If _gridWrapperForm Is Nothing Then
			' The wrapper is bound to the grid of the current form; DisconnectFromView clears both
			' references, so a later call builds both again together.
			_gridWrapperForm = New GridDataBoundWrapper(_reportPointTableForm._reportPointGridUserControl._reportPointGrid)
			AddHandler _gridWrapperForm.FilterTextUpdated, AddressOf GridFilterBarTextChanged
		End If

           ' Update table and filter bar
           If table.Columns.Count > 0 Then
               With _gridWrapperForm
                   .BeginUpdate()
                   .SetDataSource(Nothing)
                   .ClearSortingColumns()
                   .FillGridAndWireFilterBar(table, ROW_FOR_TAG_NUMBER + 1)
                   _reportPointTableForm._reportPointGridUserControl.Init(_gridWrapperForm, _onlyOneFileIsOpened, _valueGridColumnListChecked.Count)
                   FormatHeaders(_gridWrapperForm, _reportPointTableForm._reportPointGridUserControl._reportPointGrid)
                   FormatColumnNumbers(_gridWrapperForm)
                   ' When the filter applies only in part, one message is shown. Clearing
                   ' _missingColmnsInEvalMethod stops the same text from appearing again below,
                   ' and clearing _enableWarningMessage suppresses it until the next
                   ' LoadFilterInformation.
                   If .ApplyFilter(_filterInformation) = FilterStatus.PARTIALLY_APPLIED And _
                       _enableWarningMessage Then
                       Util.EvalMessageBox(MISSING_COLUMN_OR_FILTER_DATA, MessageBoxButtons.OK, MessageBoxIcon.Information)
                       _missingColmnsInEvalMethod = False
                       _enableWarningMessage = False
                   End If
                   ' Sizes the columns over the header row and the two rows below it, starting
                   ' after the row-number column.
                   .ResizeColumnsToFitContents(ROW_FOR_TAG_NUMBER, COL_FIRST + 1, ROW_FOR_TAG_NUMBER + 2, _gridWrapperForm.Grid.Model.ColCount, True, True)
                   .AddCopyPasteMenu(theContextMenu, True, False, False, False, True)
                   .EventToolTip()

                   .EndUpdate()
                   .RefreshGrid()
               End With
           End If

           ' Shows the missing-column warning when no filter warning already covered it.
           If _missingColmnsInEvalMethod Then
               Util.EvalMessageBox(MISSING_COLUMN_OR_FILTER_DATA, MessageBoxButtons.OK, MessageBoxIcon.Information)
               _missingColmnsInEvalMethod = False
               _enableWarningMessage = False
           End If
           ApplyUserPrivileges()
       End Sub

       ''' <summary>
       ''' Adds a read-only column of the given type between BeginInit and EndInit. Adding a name
       ''' the table already has throws, so the checked list must not contain the same name twice.
       ''' </summary>
       Private Sub AddColumn(ByVal table As DataTable, ByVal columnName As String, ByVal FormatType As Type)
           'Beginning initializing of table set
           table.BeginInit()

           'Add columns
           table.Columns.Add(columnName)

           'Set the System type of the column
           table.Columns(columnName).DataType = FormatType

           'Make column readonly and then end initializing of table set
           table.Columns(columnName).ReadOnly = True

           'ending initialization
           table.EndInit()
       End Sub

       ''' <summary>
       ''' Returns the text after the second underscore, e.g. "Sample_1_Conc" gives "Conc".
       ''' </summary>
       Private Function RetrieveKeywordName(ByVal columnName As String) As String
           Dim ICurrentPosition As Integer
           Dim ILength As Integer = columnName.Length
           ICurrentPosition = InStr(columnName, "_")
           ICurrentPosition = InStr(ICurrentPosition + 1, columnName, "_")
           Return columnName.Substring(ICurrentPosition, ILength - ICurrentPosition)
       End Function

       ''' <summary>
       ''' Returns the text up to and including the second underscore, e.g. "Sample_1_Conc" gives
       ''' "Sample_1_". A name with fewer than two underscores gives an empty string, and any
       ''' exception gives a single space.
       ''' </summary>
       Friend Function RetrieveInjectionName(ByVal columnName As String) As String
           Try
               Dim ICurrentPosition As Integer
               Dim injectionName As String
               ICurrentPosition = InStr(columnName, "_")
               ICurrentPosition = InStr(ICurrentPosition + 1, columnName, "_")
               If ICurrentPosition > 0 Then
                   injectionName = columnName.Substring(0, ICurrentPosition)
               Else
                   injectionName = ""
               End If
               Return injectionName
           Catch exc As Exception
               Return " "
           End Try
       End Function

       ''' <summary>
       ''' Turns "Sample_1_" into "Sample 1 ": the text before the first underscore, a space, the
       ''' text between the two underscores (dropping the last character), and a trailing space. An
       ''' input with no underscore is returned unchanged, and an empty or blank input gives a
       ''' single space.
       ''' </summary>
       Private Function RemoveUnderscoreFromInjectionName(ByVal injectionName As String) As String
           Dim underscorePosition As Integer
           If injectionName.Trim <> "" Then
               underscorePosition = InStr(injectionName, "_")
               If underscorePosition = 0 Then
                   Return injectionName
               End If
               Dim firstWord As String = injectionName.Substring(0, underscorePosition - 1)
               Dim secondWord As String = injectionName.Substring(underscorePosition, injectionName.Length - underscorePosition - 1)
               Return firstWord & " " & secondWord & " "
           Else
               Return " "
           End If
       End Function

       ''' <summary>
       ''' Double for keys listed in NumericalKeywordNames, so those columns sort numerically;
       ''' String for every other key.
       ''' </summary>
       Private Function GetKeywordSystemType(ByVal currentKeyword As String) As Type
           If _dataReader.NumericalKeywordNames().Contains(currentKeyword) Then
               Return Type.GetType(SYSTEM_TYPE_DOUBLE)
           Else
               Return Type.GetType(SYSTEM_TYPE_STRING)
           End If
       End Function

       ''' <summary>
       ''' For an item created by a published method, the column selection button is disabled and
       ''' the grid wrapper is unwired; otherwise the button is enabled.
       ''' </summary>
       Private Sub ApplyUserPrivileges()
           _reportPointTableForm.EnableColloumSelectionButton(Not CreatedByPublishedMethod)
           If CreatedByPublishedMethod Then
               _gridWrapperForm.UnwireGrid()
           End If
       End Sub

       ''' <summary>
       ''' Rebuilds the data set, then redraws the grid unless the caller passed cancel as True, in
       ''' which case a warning box is shown instead. Nothing in this method sets cancel.
       ''' </summary>
       Friend Sub UpdateReportPointTable(ByVal section As XmlSection, Optional ByRef cancel As Boolean = False)
           Dim strMessage As String = ""
           LoadReportPointTableDataSet()
           If cancel = False Then
               UpdateResultForm()
           Else
               Util.EvalMessageBox(strMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
           End If
       End Sub

       ''' <summary>
       ''' Gives the wrapper a new copy of the current table each time it asks for one.
       ''' </summary>
       Private Sub GetDataTable(ByRef currentDataTable As DataTable, ByVal gridName As String) Handles _gridWrapperForm.GetDataTable
           currentDataTable = _theDataSet.Tables(REPORT_POINT_TABLE).Copy
       End Sub
#End Region

#Region "Disconnect"

       '-----------------------------------------------------------------------------------------
       '
       ' Disconnect
       '
       '-----------------------------------------------------------------------------------------
       Protected Overrides Sub OnClose()
           ' Only the form reference is dropped here; the wrapper survives until
           ' DisconnectFromView.
           _reportPointTableForm = Nothing
           ' Raise Event will try to close windows which are children.
           ' But we do not want to close this disconnect itself.
           RaiseEvent OnCloseWindow()
       End Sub

       Public Overrides Sub DisconnectFromView()
           ' Clearing both makes the next UpdateResultForm build a new form and wrapper.
           _reportPointTableForm = Nothing
           _gridWrapperForm = Nothing
       End Sub

#End Region

#Region "Create"

       '-----------------------------------------------------------------------------------------
       '
       ' Create
       '
       '-----------------------------------------------------------------------------------------
       Protected Overrides Sub Initialize()
           ' The config settings must be initialized first, because HideKeyword and GetDisplayName
           ' read the shared collections it creates. The concentration unit is computed once,
           ' here.
           ReportPointTableConfigSettings.Initialize()
           GetConcentrationUnit()
       End Sub

       Protected Overrides Function OnEdit(ByVal parent As MdiParentBaseForm) As Boolean
           ' Returns False without opening anything.
           Return False
       End Function

       Protected Overrides Sub OnCreate(ByVal parent As System.Windows.Forms.Form, ByRef cancel As Boolean)
           ' The form is created and named before the grid is filled. The file count is checked
           ' before InitiateGridColumnList so that the File column is included for multi-file
           ' data. When no report points exist, creation is cancelled and a message is shown.
           _reportPointTableForm = New ReportPointTableForm

           _name = REPORT_POINT_TABLE
           _reportPointTableForm.Initialize(Me, _name)

           If _dataReader.NumberOfResultFiles > 1 Then
               _onlyOneFileIsOpened = False
           End If

           ' Initiate the table
           InitiateGridColumnList(False)
           If InitiateReportPointGrid(True) = False Then
               cancel = True
               Util.EvalMessageBox(NO_REPORT_POINT_DATA_EXISTS, MessageBoxButtons.OK, MessageBoxIcon.Information)
           Else
               UpdateResultForm()
           End If
       End Sub
#End Region

#Region "Show result"
       '-----------------------------------------------------------------------------------------
       '
       ' Show Results
       '
       '-----------------------------------------------------------------------------------------
       Protected Overrides Sub OnShowResults(ByVal MDIParent As MdiParentBaseForm)
           ' Passes the parent form to the OnShow listeners.
           RaiseEvent OnShow(MDIParent)
       End Sub
#End Region

#Region "Update entire table"
       '*********************************************************************************************
       ' OnUpdate
       '
       ' Any step in the evaluation process will end up with this method being called. 
       ' This method is therefore the initial entry-point for updating the results.
       '*********************************************************************************************
       Protected Overrides Sub OnUpdate(ByVal type As UpdateType)
           ' Only a Curves or Cycles flag triggers a rebuild. The existing column lists are
           ' reused, so keywords that appear in new data get no column here.
           If (type And UpdateType.Curves) > 0 Or (type And UpdateType.Cycles) > 0 Then
               If _dataReader.NumberOfResultFiles > 1 Then
                   _onlyOneFileIsOpened = False
               End If
               LoadReportPointTableDataSet()
               UpdateResultForm()
           End If
       End Sub

#End Region

#Region "Open from Template"
       Protected Overrides Sub OpenItemSpecific(ByVal section As XmlSection)
           ' The file-count flag is set before loading, and the settings are loaded unfiltered, as
           ' a template keeps all its saved columns.
           If _dataReader.NumberOfResultFiles > 1 Then
               _onlyOneFileIsOpened = False
           End If
           LoadSettings(section, False)
           UpdateReportPointTable(section)
       End Sub

       Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, ByRef cancel As Boolean, ByRef message As String)
           ' Loads the settings filtered against the current data, then
           ' InitiateGridColumnList(True) fills any list that is still Nothing and offers new
           ' keywords without checking them. cancel is passed through to UpdateReportPointTable.
           If _dataReader.NumberOfResultFiles > 1 Then
               _onlyOneFileIsOpened = False
           End If
           LoadSettings(section, True)

           InitiateGridColumnList(True)

           UpdateReportPointTable(section, cancel)
       End Sub

#End Region

#Region "Save as Template"
       Protected Overrides Sub SaveItemSpecific(ByRef section As XmlSection)
           ' Templates and methods store the same ReportPointTable section.
           SaveSettings(section)
       End Sub
#End Region

#Region "Save to Method"
       Protected Overrides Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)
           ' Same section as the template save; cancel is never set here.
           SaveSettings(section)
       End Sub

       ''' <summary>
       ''' Builds a text preview with the title, the checked columns in order and one "column:
       ''' condition" row for each part of the filter. It always returns True.
       ''' </summary>
       Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean

           Dim previewGenerator As New EvalItemPreviewGenerator()
           With previewGenerator
               .AddUnderlinedRow("Report point table")

               ' Columns

               If _valueGridColumnListChecked IsNot Nothing Then
                   .AddEmptyRow()
                   .AddRow("Columns")
                   For Each currentColumn As String In _valueGridColumnListChecked
                       .AddIndentedRow(currentColumn)
                   Next
               End If

               'Filters
               If Not String.IsNullOrEmpty(_filterInformation) Then
                   .AddEmptyRow()
                   .AddRow("Filter")
                   ' Splits the RowFilter string into column and condition pairs for display.
                   Dim filter As KeyValuePair(Of String, String)() = GridFilterParser.ParseRowFilter(_filterInformation)
                   For Each filterColumn As KeyValuePair(Of String, String) In filter
                       .AddIndentedRow(filterColumn.Key & ":", filterColumn.Value)
                   Next
               End If
           End With

           evalItemPreview = previewGenerator.ToString
           Return True

       End Function

#End Region

#Region "Update name"

       '-----------------------------------------------------------------------------------------
       '
       ' OnUpdateName
       '
       '-----------------------------------------------------------------------------------------
       Protected Overrides Sub UpdateName()
       End Sub

#End Region

#Region "Print"
       '-----------------------------------------------------------------------------------------
       '
       ' Print
       '
       '-----------------------------------------------------------------------------------------
       Protected Overrides Sub Print(ByVal e As PrepareReportSectionEventArgs)

           ' Prints the grid as it is currently shown.
           FillReportWithGrid("Table", _gridWrapperForm.Grid, e)

       End Sub


       Public Overloads Overrides Sub UpdatePrintSections()
           ' Replaces any earlier sections with one section that is always included, titled with
           ' the class name and the item name.
           ClearAllPrintSections()
           AddPrintSection("ReportpointTable", _className & ": " & _name, PrintInclusionStatus.ForcedIn)
       End Sub

#Region "Report variables"

       ''' <summary>
       ''' Renders the grid into metafiles sized by the report variable's maximum width and rows,
       ''' and adds one table row per metafile. Before rendering it clears the selection, unfreezes
       ''' all columns and reduces frozen rows to one; afterwards it restores the frozen counts it
       ''' changed and reselects the saved ranges.
       ''' </summary>
       Private Sub FillReportWithGrid(ByVal variableName As String, _
        ByRef grid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid, _
        ByRef e As PrepareReportSectionEventArgs)

           'Save selected cells and remove selection in grid
           Dim oldSelection As GridDataBoundWrapper = New GridDataBoundWrapper(grid)
           'Remove selections and restore this later
           Dim oldSelectionList As New ArrayList
           For Each selection As Syncfusion.Windows.Forms.Grid.GridRangeInfo In grid.Selections
               oldSelectionList.Add(selection)
           Next
           grid.Selections.Clear()
           'Unfreeze all frozen columns
           Dim copyOfTheOriginalForzenColCount, copyOfTheOriginalForzenRowCount As Integer
           ' The frozen column count is saved only when columns are frozen, so the restore below
           ' runs only in that case.
           If grid.Model.Cols.FrozenCount > 0 Then
               copyOfTheOriginalForzenColCount = grid.Model.Cols.FrozenCount
               grid.Model.Cols.FrozenCount = 0
           End If
           'Report failed if no tags are defined
           If grid.Model.Rows.FrozenCount > 1 Then
               ' More than one frozen row is reduced to one during rendering and put back
               ' afterwards.
               copyOfTheOriginalForzenRowCount = grid.Model.Rows.FrozenCount
               grid.Model.Rows.FrozenCount = 1
           End If

           Dim maxWidth As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.MaxWidth)
           Dim maxRows As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.MaxRows)

           ' A separate wrapper around the same grid produces the metafiles.
           Dim listOfMetafiles As ArrayList = oldSelection.CreateMetafiles(maxWidth, maxRows)

           For Each currentMetaFile As System.Drawing.Imaging.Metafile In listOfMetafiles
               e.TableRows.AddTableRow().SetColumnVariable(variableName, currentMetaFile)
           Next

           If copyOfTheOriginalForzenColCount > 0 Then
               grid.Model.Cols.FrozenCount = copyOfTheOriginalForzenColCount
           End If
           If copyOfTheOriginalForzenRowCount > 1 Then
               grid.Model.Rows.FrozenCount = copyOfTheOriginalForzenRowCount
           End If
           'Restore the selected cells
           For Each currentSelection As Syncfusion.Windows.Forms.Grid.GridRangeInfo In oldSelectionList
               ' Ranges are reselected in the order they were saved.
               grid.Selections.SelectRange(currentSelection, True)
           Next

       End Sub

#End Region

#End Region

#Region "Export To XML"
       Protected Overrides Function IncludeInExportToXML() As Boolean
           Return True
       End Function

       ''' <summary>
       ''' Walks the grid model from row 1, the header row, skipping row 2, the filter bar; the tag
       ''' row 0 is not exported. Header cells become Column1, Column2, … nodes. Each later row
       ''' becomes one tab-separated line ending in CrLf, and all lines go into a CDATA Data node.
       ''' Column 0, the row-number column, is included.
       ''' </summary>
       Protected Overrides Sub ExportToXMLItem(ByRef section As XmlSection)
           Dim countColumn As Integer = 0
           Dim reportPointSection As XmlSection
           Dim stringBuilder As New System.Text.StringBuilder
           Dim isFirstDataRow As Boolean = True
           Dim counterColumn As Integer
           Dim excludeColoumnList As New List(Of Integer)
           reportPointSection = New XmlSection("<Table></Table>")
           reportPointSection.AddAttribute("Name", "ReportTable")
           ' The filter bar row below the header row is not exported
           Dim countRow As Integer = 1
           Dim cellTextDouble As Double
           Dim cellText As String
           Dim filterBarRow As Integer = countRow + 1
           Dim firstRow As Boolean = True
           With _gridWrapperForm.Grid.Model
               For currentRow As Integer = countRow To .RowCount
                   If currentRow <> filterBarRow Then
                       counterColumn = 0
                       For currentColumn As Integer = 0 To .ColCount
                           counterColumn += 1
                           ' Double cell values are written with invariant formatting, so 1234.5
                           ' is written as "1234.5" under any locale.
                           If TypeOf (.Item(currentRow, currentColumn).CellValue) Is Double Then
                               cellTextDouble = CDbl(.Item(currentRow, currentColumn).CellValue)
                               cellText = cellTextDouble.ToString(Globalization.NumberFormatInfo.InvariantInfo)
                           Else
                               cellText = .Item(currentRow, currentColumn).Text
                           End If

                           If isFirstDataRow = True Then
                               If currentRow = 1 Then
                                   ' Every column index seen in the header row is recorded, and
                                   ' later rows emit only cells whose index is in this list.
                                   excludeColoumnList.Add(counterColumn)
                                   countColumn += 1
                                   reportPointSection.AddChildNode("Column" & CStr(countColumn), cellText, XmlSectionValueNodeType.String)
                               End If
                           Else
                               If excludeColoumnList.Contains(counterColumn) = True Then
                                   ' firstRow puts a tab before every cell of a line except the
                                   ' first.
                                   If firstRow = False Then
                                       stringBuilder.Append(ControlChars.Tab)
                                   End If
                                   stringBuilder.Append(cellText)
                                   firstRow = False
                               End If
                           End If
                           cellText = String.Empty
                       Next
                       stringBuilder.Append(ControlChars.CrLf)
                       firstRow = True
                       isFirstDataRow = False
                   End If
               Next
           End With

           ' Adding section to the report point table section
           reportPointSection.AddChildNode("Data", stringBuilder.ToString, XmlSectionValueNodeType.CData)
           section.AddChildSection(reportPointSection)
       End Sub

#End Region

#Region "Export To Excel"
       Protected Overrides Function IncludeInExportToExcel() As Boolean
           Return True
       End Function

       ''' <summary>
       ''' Populates the target ExcelWorksheet with the data of the grid.
       ''' </summary>
       ''' <param name="workSheet">The worksheet to fill.</param>
	Protected Overloads Overrides Sub ExportToExcelItem(ByVal workSheet As ExportToExcel.ExcelWorkSheet)
		' Walks the rows from 1, skipping the filter bar row, and writes every column of each row,
		' including column 0, moving to the next worksheet row after each grid row. Doubles are
		' found through the cell Tag and written in the current culture. Cells of the column whose
		' row 0 text is "Fc" get a leading apostrophe so the worksheet keeps them as text.
		Dim numericData As Double
           Dim countRow As Integer = 1
           Dim filterBarRow As Integer = countRow + 1
		With _gridWrapperForm.Grid.Model
			' An empty grid writes nothing.
			If .RowCount = 0 Then
				Exit Sub
			End If
			For currentRow As Integer = countRow To .RowCount
				If currentRow <> filterBarRow Then
					For countColumn As Integer = 0 To .ColCount
						If TypeOf (.Item(currentRow, countColumn).Tag) Is Double Then
							numericData = CDbl(.Item(currentRow, countColumn).Tag)
							workSheet.InsertText(numericData.ToString(Globalization.NumberFormatInfo.CurrentInfo))
						Else
							If .Item(0, countColumn).Text.ToUpper.Equals(COLUMN_FLOWCELL.ToUpper) Then
								workSheet.InsertText("'" & .Item(currentRow, countColumn).Text)
							Else
								workSheet.InsertText(.Item(currentRow, countColumn).Text)
							End If
						End If
					Next
					workSheet.GotoNextRow()
				End If
			Next
		End With
	End Sub

       Protected Overrides Function ValidateExcelExportDataLimit() As ExcelExportValidationResult
           ' Exports go ahead by default. Above the row limit, the data is marked as too large and
           ' the user's Yes or No decides whether the export continues.
           Dim validationResult = New ExcelExportValidationResult()
           validationResult.IsContinueExport = True
           validationResult.IsDataSmallEnoughToExportInExcel = True

           If _gridWrapperForm.Grid.Model.RowCount > MAX_ROWS_LIMIT_FOR_REPORT_POINT_TABLE Then
               validationResult.IsDataSmallEnoughToExportInExcel = False
               If Util.EvalMessageBox(My.Resources.REPORT_POINT_MAX_ROWS_LIMIT, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                   validationResult.IsContinueExport = True
               Else
                   validationResult.IsContinueExport = False
               End If
           End If

           Return validationResult

       End Function

#End Region

#Region "Help topic"

       ''' <summary>
       ''' Displays the specified help topic, based on the global HelpTopic enumeration.
       ''' </summary>
       ''' <param name="owner">The owner for any modal dialogues that may be opened.</param>
       ''' <param name="topic">The topic to be shown.</param>
       Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic)
           Try
               Help.HelpManager.Instance.ShowHelp(owner, HelpNavigator.Topic, HelpTopicToString(topic))
           Catch exp As Exception
               ' Errors from the help system are shown in a dialog owned by owner instead of being
               ' passed up.
               ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, exp)
           End Try
       End Sub

       ''' <summary>
       ''' Converts the specified help topic, based on the global HelpTopic
       ''' enumeration, to a string. The string representaiton is used when
       ''' communicating with the Help environment.
       ''' </summary>
       ''' <param name="topic">The topic to convert.</param>
       ''' <returns>The string representation of the topic.</returns>
       Friend Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
           ' The enum member name follows a fixed prefix, giving the topic string passed to the
           ' help system.
           Return "ReportPointTable_" & topic.ToString
       End Function

#End Region

       Private Sub GridFilterBarTextChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridFilterBarTextChangedEventArgs)
           ' Keeps _filterInformation in step with the filter bar so that saving, preview and the
           ' next redraw use the latest filter.
           _filterInformation = _gridWrapperForm.FilterBar.RowFilter
       End Sub
#End Region

End Class
