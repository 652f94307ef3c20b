' Builds and fills the bar-chart form's grids, the response-type combo box and its context and
' tool menus. InitializeBarChartSettings fills the curve grid, the cycle grid, the report-point
' grid and then the combo, in that order. The order matters because FillCycleGrid reads the curve
' grid's selection. Each Fill method clears its color dictionaries in Settings and gives each row
' or key a color. It then restores the selection saved in Settings, or a default one. When update
' is True, it first drops saved selections that no longer match any row. The menu handlers pass
' _selectedRowsTag to _barChartInstance and show any exception through ExceptionManager.
Imports System.Globalization
Imports Solrato.Utils
Imports Solrato.ExceptionManagement
Imports Solrato.ApplicationFramework
Imports Solrato.ApplicationFramework.Command
Imports Solrato.X100.SharedModules.InfoPanel
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Evaluation.Shared.Commands
Imports Syncfusion.Windows.Forms.Grid

Imports Solrato.Logging
Imports Solrato.Framework

Partial Friend Class BarChartForm
    Inherits MDIChildBaseForm

#Region " Private methods "

    ''' <summary>
    ''' Builds the result grid's header row. The first five columns are File, Cycle #, Curve, Cycle
    ''' Purpose and Sample Name. An optional Conc column follows, then one column for each titration
    ''' concentration column, then the report-point column and the response column.
    ''' _resultMappingTable maps each column's name to its index.
    ''' </summary>
    Private Sub InitializeResultGrid()

        ' initializes _resultGrid appearance
        InitializeGrid(Me._resultGrid, Me._resultGridWrapper)
        ' InitializeGrid leaves the grid ReadOnly, so writes are let through here until the grid
        ' is reset at the end of this method.
        Me._resultGrid.IgnoreReadOnly = True

        ' Column resizing is allowed only while the columns are being set up, and is switched back
        ' to None before returning.
        Me._resultGrid.ResizeColsBehavior = GridResizeCellsBehavior.ResizeAll

        Me._resultGridWrapper.AddColToGridModel()
        ' Row 0 holds the header text, and each AddColToGridModel call comes before the new
        ' column's header is written.
        Me._resultGrid(0, _RESULT_FILE_COL).CellValue = "File"
        Me._resultGrid.ColStyles(_RESULT_FILE_COL).HorizontalAlignment = GridHorizontalAlignment.Center


        Me._resultGridWrapper.AddColToGridModel()
        Me._resultGrid(0, _RESULT_CYCLE_COL).CellValue = "Cycle #"
        Me._resultGrid.ColStyles(_RESULT_CYCLE_COL).HorizontalAlignment = GridHorizontalAlignment.Center

        Me._resultGridWrapper.AddColToGridModel()
        Me._resultGrid(0, _RESULT_CURVE_COL).CellValue = "Curve"
        Me._resultGrid.ColStyles(_RESULT_CURVE_COL).HorizontalAlignment = GridHorizontalAlignment.Center

        Me._resultGridWrapper.AddColToGridModel()
        Me._resultGrid(0, _RESULT_CYCLE_PURPOSE_COL).CellValue = "Cycle Purpose"
        Me._resultGrid.ColStyles(_RESULT_CYCLE_PURPOSE_COL).HorizontalAlignment = GridHorizontalAlignment.Center

        Me._resultGridWrapper.AddColToGridModel()
        Me._resultGrid(0, _RESULT_SAMPLE_COL).CellValue = "Sample Name"
        Me._resultGrid.ColStyles(_RESULT_SAMPLE_COL).HorizontalAlignment = GridHorizontalAlignment.Center

        Dim n As Integer

        ' The table is rebuilt on every call. Dictionary.Add throws on a duplicate key, so the
        ' Conc, titration, report-point and response names must all differ.
        Me._resultMappingTable = New Generic.Dictionary(Of String, Integer)
        ' n is the first free column for titration columns: 7 when the Conc column is present, 6
        ' when it is not.
        If Me._barChartInstance.Settings.Variables.GetDisplayNames().Contains("Conc") Then
            Me._resultGridWrapper.AddColToGridModel()
            ' Two-line header: the column name, a line feed, then the concentration unit.
            Me._resultGrid(0, _RESULT_CONC_COL).CellValue = "Conc" & Constants.vbLf & Me._barChartInstance.Settings.ConcentrationUnit
            Me._resultGrid.ColStyles(_RESULT_CONC_COL).HorizontalAlignment = GridHorizontalAlignment.Left
            Me._resultGrid.ColWidths(_RESULT_CONC_COL) = 70
            Me._resultMappingTable.Add("Conc", _RESULT_CONC_COL)
            n = 7
        Else
            n = 6
        End If

        ' Example: with Conc present and titration columns A and B, A goes to column 7 and B to 8,
        ' the report point to 9 and the response to 10. Without Conc, each of these moves one
        ' column lower.
        For Each col As String In Me._barChartInstance.Settings.TitrationConcColumns
            Me._resultGridWrapper.AddColToGridModel()
            Me._resultGrid(0, n).CellValue = col & Constants.vbLf & Me._barChartInstance.Settings.ConcentrationUnit
            Me._resultGrid.ColStyles(n).HorizontalAlignment = GridHorizontalAlignment.Left
            Me._resultGrid.ColWidths(n) = 70
            Me._resultMappingTable.Add(col, n)
            n += 1
        Next

        ' The report-point column comes straight after the last titration column, or after Conc or
        ' Sample Name if there are none.
        Me._resultMappingTable.Add(_REPORT_POINT, n)
        Me._resultGridWrapper.AddColToGridModel()
        Me._resultGrid(0, n).CellValue = _REPORT_POINT
        Me._resultGrid.ColStyles(n).HorizontalAlignment = GridHorizontalAlignment.Center

        n += 1

        Me._resultMappingTable.Add(_RESPONSE, n)

        Me._resultGridWrapper.AddColToGridModel()
        Me._resultGrid(0, n).CellValue = _RESPONSE
        Me._resultGrid.ColWidths(n) = 70
        Me._resultGrid.ColStyles(n).HorizontalAlignment = GridHorizontalAlignment.Right
        ' "F1" shows responses with one decimal place, so 12.345 is shown as 12.3.
        Me._resultGrid.ColStyles(n).Format = "F1"

        ' hide the file column if there is only one result file
        If Me._dataReader.NumberOfResultFiles < 2 Then
            ' With fewer than two result files, zero included, the File column gets a width of
            ' zero and is also hidden through HideColumn; otherwise it is 50 wide.
            Me._resultGrid.ColWidths(_RESULT_FILE_COL) = 0
            Me.HideColumn(Me._resultGridWrapper, _RESULT_FILE_COL)
        Else
            Me._resultGrid.ColWidths(_RESULT_FILE_COL) = 50
        End If

        ' Fits row 0 to the two-line Conc and titration headers.
        Me._resultGrid.RowHeights.ResizeToFit(GridRangeInfo.Row(0))

        Dim customMenuOfResultGrid As New ContextMenu()

        Me._resultGridWrapper.AddCopyPasteMenu((customMenuOfResultGrid), True, False, False, False, True)

        ' Resetting. 
        Me._resultGrid.ResizeColsBehavior = GridResizeCellsBehavior.None
        ' Turns read-only checking back on now that the headers are written.
        Me._resultGrid.IgnoreReadOnly = False

    End Sub

    ''' <summary>
    ''' Both arguments are ByRef, so the new GridWrapper is stored into the caller's wrapper field
    ''' and replaces whatever it held. All changes sit between BeginUpdate and EndUpdate. The method
    ''' ends with the grid ReadOnly, which is why the Fill methods set IgnoreReadOnly before writing
    ''' cells.
    ''' </summary>
    Private Sub InitializeGrid(ByRef grid As GridControl, _
                               ByRef gridWrapper As GridWrapper)
        grid.BeginUpdate()

        gridWrapper = New GridWrapper(grid, Nothing)
        gridWrapper.SetMultiColumnSortEnabled(True)

        ' Registers a sortable header cell model under the name "ColumnHeaderCell".
        grid.CellModels.Add("ColumnHeaderCell", New GridSortColumnHeaderCellModel(grid.Model))

        ' need to use fixed border style for grid to be able to resize it

        grid.BorderStyle = BorderStyle.FixedSingle
        grid.NumberedRowHeaders = False

        grid.DefaultColWidth = 50
        grid.TableStyle.HorizontalAlignment = GridHorizontalAlignment.Center
        ' Column 0 is the grid's built-in row-header column; hiding it leaves only the columns
        ' added later.
        grid.HideCols(0) = True   ' hide default header 

        ' Starts empty; callers add columns through the wrapper and set RowCount themselves.
        grid.ColCount = 0
        grid.RowCount = 0

        ' wholly cell is white in result grid :
        grid.Model.Properties.BackgroundColor = Color.White

        grid.ListBoxSelectionMode = SelectionMode.MultiExtended

        grid.HScrollBehavior = GridScrollbarMode.Disabled

        grid.VerticalThumbTrack = True
        grid.HorizontalThumbTrack = True
        grid.ActivateCurrentCellBehavior = GridCellActivateAction.None
        ' AllowSelection is assigned three times. The last assignment ORs in Multiple and
        ' Keyboard, which the combined flags already hold, so the final value equals that combined
        ' set.
        grid.AllowSelection = GridSelectionFlags.Row

        ' select whole row if click on row header
        grid.AllowSelection = _
          GridSelectionFlags.Row Or _
          GridSelectionFlags.Table Or _
          GridSelectionFlags.Cell Or _
          GridSelectionFlags.Multiple Or _
          GridSelectionFlags.Shift Or _
          GridSelectionFlags.Keyboard Or _
          GridSelectionFlags.AlphaBlend

        ' And Not clears only the OleDataSource flag and keeps the other controller options.
        grid.ControllerOptions = grid.ControllerOptions And Not GridControllerOptions.OleDataSource

        gridWrapper.PreventRowHeightResize = True

        grid.AllowSelection = (grid.AllowSelection Or GridSelectionFlags.Multiple _
                 Or GridSelectionFlags.Keyboard)

        'permit multi selcect mode
        grid.ListBoxSelectionMode = SelectionMode.MultiExtended
        ' Only the left mouse button selects cells.
        grid.SelectCellsMouseButtonsMask = System.Windows.Forms.MouseButtons.Left

        grid.Model.TableStyle.Enabled = False

        gridWrapper.ColumnsResizePreventZeroSizeColumns = True

        grid.ResizeColsBehavior = GridResizeCellsBehavior.None
        grid.ResizeRowsBehavior = GridResizeCellsBehavior.None
        ' Cell writes from here on need IgnoreReadOnly set to True.
        grid.ReadOnly = True
        grid.EndUpdate()

    End Sub

    ''' <summary>
    ''' Adds a single chart menu item that copies the chart image to the clipboard and has Ctrl+C as
    ''' its shortcut.
    ''' </summary>
    Private Sub AddChartCustomMenu(ByRef theContexMenu As ContextMenu)

        Dim copyGraphMenuItem As New MenuItem

        copyGraphMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        copyGraphMenuItem.Text = _CUSTOM_MENU_COPY_GRAPH
        AddHandler copyGraphMenuItem.Click, AddressOf CopyGraphMenuItem_Click
        theContexMenu.MenuItems.Add(copyGraphMenuItem)

    End Sub

    ''' <summary>
    ''' Marks the curves behind the selected rows as included; the exclude handler passes False
    ''' instead.
    ''' </summary>
    Private Sub IncludeCycleChartMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me._barChartInstance.SetCurvesIncludeState(Me._selectedRowsTag, True)
        Catch ex As Exception

            ' Log and display error message to user. 
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub ExcludeCycleChartMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me._barChartInstance.SetCurvesIncludeState(Me._selectedRowsTag, False)
        Catch ex As Exception

            ' Log and display error message to user. 
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Renders the chart into a bitmap the same size as the chart control and puts that image on
    ''' the clipboard.
    ''' </summary>
    Private Sub CopyGraphMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim grph As Image = New Bitmap(Me._barChart.Width, Me._barChart.Height)
            Me._barChart.Draw(grph)
            Clipboard.SetDataObject(grph)
        Catch ex As Exception

            ' Log and display error message to user. 
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    ''' <summary>
    ''' "Show Sensorgram(s)" and a separator are always added. The include and exclude items are
    ''' added only when the bar chart was not created by a published method. Menu items with the
    ''' text "-" show as separators.
    ''' </summary>
    Private Sub AddGridCustomMenu(ByRef theContexMenu As ContextMenu)

        Dim showSensorgramGridMenuItem As New MenuItem
        showSensorgramGridMenuItem.Text = "Show Sensorgram(s)"
        AddHandler showSensorgramGridMenuItem.Click, AddressOf ShowSensorgramGridMenuItem_Click
        theContexMenu.MenuItems.Add(showSensorgramGridMenuItem)
        theContexMenu.MenuItems.Add("-")

        If Not Me._barChartInstance.CreatedByPublishedMethod Then

            Dim seperator As New MenuItem
            Dim includeCycleGridMenuItem As New MenuItem
            Dim excludeCycleGridMenuItem As New MenuItem

            includeCycleGridMenuItem.Text = _CUSTOM_MENU_INCLUDE_CYCLE
            excludeCycleGridMenuItem.Text = _CUSTOM_MENU_EXCLUDE_CYCLE
            AddHandler includeCycleGridMenuItem.Click, AddressOf IncludeCycleGridMenuItem_Click
            theContexMenu.MenuItems.Add(includeCycleGridMenuItem)
            AddHandler excludeCycleGridMenuItem.Click, AddressOf ExcludeCycleGridMenuItem_Click
            theContexMenu.MenuItems.Add(excludeCycleGridMenuItem)
            theContexMenu.MenuItems.Add("-")

        End If

    End Sub

    ''' <summary>
    ''' Passes the form as the owner together with the selected rows' tags.
    ''' </summary>
    Private Sub ShowSensorgramGridMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me._barChartInstance.ShowSensorgram(Me, Me._selectedRowsTag)
        Catch ex As Exception

            ' Log and display error message to user. 
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Does the same as the chart menu's include handler, for the grid's context menu.
    ''' </summary>
    Private Sub IncludeCycleGridMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me._barChartInstance.SetCurvesIncludeState(Me._selectedRowsTag, True)
        Catch ex As Exception
            ' Log and display error message to user. 
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub ExcludeCycleGridMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me._barChartInstance.SetCurvesIncludeState(Me._selectedRowsTag, False)
        Catch ex As Exception
            ' Log and display error message to user. 
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region " Protected Methods "
    ''' <summary>
    ''' Fills the curve grid before the cycle grid because FillCycleGrid reads the curve selection.
    ''' The flag is False while the grids fill and True afterwards. The function always returns
    ''' True, and exceptions from the Fill methods pass to the caller.
    ''' </summary>
    Friend Function InitializeBarChartSettings() As Boolean
        Me._initialisationFinished = False

        Me.FillCurveGrid(False)
        Me.FillCycleGrid(False)
        Me.FillReportPointGrid(False)
        Me.FillResponseTypeCombo()

        Me._initialisationFinished = True
        Return True
    End Function

    ''' <summary>
    ''' Lists every curve name found across all result files, one per row from row 1, and gives each
    ''' one a color in CurveAndColorDict. With update True, it first removes saved curves that are
    ''' no longer present. It then restores the saved curve selection, or selects the last curve by
    ''' default.
    ''' </summary>
    Private Sub FillCurveGrid(ByVal update As Boolean)
        Dim CurveName As String
        Dim defaultSelectRow As Integer
        Dim curveNameList As New ArrayList
        Dim defaultList As New ArrayList

        Me._curveGrid.IgnoreReadOnly = True
        Me._curveGrid.BeginUpdate()
        If update Then
            Me._curveGrid.RowCount = 0
        End If
        Dim colorValue As Color

        Dim dataSelection As New DataSelection

        Dim i As Integer
        ' Selects files 1 to NumberOfResultFiles; with zero files the selection stays empty.
        For i = 1 To Me._dataReader.NumberOfResultFiles
            dataSelection.AddFileNumber(i)
        Next

        ' Cleared before refilling so that Add below does not throw for names from an earlier
        ' fill. A duplicate name in the curve list would still throw.
        Me._barChartInstance.Settings.CurveAndColorDict.Clear()

        Me._colorIndexCounter = 0

        Dim AllcurveNameList As List(Of String) = Me._dataReader.CurveNames(dataSelection)

        If update Then 'remove all obsolete curves from Settings.SelectedCurves
            Dim j As Integer
            ' Walks backwards so that RemoveAt does not shift the indices still to be checked.
            For j = Me._barChartInstance.Settings.SelectedCurves.Count - 1 To 0 Step -1
                If AllcurveNameList.Contains(CType(Me._barChartInstance.Settings.SelectedCurves(j), String)) = False Then
                    Me._barChartInstance.Settings.SelectedCurves.RemoveAt(j)
                End If
            Next
        End If

        Me._curveGrid.RowCount = AllcurveNameList.Count
        Me._curveGrid.ColStyles(_CURVE_COL).HorizontalAlignment = GridHorizontalAlignment.Left
        defaultSelectRow = 1

        For Each CurveName In AllcurveNameList
            Me._curveGrid(defaultSelectRow, _CURVE_COL).CellValue = CurveName

            colorValue = Me.GetNextColor()

            Me._curveGrid(defaultSelectRow, _COLOR_COL).Tag = colorValue

            Me._barChartInstance.Settings.CurveAndColorDict.Add(CurveName, colorValue)

            curveNameList.Add(CurveName)
            defaultSelectRow += 1
        Next

        ' pre-select the last curve by default
        defaultList.Add(curveNameList(curveNameList.Count - 1))

        ' A saved selection takes priority; if SetSelection throws, the default (the last curve)
        ' is used instead.
        Try
            If Me._barChartInstance.Settings.SelectedCurves.Count > 0 Then
                SetSelection(Me._curveGrid, Me._barChartInstance.Settings.SelectedCurves, _CURVE_COL, 0)
            Else
                SetSelection(Me._curveGrid, defaultList, _CURVE_COL, 0)
            End If
        Catch ex As Exception
            ' fall back to the default selection
            SetSelection(Me._curveGrid, defaultList, _CURVE_COL, 0)
        End Try
        
        Me._curveGrid.EndUpdate()
        ' Write access is closed again only after EndUpdate.
        Me._curveGrid.IgnoreReadOnly = False

    End Sub

    ''' <summary>
    ''' Adds one row per cycle from all result files. Each row shows the file, cycle, purpose,
    ''' sample name and concentrations, and carries a tag and a color keyed by Settings.ColorBy.
    ''' Excluded cycles are struck out in red. The grid is then sorted, and the saved or default
    ''' selection is restored.
    ''' </summary>
    Private Sub FillCycleGrid(ByVal update As Boolean)
        Dim selectionNumber As Integer
        Dim cycleItem As Solrato.Data.EvaluationDataManagement.CycleItem

        Dim defaultList As New ArrayList
        Dim keyword As KeywordItem
        Dim tempCollection As New Specialized.StringCollection
        Dim defaultSelectedCurvesFromEvalChart As New ArrayList

        Me._cycleGrid.IgnoreReadOnly = True
        Me._cycleGrid.BeginUpdate()

        If update Then
            Me._cycleGrid.RowCount = 0
        End If
        Dim colorValue As Color
        Dim comparision_string As String
        Dim concentrationText As String
        Dim assayStepPurpose As String
        Dim concentration As Double

        Dim dataSelection As New DataSelection

        Dim i As Integer
        For i = 1 To Me._dataReader.NumberOfResultFiles
            dataSelection.AddFileNumber(i)
        Next

        ' Reads the curve grid, so FillCurveGrid must run before this method.
        Me.GetSelection(Me._curveGrid, _CURVE_COL)

        ' All six color dictionaries are cleared, but only the one that matches Settings.ColorBy
        ' is refilled below.
        Me._barChartInstance.Settings.FileAndCycleAndColorDict.Clear()
        Me._barChartInstance.Settings.FileAndColorDict.Clear()
        Me._barChartInstance.Settings.CycleAndColorDict.Clear()
        Me._barChartInstance.Settings.SampleNameAndColorDict.Clear()
        Me._barChartInstance.Settings.ConcAndColorDict.Clear()
        Me._barChartInstance.Settings.AssayStepPurposeAndColorDict.Clear()

        ' Reset before this grid's GetNextColor calls.
        Me._colorIndexCounter = 0

        ' GetCycles is called twice, once here for the row count and again for the loop, so both
        ' calls must return the same number of cycles. Rows start at 1.
        Me._cycleGrid.RowCount = Me._dataReader.GetCycles(dataSelection).Count
        selectionNumber = 1


        For Each cycleItem In Me._dataReader.GetCycles(dataSelection)

            ' Keywords for the sample name and concentrations are read from this one curve of the
            ' cycle.
            Dim curve As CurveItem = cycleItem.Curves.AnyCurve

            Me._cycleGrid(selectionNumber, _FILE_COL).CellValue() = cycleItem.FileNumber
            Me._cycleGrid(selectionNumber, _CYCLE_COL).CellValue() = cycleItem.CycleNumber

            ' Selection keys have the form "FileNumber-CycleNumber", e.g. "2-3", as GetSelectedCycles builds them. On update,
            ' saved cycles matching none of these keys are dropped. With no saved selection,
            ' every cycle is selected.
            defaultSelectedCurvesFromEvalChart.Add(cycleItem.FileNumber.ToString() & "-" & cycleItem.CycleNumber.ToString())
           
            'get cycle purpose
            Dim cyclePurpose As CycleASP
            cyclePurpose = cycleItem.CycleASP
            ' When the purpose name is empty, the cell is left blank and _UNKOWN_CYCLE_PURPOSE
            ' becomes the color key, so all such cycles share one purpose color.
            assayStepPurpose = FirstDeclaredName(cyclePurpose)

            If Not String.IsNullOrEmpty(assayStepPurpose) Then

                Me._cycleGrid(selectionNumber, _CYCLE_PURPOSE_COL).CellValue = _
                    Me._barChartInstance.GetCyclePurposeDisplayName(assayStepPurpose)

            Else
                Me._cycleGrid(selectionNumber, _CYCLE_PURPOSE_COL).CellValue = ""
                assayStepPurpose = _UNKOWN_CYCLE_PURPOSE
            End If

            ' get the first sample name
            keyword = curve.GetKeyword(KeywordType.CYCLE_NAME, curve.FirstSampleInjectionName)

            ' A missing or empty sample name leaves a blank cell and uses _UNKOWN_SAMPLE_NAME as
            ' the key for coloring by sample name.
            If Not keyword Is Nothing AndAlso Not keyword.Value = "" Then
                Me._cycleGrid(selectionNumber, _SAMPLE_COL).CellValue = keyword.Value
                comparision_string = keyword.Value
            Else
                Me._cycleGrid(selectionNumber, _SAMPLE_COL).CellValue = ""
                comparision_string = _UNKOWN_SAMPLE_NAME
            End If

            ' fill Conc columns in grid
            concentrationText = _UNKOWN_CONC

            keyword = curve.GetKeyword(KeywordType.CONCENTRATION, _
                                        curve.FirstSampleInjectionName)

            If Not keyword Is Nothing AndAlso Not keyword.Value = "" Then
                ' Parsing uses the invariant culture, so "1.5E-9" reads the same under any UI
                ' culture. If parsing fails, the cell stays empty and the color key stays
                ' _UNKOWN_CONC. The key is the raw keyword text, so "1e-9" and "1.0e-9" get
                ' different colors.
                If Double.TryParse(keyword.Value, NumberStyles.Float, NumberFormatInfo.InvariantInfo, concentration) Then
                    Me._cycleGrid(selectionNumber, _CONC_COL).CellValue = concentration

                    concentrationText = keyword.Value
                End If

            End If

            ' Keywords whose key appears in _cycleTableConcColumns fill the column index stored
            ' for that key. Values that do not parse are skipped.
            For Each keyword In curve.KeyWords
                If Me._cycleTableConcColumns.ContainsKey(keyword.Key) AndAlso Double.TryParse(keyword.Value, _
                                             NumberStyles.Float, _
                                             NumberFormatInfo.InvariantInfo, _
                                             concentration) Then

                    Me._cycleGrid(selectionNumber, Me._cycleTableConcColumns(keyword.Key)).CellValue = concentration

                End If

            Next


            ' set strikeout in grid
            If Not cycleItem.IsIncluded Then
                ' Row styles are set only for excluded cycles; included rows keep the grid's
                ' default style.
                Me._cycleGrid.RowStyles(selectionNumber).Font.FontStyle = FontStyle.Strikeout
                'it is text color not font color that should be changed. 
                Me._cycleGrid.RowStyles(selectionNumber).TextColor = Color.Red
            End If
            ' store the values that should become collect data on graph later into cycle column 

            Me._cycleGrid(selectionNumber, _TAG_COLUMN).Tag = _
                CStr(cycleItem.FileNumber) & "-" & cycleItem.Name & ":" & curve.Name

            'color grid with same color as bar char cycle id

            If (Me._barChartInstance.Settings.ColorBy = ColorBy.File) Then
                comparision_string = cycleItem.FileNumber.ToString()

                If Me._barChartInstance.Settings.FileAndColorDict.ContainsKey(comparision_string) Then
                    colorValue = Me._barChartInstance.Settings.FileAndColorDict.Item(comparision_string)
                Else
                    colorValue = Me.GetNextColor()
                    Me._barChartInstance.Settings.FileAndColorDict.Add(comparision_string, colorValue)
                End If

                Me._cycleGrid(selectionNumber, _COLOR_COL).Tag = colorValue

            ElseIf (Me._barChartInstance.Settings.ColorBy = ColorBy.FileAndCycle) Then

                ' The key is "FileNumber-CycleName", so cycles with the same name in different
                ' files get separate colors.
                comparision_string = cycleItem.FileNumber.ToString()
                If Me._barChartInstance.Settings.FileAndCycleAndColorDict.ContainsKey(comparision_string & "-" & (cycleItem.Name)) Then
                    colorValue = Me._barChartInstance.Settings.FileAndCycleAndColorDict.Item(comparision_string & "-" & cycleItem.Name)
                Else
                    colorValue = Me.GetNextColor()
                    Me._barChartInstance.Settings.FileAndCycleAndColorDict.Add(comparision_string & "-" & cycleItem.Name, colorValue)
                End If

                Me._cycleGrid(selectionNumber, _COLOR_COL).Tag = colorValue

            ElseIf (Me._barChartInstance.Settings.ColorBy = ColorBy.Cycle) Then

                If Me._barChartInstance.Settings.CycleAndColorDict.ContainsKey(cycleItem.Name) Then
                    colorValue = Me._barChartInstance.Settings.CycleAndColorDict.Item(cycleItem.Name)
                Else
                    colorValue = Me.GetNextColor()
                    Me._barChartInstance.Settings.CycleAndColorDict.Add(cycleItem.Name, colorValue)
                End If

                Me._cycleGrid(selectionNumber, _COLOR_COL).Tag = colorValue

            ElseIf (Me._barChartInstance.Settings.ColorBy = ColorBy.SampleName) Then

                ' comparision_string still holds the sample name, or _UNKOWN_SAMPLE_NAME, from the
                ' earlier step.
                If Me._barChartInstance.Settings.SampleNameAndColorDict.ContainsKey(comparision_string) Then
                    colorValue = Me._barChartInstance.Settings.SampleNameAndColorDict.Item(comparision_string)
                Else
                    colorValue = Me.GetNextColor()
                    Me._barChartInstance.Settings.SampleNameAndColorDict.Add(comparision_string, colorValue)
                End If
                Me._cycleGrid(selectionNumber, _COLOR_COL).Tag = colorValue

            ElseIf Me._barChartInstance.Settings.ColorBy = ColorBy.Conc Then

                If Me._barChartInstance.Settings.ConcAndColorDict.ContainsKey(concentrationText) Then
                    colorValue = Me._barChartInstance.Settings.ConcAndColorDict.Item(concentrationText)
                Else
                    colorValue = Me.GetNextColor()
                    Me._barChartInstance.Settings.ConcAndColorDict.Add(concentrationText, colorValue)
                End If
                Me._cycleGrid(selectionNumber, _COLOR_COL).Tag = colorValue

            ElseIf Me._barChartInstance.Settings.ColorBy = ColorBy.AssayStepPurpose Then
                ' do the same thing as conc. 

                If Me._barChartInstance.Settings.AssayStepPurposeAndColorDict.ContainsKey(assayStepPurpose) Then
                    colorValue = Me._barChartInstance.Settings.AssayStepPurposeAndColorDict.Item(assayStepPurpose)
                Else
                    colorValue = Me.GetNextColor()
                    Me._barChartInstance.Settings.AssayStepPurposeAndColorDict.Add(assayStepPurpose, colorValue)
                End If
                Me._cycleGrid(selectionNumber, _COLOR_COL).Tag = colorValue

            End If


            selectionNumber = selectionNumber + 1

        Next

        ' On update, saved cycles are collected first and removed afterwards, so SelectedCycles is
        ' not changed while it is being looped over.
        If update Then

            For Each item As String In Me._barChartInstance.Settings.SelectedCycles
                If Not defaultSelectedCurvesFromEvalChart.Contains(item) Then
                    tempCollection.Add(item)
                End If
            Next

            If tempCollection.Count > 0 Then
                For Each itemToBeRemoved As String In tempCollection
                    Me._barChartInstance.Settings.SelectedCycles.Remove(itemToBeRemoved)
                Next
            End If


        End If


        ' sort cyclegrid according to the file # and selected item is still highlighted
        Me._cyclegridWrapper.MultiColumnSort(True, -1, System.ComponentModel.ListSortDirection.Ascending)

        ' The selection is set after sorting and matched using the file and cycle columns; if it
        ' throws, every cycle is selected.
        Try
            If Me._barChartInstance.Settings.SelectedCycles.Count > 0 Then
                SetSelection(Me._cycleGrid, Me._barChartInstance.Settings.SelectedCycles, _FILE_COL, _CYCLE_COL)
            Else
                SetSelection(Me._cycleGrid, defaultSelectedCurvesFromEvalChart, _FILE_COL, _CYCLE_COL)
            End If
        Catch ex As Exception


            SetSelection(Me._cycleGrid, defaultSelectedCurvesFromEvalChart, _FILE_COL, _CYCLE_COL)

        End Try

        Me._cycleGrid.EndUpdate()
        Me._cycleGrid.IgnoreReadOnly = False

    End Sub



    ''' <summary>
    ''' Lists the report-point names with one color each, works out the default report point, prunes
    ''' saved selections on update and restores the selection.
    ''' </summary>
    Private Sub FillReportPointGrid(ByVal update As Boolean)
        Dim selectionNumber As Integer
        Dim name As String
        Dim colorValue As Color

        Dim defaultSelectReportPoint As New ArrayList
        Dim defaultSelectReportPointList As New ArrayList
        Dim tempList As Specialized.StringCollection = New Specialized.StringCollection

        Dim defaultReportPoint As String

        Me._reportPointGrid.IgnoreReadOnly = True
        Me._reportPointGrid.BeginUpdate()

        If update Then
            Me._reportPointGrid.RowCount = 0
            ' On update, ReportPointNames is set to Nothing before the list is read again below.
            Me._barChartInstance.ReportPointNames = Nothing
            Me._barChartInstance.Settings.ReportPointAndColorDict.Clear()
        End If

        ' Cleared on every call, not only on update, so Add below starts from an empty dictionary.
        Me._barChartInstance.Settings.ReportPointAndColorDict.Clear()
        Me._colorIndexCounter = 0

        Me._reportPointGrid.RowCount = Me._barChartInstance.ListOfReportPointNames().Count
        Me._reportPointGrid.ColStyles(_REPORT_POINT_COL).HorizontalAlignment = GridHorizontalAlignment.Left
        selectionNumber = 1
        ' ReportPointNames is sorted before the loop goes through ListOfReportPointNames().
        Me._barChartInstance.ReportPointNames.Sort()
        For Each name In Me._barChartInstance.ListOfReportPointNames()


            Me._reportPointGrid(selectionNumber, _REPORT_POINT_COL).CellValue = name

            colorValue = Me.GetNextColor()
            Me._reportPointGrid(selectionNumber, _COLOR_COL).Tag = colorValue
            Me._barChartInstance.Settings.ReportPointAndColorDict.Add(name, colorValue)

            ' Collects every name shown; this list is used for pruning and as the fallback
            ' selection.
            defaultSelectReportPoint.Add(name)

            selectionNumber += 1

        Next

        'make sure initially the reportpoint in he first sample injection is selectd as default, even if 
        'time changes, the defautl is set only in the first sample injection.

        defaultReportPoint = Me.GetFirstReportPointInSampleInjection()
        ' If GetFirstReportPointInSampleInjection returns "", the name in the first grid row
        ' becomes the default.
        If defaultReportPoint = "" Then
            defaultSelectReportPointList.Add(defaultSelectReportPoint(0))
        Else
            defaultSelectReportPointList.Add(defaultReportPoint)
        End If

        'remove all reportpoints not contained in allreportpointlist
        If update Then


            ' Saved report points missing from the grid are collected and then removed, so the
            ' collection is not changed while it is being looped over.
            For Each item As String In Me._barChartInstance.Settings.SelectedReportPoints
                If Not defaultSelectReportPoint.Contains(item) Then
                    tempList.Add(item)
                End If
            Next

            If tempList.Count > 0 Then
                For Each itemToBeRemoved As String In tempList
                    Me._barChartInstance.Settings.SelectedReportPoints.Remove(itemToBeRemoved)
                Next
            End If

        End If

        Try
            If Me._barChartInstance.Settings.SelectedReportPoints.Count > 0 Then
                SetSelection(Me._reportPointGrid, Me._barChartInstance.Settings.SelectedReportPoints, _REPORT_POINT_COL, 0)
            Else
                SetSelection(Me._reportPointGrid, defaultSelectReportPointList, _REPORT_POINT_COL, 0)
            End If
        Catch ex As Exception

            ' If restoring the selection throws, every report point is selected, not just the
            ' single default.
            SetSelection(Me._reportPointGrid, defaultSelectReportPoint, _REPORT_POINT_COL, 0)

        End Try

        Me._reportPointGrid.EndUpdate()
        Me._reportPointGrid.IgnoreReadOnly = False

    End Sub

    ''' <summary>
    ''' Index 0 is "Relative Response" and index 1 is "Absolute Response". The items are appended
    ''' without clearing, so each call adds the pair again. The starting selection comes from
    ''' Settings.ResponseType.
    ''' </summary>
    Private Sub FillResponseTypeCombo()

        Me._responseTypeComboBox.Items.Add("Relative Response")
        Me._responseTypeComboBox.Items.Add("Absolute Response")
        Me._barChartInstance.SetDefaultComboSelection(Me._responseTypeComboBox, Me._barChartInstance.Settings.ResponseType)

    End Sub

    ''' <summary>
    ''' The same menu serves as the button's drop-down and its context menu. The button is disabled
    ''' when the chart comes from a published method, just as the grid menu leaves out include and
    ''' exclude in that case.
    ''' </summary>
    Private Sub InitializeToolMenuButton()

        Me._groupByMenuItem.Text = _TOOLS_MENU_GROUP_BY
        Me._colorByMenuItem.Text = _TOOLS_MENU_COLOR_BY
        Me._showColumnLabelsMenuItem.Text = Me._TOOLS_MENU_SHOW_COLUMN_LABELS

        Me._toolsMenu.MenuItems.Add(Me._groupByMenuItem)
        Me._toolsMenu.MenuItems.Add(Me._colorByMenuItem)
        Me._toolsMenu.MenuItems.Add(Me._showColumnLabelsMenuItem)

        Me._toolMenuButton.Menu = Me._toolsMenu
        Me._toolMenuButton.ContextMenu = Me._toolsMenu

        AddHandler Me._toolsMenu.Popup, AddressOf Me.ToolsMenu_Click
        AddHandler Me._showColumnLabelsMenuItem.Click, AddressOf Me.ShowColumnLabelsMenu_Click
        Me._toolMenuButton.Enabled = Not Me._barChartInstance.CreatedByPublishedMethod

    End Sub

#End Region

End Class
