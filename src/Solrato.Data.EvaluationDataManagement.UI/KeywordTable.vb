Option Explicit On 
Option Strict On

Imports Solrato.ExceptionManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.EvalRes
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Data
Imports System.Collections.Specialized

''' <summary>
''' Represent the keyword table form that is used to view, add, remove and modify data of the current result file(s). 
''' </summary>
Public Class KeywordTable

    Private _dataReader As DataReader  ' The reference to the used datareader
    Private _dataModifier As KeywordTableDataModifier  ' The reference to the used datamodifier
    Private WithEvents _keywordTableForm As KeywordTableForm 'The respresentation for the keywordtable
    Private _theDataSet As DataSet  ' The data to be displayed in the keyword table
    Private _theConcUnitTable As DataTable ' The data to be displayed in the concentration units grid

    Private WithEvents _gridWrapper As GridDataBoundWrapper ' The delegater used for handling events from the grid
    Private WithEvents _concUnitGridWrapper As GridDataBoundWrapper ' The delegater used for handling events from the concentraion unit's grid

    Private _onlyOneFileIsOpened As Boolean = True ' Controlls if the file concentration is visible or not
    Private _sampleInjections As New ArrayList ' An arraylist containing all saved sample injections in the result file
    Private _editableKeywords As New ArrayList ' An arraylist containing all keywords which holdes the editable keywords
    Private _removableKeywords As New ArrayList ' An arraylist containing all keywords which represent the removable keywords
    Private _numberOfInjectionsInCommand As Dictionary(Of String, Integer) 'Dictionary which handlles command with more than one injections
    Private _preDefinedKeywordTypes As New ArrayList ' An arraylist containing keywordtypes which are predefined
    Private _preDefinedKeywordsWithInjectRef As New ArrayList 'An arraylist containing all predefined keywords
    Private _availableKeywords As New Hashtable ' A hashtable containing all keywords of the currently loaded result file
    Private _editedKeywordsSampleInjection As String 'The selected sample injection for the editable keyword
    Private _editedKeywordName As String ' The selected keyword name of the editable keyword 
    Private _editedKeywordIsNumerical As Boolean ' The numerical status of the editable keyword
    Private _selectedKeyword As String  ' The keyword state
    Private _columnNumberOfAddedKeyword As Integer  ' The position of the added keyword 
    Private _fileContainsAtLeastTwoSampleInject As Boolean = False ' Indicats if the current file contains atleast two sample injections
    Private _concentrationUnit As String = String.Empty ' The shared concentration unit of the current result file

    Private _listOfRowItems As List(Of RowItem) ' A list holding information of the injections that is performed for each cycle
    Private _immobilizedLigands As List(Of ImmobilizedLigand) ' The immobilized ligands written to the blank injections' sample keywords on save, or Nothing
    Private _disabledCells As ArrayList ' An arraylist holding information of which keyword and cycle to be disabled

    Private Const SAMPLE_INJECT As String = "Sample"
    Private Const GENERAL_INJECT As String = "General"
    Private Const ENHANCEMENT_INJECT As String = "Enhancement"
    Private Const CAPTURE_INJECT As String = "Capture"

    Private Const KEYWORD_TABLE As String = "Keyword Table" ' The name of the generated datatable 
    Private Const KEYWORD_FILE As String = "File" ' The name of the file keyword
    Private Const KEYWORD_CYCLE As String = "Cycle" ' The name of the cycle keyword
    Private Const KEYWORD_CYCLE_TYPE As String = "Assay Step Purpose" ' The name of the ASP keyword
    Private Const KEYWORD_NAME As String = "Name" ' The name of the name keyword
    Private Const KEYWORD_CONCENTRATION As String = "Conc" ' The name of the concentration keyword
    Private Const KEYWORD_MW As String = "MW" ' The name of the molecular weight keyword
    Private Const KEYWORD_MW1 As String = "MW1" ' The name of the molecular weight 1 keyword
    Private Const KEYWORD_MW2 As String = "MW2" ' The name of the molecular weight 2 keyword
    Private Const KEYWORD_DILUTION As String = "Dilution" ' The name of the dilution keyword
    Private Const KEYWORD_SAMPLE As String = "Sample" ' The name of the sample injections in the generated datatable
    Private Const KEYWORD_CONCB_CALIBRATION As String = "ConcB-calibration" ' The name of the concenration B-calibration keyword
    Private Const KEYWORD_CONCB_FIX As String = "ConcB-fix" ' The name of the concenration B-fix keyword
    Private Const KEYWORD_CONCA_VARIABLE As String = "ConcA-variable" ' The name of the concenration A-variable keyword
    Private Const KEYWORD_CONC1 As String = "Conc1" ' The name of the concenration 1 keyword
    Private Const KEYWORD_CONC2 As String = "Conc2" ' The name of the concenration 2 keyword
    Private Const KEYWORD_D As String = "D" ' The name of the diffusion coefficients keyword
    Private Const KEYWORD_ASP As String = "AssayStepPurpose" ' The T200 name of the ASP keyword

    Private Const COLUMN_ASP As String = "Cycle Purpose" 'The name of the ASP column in the datatable
    Private Const CONCUNIT_FILE As String = "File" ' The name of the file-column in the datatable for concUNIT
    Private Const CONCUNIT_CONCUNIT As String = "Conc Unit" ' The name of the concUNIT-column in the datatable for concUNIT
    Private Const SYSTEM_TYPE_DOUBLE As String = "System.Double" 'Initial type of numeric keyword in the keyword table datatable
    Private Const SYSTEM_TYPE_STRING As String = "System.String" 'Initial type of string keyword in the keyword table datatable
    Private Const KEYWORD_TYPE_UNDEFINED As String = "Undefined" 'Keyword type state when the keyworsd is not defined

    Private Const COL_FIRST As Integer = 0  ' The position of the first column in the grid
    ''' <summary>
    ''' This is a grid column, one more than the table index, so it shows table column 0.
    ''' </summary>
    Private Const COL_FILE As Integer = 1   ' The position of the file column in the grid
    Private Const COL_CYCLE As Integer = 2  ' The position of the cycle column in the grid
    ''' <summary>
    ''' Rows 0 and 1 hold the injection group header and the keyword captions. This index is
    ''' also passed as the number of frozen rows.
    ''' </summary>
    Private Const ROW_FILTER As Integer = 2 ' The index of the filter row in the grid
    Private Const DEFAULT_COLUMN_WIDTH As Integer = 100  ' The columnwidth of each keyword in the grid to be shown
    Private Const HEIGHT_ONE_FILE_OPENED As Integer = 48 ' The height of the concentration unit controles when one result file is shown
    Private Const HEIGHT_MORE_THEN_ONE_FILE_OPENED As Integer = 80 ' The height of the concentration unit controles more then one result file is shown
    Private Const CONC_UNITS As String = "Concentration Units" ' The name of the concentration which is used for all files
    Private Const CONC_UNIT As String = "Concentration Unit" ' The name of the concentration which is uniqe for each file

    ''' <summary>
    ''' Event notifying subscribers with the owner form, the selected helptopic and if the help request originates from a button in the form or not.
    ''' </summary>
    Public Event ShowKeywordTableHelpTopic(ByVal owner As Form, ByVal helpTopic As KeywordTableHelpTopic, ByVal fromButton As Boolean)

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="parentIcon">Icon to be displayed in the keyword table form.</param>
    ''' <param name="warningMessage">Message to display when publishing. Leave blank if unpublishing.</param>
    ''' <param name="dataReader">object used for interacting with the data</param>
    ''' <param name="dataModifier">object used for modifing the keyword data</param>
    Public Sub New(ByVal parentIcon As Icon, ByVal warningMessage As String, ByVal dataReader As DataReader, ByVal dataModifier As KeywordTableDataModifier, ByVal publishedMode As Boolean)
        _dataReader = dataReader
        _dataModifier = dataModifier
        _listOfRowItems = New List(Of RowItem)
        _numberOfInjectionsInCommand = New Dictionary(Of String, Integer)
        ' The settings must be loaded before ASPDisplayName, AvailableASP and HideKeyword are
        ' read while the grid is built.
        KeywordTableConfigSettings.Initialize()
        InitiatePreDefinedKeywordList()
        ' The form must exist before the grid is set up, since the wrappers wrap its grids.
        _keywordTableForm = New KeywordTableForm(Me)
        ' This must run before Init below, because FormatHeaders sets
        ' _fileContainsAtLeastTwoSampleInject there.
        InitiateKeywordGrid()
        ' Several files get a per-file unit grid; a single file gets one combo box.
        If _dataReader.NumberOfResultFiles > 1 Then
            SetStatusAndSizeOfConcentrationUnitControls(False, True, HEIGHT_MORE_THEN_ONE_FILE_OPENED, CONC_UNITS)
            InitiateConcentrationUnitGrid()
        Else
            SetStatusAndSizeOfConcentrationUnitControls(True, False, HEIGHT_ONE_FILE_OPENED, CONC_UNIT)
            InitiateConcentrationUnitComboBox()
        End If
        _keywordTableForm.Init(parentIcon, _fileContainsAtLeastTwoSampleInject, publishedMode, warningMessage)
    End Sub

    ''' <summary>
    ''' Constructor without icon, with the immobilized ligands of the result files (Nothing for none).
    ''' </summary>
    Public Sub New(ByVal warningMessage As String, ByVal dataReader As DataReader, ByVal dataModifier As KeywordTableDataModifier, ByVal publishedMode As Boolean, ByVal immobilizedLigands As List(Of ImmobilizedLigand))
        Me.New(Nothing, warningMessage, dataReader, dataModifier, publishedMode)
        _immobilizedLigands = immobilizedLigands
    End Sub

    ''' <summary>
    ''' Displayes the Result file in a keyword table 
    ''' </summary>
    ''' <param name="mainForm">The ancestor form of the dialog</param>
    ''' <returns>DialogResult Ok if changes has been saved or Cancel if no changes has been saved</returns>
    Public Function ShowKeywordTableForm(ByVal mainForm As Form) As DialogResult
        Return _keywordTableForm.ShowDialog(mainForm)
    End Function

    ''' <summary>
    ''' Sets up the grid and wires it to the DataTable holding all the data that should be shown.
    ''' </summary>
    Private Sub InitiateKeywordGrid()
        Dim theContextMenu As New ContextMenu
        _gridWrapper = New GridDataBoundWrapper(_keywordTableForm._keywordGrid)
        _disabledCells = New ArrayList
        ' Loading also sets _onlyOneFileIsOpened, which FormatGrid reads below.
        LoadKeywordTableDataSet()

        With _gridWrapper

            .BeginUpdate()

            'Fill grid, create handler for filterbar and set special functionality for the filterbar rows.
            .FillGridAndWireFilterBar(_theDataSet.Tables(KEYWORD_TABLE), ROW_FILTER)

            FormatHeaders(_theDataSet, KEYWORD_TABLE)

            'Set combobox for the middle column (Cycle Assay Purpose)
            .SetComboBoxOfColumn(KeywordTableConfigSettings.ASPDisplayName, KeywordTableConfigSettings.AvailableASP)
            .AddCopyPasteMenu(theContextMenu, True, True, True, False, True)
            .SetColumnWidth(COL_FILE, 40)
            .SetColumnWidth(COL_CYCLE, 50)
            FormatGrid(_gridWrapper, _onlyOneFileIsOpened, _theDataSet.Tables(KEYWORD_TABLE), ROW_FILTER)

            .ResizeColumnsToFitContents(1, 1, _gridWrapper.Grid.Model.RowCount, _gridWrapper.Grid.Model.ColCount, True, True)

            ' The disabled-cell list is filled before the QueryCellInfo handler is attached,
            ' so the first paint already sees it.
            SetCellEnableState()
            AddHandler _keywordTableForm._keywordGrid.Model.QueryCellInfo, AddressOf gridModel_QueryCellInfo

            'Set all columns except the name-column to be of the same width
            If .Grid.Model.ColCount > COL_CYCLE Then
                Dim theRange As New GridRangeInfo
                ' Runs from grid column 3, the ASP column, to the last column.
                theRange = GridRangeInfo.Cols(3, .Grid.Model.ColCount)
                .Grid.Model.ColWidths.ResizeToFit(theRange)
            End If
            _keywordTableForm._keywordGrid.ExcelLikeCurrentCell = True

            AddHandler _keywordTableForm._keywordGrid.Model.SelectionChanging, AddressOf gridModel_SelectionChanging
            .EndUpdate()

        End With

    End Sub

    ''' <summary>
    ''' Disables all cells in grid that is not available in the keyword collection
    ''' </summary>
    Private Sub SetCellEnableState()
        ' The list is rebuilt from scratch, so it always matches the current column layout.
        Dim theTable As DataTable = _theDataSet.Tables(KEYWORD_TABLE)
        'Reset content array list
        _disabledCells.Clear()

        Dim theRow As DataRow
        Dim theFile As Integer
        Dim theCycle As Integer
        Dim theCommand As String = ""
        Dim theCurrCol As String = ""
        Dim theInjectionNumber As Integer
        Dim theNoOfInjections As String
        Dim theCellVal As String = ""
        Dim theInjectNumberString As String = ""

        For iRow As Integer = 0 To theTable.Rows.Count - 1
            theRow = theTable.Rows(iRow)
            theFile = CInt(theRow.Item(KEYWORD_FILE))
            theCycle = CInt(theRow.Item(KEYWORD_CYCLE))

            'Get the no of injections
            theNoOfInjections = CStr(theRow.Item(KeywordTableConfigSettings.ASPDisplayName))

            ' Only columns whose name contains one of the four injection words followed by "_"
            ' are checked. File, Cycle and ASP are never disabled.
            For columnIndex As Integer = 0 To (theTable.Columns.Count - 1)

                theCurrCol = theTable.Columns.Item(columnIndex).ColumnName
                theInjectNumberString = ""

                ' Get the command name
                If theCurrCol.Contains(SAMPLE_INJECT & "_") Or theCurrCol.Contains(GENERAL_INJECT & "_") _
                    Or theCurrCol.Contains(ENHANCEMENT_INJECT & "_") Or theCurrCol.Contains(CAPTURE_INJECT & "_") Then
                    theCommand = RetrieveInjectionName(_theDataSet, KEYWORD_TABLE, columnIndex)
                    theCommand = RemoveUnderscoreFromInjectionName(theCommand)
                    theCommand = theCommand.Substring(0, theCommand.Length - 1)
                    'Get the injection number
                    If theCurrCol.Contains("#") Then
                        ' The number after "#", for example 2 for "Sample_1_Conc_#2". A column
                        ' without "#" counts as injection 1.
                        theInjectNumberString = theCurrCol.Substring(theCurrCol.IndexOf("#") + 1)
                        If theInjectNumberString <> "" Then
                            theInjectionNumber = Integer.Parse(theInjectNumberString)
                        End If
                    Else
                        theInjectionNumber = 1
                    End If
                    'First check if the current command exist
                    If Not CommandExistInCycle(theFile, theCycle, theCommand) Then
                        ' The key is "gridColumn:file:cycle". For example, table column 4 in
                        ' file 1, cycle 3 gives "5:1:3". The grid column is the table column
                        ' plus one, the same offset FormatHeaders uses for its header texts.
                        ' The key names file and cycle rather than a row index, so it stays
                        ' valid when the grid is sorted or filtered.
                        theCellVal = CInt(columnIndex + 1).ToString & ":" & theFile.ToString & ":" & theCycle.ToString
                        If Not _disabledCells.Contains(theCellVal) Then
                            'Disable the cell if it does not exist
                            _disabledCells.Add(theCellVal)
                        End If
                    Else
                        'The current command exist, but first check if the number of total number of injections is more then one
                        'then add an "_#x injectionnumber" to the current command and check if that exist
                        If Not InjectionExistInjCycle(theFile, theCycle, theCommand, theInjectionNumber, theCurrCol) Then
                            theCellVal = CInt(columnIndex + 1).ToString & ":" & theFile.ToString & ":" & theCycle.ToString
                            If Not _disabledCells.Contains(theCellVal) Then
                                'Disable the cell if it does not exist
                                _disabledCells.Add(theCellVal)
                            End If
                        End If
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Queries information about a cell
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">The query cell infomation</param>
    Private Sub gridModel_QueryCellInfo(ByVal sender As Object, ByVal e As GridQueryCellInfoEventArgs)

        Dim foundCell As Boolean
        ' Check if cell handled is in the file column or cycle column
        ' or if the column index is less then 0 or if the row index is less then 0
        If (e.ColIndex = COL_CYCLE Or e.ColIndex = COL_FILE Or e.ColIndex = -1 Or e.RowIndex = -1) Then
            foundCell = False
        Else
            ' get the cell value of both the file column and the cycle column to form the cell value
            Dim theFileVal As String = _gridWrapper.Grid(e.RowIndex, COL_FILE).Text
            Dim theCycleVal As String = _gridWrapper.Grid(e.RowIndex, COL_CYCLE).Text
            ' This key must be built exactly as in SetCellEnableState. The text shown in the
            ' file and cycle columns has to equal the integer ToString used there, or no cell
            ' will match.
            Dim iCell As String = e.ColIndex.ToString & ":" & theFileVal & ":" & theCycleVal

            If _disabledCells.Contains(iCell) Then
                foundCell = True
            Else
                foundCell = False
            End If

        End If

        ' Disabled cells are beige and not editable. Every other cell gets a white background.
        If foundCell Then ' The cell was found disable it
            e.Style.Enabled = False
            e.Style.BackColor = Color.Beige
        Else ' Else, enable it
            e.Style.Enabled = True
            e.Style.BackColor = Color.White
        End If

    End Sub
    ''' <summary>
    ''' Disabel the selection of multiple cells when the user makes a selection failure.
    ''' </summary>
    ''' <param name="sender">The object that raised the event.</param>
    ''' <param name="e">Arguments for the GridSelectionChanging Event.</param>
    ''' <remarks>Disable the selection of multiple cells after a Keyword has been added, removed or renamed.</remarks>
    Private Sub gridModel_SelectionChanging(ByVal sender As Object, ByVal e As GridSelectionChangingEventArgs)

        ' Selection changes are cancelled while the right button is down, so a right-click
        ' does not alter the selection.
        If Control.MouseButtons.Equals(MouseButtons.Right) Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Checks if the currently selected cell should be enabled or disabled
    ''' </summary>
    ''' <returns>True if the command exist, otherwise returns false</returns>
    Private Function CommandExistInCycle(ByVal file As Integer, ByVal cycle As Integer, ByVal commandName As String) As Boolean

        ' Returns False when no RowItem exists for this file and cycle.
        For Each theRowItem As RowItem In _listOfRowItems
            If theRowItem.File = file And theRowItem.Cycle = cycle Then
                If theRowItem.ContainsCommand(commandName) Then
                    Return True
                End If
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Checks if the currently selected cell should be enabled or disabled based on number of injections
    ''' in that cycle 
    ''' </summary>
    ''' <returns>True if the command exist, otherwise returns false</returns>
    Private Function InjectionExistInjCycle(ByVal file As Integer, ByVal cycle As Integer, ByVal commandName As String, _
                                            ByVal injectionNumber As Integer, ByVal currCol As String) As Boolean

        ' Only the first RowItem with matching file and cycle decides. If none matches, the
        ' cell is disabled.
        For Each theRowItem As RowItem In _listOfRowItems
            If theRowItem.File = file And theRowItem.Cycle = cycle Then
                ' A plain Conc column is disabled where the command was injected more than
                ' once. A Conc column with "#" is disabled where it was injected once. Each
                ' cycle therefore uses either the plain column or the numbered ones. Contains
                ' also matches Conc1, ConcB-fix and similar names.
                If currCol.Contains(KEYWORD_CONCENTRATION) And Not currCol.Contains("#") Then
                    If theRowItem.Item(commandName).NumberOfInjections > 1 Then
                        Return False
                    End If
                ElseIf currCol.Contains(KEYWORD_CONCENTRATION) And currCol.Contains("#") Then
                    If theRowItem.Item(commandName).NumberOfInjections = 1 Then
                        Return False
                    End If
                End If
                If theRowItem.ContainsCommand(commandName) Then
                    ' Example: column "_#3" in a cycle with 2 injections of the command is
                    ' disabled.
                    If injectionNumber <= theRowItem.Item(commandName).NumberOfInjections Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' Sets up the concentration unit grid and wires it to the DataTable holding all the data that should be shown.
    ''' </summary>
    Private Sub InitiateConcentrationUnitGrid()
        Dim theContextMenu As New ContextMenu
        _concUnitGridWrapper = New GridDataBoundWrapper(_keywordTableForm._concentrationUnitGrid)

        Dim theConcUnitDataTable As DataTable = LoadConcentrationUnitDataTable()


        With _concUnitGridWrapper

            .BeginUpdate()
            .SetDataSource(theConcUnitDataTable)
            'Create collection of string
            Dim theComboBoxCollection As StringCollection = GetComboBoxForColumnConcUnit()
            ' Passing False keeps the File column visible. Sorting, filtering, validation and
            ' merged headers are all off for this grid.
            FormatGrid(_concUnitGridWrapper, False, theConcUnitDataTable, 0, True, False, False, False)
            .SetComboBoxOfColumn(CONCUNIT_CONCUNIT, theComboBoxCollection)

            .SetDefaultColumnWidth(0)
            .SetColumnWidth(0, 10)
            .AddCopyPasteMenu(theContextMenu, True, False, False, False, True)

            .SetCurrentCell(1, 2)
            .EndUpdate()

        End With
    End Sub

    ''' <summary>
    ''' Sets up the concentration unit combobox and fills it with correct values
    ''' </summary>
    ''' <remarks>The visble property of the needed control is set in the sub called SetStatusAndSizeOfConcentrationUnitControls</remarks>
    Private Sub InitiateConcentrationUnitComboBox()
        Dim theConcentrationUnit As String
        For Each theConcentrationUnit In KeywordTableConfigSettings.AvailableConcentrationUnits
            _keywordTableForm._concentrationUnitComboBox.Items.Add(theConcentrationUnit)
        Next

        If _dataReader.GetConcentrationUnit(1, Nothing) IsNot Nothing Then
            _keywordTableForm._concentrationUnitComboBox.SelectedItem = _dataReader.GetConcentrationUnit(1, Nothing)
        End If

    End Sub


    ''' <summary>
    ''' Initate an arraylist with predefined keyword types
    ''' </summary>
    Private Sub InitiatePreDefinedKeywordList()
        _preDefinedKeywordTypes.Add(KeywordType.ConcentrationA.ToString)
        _preDefinedKeywordTypes.Add(KeywordType.Dilution.ToString)
        _preDefinedKeywordTypes.Add(KeywordType.MolecularWeight.ToString)
        _preDefinedKeywordTypes.Add(KeywordType.SampleInjection.ToString)
    End Sub

    ''' <summary>
    ''' Returns an arraylist holding all injections in all files
    ''' </summary>
    ''' <remarks> Is called from the form</remarks>
    Friend ReadOnly Property SampleInjections() As ArrayList
        Get
            Return _sampleInjections
        End Get
    End Property
    ''' <summary>
    ''' Returns a hashtable holding all keywords in all files 
    ''' </summary>
    ''' <remarks> Is called form the form</remarks>
    Friend ReadOnly Property AvailableKeywords() As Hashtable
        Get
            Return _availableKeywords
        End Get
    End Property

    ''' <summary>
    ''' Returns an array list which holdes all the predefined keywords
    ''' </summary>
    ''' <remarks> Is called from the form</remarks>
    Friend ReadOnly Property GetPreDefinedKeywordsWithRef() As ArrayList
        Get
            Return _preDefinedKeywordsWithInjectRef
        End Get
    End Property
    ''' <summary>
    ''' Returns the predefined keyword units in an arraylist
    ''' </summary>
    Public ReadOnly Property AvailableConcentrationUnits() As ArrayList
        Get
            Return KeywordTableConfigSettings.AvailableConcentrationUnits
        End Get
    End Property

    ''' <summary>
    '''  Add an underscore to the injection name
    ''' </summary>
    ''' <returns>the injection name but including an underscore after the name</returns>
    Private Function AddUnderscoreToInjectionName(ByVal injectionName As String) As String
        Dim theSpaceIndex As Integer
        ' InStr is 1-based. For "Sample 1" it returns 7, so Substring(0, 7) gives "Sample "
        ' and Trim gives "Sample".
        theSpaceIndex = InStr(injectionName, " ")
        Dim theName As String = injectionName.Substring(0, theSpaceIndex)
        theName = Trim(theName)
        ' Since InStr is 1-based, theSpaceIndex used as a 0-based start points just past the
        ' space. "Sample 1" gives "1" and the result "Sample_1_". A name without a space gives
        ' "_" & name & "_".
        Dim theNumber As String = injectionName.Substring(theSpaceIndex, injectionName.Length - theSpaceIndex)
        Return theName & "_" & theNumber & "_"
    End Function

    ''' <summary>
    ''' Removes an underscore of an injection name
    ''' </summary>
    ''' <returns>The injectionname without the underscore</returns>
    Private Function RemoveUnderscoreFromInjectionName(ByVal injectionName As String) As String
        ' An empty name is returned unchanged. In VB, Nothing also compares equal to "".
        If injectionName = "" Then Return injectionName
        Dim theUnderScoreIndex As Integer
        Dim theText As String
        Dim theNumber As String
        ' Example: "Sample_1_" has its underscore at 7, giving text "Sample" and number "1".
        ' The number length leaves out the last character, which is expected to be the
        ' trailing "_".
        theUnderScoreIndex = InStr(injectionName, "_")
        theText = injectionName.Substring(0, theUnderScoreIndex - 1)
        theNumber = injectionName.Substring(theUnderScoreIndex, injectionName.Length - theUnderScoreIndex - 1)
        'Re-add the injection number
        Return theText & " " & theNumber & " "

    End Function
    ''' <summary>
    ''' Retreives the Injection name from the given columnname 
    ''' </summary>
    ''' <param name="theDataSet"> The data set</param>
    ''' <param name="tableName">The tabel name of the dataset</param>
    ''' <param name="currentColumn">The Current column .</param>
    ''' <returns> A string that contains the current Injection name</returns>
    Private Function RetrieveInjectionName(ByVal theDataSet As DataSet, ByVal tableName As String, ByVal currentColumn As Integer) As String
        Try
            Dim theColumnName As String
            Dim theIndexOfUnderscore As Integer
            theColumnName = theDataSet.Tables(tableName).Columns(currentColumn).ColumnName
            ' Example: "Sample_1_Conc" has underscores at 7 and 9, so the result is
            ' "Sample_1_". A name with fewer than two underscores, such as "File", gives "".
            theIndexOfUnderscore = InStr(theColumnName, "_")
            theIndexOfUnderscore = InStr(theIndexOfUnderscore + 1, theColumnName, "_")
            If theIndexOfUnderscore > 0 Then
                RetrieveInjectionName = theColumnName.Substring(0, theIndexOfUnderscore)
            Else
                RetrieveInjectionName = ""
            End If
        Catch ex As Exception
            ' The error result is a single space. FormatHeaders trims it, so it never starts a
            ' header group.
            Return " " ' If an error occured return an empty string
        End Try
    End Function

    ''' <summary>
    ''' Retreives the keyword type of the given column
    ''' </summary>
    ''' <param name="columnName">The name of the current column</param>
    ''' <returns>The type of the current keyword</returns>
    ''' <remarks>Throws an exception if columnname is nothing</remarks>
    Private Function RetrieveKeywordType(ByVal columnName As String) As KeywordType
        ' The whole name part is compared, so "Conc_#2" and "Conc1" are classed as Numerical.
        Select Case RetrieveKeywordName(columnName).ToUpper
            Case "Sample".ToUpper
                Return KeywordType.SampleInjection
            Case KEYWORD_CONCENTRATION.ToUpper
                Return KeywordType.ConcentrationA
            Case KEYWORD_MW.ToUpper
                Return KeywordType.MolecularWeight
            Case KEYWORD_DILUTION.ToUpper
                Return KeywordType.Dilution
            Case KEYWORD_D.ToUpper
                Return KeywordType.DiffusionCoefficient
            Case Else
                Return KeywordType.Numerical
        End Select
    End Function

    ''' <summary>
    ''' Retreives the injection name from the given column 
    ''' </summary>
    ''' <param name="columnName"> The name of the Current column</param>
    ''' <returns> A string that represent the injection keyword name </returns>
    Private Function RetrieveKeywordName(ByVal columnName As String) As String
        Dim theColmnLength As Integer = columnName.Length
        Dim theColumnName As String = columnName
        Dim theUnderScoreIndex As Integer = InStr(theColumnName, "_")
        theUnderScoreIndex = InStr(theUnderScoreIndex + 1, theColumnName, "_")
        ' Since InStr is 1-based, the second underscore's position is the 0-based start of the
        ' text after it. "Sample_1_Conc_#2" gives "Conc_#2". A name with fewer than two
        ' underscores is returned whole.
        Return columnName.Substring(theUnderScoreIndex, theColmnLength - theUnderScoreIndex)
    End Function

    ''' <summary>
    ''' Adds the injectionname to the keywordname
    ''' </summary>
    ''' <param name="injectionName">The name of the injection</param>
    ''' <param name="keywordName">The name of the Keyword</param>
    ''' <returns>A string that contains the combination of the keyword name and the injection name</returns>
    Private Function AddInjectionNameToKeywordName(ByVal injectionName As String, ByVal keywordName As String) As String
        Return injectionName & keywordName
    End Function

    ''' <summary>
    ''' Updates all keyword collections based on the changes of the keywords
    ''' </summary>
    ''' <param name="currentChangingStatus"> The keyword change status </param>
    ''' <param name="newKeyword"> The new added Keyword </param>
    ''' <param name="oldKeyword">The old keyword</param>
    Private Sub UpdateKeywordCollections(ByVal currentChangingStatus As ChangingStatus, ByVal newKeyword As String, _
                                         Optional ByVal oldKeyword As String = "", Optional ByVal removeKeyword As Boolean = False)

        ' Add passes no old keyword, so this block only acts on Edit and Remove.
        If _availableKeywords.ContainsKey(oldKeyword) Then
            _availableKeywords.Remove(oldKeyword)
            If currentChangingStatus = ChangingStatus.Edit Then
                _availableKeywords.Remove(oldKeyword)
                _availableKeywords.Add(newKeyword, newKeyword)
            End If
        End If

        UpdateKeywordArrayLists(_editableKeywords, UpdateArrayList.EditKeywords, currentChangingStatus, newKeyword, oldKeyword, removeKeyword)
        UpdateKeywordArrayLists(_removableKeywords, UpdateArrayList.RemoveKeywords, currentChangingStatus, newKeyword, oldKeyword, removeKeyword)

        Dim theOldKeyword As String
        ' Example: "Sample_1_Conc_#2" becomes "Sample_1_Conc", the form stored in
        ' _preDefinedKeywordsWithInjectRef.
        If oldKeyword.Contains("#") And oldKeyword.Contains(KEYWORD_CONCENTRATION) Then theOldKeyword = oldKeyword.Substring(0, oldKeyword.IndexOf("#") - 1) _
        Else theOldKeyword = oldKeyword
        ' The predefined list is always updated with removeKeyword False, so a matching entry
        ' is replaced by newKeyword rather than removed.
        UpdateKeywordArrayLists(_preDefinedKeywordsWithInjectRef, UpdateArrayList.PredifinedKeywords, currentChangingStatus, newKeyword, theOldKeyword, False)

    End Sub

    ''' <summary>
    ''' Updates the diffrent arraylists based on the keyword status
    ''' </summary>
    ''' <param name="keywordsArrayList"> The arraylist to be updated </param>
    ''' <param name="typeOfArrayList">The type pf the arraylist </param>
    ''' <param name="currentChangingStatus">The current keyword status </param>
    ''' <param name="newKeyword">The new Keyword </param>
    ''' <param name="oldKeyword">The old Keyword </param>
    Private Sub UpdateKeywordArrayLists(ByVal keywordsArrayList As ArrayList, ByVal typeOfArrayList As UpdateArrayList, _
                                        ByVal currentChangingStatus As ChangingStatus, ByVal newKeyword As String, _
                                        ByVal oldKeyword As String, Optional ByVal removeKeyword As Boolean = False)

        ' This applies only to the predefined list, and only when the name part of the new
        ' keyword is predefined.
        If KeywordTableConfigSettings.PredefiendKeywordExist(RetrieveKeywordName(newKeyword)) And typeOfArrayList = UpdateArrayList.PredifinedKeywords Then
            ' On Add, the keyword is added once and nothing else is changed.
            If currentChangingStatus = ChangingStatus.Add And Not keywordsArrayList.Contains(newKeyword) Then
                'if predefiend keyword, add the new one - but do not remove the old one due to relation to T100
                keywordsArrayList.Add(newKeyword)
                Exit Sub
            ElseIf currentChangingStatus = ChangingStatus.Edit And keywordsArrayList.Contains(newKeyword) And keywordsArrayList.Contains(oldKeyword) Then
                keywordsArrayList.Remove(newKeyword)
            End If
        End If

        If keywordsArrayList.Contains(oldKeyword) Then
            If removeKeyword Then
                keywordsArrayList.Remove(oldKeyword)
            Else
                Dim theArrayListIdex As Integer
                theArrayListIdex = keywordsArrayList.IndexOf(oldKeyword)
                ' The entry is replaced in place, so its position in the list is kept.
                keywordsArrayList(theArrayListIdex) = newKeyword
            End If
        End If

    End Sub

    ''' <summary>
    ''' Retreives the available concentration units and returns them
    ''' </summary>
    ''' <returns>A StringCollection containing all the available concentration units</returns>
    Private Function GetComboBoxForColumnConcUnit() As StringCollection
        'Create collection of string
        Dim theComboBoxCollection As New StringCollection

        'Add each item into the collection
        For Each theConstant As String In KeywordTableConfigSettings.AvailableConcentrationUnits
            theComboBoxCollection.Add(theConstant)
        Next

        Return theComboBoxCollection

    End Function


    ''' <summary>
    ''' Add a row to a combobox containing the file number and the applicable concentration unit
    ''' </summary>
    Private Sub AddNewRowToComboBox(ByVal theDataTable As DataTable, ByVal index As Integer, ByVal value As String)
        Dim theRow As DataRow = theDataTable.NewRow
        theRow(0) = index
        ' String.Format puts the file number in place of "{0}" in value. Example: "File {0}"
        ' with 2 gives "File 2".
        theRow(1) = String.Format(value, index)
        theDataTable.Rows.Add(theRow)
    End Sub

    ''' <summary>
    ''' Saves the keywords of the different sample injections
    ''' </summary>
    ''' <remarks>If the cell vaule of a particular sample inject is a numerical value. Check if it is null
    '''          then the AddKeyword function has to add an empty string for that value. Else doubel type cannot be emty</remarks>
    Private Sub SaveEachSampleInjectionKeyword(ByVal currentTable As DataTable, ByVal curve As CurveItem, ByVal cycleNumber As Integer)
        Dim theCurrentRow As DataRow
        Dim theKeywordType As KeywordType
        Dim theCellValue As String
        Dim theDoubleValue As Double
        Dim iArr As Integer = 0
        Dim theNumericArray(0) As String
        '''''''''''''''''''''''''''' Save sample injection keywords	''''''''''''''''''''''''''''''''''''
        For Each theTableColumn As DataColumn In currentTable.Columns
            If InStr(theTableColumn.ColumnName, SAMPLE_INJECT & "_") <> 0 Or InStr(theTableColumn.ColumnName, GENERAL_INJECT & "_") <> 0 _
            Or InStr(theTableColumn.ColumnName, ENHANCEMENT_INJECT & "_") <> 0 Or InStr(theTableColumn.ColumnName, CAPTURE_INJECT & "_") <> 0 Then
                theCurrentRow = currentTable.Rows(cycleNumber)
                theKeywordType = RetrieveKeywordType(theTableColumn.ColumnName)
                ' Numerical values are written with the invariant culture, for example "1.5"
                ' and never "1,5". DBNull is written as "".
                If theTableColumn.DataType Is Type.GetType(SYSTEM_TYPE_DOUBLE) Then
                    If theCurrentRow(theTableColumn.ColumnName).GetType Is Type.GetType("System.DBNull") Then
                        theCellValue = ""
                    Else
                        theDoubleValue = CDbl(theCurrentRow(theTableColumn.ColumnName))
                        theCellValue = theDoubleValue.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                    End If
                    ReDim Preserve theNumericArray(iArr)
                    theNumericArray(iArr) = theTableColumn.ColumnName
                    iArr = iArr + 1
                Else
                    theCellValue = theCurrentRow(theTableColumn.ColumnName).ToString
                End If

                ' The caller runs this for every curve, so all curves of a cycle get the same
                ' values.
                _dataModifier.AddKeyword(curve, theTableColumn.ColumnName, theCellValue, theKeywordType)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the all previus selected sample and general keywords
    ''' </summary>
    Private Sub RemoveAllSampleAndGeneralInjectionKeywords()
        ' Keys are collected first and removed in a second loop, because removing them while
        ' enumerating KeyWords would change the collection being iterated.
        Dim theListOfCommandsToRemove As New StringCollection

        For Each currentCycle As CycleItem In _dataReader.Cycles
            For Each theCurve As CurveItem In currentCycle.Curves
                theListOfCommandsToRemove.Clear()
                'Get a list of all sample and general keywords in curve
                For Each theKeyword As KeywordItem In theCurve.KeyWords
                    If theKeyword.Key.StartsWith(SAMPLE_INJECT & "_") Or theKeyword.Key.StartsWith(GENERAL_INJECT & "_") _
                    Or theKeyword.Key.StartsWith(ENHANCEMENT_INJECT & "_") Or theKeyword.Key.StartsWith(CAPTURE_INJECT & "_") Then
                        theListOfCommandsToRemove.Add(theKeyword.Key)
                    End If
                Next
                'Remove each keyword
                For Each strKeyToRemove As String In theListOfCommandsToRemove
                    ' Hidden keywords are kept in the file.
                    If Not KeywordTableConfigSettings.HideKeyword(RetrieveKeywordName(strKeyToRemove)) Then
                        _dataModifier.RemoveKeyword(theCurve, strKeyToRemove)
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Saves the ASP keywords of all the curves in the current cycle 
    ''' </summary>
    ''' <param name="currentTable">The current Keyword DataTable</param>
    ''' <param name="curve"> The curve to get the keywords from</param>
    ''' <param name="cycleNumber"> The current cycle number</param>
    Private Sub SaveAssayStepPurposeKeyword(ByVal currentTable As DataTable, ByVal curve As CurveItem, ByVal cycleNumber As Integer)
        Dim theCellValue As String
        '''''''''''''''''''''''''''''''' Save Assay Step Purpose keyword '''''''''''''''''''''''''
        For Each theColumn As DataColumn In currentTable.Columns
            ' Only a column named "Cycle Purpose" (in any case) is written, and it is stored
            ' under "AssayStepPurpose".
            If theColumn.ColumnName.ToUpper = COLUMN_ASP.ToUpper Then
                theCellValue = currentTable.Rows(cycleNumber).Item(theColumn.ColumnName).ToString
                _dataModifier.AddKeyword(curve, KEYWORD_ASP, theCellValue, KeywordType.AssayStepPurpose)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes all previus selected ASP keywords
    ''' </summary>
    Private Sub RemoveAllAssayStepPurposeKeywords()
        ' If ASP is hidden, no ASP keyword is removed.
        If Not KeywordTableConfigSettings.HideKeyword(KEYWORD_ASP) Then
            For Each cycle As CycleItem In _dataReader.Cycles
                For Each theCurve As CurveItem In cycle.Curves
                    If theCurve.KeyWords.ContainsKey(KEYWORD_ASP) Then _dataModifier.RemoveKeyword(theCurve, KEYWORD_ASP)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Saves the concentration unit of the files
    ''' </summary>
    Private Sub SaveConcentrationUnit()
        Dim theFileID As Integer

        Dim theNumberOfFiles As Integer = _dataReader.NumberOfResultFiles
        For theFileID = 1 To theNumberOfFiles
            Dim theNewValue As String
            ' Only files that already have a unit are written.
            If _dataReader.GetConcentrationUnit(theFileID, Nothing) IsNot Nothing Then
                If theNumberOfFiles = 1 Then
                    ' With one file, the combo box holds the only unit.
                    theNewValue = _keywordTableForm._concentrationUnitComboBox.SelectedItem.ToString
                Else
                    ' The row index is file - 1, because the rows were added for files 1 to N
                    ' in order.
                    theNewValue = _theConcUnitTable.Rows(theFileID - 1).Item(CONCUNIT_CONCUNIT).ToString
                End If
                _dataModifier.SetConcentrationUnit(theFileID, theNewValue)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Saves the ASP keyword of the selected cycle
    ''' </summary>
    ''' <param name="cycle">The selected cycle</param>
    ''' <param name="cycleNumber">The selected cycle number</param>
    ''' <param name="currentTable">The current datatable</param>
    Private Sub SaveCycleASP(ByVal cycle As CycleItem, ByVal cycleNumber As Integer, ByVal currentTable As DataTable)
        Dim theASP As CycleASP = T100Mapping.GetCycleASPEnum(CStr(currentTable.Rows(cycleNumber)(KeywordTableConfigSettings.ASPDisplayName)))
        ' The ASP is written only when it differs from the cycle's current value.
        If cycle.CycleASP <> theASP Then
            _dataModifier.SetCycleASP(cycle, theASP)
        End If
    End Sub

    ''' <summary>
    ''' Get system type of keyword's value
    ''' </summary>
    ''' <param name="currentKeyword">The name of the current keyword</param>
    ''' <returns>The Double type if the keyword value is numerical , otherwise return the String type</returns>
    Private Function GetKeywordSystemType(ByVal currentKeyword As String) As Type
        If _dataReader.NumericalKeywordNames().Contains(currentKeyword) Then
            Return Type.GetType(SYSTEM_TYPE_DOUBLE)
        Else
            Return Type.GetType(SYSTEM_TYPE_STRING)
        End If
    End Function

    ''' <summary>
    ''' Get the maximum and minimum number of injections for a width of a sample/general/enhancement/capture injection 
    ''' </summary>
    ''' <param name="minNo">Used to extract the Minimum number of injections</param>
    ''' <param name="maxNo">Used to extract the Maximum number of injections</param>
    Private Sub GetMaxAndMinNumberOfInjections(ByRef minNo As Integer, ByRef maxNo As Integer)
        ' This scans every cycle of every file. minNo is 1 if any cycle has exactly one
        ' injection of the command, otherwise 0. maxNo is the largest count above one,
        ' otherwise 0. Examples: counts 1, 3, 2 give 1 and 3; counts 2, 2 give 0 and 2.
        Dim theCommandItem As CommandItem
        Dim iMaxInjects As Integer
        Dim iMinInjects As Integer
        Dim theCurrentCommand As String = ""

        'Remove underscore from commandstring
        theCurrentCommand = RemoveUnderscoreFromInjectionName(_editedKeywordsSampleInjection)

        ' Drops the trailing space left by RemoveUnderscoreFromInjectionName. NewKeywordData
        ' must have set _editedKeywordsSampleInjection before this runs.
        theCurrentCommand = theCurrentCommand.Substring(0, theCurrentCommand.Length - 1)

        For Each theRowItem As RowItem In _listOfRowItems
            If theRowItem.ContainsCommand(theCurrentCommand) Then
                theCommandItem = theRowItem.Item(theCurrentCommand)
                If theCommandItem.NumberOfInjections > 1 Then
                    If theCommandItem.NumberOfInjections > iMaxInjects Then
                        iMaxInjects = theCommandItem.NumberOfInjections
                    End If
                ElseIf theCommandItem.NumberOfInjections = 1 Then
                    iMinInjects = 1
                End If
            End If
        Next
        minNo = iMinInjects
        maxNo = iMaxInjects

    End Sub

    ''' <summary>
    ''' Formats a grid with specified properties
    ''' </summary>
    ''' <param name="currentGridWrapper">The Current gried that is to be formated</param>
    ''' <param name="onlyOneFileIsOpened">Tell if the grid only contains one file</param>
    ''' <param name="theDataTable"> The data to be formated</param>
    ''' <param name="noOfFrozenRows">The number of fozen rows</param>
    ''' <param name="hideFirstColumn"> Define if hide the first Column</param>
    ''' <param name="gridContainsFilterBarAndSorting">Tells if the grid contains filter bar and sorting</param>
    ''' <param name="validateInputOfGrid">Tells if the grid is validated</param>
    ''' <param name="gridContainsManyHeaders">Tells if the grid contains many headers (merged cells)</param>
    Private Sub FormatGrid(ByVal currentGridWrapper As GridDataBoundWrapper, ByVal onlyOneFileIsOpened As Boolean, _
                           ByVal theDataTable As DataTable, ByVal noOfFrozenRows As Integer, _
                           Optional ByVal hideFirstColumn As Boolean = True, Optional ByVal gridContainsFilterBarAndSorting As Boolean = True, _
                           Optional ByVal validateInputOfGrid As Boolean = True, Optional ByVal gridContainsManyHeaders As Boolean = True, _
                           Optional ByVal showPopupMenu As Boolean = True)

        With currentGridWrapper
            .RemoveYellowishColorToneInHeaders()
            .TurnOffColumnSelection()
            .ScrollImmediately()
            .SetXPThemes()
            .EnableAddNewRow(False)
            .AllowResizeToFit(True)
            .SetBorderStyle(BorderStyle.FixedSingle)
            .SetBackgroundColour(Color.White)
            .SetFrozenRows(noOfFrozenRows)
            .DisableDragAndDrop()
            currentGridWrapper.Grid.WantTabKey = False
            .SetSortBehavior(GridSortBehavior.SingleClick)
            .SetEnterKeyBehaviour(GridDirectionType.Down)

            ' When hideFirstColumn is set, grid column 0 is hidden. File is hidden as well
            ' when only one file is open.
            If hideFirstColumn Then .HideColumn(COL_FIRST)
            If onlyOneFileIsOpened Then .HideColumn(COL_FILE)
            .SetFrozenColumns(2)
            .SetLeftButtonForSelection() 'Set column selection on mouse down
            .SetOptimizeListChangedEvent(True) 'Optimized redraws during editing
            .SetToCopyRowsAndHeaders()

            If gridContainsFilterBarAndSorting Then
                ' Physical column (includes file, cycle and assay step purpose) no is 2 because it corresponds 
                'to the colname as it appears in FilterAndSort. FilterAndSort includes no file and no cycle.
                .UpdateTagSortingHashtable(2, False, System.ComponentModel.ListSortDirection.Ascending)
                .SetSortingTagsOfColumnsFormHashtable(2)
            End If

            If gridContainsFilterBarAndSorting Then
                .EventUpdateFilterBar()
                .EventColumnSortHandler()
            Else
                .TurnOffSorting()
            End If

            If gridContainsManyHeaders Then
                .EventSetViewStyle()
            End If

            If validateInputOfGrid Then
                .EventValidateInput()
                .EventPasteEvent()
            End If

            'This event should raise the correct popup menu when right clicking in the grid 
            If showPopupMenu Then
                .EventShowContextMenu()
            End If

            .EventCancelClear()
            .EventResizeColumnOnDblClickOnHeader()
        End With

    End Sub

    ''' <summary>
    ''' Formats the headers with specified format
    ''' </summary>
    ''' <param name="theDataSet">The data to be formated</param>
    ''' <param name="tabelName">The name of the grid's tabel</param>
    Friend Sub FormatHeaders(ByVal theDataSet As DataSet, ByVal tabelName As String)
        Dim theFirstSampleInj As Integer
        Dim theMergeStartColumn As Integer
        Dim theMergeEndColumn As Integer
        Dim theCurrentCellValue As String
        Dim theLastCellValue As String = ""
        Dim theTable As DataTable = theDataSet.Tables(KEYWORD_TABLE)
        ' Reset on every call, because headers are rebuilt after each change to the columns.
        _fileContainsAtLeastTwoSampleInject = False
        ' Old merges are removed first, since the column layout may have changed since the
        ' last call.
        _gridWrapper.RemoveMergedColumns(0, 0, theTable.Columns.Count)

        ' Columns before the first injection column show their full name. The loop stops at
        ' the first name starting with one of the four injection words.
        For i As Integer = 0 To theTable.Columns.Count - 1
            If InStr(theTable.Columns(i).ColumnName, SAMPLE_INJECT) = 1 Or InStr(theTable.Columns(i).ColumnName, GENERAL_INJECT) = 1 _
            Or InStr(theTable.Columns(i).ColumnName, ENHANCEMENT_INJECT) = 1 Or InStr(theTable.Columns(i).ColumnName, CAPTURE_INJECT) = 1 Then
                theFirstSampleInj = i
                theMergeStartColumn = theFirstSampleInj
                theMergeEndColumn = theFirstSampleInj
                Exit For
            End If
            ' Row 1 holds the column captions. Table column i is shown at grid column i + 1.
            _keywordTableForm._keywordGrid.Item(1, i + 1).Text = theTable.Columns(i).ColumnName
            If theTable.Columns(i).ColumnName.IndexOf(GENERAL_INJECT) = -1 Or theTable.Columns(i).ColumnName.IndexOf(ENHANCEMENT_INJECT) = -1 _
                Or theTable.Columns(i).ColumnName.IndexOf(CAPTURE_INJECT) = -1 Then
                AddUnitToHeader(_keywordTableForm._keywordGrid, i)
            End If
        Next

        ' Row 0 is merged blank across the leading fixed columns.
        _gridWrapper.MergeColumns(0, 1, theFirstSampleInj) 'Merge header 1
        _gridWrapper.SetHeaderTextOfColumn(0, " ")

        For i As Integer = theFirstSampleInj To theTable.Columns.Count - 1
            ' The caption is reset to the keyword part before the unit is appended, so
            ' repeated calls never stack units.
            _keywordTableForm._keywordGrid.Item(1, i + 1).Text = RetrieveKeywordName(theTable.Columns(i).ColumnName)
            If theTable.Columns(i).ColumnName.IndexOf(GENERAL_INJECT) = -1 Or theTable.Columns(i).ColumnName.IndexOf(ENHANCEMENT_INJECT) = -1 _
                Or theTable.Columns(i).ColumnName.IndexOf(CAPTURE_INJECT) = -1 Then
                AddUnitToHeader(_keywordTableForm._keywordGrid, i)
            End If
            theCurrentCellValue = RetrieveInjectionName(theDataSet, tabelName, i) 'Must have DataSet and TableName

            ' Consecutive columns with the same prefix widen the current group.
            If theCurrentCellValue = theLastCellValue Then
                'Next cell
                theMergeStartColumn = System.Math.Min(theMergeStartColumn, i) 'This handles if sample and general are mixed!
                theMergeEndColumn = System.Math.Max(theMergeEndColumn, i)
            Else
                ' A new prefix closes the previous group. Row 0 is merged over it and shows
                ' the command, for example "Sample 1 ".
                If i <> theFirstSampleInj Then 'If 0 general
                    _gridWrapper.MergeColumns(0, theMergeStartColumn + 1, theMergeEndColumn + 1)
                    _gridWrapper.SetHeaderTextOfColumn(theMergeStartColumn, " ")
                    _gridWrapper.SetHeaderTextOfColumn(theMergeStartColumn, RemoveUnderscoreFromInjectionName(theLastCellValue))
                    If i <> theTable.Columns.Count Then
                        theMergeStartColumn = i
                        theMergeEndColumn = i
                    End If
                    ' Reaching a second group means there are at least two injection groups.
                    _fileContainsAtLeastTwoSampleInject = True
                End If
            End If
            ' A blank prefix from RetrieveInjectionName never replaces the last group name.
            If Trim(theCurrentCellValue) <> "" Then theLastCellValue = theCurrentCellValue

        Next
        ' Closes the last group, which the loop never reaches a following prefix for.
        _gridWrapper.MergeColumns(0, theMergeStartColumn + 1, theMergeEndColumn + 1)
        _gridWrapper.SetHeaderTextOfColumn(theMergeStartColumn, " ")
        _gridWrapper.SetHeaderTextOfColumn(theMergeStartColumn, RemoveUnderscoreFromInjectionName(theLastCellValue))

        ' With a single injection group, the group row adds nothing and is hidden.
        If Not _fileContainsAtLeastTwoSampleInject Then
            _gridWrapper.HideRow(0)
        End If
        _gridWrapper.RefreshGrid()
    End Sub

    ''' <summary>
    ''' Add unit to the Header
    ''' </summary>
    ''' <param name="currentGrid">The Current grid</param>
    ''' <param name="currentColumn">The current column</param>
    Private Sub AddUnitToHeader(ByVal currentGrid As GridDataBoundGrid, ByVal currentColumn As Integer)
        Dim theCurrentCellValue As String

        ' The current row-1 caption is compared ignoring case. It must be set before this is
        ' called.
        theCurrentCellValue = currentGrid.Item(1, currentColumn + 1).Text.ToUpper
        If theCurrentCellValue = KEYWORD_CONCENTRATION.ToUpper Or theCurrentCellValue = KEYWORD_CONCB_CALIBRATION.ToUpper _
        Or theCurrentCellValue = KEYWORD_CONC1.ToUpper Or theCurrentCellValue = KEYWORD_CONC2.ToUpper _
        Or theCurrentCellValue = KEYWORD_CONCA_VARIABLE.ToUpper Or theCurrentCellValue = KEYWORD_CONCB_CALIBRATION.ToUpper _
        Or theCurrentCellValue = KEYWORD_CONCB_FIX.ToUpper Then
            ' Example: "Conc [Varies]" when the files' units differ.
            currentGrid.Item(1, currentColumn + 1).Text = currentGrid.Item(1, currentColumn + 1).Text & " " & "[" & _concentrationUnit & "]"

        ElseIf theCurrentCellValue = KEYWORD_MW.ToUpper Or theCurrentCellValue = KEYWORD_MW1.ToUpper _
        Or theCurrentCellValue = KEYWORD_MW2.ToUpper Then
            currentGrid.Item(1, currentColumn + 1).Text = currentGrid.Item(1, currentColumn + 1).Text & " " & "[Da]"

        ElseIf theCurrentCellValue = KEYWORD_D.ToUpper Then
            ' Example: "D(20°C)", with no space, unlike the other units.
            currentGrid.Item(1, currentColumn + 1).Text = currentGrid.Item(1, currentColumn + 1).Text & "(20°C)"
        End If

    End Sub

    ''' <summary>
    ''' Adds the new keyword to the table 
    ''' </summary>
    Private Sub AddNewKeywordToDataSet()
        Try
            Dim theNewDataSet As New DataSet
            theNewDataSet.Tables.Add(KEYWORD_TABLE)
            Dim theNewDataTable As DataTable = theNewDataSet.Tables(KEYWORD_TABLE)
            theNewDataTable.BeginInit()
            Dim theDataTable As DataTable = _theDataSet.Tables(KEYWORD_TABLE)
            Dim theColumnCount As Integer = theDataTable.Columns.Count
            Dim theRowCount As Integer = theDataTable.Rows.Count
            Dim thecurrentInjection As String = ""
            Dim thePreviousInjection As String = ""
            Dim theCurrentType As System.Type
            Dim theColumnsToAdd As Integer
            Dim theNewRow As DataRow
            Dim theRowNo As Integer
            Dim theColumnsAdded As Integer = 0
            Dim theSelectedKeywordType As KeywordType
            Dim theSampleInjectionIsAdded As Boolean = False
            Dim theEntryIsASType As Boolean = False
            Dim theColumnName As String = String.Empty

            'Get Type
            If _editedKeywordIsNumerical Then
                theCurrentType = Type.GetType(SYSTEM_TYPE_DOUBLE)
            Else
                theCurrentType = Type.GetType(SYSTEM_TYPE_STRING)
            End If

            ' To find the position of the new editablCurveItem Keyword to be saved. Iterate the datatable column by colum
            ' If its a new keyword save the it into the its position into the new DataTable (theNewDataSet) started with the editablCurveItem Keyword injection .
            For theColumnsToAdd = 0 To theColumnCount
                If theColumnsToAdd <> theColumnCount Then
                    thecurrentInjection = RetrieveInjectionName(_theDataSet, KEYWORD_TABLE, theColumnsToAdd)
                End If

                ' Insert when the previous column belonged to the edited group and this one
                ' does not, or at the end of the loop. theSampleInjectionIsAdded limits this
                ' to one insert.
                If (thecurrentInjection <> thePreviousInjection Or theColumnsToAdd = theColumnCount) And _
                (thePreviousInjection = _editedKeywordsSampleInjection Or theColumnsToAdd = theColumnCount) And theSampleInjectionIsAdded = False Then

                    _columnNumberOfAddedKeyword = theColumnsToAdd
                    theSelectedKeywordType = RetrieveKeywordType(_editedKeywordName)
                    'The editable keywords KEYWORD_FILE and KEYWORD_CYCLE must be added as a numerical but readonly
                    If _editedKeywordName = KEYWORD_FILE Or _editedKeywordName = KEYWORD_CYCLE Then theEntryIsASType = True
                    ' Columns.Add throws a DuplicateNameException if the name already exists.
                    ' The Catch below then shows the error, and _theDataSet keeps the old
                    ' table.
                    AddColumn(theNewDataTable, _editedKeywordName, theCurrentType, theEntryIsASType, theSelectedKeywordType.ToString)

                    theColumnsAdded = 1
                    theSampleInjectionIsAdded = True
                Else
                    ' theColumnsAdded maps a new index back to the old one. It is 0 before the
                    ' insert point and 1 after it.
                    theColumnName = theDataTable.Columns(theColumnsToAdd - theColumnsAdded).ColumnName
                    If theColumnName = KEYWORD_FILE Or theColumnName = KEYWORD_CYCLE Then theEntryIsASType = True
                    AddColumn(theNewDataTable, theColumnName, theDataTable.Columns(theColumnsToAdd - theColumnsAdded).DataType, theEntryIsASType, KEYWORD_TYPE_UNDEFINED)
                End If
                thePreviousInjection = thecurrentInjection
                theEntryIsASType = False
            Next

            ' Copy the old DataTable to the new created DataTable (theNewDataSet).
            For theRowNo = 0 To theRowCount - 1
                ' File and Cycle are read-only, but values can still be set on a row that has
                ' not yet been added to the table.
                theNewRow = theNewDataTable.NewRow
                theColumnsAdded = 0
                For theColumnsToAdd = 0 To theColumnCount
                    ' In every row, a new numerical column stays DBNull and a new text column
                    ' gets "".
                    If theNewDataTable.Columns(theColumnsToAdd).ColumnName = _editedKeywordName And _editedKeywordIsNumerical Then
                        theColumnsAdded = 1
                    ElseIf theNewDataTable.Columns(theColumnsToAdd).ColumnName = _editedKeywordName And Not _editedKeywordIsNumerical Then
                        'If a command is added make sure the value is an atom
                        theNewRow(theColumnsToAdd) = ""
                        theColumnsAdded = 1
                    Else
                        ' Copy the old valuses
                        theNewRow(theColumnsToAdd) = theDataTable.Rows(theRowNo).Item(theColumnsToAdd - theColumnsAdded)
                    End If
                Next
                'Add the row to the datatable
                theNewDataTable.Rows.Add(theNewRow)
            Next

            ' The new DataSet replaces the old one only after every row has been copied.
            ' Callers must refill the grid from _theDataSet afterwards.
            _theDataSet = theNewDataSet
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_keywordTableForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the keywordtable data set 
    ''' </summary>
    Private Function LoadKeywordTableDataSet() As Boolean

        Dim theTable As DataTable
        _theDataSet = New DataSet

        If _dataReader.NumberOfResultFiles > 1 Then
            _onlyOneFileIsOpened = False
        End If

        theTable = _theDataSet.Tables.Add(KEYWORD_TABLE)
        CreateControlStructure()
        AddColumnsToDataTable(theTable)
        AddRowsToDataTable(theTable)

    End Function

    ''' <summary>
    ''' Loads the datatable which is used for conc-units
    ''' </summary>
    ''' <returns>Returns a datatable containing the file concentrations</returns>
    Private Function LoadConcentrationUnitDataTable() As DataTable
        Dim theDataSet As New DataSet
        Dim theNewRow As DataRow

        _theConcUnitTable = theDataSet.Tables.Add("concUNIT")
        _theConcUnitTable.BeginInit()

        _theConcUnitTable.Columns.Add(CONCUNIT_FILE)
        _theConcUnitTable.Columns(CONCUNIT_FILE).ReadOnly = True
        _theConcUnitTable.Columns(CONCUNIT_FILE).DataType = Type.GetType(SYSTEM_TYPE_DOUBLE)

        _theConcUnitTable.Columns.Add(CONCUNIT_CONCUNIT)
        _theConcUnitTable.Columns(CONCUNIT_CONCUNIT).ReadOnly = False
        _theConcUnitTable.Columns(CONCUNIT_CONCUNIT).DataType = Type.GetType(SYSTEM_TYPE_STRING)

        ' One row per file from 1 to N, so row index = file number - 1. SaveConcentrationUnit
        ' relies on this.
        For fileNumber As Integer = 1 To _dataReader.NumberOfResultFiles
            theNewRow = _theConcUnitTable.NewRow
            theNewRow(CONCUNIT_FILE) = fileNumber

            ' A file without a unit leaves the cell DBNull, which is printed as "N/A".
            If _dataReader.GetConcentrationUnit(fileNumber, Nothing) IsNot Nothing Then
                theNewRow(CONCUNIT_CONCUNIT) = _dataReader.GetConcentrationUnit(fileNumber, Nothing)
            End If

            _theConcUnitTable.Rows.Add(theNewRow)
        Next
        _theConcUnitTable.EndInit()
        Return _theConcUnitTable
    End Function


    ''' <summary>
    ''' Set or hide concentration unit control and size of GrounBox according to which files is opened in EVA
    ''' </summary>
    Private Sub SetStatusAndSizeOfConcentrationUnitControls(ByVal showConcUnitComboBox As Boolean, _
            ByVal showConcUnitGrid As Boolean, ByVal hightOfConcUnitFrame As Integer, ByVal header As String)
        _keywordTableForm._concentrationUnitComboBox.Visible = showConcUnitComboBox
        _keywordTableForm._concentrationUnitGrid.Visible = showConcUnitGrid
        _keywordTableForm._fileConcUnitsGroupBox.Height = hightOfConcUnitFrame
        _keywordTableForm._fileConcUnitsGroupBox.Text = header
    End Sub

    ''' <summary>
    ''' Creates an internal structure for the sample, entrichment and general injections
    ''' </summary>
    Private Sub CreateControlStructure()
        Dim theCurrentCycle As CycleItem
        Dim theCurrentCurve As CurveItem
        Dim theCurrentName As String
        Dim theCurrentRowItem As RowItem
        Dim theCurrentSampleInjection As String = ""
        Dim theInjectionAdded As Boolean

        ' Builds one RowItem per cycle, listing its commands and their keywords.
        ' SetCellEnableState and GetMaxAndMinNumberOfInjections read this list.
        For Each theCurrentCycle In _dataReader.Cycles ' Go through all cycle items
            theInjectionAdded = False
            theCurrentRowItem = New RowItem(theCurrentCycle.CycleNumber, theCurrentCycle.FileNumber, theCurrentCycle.Curves.AnyCurve.ToString)
            ' Keywords are read from one curve per cycle. Every curve of a cycle is written
            ' with the same values on save.
            theCurrentCurve = theCurrentCycle.Curves.AnyCurve

            For Each theCurrentInjectionItem As InjectionItem In theCurrentCycle.Injections ' Go through all injections in curve				
                theCurrentName = theCurrentInjectionItem.Name

                If theCurrentSampleInjection = "" Then theCurrentSampleInjection = theCurrentName

                If InStr(theCurrentName, SAMPLE_INJECT) = 1 Then
                    ' Remove numbers in brackets from injection name
                    If theCurrentName.IndexOf("#"c) > 0 Then theCurrentName = theCurrentName.Substring(0, theCurrentName.IndexOf("#") - 1)
                    ' A new Sample name resets the flag so its keywords are collected.
                    ' Consecutive injections whose names match once the "#" part is cut
                    ' collect keywords only once.
                    If theCurrentName <> theCurrentSampleInjection Then theInjectionAdded = False
                    theCurrentRowItem.AddCommand(theCurrentName)
                    If Not theInjectionAdded Then
                        For Each theKeywordItem As KeywordItem In theCurrentCurve.KeyWords ' Go through all keywords in injection
                            ' Only keys starting with this command's prefix, such as
                            ' "Sample_1_", are stored for it.
                            If InStr(theKeywordItem.Key, AddUnderscoreToInjectionName(theCurrentName)) = 1 Then
                                theCurrentRowItem.Item(theCurrentName).AddKeyword(theKeywordItem.Key, theKeywordItem.Value)
                            End If
                            ' The flag is set as soon as the curve has any keyword, whether it
                            ' matched or not.
                            theInjectionAdded = True
                        Next
                    End If
                ElseIf InStr(theCurrentName, GENERAL_INJECT) = 1 Or InStr(theCurrentName, ENHANCEMENT_INJECT) = 1 _
                Or InStr(theCurrentName, CAPTURE_INJECT) = 1 Then
                    ' Remove numbers in brackets from injection name
                    If theCurrentName.IndexOf("#"c) > 0 Then theCurrentName = theCurrentName.Substring(0, theCurrentName.IndexOf("#") - 1)
                    theCurrentRowItem.AddCommand(theCurrentName)
                    If Not theInjectionAdded Then
                        For Each theKeywordItem As KeywordItem In theCurrentCurve.KeyWords ' Go through all keywords in injection
                            If InStr(theKeywordItem.Key, AddUnderscoreToInjectionName(theCurrentName)) = 1 Then
                                theCurrentRowItem.Item(theCurrentName).AddKeyword(theKeywordItem.Key, theKeywordItem.Value)
                            End If
                            theInjectionAdded = True
                        Next
                    End If
                End If
                theCurrentSampleInjection = theCurrentName
            Next
            _listOfRowItems.Add(theCurrentRowItem)
        Next

    End Sub

    ''' <summary>
    ''' Add all the columns in the DataTable
    ''' </summary>
    ''' <param name="currentDataTable">Used to get the values from the table and add the given columns to the DataTable</param>
    Private Sub AddColumnsToDataTable(ByVal currentDataTable As DataTable)
        Dim theCurrentCycle As CycleItem
        Dim theCurrentCurve As CurveItem
        Dim theCurrentInjectionString As String = ""
        Dim theLastConcUnit As String = "-1"
        Dim theCurrentConcUnit As String = "-1"
        Dim theCurrentInjectionHash As New Hashtable
        Dim theConcUnitList As New ArrayList

        ' These three fixed columns come first, in this order. They appear at grid columns 1
        ' to 3, and the first two of them are frozen.
        AddColumn(currentDataTable, KEYWORD_FILE, Type.GetType(SYSTEM_TYPE_DOUBLE), True)
        AddColumn(currentDataTable, KEYWORD_CYCLE, Type.GetType(SYSTEM_TYPE_DOUBLE), True)
        AddColumn(currentDataTable, KeywordTableConfigSettings.ASPDisplayName, Type.GetType(SYSTEM_TYPE_STRING), False)


        ''''''''''''''''''''''''''''''''' Add the second colums until the .		''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''' the sample injections			 		'''''''''''''''''''''''

        For Each theCurrentCycle In _dataReader.Cycles
            theCurrentInjectionString = ""
            theCurrentCurve = theCurrentCycle.Curves.AnyCurve

            ' A unit is collected for every cycle rather than every file. A file without a
            ' unit adds "".
            If _dataReader.GetConcentrationUnit(theCurrentCycle.FileNumber, Nothing) IsNot Nothing Then
                _concentrationUnit = _dataReader.GetConcentrationUnit(theCurrentCycle.FileNumber, Nothing)
                theConcUnitList.Add(_concentrationUnit)
            Else
                theConcUnitList.Add("")
            End If
            theLastConcUnit = _concentrationUnit
            For Each theCurrentInjectionItem As InjectionItem In theCurrentCycle.Injections
                theCurrentInjectionString = theCurrentInjectionItem.Name
                If InStr(theCurrentInjectionString, SAMPLE_INJECT) = 1 Then
                    ' Remove numbers in brackets from injection name
                    If theCurrentInjectionString.IndexOf("#"c) > 0 Then theCurrentInjectionString = theCurrentInjectionString.Substring(0, theCurrentInjectionString.IndexOf("#") - 1)
                    ' The Sample command's own keyword, for example "Sample_1_Sample".
                    Dim theKeyString As String = AddUnderscoreToInjectionName(theCurrentInjectionString) & KEYWORD_SAMPLE
                    ' Each Sample injection name gets its command column once, even if it
                    ' occurs in several cycles or files.
                    If Not theCurrentInjectionHash.ContainsKey(theCurrentInjectionString) Then
                        theCurrentInjectionHash.Add(theCurrentInjectionString, theCurrentInjectionString)
                        _sampleInjections.Add(theCurrentInjectionString)

                        Try
                            'Add sample command
                            AddColumn(currentDataTable, theCurrentCurve.KeyWords.Item(theKeyString).Key, Type.GetType(SYSTEM_TYPE_STRING), False, theCurrentCurve.KeyWords.Item(theKeyString).Type.ToString)
                        Catch ex As Exception
                            If Not theCurrentCurve.KeyWords.ContainsKey(theKeyString) Then
                                X100.Evaluation.Shared.Util.EvalMessageBox("Keyword '" & theKeyString & "' could not be found in keyword collection" & _
                                    System.Environment.NewLine & "Keyword table could not be completed correctly", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                ' This returns at once, so the General, Capture and
                                ' Enhancement columns and the unit summary below are skipped.
                                ' The table keeps only the columns built so far.
                                Return
                            Else
                                Throw ex
                            End If
                        End Try

                    End If

                    Dim theAvailableKeywords As New List(Of String)
                    For Each theKeywordItem As KeywordItem In theCurrentCurve.KeyWords
                        If Not theAvailableKeywords.Contains(theKeywordItem.Key) Then
                            theAvailableKeywords.Add(theKeywordItem.Key)
                        End If
                    Next
                    ' The keys are sorted so that the columns of each injection appear in key
                    ' order.
                    theAvailableKeywords.Sort()

                    For Each theKeywordString As String In theAvailableKeywords

                        ' Only the part after the second underscore is checked against the
                        ' hidden list, for example "Conc" for "Sample_1_Conc".
                        theKeywordString = RetrieveKeywordName(theKeywordString)

                        If Not KeywordTableConfigSettings.HideKeyword(theKeywordString) Then

                            Dim theKeywordItem As KeywordItem = theCurrentCurve.GetKeyword(theCurrentInjectionString, theKeywordString, 0)

                            If theKeywordItem IsNot Nothing Then
                                ' The key must belong to this injection, must not be the
                                ' Sample command column, and must not already be a column.
                                ' _availableKeywords is filled by AddColumn, so each key gets
                                ' one column however many cycles have it.
                                If InStr(theKeywordItem.Key, AddUnderscoreToInjectionName(theCurrentInjectionString)) = 1 And theKeywordItem.Key <> theKeyString And Not _availableKeywords.Contains(theKeywordItem.Key) Then

                                    ' Get the type of the current value of the keyword
                                    'It it is number then save as type double, else save it as a string
                                    AddColumn(currentDataTable, theKeywordItem.Key, GetKeywordSystemType(theKeywordItem.Key), False, theKeywordItem.Type.ToString)

                                End If
                            End If

                        End If
                    Next

                End If
            Next

        Next

        ''''''''''''''''''''' Add general, capture and enhacement injection keywords '''''''''''''''''''''''
        AddInjectionKeyWords(currentDataTable, GENERAL_INJECT)
        AddInjectionKeyWords(currentDataTable, CAPTURE_INJECT)
        AddInjectionKeyWords(currentDataTable, ENHANCEMENT_INJECT)


        'looks at all the concentration units for the available files and checks them against the previous concentration unit.
        'sets ConcentrationUnit to "Varies" if any of the concentration units are different.
        theLastConcUnit = "-1"
        ' Units that differ only in case or surrounding spaces count as equal, and the last
        ' one seen is kept. Examples: "nM" and "NM" give "NM"; "nM" and "" give "Varies".
        For i As Integer = 0 To theConcUnitList.Count - 1
            theCurrentConcUnit = theConcUnitList.Item(i).ToString
            ' "-1" marks that no previous unit has been seen yet, so the first entry is never
            ' compared.
            If theCurrentConcUnit.Trim.ToUpper <> theLastConcUnit.Trim.ToUpper And theLastConcUnit.Trim() <> "-1" Then
                _concentrationUnit = "Varies"
                Return
            End If
            _concentrationUnit = theConcUnitList.Item(i).ToString
            theLastConcUnit = theCurrentConcUnit
        Next

    End Sub

    ''' <summary>
    ''' Add all the columns of injection keywords in the DataTable
    ''' </summary>
    ''' <param name="currentDataTable">Used to get the values from the table and add the given columns to the DataTable</param>
    ''' <param name="injectionType">Used for general, capture and enhancement injection</param>
    Private Sub AddInjectionKeyWords(ByVal currentDataTable As DataTable, ByVal injectionType As String)
        Dim theCurrentCycle As CycleItem
        Dim theCurrentCurve As CurveItem
        Dim theCurrentInjectionString As String
        Dim theCurrentInjectionHash As New Hashtable
        Dim theAvailableKeywords As New List(Of String)

        For Each theCurrentCycle In _dataReader.Cycles
            theCurrentCurve = theCurrentCycle.Curves.AnyCurve

            For Each theCurrentInjectionItem As InjectionItem In theCurrentCycle.Injections
                theCurrentInjectionString = theCurrentInjectionItem.Name
                If InStr(theCurrentInjectionString, injectionType) = 1 Then

                    ' Remove numbers in brackets from injection name
                    If theCurrentInjectionString.IndexOf("#"c) > 0 Then theCurrentInjectionString = theCurrentInjectionString.Substring(0, theCurrentInjectionString.IndexOf("#") - 1)
                    ' Remove numbers after colon from injection name
                    If theCurrentInjectionString.IndexOf(":"c) > 0 Then theCurrentInjectionString = theCurrentInjectionString.Substring(0, theCurrentInjectionString.IndexOf(":"))

                    ' Names are cut before "#" (the character in front of it is dropped as
                    ' well) and at ":". All injections of one command therefore share one
                    ' entry.
                    If Not theCurrentInjectionHash.ContainsKey(theCurrentInjectionString) Then
                        theCurrentInjectionHash.Add(theCurrentInjectionString, theCurrentInjectionString)
                        _sampleInjections.Add(theCurrentInjectionString)
                    End If

                    theAvailableKeywords = New List(Of String)
                    For Each theKeywordItem As KeywordItem In theCurrentCurve.KeyWords
                        If Not theAvailableKeywords.Contains(theKeywordItem.Key) Then
                            theAvailableKeywords.Add(theKeywordItem.Key)
                        End If
                    Next
                    theAvailableKeywords.Sort()

                    For Each theKeywordString As String In theAvailableKeywords

                        theKeywordString = RetrieveKeywordName(theKeywordString)

                        If Not KeywordTableConfigSettings.HideKeyword(theKeywordString) Then

                            Dim theKeywordItem As KeywordItem = theCurrentCurve.GetKeyword(theCurrentInjectionString, theKeywordString, 0)

                            If theKeywordItem IsNot Nothing Then
                                ' Unlike Sample injections, these have no separate command
                                ' column. Every unhidden key with the injection's prefix
                                ' becomes a column, once.
                                If InStr(theKeywordItem.Key, AddUnderscoreToInjectionName(theCurrentInjectionString)) = 1 And Not _availableKeywords.Contains(theKeywordItem.Key) Then

                                    ' Get the type of the current value of the keyword
                                    'It it is number then save as type double, else save it as a string
                                    AddColumn(currentDataTable, theKeywordItem.Key, GetKeywordSystemType(theKeywordItem.Key), False, theKeywordItem.Type.ToString)
                                End If
                            End If

                        End If
                    Next

                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Add all the rows in the datatable
    ''' </summary>
    ''' <param name="currentDataTable">Used to get the values from the table and add the given rows to the DataTable</param>
    Private Sub AddRowsToDataTable(ByVal currentDataTable As DataTable)
        Dim theCurrentCycle As CycleItem
        Dim theCurrentCurve As CurveItem
        Dim theCurrentRow As DataRow
        Dim theCurrentFileString As Integer

        ' One row per cycle, in Cycles order. SaveKeywordTable relies on this order.
        For Each theCurrentCycle In _dataReader.Cycles
            theCurrentCurve = theCurrentCycle.Curves.AnyCurve
            theCurrentFileString = theCurrentCycle.FileNumber
            ' File and Cycle are read-only, but a row not yet in the table can still be
            ' filled.
            theCurrentRow = currentDataTable.NewRow
            ' The value is stored as text, and the Double column converts it.
            theCurrentRow(KEYWORD_FILE) = CStr(theCurrentFileString)
            theCurrentRow(KEYWORD_CYCLE) = CStr(theCurrentCycle.CycleNumber)

            ' converts the stored (T200) ASP value to T100 ASP value before adding it to the table.
            If theCurrentCycle.CycleASP = CycleASP.X100Specific Then
                ' X100Specific is shown as Mix in the table.
                theCurrentRow(KeywordTableConfigSettings.ASPDisplayName) = T100Mapping.GetASPKeywordValue(CycleASP.Mix)
            Else
                theCurrentRow(KeywordTableConfigSettings.ASPDisplayName) = T100Mapping.GetASPKeywordValue(theCurrentCycle.CycleASP)
            End If

            For Each theKeywordItem As KeywordItem In theCurrentCurve.KeyWords
                ' Keys without a column, for example hidden keywords, are skipped.
                If _availableKeywords.ContainsKey(theKeywordItem.Key) Then
                    ' Val reads the leading number with "." as the decimal separator, whatever
                    ' the culture. Empty or blank values leave the cell DBNull.
                    If currentDataTable.Columns(theKeywordItem.Key).DataType Is Type.GetType(SYSTEM_TYPE_DOUBLE) Then
                        ' A Double column is switched to String when the reader does not list
                        ' the key as numerical and the value is not "Null".
                        If theKeywordItem.Value <> "Null" AndAlso GetKeywordSystemType(theKeywordItem.Key) Is Type.GetType(SYSTEM_TYPE_STRING) Then
                            currentDataTable.Columns(theKeywordItem.Key).DataType = Type.GetType(SYSTEM_TYPE_STRING)
                        End If

                        'Only set value in table if value is not empty string now when we have the possibility to display 
                        'the word "Null" for numerical keywords that have not been assigned a value 
                        If theKeywordItem.Value.Trim <> "" AndAlso theKeywordItem.Value <> "Null" Then theCurrentRow(theKeywordItem.Key) = Val(theKeywordItem.Value)
                    Else
                        theCurrentRow(theKeywordItem.Key) = theKeywordItem.Value
                    End If

                End If
            Next
            currentDataTable.Rows.Add(theCurrentRow)
        Next

    End Sub

    ''' <summary>
    ''' Add the column for the KeyWordTable data set. And insert it to the available keyword HashTable.
    ''' </summary>
    ''' <param name="table">Represents a table of in-memory data.</param>
    ''' <param name="columnName">AddColumn methods of the keywordtable DataTable's columns takes the columname as a paramater </param>
    ''' <param name="FormatType">AddColumn methods of the keywordtable DataTable's columns takes the columnType as a paramater </param>
    Private Sub AddColumn(ByVal table As DataTable, ByVal columnName As String, _
    ByVal FormatType As System.Type, ByVal columnIsReadOnly As Boolean, Optional ByVal keywordTypeName As String = "")

        table.BeginInit()
        ' Columns.Add throws a DuplicateNameException if the table already has a column of
        ' this name.
        table.Columns.Add(columnName)
        table.Columns(columnName).DataType = FormatType
        table.Columns(columnName).ReadOnly = columnIsReadOnly
        table.EndInit()

        ' Each name is registered only once. AddNewKeywordToDataSet adds all existing columns
        ' to a new table again, and those are skipped here, so only the new name gets
        ' registered.
        If Not _availableKeywords.ContainsKey(columnName) Then
            _availableKeywords.Add(columnName, columnName)
            Dim theUnDefinedKeywordType As KeywordType = KeywordType.SampleInjection
            'To be editable 
            If Not (KeywordTableConfigSettings.PredefiendKeywordExist(RetrieveKeywordName(columnName))) Then
                ' A keyword is editable unless the part after the second underscore is a
                ' predefined keyword name.
                _editableKeywords.Add(columnName)
            End If
            'To be removeable from the available keyword hashtable 
            If (keywordTypeName = KEYWORD_TYPE_UNDEFINED Or keywordTypeName <> theUnDefinedKeywordType.ToString) And keywordTypeName <> "" Then
                ' The condition comes down to a non-empty type other than SampleInjection.
                ' File, Cycle and ASP, which are added with no type, and the Sample command
                ' columns are therefore never offered for removal.
                _removableKeywords.Add(columnName)
            End If
            ' Columns of the predefined types are kept in full. Per-injection Conc columns
            ' ("#") are kept under their base name, once.
            If _preDefinedKeywordTypes.Contains(keywordTypeName) Then
                _preDefinedKeywordsWithInjectRef.Add(columnName)
            Else
                If columnName.Contains("#") And columnName.Contains(KEYWORD_CONCENTRATION) Then
                    ' Example: "Sample_1_Conc_#2" gives "Sample_1_Conc". The "_" before "#" is
                    ' dropped as well.
                    Dim theColumnName As String = columnName.Substring(0, (columnName.IndexOf("#") - 1))
                    If Not _preDefinedKeywordsWithInjectRef.Contains(theColumnName) Then
                        _preDefinedKeywordsWithInjectRef.Add(columnName.Substring(0, columnName.IndexOf("#") - 1))
                    End If
                ElseIf keywordTypeName = KEYWORD_TYPE_UNDEFINED And KeywordTableConfigSettings.PredefiendKeywordExist(RetrieveKeywordName(columnName)) Then
                    _preDefinedKeywordsWithInjectRef.Add(columnName)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the report with correct values
    ''' </summary>
    ''' <param name="e">The arguments containing report event metadata.</param>
    Public Sub Print(ByVal e As Windows.Forms.ReportControl.PrepareReportSectionEventArgs)

        Dim theConcentrationUnitList As String = ""
        Dim theConcentrationUnit As String = ""

        ' With several files, one line per file such as "File1: nM", separated by LF. A file
        ' with no unit shows "N/A".
        If _dataReader.NumberOfResultFiles > 1 Then
            For Each row As DataRow In _theConcUnitTable.Rows
                If row(CONCUNIT_CONCUNIT).ToString.Trim.Length > 0 Then
                    theConcentrationUnit = row(CONCUNIT_CONCUNIT).ToString
                Else
                    theConcentrationUnit = "N/A"
                End If

                If theConcentrationUnitList.Length = 0 Then
                    theConcentrationUnitList = "File" & row("File").ToString & ": " & theConcentrationUnit
                Else
                    theConcentrationUnitList = theConcentrationUnitList & Chr(10) & "File" & row("File").ToString & ": " & theConcentrationUnit
                End If
            Next
        ElseIf _dataReader.GetConcentrationUnit(1, Nothing) IsNot Nothing Then
            theConcentrationUnitList = _dataReader.GetConcentrationUnit(1, Nothing)
        End If

        If theConcentrationUnitList.Trim.Length = 0 Then
            theConcentrationUnitList = "N/A"
        End If

        e.Variables.SetVariable("ConcentrationUnit", theConcentrationUnitList)
        FillReportWithGrid("Table", _gridWrapper.Grid, e)
    End Sub

    ''' <summary>
    ''' Description: Get every row that will be visible in EVAs Keyword-table report and formats it as a metafile which is added to the report.
    ''' </summary>
    ''' <param name="variableName">reportVariable containing the grid-definition.</param>
    ''' <param name="grid">The grid to get values from.</param>
    ''' <param name="e">The arguments containing report event metadata.</param>
    ''' <remarks>This implementation differ from the one in FilterAndSort, this one don't include the width formating</remarks>
    Private Sub FillReportWithGrid(ByVal variableName As String, ByRef grid As GridDataBoundGrid, ByRef e As Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        'Wrapper for grid
        Dim wrapper As New GridDataBoundWrapper(grid)
        Dim columnWidth As Integer
        Dim storeFirstFrozenCol As Integer
        Dim storeFirstFrozenRow As Integer

        ' Frozen columns are cleared and frozen rows cut to one only while the metafiles are
        ' made. Each value is stored only when changed, so it is restored only then.
        If grid.Model.Cols.FrozenCount > 0 Then
            storeFirstFrozenCol = grid.Model.Cols.FrozenCount
            grid.Model.Cols.FrozenCount = 0
        End If

        If grid.Model.Rows.FrozenCount > 1 Then
            storeFirstFrozenRow = grid.Model.Rows.FrozenCount
            grid.Model.Rows.FrozenCount = 1
        End If

        'Retrieve columnWidth.
        columnWidth = e.GetColumnVariableProperty(variableName, Windows.Forms.ReportControl.VariableProperties.Width)

        'Retrieve maxWidth
        Dim maxWidth As Integer = e.GetColumnVariableProperty(variableName, Windows.Forms.ReportControl.VariableProperties.MaxWidth)

        Dim arrayOfMetaFiles As ArrayList

        'Retrieve metafile depending on the reportwidth and columnwidth.
        arrayOfMetaFiles = wrapper.CreateMetafiles(columnWidth, maxWidth)

        'For every row, get its metafile and add it.
        For Each meta As System.Drawing.Imaging.Metafile In arrayOfMetaFiles
            'Add row and fill its reportVariable.
            e.TableRows.AddTableRow.SetColumnVariable(variableName, meta)
        Next

        If storeFirstFrozenCol > 0 Then grid.Model.Cols.FrozenCount = storeFirstFrozenCol
        If storeFirstFrozenRow > 1 Then grid.Model.Rows.FrozenCount = storeFirstFrozenRow
    End Sub

    ''' <summary>
    ''' Get the values of the editable keywords based on their status
    ''' </summary>
    ''' <param name="currentChangingStatus"> The keyword status</param>
    ''' <returns>Returns an arraylist containing all the editable keywords </returns>
    Friend Function GetEditableKeywords(ByVal currentChangingStatus As ChangingStatus) As ArrayList
        Dim theEditableKeywords As ArrayList = Nothing

        Select Case currentChangingStatus

            Case ChangingStatus.Edit
                theEditableKeywords = New ArrayList
                For Each keyword As String In _editableKeywords
                    ' Per-injection columns (names with "#") cannot be renamed on their own
                    ' and are left out.
                    If keyword.IndexOf("#"c) <= 0 Then
                        theEditableKeywords.Add(keyword)
                    End If
                Next

            Case ChangingStatus.Remove
                theEditableKeywords = New ArrayList
                For Each keyword As String In _removableKeywords
                    If keyword.IndexOf("#"c) > 0 Then
                        ' Example: "Sample_1_Conc_#2" becomes "Sample_1_Conc". The list then
                        ' holds each group once, and RemoveKeyword expands it to all its
                        ' columns.
                        keyword = keyword.Substring(0, keyword.IndexOf("#") - 1)
                    End If
                    If Not theEditableKeywords.Contains(keyword) Then
                        theEditableKeywords.Add(keyword)
                    End If
                Next

        End Select

        ' Nothing is returned for any status other than Edit and Remove.
        Return theEditableKeywords
    End Function

    ''' <summary>
    ''' Displays the Keyword table help documentation
    ''' </summary>
    ''' <param name="owner">The parent window</param>
    ''' <param name="helpTopic">Specifies a specific part of the help documentation</param>
    ''' <param name="fromButton">Tells if the help user selects the help button</param>
    Friend Sub ShowHelpTopic(ByVal owner As Form, ByVal helpTopic As KeywordTableHelpTopic, ByVal fromButton As Boolean)

        RaiseEvent ShowKeywordTableHelpTopic(owner, helpTopic, fromButton)

    End Sub

    ''' <summary>
    ''' Keeps track of current keyword properties while user types in them
    ''' </summary>
    Private Sub NewKeywordData(ByVal selectedSampleInjection As String, ByVal keywordName As String, ByVal keywordIsNumerical As Boolean, ByVal selectedKeyword As String) Handles _keywordTableForm.NewKeywordData

        Try
            ' Example: "Sample 1" becomes "Sample_1_".
            _editedKeywordsSampleInjection = AddUnderscoreToInjectionName(selectedSampleInjection)
            ' Example: "Sample_1_" with "Conc" gives "Sample_1_Conc", the column name used by
            ' AddNewKeyword and EditKeyword.
            _editedKeywordName = AddInjectionNameToKeywordName(_editedKeywordsSampleInjection, keywordName)
            _editedKeywordIsNumerical = keywordIsNumerical
            _selectedKeyword = selectedKeyword
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(_keywordTableForm, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a new keyword to the datatable and grid.
    ''' </summary>
    Private Sub AddNewKeyword() Handles _keywordTableForm.AddNewKeyword
        Dim counter As Integer
        Dim theNoOfColumns As Integer = 0
        Dim theRow As Integer                   'Save CurrentRow for beginUpdate and EndUpdate
        Dim theColumn As Integer              'Save CurrentCol for beginUpdate and EndUpdate
        Dim theSortState As String              'Save sortstate
        Dim theKeywordsToAdd As New ArrayList   ' Keyword(s) to be added into the keyword table
        Dim theCurrentKeyword As String
        Dim returnMinValue As Integer
        Dim returnMaxValue As Integer
        Dim theNoOfInjectionsToAdd As Integer
        Dim theMinNumberOfInjections As Integer = 0
        Dim theMaxNumberOfInjections As Integer = 0

        Try
            'Get max and min no of inject
            GetMaxAndMinNumberOfInjections(returnMinValue, returnMaxValue)
            theMinNumberOfInjections = returnMinValue
            theMaxNumberOfInjections = returnMaxValue

            ' Contains matches any name holding "Conc", such as Conc1 or ConcB-fix. Such
            ' keywords get one column per injection. The plain name is added only if some
            ' cycle has exactly one injection of the command. Then "_#1" up to "_#n" are
            ' added, where n is the largest count above one. Example: counts 1, 3 and 2 give
            ' Conc, Conc_#1, Conc_#2 and Conc_#3. If no cycle has the command, nothing is
            ' added.
            If _editedKeywordName.Contains(KEYWORD_CONCENTRATION) Then
                If theMinNumberOfInjections = 1 Then
                    theKeywordsToAdd.Add(_editedKeywordName)
                End If
            Else
                theKeywordsToAdd.Add(_editedKeywordName)
            End If

            'Add concentration keywords
            If _editedKeywordName.Contains(KEYWORD_CONCENTRATION) And theMaxNumberOfInjections > 0 Then
                For theNoOfInjectionsToAdd = 1 To theMaxNumberOfInjections
                    theKeywordsToAdd.Add(_editedKeywordName & "_#" & theNoOfInjectionsToAdd)
                Next
            End If

            ' Get current keyword's name
            theCurrentKeyword = _editedKeywordName

            With _gridWrapper

                .BeginUpdate()

                ' Add keyword or keywords
                For Each strKeyword As String In theKeywordsToAdd
                    ' AddNewKeywordToDataSet takes the column name from _editedKeywordName, so
                    ' it is set per column here and restored after the loop.
                    _editedKeywordName = strKeyword

                    theRow = _gridWrapper.GetCurrentRow
                    theColumn = _gridWrapper.GetCurrentColumn

                    'Get original sorting
                    theSortState = _theDataSet.Tables(KEYWORD_TABLE).DefaultView.Sort

                    'Add the keyword
                    .SaveCurrentRowFilter(GridDataBoundWrapper.ColumnCorretions.addColumn, "", "", "")
                    ' The current filter is saved just above, before the table is rebuilt, so
                    ' the refill below can restore it.
                    AddNewKeywordToDataSet()

                    .FillGridAndWireFilterBar(_theDataSet.Tables(KEYWORD_TABLE), ROW_FILTER)

                    ' Restore Sorting 
                    _theDataSet.Tables(KEYWORD_TABLE).DefaultView.Sort = theSortState

                    'Set correct headers on the grid
                    FormatHeaders(_theDataSet, KEYWORD_TABLE)

                    'Set combobox for the middle column (Cycle Assay Purpose)
                    .SetComboBoxOfColumn(KeywordTableConfigSettings.ASPDisplayName, KeywordTableConfigSettings.AvailableASP)
                    'Update Keyword collections
                    UpdateKeywordCollections(ChangingStatus.Add, theCurrentKeyword)

                    'Activate added cell
                    .SetCurrentCell(theRow, theColumn)
                    ' This scrolls the added column into view two columns from the left edge.
                    ' _columnNumberOfAddedKeyword is the table index set in
                    ' AddNewKeywordToDataSet.
                    .SetLeftColumnIndex(_columnNumberOfAddedKeyword - COL_CYCLE) 'Scroll back one column. 

                    .ResizeColumnsToFitContents(1, 1, _gridWrapper.Grid.Model.RowCount, _gridWrapper.Grid.Model.ColCount, True, True)
                Next
                ' Inserting a column shifts every later column, so the disabled-cell keys are
                ' recomputed after all columns are added.
                SetCellEnableState()
                RemoveHandler _keywordTableForm._keywordGrid.Model.QueryCellInfo, AddressOf gridModel_QueryCellInfo
                AddHandler _keywordTableForm._keywordGrid.Model.QueryCellInfo, AddressOf gridModel_QueryCellInfo
                .EndUpdate()
                .RefreshGrid()
            End With

            _editedKeywordName = theCurrentKeyword
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(_keywordTableForm, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles the edited keyword name and remap it into the keyword table
    ''' </summary>
    Private Sub EditKeyword() Handles _keywordTableForm.EditKeyword
        Dim theTable As DataTable = _theDataSet.Tables(KEYWORD_TABLE)
        Dim theEditedKeywordName As String
        Dim theCurrentKeyword As String = _editedKeywordsSampleInjection & _selectedKeyword
        Try
            With _gridWrapper

                .BeginUpdate()

                ' Columns(name) returns Nothing if no such column exists. Reading ColumnName
                ' then throws, and the Catch below reports it.
                theEditedKeywordName = theTable.Columns(theCurrentKeyword).ColumnName
                Dim theSort As String = theTable.DefaultView.Sort
                ' The view's sort names the old column, so it is cleared before renaming and
                ' rebuilt with the new name below.
                theTable.DefaultView.Sort = ""

                .PrepareGridForChanges()
                ' Renaming the DataColumn in place keeps its data, type and position.
                theTable.Columns(theCurrentKeyword).ColumnName = _editedKeywordName
                .UnwireGrid()

                .FillGridAndWireFilterBar(theTable, ROW_FILTER)

                'Set correct headers on the grid
                FormatHeaders(_theDataSet, KEYWORD_TABLE)

                'Set combobox for the middle column (Cycle Assay Purpose)
                .SetComboBoxOfColumn(KeywordTableConfigSettings.ASPDisplayName, KeywordTableConfigSettings.AvailableASP)

                'Available keyword update
                UpdateKeywordCollections(ChangingStatus.Edit, _editedKeywordName, theEditedKeywordName)

                .RenameColumnsForSorting(theEditedKeywordName, _editedKeywordName)

                .UnPrepareGridForChanges()

                ' theCurrentKeyword is the old name. RenameColumnInSortingString puts
                ' _editedKeywordName in its place.
                theTable.DefaultView.Sort = RenameColumnInSortingString(theSort, theCurrentKeyword)
                .ResizeColumnsToFitContents(1, 1, _gridWrapper.Grid.Model.RowCount, _gridWrapper.Grid.Model.ColCount, True, True)
                .EndUpdate()

                .RefreshGrid()

            End With
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(_keywordTableForm, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles the state of the removed keyword or keywords
    ''' </summary>
    Private Sub RemoveKeyword() Handles _keywordTableForm.RemoveKeyword
        Dim theDataTable As DataTable = _theDataSet.Tables(KEYWORD_TABLE)
        Dim theColumns As New ArrayList
        Dim theColumnNameOfRemovedColumn As String
        Dim theColumnNo As Integer
        Dim theSelectedColumn As Integer
        Dim theSelectedRow As Integer 'Save current row 
        Dim theSortState As String
        Dim returnMinValue As Integer
        Dim theMaxNumberOfInjections As Integer
        Dim theMinNumberOfInjections As Integer = 0
        Dim theNoOfInjectionsToAdd As Integer

        Dim theCurrentKeyword As String = _editedKeywordsSampleInjection & _selectedKeyword

        GetMaxAndMinNumberOfInjections(returnMinValue, theMaxNumberOfInjections)
        theMinNumberOfInjections = returnMinValue

        ' This builds the same column list that AddNewKeyword would add for this keyword, so a
        ' concentration keyword is removed together with all its "_#n" columns.
        If theCurrentKeyword.Contains(KEYWORD_CONCENTRATION) Then
            If theMinNumberOfInjections = 1 Then
                theColumns.Add(theCurrentKeyword)
            End If
        Else
            theColumns.Add(theCurrentKeyword)
        End If


        If theCurrentKeyword.Contains(KEYWORD_CONCENTRATION) And theMaxNumberOfInjections > 0 Then
            For theNoOfInjectionsToAdd = 1 To theMaxNumberOfInjections
                theColumns.Add(theCurrentKeyword & "_#" & theNoOfInjectionsToAdd)
            Next
        End If

        Try

            With _gridWrapper

                'Save current column no where keyword is removed
                theSelectedColumn = .GetLeftColumnIndex

                .PrepareGridForChanges()

                .BeginUpdate()

                'Sorting off
                theSortState = theDataTable.DefaultView.Sort
                theDataTable.DefaultView.Sort = ""

                For Each theColumnToRemove As String In theColumns
                    .SaveCurrentRowFilter(GridDataBoundWrapper.ColumnCorretions.removeColumn, "", theColumnToRemove, "")

                    ' A column in the list may not exist, for example a plain Conc column when
                    ' no cycle has a single injection. It is then skipped.
                    If theDataTable.Columns(theColumnToRemove) IsNot Nothing Then

                        theColumnNameOfRemovedColumn = theDataTable.Columns(theColumnToRemove).ColumnName
                        'Get column no from before removing column
                        theColumnNo = _gridWrapper.GetColumnNoOfColumnName(theColumnNameOfRemovedColumn, theDataTable)

                        '1.6.9 To avoid error message if the user removes the sort column and after adds a new 
                        'column without sorting it, and then tries to sort it. (KeywordTable)
                        .UpdateTagSortingHashtable(theColumnNo, True, System.ComponentModel.ListSortDirection.Ascending)

                        .UnwireGrid()

                        ' The view's sort was cleared above. It is applied again only after
                        ' this column has been stripped from the sort string, because a
                        ' DataView sort cannot name a column the table no longer has.
                        theDataTable.Columns.Remove(theColumnToRemove)

                        .FillGridAndWireFilterBar(theDataTable, ROW_FILTER)

                        'Set combobox for the middle column (Cycle Assay Purpose)
                        .SetComboBoxOfColumn(KeywordTableConfigSettings.ASPDisplayName, KeywordTableConfigSettings.AvailableASP)

                        'Available keyword update
                        UpdateKeywordCollections(ChangingStatus.Remove, _editedKeywordName, theColumnNameOfRemovedColumn, True)

                        .UnPrepareGridForChanges()

                        'Remove the column from the sorting string
                        theSortState = RemoveColumnFromSortingString(theSortState, theColumnToRemove)

                        'Temporarily set sorting to the datatable
                        theDataTable.DefaultView.Sort = theSortState

                        'Reset current column to be the first scrollable column
                        .SetLeftColumnIndex(theSelectedColumn)
                        theSelectedRow = 2
                        .SetCurrentCell(theSelectedRow, theSelectedColumn)

                        'Set correct headers on the grid
                        FormatHeaders(_theDataSet, KEYWORD_TABLE)

                        .RemoveColumnFromSortingArrayList(theColumnNameOfRemovedColumn)

                        .ResizeColumnsToFitContents(1, 1, _gridWrapper.Grid.Model.RowCount, _gridWrapper.Grid.Model.ColCount, True, True)

                    End If
                Next
                ' The disabled-cell keys hold column positions, and these shift when columns
                ' are removed. The list is therefore rebuilt after the last removal.
                SetCellEnableState()
                RemoveHandler _keywordTableForm._keywordGrid.Model.QueryCellInfo, AddressOf gridModel_QueryCellInfo
                AddHandler _keywordTableForm._keywordGrid.Model.QueryCellInfo, AddressOf gridModel_QueryCellInfo
                .EndUpdate()

                .RefreshGrid()

            End With
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(_keywordTableForm, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Removes a column from the sorting string
    ''' </summary>
    ''' <param name="sortingString">The sorting string where the column should be removed</param>
    ''' <param name="nameOfRemovedColumn">The column that should be removed</param>
    ''' <returns>The sorting string where the column is removed</returns>
    Private Function RemoveColumnFromSortingString(ByVal sortingString As String, ByVal nameOfRemovedColumn As String) As String
        Dim theCommaSeperator() As Char = (",").ToCharArray
        Dim theStringArray() As String = Nothing
        Dim theNewSortString As String = Nothing
        Dim theCommaCount As Integer

        ' InStr is a case-sensitive substring test. If the name does not occur, the sort
        ' string is returned unchanged.
        If InStr(sortingString, nameOfRemovedColumn) <> 0 Then
            For i As Integer = 0 To sortingString.Length - 1
                If sortingString.Substring(i, 1) = "," Then
                    theCommaCount = theCommaCount + 1
                End If
            Next

            For j As Integer = 1 To theCommaCount + 2
                theStringArray = sortingString.Split(theCommaSeperator, j)
            Next

            For i As Integer = 0 To theStringArray.Length - 1
                ' An entry is dropped only if, trimmed and ignoring case, it is exactly "name
                ' asc" or "name desc". Example: "Cycle ASC, Sample_1_Conc DESC" without
                ' Sample_1_Conc gives "Cycle ASC". An entry with no direction is kept.
                If theStringArray(i).ToLower.Trim <> (nameOfRemovedColumn.ToLower & " asc").Trim And _
                theStringArray(i).ToLower.Trim <> (nameOfRemovedColumn.ToLower & " desc").Trim Then
                    If i = 0 Or theNewSortString Is Nothing Then
                        theNewSortString = theStringArray(i).ToString
                    ElseIf i > 0 Then
                        theNewSortString = theNewSortString & ", " & theStringArray(i).ToString
                    End If
                End If
            Next
            ' If every entry was dropped, the result is an empty sort string.
            If theNewSortString Is Nothing Then
                theNewSortString = ""
            End If
            Return theNewSortString.Trim

        Else
            Return sortingString
        End If

    End Function
    ''' <summary>
    ''' Renames the given column in the sorting string
    ''' </summary>
    ''' <param name="sortingString">The sorting string where the column should be renamed</param>
    ''' <param name="nameOfEditedColumn">The columnName that should be renamed in the sorting string</param>
    ''' <returns>the sorting string where the column is renamed.</returns>
    Private Function RenameColumnInSortingString(ByVal sortingString As String, ByVal nameOfEditedColumn As String) As String
        ' The string is split on both space and comma, so each column name must be free of
        ' spaces and followed by its direction. Example: "Sample_1_Conc ASC, Cycle DESC" with
        ' Sample_1_Conc renamed to X gives "X ASC, Cycle DESC".
        Dim theConcatenateChar() As Char = (" ,").ToCharArray
        Dim theStringArray() As String = Nothing
        Dim theNewSortString As String = Nothing
        Dim theConcatenateCharCount As Integer

        If InStr(sortingString, nameOfEditedColumn) <> 0 Then
            For i As Integer = 0 To sortingString.Length - 1
                If sortingString.Substring(i, 1) = "," Or sortingString.Substring(i, 1) = " " Then
                    theConcatenateCharCount = theConcatenateCharCount + 1
                End If
            Next

            ' Only the last split is kept. Its limit of separator count + 2 splits the string
            ' at every separator.
            For j As Integer = 1 To theConcatenateCharCount + 2
                theStringArray = sortingString.Split(theConcatenateChar, j)
            Next

            For i As Integer = 0 To theStringArray.Length - 1
                ' Empty tokens (from ", ") and the direction tokens themselves are skipped
                ' here. A direction is read as token i + 1 of its column name.
                If theStringArray(i).ToLower.Trim <> "" And theStringArray(i).ToLower.Trim <> "asc" And theStringArray(i).ToLower.Trim <> "desc" Then
                    If theStringArray(i).ToLower.Trim <> nameOfEditedColumn.ToLower.Trim Then
                        If i = 0 Or theNewSortString Is Nothing Then
                            theNewSortString = theStringArray(i).ToString & " " & theStringArray(i + 1).ToString.Trim
                        ElseIf i > 0 Then
                            theNewSortString = theNewSortString & ", " & theStringArray(i).ToString & " " & theStringArray(i + 1).ToString.Trim
                        End If
                    Else
                        If i = 0 Or theNewSortString Is Nothing Then
                            theNewSortString = _editedKeywordName & " " & theStringArray(i + 1).ToString.Trim
                        ElseIf i > 0 Then
                            theNewSortString = theNewSortString & ", " & _editedKeywordName & " " & theStringArray(i + 1).ToString.Trim
                        End If
                    End If
                End If
            Next
            Return theNewSortString.Trim

        End If

        Return sortingString
    End Function

    ''' <summary>
    ''' Keeps track of filtering selection completed
    ''' </summary>
    ''' <param name="resetFilterBar">The given option </param>
    Private Sub SetFilteringSelection(ByVal resetFilterBar As Boolean) Handles _keywordTableForm.SetFilteringSelection
        Try
            _gridWrapper.SetFilteringSelection(resetFilterBar)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(_keywordTableForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Retrieves the current datatable through an event handler
    ''' </summary>
    ''' <param name="currentDataTable"> Represents a table of in-memory data.</param>
    ''' <param name="gridName">Contains a reference to the current data table.</param>
    Private Sub GetDataTable(ByRef currentDataTable As DataTable, ByVal gridName As String) Handles _gridWrapper.GetDataTable, _concUnitGridWrapper.GetDataTable
        ' This must match the name of the concentration unit grid control on the form.
        If gridName = "_concentrationUnitGrid" Then
            currentDataTable = _theConcUnitTable
        Else
            currentDataTable = _theDataSet.Tables(KEYWORD_TABLE)
        End If
    End Sub

    ''' <summary>
    ''' Saves the new changes that have take place in the keyword table DataTable
    ''' </summary>
    Private Sub SaveKeywordTable() Handles _keywordTableForm.SaveKeywordTable
        Dim theCurrentCycle As CycleItem
        Dim currentTable As DataTable = _theDataSet.Tables(KEYWORD_TABLE)
        Dim theNumericalKeywordNames As List(Of String)

        Try
            SaveConcentrationUnit()

            ' Every injection and ASP keyword is removed here and then written back from the
            ' table. A column removed in the grid therefore disappears from the file, and a
            ' renamed one is stored under its new name only. Keywords hidden by the settings
            ' are neither removed nor shown as columns, so they come through the save
            ' unchanged.
            RemoveAllSampleAndGeneralInjectionKeywords()
            RemoveAllAssayStepPurposeKeywords()

            ' The row index is also the index into _dataReader.Cycles. This holds because rows
            ' are added in Cycles order and are copied in the same order when a keyword is
            ' added. Sorting only changes DefaultView, never the Rows collection.
            For currentCycleNo As Integer = 0 To currentTable.Rows.Count - 1

                theCurrentCycle = _dataReader.Cycles(currentCycleNo)

                SaveCycleASP(theCurrentCycle, currentCycleNo, currentTable)

                For Each curve As CurveItem In theCurrentCycle.Curves
                    SaveEachSampleInjectionKeyword(currentTable, curve, currentCycleNo)
                    SaveAssayStepPurposeKeyword(currentTable, curve, currentCycleNo)
                Next
            Next
            If _immobilizedLigands IsNot Nothing Then ImmobilizedLigandsHandler.UpdateSampleLigandKeyWord(_dataReader, _dataModifier, _immobilizedLigands)

            'Collect the numerical injection keywords
            theNumericalKeywordNames = New List(Of String)
            ' Recomputed from the column types after the save, so a column switched to String
            ' at load is not listed as numerical.
            For Each theColumn As DataColumn In currentTable.Columns
                If (InStr(theColumn.ColumnName, SAMPLE_INJECT & "_") <> 0 Or InStr(theColumn.ColumnName, GENERAL_INJECT & "_") <> 0 _
                Or InStr(theColumn.ColumnName, ENHANCEMENT_INJECT & "_") <> 0 Or InStr(theColumn.ColumnName, CAPTURE_INJECT & "_") <> 0) _
                AndAlso theColumn.DataType Is Type.GetType(SYSTEM_TYPE_DOUBLE) Then
                    theNumericalKeywordNames.Add(theColumn.ColumnName)
                End If
            Next
            _dataModifier.SetNumericalKeywordNames(theNumericalKeywordNames)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(_keywordTableForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the concentration unit of the available result files
    ''' </summary>
    ''' <param name="concentrationUnit">The given concentration Unit from the keyword table form through evnet handling</param>
    Private Sub SetConcentrationUnitOfHeader(ByVal concentrationUnit As String) Handles _keywordTableForm.SetConcentrationUnitOfHeader
        Dim currentTable As DataTable = _theDataSet.Tables(KEYWORD_TABLE)

        Try
            _concentrationUnit = concentrationUnit
            ' Update the gridwrapper
            With _gridWrapper
                .BeginUpdate()
                ' FormatHeaders rebuilds the captions with the new unit. Nothing is stored
                ' until SaveKeywordTable.
                FormatHeaders(_theDataSet, KEYWORD_TABLE)
                .EndUpdate()
                .RefreshGrid()
            End With
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(_keywordTableForm, ex)
        End Try
    End Sub

End Class
