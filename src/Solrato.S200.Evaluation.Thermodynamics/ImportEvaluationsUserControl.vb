Imports System.Windows.Forms
Imports Solrato.ExceptionManagement
Imports Solrato.S200.SharedModules.Grid
Imports Syncfusion.Windows.Forms.Grid

Partial Friend Class ImportEvaluationsUserControl
    Inherits System.Windows.Forms.UserControl
    Private _gridWrapper As GridDataBoundWrapper
    Private _resultMode As Integer
    Private _importColumn As Integer
    Private _modelNoColumn As Integer
    Private _evaluationItemNoColumn As Integer
    Private Const COL_FIRST As Integer = 0
    Private Const HEIGHT_FIRST_HEADER As Integer = 27
    Private Const DEFAULT_COLUMN_WIDTH As Integer = 80
    Private Const IMPORT_COLUMN_IMPORT As String = "Import"
    Private Const COLUMN_IMPORT_INDEX As Integer = 1
    Private Const MODEL_ALL As String = "All"

    Friend Event UpdateImportTable() ' This event is raised when the values of some combo box have changed which effects the import table
    Friend Event UpdateAnalysisName() ' This event is raised when the values of some combo box have changed which effects the analysis name
    Friend Event UpdateModelField() ' This event is raised when the values of some combo box have changed which effects the model field
    Friend Event UpdateSampleField() ' This event is raised when the values of some combo box have changed which effects the sample field
    Friend Event SetIncludeStatusOfAllEvalItems(ByVal includeAllItems As Boolean) ' This event sets the include status of all evaluation items as checked (true) or not checked (false)
    Friend Event SetStatusOfNextButton() ' This event is raised when the values of a combo box has changed, so that the enabled status of the Next button can be set.

#Region " Properties "

    Friend Property SelectedLigand() As String
        Get
            ' Needs a selected item; with none, .Text is read from Nothing.
            Return CType(_ligandComboBox.SelectedItem, DisplayEmptyStringAsNA).Text
        End Get
        Set(ByVal value As String)
            ' Matches the raw text, not the "N/A" display, so an empty name selects the unnamed
            ' ligand. The first match wins on duplicates.
            For Each textInCombobox As DisplayEmptyStringAsNA In _ligandComboBox.Items
                If textInCombobox.Text = value Then
                    _ligandComboBox.SelectedItem = textInCombobox
                    ' The label shows ToString, so in Manual mode an empty name appears as "N/A".
                    _ligandFieldResultMode.Text = textInCombobox.ToString
                    Exit Property
                End If
            Next
            ' Reached only when no item has this text.
            Throw New ArgumentException
        End Set
    End Property

    Friend Property SampleComboBox() As System.Windows.Forms.ComboBox
        Get
            Return _sampleComboBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            _sampleComboBox = Value
        End Set
    End Property

    Friend Property ModelComboBox() As System.Windows.Forms.ComboBox
        Get
            Return _modelComboBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            _modelComboBox = Value
        End Set
    End Property

    Friend Property ImportGrid() As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
        Get
            Return _importGrid
        End Get
        Set(ByVal Value As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid)
            _importGrid = Value
        End Set
    End Property

    Friend Property SampleFieldResultModeLabel() As System.Windows.Forms.Label
        Get
            Return _sampleFieldResultMode
        End Get
        Set(ByVal Value As System.Windows.Forms.Label)
            _sampleFieldResultMode = Value
        End Set
    End Property

    Friend Property ModelFieldResultModeLabel() As System.Windows.Forms.Label
        Get
            Return _modelFieldResultMode
        End Get
        Set(ByVal Value As System.Windows.Forms.Label)
            _modelFieldResultMode = Value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        'Standard method for Windows Forms
        InitializeComponent()
    End Sub

#End Region

#Region " Initialization "

    Friend Sub Init(ByVal gridWrapper As GridDataBoundWrapper, ByVal evalMode As Integer, Optional ByVal importColumn As Integer = -1, Optional ByVal modelNumber As Integer = -1, Optional ByVal evaluationItemNoColumn As Integer = -1)
        _gridWrapper = gridWrapper
        _resultMode = evalMode
        ' Grid indices are one higher than the caller's; e.g. importColumn 2 becomes grid column
        ' 3. The default of -1 turns into 0, the already hidden COL_FIRST.
        _importColumn = importColumn + 1 ' column indicies in grid starts at 0, but not in database
        _modelNoColumn = modelNumber + 1 ' the caller of this method do not know that a number of primary key columns are added to the beginning of the table.
        _evaluationItemNoColumn = evaluationItemNoColumn + 1

        ' FormatGrid reads _resultMode and the column fields, so they must be set before it runs.
        FormatGrid()
        FormatSelectionFields(_resultMode)
        FormatCheckButtonsPanel(_resultMode)
    End Sub

#End Region

#Region " Private methods "

    Private Sub FormatGrid()
        Dim disabledColumns As New Hashtable
        With _gridWrapper
            .RemoveYellowishColorToneInHeaders()
            .EnableAddNewRow(False)
            .SetBorderStyle(BorderStyle.FixedSingle)
            .SetBackgroundColour(Color.White)
            .DisableDragAndDrop()
            .SetFrozenColumns(1)
            .HideColumn(COL_FIRST)
            .SetLeftButtonForSelection()
            .AllowResizeToFit(True)
            ' Row 0 holds the header and gets height 27.
            .SetRowHeight(HEIGHT_FIRST_HEADER, COL_FIRST)
            .SetDefaultColumnWidth(DEFAULT_COLUMN_WIDTH)
            .SetSortBehavior(GridSortBehavior.SingleClick)
            ' Column 1 is both key and value; SetGridDisabled gets it through this table.
            disabledColumns.Add(COLUMN_IMPORT_INDEX, COLUMN_IMPORT_INDEX)

            .SetGridDisabled(disabledColumns)
            .SetToCopyRowsAndHeaders()
            .EventShowContextMenu()

            ' In Manual mode the results are fixed, so the Import column is hidden and the check
            ' buttons are hidden as well.
            If _resultMode = GlobalConstants.ResultMode.Manual Then
                .HideColumn(_importColumn)
            Else
                ' The column is found by the mapping name "Import", the same name checked in
                ' CurrentCellChanged.
                .SetCheckBoxInColumn(IMPORT_COLUMN_IMPORT)
            End If
            .HideColumn(_modelNoColumn)
            .HideColumn(_evaluationItemNoColumn)

            .Grid.WantTabKey = False

            'To disable drag and drop to prevent accidentally beeing moved with the mouse
            .DisableDragAndDrop()

            'To disable drag columns
            .DisableDragColumns()

            'Protect against user error ("accidental" column size reduction) by not allowing the column to be resized to zero size:
            .ColumnsResizePreventZeroSizeColumns = True
        End With
    End Sub

    Private Sub FormatSelectionFields(ByVal resultMode As Integer)

        Dim selectionFieldVisibility As Boolean
        ' The labels sit at the same positions as the combo boxes, so exactly one of each pair may
        ' be visible.
        If resultMode = GlobalConstants.ResultMode.Manual Then
            selectionFieldVisibility = True
        Else
            selectionFieldVisibility = False
        End If
        _ligandFieldResultMode.Visible = selectionFieldVisibility
        _ligandComboBox.Visible = Not selectionFieldVisibility

        _sampleFieldResultMode.Visible = selectionFieldVisibility
        _sampleComboBox.Visible = Not selectionFieldVisibility

        _modelFieldResultMode.Visible = selectionFieldVisibility
        _modelComboBox.Visible = Not selectionFieldVisibility

        ' In Affinity mode ligand and sample cannot be changed here; only the model stays
        ' selectable.
        If resultMode = GlobalConstants.ResultMode.Affinity Then
            _ligandComboBox.Enabled = False
            _sampleComboBox.Enabled = False
        End If

    End Sub

    Private Sub FormatCheckButtonsPanel(ByVal resultMode As Integer)
        Dim checkButtonsPanelVisibility As Boolean
        If resultMode = GlobalConstants.ResultMode.Manual Then
            checkButtonsPanelVisibility = False
        Else
            checkButtonsPanelVisibility = True
        End If
        ' Hidden in Manual mode to match the hidden Import column.
        _checkButtonsPanel.Visible = checkButtonsPanelVisibility
    End Sub

#End Region

#Region " Public methods "

    Public Sub AddLigand(ByVal ligandName As String)
        ' Duplicates are not checked here; ContainsLigand lets the caller avoid them.
        _ligandComboBox.Items.Add(New DisplayEmptyStringAsNA(ligandName))
        ' This overwrites Enabled, so calling it after Init re-enables the combo box in Affinity
        ' mode once it has two or more items. A single ligand leaves nothing to choose.
        _ligandComboBox.Enabled = _ligandComboBox.Items.Count > 1
    End Sub

    Public Function ContainsLigand(ByVal ligandName As String) As Boolean
        For Each ligand As DisplayEmptyStringAsNA In _ligandComboBox.Items
            If ligand.Text = ligandName Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub SelectFirstLigand()
        ' Needs at least one item, or it throws. With Sorted set this is the alphabetically first
        ' name. Setting the index raises SelectedIndexChanged and so all update events.
        _ligandComboBox.SelectedIndex = 0
    End Sub

#End Region

#Region " Private event handlers "

    Private Sub _modelComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _modelComboBox.SelectedIndexChanged
        Try
            ' RaiseEvent runs handlers synchronously, so their exceptions are caught here and
            ' shown as a dialog instead of escaping the combo box event.
            RaiseEvent UpdateImportTable()
        Catch exception As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub

    Private Sub _sampleComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sampleComboBox.SelectedIndexChanged
        Try
            RaiseEvent UpdateModelField()
            RaiseEvent UpdateImportTable()
            RaiseEvent UpdateAnalysisName()
        Catch exception As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub

    ''' <summary>
    ''' The events follow the chain ligand, sample, model, table, name. Keep this order if handlers
    ''' read fields that earlier handlers refresh.
    ''' </summary>
    Private Sub _ligandComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ligandComboBox.SelectedIndexChanged
        Try
            RaiseEvent UpdateSampleField()
            RaiseEvent UpdateModelField()
            RaiseEvent UpdateImportTable()
            RaiseEvent UpdateAnalysisName()
        Catch exception As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub

    Private Sub _checkAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _checkAllButton.Click
        Try
            RaiseEvent SetIncludeStatusOfAllEvalItems(True)
            RaiseEvent SetStatusOfNextButton()
        Catch exception As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub

    Private Sub _UncheckAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _uncheckAllButton.Click
        Try
            RaiseEvent SetIncludeStatusOfAllEvalItems(False)
            RaiseEvent SetStatusOfNextButton()
        Catch exception As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub

    Private Sub _importGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _importGrid.CurrentCellChanged
        Dim currentGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid = CType(sender, Syncfusion.Windows.Forms.Grid.GridDataBoundGrid)
        Dim colIndex As Integer = currentGrid.CurrentCell.ColIndex
        Try
            ' The grid column index goes through the binder to get the field, because grid and
            ' field indices differ.
            Dim field As Integer = currentGrid.Binder.ColIndexToField(colIndex)
            ' Only edits in the Import column change what is ticked, so only they update the Next
            ' button.
            If currentGrid.Binder.InternalColumns(field).MappingName = IMPORT_COLUMN_IMPORT Then
                RaiseEvent SetStatusOfNextButton()
            End If
        Catch exception As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub
#End Region


    ''' <remarks>
    ''' This class is used to make sure that an empty string is displayed as
    ''' "N/A" (that is, for test ligands with no name).
    ''' </remarks>
    Friend Class DisplayEmptyStringAsNA
        Private _text As String
        Public ReadOnly Property Text() As String
            Get
                Return _text
            End Get
        End Property

        Public Sub New(ByVal text As String)
            _text = text
        End Sub

        Public Overrides Function ToString() As String
            ' _text must not be Nothing, or .Length throws. The combo boxes display this value,
            ' not Text.
            If _text.Length > 0 Then
                Return _text
            Else
                Return "N/A"
            End If
        End Function
    End Class
End Class 'ImportEvaluationsUserControl
