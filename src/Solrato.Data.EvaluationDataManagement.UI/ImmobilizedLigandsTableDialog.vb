' Shows a list of immobilized ligands in an editable data-bound grid and writes the edits back
' into the caller's list when OK is pressed. Init must run before the form is shown: it reads the
' molecular weight bounds from configuration, builds a one-table DataSet from the list, and binds
' the grid to that table. QueryCellInfo styling leaves only the ligand and MW cells editable, and
' CurrentCellValidating rejects MW input outside the configured range. OK rebuilds
' ImmobilizedLigand objects from the table rows, while Print renders the same grid into report
' rows as metafiles.
Imports Solrato.ConfigurationManagement
Imports Solrato.XmlManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Help
Imports Solrato.S200.SharedModules.Grid
Imports Solrato.Windows.Forms.ReportControl
Imports Syncfusion.Windows.Forms.Grid
Imports System.ComponentModel
Imports System.Globalization
Imports System.Drawing.Imaging


Public Class ImmobilizedLigandsTableDialog
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Grid column indices: column 0 is hidden in InitiateGrid, and 1 to 4 follow the order in
    ''' which LoadLigandDataSet adds the four DataTable columns, so reordering those columns breaks
    ''' this mapping.
    ''' </summary>
    Private Const COL_FIRST As Integer = 0
    Private Const COL_FILE As Integer = 1
    Private Const COL_FLOWCELL As Integer = 2
    Private Const COL_LIGAND As Integer = 3
    Private Const COL_MW As Integer = 4
    ''' <summary>
    ''' Table and column names; the OK handler reads every row back by these names.
    ''' </summary>
    Private Const DATASET_TABLE As String = "ligands"
    Private Const DATASET_COLUMN_FILE As String = "File"
    Private Const DATASET_COLUMN_FLOWCELL As String = "Flow Cell"
    Private Const DATASET_COLUMN_LIGAND As String = "Immobilized Ligand"
    Private Const DATASET_COLUMN_MW As String = "MW (Da)"
    ''' <summary>
    ''' Limits only what the ligand cell editor accepts; values already in the table can be longer.
    ''' </summary>
    Private Const LIGAND_MAXLENGTH As Integer = 30
    Private Const FORM_TITLE = "Edit Chip Information"

    ''' <summary>
    ''' Declared WithEvents so GetDataTable is wired to it; it stays Nothing until InitiateGrid
    ''' runs.
    ''' </summary>
    Private WithEvents _gridWrapper As GridDataBoundWrapper
    ''' <summary>
    ''' Holds the caller's own list object, so the OK handler changes the caller's list in place.
    ''' </summary>
    Private _LigandList As List(Of ImmobilizedLigand)
    Private _LigandDataSet As DataSet
    ''' <summary>
    ''' Inclusive bounds read from configuration in Init and checked when an MW cell is validated.
    ''' </summary>
    Private _MinLigandMolecularWeight As Integer
    Private _MaxLigandMolecularWeight As Integer

    Private Property GridWrapper() As GridDataBoundWrapper
        Get
            Return Me._gridWrapper
        End Get
        Set(ByVal Value As GridDataBoundWrapper)
            Me._gridWrapper = Value
        End Set
    End Property

    Private Property LigandList() As List(Of ImmobilizedLigand)
        Get
            Return Me._LigandList
        End Get
        Set(ByVal Value As List(Of ImmobilizedLigand))
            Me._LigandList = Value
        End Set
    End Property

    Private Property LigandDataSet() As DataSet
        Get
            Return Me._LigandDataSet
        End Get
        Set(ByVal Value As DataSet)
            Me._LigandDataSet = Value
        End Set
    End Property

    Private Property MinLigandMolecularWeight() As Integer
        Get
            Return Me._MinLigandMolecularWeight
        End Get
        Set(ByVal Value As Integer)
            Me._MinLigandMolecularWeight = Value
        End Set
    End Property

    Private Property MaxLigandMolecularWeight() As Integer
        Get
            Return Me._MaxLigandMolecularWeight
        End Get
        Set(ByVal Value As Integer)
            Me._MaxLigandMolecularWeight = Value
        End Set
    End Property

    Public Sub New()
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must be called before the form is shown, because the Load handler uses GridWrapper and
    ''' LigandList, which are set only here. The table has to exist before the grid is created and
    ''' bound, and BeginUpdate/EndUpdate wrap the binding, menu and current cell changes.
    ''' </summary>
    Public Sub Init(ByVal ligandList As List(Of ImmobilizedLigand), ByVal parentIcon As Icon)

        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = FORM_TITLE
        Me.Icon = parentIcon

        Me.LigandList = ligandList

        Dim settings As XmlSection
        settings = CType(ConfigurationManager.Instance.GetSection("LigandMolecularWeight"), XmlSection)
        Me.MinLigandMolecularWeight = settings.GetInteger("Min")
        Me.MaxLigandMolecularWeight = settings.GetInteger("Max")

        Me.LoadLigandDataSet(Me.LigandList)

        Me.InitiateGrid()

        Me.GridWrapper.BeginUpdate()

        Me.GridWrapper.SetDataSource(Me.LigandDataSet.Tables(DATASET_TABLE))

        Dim contextMenu As New ContextMenu()
        Me.GridWrapper.AddCopyPasteMenu(contextMenu, True, True, False, False, True)
        ' Setting current cell, so that when invoking Edit Flowcell info, selection in Grid Legend is activated.
        If (Me.LigandDataSet.Tables(DATASET_TABLE).Rows.Count > 0) Then
            ' Row 0 is the header, so row 1 is the first ligand; skipped on an empty table, where
            ' row 1 does not exist.
            Me.GridWrapper.SetCurrentCell(1, COL_LIGAND)
        End If
        Me.GridWrapper.EndUpdate()

    End Sub

    ''' <summary>
    ''' Prepares the grid for printing the same way Load prepares it for display, then renders it
    ''' into the report section.
    ''' </summary>
    Public Sub Print(ByVal e As PrepareReportSectionEventArgs)
        ' The file column is hidden when no ligand has a FileNumber above 1, because it would show
        ' no distinction.
        If (Me.LigandList.Where(Function(m) m.FileNumber > 1).Count = 0) Then
            Me.GridWrapper.HideColumn(COL_FILE)
        End If
        With Me.GridWrapper.Grid.Model
            ' The ligand column takes whatever width is left over: with bounds 400, columns 1 to
            ' ColCount totalling 300 and a ligand width of 100, it becomes 400 - 300 + 100 = 200.
            .ColWidths(COL_LIGAND) = Me.GridWrapper.Grid.GridBounds.Width - .ColWidths.GetTotal(COL_FILE, .ColCount) + .ColWidths(COL_LIGAND)
        End With
        ' "Table" is the report column variable that receives the rendered grid images.
        Me.FillReportWithGrid("Table", Me.GridWrapper.Grid, e)
    End Sub

    ''' <summary>
    ''' Configures the grid once; calling it again would attach a second QueryCellInfo handler.
    ''' </summary>
    Private Sub InitiateGrid()

        Me.GridWrapper = New GridDataBoundWrapper(Me._ligandGrid)

        With Me.GridWrapper
            .RemoveYellowishColorToneInHeaders()
            .TurnOffColumnSelection()
            .ScrollImmediately()
            .SetXPThemes()
            .EnableAddNewRow(False)
            .AllowResizeToFit(True)
            .SetBorderStyle(BorderStyle.FixedSingle)
            .SetBackgroundColour(System.Drawing.Color.White)
            .DisableDragAndDrop()
            .Grid.WantTabKey = False
            .SetSortBehavior(GridSortBehavior.SingleClick)
            .SetEnterKeyBehaviour(GridDirectionType.Right)
            .HideColumn(COL_FIRST)

            .SetLeftButtonForSelection()
            .SetOptimizeListChangedEvent(True)
            .SetToCopyRowsAndHeaders()
            .EventShowContextMenu()
            .EventCancelClear()
            .EventResizeColumnOnDblClickOnHeader()
        End With
        AddHandler Me._ligandGrid.Model.QueryCellInfo, AddressOf GridModel_QueryCellInfo
    End Sub

    Private Sub LoadLigandDataSet(ByVal ligandList As List(Of ImmobilizedLigand))
        Dim newRow As DataRow
        Dim ligandTable As DataTable

        Me.LigandDataSet = New DataSet
        ' Invariant locale makes the table's own formatting independent of the user's regional
        ' settings.
        Me.LigandDataSet.Locale = CultureInfo.InvariantCulture
        ligandTable = Me.LigandDataSet.Tables.Add(DATASET_TABLE)
        With ligandTable
            .BeginInit()
            .Columns.Add(DATASET_COLUMN_FILE)
            .Columns(DATASET_COLUMN_FILE).DataType = System.Type.GetType("System.Int32")
            ' File and flow cell are read-only in the data and also disabled in the grid by
            ' QueryCellInfo.
            .Columns(DATASET_COLUMN_FILE).ReadOnly = True
            .Columns.Add(DATASET_COLUMN_FLOWCELL)
            .Columns(DATASET_COLUMN_FLOWCELL).DataType = System.Type.GetType("System.Int32")
            .Columns(DATASET_COLUMN_FLOWCELL).ReadOnly = True
            .Columns.Add(DATASET_COLUMN_LIGAND)
            .Columns(DATASET_COLUMN_LIGAND).DataType = System.Type.GetType("System.String")
            .Columns(DATASET_COLUMN_LIGAND).ReadOnly = False
            ' The stored name is not limited; only the cell input is (see GridModel_QueryCellInfo).
            .Columns.Add(DATASET_COLUMN_MW)
            ' Unsigned type keeps negative weights out of the table; the OK handler converts back
            ' with CInt.
            .Columns(DATASET_COLUMN_MW).DataType = System.Type.GetType("System.UInt32")
            .Columns(DATASET_COLUMN_MW).ReadOnly = False
            .EndInit()
        End With
        For Each item In ligandList
            newRow = ligandTable.NewRow
            newRow(DATASET_COLUMN_FILE) = item.FileNumber
            newRow(DATASET_COLUMN_FLOWCELL) = item.FlowCell
            newRow(DATASET_COLUMN_LIGAND) = item.ImmobilizedLigand
            ' A missing or non-positive weight leaves the cell DBNull, so it shows empty, and OK
            ' turns it back into 0; an MW of 0 therefore round-trips as 0.
            If item.MW.HasValue AndAlso item.MW.Value > 0 Then
                newRow(DATASET_COLUMN_MW) = item.MW.Value
            End If
            ligandTable.Rows.Add(newRow)
        Next
    End Sub

    ''' <summary>
    ''' Renders the grid into metafiles sized to the report variable's start position and width, and
    ''' adds one report table row per metafile.
    ''' </summary>
    Private Sub FillReportWithGrid(ByVal variableName As String, ByRef grid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid, ByRef e As PrepareReportSectionEventArgs)
        Dim wrapper = New GridDataBoundWrapper(grid)
        Dim selectedRanges As New ArrayList
        For Each Range As Syncfusion.Windows.Forms.Grid.GridRangeInfo In grid.Selections
            selectedRanges.Add(Range)
        Next
        ' The current selection is removed while rendering and restored afterwards, so the user's
        ' selection survives printing.
        grid.Selections.Clear()
        Dim intFlowchartColumnVariableStartPosition As Integer
        Dim intFlowchartColumnVariableWidth As Integer
        intFlowchartColumnVariableStartPosition = e.GetColumnVariableProperty(variableName, VariableProperties.StartPosition)
        intFlowchartColumnVariableWidth = e.GetColumnVariableProperty(variableName, VariableProperties.Width)
        Dim metafileList As ArrayList = wrapper.CreateMetafiles(intFlowchartColumnVariableStartPosition, intFlowchartColumnVariableWidth)
        For Each meta As System.Drawing.Imaging.Metafile In metafileList
            e.TableRows.AddTableRow().SetColumnVariable(variableName, meta)
        Next
        For Each Range As Syncfusion.Windows.Forms.Grid.GridRangeInfo In selectedRanges
            grid.Selections.SelectRange(Range, True)
        Next
    End Sub

    ''' <summary>
    ''' Answers the wrapper's request with the dialog's single table, whatever gridName is passed.
    ''' </summary>
    Private Sub GetDataTable(ByRef currentDataTable As System.Data.DataTable, ByVal gridName As String) Handles _gridWrapper.GetDataTable
        currentDataTable = LigandDataSet.Tables(DATASET_TABLE)
    End Sub

    Private Sub GridModel_QueryCellInfo(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridQueryCellInfoEventArgs)
        Try
            ' RowIndex > 0 excludes the header row; every other cell, including file and flow
            ' cell, falls to the disabled branch.
            If (e.ColIndex = COL_LIGAND OrElse e.ColIndex = COL_MW) AndAlso e.RowIndex > 0 Then
                With e.Style
                    .Enabled = True
                    .ReadOnly = False
                    If e.ColIndex = COL_LIGAND Then
                        ' allow only 30 characters ( only for cell, and not for DATASET_COLUMN_LIGAND, because this one is used in ImmobilizedLigand object
                        ' what is not allowed to change
                        .MaxLength = LIGAND_MAXLENGTH
                    End If
                End With
            Else
                With e.Style
                    .Enabled = False
                    .ReadOnly = True
                End With
            End If
        Catch ex As Exception
            ' Errors during cell styling are shown to the user instead of propagating out of the
            ' grid's event.
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _ligandGrid_CurrentCellValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _ligandGrid.CurrentCellValidating
        Try
            Dim currentCell As GridCurrentCell = _ligandGrid.CurrentCell
            ' Empty text is accepted, which clears the weight; the OK handler stores it as 0.
            If currentCell.ColIndex <> COL_MW OrElse currentCell.Renderer.ControlText.Length = 0 Then
                Exit Sub
            Else
                Dim mw As Integer
                ' NumberStyles.Integer with the current culture rejects fractions, so with Min 100
                ' and Max 5000, "50", "6000" and "1.5" all fail, while "250" passes.
                If Int32.TryParse(currentCell.Renderer.ControlText, NumberStyles.Integer, System.Globalization.NumberFormatInfo.CurrentInfo, mw) AndAlso mw >= Me.MinLigandMolecularWeight AndAlso mw <= Me.MaxLigandMolecularWeight Then
                    Exit Sub    'input is one integers in the acepted range
                Else
                    e.Cancel = True
                    currentCell.ErrorMessage = "Invalid ligand molecular weight. Valid range " & Me.MinLigandMolecularWeight.ToString & " - " & Me.MaxLigandMolecularWeight.ToString & " (integer values only)"
                    ' Puts the cell's stored text back into the editor, undoing the rejected
                    ' input.
                    currentCell.Renderer.ControlText = Me._ligandGrid(currentCell.RowIndex, currentCell.ColIndex).Text
                End If
            End If

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Depends on Init having set GridWrapper and LigandList before the form loads.
    ''' </summary>
    Private Sub LigandTableForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If (Me.LigandList.Where(Function(m) m.FileNumber > 1).Count = 0) Then
                Me.GridWrapper.HideColumn(COL_FILE)
            End If
            With Me.GridWrapper.Grid.Model
                .ColWidths(COL_LIGAND) = Me.GridWrapper.Grid.GridBounds.Width - .ColWidths.GetTotal(COL_FILE, .ColCount) + .ColWidths(COL_LIGAND)
            End With
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' All rows are converted before the caller's list is touched, so if a conversion throws, the
    ''' list keeps its old contents.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            Dim newList As New List(Of ImmobilizedLigand)
            For Each row As DataRow In Me.LigandDataSet.Tables(DATASET_TABLE).Rows
                newList.Add(New ImmobilizedLigand(CInt(row(DATASET_COLUMN_FILE)), CInt(row(DATASET_COLUMN_FLOWCELL)), CStr(row(DATASET_COLUMN_LIGAND)), If(Not IsDBNull(row(DATASET_COLUMN_MW)), CInt(row(DATASET_COLUMN_MW)), 0)))
            Next
            ' Replaces the contents rather than the reference, so code holding the same list
            ' object sees the edits.
            Me.LigandList.Clear()
            Me.LigandList.AddRange(newList)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the OK handler writes back, so cancelling leaves the caller's list unchanged.
    ''' </summary>
    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' The help topic is opened with the owning form as parent.
            HelpManager.Instance.ShowHelp(Me.Owner, HelpNavigator.Topic, "ImmobilizedLigands_Edit")
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
