' Builds and shows a read-only table of report points, one row for each report point of each curve
' in each cycle that _dataReader supplies. The table has fixed measurement columns followed by
' curve keyword columns. On create, the column lists and their types are fixed first:
' InitiateGridColumnList builds them, or LoadSettings restores them from XML on open.
' LoadReportPointTableDataSet then builds a DataTable from those lists, and UpdateResultForm binds
' a copy of it to the grid and formats headers, units and numbers. _valueGridColumnListFull,
' _valueGridColumnListChecked and _columnType are shared by table building, persistence and
' export. Printing renders the live grid, while the Excel, RPT and XML exports rebuild text from
' _dataReader.GetReportPointTable.
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.Data
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Windows.Forms.ReportControl
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms
Imports System.Windows.Forms
Imports Solrato.X100.Evaluation.EvaluationManagement

''' <summary>
''' Overrides of the EvaluationItemBase hooks supply this item's create, open, update, save, print
''' and export behaviour.
''' </summary>
Public Class ReportPointTable
    Inherits Solrato.X100.Evaluation.EvaluationManagement.EvaluationItemBase


#Region " Private data members "
    ' Variables
    Private WithEvents _reportPointTableForm As ReportPointTableForm
    ''' <summary>
    ''' Declared WithEvents so that GetDataTable can handle the wrapper's GetDataTable event;
    ''' UpdateResultForm replaces the wrapper whenever the form's grid instance changes.
    ''' </summary>
    Private WithEvents _gridWrapperForm As GridDataBoundWrapper
    ''' <summary>
    ''' Holds one table, named REPORT_POINT_TABLE, which LoadReportPointTableDataSet replaces
    ''' wholesale; the grid, the header code and the number formatting each work on a Copy of it.
    ''' </summary>
    Private _theDataSet As DataSet
    ''' <summary>
    ''' Starts True and is set False by OnCreate, OnUpdate and the open hooks once more than one
    ''' result file is present; nothing in this class sets it back to True.
    ''' </summary>
    Private _onlyOneFileIsOpened As Boolean = True
    ''' <summary>
    ''' Mirrors referencePointFound from FormatHeaders, i.e. whether at least one boundary between
    ''' two inject groups was found in the header row.
    ''' </summary>
    Private _fileContainsAtLeastTwoSampleInject As Boolean
    ''' <summary>
    ''' Either the unit shared by all result files, or "Varies"; AddUnitToHeader appends it in
    ''' brackets to concentration headers.
    ''' </summary>
    Private _concentrationUnit As String
    ''' <summary>
    ''' Raw keys: the fixed column names plus the unrenamed keyword keys. It decides which keywords
    ''' already have a column, and which header fields the Excel and RPT exports keep.
    ''' </summary>
    Private _valueGridColumnListFull As ArrayList
    ''' <summary>
    ''' Display names in column order; every entry becomes a DataTable column, so the names must be
    ''' unique, because DataTable column names cannot repeat.
    ''' </summary>
    Private _valueGridColumnListChecked As ArrayList
    ''' <summary>
    ''' Keyed by display name (not raw key) and giving the DataType of each DataTable column.
    ''' </summary>
    Private _columnType As Dictionary(Of String, Type)

    ' Constants
    Private Const REPORT_POINT_TABLE As String = "Report Point Table"
    ''' <summary>
    ''' Type names resolved with Type.GetType, and also written verbatim as the type values in the
    ''' saved XML.
    ''' </summary>
    Private Const SYSTEM_TYPE_STRING As String = "System.String"
    Private Const SYSTEM_TYPE_DOUBLE As String = "System.Double"
    ''' <summary>
    ''' "G4" keeps four significant digits, e.g. 0.000123456 becomes 0.0001235; it is used both to
    ''' round SD, Slope and LRSD values and to format their grid columns.
    ''' </summary>
    Friend Const NUMERICAL_ROUND_OFF As String = "G4"
    ''' <summary>
    ''' These fixed names are DataTable column names. The exports also compare them against the
    ''' header fields of GetReportPointTable, so a fixed column is exported only if its name equals
    ''' a header field there.
    ''' </summary>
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
    ''' FormatHeaders shows BlockName and BlockType as "Assay Step" and "Assay Step Purpose" instead
    ''' of their raw names.
    ''' </summary>
    Private Const COLUMN_BLOCKNAME As String = "BlockName"
    Private Const COLUMN_BLOCKTYPE As String = "BlockType"
    ''' <summary>
    ''' Header suffixes that make AddUnitToHeader append the concentration unit, or "[Da]" for the
    ''' uppercased MW.
    ''' </summary>
    Private Const KEYWORD_CONCENTRATION As String = "Conc"
    Private Const KEYWORD_CONC1 As String = "Conc1"
    Private Const KEYWORD_CONC2 As String = "Conc2"
    Private Const KEYWORD_CONCB As String = "ConcB"
    Private Const KEYWORD_MW As String = "MW"
    Private Const KEYWORD_ASSAY_STEP_NAME As String = "Assay Step"
    Private Const KEYWORD_ASSAY_STEP_PURPOSE As String = "Assay Step Purpose"
    ''' <summary>
    ''' COL_FIRST also serves as grid row 0, the merged group caption row (see HideRow and
    ''' MergeColumns). Grid column 0 is the row header, so DataTable column i appears in grid column
    ''' i + 1.
    ''' </summary>
    Private Const COL_FIRST As Integer = 0
    Private Const COL_FILE As Integer = 1
    ''' <summary>
    ''' Grid row 1 holds the per-column header text and row 2 the filter bar, so data rows start at
    ''' ROW_FILTER + 1.
    ''' </summary>
    Private Const ROW_FOR_TAG_NUMBER As Integer = 1
    Private Const ROW_FILTER As Integer = 2
    ''' <summary>
    ''' Keyword keys that start with these prefixes are placed after the plain keywords and grouped
    ''' under merged captions, one caption per text up to the second underscore.
    ''' </summary>
    Private Const SAMPLE_INJECT As String = "Sample_"
    Private Const GENERAL_INJECT As String = "General_"

    ''' <summary>
    ''' XML element names used by SaveSettings and LoadSettings; list entries get a numeric suffix,
    ''' e.g. ValueGridColumnName0, ColumnKey1.
    ''' </summary>
    Private Const REPORT_POINT_TABLE_XML_SECTION As String = "ReportPointTable"
    Private Const REPORT_POINT_TABLE_EVALUATION_ITEM As String = "ReportPointTableName"

    ' ToolTip constants
    Private Const TOOLTIP_AUTO_POP_DELAY As Integer = 5000
    Private Const TOOLTIP_INITIAL_DELAY As Integer = 1000
    Private Const TOOLTIP_RESHOW_DELAY As Integer = 500

    ''' <summary>
    ''' Shown by OnCreate, which also cancels creation, when no curve in any cycle has a report
    ''' point.
    ''' </summary>
    Private Const NO_REPORT_POINT_DATA_EXISTS As String = "The file does not contain report points data."

    ' grid columns xml
    Private Const _VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION As String = "ValueGridColumnListFull"
    Private Const _VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION As String = "ValueGridColumnListChecked"
    Private Const _VALUE_GRID_COLUMN_NAME_XML_NODE As String = "ValueGridColumnName"
    Private Const _COLUMN_KEY_AND_TYPE_PAIR_XML_SECTION As String = "ColumnKeyAndTypePair"
    Private Const _COLUMN_KEY_NODE As String = "ColumnKey"
    Private Const _COLUMN_TYPE_NODE As String = "ColumnType"

#End Region

#Region " Events "
    ' Event handling interface
    ' ------------------------
    Friend Event OnShow(ByVal MDIParent As System.Windows.Forms.Form)
    ''' <summary>
    ''' Raised by OnClose after the form reference has been dropped.
    ''' </summary>
    Friend Event OnCloseWindow()
#End Region

#Region " Properties "

    ''' <summary>
    ''' Get returns the field instance itself, so callers edit the live list; changes take effect
    ''' only at the next LoadReportPointTableDataSet.
    ''' </summary>
    Friend Property ValueGridColumnListFull() As ArrayList
        Get
            Return _valueGridColumnListFull
        End Get
        Set(ByVal value As ArrayList)
            _valueGridColumnListFull = value
        End Set
    End Property

    ''' <summary>
    ''' Same live-instance behaviour as ValueGridColumnListFull. The table builds its columns from
    ''' this list, so every entry needs a matching key in _columnType.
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

#Region " Public methods "

#End Region

#Region " Protected methods (overridable) "


#End Region

#Region " Private and friend methods "

    ''' <summary>
    ''' In create mode the DataSet is built and the result says whether any report point exists;
    ''' OnCreate cancels when it is False. In edit mode nothing is built and True is returned.
    ''' </summary>
    Friend Function InitiateReportPointGrid(ByVal createMode As Boolean) As Boolean
        Dim resultGridContextMenu As New ContextMenu


        If createMode Then
            Return LoadReportPointTableDataSet()
        Else 'edit mode
            Return True
        End If
    End Function

    ''' <summary>
    ''' Fills the fixed columns only when the lists are Nothing, so lists restored by LoadSettings
    ''' keep their content. Keyword columns are then appended in three sorted passes: plain
    ''' keywords, Sample_ keywords, and finally General_ keywords.
    ''' </summary>
    Private Sub InitiateGridColumnList()
        ' Dictionary.Add throws on a key that already exists, so this branch relies on _columnType
        ' not yet holding the fixed names whenever the full list is Nothing.
        If _valueGridColumnListFull Is Nothing Then
            _valueGridColumnListFull = New ArrayList()
            If _columnType Is Nothing Then _columnType = New Dictionary(Of String, Type)

            ' File is added only if OnCreate, or another hook, has already set the flag, i.e. more
            ' than one result file existed before this call.
            If _onlyOneFileIsOpened = False Then
                _valueGridColumnListFull.Add(COLUMN_FILE)
                _columnType.Add(COLUMN_FILE, System.Type.GetType(SYSTEM_TYPE_DOUBLE))
            End If
            _valueGridColumnListFull.Add(COLUMN_CYCLE)
            _columnType.Add(COLUMN_CYCLE, System.Type.GetType(SYSTEM_TYPE_DOUBLE))
            _valueGridColumnListFull.Add(COLUMN_FLOWCELL)
            _columnType.Add(COLUMN_FLOWCELL, System.Type.GetType(SYSTEM_TYPE_STRING))
            _valueGridColumnListFull.Add(COLUMN_REPORT_POINT)
            _columnType.Add(COLUMN_REPORT_POINT, System.Type.GetType(SYSTEM_TYPE_STRING))
            _valueGridColumnListFull.Add(COLUMN_TIME)
            _columnType.Add(COLUMN_TIME, System.Type.GetType(SYSTEM_TYPE_DOUBLE))
            _valueGridColumnListFull.Add(COLUMN_WINDOW)
            _columnType.Add(COLUMN_WINDOW, System.Type.GetType(SYSTEM_TYPE_DOUBLE))
            _valueGridColumnListFull.Add(COLUMN_ABS_RESP)
            _columnType.Add(COLUMN_ABS_RESP, System.Type.GetType(SYSTEM_TYPE_DOUBLE))
            _valueGridColumnListFull.Add(COLUMN_SD)
            _columnType.Add(COLUMN_SD, System.Type.GetType(SYSTEM_TYPE_DOUBLE))
            _valueGridColumnListFull.Add(COLUMN_SLOPE)
            _columnType.Add(COLUMN_SLOPE, System.Type.GetType(SYSTEM_TYPE_DOUBLE))
            _valueGridColumnListFull.Add(COLUMN_LRSD)
            _columnType.Add(COLUMN_LRSD, System.Type.GetType(SYSTEM_TYPE_DOUBLE))
            _valueGridColumnListFull.Add(COLUMN_REL_RESP)
            _columnType.Add(COLUMN_REL_RESP, System.Type.GetType(SYSTEM_TYPE_DOUBLE))
            _valueGridColumnListFull.Add(COLUMN_BASELINE)
            ' Baseline is a string column because AddRowsToDataTable stores "Yes" or "No" in it.
            _columnType.Add(COLUMN_BASELINE, System.Type.GetType(SYSTEM_TYPE_STRING))

        End If

        'Set up the column list for having the columns checked. May need its own dialogue but right now, it'll defautl to be the same
        If _valueGridColumnListChecked Is Nothing Then
            ' Mirrors the fixed columns of the full list in the same order, so both lists start
            ' aligned.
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

        Dim CurCurve As EvaluationDataManagement.CurveItem
        Dim curColumnName As String
        Dim tempList As New List(Of String)
        ' Each cycle's keywords are taken from a single curve (AnyCurve); keywords present only on
        ' other curves of that cycle get no column here.
        For Each cycle As EvaluationDataManagement.CycleItem In _dataReader.Cycles
            'add curve level keyword
            CurCurve = cycle.Curves.AnyCurve
            For Each CurKeywordItem As EvaluationDataManagement.KeywordItem In CurCurve.KeyWords
                ' A key qualifies when it contains neither prefix anywhere (InStr = 0), is not
                ' already a column, is not hidden, and is not already queued. Because the prefix
                ' passes below need the prefix at position 1, a key such as X_Sample_Y lands in no
                ' group. HideKeyword is checked only in this pass.
                If InStr(CurKeywordItem.Key, SAMPLE_INJECT) = 0 And _
                   InStr(CurKeywordItem.Key, GENERAL_INJECT) = 0 And _
                   Not _valueGridColumnListFull.Contains(CurKeywordItem.Key) AndAlso _
                   Not ReportPointTableConfigSettings.HideKeyword(CurKeywordItem.Key) AndAlso _
                   Not tempList.Contains(CurKeywordItem.Key) Then
                    tempList.Add(CurKeywordItem.Key)
                End If
            Next CurKeywordItem
            ' Plain keywords are sorted per cycle and appended per cycle. For example, cycle 1
            ' keys B, A give A, B; cycle 2 adds C and AA, giving A, B, AA, C.
            tempList.Sort()
            For Each newColumn As String In tempList
                _valueGridColumnListFull.Add(newColumn)
                ' The full list keeps the raw key, while the checked list and _columnType use the
                ' display name; GetKeywordSystemType still looks up the raw key.
                curColumnName = ReportPointTableConfigSettings.GetDisplayName(newColumn)
                _valueGridColumnListChecked.Add(curColumnName)
                ' Two keys that map to the same display name make this Add throw.
                _columnType.Add(curColumnName, Me.GetKeywordSystemType(newColumn))
            Next
            ' Sample_ keys queued after this Clear stay in tempList into the next cycle. There
            ' they are sorted and appended together with that cycle's plain keywords. Only the
            ' last cycle's new Sample_ keys reach the sort after the loop.
            tempList.Clear()
            ' add the keywords in the sample_inject block
            For Each CurKeywordItem As EvaluationDataManagement.KeywordItem In CurCurve.KeyWords
                If _valueGridColumnListFull.Contains(CurKeywordItem.Key) = False And _
                   InStr(CurKeywordItem.Key, SAMPLE_INJECT) = 1 Then
                    If Not tempList.Contains(CurKeywordItem.Key) Then
                        tempList.Add(CurKeywordItem.Key)
                    End If
                End If
            Next CurKeywordItem
        Next cycle

        ' Whatever Sample_ keys are still queued are appended here in sorted order, after all
        ' plain keywords already added.
        tempList.Sort()

        For Each newColumn As String In tempList
            _valueGridColumnListFull.Add(newColumn)
            curColumnName = ReportPointTableConfigSettings.GetDisplayName(newColumn)
            _valueGridColumnListChecked.Add(curColumnName)
            _columnType.Add(curColumnName, Me.GetKeywordSystemType(newColumn))
        Next
        tempList.Clear()

        ' add the keywords in the general_inject block
        For Each cycle As EvaluationDataManagement.CycleItem In _dataReader.Cycles
            'add curve level keyword
            CurCurve = cycle.Curves.AnyCurve
            For Each CurKeywordItem As EvaluationDataManagement.KeywordItem In CurCurve.KeyWords
                If _valueGridColumnListFull.Contains(CurKeywordItem.Key) = False And _
                   InStr(CurKeywordItem.Key, GENERAL_INJECT) = 1 Then
                    If Not tempList.Contains(CurKeywordItem.Key) Then
                        tempList.Add(CurKeywordItem.Key)
                    End If
                End If
            Next CurKeywordItem
        Next cycle

        tempList.Sort()

        For Each newColumn As String In tempList
            _valueGridColumnListFull.Add(newColumn)
            curColumnName = ReportPointTableConfigSettings.GetDisplayName(newColumn)
            _valueGridColumnListChecked.Add(curColumnName)
            _columnType.Add(curColumnName, Me.GetKeywordSystemType(newColumn))
        Next
    End Sub

    ''' <summary>
    ''' Takes file 1's unit, with Nothing treated as "". If any later file's unit differs, ignoring
    ''' case, the result becomes "Varies"; e.g. nM, NM, pM gives "Varies". Initialize calls this
    ''' before any header is built.
    ''' </summary>
    Private Sub GetConcentrationUnit()
        _concentrationUnit = _dataReader.GetConcentrationUnit(1, Nothing)
        If _concentrationUnit Is Nothing Then _concentrationUnit = ""

        If _dataReader.NumberOfResultFiles > 1 Then
            Dim localConcUnit As String
            ' Files are numbered from 1, so the comparison starts at file 2; the first mismatch
            ' ends the scan.
            For i = 2 To _dataReader.NumberOfResultFiles
                localConcUnit = _dataReader.GetConcentrationUnit(i, Nothing)
                If localConcUnit Is Nothing Then localConcUnit = ""
                If localConcUnit.Equals(_concentrationUnit, StringComparison.InvariantCultureIgnoreCase) = False Then
                    _concentrationUnit = "Varies"
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes row 1 header text for each column and merges row 0 over each run of columns sharing
    ''' an inject name. Must run after the grid is bound, because it writes into existing cells.
    ''' </summary>
    Private Sub FormatHeaders(ByVal gridWrapper As GridDataBoundWrapper, _
                              ByVal currentGrid As GridDataBoundGrid)
        ' Only column names are read from this copy, in DataTable order.
        Dim headerTable As DataTable = _theDataSet.Tables(REPORT_POINT_TABLE).Copy
        Dim i, startMergeColumn, endColumn As Integer
        Dim startOfMergiedRows As Integer = headerTable.Columns.Count
        Dim InjectName As String = ""
        Dim ColumnName As String
        Dim oldInjectName As String = ""
        Dim referencePointFound As Boolean = False

        'First column is (merge the 1st and 2nd rows.)
        gridWrapper.RemoveMergedColumns(COL_FIRST, COL_FIRST, headerTable.Columns.Count)
        ' Columns before the first one starting with Sample_ or General_ get their own header
        ' text. From that column on, every column is grouped by inject prefix. If no column
        ' has either prefix, startOfMergiedRows stays at the column count, the second loop does
        ' not run, and the top row is hidden.
        For i = 0 To headerTable.Columns.Count - 1
            If InStr(headerTable.Columns(i).ColumnName, SAMPLE_INJECT) = 1 Or _
               InStr(headerTable.Columns(i).ColumnName, GENERAL_INJECT) = 1 Then
                startOfMergiedRows = i
                startMergeColumn = startOfMergiedRows
                endColumn = startOfMergiedRows
                Exit For
            Else
                ' Columns before the first prefixed one get their name or an Assay Step label,
                ' plus a unit where one applies.
                If headerTable.Columns(i).ColumnName = COLUMN_BLOCKNAME Then
                    currentGrid(ROW_FOR_TAG_NUMBER, i + 1).Text = KEYWORD_ASSAY_STEP_NAME
                ElseIf headerTable.Columns(i).ColumnName = COLUMN_BLOCKTYPE Then
                    currentGrid(ROW_FOR_TAG_NUMBER, i + 1).Text = KEYWORD_ASSAY_STEP_PURPOSE
                Else
                    currentGrid(ROW_FOR_TAG_NUMBER, i + 1).Text = headerTable.Columns(i).ColumnName
                End If
                ' General_ columns never get a unit suffix.
                If headerTable.Columns(i).ColumnName.IndexOf(GENERAL_INJECT) = -1 Then
                    AddUnitToHeader(currentGrid, i)
                End If
            End If
        Next
        ' Set the first column and first row
        gridWrapper.MergeColumns(COL_FIRST, COL_FILE, startOfMergiedRows)
        gridWrapper.SetHeaderTextOfColumn(COL_FIRST, " ")

        'The rest of the columns
        For i = startOfMergiedRows To headerTable.Columns.Count - 1
            ' Within the grouped range, the raw column name is used as header text without the
            ' Assay Step relabelling.
            currentGrid(ROW_FOR_TAG_NUMBER, i + 1).Text = headerTable.Columns(i).ColumnName
            If headerTable.Columns(i).ColumnName.IndexOf(GENERAL_INJECT) = -1 Then
                AddUnitToHeader(currentGrid, i)
            End If
            ColumnName = headerTable.Columns(i).ColumnName
            ' The group key is the text up to the second underscore, e.g. Sample_1_Conc gives
            ' "Sample_1_"; a name with one underscore, such as General_Temp, gives "".
            InjectName = RetrieveInjectionName(ColumnName)

            ' Consecutive columns with the same key widen the current run. The first grouped
            ' column never flushes, because i equals startOfMergiedRows and startMergeColumn is
            ' already set to it.
            If InjectName = oldInjectName Then
                startMergeColumn = System.Math.Min(startMergeColumn, i)
                endColumn = System.Math.Max(endColumn, i)
            Else
                ' A key change closes the previous run. For example, with Sample_1_Conc at 5,
                ' Sample_1_MW at 6 and Sample_2_Conc at 7, i = 7 merges grid columns 6 to 7 and
                ' captions them "Sample 1 ".
                If Not i = startOfMergiedRows Then
                    gridWrapper.MergeColumns(COL_FIRST, startMergeColumn + 1, endColumn + 1)
                    gridWrapper.SetHeaderTextOfColumn(startMergeColumn, RemoveUnderscoreFromInjectionName(oldInjectName))
                    If Not i = headerTable.Columns.Count Then
                        startMergeColumn = i
                        endColumn = i
                    End If
                    ' Set only on a boundary to a non-empty key, so one single group leaves it
                    ' False, while two groups such as Sample_1_ and Sample_2_ set it True.
                    If Not InjectName = "" Then referencePointFound = True
                End If
            End If
            If Not i = headerTable.Columns.Count Then oldInjectName = InjectName
        Next
        ' Closes the last run after the loop. With no prefixed columns, startMergeColumn and
        ' endColumn are still 0, the caption is " ", and the row is hidden below.
        gridWrapper.MergeColumns(COL_FIRST, startMergeColumn + 1, endColumn + 1)
        gridWrapper.SetHeaderTextOfColumn(startMergeColumn, RemoveUnderscoreFromInjectionName(oldInjectName))


        If Not referencePointFound Then
            ' There is no "Sample_/General_Inject keyword"  hide the first row
            gridWrapper.HideRow(COL_FIRST)
        End If

        ' Set this value here as it is used in the grid and in print/export
        _fileContainsAtLeastTwoSampleInject = referencePointFound

    End Sub

    ''' <summary>
    ''' Walks the visible grid columns, maps each to its DataTable field through the binder, and
    ''' sets a display format for the known double columns: File, Cycle and Window use F0; Time,
    ''' AbsResp and RelResp use F1; SD, Slope and LRSD use G4. Keyword columns keep the grid
    ''' default.
    ''' </summary>
    Private Sub FormatColumnNumbers(ByVal currentGridWrapper As GridDataBoundWrapper)
        Dim reportPointTable As DataTable = _theDataSet.Tables(REPORT_POINT_TABLE).Copy
        Dim currentColumnNumber, columnNumber As Integer

        For currentColumnNumber = 1 To currentGridWrapper.Grid.Model.ColCount
            columnNumber = currentGridWrapper.Grid.Binder.ColIndexToField(currentColumnNumber)
            ' Only Double columns are formatted; a fixed name that is typed differently is
            ' skipped.
            If reportPointTable.Columns(columnNumber).DataType Is System.Type.GetType(SYSTEM_TYPE_DOUBLE) Then

                Select Case reportPointTable.Columns(columnNumber).ColumnName
                    Case COLUMN_FILE
                        currentGridWrapper.SetColumnNumericalFormat(columnNumber, "F0")
                    Case COLUMN_CYCLE
                        currentGridWrapper.SetColumnNumericalFormat(columnNumber, "F0")
                    Case COLUMN_TIME
                        currentGridWrapper.SetColumnNumericalFormat(columnNumber, "F1")
                    Case COLUMN_WINDOW
                        currentGridWrapper.SetColumnNumericalFormat(columnNumber, "F0")
                    Case COLUMN_ABS_RESP
                        currentGridWrapper.SetColumnNumericalFormat(columnNumber, "F1")
                    Case COLUMN_SD
                        currentGridWrapper.SetColumnNumericalFormat(columnNumber, NUMERICAL_ROUND_OFF)
                    Case COLUMN_SLOPE
                        currentGridWrapper.SetColumnNumericalFormat(columnNumber, NUMERICAL_ROUND_OFF)
                    Case COLUMN_LRSD
                        currentGridWrapper.SetColumnNumericalFormat(columnNumber, NUMERICAL_ROUND_OFF)
                    Case COLUMN_REL_RESP
                        currentGridWrapper.SetColumnNumericalFormat(columnNumber, "F1")
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the header text already written in row 1 and appends a unit; callers therefore set the
    ''' text first. The first matching branch wins.
    ''' </summary>
    Private Sub AddUnitToHeader(ByVal currentGrid As GridDataBoundGrid, ByVal currentColumn As Integer)
        ' Concentration matches by suffix, or by "Conc_#" anywhere. For example, Sample_1_Conc
        ' becomes "Sample_1_Conc [nM]", or "[Varies]" when the files disagree.
        If currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_CONCENTRATION) Or _
            currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_CONCB) Or _
            currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_CONC1) Or _
            currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_CONC2) Or _
            currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.Contains("Conc_#") Then
            currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [" & Me._concentrationUnit & "]"
        ElseIf currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.EndsWith(KEYWORD_MW.ToUpper) Then
            currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [Da]"
        ElseIf currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_TIME.ToUpper Or _
                currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_WINDOW.ToUpper Then
            currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [s]"
        ElseIf currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_ABS_RESP.ToUpper Or _
                currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_REL_RESP.ToUpper Then
            currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [RU]"
        ElseIf currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text.ToUpper = COLUMN_SLOPE.ToUpper Then
            currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text = currentGrid(ROW_FOR_TAG_NUMBER, currentColumn + 1).Text & " [RU/s]"
        End If
    End Sub

    ''' <summary>
    ''' Replaces _theDataSet with a new set whose table columns come from the checked list, then
    ''' fills the rows. It returns True only when at least one report point exists. On an exception
    ''' it shows the stack trace and the function returns its default, False.
    ''' </summary>
    Private Function LoadReportPointTableDataSet() As Boolean
        Try
            'Build the table datasource
            _theDataSet = New DataSet
            Dim currentDataTable As DataTable
            currentDataTable = _theDataSet.Tables.Add(REPORT_POINT_TABLE)
            Me.AddColumnsToDataTable(currentDataTable)
            Return Me.AddRowsToDataTable(currentDataTable)

        Catch ex As Exception
            EvalMessageBox("ReportPointTable: LoadReportPointTableDataSet: " & ex.StackTrace, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Creates one column for each checked display name, in list order, typed from _columnType.
    ''' </summary>
    Private Sub AddColumnsToDataTable(ByVal currentDataTable As DataTable)
        Dim columnList As New ArrayList()
        Dim theType As System.Type
        For Each dispName As String In _valueGridColumnListChecked
            columnList.Add(dispName)
            'convert to system type
            theType = _columnType(dispName)
            If theType Is Nothing Then theType = System.Type.GetType(SYSTEM_TYPE_DOUBLE)
            Me.AddColumn(currentDataTable, dispName, theType)
        Next
    End Sub

    ''' <summary>
    ''' Adds one row for each report point of each curve in each cycle, filling only columns that
    ''' exist, because assigning a missing column name throws. It returns whether any report point
    ''' was seen.
    ''' </summary>
    Private Function AddRowsToDataTable(ByVal currentDataTable As DataTable) As Boolean
        Dim substance As EvaluationDataManagement.CurveItem
        Dim fileNumber, cycleNumber As Integer
        Dim newRow As DataRow
        Dim keywordValue As String
        Dim reportPointItem As EvaluationDataManagement.ReportPointItem
        Dim rpHasData As Boolean = False
        '
        ' Go through all curves and add report points values into table
        ' Cycle file and cycle numbers are constructed from counting cycles and curves in file
        '
        For Each cycle As EvaluationDataManagement.CycleItem In _dataReader.Cycles
            fileNumber = cycle.FileNumber
            cycleNumber = cycle.CycleNumber
            For Each substance In cycle.Curves
                For Each reportPointItem In substance.ReportPoints
                    rpHasData = True
                    Dim reportPoint As EvaluationDataManagement.ReportPointItem = reportPointItem
                    newRow = currentDataTable.NewRow()
                    ' File and Cycle come from the cycle, not from counting, so they match the
                    ' reader's own numbering.
                    If _valueGridColumnListChecked.Contains(COLUMN_FILE) Then newRow.Item(COLUMN_FILE) = fileNumber
                    If _valueGridColumnListChecked.Contains(COLUMN_CYCLE) Then newRow.Item(COLUMN_CYCLE) = cycleNumber
                    ' Drops the first three characters of the curve name, e.g. "ABC2-1" gives
                    ' "2-1"; a name shorter than three characters makes Substring throw.
                    If _valueGridColumnListChecked.Contains(COLUMN_FLOWCELL) Then newRow.Item(COLUMN_FLOWCELL) = substance.Name.Substring(3, substance.Name.Length - 3)
                    If _valueGridColumnListChecked.Contains(COLUMN_REPORT_POINT) Then newRow.Item(COLUMN_REPORT_POINT) = reportPoint.Name
                    ' Values are rounded by formatting and parsing back in the current culture,
                    ' e.g. Time 12.345 is stored as 12.3, so sorting and filtering see the rounded
                    ' value.
                    If _valueGridColumnListChecked.Contains(COLUMN_TIME) Then newRow.Item(COLUMN_TIME) = CDbl(Format(reportPoint.Time, ("F1")))
                    If _valueGridColumnListChecked.Contains(COLUMN_WINDOW) Then newRow.Item(COLUMN_WINDOW) = reportPoint.Window
                    ' For invalid report points, AbsResp, SD, Slope and LRSD stay DBNull.
                    If reportPoint.IsValid Then
                        If _valueGridColumnListChecked.Contains(COLUMN_ABS_RESP) Then newRow.Item(COLUMN_ABS_RESP) = CDbl(Format(reportPoint.AbsoluteResponse, ("F1")))
                        If _valueGridColumnListChecked.Contains(COLUMN_SD) Then newRow.Item(COLUMN_SD) = CDbl(Format(reportPoint.SD, NUMERICAL_ROUND_OFF))
                        If _valueGridColumnListChecked.Contains(COLUMN_SLOPE) Then newRow.Item(COLUMN_SLOPE) = CDbl(Format(reportPoint.Slope, NUMERICAL_ROUND_OFF))
                        If _valueGridColumnListChecked.Contains(COLUMN_LRSD) Then newRow.Item(COLUMN_LRSD) = CDbl(Format(reportPoint.LRSD, NUMERICAL_ROUND_OFF))
                    End If
                    If _valueGridColumnListChecked.Contains(COLUMN_BASELINE) Then newRow.Item(COLUMN_BASELINE) = IIf(reportPoint.IsBaseline, "Yes", "No")
                    ' RelResp is filled only when the relative response is valid, independent of
                    ' IsValid.
                    If reportPoint.IsRelativeResponseValid Then
                        If _valueGridColumnListChecked.Contains(COLUMN_REL_RESP) Then newRow.Item(COLUMN_REL_RESP) = CDbl(Format(reportPoint.RelativeResponse, ("F1")))
                    End If
                    reportPoint = Nothing

                    ' Keyword values come from every curve's own keywords, not only the AnyCurve
                    ' used for column discovery. A keyword whose display name has no checked
                    ' column is ignored.
                    For Each currentKeyword As EvaluationDataManagement.KeywordItem In substance.KeyWords
                        If ReportPointTableConfigSettings.HideKeyword(currentKeyword.Key) = False Then
                            keywordValue = ReportPointTableConfigSettings.GetDisplayName(currentKeyword.Key)
                            If _valueGridColumnListChecked.Contains(keywordValue) = True Then
                                If currentDataTable.Columns(keywordValue).DataType Is System.Type.GetType(SYSTEM_TYPE_DOUBLE) Then
                                    ' Empty values stay DBNull; Val reads the leading number only,
                                    ' e.g. "12.5 nM" gives 12.5 and "abc" gives 0.
                                    If Not currentKeyword.Value = "" Then
                                        newRow.Item(keywordValue) = Val(currentKeyword.Value)
                                    End If
                                Else
                                    newRow.Item(keywordValue) = currentKeyword.Value
                                End If
                            End If
                        End If
                    Next

                    currentDataTable.Rows.Add(newRow)
                Next
            Next

        Next

        Return rpHasData
    End Function

    ''' <summary>
    ''' Writes the item name, both column lists and the name/type pairs under one ReportPointTable
    ''' section. List nodes are numbered from 0 and pair nodes from 1. On an exception nothing is
    ''' added to section.
    ''' </summary>
    Private Sub SaveSettings(ByRef section As Solrato.XmlManagement.XmlSection)
        Try
            Dim reportPointTableSection As New XmlManagement.XmlSection("<" & REPORT_POINT_TABLE_XML_SECTION & "></" & REPORT_POINT_TABLE_XML_SECTION & ">")
            reportPointTableSection.AddChildNode(REPORT_POINT_TABLE_EVALUATION_ITEM, _name, Solrato.XmlManagement.XmlSectionValueNodeType.Text)
            'Save the Full Value Grid Column list
            Dim gridColumnListFull As New XmlManagement.XmlSection("<" & _VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION & "></" & _VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION & ">")
            Dim i As Integer = 0
            For Each columnName As String In Me._valueGridColumnListFull
                gridColumnListFull.AddChildNode(_VALUE_GRID_COLUMN_NAME_XML_NODE & CStr(i), columnName, Solrato.XmlManagement.XmlSectionValueNodeType.Text)
                i += 1
            Next
            reportPointTableSection.AddChildSection(gridColumnListFull)

            'Save the Checked Value Grid Column list
            Dim gridColumnListChecked As New XmlManagement.XmlSection("<" & _VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION & "></" & _VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION & ">")
            i = 0
            For Each columnName As String In Me._valueGridColumnListChecked
                gridColumnListChecked.AddChildNode(_VALUE_GRID_COLUMN_NAME_XML_NODE & CStr(i), columnName, Solrato.XmlManagement.XmlSectionValueNodeType.Text)
                i += 1
            Next
            reportPointTableSection.AddChildSection(gridColumnListChecked)

            Dim keyAndTypePair As New XmlManagement.XmlSection("<" & _COLUMN_KEY_AND_TYPE_PAIR_XML_SECTION & "></" & _COLUMN_KEY_AND_TYPE_PAIR_XML_SECTION & ">")
            i = 1
            ' Only Double and String get a type node; any other type leaves a key without a type,
            ' which loads as Type.GetType(Nothing).
            For Each typePair As KeyValuePair(Of String, Type) In Me._columnType
                keyAndTypePair.AddChildNode(_COLUMN_KEY_NODE & CStr(i), typePair.Key, Solrato.XmlManagement.XmlSectionValueNodeType.Text)
                If typePair.Value Is System.Type.GetType(SYSTEM_TYPE_DOUBLE) Then
                    keyAndTypePair.AddChildNode(_COLUMN_TYPE_NODE & CStr(i), SYSTEM_TYPE_DOUBLE, Solrato.XmlManagement.XmlSectionValueNodeType.Text)
                ElseIf typePair.Value Is System.Type.GetType(SYSTEM_TYPE_STRING) Then
                    keyAndTypePair.AddChildNode(_COLUMN_TYPE_NODE & CStr(i), SYSTEM_TYPE_STRING, Solrato.XmlManagement.XmlSectionValueNodeType.Text)
                End If
                i += 1
            Next
            reportPointTableSection.AddChildSection(keyAndTypePair)

            section.AddChildSection(reportPointTableSection)
        Catch ex As Exception
            EvalMessageBox("ReportPointsTable: Save: " & ex.StackTrace, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Expects the ReportPointTable section to be present, because GetSection's result is used
    ''' directly. Each list is replaced only when its section exists. If all three are still
    ''' Nothing, the lists are rebuilt from the current data. Otherwise the restored lists are used
    ''' as saved, and keywords new to the data get no column.
    ''' </summary>
    Private Sub LoadSettings(ByRef section As Solrato.XmlManagement.XmlSection)
        Dim tmpSec, tmpNodeSection As XmlManagement.XmlSection
        Dim reportPointSection As XmlManagement.XmlSection = section.GetSection(REPORT_POINT_TABLE_XML_SECTION)

        tmpSec = New Solrato.XmlManagement.XmlSection(reportPointSection.GetNode(REPORT_POINT_TABLE_EVALUATION_ITEM))
        _name = tmpSec.GetString

        'load Full value grid column list 
        If reportPointSection.ContainsSetting(_VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION) Then
            tmpSec = reportPointSection.GetSection(_VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION)
            If Not tmpSec Is Nothing Then
                _valueGridColumnListFull = New ArrayList()
                Dim node As Xml.XmlNode
                ' List entries are read in document order whatever their numeric suffix.
                For Each node In tmpSec.GetChildNodes("")
                    tmpNodeSection = New XmlManagement.XmlSection(node)
                    _valueGridColumnListFull.Add(tmpNodeSection.GetString)
                Next
            End If
        End If

        'load Checked value grid column list 
        If reportPointSection.ContainsSetting(_VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION) Then
            tmpSec = reportPointSection.GetSection(_VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION)
            If Not tmpSec Is Nothing Then
                _valueGridColumnListChecked = New ArrayList()
                Dim node As Xml.XmlNode
                For Each node In tmpSec.GetChildNodes("")
                    tmpNodeSection = New XmlManagement.XmlSection(node)
                    _valueGridColumnListChecked.Add(tmpNodeSection.GetString)
                Next
            End If
        End If

        'load _columnType()
        If reportPointSection.ContainsSetting(_COLUMN_KEY_AND_TYPE_PAIR_XML_SECTION) Then
            tmpSec = reportPointSection.GetSection(_COLUMN_KEY_AND_TYPE_PAIR_XML_SECTION)
            Dim i = 1
            Dim keyName, typeName As String
            _columnType = New Dictionary(Of String, Type)
            If Not tmpSec Is Nothing Then
                Do
                    ' Pairs are read by counting up from 1 and stop at the first missing key, so a
                    ' numbering gap cuts the map short.
                    keyName = tmpSec.GetString(_COLUMN_KEY_NODE & CStr(i))
                    typeName = tmpSec.GetString(_COLUMN_TYPE_NODE & CStr(i))
                    If keyName Is Nothing Then
                        Exit Do
                    Else
                        ' An unknown type name yields Nothing here, which AddColumnsToDataTable
                        ' turns into Double; a repeated key makes Add throw.
                        _columnType.Add(keyName, System.Type.GetType(typeName))
                    End If
                    i += 1
                Loop
            End If
        End If
        If _valueGridColumnListFull Is Nothing And _valueGridColumnListChecked Is Nothing And _columnType Is Nothing Then Me.InitiateGridColumnList()
    End Sub

    ''' <summary>
    ''' Binds a fresh copy of the table to the grid and redoes all formatting. The order matters:
    ''' data before Init and headers, because header and format code address existing grid cells and
    ''' columns.
    ''' </summary>
    Friend Sub UpdateResultForm(Optional ByVal savedFilter As String = "", Optional ByVal savedFilterText As System.Collections.Specialized.StringCollection = Nothing, Optional ByVal savedFilterTag As System.Collections.Specialized.StringCollection = Nothing)
        Dim reportPointTableContextMenu As New ContextMenu
        Dim updatedDataTable As New DataTable

        ' The form is created on first use and again after OnClose has dropped it.
        If _reportPointTableForm Is Nothing Then
            _reportPointTableForm = New ReportPointTableForm
            _reportPointTableForm.Initialize(Me, _name)
        End If
        updatedDataTable = _theDataSet.Tables(REPORT_POINT_TABLE).Copy

        ' A new form brings a new grid, so the wrapper must be rebuilt to point at it.
        If _gridWrapperForm Is Nothing OrElse _gridWrapperForm.Grid IsNot _reportPointTableForm._reportPointGridUserControl._reportPointGrid Then
            _gridWrapperForm = New GridDataBoundWrapper(_reportPointTableForm._reportPointGridUserControl._reportPointGrid)
        End If
        With _gridWrapperForm
            .BeginUpdate()
            ' Detaches the old binding and sort state before the new copy is bound.
            .SetDataSource(Nothing)
            .ClearSortingColumns()
            ' Fill in the data table
            .FillGridAndWireFilterBar(updatedDataTable, ROW_FILTER)
            ' Init receives the file flag and the checked column count, which equals the number of
            ' data columns.
            _reportPointTableForm._reportPointGridUserControl.Init(_gridWrapperForm, _onlyOneFileIsOpened, _valueGridColumnListChecked.Count)
            ' Do the headers
            Me.FormatHeaders(_gridWrapperForm, _reportPointTableForm._reportPointGridUserControl._reportPointGrid)
            ' Do the column number formatting
            Me.FormatColumnNumbers(_gridWrapperForm)
            ' Sizes columns from COL_FILE to the last one, measuring only data rows, i.e. those
            ' after the filter row.
            .ResizeColumnsToFitContents(COL_FILE, COL_FILE, ROW_FILTER + 1, _gridWrapperForm.Grid.Model.ColCount, True, True)
            ' Add right pane context menu
            .AddCopyPasteMenu(reportPointTableContextMenu, True, False, False, False, True)
            ' Force updates to headers
            .EventToolTip()
            .EndUpdate()
            .RefreshGrid()
        End With
    End Sub


    ''' <summary>
    ''' The column is added as the default type and then retyped; this works because the table has
    ''' no rows yet. Every column is ReadOnly, so the grid cannot edit values.
    ''' </summary>
    Private Sub AddColumn(ByVal table As DataTable, ByVal columnName As String, ByVal FormatType As System.Type)
        table.BeginInit()
        table.Columns.Add(columnName)
        table.Columns(columnName).DataType = FormatType
        table.Columns(columnName).ReadOnly = True
        table.EndInit()
    End Sub


    ''' <summary>
    ''' Returns the text after the second underscore, e.g. Sample_1_Conc gives "Conc". With fewer
    ''' than two underscores the second InStr is 0 and the whole name comes back.
    ''' </summary>
    Private Function RetrieveKeywordName(ByVal columnName As String) As String
        Dim startIndex As Integer
        Dim totalLength As Integer = columnName.Length
        startIndex = InStr(columnName, "_")
        startIndex = InStr(startIndex + 1, columnName, "_")

        Return columnName.Substring(startIndex, totalLength - startIndex)
    End Function


    ''' <summary>
    ''' Returns the name up to and including the second underscore, e.g. "Sample_1_"; it returns ""
    ''' with fewer than two underscores, and " " if an exception occurs.
    ''' </summary>
    Friend Function RetrieveInjectionName(ByVal columnName As String) As String
        Dim injectNameIndex As Integer
        Dim injectName As String
        Try
            injectNameIndex = InStr(columnName, "_")
            injectNameIndex = InStr(injectNameIndex + 1, columnName, "_")
            If injectNameIndex > 0 Then
                injectName = columnName.Substring(0, injectNameIndex)
            Else
                injectName = ""
            End If
            Return injectName
        Catch ex As Exception
            Return " "
        End Try

    End Function

    ''' <summary>
    ''' Turns an inject key ending in an underscore into a caption, e.g. "Sample_12_": the first
    ''' underscore is at 7, len = 10 - 7 - 1 = 2, giving "Sample 12 ". Blank input gives " ".
    ''' </summary>
    Private Function RemoveUnderscoreFromInjectionName(ByVal injectionName As String) As String
        If Not injectionName.Trim = "" Then
            Dim idx, len As Integer
            Dim injectName As String
            Dim underscorePos As Integer

            underscorePos = InStr(injectionName, "_")
            If underscorePos = 0 Then
                RemoveUnderscoreFromInjectionName = injectionName
            Else
                idx = underscorePos - 1
                len = injectionName.Length - underscorePos - 1
                injectName = injectionName.Substring(idx + 1, len)
                RemoveUnderscoreFromInjectionName = injectionName.Substring(0, idx) & " " & injectName & " "
            End If
        Else
            Return " "
        End If
    End Function

    ''' <summary>
    ''' The raw keyword key decides the type: it is Double if the reader lists it as numerical,
    ''' otherwise String.
    ''' </summary>
    Private Function GetKeywordSystemType(ByVal currentKeyword As String) As System.Type
        If _dataReader.NumericalKeywordNames.Contains(currentKeyword) Then
            Return System.Type.GetType(SYSTEM_TYPE_DOUBLE)
        Else
            Return System.Type.GetType(SYSTEM_TYPE_STRING)
        End If
    End Function

    ' Update report point table
    '
    Friend Sub UpdateReportPointTable(ByVal section As Solrato.XmlManagement.XmlSection, Optional ByRef cancel As Boolean = False)
        Dim errorMsg As String = ""

        ' The result is not checked, so an empty table is still shown. cancel is only read here,
        ' and a caller that passes True gets a message box instead of a refresh.
        LoadReportPointTableDataSet()

        If Not cancel Then
            UpdateResultForm()
        Else
            EvalMessageBox(errorMsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ' Get report point table
    '
    Private Sub GetDataTable(ByRef currentDataTable As System.Data.DataTable, ByVal gridName As String) Handles _gridWrapperForm.GetDataTable
        ' Answers the wrapper's request with a separate copy, so changes made by the consumer
        ' never reach _theDataSet.
        currentDataTable = _theDataSet.Tables(REPORT_POINT_TABLE).Copy
    End Sub

#End Region

#Region " Virtual (override) methods "
    Protected Overrides Sub OnClose()
        ' Dropping the form makes the next UpdateResultForm build a new form and, because its grid
        ' differs, a new wrapper.
        _reportPointTableForm = Nothing
        RaiseEvent OnCloseWindow()
    End Sub

    Protected Overrides Sub Initialize()
        ' Settings are initialised before the unit is read; the unit must be known before
        ' FormatHeaders appends it.
        ReportPointTableConfigSettings.Initialize()
        GetConcentrationUnit()
    End Sub
    Protected Overrides Function OnEdit(ByVal parent As System.Windows.Forms.Form) As Boolean
        ' Nothing converts to False for a Boolean, so edit reports False.
        Return Nothing
    End Function

    ''' <summary>
    ''' The order is required: the multi-file flag must be set before InitiateGridColumnList so the
    ''' File column is included, and the columns must exist before rows are added.
    ''' </summary>
    Protected Overrides Sub OnCreate(ByVal parent As System.Windows.Forms.Form, ByRef cancel As Boolean)
        _reportPointTableForm = New ReportPointTableForm
        _name = REPORT_POINT_TABLE
        _reportPointTableForm.Initialize(Me, _name)

        If _dataReader.NumberOfResultFiles > 1 Then
            _onlyOneFileIsOpened = False
        End If

        Me.InitiateGridColumnList()

        If Not Me.InitiateReportPointGrid(True) Then
            cancel = True
            EvalMessageBox(NO_REPORT_POINT_DATA_EXISTS, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Me.UpdateResultForm()
        End If
    End Sub

    Protected Overrides Sub OnShowResults(ByVal MDIParent As System.Windows.Forms.Form)
        RaiseEvent OnShow(MDIParent)
    End Sub

    Protected Overrides Sub OnUpdate(ByVal type As EvaluationManagement.UpdateType)
        ' UpdateType is tested as bit flags, and only analysis or result changes rebuild. The
        ' column lists are kept, so the flag change here reaches the grid's Init but adds no File
        ' column.
        If (type And EvaluationManagement.UpdateType.ANALYSIS_CHANGE) > 0 Or (type And EvaluationManagement.UpdateType.RESULT_CHANGE) > 0 Then
            If _dataReader.NumberOfResultFiles > 1 Then
                _onlyOneFileIsOpened = False
            End If
            LoadReportPointTableDataSet()
            Me.UpdateResultForm()
        End If
    End Sub

    Protected Overrides Sub OpenItemSpecific(ByVal section As Solrato.XmlManagement.XmlSection)
        ' The flag is set before loading, because LoadSettings may fall back to
        ' InitiateGridColumnList, which reads it.
        If _dataReader.NumberOfResultFiles > 1 Then
            _onlyOneFileIsOpened = False
        End If
        LoadSettings(section)
        UpdateReportPointTable(section)
    End Sub

    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As Solrato.XmlManagement.XmlSection, ByRef cancel As Boolean, ByRef message As String)
        ' Same sequence as OpenItemSpecific; cancel is passed through so a caller's cancel
        ' suppresses the refresh.
        If _dataReader.NumberOfResultFiles > 1 Then
            _onlyOneFileIsOpened = False
        End If
        LoadSettings(section)
        UpdateReportPointTable(section, cancel)
    End Sub

    Protected Overrides Sub SaveItemSpecific(ByRef section As Solrato.XmlManagement.XmlSection)
        ' Saving to a file and to a method write the same settings section.
        SaveSettings(section)
    End Sub


    Protected Overrides Sub SaveToMethod(ByRef section As Solrato.XmlManagement.XmlSection, ByRef cancel As Boolean)
        SaveSettings(section)
    End Sub

    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As System.String) As Boolean
        Dim epg As New EvalItemPreviewGenerator
        ' The method preview is a single underlined line.
        epg.AddUnderlinedRow("Report point table")
        evalItemPreview = epg.ToString
        Return True
    End Function


    Protected Overrides Sub updateName()
    End Sub

    Protected Overrides Sub Print(ByVal e As PrepareReportSectionEventArgs)
        ' Prints the live grid as shown, including the user's filters and column widths.
        Me.FillReportWithGrid("Table", _gridWrapperForm.Grid, e)
    End Sub

    Public Overrides Sub UpdatePrintSections()
        'Variable <section> holds the value of the Xml file node value that holds the printer options
        ' Variable <headername> is the text value shown in the print dialog for the respective section
        'Variable <variablename> is the variable name in the report template for the respective section
        'Any text avlue can be assigned to the variable <headername> and variable <variablename>
        'NOTE: A section will not be printed if there is no variable name in the template that matches the variable name in the Xml printer options file 
        Me.ClearAllPrintSections()
        ' One print section, excluded from printing by default.
        Me.AddPrintSection("ReportpointTable", _className + ": " + _name, PrintInclusionStatus.NOPRINT)

    End Sub

    ''' <summary>
    ''' Renders the grid into metafiles, one table row of the report variable per metafile.
    ''' Selections are saved and cleared, frozen columns are set to 0 and frozen rows to at most 1
    ''' during rendering, and all of these are restored afterwards.
    ''' </summary>
    Private Sub FillReportWithGrid(ByVal variableName As String, ByRef grid As GridDataBoundGrid, ByRef e As PrepareReportSectionEventArgs)
        Dim MF As System.Drawing.Imaging.Metafile
        Dim widthMarginLeft, widthMarginRight As Integer
        Dim gridWrapper As New GridDataBoundWrapper(grid)
        Dim x As GridRangeInfo
        Dim tempList As New System.Collections.ArrayList
        Dim metafileList As ArrayList
        Dim frozenColsForPrint As Integer
        Dim frozenRowsForPrint As Integer

        For Each x In grid.Selections
            tempList.Add(x)
        Next
        grid.Selections.Clear()

        'make sure there are no frozen rows or columns
        If (grid.Model.Cols.FrozenCount > 0) Then
            frozenColsForPrint = grid.Model.Cols.FrozenCount
            grid.Model.Cols.FrozenCount = 0
        End If
        ' A single frozen row is left as is and is therefore not restored below; only counts above
        ' 1 are changed.
        If (grid.Model.Rows.FrozenCount > 1) Then
            frozenRowsForPrint = grid.Model.Rows.FrozenCount
            grid.Model.Rows.FrozenCount = 1
        End If

        ' Left and right margins come from the template variable's properties and are passed to
        ' the metafile creation.
        widthMarginLeft = e.GetColumnVariableProperty(variableName, VariableProperties.MarginLeft)
        widthMarginRight = e.GetColumnVariableProperty(variableName, VariableProperties.MarginRight)
        metafileList = gridWrapper.CreateMetafiles(widthMarginLeft, widthMarginRight)


        For Each MF In metafileList
            e.TableRows.AddTableRow.SetColumnVariable(variableName, MF)
        Next

        If (frozenColsForPrint > 0) Then
            grid.Model.Cols.FrozenCount = frozenColsForPrint
        End If
        If (frozenRowsForPrint > 1) Then
            grid.Model.Rows.FrozenCount = frozenRowsForPrint
        End If

        For Each x In tempList
            grid.Selections.SelectRange(x, True)
        Next

    End Sub

    Protected Overrides Function IncludeInExportToXML() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Takes the reader's full table text with invariant number formatting. The first line, up to
    ''' the line feed, is split on tabs into Column1, Column2 and so on, and the remainder goes into
    ''' one CDATA Data node. Column lists are not applied, and empty text adds nothing.
    ''' </summary>
    Protected Overrides Sub ExportToXMLItem(ByRef section As Solrato.XmlManagement.XmlSection)
        Dim rownumber As Integer = 0
        Dim textToExport As String = ""
        Dim header As String = ""
        Dim tableSection As XmlManagement.XmlSection

        textToExport = _dataReader.GetReportPointTable(Globalization.NumberFormatInfo.InvariantInfo).ToString()
        If textToExport.Length > 0 Then
            ' Non-empty text must contain a line feed; otherwise IndexOf returns -1 and Substring
            ' throws.
            header = textToExport.Substring(0, textToExport.IndexOf(Chr(10)))
            textToExport = textToExport.Substring((textToExport.IndexOf(Chr(10)) + 1))
            tableSection = New XmlManagement.XmlSection("<Table></Table>")
            tableSection.AddAttribute("Name", "ReportTable")
            For Each headerValue As String In header.Split(Chr(9))
                rownumber += 1
                tableSection.AddChildNode("Column" & rownumber, headerValue, Solrato.XmlManagement.XmlSectionValueNodeType.Text)
            Next
            tableSection.AddChildNode("Data", textToExport, Solrato.XmlManagement.XmlSectionValueNodeType.CDATA)
            section.AddChildSection(tableSection)
        End If
    End Sub

    Protected Overrides Function IncludeInExportToExcel() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Uses the current culture's number format. The first line decides which 1-based field
    ''' positions are kept: header fields found in the full list. For example, header Cycle, Foo, Fc
    ''' keeps positions 1 and 3, and a data row 1, x, 2-1 writes "1" and "'2-1".
    ''' </summary>
    Protected Overrides Sub ExportToExcelItem(ByVal workSheet As Solrato.X100.SharedModules.ExportToExcel.ExcelWorkSheet)

        Dim lineNext As Boolean = True
        Dim currentColumn As Integer
        Dim columnList As List(Of Integer) = New List(Of Integer)
        Dim flowcellsColumnList As List(Of Integer) = New List(Of Integer)
        Dim columnArray As String()
        Dim rowArray As String()

        rowArray = _dataReader.GetReportPointTable(Globalization.NumberFormatInfo.CurrentInfo).Split(Chr(10).ToString.ToCharArray)
        For Each row As String In rowArray

            currentColumn = 0
            columnArray = row.Split(Chr(9).ToString.ToCharArray)
            For Each col As String In columnArray
                currentColumn += 1
                If lineNext Then
                    ' Filtering uses the full list of raw keys, not the checked list, and headers
                    ' are written as display names.
                    If _valueGridColumnListFull.Contains(col) Then
                        workSheet.InsertText(ReportPointTableConfigSettings.GetDisplayName(col))
                        columnList.Add(currentColumn)
                        If col.ToUpper.Equals(COLUMN_FLOWCELL.ToUpper) Then
                            flowcellsColumnList.Add(currentColumn)
                        End If
                    End If
                ElseIf columnList.Contains(currentColumn) Then
                    If flowcellsColumnList.Contains(currentColumn) Then
                        ' Flow cell values get a leading apostrophe, the spreadsheet convention
                        ' for forcing a cell to text.
                        workSheet.InsertText("'" & col)
                    Else
                        workSheet.InsertText(col)
                    End If
                End If
            Next
            ' Every split line advances a row, including an empty last line after a final line
            ' feed.
            workSheet.GotoNextRow()
            lineNext = False
        Next
    End Sub

    Protected Overrides Function IncludeInExportRptTable() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Applies the same header-driven filtering as ExportToExcelItem, but builds a tab-separated
    ''' string. Each kept cell is followed by a tab, and each line ends with a line feed.
    ''' </summary>
    Protected Overrides Sub ExportRptTable(ByRef rptTable As String)
        Dim lineNext As Boolean = True
        Dim currentColumn As Integer
        Dim columnList As List(Of Integer) = New List(Of Integer)
        Dim flowcellsColumnList As List(Of Integer) = New List(Of Integer)
        Dim columnArray As String()
        Dim rowArray As String()
        Dim textToExport As String = _dataReader.GetReportPointTable(Globalization.NumberFormatInfo.CurrentInfo).ToString
        Dim sb As Text.StringBuilder = New Text.StringBuilder
        rowArray = textToExport.Split(Chr(10).ToString.ToCharArray)

        For Each row As String In rowArray

            currentColumn = 0
            columnArray = row.Split(Chr(9).ToString.ToCharArray)
            For Each col As String In columnArray

                currentColumn += 1
                If lineNext Then
                    If _valueGridColumnListFull.Contains(col) Then
                        sb.Append(ReportPointTableConfigSettings.GetDisplayName(col))
                        sb.Append(Chr(9).ToString)
                        columnList.Add(currentColumn)
                        If col.ToUpper.Equals(COLUMN_FLOWCELL.ToUpper) Then
                            flowcellsColumnList.Add(currentColumn)
                        End If
                    End If
                ElseIf columnList.Contains(currentColumn) Then
                    If flowcellsColumnList.Contains(currentColumn) Then
                        sb.Append("'" & col)
                    Else
                        sb.Append(col)
                    End If
                    sb.Append(Chr(9).ToString)
                End If
            Next
            sb.Append(Chr(10).ToString)
            lineNext = False
        Next
        rptTable = sb.ToString
    End Sub

    ' Method to show help specific for this class
    ' Used by ReportPointTableForm -- not a normal EvaluationItem 
    '
    Friend Shared Shadows Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic, ByVal openIfClosed As Boolean)

        ' The help key is "ReportPointTable_" plus the enum member name; any exception is shown in
        ' a dialog owned by owner instead of propagating.
        Try
            ' Usually we keep the evaluation help in its own namespace (can be grouped into more than one namespace if nr of topis is very large)
            ShowHelpNavigator(owner, "ReportPointTable_" & topic.ToString, "ReportPointTable_" & topic.ToString, openIfClosed)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, ex)
        End Try
    End Sub

    ' The constants returned from this routine is used in the evaluation XSD.
    ' The HelpKey should correspond to <namespace>_<topic>
    '
    Friend Shared Shadows Function HelpTopicToString(ByVal topic As HelpTopic) As String
        ' Builds the same key as ShowHelpTopic, so the two stay in step.
        Return "ReportPointTable_" & topic.ToString()
    End Function
#End Region

End Class
