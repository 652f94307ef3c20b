' Modal dialog for editing one custom report point settings item. DoModal stores the caller's
' objects in fields, hands the form to the settings item so it can fill and restore the controls,
' and then shows the form. The Friend properties and the grid init and resize methods give the
' controls to code that receives the dialog, such as the settings item's InitDialog,
' RestoreSettingsInDialog, VerifyDialog and GetSettingsFromDialog. OK runs verification, copies
' the values back, checks the on-curve rule and may ask for confirmation before closing. A radio
' button switches between a per-cycle grid and a per-cycle-type grid, and every event handler
' sends exceptions to ExceptionManager.
Option Strict On
Option Explicit On

Imports Solrato.Data.DataManagementBase
Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules
Imports Syncfusion.Windows.Forms.Grid

Friend Class CustomRptSettingsDialog
    Inherits CloseableBaseForm

    ''' <summary>
    ''' These fields are set only in DoModal and read by the OK, help and resize code, so DoModal
    ''' must run before any of them.
    ''' </summary>
    Dim _customRptSettings As CustomRptSettingsItem
    Dim _customRptInstance As CustomReportPoints
    ''' <summary>
    ''' Ids already in use, passed unchanged to VerifyDialog on OK.
    ''' </summary>
    Dim _usedCustomRptIds As ArrayList
    Dim _dataReader As DataReader
    Dim _cycleTypesItemPreviousNextSelectBox As ItemPreviousNextSelectBox
    Dim _cyclesItemPreviousNextSelectBox As ItemPreviousNextSelectBox
    Dim _cycleGridWrapper As Grid.GridWrapper
    Dim _cycleTypeGridWrapper As Grid.GridWrapper
    ''' <summary>
    ''' An empty string means OK closes at once; any other text is shown in an OK/Cancel box whose
    ''' answer becomes the dialog result.
    ''' </summary>
    Dim _warningMessage As String
    ''' <summary>
    ''' Shown when AtLeastOneRptIsOnCurve returns False; the dialog then stays open so the user can
    ''' change the values.
    ''' </summary>
    Private Const _MESSAGE_WRONG_SETTINGS As String = _
    "All report points are out of range with the settings you gave." & vbNewLine & _
    "Give new parameter values."

    ' Columns in the cycle overview
    Private Const _FILE_COL As Integer = 2
    ''' <summary>
    ''' The setup code writes the cycle grid columns in ascending order (checkbox 1, file 2, cycle
    ''' 3, type 4), one per AddColToGridModel call. Changing a number here means changing that order
    ''' too.
    ''' </summary>
    Private Const _CYCLE_CHECKBOX_COL As Integer = 1
    Private Const _CYCLE_COL As Integer = 3
    Private Const _CYCLE_CYCLE_TYPE_COL As Integer = 4


    ' Columns in the cycle type overview
    Private Const _TYPE_CHECKBOX_COL As Integer = 1
    ''' <summary>
    ''' Column numbers for the cycle type grid; column 0 is hidden in InitializeGrid.
    ''' </summary>
    Private Const _TYPE_CYCLE_TYPE_COL As Integer = 2

#Region " Windows Form Designer generated code "

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The control properties expose the controls themselves, and the *Text properties return their
    ''' text with leading and trailing blanks trimmed.
    ''' </summary>
    Friend ReadOnly Property IdTb() As System.Windows.Forms.TextBox
        Get
            Return _idTextBox
        End Get
    End Property

    Friend ReadOnly Property IdText() As String
        Get
            Return _idTextBox.Text.Trim()
        End Get
    End Property

    Friend ReadOnly Property WindowCb() As System.Windows.Forms.ComboBox
        Get
            Return _windowCb
        End Get
    End Property

    Friend ReadOnly Property WindowText() As String
        Get
            Return _windowCb.Text.Trim()
        End Get
    End Property

    Friend ReadOnly Property TimeTb() As System.Windows.Forms.TextBox
        Get
            Return _timeTextBox
        End Get
    End Property

    Friend ReadOnly Property TimeText() As String
        Get
            Return _timeTextBox.Text.Trim()
        End Get
    End Property

    Friend ReadOnly Property BeforeAfterCb() As System.Windows.Forms.ComboBox
        Get
            Return _beforeAfterCb
        End Get
    End Property

    Friend ReadOnly Property PositionCb() As System.Windows.Forms.ComboBox
        Get
            Return _positionCb
        End Get
    End Property

    Friend ReadOnly Property RelativeRptChk() As System.Windows.Forms.CheckBox
        Get
            Return _calculateRelativeChk
        End Get
    End Property

    Friend ReadOnly Property RelativeRptCb() As System.Windows.Forms.ComboBox
        Get
            Return _relativeRptCb
        End Get
    End Property

    Friend ReadOnly Property RelativeRptText() As String
        Get
            Return _relativeRptCb.Text.Trim()
        End Get
    End Property

    Friend ReadOnly Property SelectedCyclesRadioButton() As System.Windows.Forms.RadioButton
        Get
            Return _selectedCyclesRadioButton
        End Get
    End Property

    ''' <summary>
    ''' Returns _allCyclesRadioButton; when that button is checked, the cycle type grid is the one
    ''' shown.
    ''' </summary>
    Friend ReadOnly Property SelectedCycleTypesRadioButton() As System.Windows.Forms.RadioButton
        Get
            Return _allCyclesRadioButton
        End Get
    End Property

    Friend Property CycleTypeGrid() As GridControl
        Get
            Return Me._cycleTypeGrid
        End Get
        Set(ByVal Value As GridControl)
            Me._cycleTypeGrid = Value
        End Set
    End Property

    Friend Property CycleGrid() As GridControl
        Get
            Return Me._cycleGrid
        End Get
        Set(ByVal Value As GridControl)
            Me._cycleGrid = Value
        End Set
    End Property

    Friend Property CycleTypeGridWrapper() As X100.SharedModules.Grid.GridWrapper
        Get
            Return Me._cycleTypeGridWrapper
        End Get
        Set(ByVal Value As X100.SharedModules.Grid.GridWrapper)
            Me._cycleTypeGridWrapper = Value
        End Set
    End Property

    Friend Property CycleGridWrapper() As X100.SharedModules.Grid.GridWrapper
        Get
            Return Me._cycleGridWrapper
        End Get
        Set(ByVal Value As X100.SharedModules.Grid.GridWrapper)
            Me._cycleGridWrapper = Value
        End Set
    End Property

    Friend Property AllCyclesRadioButtonText() As String
        Get
            Return _allCyclesRadioButton.Text
        End Get
        Set(ByVal Value As String)
            _allCyclesRadioButton.Text = Value
        End Set
    End Property

    Friend Property SelectedCyclesRadioButtonText() As String
        Get
            Return _selectedCyclesRadioButton.Text
        End Get
        Set(ByVal Value As String)
            _selectedCyclesRadioButton.Text = Value
        End Set
    End Property

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Returns the ShowDialog result: OK, or the OK/Cancel answer to the warning box, or Cancel
    ''' from the Cancel button.
    ''' </summary>
    Friend Overloads Function DoModal( _
        ByVal parent As Form, _
        ByVal customRptInstance As CustomReportPoints, _
        ByVal dataReader As DataReader, _
        ByVal customRptSettings As CustomRptSettingsItem, _
        ByVal usedCustomRptIds As ArrayList, _
        ByVal windowTitle As String, _
        ByVal warningMessage As String) As DialogResult
        _dataReader = dataReader
        _usedCustomRptIds = usedCustomRptIds
        _customRptSettings = customRptSettings
        _customRptInstance = customRptInstance
        _warningMessage = warningMessage
        StartPosition = FormStartPosition.CenterParent
        Text = windowTitle
        Icon = parent.Icon
        ' InitDialog must come before RestoreSettingsInDialog, and both need _dataReader, which is
        ' stored above.
        _customRptSettings.InitDialog(Me, _dataReader)
        _customRptSettings.RestoreSettingsInDialog(Me)
        ' CheckedChanged fires only when the value changes, so the handler is called by hand. This
        ' makes the relative combo's enabled state match a restored checkbox value.
        _calculateRelativeChk_CheckedChanged(Me._calculateRelativeChk, Nothing)
        Return ShowDialog(parent)

    End Function

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' The dialog closes only when DialogResult is set. If VerifyDialog fails or the on-curve check
    ''' fails, the form stays open.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            If _customRptSettings.VerifyDialog(Me, _dataReader, _usedCustomRptIds) Then
                ' The settings item is updated here, before the on-curve check and the warning, so
                ' it holds the new values even if the dialog later stays open or ends with Cancel.
                _customRptSettings.GetSettingsFromDialog(Me, _dataReader)

                If Not _customRptSettings.AtLeastOneRptIsOnCurve(_dataReader) Then
                    X100.Evaluation.Shared.Util.EvalMessageBox(_MESSAGE_WRONG_SETTINGS, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' Choosing Cancel in the warning box sets DialogResult to Cancel, which closes the
                ' dialog with Cancel, not leaving it open.
                If _warningMessage <> "" Then
                    DialogResult = X100.Evaluation.Shared.Util.EvalMessageBox(_warningMessage, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                Else
                    DialogResult = DialogResult.OK
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' When unchecked, the selection is cleared as well as disabled, so no stale relative point
    ''' stays selected in the disabled combo.
    ''' </summary>
    Private Sub _calculateRelativeChk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _calculateRelativeChk.CheckedChanged
        Try
            If _calculateRelativeChk.Checked Then
                _relativeRptCb.Enabled = True
            Else
                _relativeRptCb.SelectedIndex = -1                 ' deselects the combo
                _relativeRptCb.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' The same topic is requested with True here and with False on every activation of the
            ' form.
            _customRptInstance.ShowHelpTopic(Me, CustomReportPointsHelpTopic.Settings, True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only one grid is visible at a time: checked shows the cycle type grid, unchecked shows the
    ''' cycle grid.
    ''' </summary>
    Private Sub _allCyclesRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _allCyclesRadioButton.CheckedChanged
        Try
            If _allCyclesRadioButton.Checked Then
                _cycleTypeGrid.Visible = True
                _cycleGrid.Visible = False
            Else
                _cycleTypeGrid.Visible = False
                _cycleGrid.Visible = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling ResizingRows stops the user from changing row heights; the cycle type grid
    ''' handler below does the same.
    ''' </summary>
    Private Sub _cycleGrid_ResizingRows(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingRowsEventArgs) Handles _cycleGrid.ResizingRows
        Try
            e.Cancel = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cycleTypeGrid_ResizingRows(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingRowsEventArgs) Handles _cycleTypeGrid.ResizingRows
        Try
            e.Cancel = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the header row (row 0) and column styles of the cycle grid. The type column gets no
    ''' width here, because ResizeCycleGrid later fills it with the remaining space.
    ''' </summary>
    Friend Sub InitCycleGrid()
        If Me._cycleGridWrapper Is Nothing Then
            Me._cycleGridWrapper = New Grid.GridWrapper(Me._cycleGrid, Nothing)
        End If
        ' InitializeGrid replaces the wrapper through its ByRef parameter, so after this call the
        ' field holds the wrapper built there.
        InitializeGrid(Me._cycleGrid, Me._cycleGridWrapper)

        With Me._cycleGrid
            Me._cycleGridWrapper.AddColToGridModel()
            .Item(0, _CYCLE_CHECKBOX_COL).CellValue = "Selected"
            .ColWidths.Item(_CYCLE_CHECKBOX_COL) = 60
            .ColStyles.Item(_CYCLE_CHECKBOX_COL).HorizontalAlignment = GridHorizontalAlignment.Center

            Me._cycleGridWrapper.AddColToGridModel()
            .Item(0, _FILE_COL).CellValue = "File"
            ' This width is replaced by ResizeCycleGrid with 30, or 0 when there is only one
            ' result file.
            .ColWidths.Item(_FILE_COL) = 40
            .ColStyles.Item(_FILE_COL).HorizontalAlignment = GridHorizontalAlignment.Center

            Me._cycleGridWrapper.AddColToGridModel()
            .Item(0, _CYCLE_COL).CellValue = "Cycle #"
            .ColWidths.Item(_CYCLE_COL) = 70
            .ColStyles.Item(_CYCLE_COL).HorizontalAlignment = GridHorizontalAlignment.Center

            Me._cycleGridWrapper.AddColToGridModel()
            .Item(0, _CYCLE_CYCLE_TYPE_COL).CellValue = CustomReportPointConfigSettings.ASPDisplayName
            .ColStyles.Item(_CYCLE_CYCLE_TYPE_COL).HorizontalAlignment = GridHorizontalAlignment.Center

            ' Only the checkbox column stays editable, so the user can tick cycles but not change
            ' the data columns.
            .ColStyles.Item(_FILE_COL).ReadOnly = True
            .ColStyles.Item(_CYCLE_COL).ReadOnly = True
            .ColStyles.Item(_CYCLE_CYCLE_TYPE_COL).ReadOnly = True
        End With

    End Sub

    ''' <summary>
    ''' Same scheme as InitCycleGrid with two columns; ResizeCycleTypeGrid later fits the type
    ''' column into the grid width.
    ''' </summary>
    Friend Sub InitCycleTypeGrid()
        If Me._cycleTypeGridWrapper Is Nothing Then
            Me._cycleTypeGridWrapper = New Grid.GridWrapper(Me._cycleTypeGrid, Nothing)
        End If
        InitializeGrid(Me._cycleTypeGrid, Me._cycleTypeGridWrapper)

        With Me._cycleTypeGrid
            Me._cycleTypeGridWrapper.AddColToGridModel()
            .Item(0, _TYPE_CHECKBOX_COL).CellValue = "Selected"
            .ColWidths.Item(_TYPE_CHECKBOX_COL) = 60
            .ColStyles.Item(_TYPE_CHECKBOX_COL).HorizontalAlignment = GridHorizontalAlignment.Center

            Me._cycleTypeGridWrapper.AddColToGridModel()
            .Item(0, _TYPE_CYCLE_TYPE_COL).CellValue = CustomReportPointConfigSettings.ASPDisplayName
            .ColStyles.Item(_TYPE_CYCLE_TYPE_COL).HorizontalAlignment = GridHorizontalAlignment.Center
            .ColStyles.Item(_TYPE_CYCLE_TYPE_COL).ReadOnly = True
        End With

    End Sub

    ''' <summary>
    ''' Both parameters are ByRef, so the wrapper created here replaces the caller's field. Painting
    ''' is paused between BeginUpdate and EndUpdate while the settings change.
    ''' </summary>
    Private Sub InitializeGrid(ByRef grid As GridControl, ByRef gridWrapper As Grid.GridWrapper)
        grid.BeginUpdate()
        gridWrapper = New Grid.GridWrapper(grid, Nothing)

        gridWrapper.SetMultiColumnSortEnabled(True)

        ' The header cell model is added only if it is missing, so calling this method a second
        ' time on the same grid does not add the key twice.
        If Not grid.CellModels.ContainsKey("ColumnHeaderCell") Then
            grid.CellModels.Add("ColumnHeaderCell", New GridSortColumnHeaderCellModel(grid.Model))
        End If

        grid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        grid.NumberedRowHeaders = False
        grid.DefaultColWidth = 50
        grid.TableStyle.HorizontalAlignment = GridHorizontalAlignment.Center
        ' Column 0 is hidden and ColCount is reset to 0, so the columns added later start at 1 and
        ' match the column constants.
        grid.HideCols.Item(0) = True
        grid.ColCount = 0
        grid.RowCount = 0
        grid.Model.Properties.BackgroundColor = Color.White
        ' With horizontal scrolling disabled, the resize methods must fit every column into the
        ' visible width.
        grid.HScrollBehavior = GridScrollbarMode.Disabled
        grid.VerticalThumbTrack = True
        grid.HorizontalThumbTrack = True
        grid.ActivateCurrentCellBehavior = GridCellActivateAction.None
        grid.AllowSelection = GridSelectionFlags.Row

        ' This replaces the row-only value set just above. The Or further down adds Multiple and
        ' Keyboard, which are already in this set.
        grid.AllowSelection = GridSelectionFlags.Row Or _
                              GridSelectionFlags.Table Or _
                              GridSelectionFlags.Cell Or _
                              GridSelectionFlags.Multiple Or _
                              GridSelectionFlags.Shift Or _
                              GridSelectionFlags.Keyboard Or _
                              GridSelectionFlags.AlphaBlend

        ' Removes only the SelectCells bit and keeps the other controller options.
        grid.ControllerOptions = grid.ControllerOptions And Not GridControllerOptions.SelectCells
        gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        grid.ShowCurrentCellBorderBehavior = GridShowCurrentCellBorder.AlwaysVisible
        ' Allow multi selection
        grid.AllowSelection = grid.AllowSelection Or _
               GridSelectionFlags.Multiple Or _
               GridSelectionFlags.Keyboard

        ' Enable multi row selection
        grid.ListBoxSelectionMode = SelectionMode.MultiExtended
        grid.ListBoxSelectionMode = SelectionMode.MultiExtended
        gridWrapper.ColumnsResizePreventZeroSizeColumns = True
        grid.EndUpdate()

    End Sub

    ''' <summary>
    ''' Must run after InitCycleGrid, since it uses _cycleGridWrapper and the column widths set
    ''' there, and after DoModal has stored _dataReader.
    ''' </summary>
    Friend Sub ResizeCycleGrid()
        Dim vscrollWidth As Integer
        If Me._cycleGrid.VScroll Then
            vscrollWidth = SystemInformation.VerticalScrollBarWidth
        Else
            vscrollWidth = 0
        End If
        ' With fewer than two result files, the file column is sized to 0 and hidden, so its width
        ' drops out of the sum below.
        If _dataReader.NumberOfResultFiles < 2 Then
            Me._cycleGrid.ColWidths.Item(_FILE_COL) = 0
            Me._cycleGridWrapper.HiddenColumn(_FILE_COL, True)
            Me._cycleGridWrapper.ColumnsResizeEnableAutoResizeOnDoubleClick = True
        Else
            Me._cycleGrid.ColWidths.Item(_FILE_COL) = 30
        End If
        ' The type column takes the rest of the width. For example, with width 400, a 17-pixel
        ' scroll bar, checkbox 60, cycle 70 and file 30, it gets 400-17-60-70-30-2 = 221. With one
        ' file it gets 251.
        Me._cycleGrid.ColWidths.Item(_CYCLE_CYCLE_TYPE_COL) = _cycleGrid.Width - vscrollWidth - _
            Me._cycleGrid.ColWidths.Item(_CYCLE_CHECKBOX_COL) - _
            Me._cycleGrid.ColWidths.Item(_CYCLE_COL) - _
            Me._cycleGrid.ColWidths.Item(_FILE_COL) - 2
    End Sub

    Friend Sub ResizeCycleTypeGrid()
        Dim vscrollWidth As Integer
        If Me._cycleTypeGrid.VScroll Then
            vscrollWidth = SystemInformation.VerticalScrollBarWidth
        Else
            vscrollWidth = 0
        End If
        ' Same rule as the cycle grid. For example, with width 300, no scroll bar and checkbox 60,
        ' the type column gets 300-60-0-2 = 238.
        Me._cycleTypeGrid.ColWidths.Item(_TYPE_CYCLE_TYPE_COL) = _cycleTypeGrid.Width - _
            Me._cycleTypeGrid.ColWidths.Item(_TYPE_CHECKBOX_COL) - vscrollWidth - 2
    End Sub

    ''' <summary>
    ''' Runs each time the form gains activation, not only the first time, so the help topic call
    ''' repeats with False each time.
    ''' </summary>
    Private Sub CustomRptSettingsDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            _customRptInstance.ShowHelpTopic(Me, CustomReportPointsHelpTopic.Settings, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

End Class
