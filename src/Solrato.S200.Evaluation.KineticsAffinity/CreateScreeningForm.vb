' Runs a dialog where the user names a screening, picks a curve type, a temperature and a set of
' curve names, and then chooses which of the matching samples to include. OnLoad fills the
' controls as a cascade: curve types, then temperatures for that type, then curve names for both,
' then the Rmax label, then the sample grid. Any change upstream re-runs the rest of the cascade,
' and _ignoreComboBoxEvents keeps the controls' own change events from starting a second cascade
' midway. Per-sample state lives in _sampleRows, and the grid is always rebuilt from it. Grid
' events map a grid row back to its SampleRow with GetSampleRow. The caller must set
' ScreeningDataProviderFacade and ScreeningSetup before the form loads, and on Create the choices
' are written into ScreeningSetup.
Imports System.Globalization
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.NavigationTree
Imports System.Text
Imports Solrato.Data.EvaluationDataManagement
Imports System.ComponentModel
Imports Solrato.S200.Evaluation.Shared

Friend Class CreateScreeningForm

    ''' <summary>
    ''' Column 1 is never shown: CurrentCellActivating and CurrentCellMoving park the current cell
    ''' here, so that no visible cell other than the checkbox becomes current.
    ''' </summary>
    Private Const _HIDDEN_COLUMN As Integer = 1
    Private Const _INCLUDED_COLUMN As Integer = 2
    Private Const _SAMPLE_NAME_COLUMN As Integer = 3
    Private Const _LIGAND_COLUMN As Integer = 4
    Private Const _CURVE_NAME_COLUMN As Integer = 5
    Private Const _FILE_NUMBER_COLUMN As Integer = 6
    ''' <summary>
    ''' Equals the last column index because column 0 is the grid's row-header column, so the data
    ''' columns run from 1 to 6.
    ''' </summary>
    Private Const _COLUMN_COUNT As Integer = 6
    Private Const _CURVE_NAME_COLUMN_MINIMUM_WIDTH As Integer = 20
    Private Const _COLUMN_PADDING As Integer = 15

    ''' <summary>
    ''' These menu texts double as identifiers: _contextMenu_IncludeExcludeSamples_Click decides
    ''' what to do by comparing the clicked item's Text with them, so changing a caption changes
    ''' behaviour.
    ''' </summary>
    Private Const _INCLUDE_SAMPLES As String = "Check"
    Private Const _EXCLUDE_SAMPLES As String = "Uncheck"
    Private Const _SEPARATOR As String = "-"

    ''' <summary>
    ''' A sample as listed in the grid, plus the user's include choice and whether its grid row is
    ''' selected. New rows start included and unselected.
    ''' </summary>
    Public Class SampleRow
        Inherits SampleItem

        Public Sub New(ByVal fileNumber As Integer, ByVal sampleName As String, ByVal ligandName As String, _
                       ByVal curveNameCombination As CurveNameCombination)
            MyBase.New(fileNumber, sampleName, ligandName, curveNameCombination)
            Included = True
            Selected = False
        End Sub

        Public Property Included() As Boolean
        Public Property Selected() As Boolean
    End Class

    ''' <summary>
    ''' Set while the grid is being filled programmatically, so that the checkbox and selection
    ''' events raised by that filling do not rewrite the Included and Selected flags.
    ''' </summary>
    Private _ignoreGridEvents As Boolean
    ''' <summary>
    ''' Re-entrancy guard shared by the curve, temperature, curve-name and multiple-Rmax handlers.
    ''' While it is set, their change events return at once instead of reloading the cascade again.
    ''' </summary>
    Private _ignoreComboBoxEvents As Boolean
    ''' <summary>
    ''' The source of truth for the grid. After a header sort this becomes a lazy ordered query over
    ''' the previous sequence. Enumerating it still yields the same SampleRow instances, so flags
    ''' set on them persist.
    ''' </summary>
    Private _sampleRows As IEnumerable(Of SampleRow)
    ''' <summary>
    ''' Signed column index of the current sort: positive means ascending, negative means
    ''' descending, Nothing means no sort yet. For example, clicking column 3 gives 3, clicking it
    ''' again gives -3, and then clicking column 5 gives 5.
    ''' </summary>
    Private _sortColumn As Integer? = Nothing

    Public Property ScreeningDataProviderFacade() As ScreeningDataProviderFacade
    Public Property ScreeningSetup() As ScreeningSetup

#Region "Form handling"
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Buttons are enabled only after the data is loaded, because EnableButtons reads
        ' _sampleRows and the curve-name list.
        LoadDataIntoForm()
        EnableButtons()
    End Sub

    Private Shared Sub InitGridSettings(ByVal grid As GridControl)
        Dim gridWrapper = New Solrato.X100.SharedModules.Grid.GridWrapper(grid, Nothing)
        gridWrapper.RemoveYellowishColorToneInHeaders()
        gridWrapper.AddCopyPasteMenu(grid.ContextMenu, True, False, False, False, True)
        gridWrapper.ColumnsResizePreventZeroSizeColumns = True

        grid.Model.Properties.BackgroundColor = Color.White
        grid.DefaultRowHeight += 2
        grid.BorderStyle = BorderStyle.FixedSingle
        grid.NumberedColHeaders = False
        ' _HIDDEN_COLUMN - 1 is column 0, the row-header column; column 1 itself is hidden later
        ' in LoadDataIntoGrid.
        grid.Cols.Hidden(_HIDDEN_COLUMN - 1) = True
        ' The grid is used for display and selection only, so there is no undo history to record.
        grid.CommandStack.Enabled = False
        grid.SelectCellsMouseButtonsMask = MouseButtons.Left
        grid.VerticalThumbTrack = True
        grid.HorizontalThumbTrack = True
        grid.ActivateCurrentCellBehavior = GridCellActivateAction.None
        grid.ControllerOptions = grid.ControllerOptions And Not GridControllerOptions.OleDropTarget

        'disable cell dragging
        grid.AllowDragSelectedCols = False
        grid.AllowDragSelectedRows = False
        grid.AllowDrop = False
        grid.WantTabKey = False
        grid.ListBoxSelectionMode = SelectionMode.MultiExtended
        grid.AllowSelection = CType(253, GridSelectionFlags)

        'show sort buttons in column header
        grid.CellModels.Add("SortColumnHeader", New GridSortColumnHeaderCellModel(grid.Model))
    End Sub

    ''' <summary>
    ''' Writes every SampleRow into grid rows 1..n in the current order of _sampleRows. The grid
    ''' selection is rebuilt from each row's Selected flag, so a selection follows its samples after
    ''' a re-sort. Callers wrap this in _ignoreGridEvents so that setting cells and selections does
    ''' not feed back into the flags.
    ''' </summary>
    Private Sub PopulateGrid()
        Me._samplesGrid.Selections.Clear()
        Me._samplesGrid.RowCount = Me._sampleRows.Count()
        ' The file column only matters when several result files are loaded; otherwise every row
        ' would show the same number.
        Me._samplesGrid.Cols.Hidden(_FILE_NUMBER_COLUMN) = Not KinAffSettings.MoreThanOneResultFile
        For rowIndex = 1 To Me._sampleRows.Count
            Dim sampleRow = Me._sampleRows.ElementAtOrDefault(rowIndex - 1)
            Me._samplesGrid.RowStyles(rowIndex).VerticalAlignment = CType(1, GridVerticalAlignment)
            Me._samplesGrid(rowIndex, _INCLUDED_COLUMN).CellValue = If(sampleRow.Included, GridCheckBoxCellInfo.Default.CheckedValue, GridCheckBoxCellInfo.Default.UncheckedValue)
            Me._samplesGrid(rowIndex, _SAMPLE_NAME_COLUMN).CellValue = sampleRow.SampleName
            ' An empty or missing ligand shows as "N/A". The raw value goes into the Tag so that
            ' GetSampleRow can match it exactly, including Nothing.
            Me._samplesGrid(rowIndex, _LIGAND_COLUMN).CellValue = If(Not String.IsNullOrEmpty(sampleRow.LigandName), sampleRow.LigandName, "N/A")
            Me._samplesGrid(rowIndex, _LIGAND_COLUMN).Tag = sampleRow.LigandName
            Me._samplesGrid(rowIndex, _CURVE_NAME_COLUMN).CellValue = sampleRow.CurveNameCombination.CombinedValue
            Me._samplesGrid(rowIndex, _FILE_NUMBER_COLUMN).CellValue = sampleRow.FileNumber

            If sampleRow.Selected Then
                Me._samplesGrid.Selections.Add(GridRangeInfo.Row(rowIndex))
            End If

            ' This runs once per row, re-fitting the curve column to all its contents each time.
            ResizeCurveNameColumn()
        Next
    End Sub

    Private Sub LoadDataIntoForm()
        Me._nameTextBox.Text = Me.ScreeningSetup.Name
        ' Clearing items and selecting the first entry in each list raises the change handlers.
        ' The flag makes them return, so the sequence below runs exactly once and in dependency
        ' order: temperatures need the curve type, curve names need both, and Rmax and the samples
        ' need the checked curve names.
        Me._ignoreComboBoxEvents = True
        Try
            LoadCurves()
            LoadTemperatures()
            LoadCurveNames()
            LoadRmax()
            LoadDataIntoGrid()
        Finally
            Me._ignoreComboBoxEvents = False
        End Try
    End Sub

    Private Sub LoadCurves()
        ' Fills the curve-type list and selects its first entry. GetSelectedCurveType parses the
        ' selected text back into a CurveType.
        Dim curves = Me.ScreeningDataProviderFacade.GetCurveTypes()

        Me._curveComboBox.BeginUpdate()
        Me._curveComboBox.Items.Clear()
        Me._curveComboBox.Items.AddRange(curves)
        SelectFirstItemInComboBox(Me._curveComboBox)
        Me._curveComboBox.EndUpdate()
    End Sub

    Private Sub LoadTemperatures()
        ' The temperatures offered depend only on the currently selected curve type, so LoadCurves
        ' must run first.
        Dim temperatures = Me.ScreeningDataProviderFacade.GetTemperatures(Nothing, Nothing, Nothing, GetSelectedCurveType())

        Me._temperatureComboBox.BeginUpdate()
        Me._temperatureComboBox.Items.Clear()
        Me._temperatureComboBox.Items.AddRange(temperatures)
        SelectFirstItemInComboBox(Me._temperatureComboBox)
        Me._temperatureComboBox.EndUpdate()
    End Sub

    Private Sub LoadCurveNames()
        Me._curveNameListBox.BeginUpdate()
        Try
            Me._curveNameListBox.Items.Clear()
            ' Every curve name for the chosen temperature and curve type is listed and checked by
            ' default. SetItemCheckState raises ItemCheck, which each caller suppresses through
            ' _ignoreComboBoxEvents.
            Dim curveNames = Me.ScreeningDataProviderFacade.GetCurveNames(Nothing, GetSelectedTemperature(), Nothing, GetSelectedCurveType())
            Me._curveNameListBox.Items.AddRange(curveNames)

            For index As Integer = 0 To curveNames.Length - 1
                Me._curveNameListBox.SetItemCheckState(index, CheckState.Checked)
            Next

        Finally
            Me._curveNameListBox.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one line per checked curve name. With names A and B the label reads "Rmax 1: A" and
    ''' "Rmax 2: B"; with only A it reads "Rmax: A"; with none it is empty. The optional e supplies
    ''' the pending check state during ItemCheck.
    ''' </summary>
    Private Sub LoadRmax(Optional ByVal e As ItemCheckEventArgs = Nothing)
        Dim result As New StringBuilder
        Dim curveNames = GetSelectedCurveNames(e)

        For i = 0 To curveNames.Length - 1
            Dim number As String
            If curveNames.Length <= 1 Then
                number = String.Empty
            Else
                number = " " & (i + 1)
            End If

            result.AppendLine(String.Format("Rmax{0}: {1}", number, curveNames(i)))
        Next

        Me._rmaxLabel.Text = result.ToString()
    End Sub


    ''' <summary>
    ''' Replaces _sampleRows with a fresh query result. Every row becomes included and unselected
    ''' again, so earlier include choices and any header sort order are dropped. The query depends
    ''' on the multiple-Rmax flag, the checked curve names, the temperature and the curve type.
    ''' </summary>
    Private Sub LoadSamples(Optional ByVal e As ItemCheckEventArgs = Nothing)
        Me._sampleRows = (From sample In Me.ScreeningDataProviderFacade.GetSampleNames(Me._multipleRmaxCheckBox.Checked, GetSelectedCurveNames(e), Nothing, GetSelectedTemperature(), Nothing, GetSelectedCurveType())
             Select New SampleRow(sample.FileNumber, sample.SampleName, sample.LigandName, sample.CurveNameCombination)).ToArray()
        UpdateGrid()
    End Sub

#End Region

#Region "Form private methods"
    ''' <summary>
    ''' Redraws the grid from _sampleRows with grid events suppressed. It then refreshes the button
    ''' states, since the Included and Selected flags may have changed.
    ''' </summary>
    Private Sub UpdateGrid()
        Me._samplesGrid.BeginUpdate()
        Me._ignoreGridEvents = True
        Try
            PopulateGrid()
        Finally
            Me._samplesGrid.EndUpdate()
            ' Refresh follows EndUpdate so that the redraw deferred by BeginUpdate actually
            ' happens.
            Me._samplesGrid.Refresh()
            Me._ignoreGridEvents = False
        End Try

        EnableButtons()
    End Sub

    Private Sub LoadDataIntoGrid()
        ' The context menu is added to components so that it is disposed together with the form.
        Me._samplesGrid.ContextMenu = New ContextMenu()
        If Me.components Is Nothing Then
            Me.components = New System.ComponentModel.Container()
        End If
        Me.components.Add(Me._samplesGrid.ContextMenu)
        Me._samplesGrid.ContextMenu.MenuItems.Add(_INCLUDE_SAMPLES, AddressOf _contextMenu_IncludeExcludeSamples_Click)
        Me._samplesGrid.ContextMenu.MenuItems.Add(_EXCLUDE_SAMPLES, AddressOf _contextMenu_IncludeExcludeSamples_Click)
        Me._samplesGrid.ContextMenu.MenuItems.Add(_SEPARATOR)

        Me._samplesGrid.BeginUpdate()
        Me._ignoreGridEvents = True
        Try
            ' One-time setup of the grid: settings, columns, headers and cell types, then the
            ' first sample load and the column widths. It all runs inside BeginUpdate with grid
            ' events suppressed.
            InitGridSettings(Me._samplesGrid)

            Me._samplesGrid.ColCount = _COLUMN_COUNT
            Me._samplesGrid.Cols.Hidden(_HIDDEN_COLUMN) = True
            Me._samplesGrid(0, _INCLUDED_COLUMN).Text = "Include"
            ' Only this column holds editable cells; the redirect in the current-cell handlers
            ' keeps every other column read-only.
            Me._samplesGrid.ColStyles(_INCLUDED_COLUMN).CellType = "CheckBox"
            Me._samplesGrid.ColStyles(_INCLUDED_COLUMN).HorizontalAlignment = GridHorizontalAlignment.Center
            Me._samplesGrid(0, _SAMPLE_NAME_COLUMN).Text = "Sample"
            Me._samplesGrid.ColStyles(_SAMPLE_NAME_COLUMN).CellType = "Static"
            Me._samplesGrid(0, _LIGAND_COLUMN).Text = "Ligand"
            Me._samplesGrid.ColStyles(_LIGAND_COLUMN).CellType = "Static"
            Me._samplesGrid(0, _CURVE_NAME_COLUMN).Text = "Curve"
            Me._samplesGrid.ColStyles(_CURVE_NAME_COLUMN).CellType = "Static"
            Me._samplesGrid(0, _FILE_NUMBER_COLUMN).Text = "File"
            Me._samplesGrid.ColStyles(_FILE_NUMBER_COLUMN).CellType = "Static"
            Me._samplesGrid.ColStyles(_FILE_NUMBER_COLUMN).HorizontalAlignment = GridHorizontalAlignment.Center

            LoadSamples()
            ' Each column is fitted to its content and header, then padded, then given a floor. A
            ' fitted sample column of 40 pixels becomes 55 and is then raised to 125; a fitted
            ' curve column of 3 pixels becomes 18 and is raised to 20.
            Me._samplesGrid.ColWidths.ResizeToFit(GridRangeInfo.Table(), GridResizeToFitOptions.IncludeHeaders)

            For col = 1 To _COLUMN_COUNT
                Me._samplesGrid.ColWidths(col) += _COLUMN_PADDING
            Next

            If Me._samplesGrid.ColWidths(_SAMPLE_NAME_COLUMN) < 125 Then
                Me._samplesGrid.ColWidths(_SAMPLE_NAME_COLUMN) = 125
            End If
            If Me._samplesGrid.ColWidths(_LIGAND_COLUMN) < 125 Then
                Me._samplesGrid.ColWidths(_LIGAND_COLUMN) = 125
            End If
            If Me._samplesGrid.ColWidths(_CURVE_NAME_COLUMN) < _CURVE_NAME_COLUMN_MINIMUM_WIDTH Then
                Me._samplesGrid.ColWidths(_CURVE_NAME_COLUMN) = _CURVE_NAME_COLUMN_MINIMUM_WIDTH
            End If
        Finally
            Me._samplesGrid.EndUpdate()
            Me._samplesGrid.Refresh()
            Me._ignoreGridEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Re-fits only the curve column, with the same padding and 20-pixel floor as LoadDataIntoGrid,
    ''' because curve-name combinations change whenever samples are reloaded.
    ''' </summary>
    Private Sub ResizeCurveNameColumn()
        Me._samplesGrid.ColWidths.ResizeToFit(GridRangeInfo.Col(_CURVE_NAME_COLUMN), GridResizeToFitOptions.IncludeHeaders)
        Me._samplesGrid.ColWidths(_CURVE_NAME_COLUMN) += _COLUMN_PADDING

        If Me._samplesGrid.ColWidths(_CURVE_NAME_COLUMN) < _CURVE_NAME_COLUMN_MINIMUM_WIDTH Then
            Me._samplesGrid.ColWidths(_CURVE_NAME_COLUMN) = _CURVE_NAME_COLUMN_MINIMUM_WIDTH
        End If
    End Sub

    ''' <summary>
    ''' With no items, nothing is selected and SelectedItem stays Nothing, which
    ''' ValidateScreeningSetupData reports. The box is enabled only when there is a real choice,
    ''' that is, two or more items.
    ''' </summary>
    Private Shared Sub SelectFirstItemInComboBox(ByRef cb As ComboBox)
        If cb.Items.Count > 0 Then
            cb.SelectedIndex = 0
        End If
        cb.Enabled = cb.Items.Count > 1
    End Sub

    ''' <summary>
    ''' Reads back the four values that identify a sample from grid row rowIndex. The ligand comes
    ''' from the cell Tag rather than its text, so that "N/A" is never compared against a real
    ''' ligand name.
    ''' </summary>
    Private Function GetSampleRow(ByVal rowIndex As Integer) As SampleRow
        Dim fileNumber As Integer = CInt(Me._samplesGrid(rowIndex, _FILE_NUMBER_COLUMN).CellValue)
        Dim sampleName As String = Me._samplesGrid(rowIndex, _SAMPLE_NAME_COLUMN).Text
        Dim ligandName As String = CStr(Me._samplesGrid(rowIndex, _LIGAND_COLUMN).Tag)
        Dim curveName As String = Me._samplesGrid(rowIndex, _CURVE_NAME_COLUMN).Text

        Return GetSampleRow(fileNumber, sampleName, ligandName, curveName)
    End Function

    Private Function GetSampleRow(ByVal fileNumber As Integer, ByVal sampleName As String, ByVal ligandName As String, ByVal curveName As String) As SampleRow
        ' Uses ordinal comparison on all three strings together with the file number. First throws
        ' InvalidOperationException if no row matches, and if two rows carry identical values the
        ' earlier one is always returned.
        Return Me._sampleRows.First(Function(s) s.FileNumber = fileNumber AndAlso _
                                                String.Equals(s.SampleName, sampleName, StringComparison.Ordinal) AndAlso _
                                                String.Equals(s.LigandName, ligandName, StringComparison.Ordinal) AndAlso _
                                                String.Equals(s.CurveNameCombination.CombinedValue, curveName, StringComparison.Ordinal))
    End Function

    Private Sub EnableButtons()
        ' Include/Exclude Selected need a selection, and Create needs at least one included
        ' sample. The multiple-Rmax option is offered only when there are at least two curve
        ' names.
        Dim containAtLeastOneSelection = Me._sampleRows.Any(Function(s) s.Selected)
        Me._multipleRmaxCheckBox.Enabled = Me._curveNameListBox.Items.Count > 1
        Me._includeSelectedButton.Enabled = containAtLeastOneSelection
        Me._excludeSelectedButton.Enabled = containAtLeastOneSelection
        Me._createButton.Enabled = Me._sampleRows.Any(Function(s) s.Included)
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which shows one message and
    ''' returns False. The order is curve type, temperature, non-empty sample list, name validity,
    ''' and at least one included sample.
    ''' </summary>
    Private Function ValidateScreeningSetupData() As Boolean
        If Me._curveComboBox.SelectedItem Is Nothing Then
            Util.EvalMessageBox("Curve type is not selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If Me._temperatureComboBox.SelectedItem Is Nothing Then
            Util.EvalMessageBox("Temperature is not selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If Me._sampleRows.Count = 0 Then
            Util.EvalMessageBox("No matching samples found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If Not Util.ValidateItemName("Name", Me._nameTextBox, Me.ScreeningDataProviderFacade) Then
            Return False
        End If
        If Not Me._sampleRows.Any(Function(s) s.Included) Then
            Util.EvalMessageBox("No samples included", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Turns the selected text back into a CurveType. No selection or unrecognised text makes
    ''' Enum.Parse throw an ArgumentException (ArgumentNullException derives from it), and the
    ''' result falls back to Diffusion.
    ''' </summary>
    Private Function GetSelectedCurveType() As CurveType
        Dim selectedCurveString As String
        Dim selectedCurveType As CurveType

        selectedCurveString = CStr(Me._curveComboBox.SelectedItem)

        Try
            selectedCurveType = CType([Enum].Parse(GetType(CurveType), selectedCurveString), CurveType)
        Catch ex As ArgumentException
            selectedCurveType = CurveType.Diffusion
        End Try

        Return selectedCurveType

    End Function

    ''' <summary>
    ''' Parses the selected temperature with the current culture, so "25" gives 25. No selection or
    ''' text that does not parse gives 0, and that 0 is then passed to the data queries.
    ''' </summary>
    Private Function GetSelectedTemperature() As Integer
        Dim selectedValue As String
        Dim intValue As Integer = 0

        selectedValue = CStr(Me._temperatureComboBox.SelectedItem)

        If Integer.TryParse(selectedValue, NumberStyles.Any, NumberFormatInfo.CurrentInfo, intValue) Then
            Return intValue
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the checked curve names in list order. During ItemCheck the list still reports the
    ''' old state of the item being toggled, so for index e.Index the pending e.NewValue is used
    ''' instead. For example, with A and B checked and the user checking C, the result is A, B, C
    ''' even though GetItemChecked(2) is still False.
    ''' </summary>
    Private Function GetSelectedCurveNames(Optional ByVal e As ItemCheckEventArgs = Nothing) As String()
        Dim selectedCurveNames As List(Of String) = New List(Of String)

        For i = 0 To Me._curveNameListBox.Items.Count - 1
            'If item is currently being checked and it's checked, 
            'or item is not being checked and currently already checked
            If If(e Is Nothing OrElse e.Index <> i, Me._curveNameListBox.GetItemChecked(i), e.NewValue = CheckState.Checked) Then
                selectedCurveNames.Add(Me._curveNameListBox.Items(i).ToString())
            End If
        Next

        Return selectedCurveNames.ToArray()
    End Function

#End Region

#Region "Form event handlers"

    ''' <summary>
    ''' Redirects any attempt to make a non-checkbox cell current onto the hidden column, so that no
    ''' visible cell except the include checkbox can be activated.
    ''' </summary>
    Private Sub _samplesGrid_CurrentCellActivating(ByVal sender As System.Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellActivatingEventArgs) Handles _samplesGrid.CurrentCellActivating
        Try
            If Me._ignoreGridEvents Then
                Return
            End If
            'Don't want the current cell to be editable in our grid
            If e.ColIndex <> _INCLUDED_COLUMN Then
                e.ColIndex = _HIDDEN_COLUMN
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same redirect as CurrentCellActivating, applied when the current cell moves, for example by
    ''' keyboard navigation.
    ''' </summary>
    Private Sub _samplesGrid_CurrentCellMoving(ByVal sender As System.Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs) Handles _samplesGrid.CurrentCellMoving
        Try
            If Me._ignoreGridEvents Then
                Return
            End If
            'Don't want the current cell to be editable in our grid
            If e.ColIndex <> _INCLUDED_COLUMN Then
                e.ColIndex = _HIDDEN_COLUMN
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every Selected flag from the grid's current selection: all flags are cleared, then
    ''' set for each selected row. This keeps selections correct across re-sorts and drives the
    ''' Include/Exclude Selected buttons.
    ''' </summary>
    Private Sub _samplesGrid_SelectionChanged(ByVal sender As System.Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _samplesGrid.SelectionChanged
        Try
            If Me._ignoreGridEvents Then
                Return
            End If

            For Each s In Me._sampleRows
                s.Selected = False
            Next

            For Each r As GridRangeInfo In Me._samplesGrid.Selections.GetSelectedRows(True, False)
                For i = r.Top To r.Bottom
                    ' Row 0 is the header row and has no SampleRow behind it.
                    If i > 0 Then
                        GetSampleRow(i).Selected = True
                    End If
                Next
            Next
            EnableButtons()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The flag is toggled rather than read from the cell, so each click flips the matching
    ''' SampleRow's Included state once.
    ''' </summary>
    Private Sub _samplesGrid_CheckBoxClick(ByVal sender As System.Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles _samplesGrid.CheckBoxClick
        Try
            If Me._ignoreGridEvents Then
                Return
            End If

            Dim sampleRow = GetSampleRow(e.RowIndex)
            sampleRow.Included = Not sampleRow.Included
            EnableButtons()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marking the event handled stops the Delete key from clearing cell contents.
    ''' </summary>
    Private Sub _samplesGrid_CurrentCellDeleting(ByVal sender As System.Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridClearingCellsEventArgs) Handles _samplesGrid.ClearingCells
        Try
            If Me._ignoreGridEvents Then
                Return
            End If

            'Don't want the current cell to be editable in our grid
            e.Handled = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A click on the header row sorts _sampleRows by that column and redraws the grid. Clicks on
    ''' data rows are ignored here.
    ''' </summary>
    Private Sub _samplesGrid_CellClick(ByVal sender As System.Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles _samplesGrid.CellClick
        Try
            If e.RowIndex <> 0 Then
                Return
            End If

            ' Every header cell is reset to a plain header, so that only the sorted column shows
            ' the sort-header cell type.
            For c = 1 To _samplesGrid.ColCount
                Me._samplesGrid(0, c).CellType = "Header"
            Next

            If Me._sortColumn.HasValue AndAlso System.Math.Abs(Me._sortColumn.Value) = e.ColIndex Then
                'Clicked the same header as last time, change sort direction. 
                Me._sortColumn = -Me._sortColumn.Value
            Else
                'Clicked on a new header, start with an ascending sorting order
                Me._sortColumn = New Integer?(e.ColIndex)
            End If

            Dim columnIndexForSorting As Integer = System.Math.Abs(Me._sortColumn.Value)
            Me._samplesGrid(0, columnIndexForSorting).CellType = "SortColumnHeader"

            Dim columnSelector As Func(Of SampleRow, String)
            ' Sort keys are strings. File numbers are right-aligned to width 10 so that string
            ' order matches numeric order for non-negative values: "         2" sorts before "
            ' 10". Columns not listed, such as Include, give an empty key, so the OrderBy leaves
            ' their order unchanged.
            columnSelector = Function(s)
                                 Select Case e.ColIndex
                                     Case _FILE_NUMBER_COLUMN
                                         Return String.Format(NumberFormatInfo.CurrentInfo, "{0,10}", s.FileNumber)
                                     Case _SAMPLE_NAME_COLUMN
                                         Return s.SampleName
                                     Case _LIGAND_COLUMN
                                         Return s.LigandName
                                     Case _CURVE_NAME_COLUMN
                                         Return s.CurveNameCombination.CombinedValue
                                     Case Else
                                         Return String.Empty
                                 End Select
                             End Function

            Dim sortingOrder As ListSortDirection
            If Me._sortColumn.Value > 0 Then
                sortingOrder = ListSortDirection.Ascending
                Me._sampleRows = Me._sampleRows.OrderBy(columnSelector)
            Else
                sortingOrder = ListSortDirection.Descending
                Me._sampleRows = Me._sampleRows.OrderByDescending(columnSelector)
            End If
            ' The direction is stored in the header cell's Tag next to its SortColumnHeader cell
            ' type.
            Me._samplesGrid(0, columnIndexForSorting).Tag = sortingOrder

            ' UpdateGrid rebuilds the rows in the new order and restores the selection from the
            ' Selected flags.
            UpdateGrid()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Handles both context-menu items and tells them apart by caption. The separator item has no
    ''' handler.
    ''' </summary>
    Private Sub _contextMenu_IncludeExcludeSamples_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim includeSamples As Boolean

            Select Case CType(sender, MenuItem).Text
                Case _INCLUDE_SAMPLES
                    includeSamples = True
                Case _EXCLUDE_SAMPLES
                    includeSamples = False
            End Select

            ' Only rows flagged Selected by the SelectionChanged handler are changed.
            For Each sampleRow In Me._sampleRows
                If sampleRow.Selected Then
                    sampleRow.Included = includeSamples
                End If
            Next

            UpdateGrid()
            EnableButtons()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks every selected sample as included. UpdateGrid then redraws the checkboxes and
    ''' recomputes the button states.
    ''' </summary>
    Private Sub _includeSelectedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _includeSelectedButton.Click
        Try
            For Each sampleRow In Me._sampleRows
                If sampleRow.Selected Then
                    sampleRow.Included = True
                End If
            Next
            UpdateGrid()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks every selected sample as excluded. This can disable Create if no included sample
    ''' remains.
    ''' </summary>
    Private Sub _excludeSelectedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _excludeSelectedButton.Click
        Try
            For Each sampleRow In Me._sampleRows
                If sampleRow.Selected Then
                    sampleRow.Included = False
                End If
            Next
            UpdateGrid()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Includes every sample regardless of selection.
    ''' </summary>
    Private Sub _includeAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _includeAllButton.Click
        Try
            For Each sampleRow In Me._sampleRows
                sampleRow.Included = True
            Next
            UpdateGrid()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Excludes every sample, which always leaves Create disabled until something is included
    ''' again.
    ''' </summary>
    Private Sub _excludeAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _excludeAllButton.Click
        Try
            For Each sampleRow In Me._sampleRows
                sampleRow.Included = False
            Next
            UpdateGrid()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ScreeningCreate)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the dialog's choices into ScreeningSetup only after validation passes. Setting
    ''' DialogResult then closes the dialog when it is shown modally.
    ''' </summary>
    Private Sub _createButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _createButton.Click
        Try
            Dim isValid As Boolean = ValidateScreeningSetupData()
            If Not isValid Then
                Return
            End If
            ' The name is stored trimmed.
            Me.ScreeningSetup.Name = Me._nameTextBox.Text.Trim()
            Me.ScreeningSetup.CurveType = GetSelectedCurveType()
            Me.ScreeningSetup.Temperature = GetSelectedTemperature()
            ' Included samples are stored as whole SampleRow objects, while excluded samples are
            ' stored only by sample name.
            Me.ScreeningSetup.SamplesIncluded = Me._sampleRows.Where(Function(s) s.Included).Select(Function(s) s).ToArray()
            Me.ScreeningSetup.SamplesExcluded = Me._sampleRows.Where(Function(s) Not s.Included).Select(Function(s) s.SampleName).ToArray()
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A new curve type invalidates everything below it, so temperatures, curve names, Rmax and
    ''' samples reload in that order. The flag keeps the reloads' own change events from running
    ''' this chain again.
    ''' </summary>
    Private Sub _curveComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _curveComboBox.SelectedIndexChanged
        Try
            If Me._ignoreComboBoxEvents Then
                Return
            End If

            Me._ignoreComboBoxEvents = True
            Try
                LoadTemperatures()
                LoadCurveNames()
                LoadRmax()
                LoadSamples()
            Finally
                Me._ignoreComboBoxEvents = False
            End Try
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A new temperature keeps the curve type but reloads the curve names and everything that
    ''' depends on them.
    ''' </summary>
    Private Sub _temperatureComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _temperatureComboBox.SelectedIndexChanged
        Try
            If Me._ignoreComboBoxEvents Then
                Return
            End If

            Me._ignoreComboBoxEvents = True
            Try
                LoadCurveNames()
                LoadRmax()
                LoadSamples()
            Finally
                Me._ignoreComboBoxEvents = False
            End Try
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so e is passed on so that Rmax and the
    ''' sample query see the new state. Reloading samples resets every include choice.
    ''' </summary>
    Private Sub _curveNameListBox_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles _curveNameListBox.ItemCheck
        If Me._ignoreComboBoxEvents Then
            Return
        End If

        Me._ignoreComboBoxEvents = True
        Try
            LoadRmax(e)
            LoadSamples(e)
        Finally
            Me._ignoreComboBoxEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' The Rmax label is shown only in multiple-Rmax mode, and the sample query depends on this
    ''' flag, so the samples reload as well.
    ''' </summary>
    Private Sub _multipleRmaxCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _multipleRmaxCheckBox.CheckedChanged
        If Me._ignoreComboBoxEvents Then
            Return
        End If

        Me._ignoreComboBoxEvents = True
        Try
            Me._rmaxLabel.Visible = Me._multipleRmaxCheckBox.Checked
            LoadSamples()
        Finally
            Me._ignoreComboBoxEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the selection on focus loss means the keyboard cannot toggle a highlighted item's
    ''' checkbox without the user first selecting it again.
    ''' </summary>
    Private Sub _curveNameListBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _curveNameListBox.LostFocus
        If Me._ignoreComboBoxEvents Then
            Return
        End If

        Me._ignoreComboBoxEvents = True
        Try
            'So user can't mess with the state of the checkboxes by accident using keyboard. 
            Me._curveNameListBox.SelectedIndices.Clear()
        Finally
            Me._ignoreComboBoxEvents = False
        End Try
    End Sub
End Class
