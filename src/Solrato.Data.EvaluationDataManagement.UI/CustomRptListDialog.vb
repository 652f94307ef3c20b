' Shows a modal grid of the custom report point settings in a collection the caller passes in, and
' lets the user add, edit or delete them. DoModal stores the reader, modifier, collection and help
' host in fields, builds the columns in InitGrid, fills the rows in UpdateGrid and then blocks in
' ShowDialog while the button handlers run. Add and edit open CustomRptSettingsDialog on one item,
' apply it with UpdateCustomRpt, show any returned config text in CustomRptErrorDialog and rebuild
' the grid. Delete removes the item from the collection and calls RemoveCustomRpt. Each change
' sets _edited, which DoModal returns once the dialog closes.
Option Explicit On
Option Strict On

Imports Solrato.ExceptionManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.X100.Evaluation.Shared

''' <summary>
''' Form responsible for allowing modifying, adding, and removing CustomRptSettings
''' </summary>
''' <remarks></remarks>
Public Class CustomRptListDialog
    Inherits Windows.Forms.CloseableBaseForm

    Private _gridwrapper As GridWrapper
    Private _dataReader As DataReader
    Private _dataModifier As CustomRptDataModifier
    Private _customRptSettingsCollection As CustomRptSettingsCollection
    ''' <summary>
    ''' Supplies the help topics shown by this dialog and is passed to CustomRptSettingsDialog.
    ''' </summary>
    Private _customRptInstance As CustomReportPoints
    ''' <summary>
    ''' Set by any successful add, edit or delete and returned by DoModal, so the caller knows
    ''' whether to act on the changed collection.
    ''' </summary>
    Private _edited As Boolean
    ''' <summary>
    ''' Recomputed on every UpdateGrid pass and read by ResizeForm to decide whether the Cycles
    ''' column is visible.
    ''' </summary>
    Private _showCycleColumn As Boolean
    Private _showCycleTypeColumn As Boolean
    ''' <summary>
    ''' Passed only to the edit dialog; adding a point passes an empty warning instead.
    ''' </summary>
    Private _warningMessage As String

    Private Const _WINDOW_NAME As String = "Custom Report Points"
    ''' <summary>
    ''' Data columns are 1 to 4; column 0 is the row header column, which InitGrid gives zero width.
    ''' </summary>
    Private Const _COL_ID As Integer = 1
    Private Const _COL_POSITION As Integer = 2
    Private Const _COL_CYCLES As Integer = 3
    Private Const _COL_CYCLE_TYPES As Integer = 4
    Private Const _MESSAGE_VARIABLE As String = "<Variable>"
    ''' <summary>
    ''' The placeholder is replaced with the selected row's Id before the delete confirmation is
    ''' shown.
    ''' </summary>
    Private Const _MESSAGE_DELETE_RPT As String = "Are you sure you want to delete the custom report point """ & _MESSAGE_VARIABLE & """?"
    Private Const _MESSAGE_SELECT_ITEM_TO_EDIT As String = "Select the item in the table that you want to edit."
    Private Const _MESSAGE_SELECT_ITEM_TO_DELETE As String = "Select the item in the table that you want to delete."

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills the grid from the given collection and shows the dialog modally over parent, returning
    ''' True only if something was added, edited or deleted. Add and Remove act on the collection
    ''' object that was passed in, so the caller's collection reflects every change on return.
    ''' </summary>
    Public Overloads Function DoModal( _
                    ByVal parent As Form, _
                    ByVal customRptInstance As CustomReportPoints, _
                    ByVal dataReader As DataReader, _
                    ByVal dataModifier As CustomRptDataModifier, _
                    ByRef customRptSettings As CustomRptSettingsCollection, _
                    ByVal warningMessage As String) _
                    As Boolean

        _dataReader = dataReader
        _dataModifier = dataModifier
        _customRptSettingsCollection = customRptSettings
        _customRptInstance = customRptInstance
        ' Reset on each call so a reused instance starts with no edits and no visible cycle
        ' columns until UpdateGrid decides otherwise.
        _edited = False
        _showCycleColumn = False
        _showCycleTypeColumn = False
        _warningMessage = warningMessage

        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = _WINDOW_NAME
        ' parent is dereferenced here, so a Nothing parent fails before the grid is built.
        Me.Icon = parent.Icon

        ' Initialize grid
        InitGrid()

        ' Populate the grid
        UpdateGrid()

        ' Display this form modally
        Me.ShowDialog(parent)

        ' Reached only after the dialog has closed, so _edited includes every change made while it
        ' was open.
        Return _edited
    End Function

    ''' <summary>
    ''' Configures the grid as a read-only, row-selecting list and creates the four titled data
    ''' columns; it must run before UpdateGrid, which writes into those columns.
    ''' </summary>
    Private Sub InitGrid()
        _gridwrapper = New GridWrapper(_grid, Nothing)
        With _grid
            _gridwrapper.BeginUpdate()
            .BorderStyle = BorderStyle.FixedSingle
            .NumberedRowHeaders = False
            .TableStyle.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            ' Hides the row header column; the cell event handlers park the current cell here so
            ' no visible cell is ever activated.
            .ColWidths(0) = 0
            _gridwrapper.RemoveYellowishColorToneInHeaders()
            .ListBoxSelectionMode = SelectionMode.One
            .HScrollBehavior = Syncfusion.Windows.Forms.Grid.GridScrollbarMode.Disabled
            .VerticalThumbTrack = True
            .ActivateCurrentCellBehavior = _
                Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None
            .AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row
            .AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Table Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Cell Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Multiple Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Shift Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Keyboard Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend
            .SelectCellsMouseButtonsMask = System.Windows.Forms.MouseButtons.Left
            ' Clears only the OLE drop target flag, so drag and drop onto the grid is not accepted
            ' while other controller options stay as they were.
            .ControllerOptions = (.ControllerOptions And Not Syncfusion.Windows.Forms.Grid.GridControllerOptions.OleDropTarget)
            .WantTabKey = False
            ' Undo history is off, so the programmatic cell writes in UpdateGrid cannot be undone
            ' by the user.
            .CommandStack.Enabled = False
            .ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.WhenGridActive ' RFE 16648
            ' Four data columns after header column 0; each width set here is also read back by
            ' ResizeForm to size the form.
            _grid.ColCount = 4
            _grid(0, _COL_ID).Text = "Id"
            _grid.ColWidths(_COL_ID) = 120
            _grid(0, _COL_POSITION).Text = "Position"
            _grid.ColWidths(_COL_POSITION) = 150
            _grid(0, _COL_CYCLES).Text = "Cycles"
            _grid.ColWidths(_COL_CYCLES) = 100
            _grid(0, _COL_CYCLE_TYPES).Text = CustomReportPointConfigSettings.ASPDisplayName
            _grid.ColWidths(_COL_CYCLE_TYPES) = 130
            _gridwrapper.EndUpdate(True)
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds every row from the collection, decides which optional columns to show, resizes the
    ''' form, and selects the first row when nothing is selected, then enables or disables Edit and
    ''' Delete to match.
    ''' </summary>
    Private Sub UpdateGrid()
        Dim newSelections As Syncfusion.Windows.Forms.Grid.GridRangeInfoList
        Dim i As Integer

        Dim selections As Syncfusion.Windows.Forms.Grid.GridSelectionsBase
        selections = _grid.Selections
        ' The current selection ranges are kept so an existing selection decides whether the first
        ' row must be selected after the rebuild.
        newSelections = selections.Ranges
        _showCycleColumn = False
        _showCycleTypeColumn = False

        With _grid
            ' The grid is made writable only while it is refilled and made read-only again at the
            ' end.
            .ReadOnly = False
            .CommandStack.Enabled = False
            .BeginUpdate()
            .Clear(True)
            ' One grid row per item; row 0 holds the headers, so filling starts at row 1.
            .RowCount = _customRptSettingsCollection.Count
            i = 1
            For Each customRptSettingsItem As CustomRptSettingsItem In _customRptSettingsCollection
                _grid(i, _COL_ID).Text = customRptSettingsItem.Id
                ' The item itself is kept in the Id cell's Tag; the edit and delete handlers read
                ' it back from the current row.
                _grid(i, _COL_ID).Tag = customRptSettingsItem
                _grid(i, _COL_POSITION).Text = customRptSettingsItem.PositionToFullText
                _grid(i, _COL_CYCLES).Text = customRptSettingsItem.SelectedCyclesString
                _grid(i, _COL_CYCLE_TYPES).Text = customRptSettingsItem.CycleTypesString
                i += 1

                ' Should display cycle columns?
                If customRptSettingsItem.SelectedCyclesString <> "" Then
                    _showCycleColumn = True
                End If
                If customRptSettingsItem.CycleTypesString <> "" Then
                    _showCycleTypeColumn = True
                End If

            Next
            ' Resize the form according to which options were activated (which controls the number of columns in grid)
            ResizeForm()

            ' Row heights are fitted to the content of columns 2 to the last column, from row 1
            ' down.
            .RowHeights.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(1, 2, .RowCount, .ColCount), _
                Syncfusion.Windows.Forms.Grid.GridResizeToFitOptions.None)
            ' i is still 1 only when the collection is empty, so this selects row 1 only when rows
            ' exist and nothing was selected.
            If i <> 1 And newSelections.Count = 0 Then
                _grid.CurrentCell.SetCurrentCellNoActivate(1, 0)
                Dim R As Syncfusion.Windows.Forms.Grid.GridRangeInfo
                R = Syncfusion.Windows.Forms.Grid.GridRangeInfo.Row(1)
                newSelections.Add(R)
            End If
            .EndUpdate()
            .Refresh()
            .ReadOnly = True
        End With


        ' With an empty collection no selection is added, so both Edit and Delete are disabled.
        If (newSelections.Count = 0) Then
            Me.SetButtonStatus(False, False)
        Else
            Me.SetButtonStatus(True, True)
        End If

    End Sub

    Private Sub HideColumn(ByVal colNumber As Integer)
        _grid.Cols.Hidden(colNumber) = True
    End Sub

    Private Sub ShowColumn(ByVal colNumber As Integer)
        _grid.Cols.Hidden(colNumber) = False
    End Sub

    ''' <summary>
    ''' Shows or hides the two optional columns and sets the form width to the sum of the visible
    ''' column widths; for example with both shown and no scroll bar the width is 120 + 150 + 100 +
    ''' 130 = 500, and with neither it is 270.
    ''' </summary>
    Private Sub ResizeForm()
        Dim scrollBarWidth As Integer
        ' The vertical scroll bar's width is added only when the grid currently shows one.
        If _grid.VScroll Then
            scrollBarWidth = SystemInformation.VerticalScrollBarWidth
        Else
            scrollBarWidth = 0
        End If

        Dim cycleColWidth As Integer
        If _showCycleColumn Then
            Me.ShowColumn(_COL_CYCLES)
            cycleColWidth = 100
        Else
            Me.HideColumn(_COL_CYCLES)
            cycleColWidth = 0
        End If
        Dim cycleTypesColWidth As Integer
        If _showCycleTypeColumn Then
            Me.ShowColumn(_COL_CYCLE_TYPES)
            cycleTypesColWidth = 130
        Else
            Me.HideColumn(_COL_CYCLE_TYPES)
            cycleTypesColWidth = 0
        End If
        ' The Id and Position widths are read from the grid, while the optional widths are the
        ' constants set just above, matching those InitGrid assigned.
        Me.Width = _grid.ColWidths(_COL_ID) + _grid.ColWidths(_COL_POSITION) + cycleColWidth + cycleTypesColWidth + scrollBarWidth
    End Sub

    Private Sub SetButtonStatus(ByVal enableEdit As Boolean, ByVal enableDelete As Boolean)
        _editButton.Enabled = enableEdit
        _deleteButton.Enabled = enableDelete
    End Sub

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Setting DialogResult closes the modal form; DoModal still returns _edited, not this
            ' result.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            _customRptInstance.ShowHelpTopic(Me, CustomReportPointsHelpTopic.CustomReportPoints, True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new item through CustomRptSettingsDialog and, on OK, applies it to the data and
    ''' appends it to the collection; on Cancel the collection is left untouched.
    ''' </summary>
    Private Sub _addButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addButton.Click
        Try
            Dim dialogButtonPressed As DialogResult

            Dim settingsDialog As New CustomRptSettingsDialog
            Dim customRptConfigXML As String = ""
            Dim newCustomRptSettingsItem As New CustomRptSettingsItem(Nothing)

            'Existing Custom Rpt Ids
            Dim usedCustomRptIds As New ArrayList
            ' Every existing item is passed to the settings dialog, since the new item has none of
            ' their places yet.
            For Each customRptSettingsItem As CustomRptSettingsItem In _customRptSettingsCollection
                usedCustomRptIds.Add(customRptSettingsItem)
            Next

            ' The Settings help topic is shown while the sub-dialog is open and switched back to
            ' the list topic afterwards.
            _customRptInstance.ShowHelpTopic(Me, CustomReportPointsHelpTopic.Settings, False)
            dialogButtonPressed = settingsDialog.DoModal(Me, _customRptInstance, _dataReader, newCustomRptSettingsItem, usedCustomRptIds, "Add Custom Report Point", "")

            If dialogButtonPressed = DialogResult.OK Then

                newCustomRptSettingsItem.UpdateCustomRpt(_dataReader, _dataModifier, customRptConfigXML)

                ' A non-empty config string after the update is shown to the user in
                ' CustomRptErrorDialog, but the item is still added.
                If customRptConfigXML <> "" Then
                    Dim _resultDialog As New CustomRptErrorDialog
                    _resultDialog.DoModal(Me, newCustomRptSettingsItem.Id, customRptConfigXML)
                End If

                ' The item is appended before the grid is rebuilt so the new row appears and cycle
                ' column visibility includes it.
                _customRptSettingsCollection.Add(newCustomRptSettingsItem)
                UpdateGrid()
                _edited = True
            End If

            _customRptInstance.ShowHelpTopic(Me, CustomReportPointsHelpTopic.CustomReportPoints, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _editButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editButton.Click
        Try
            ' Guards against having no current row, which would leave no item to read from the
            ' grid.
            If (_grid.CurrentCell.RowIndex = -1) Then
                Util.EvalMessageBox(_MESSAGE_SELECT_ITEM_TO_EDIT, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim customRptSettingsItem As CustomRptSettingsItem
            ' The item comes from the Tag set by UpdateGrid, so the settings dialog edits the
            ' collection's own item in place.
            customRptSettingsItem = CType(_grid.Item(_grid.CurrentCell.RowIndex, _COL_ID).Tag, CustomRptSettingsItem)

            'Existing Custom Rpt Ids
            Dim usedCustomRptIds As New ArrayList
            For Each customRptSettingsItemTemp As CustomRptSettingsItem In _customRptSettingsCollection
                ' The item being edited is excluded by Id so its own current Id is not counted
                ' among the other items.
                If customRptSettingsItemTemp.Id <> customRptSettingsItem.Id Then
                    usedCustomRptIds.Add(customRptSettingsItemTemp)
                End If
            Next

            Dim dialogButtonPressed As DialogResult
            Dim settingsDialog As New CustomRptSettingsDialog
            Dim customRptConfigXML As String = ""
            ' Unlike adding, editing passes the stored warning message to the settings dialog.
            dialogButtonPressed = settingsDialog.DoModal(Me, _customRptInstance, _dataReader, customRptSettingsItem, usedCustomRptIds, "Edit Custom Report Point [" & customRptSettingsItem.Id & "]", _warningMessage)

            If dialogButtonPressed = DialogResult.OK Then
                customRptSettingsItem.UpdateCustomRpt(_dataReader, _dataModifier, customRptConfigXML)
                If customRptConfigXML <> "" Then
                    Dim _resultDialog As New CustomRptErrorDialog
                    _resultDialog.DoModal(Me, customRptSettingsItem.Id, customRptConfigXML)
                End If
                ' The grid is rebuilt so changed text and column visibility reflect the edited
                ' item.
                UpdateGrid()
                _edited = True
            End If

            _customRptInstance.ShowHelpTopic(Me, CustomReportPointsHelpTopic.CustomReportPoints, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Confirms with the user, then removes the current row's item from the collection before
    ''' removing its data through RemoveCustomRpt, and rebuilds the grid.
    ''' </summary>
    Private Sub _deleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteButton.Click
        Try
            If (_grid.CurrentCell.RowIndex = -1) Then
                Util.EvalMessageBox(_MESSAGE_SELECT_ITEM_TO_DELETE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim customRptId As String
            ' The Id is read from the cell text only to build the confirmation message; the item
            ' itself is taken from the Tag below.
            customRptId = _grid(_grid.CurrentCell.RowIndex, _COL_ID).Text

            Dim deleteMessage As String = _MESSAGE_DELETE_RPT.Replace(_MESSAGE_VARIABLE, customRptId)

            If Util.EvalMessageBox(deleteMessage, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then

                Dim customRptSettingsItem As New CustomRptSettingsItem(Nothing)
                customRptSettingsItem = CType(_grid.Item(_grid.CurrentCell.RowIndex, _COL_ID).Tag, CustomRptSettingsItem)
                _customRptSettingsCollection.Remove(customRptSettingsItem)
                customRptSettingsItem.RemoveCustomRpt(_dataReader, _dataModifier)
                UpdateGrid()
                _edited = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the list help topic whenever the dialog regains focus, for example after a
    ''' sub-dialog closes.
    ''' </summary>
    Private Sub CustomRptListDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            _customRptInstance.ShowHelpTopic(Me, CustomReportPointsHelpTopic.CustomReportPoints, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Forcing column 0 keeps the current cell in the hidden header column, so activating a row
    ''' never puts a visible cell into edit state.
    ''' </summary>
    Private Sub OnGridCurrentCellActivating(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellActivatingEventArgs) Handles _grid.CurrentCellActivating
        Try
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as activation: any move keeps the current cell in column 0 while the row still changes.
    ''' </summary>
    Private Sub OnGridCurrentCellMoving(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs) Handles _grid.CurrentCellMoving
        Try
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' User row resizing is cancelled; row heights come only from the ResizeToFit call in
    ''' UpdateGrid.
    ''' </summary>
    Private Sub _grid_ResizingRows(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingRowsEventArgs) Handles _grid.ResizingRows
        Try
            e.Cancel = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
