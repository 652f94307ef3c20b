' Shows audit trail entries in two Syncfusion grids and, when saving, collects comments on unsaved
' changes before the save goes ahead. The constructor stores the settings and the save flag, lays
' out the panels with InitializeForm, and builds the columns of both grids through InitializeGrid
' and FormatGrid. DoModal then fills the grids with FillGrid, sets the label, checkbox and OK
' button, and shows the form modally. In save mode only the unsaved grid is visible, and OK
' depends on the checkbox and on Verify finding at least one non-blank comment. On OK,
' saveCommentChanges copies the edited last-column text back onto the AuditTrailEntryItem objects
' kept in each row's Tag.
Imports Solrato.S200.SharedModules.Grid
Imports Solrato.S200.Evaluation.[Shared]
Imports Syncfusion.Windows.Forms.Grid
Friend Class AuditTrailForm

#Region "Fields"
    Private _auditTrailInstance As AuditTrail
    Private _auditTrailSettings As AuditTrailSettings
    Private _savedAuditTrailGridWrapper As GridWrapper
    Private _unSavedAuditTrailGridWrapper As GridWrapper
    ''' <summary>
    ''' True selects save mode; DoModal, Verify and the constructor's layout all branch on it.
    ''' </summary>
    Private _saveAuditTrail As Boolean

    Private Const VER_COLUMN_TEXT As String = "Ver"
    Private Const DATE_COLUMN_TEXT As String = "Date"
    Private Const USER_COLUMN_TEXT As String = "User"
    Private Const CHANGE_COLUMN_TEXT As String = "Change"
    Private Const COMMENT_COLUMN_TEXT As String = "Comment"

    ''' <summary>
    ''' Pixel widths; FormatGrid adds them up to size the grid, and FillGrid later stretches the
    ''' last column.
    ''' </summary>
    Private Const VER_COLUMN_WIDTH As Integer = 45
    Private Const DATE_COLUMN_WIDTH As Integer = 165
    Private Const USER_COLUMN_WIDTH As Integer = 85
    Private Const CHANGE_COLUMN_WIDTH As Integer = 200
    Private Const COMMENT_COLUMN_WIDTH As Integer = 200

    ''' <summary>
    ''' These integers are cast to GridHorizontalAlignment in FormatGrid, so they must be values of
    ''' that enum.
    ''' </summary>
    Private Const COL_ALIGN_LEFT As Integer = 0
    Private Const COL_ALIGN_RIGHT As Integer = 1

    Private Const FORM_NAME As String = "Audit Trail"
    ''' <summary>
    ''' Shown by Verify when no row of the unsaved grid has a non-blank comment.
    ''' </summary>
    Private Const MESSAGE_NO_COMMENT As String = "At least one comment must be added in the audit trail. "
#End Region

    ''' <summary>
    ''' Chooses which collection FillGrid reads and which columns it writes to.
    ''' </summary>
    Friend Enum GridType
        Saved
        Unsaved
    End Enum

    ''' <summary>
    ''' InitializeComponent must run first because InitializeForm and InitializeGrid work on the
    ''' controls it creates; grid columns are set up here, and rows are only added later in DoModal.
    ''' </summary>
    Friend Sub New(ByVal auditTrailInstance As AuditTrail, ByVal auditTrailSettings As AuditTrailSettings, ByVal save As Boolean)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _auditTrailInstance = auditTrailInstance
        _auditTrailSettings = auditTrailSettings
        _saveAuditTrail = save
        InitializeForm(save)
        InitializeGrid()
    End Sub

    Friend Function DoModal(ByVal parent As Form) As DialogResult
        Me.Icon = parent.Icon
        Me.Text = FORM_NAME
        Me.StartPosition = FormStartPosition.CenterParent

        ' Fill grid for unsaved changes
        ' Save = Show tabs and fill the first one
        ' Show = Show only one tab and fill it
        FillGrid(_unSavedAuditTrailGridControl, _unSavedAuditTrailGridWrapper, GridType.Unsaved)
        ' The unsaved grid is always filled; the saved history grid is filled only in view mode,
        ' where its tab is visible.
        If _saveAuditTrail Then
            If _auditTrailSettings.UnsavedAuditTrail.AuditTrailEntryItemCollection.Count > 0 Then
                'Only show information when there are unsaved changes, otherwise show version information
                _saveInformationTextLabel.Text = "You are about to save version " & _auditTrailSettings.FileVersionItemCollection.Count + 1 & ". Provide a comment for at least one of the performed changes."
                ' OK stays disabled until the user ticks the checkbox, because the CheckedChanged
                ' handler ties OK's Enabled to Checked.
                _verifyCheckBox.Checked = False
                _verifyCheckBox.Visible = True
                _okButton.Enabled = False
            Else
                _saveInformationTextLabel.Text = "You are about to save version " & _auditTrailSettings.FileVersionItemCollection.Count + 1 & ". No unsaved changes exist."
                _verifyCheckBox.Checked = False
                _verifyCheckBox.Visible = False
                _okButton.Enabled = True
            End If
        Else
            _verifyCheckBox.Checked = False
            _verifyCheckBox.Visible = False
            _okButton.Enabled = True
            FillGrid(_savedAuditTrailGridControl, _savedAuditTrailGridWrapper, GridType.Saved)
        End If

        ' The result comes from the OK or Cancel handler setting DialogResult.
        Return Me.ShowDialog(parent)
    End Function

    Private Sub InitializeForm(ByVal save As Boolean)
        ' Save mode hides the tabs and the saved history and docks the information panel above the
        ' unsaved grid; view mode moves both grid panels into the tab pages.
        _tabControl.Visible = Not (save)
        _savedAuditTrailPanel.Visible = Not (save)
        _unsavedAuditTrailPanel.Visible = True
        _saveInformationPanel.Visible = save

        If save Then
            _saveInformationPanel.Dock = DockStyle.Top
            _unsavedAuditTrailPanel.Dock = DockStyle.Fill
            _okButton.Text = "Save"
        Else
            ' Expects at least two tab pages: the first holds unsaved changes, the second the
            ' saved history.
            _tabControl.TabPages(0).Controls.Add(_unsavedAuditTrailPanel)
            _tabControl.TabPages(1).Controls.Add(_savedAuditTrailPanel)
            _savedAuditTrailPanel.Dock = DockStyle.Fill
            _unsavedAuditTrailPanel.Dock = DockStyle.Fill
            _tabControl.Dock = DockStyle.Fill
            _okButton.Text = "Ok"
        End If
    End Sub

    Private Sub InitializeGrid()
        ' Declare variables used for grid layout
        Dim colNames As New ArrayList()
        Dim colWidths As New ArrayList()
        Dim colAlignment As New ArrayList()
        ' One context menu instance is passed to both grid wrappers.
        Dim gridContextMenu As New ContextMenu()

        ' Instantiate gridwrapper for unsaved changes
        _unSavedAuditTrailGridWrapper = New GridWrapper(_unSavedAuditTrailGridControl, Nothing)
        _unSavedAuditTrailGridWrapper.AddCopyPasteMenu(gridContextMenu, True, True, False, False, True)

        colNames.Add(CHANGE_COLUMN_TEXT)
        colNames.Add(COMMENT_COLUMN_TEXT)
        colWidths.Add(CHANGE_COLUMN_WIDTH)
        colWidths.Add(COMMENT_COLUMN_WIDTH)
        colAlignment.Add(COL_ALIGN_LEFT)
        colAlignment.Add(COL_ALIGN_LEFT)
        FormatGrid(_unSavedAuditTrailGridControl, colNames, colWidths, colAlignment, _unSavedAuditTrailGridWrapper)
        ' The lists are cleared and reused for the saved grid once FormatGrid has finished reading
        ' them.
        colNames.Clear()
        colWidths.Clear()
        colAlignment.Clear()

        ' Instantiate gridwrapper for saved changes 
        _savedAuditTrailGridWrapper = New GridWrapper(_savedAuditTrailGridControl, Nothing)
        _savedAuditTrailGridWrapper.AddCopyPasteMenu(gridContextMenu, True, True, False, False, True)

        colNames.Add(VER_COLUMN_TEXT)
        colNames.Add(DATE_COLUMN_TEXT)
        colNames.Add(USER_COLUMN_TEXT)
        colNames.Add(CHANGE_COLUMN_TEXT)
        colNames.Add(COMMENT_COLUMN_TEXT)
        colWidths.Add(VER_COLUMN_WIDTH)
        colWidths.Add(DATE_COLUMN_WIDTH)
        colWidths.Add(USER_COLUMN_WIDTH)
        colWidths.Add(CHANGE_COLUMN_WIDTH)
        colWidths.Add(COMMENT_COLUMN_WIDTH)
        colAlignment.Add(COL_ALIGN_RIGHT)
        colAlignment.Add(COL_ALIGN_RIGHT)
        colAlignment.Add(COL_ALIGN_LEFT)
        colAlignment.Add(COL_ALIGN_LEFT)
        colAlignment.Add(COL_ALIGN_LEFT)
        FormatGrid(_savedAuditTrailGridControl, colNames, colWidths, colAlignment, _savedAuditTrailGridWrapper)
    End Sub

    ''' <summary>
    ''' Sets the general grid behaviour, then creates one column per name with its header text,
    ''' width and alignment, and finally sizes the control to fit the columns. For the saved grid,
    ''' 45+165+85+200+200 = 695 pixels, plus column 0's width, plus 2, plus the vertical scrollbar
    ''' width.
    ''' </summary>
    Private Sub FormatGrid(ByVal grid As GridControl, _
                           ByVal colNames As ArrayList, _
                           ByVal colWidths As ArrayList, _
                           ByVal colAlignment As ArrayList, _
                           ByVal theGridWrapper As GridWrapper)

        ' First initialize grid
        grid.ReadOnly = False
        theGridWrapper.ClearCellsInGrid(True)
        theGridWrapper.RemoveYellowishColorToneInHeaders()
        theGridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True

        ' Make sure sort column headers is enabled 
        grid.CellModels.Add("ColumnHeaderCell", New GridSortColumnHeaderCellModel(grid.Model))

        ' Set background color to white
        theGridWrapper.SetBackgroundColor(Color.White)
        theGridWrapper.ColumnsResizePreventZeroSizeColumns = True
        theGridWrapper.FreezeHeaderRows()         ' First header row is frozen

        theGridWrapper.SetEnterKeyBehaviour(GridDirectionType.Down)

        ' Make tabulator move to the next cell when pressing TAB, use SHIFT + TAB to go backwards
        grid.WantTabKey = False
        grid.CommandStack.Enabled = True

        ' Set appearance
        grid.BorderStyle = BorderStyle.FixedSingle

        ' Do not show default leftmost column for control
        theGridWrapper.HideDefaultHeaderColumn(True)

        ' Set default cell width and heights
        grid.DefaultColWidth = 50
        grid.DefaultRowHeight = 20

        ' Allow selection of cells with left mousebutton only
        grid.SelectCellsMouseButtonsMask = System.Windows.Forms.MouseButtons.Left

        ' Make sure scrollbar then is displayed
        grid.HScrollBar.Enabled = True

        ' Disable drag and drop
        theGridWrapper.DisableDragNDrop()


        ' Select entire row by clicking on row header or select columns by clicking on column header
        ' Allow selection with either of the left or right mouse buttons
        ' Allow selection of cells when clicking on row/column header
        grid.AllowSelection = GridSelectionFlags.Any

        ' Set number of columns and rows and column width
        Dim numCols As Integer    ' Number of columns 

        ' Resize columns only when number of columns match
        If colNames.Count = colWidths.Count Then
            numCols = colNames.Count
        End If

        ' Do not allow updates until this is complete
        grid.ReadOnly = False
        theGridWrapper.BeginUpdate()

        ' Set number of rows and columns
        grid.RowCount = 0
        grid.ColCount = numCols

        ' Adjust height for header row
        grid.RowHeights(0) = 15

        Dim lastVisibleColumn As Integer
        Dim i As Integer
        ' Resize each column and set initial column width
        For i = 1 To numCols
            grid(0, i).Text = CStr(colNames(i - 1))        'Column header
            grid.ColWidths(i) = CInt(colWidths(i - 1))     'Width 
            grid.ColStyles(i).HorizontalAlignment = CType(CInt(colAlignment(i - 1)), GridHorizontalAlignment)   'Alignment
        Next i

        grid.ResizeColsBehavior = GridResizeCellsBehavior.None  ' No resize

        'Set last visible column width


        lastVisibleColumn = 0

        ' GetTotal starts at column 0, so the hidden header column's width is included in the sum.
        lastVisibleColumn = grid.ColWidths.GetTotal(0, grid.ColCount)
        grid.Width = lastVisibleColumn + 2 + SystemInformation.VerticalScrollBarWidth

        theGridWrapper.EndUpdate(True)
        ' The grid ends up read-only; FillGrid turns this off while it adds rows.
        grid.ReadOnly = True
    End Sub

    ' Constructor to disable initialization
    Private Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' In the unsaved grid each entry gets one row, with Change in column 1 and Comment in column
    ''' 2, and the entry object is stored in the Tag of column 1 for saveCommentChanges. In the
    ''' saved grid each version's row carries its version, date and user together with its first
    ''' entry. Any further entries get their own rows, and a blank row follows each version.
    ''' initialRowIndex starts at 0 and always points at the row just added.
    ''' </summary>
    Private Sub FillGrid(ByVal grid As GridControl, ByVal gridWrapper As GridWrapper, ByVal theGridType As GridType)
        Dim firstRowAdded As Boolean
        Dim offsetRowIndexBeforeCellWidthResize As Integer
        Dim initialRowIndex As Integer

        ' Prepare grid for population
        gridWrapper.BeginUpdate()
        grid.ReadOnly = False
        grid.RowCount = 0

        Select Case theGridType
            Case GridType.Unsaved
                For Each theAuditRowItem As AuditTrailEntryItem In _auditTrailSettings.UnsavedAuditTrail.AuditTrailEntryItemCollection
                    initialRowIndex = initialRowIndex + 1
                    gridWrapper.AddRowToGridModel()
                    grid.Item(initialRowIndex, 1).CellValue = theAuditRowItem.Change
                    grid.Item(initialRowIndex, 2).CellValue = theAuditRowItem.Comment
                    grid.Item(initialRowIndex, 1).Tag = theAuditRowItem
                Next theAuditRowItem

            Case GridType.Saved
                For Each theFItem As FileVersionItem In _auditTrailSettings.FileVersionItemCollection
                    ' Makes the first entry share the version's row; e.g. a version with two
                    ' entries uses rows r, r+1 and a blank r+2, while a version with no entries
                    ' uses just r and a blank r+1.
                    firstRowAdded = True
                    initialRowIndex = initialRowIndex + 1
                    gridWrapper.AddRowToGridModel()
                    grid.Item(initialRowIndex, 1).CellValue = theFItem.Version
                    grid.Item(initialRowIndex, 2).CellValue = theFItem.DateAndTime
                    grid.Item(initialRowIndex, 3).CellValue = theFItem.User

                    For Each theAuditRowItem As AuditTrailEntryItem In theFItem.AuditTrailEntryItemCollection
                        If firstRowAdded Then
                            firstRowAdded = False
                        Else
                            initialRowIndex = initialRowIndex + 1
                            gridWrapper.AddRowToGridModel()
                        End If
                        grid.Item(initialRowIndex, 4).CellValue = theAuditRowItem.Change
                        grid.Item(initialRowIndex, 5).CellValue = theAuditRowItem.Comment
                    Next theAuditRowItem
                    initialRowIndex = initialRowIndex + 1
                    gridWrapper.AddRowToGridModel()
                Next theFItem
        End Select
        grid.EndUpdate(True)

        ' Set read only 
        If theGridType = GridType.Unsaved Then
            grid.ColStyles(grid.ColCount).ReadOnly = False
            grid.ColStyles(grid.ColCount).WrapText = True
            grid.ColStyles(grid.ColCount).AutoSize = True
        Else
            grid.ColStyles(grid.ColCount).ReadOnly = True
            grid.ColStyles(grid.ColCount).WrapText = True
            grid.ColStyles(grid.ColCount).AutoSize = True
        End If

        ' Resize row heights to display entire comment 
        gridWrapper.ResizeRowsToFitContents(1, 0, grid.RowCount, grid.ColCount, True, False)

        ' Resize last column to take up visible space and set other columns to read only
        For initialRowIndex = 1 To grid.ColCount - 1
            offsetRowIndexBeforeCellWidthResize = offsetRowIndexBeforeCellWidthResize + grid.ColWidths(initialRowIndex)
            grid.ColStyles(initialRowIndex).ReadOnly = True
        Next
        ' The comment column takes the remaining width; e.g. with two columns, a 700-pixel grid
        ' and a 17-pixel scrollbar it gets 700 - 200 - 2 - 17 = 481.
        grid.ColWidths(grid.ColCount) = grid.Width - offsetRowIndexBeforeCellWidthResize - 2 - SystemInformation.VerticalScrollBarWidth

        ' Gives a grid that has no height a fallback height of 100 pixels so its rows can be seen.
        If grid.Height = 0 Then
            grid.Size = New Size(grid.Width, 100)
        End If

        ' Refresh grid 			
        grid.Refresh()

    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' If Verify fails the dialog stays open; any exception is shown through ExceptionManager
    ''' rather than passed to the caller.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            If Not (Verify()) Then
                Exit Sub
            End If

            saveCommentChanges()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _verifyCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _verifyCheckBox.CheckedChanged
        Try
            _okButton.Enabled = (_verifyCheckBox.Checked)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' After a cell edit, resizes only the edited row so the wrapped comment fits.
    ''' </summary>
    Private Sub _unSavedAuditTrailGridControl_CurrentCellEditingComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim theGrid As GridControl
        Dim row As Integer
        Dim column As Integer

        theGrid = CType(sender, GridControl)
        row = theGrid.CurrentCell.RowIndex
        column = theGrid.CurrentCell.ColIndex

        ' Resize row heights to display entire comment 
        _unSavedAuditTrailGridWrapper.ResizeRowsToFitContents(row, column, row, column, False, False)
    End Sub


    ''' <summary>
    ''' A visible checkbox means save mode with pending changes, which has its own help topic.
    ''' </summary>
    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        If _verifyCheckBox.Visible Then
            EvaluationManager.ShowHelpTopic(Me, EvaluationManager.HelpTopic.AuditTrail_QuerySave)
        Else
            EvaluationManager.ShowHelpTopic(Me, EvaluationManager.HelpTopic.AuditTrail)
        End If
    End Sub

    ''' <summary>
    ''' Only in save mode with unsaved entries is a comment required; in all other cases Verify
    ''' passes straight away.
    ''' </summary>
    Private Function Verify() As Boolean
        If _saveAuditTrail And (_auditTrailSettings.UnsavedAuditTrail.AuditTrailEntryItemCollection.Count > 0) Then
            For rowIndex As Integer = 1 To _unSavedAuditTrailGridControl.RowCount
                ' Appending String.Empty turns a Nothing cell value into "", so Trim is safe; the
                ' last column is the Comment column.
                If (CType(_unSavedAuditTrailGridControl(rowIndex, _unSavedAuditTrailGridControl.ColCount).CellValue, String) & String.Empty).Trim.Length > 0 Then
                    Return True
                End If
            Next
            _unSavedAuditTrailGridControl.Focus()
            Util.EvalMessageBox(MESSAGE_NO_COMMENT, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Copies the last column of every row, including blank ones, to the entry stored in column 1's
    ''' Tag, so it relies on FillGrid having set a Tag on each row of the unsaved grid.
    ''' </summary>
    Private Sub saveCommentChanges()
        Dim theAuditRowItem As AuditTrailEntryItem
        For rowIndex As Integer = 1 To _unSavedAuditTrailGridControl.RowCount
            theAuditRowItem = DirectCast(_unSavedAuditTrailGridControl(rowIndex, 1).Tag, AuditTrailEntryItem)

            theAuditRowItem.Comment = CType(_unSavedAuditTrailGridControl(rowIndex, _unSavedAuditTrailGridControl.ColCount).CellValue, String)
        Next
    End Sub

End Class
