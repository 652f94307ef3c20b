' Keeps the bar chart form's three selection grids consistent and fills a "Bar Chart" report
' section. Grid events pin the current cell to column 0 and veto some selection changes. Any
' selection change that gets through rebuilds settings and chart via UpdateSettingsAndChart.
' GetSelectedCycles builds "file-cycle" strings and SetSelection matches them again, restoring a
' selection as merged row ranges. For printing, Print calls PrintChart first, which adds the chart
' metafile, text variables and one legend row per distinct bar color. It then calls
' FillReportWithGrid, which appends one row per page of the result grid after the legend rows.
Imports System.Globalization

Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms.ReportControl
Imports Syncfusion.Drawing
Imports System.Drawing.Imaging


Imports Solrato.X100.SharedModules.Grid
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Chart
Imports Syncfusion.Windows.Forms.Grid
Imports System.ComponentModel


#Region " BarChartForm "

Partial Class BarChartForm
    Inherits MDIChildBaseForm

    ''' <summary>
    ''' The same column-0 body is repeated in all six activating and moving handlers of the curve,
    ''' report point and cycle grids. Any change has to be made in all of them. Exceptions are shown
    ''' in a dialog and are not raised out of the grid event.
    ''' </summary>
    Private Sub _curveGrid_CurrentCellActivating(ByVal sender As Object, ByVal e As GridCurrentCellActivatingEventArgs) Handles _curveGrid.CurrentCellActivating
        Try
            ' do not change this code to set another column to e.ColIndex because it
            ' will cause problems in Europe
            ' if e.colIndex = 1 then it sets as e.ColIndex = 2
            ' if e.colIndex = 0 then it will not set the e.ColIndex
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Same column-0 pinning as the curve grid, for cell activation in the report point grid.
    ''' </summary>
    Private Sub _reportPointgrid_CurrentCellActivating(ByVal sender As Object, ByVal e As GridCurrentCellActivatingEventArgs) Handles _reportPointGrid.CurrentCellActivating
        Try
            ' do not change this code to set another column to e.ColIndex because it
            ' will cause problems in Europe
            ' if e.colIndex = 1 then it sets as e.ColIndex = 2
            ' if e.colIndex = 0 then it will not set the e.ColIndex
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same column-0 pinning as the curve grid, for cell activation in the cycle grid.
    ''' </summary>
    Private Sub _cyclegrid_CurrentCellActivating(ByVal sender As Object, ByVal e As GridCurrentCellActivatingEventArgs) Handles _cycleGrid.CurrentCellActivating
        Try
            ' do not change this code to set another column to e.ColIndex because it
            ' will cause problems in Europe
            ' if e.colIndex = 1 then it sets as e.ColIndex = 2
            ' if e.colIndex = 0 then it will not set the e.ColIndex
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moving has the same rule as activating, so the current cell stays in column 0 however it is
    ''' reached.
    ''' </summary>
    Private Sub _curveGrid_CurrentCellMoving(ByVal sender As Object, ByVal e As GridCurrentCellMovingEventArgs) Handles _curveGrid.CurrentCellMoving
        Try

            ' do not change this code to set another column to e.ColIndex because it
            ' will cause problems in Europe
            ' if e.colIndex = 1 then it sets as e.ColIndex = 2
            ' if e.colIndex = 0 then it will not set the e.ColIndex
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same column-0 pinning during cell moves in the report point grid.
    ''' </summary>
    Private Sub _reportPointgrid_CurrentCellMoving(ByVal sender As Object, ByVal e As GridCurrentCellMovingEventArgs) Handles _reportPointGrid.CurrentCellMoving
        Try

            ' do not change this code to set another column to e.ColIndex because it
            ' will cause problems in Europe
            ' if e.colIndex = 1 then it sets as e.ColIndex = 2
            ' if e.colIndex = 0 then it will not set the e.ColIndex
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same column-0 pinning during cell moves in the cycle grid.
    ''' </summary>
    Private Sub _cyclegrid_CurrentCellMoving(ByVal sender As Object, ByVal e As GridCurrentCellMovingEventArgs) Handles _cycleGrid.CurrentCellMoving
        Try

            ' do not change this code to set another column to e.ColIndex because it
            ' will cause problems in Europe
            ' if e.colIndex = 1 then it sets as e.ColIndex = 2
            ' if e.colIndex = 0 then it will not set the e.ColIndex
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    Private Sub _cycleGrid_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles _cycleGrid.Resize
        Try
            ' ResizeCycleGrid runs only once _barChartInstance has been assigned; until then a
            ' resize does nothing.
            If _barChartInstance Is Nothing Then Exit Sub
            ResizeCycleGrid()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler guards all three grids. A selection change is cancelled when any of the three
    ''' checks below applies. Because the checks only ever set e.Cancel to True, a later check can
    ''' never undo an earlier cancel.
    ''' </summary>
    Private Sub Grid_SelectionChanging(ByVal sender As Object, ByVal e As GridSelectionChangingEventArgs) Handles _curveGrid.SelectionChanging, _reportPointGrid.SelectionChanging, _cycleGrid.SelectionChanging

        Try
            Dim g As GridControl = CType(sender, GridControl)

            ' A chart created by the published method accepts only the selection reasons with the
            ' numeric values 0 and 1; every other reason is cancelled.
            If _barChartInstance.CreatedByPublishedMethod AndAlso e.Reason <> CType(0, GridSelectionReason) AndAlso e.Reason <> CType(1, GridSelectionReason) Then
                e.Cancel = True
            End If

            ' Reason value 7 is cancelled for every chart, whether or not it was published.
            If (e.Reason = CType(7, GridSelectionReason)) Then
                e.Cancel = True
            End If

            Dim selectedRanges As New GridRangeInfoList
            g.Selections.GetSelectedRanges(selectedRanges, True)

            ' If the grid already has exactly one selected range and the requested range equals
            ' it, the change is cancelled. Selecting the current single range again therefore
            ' never fires a redundant SelectionChanged and chart update.
            If selectedRanges.Count = 1 AndAlso
                selectedRanges(0) = e.Range Then
                e.Cancel = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the value of column colNumber for every selected row. Values follow the order of the
    ''' selected ranges, top to bottom within each range. With no selected rows the list is empty.
    ''' </summary>
    Private Function GetSelection(ByVal grid As GridControl, ByVal colNumber As Integer) As ArrayList
        Dim result As New ArrayList()
        result = New ArrayList

        Dim rangeList As GridRangeInfoList = grid.Selections.GetSelectedRows(True, False)

        Dim itRange As GridRangeInfo
        For Each itRange In rangeList
            ' Top and Bottom are both inclusive. A range covering rows 3 to 5 adds three values.
            For i As Integer = itRange.Top To itRange.Bottom
                result.Add(grid(i, colNumber).CellValue)
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds one "file-cycle" key per selected row, in the same shape that SetSelection compares
    ''' against when given a second unique column. For example, file 2 and cycle 14 give "2-14".
    ''' </summary>
    Private Function GetSelectedCycles(ByVal grid As GridControl) As ArrayList
        Dim result As New ArrayList()
        Dim fileNumber As String = ""
        Dim cycleNumber As String = ""
        result = New ArrayList

        Dim rangeList As GridRangeInfoList = grid.Selections.GetSelectedRows(True, False)

        Dim itRange As GridRangeInfo
        For Each itRange In rangeList
            For i As Integer = itRange.Top To itRange.Bottom
                ' ToString is called on the raw cell values, so an empty cell in the file or cycle
                ' column fails here.
                fileNumber = grid(i, _FILE_COL).CellValue.ToString()
                cycleNumber = grid(i, _CYCLE_COL).CellValue.ToString()
                result.Add(fileNumber & "-" & cycleNumber)
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Replaces the grid's selection with the rows whose key matches an item of selectedItems.
    ''' Matching rows are then selected as runs of consecutive rows. A secondUniqueColumn of 0 means
    ''' no second column, so column 0 cannot serve as the second key. Change events are suspended
    ''' while rows are scanned and ranges selected, and resumed afterwards.
    ''' </summary>
    Public Sub SetSelection(ByVal grid As GridControl, ByVal selectedItems As ArrayList, ByVal uniqueColumn As Integer, Optional ByVal secondUniqueColumn As Integer = 0)
        Dim ri As New GridRangeInfo
        Dim item As Object
        Dim indexes As New ArrayList()
        Dim firstRow As Integer
        Dim i As Integer
        Dim it As Object
        Dim d As Double
        Dim fileNumber As String = ""
        Dim cycleNumber As String = ""

        Try
            grid.BeginUpdate()
            grid.Model.SuspendChangeEvents()


            ' The old selection is cleared first, so when no item matches, the grid ends up with
            ' nothing selected.
            grid.Selections.Clear()

            For Each item In selectedItems

                ' Rows are searched from 1 to RowCount, and only the first matching row per item
                ' is kept because of Exit For. Duplicate items that match the same row add the
                ' same index twice; the range merging below absorbs this.
                For j As Integer = 1 To grid.RowCount

                    it = grid(j, uniqueColumn).CellValue
                    ' Double cells are formatted with the invariant culture, so 2.5 becomes "2.5"
                    ' even where the current culture uses a comma. Keys built with "-" then
                    ' compare equal to the stored selection strings.
                    If TypeOf (it) Is Double Then
                        d = CDbl(it)
                        fileNumber = d.ToString(NumberFormatInfo.InvariantInfo)
                    Else
                        fileNumber = it.ToString()
                    End If
                    If secondUniqueColumn <> 0 Then
                        it = grid(j, secondUniqueColumn).CellValue
                        If TypeOf (it) Is Double Then
                            d = CDbl(it)
                            cycleNumber = d.ToString(NumberFormatInfo.InvariantInfo)
                        Else
                            cycleNumber = it.ToString()
                        End If
                    End If

                    ' With two key columns the item must equal the composed "file-cycle" string.
                    ' With one column, string items compare against the formatted text, and other
                    ' items compare against the raw cell value through Equals, which also requires
                    ' the same type.
                    If secondUniqueColumn <> 0 Then
                        If item.Equals(fileNumber & "-" & cycleNumber) Then
                            indexes.Add(j)
                            Exit For
                        End If
                    Else
                        If TypeOf item Is String Then
                            If item.Equals(fileNumber) Then
                                indexes.Add(j)
                                Exit For
                            End If
                        Else
                            If item.Equals(grid(j, uniqueColumn).CellValue) Then
                                indexes.Add(j)
                                Exit For
                            End If
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

        ' Sorted indexes are merged into contiguous ranges. For example, rows {3, 4, 5, 8, 9}
        ' select Rows(3, 5) and Rows(8, 9).
        If indexes.Count <> 0 Then
            indexes.Sort()
            firstRow = CType(indexes(0), Integer)

            ' A single match selects just that row.
            If (indexes.Count < 2) Then
                grid.Selections.SelectRange(GridRangeInfo.Row(firstRow), True)
            Else
                For i = 1 To indexes.Count - 1

                    ' A gap larger than one row closes the current run at the previous index and
                    ' starts a new run at this index. Duplicates and adjacent rows keep the run
                    ' open.
                    If CType(indexes(i), Integer) > CType(indexes(i - 1), Integer) + 1 Then

                        grid.Selections.SelectRange(GridRangeInfo.Rows(firstRow, CType(indexes(i - 1), Integer)), True)
                        firstRow = CType(indexes(i), Integer)
                    End If
                Next
                ' After the For loop, i equals indexes.Count, so indexes(i - 1) is the last index.
                ' This closes the final run: for {3, 4, 5, 8, 9}, i is 5 and the range is Rows(8,
                ' 9).
                grid.Selections.SelectRange(GridRangeInfo.Rows(firstRow, CType(indexes(i - 1), Integer)), True)
            End If

        End If
        ' This runs after the Try block, so events resume and the grid repaints even when the
        ' matching loop fails.
        grid.Model.ResumeChangeEvents()
        grid.EndUpdate()
        grid.Refresh()
    End Sub

    ''' <summary>
    ''' HideColumn and ShowColumn both go through the wrapper's HiddenColumn call, with True to hide
    ''' and False to show.
    ''' </summary>
    Private Sub HideColumn(ByVal gridWrapper As GridWrapper, ByVal colNumber As Integer)
        gridWrapper.HiddenColumn(colNumber, True)
    End Sub

    Private Sub ShowColumn(ByVal gridWrapper As GridWrapper, ByVal colNumber As Integer)
        gridWrapper.HiddenColumn(colNumber, False)
    End Sub

#Region "printing"


    ''' <summary>
    ''' Only the "Bar Chart" section is filled. The chart and legend rows are added before the
    ''' result grid pages, so legend rows come first in the table.
    ''' </summary>
    Friend Sub Print(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        If e.ReportSection.ReportSectionName = "Bar Chart" Then
            PrintChart(e)
            FillReportWithGrid("Table.WMF", e, Me._resultGrid, Me._resultGridWrapper)
        End If
    End Sub

    ''' <summary>
    ''' Renders the chart into a metafile sized from the report's "Chart" slot. It also sets the
    ''' data selection texts and adds one legend row per distinct bar color that has a label in the
    ''' active color dictionary.
    ''' </summary>
    Friend Sub PrintChart(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)

        Dim mf As Metafile
        Dim chart_Position_Y_Steps As Integer
        Dim chart_Position_X_Steps As Integer
        Dim chartGraphics As System.Drawing.Graphics
        Dim windowsDeviceContext As System.IntPtr
        Dim metaFileSize As System.Drawing.Size
        Dim variableType As String = ""

        chart_Position_X_Steps = e.GetColumnVariableProperty("Chart", VariableProperties.Width)
        chart_Position_Y_Steps = e.GetColumnVariableProperty("Chart", VariableProperties.Height)

        chartGraphics = _barChart.CreateGraphics()
        ' Width and height are taken as hundredths of a centimetre and converted to pixels at the
        ' screen DPI. For example, 1000 steps at 96 DPI gives floor(96 / 2.54 × 10) =
        ' floor(377.95) = 377 pixels.
        Dim pWidth As Integer = System.Math.Floor(chartGraphics.DpiX / (2.54) * (chart_Position_X_Steps / 100))
        Dim pHeight As Integer = System.Math.Floor(chartGraphics.DpiY / (2.54) * (chart_Position_Y_Steps / 100))
        metaFileSize = New Size(pWidth, pHeight)
        ' The chart control's device context serves only as the reference device for the metafile.
        ' It is released, and that Graphics disposed, before anything is drawn.
        windowsDeviceContext = chartGraphics.GetHdc()
        mf = New Metafile(windowsDeviceContext, New Rectangle(0, 0, metaFileSize.Width, metaFileSize.Height), MetafileFrameUnit.Pixel)
        chartGraphics.ReleaseHdc(windowsDeviceContext)
        chartGraphics.Dispose()

        ' Drawing goes into the metafile through a Graphics opened on it, in pixel units, so that
        ' the metaFileSize rectangle matches the frame given above.
        chartGraphics = Graphics.FromImage(mf)
        chartGraphics.PageUnit = GraphicsUnit.Pixel

        _barChart.Draw(chartGraphics, New Rectangle(0, 0, metaFileSize.Width, metaFileSize.Height))
        chartGraphics.Dispose()

        e.Variables.SetVariable("Chart", mf)

        Dim Curves As ArrayList
        Dim selectedCurves As String = ""

        Curves = _barChartInstance.Settings.SelectedCurves

        ' The curve names are joined with ", ". An empty SelectedCurves list leaves the variable
        ' as an empty string.
        For Each curve As String In Curves
            If selectedCurves = "" Then
                selectedCurves = curve.ToString()
            Else
                selectedCurves = selectedCurves & ", " & curve.ToString()
            End If
        Next
        e.Variables.SetVariable("DataSelection.Curves", selectedCurves)

        ' The cycles text may span several lines, one per file; see GetDisplayedFilesAndCycles.
        e.Variables.SetVariable("DataSelection.Cycles", GetDisplayedFilesAndCycles())

        Dim ReportPoints As ArrayList
        Dim selectedReportPoints As String = ""

        ReportPoints = _barChartInstance.Settings.SelectedReportPoints

        For Each reportPoint As String In ReportPoints
            If selectedReportPoints = "" Then
                selectedReportPoints = reportPoint
            Else
                selectedReportPoints = selectedReportPoints & ", " & reportPoint
            End If
        Next
        e.Variables.SetVariable("DataSelection.ReportPoints", selectedReportPoints)

        Dim labelDictionary As Dictionary(Of String, System.Drawing.Color) = Nothing
        Dim colorByVariable As ColorBy = _barChartInstance.Settings.ColorBy
        ' ColorBy chooses both the name-to-color dictionary used for legend labels and the caption
        ' set as Legend.VariableType.
        Select Case colorByVariable
            Case ColorBy.AssayStepPurpose
                labelDictionary = _barChartInstance.Settings.AssayStepPurposeAndColorDict
                variableType = "Cycle Purpose"
            Case ColorBy.Conc
                labelDictionary = _barChartInstance.Settings.ConcAndColorDict
                variableType = "Concentration"
            Case ColorBy.Curve
                labelDictionary = _barChartInstance.Settings.CurveAndColorDict
                variableType = "Curve"
            Case ColorBy.Cycle
                labelDictionary = _barChartInstance.Settings.CycleAndColorDict
                variableType = "Cycle"
            Case ColorBy.File
                labelDictionary = _barChartInstance.Settings.FileAndColorDict
                variableType = "File"
            Case ColorBy.FileAndCycle
                labelDictionary = _barChartInstance.Settings.FileAndCycleAndColorDict
                variableType = "File and Cycle"
            Case ColorBy.ReportPoint
                labelDictionary = _barChartInstance.Settings.ReportPointAndColorDict
                variableType = _REPORT_POINT
            Case ColorBy.SampleName
                labelDictionary = _barChartInstance.Settings.SampleNameAndColorDict
                variableType = "Sample Name"
        End Select

        e.Variables.SetVariable("Legend.VariableType", variableType)

        ' Dictionary with the color as a key which should guarantee a unique elements
        Dim dictColorAttribute As New Dictionary(Of Color, String)

        ' Bars are visited in sorted key order. Legend colors therefore appear in the order each
        ' color is first met, provided the dictionary keeps insertion order during enumeration.
        For Each key As GroupByKeyItem In _barChartInstance.BarItemsCol.GetSortedKeyList()
            For Each bar As BarItem In _barChartInstance.BarItemsCol(key)
                If Not dictColorAttribute.ContainsKey(bar.Color) Then
                    Dim label As String = Nothing
                    ' A label is found by searching the dictionary for the color value, and the
                    ' first entry with an equal color wins. If two names share a color, only one
                    ' of them appears in the legend.
                    For Each kvPair As KeyValuePair(Of String, System.Drawing.Color) In labelDictionary
                        If kvPair.Value = bar.Color Then
                            label = kvPair.Key
                            Exit For
                        End If
                    Next
                    ' Colors with no entry in the dictionary get no legend row.
                    If label IsNot Nothing Then
                        dictColorAttribute.Add(bar.Color, label)
                    End If
                End If
            Next
        Next

        ' Each legend row puts the same 30 by 15 swatch in both Legend.Color and Table.WMF.
        ' IsRowALegendRow "TRUE" marks these rows apart from the grid page rows.
        For Each kvPair2 As KeyValuePair(Of Color, String) In dictColorAttribute
            mf = CreateColorRectangleAsMetaFile(kvPair2.Key)
            Dim row As TableRowItem
            row = e.TableRows.AddTableRow()
            row.SetColumnVariable("IsRowALegendRow", "TRUE")
            row.SetColumnVariable("Legend.Variable", kvPair2.Value)
            row.SetColumnVariable("Legend.Color", mf)
            row.SetColumnVariable("Table.WMF", mf)
        Next
    End Sub

    ''' <summary>
    ''' Paginates the grid into metafiles of the report slot's size and adds one table row per page.
    ''' Frozen columns are removed, and frozen rows reduced to 1, only while CreateMetafiles runs.
    ''' The counts are restored afterwards.
    ''' </summary>
    Private Shared Sub FillReportWithGrid(ByVal variableName As String, ByRef e As PrepareReportSectionEventArgs, ByVal grid As GridControl, ByVal gridW As GridWrapper)

        Dim frozencolcount As Integer
        If grid.Model.Cols.FrozenCount > 0 Then
            frozencolcount = grid.Model.Cols.FrozenCount
            grid.Model.Cols.FrozenCount = 0
        End If
        Dim frozenrowcount As Integer
        ' Only counts above 1 are reduced, so a single frozen header row is left untouched. For
        ' example, 3 frozen rows become 1 during paging and 3 again afterwards.
        If grid.Model.Rows.FrozenCount > 1 Then
            frozenrowcount = grid.Model.Rows.FrozenCount
            grid.Model.Rows.FrozenCount = 1
        End If

        Dim clientWidth As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.Width)
        Dim clientHeight As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.Height)

        Dim clientSizeAllPages As ArrayList = gridW.CreateMetafiles(clientWidth, clientHeight)

        Dim currentPage As Integer = 0
        Dim clientSizePage As Metafile
        Dim row As TableRowItem

        ' Grid page rows are marked "FALSE" and carry the page metafile both under variableName
        ' and under Legend.Color.
        For Each clientSizePage In clientSizeAllPages


            row = e.TableRows.AddTableRow()
            row.SetColumnVariable("IsRowALegendRow", "FALSE")
            row.SetColumnVariable(variableName, clientSizePage)
            row.SetColumnVariable("Legend.Color", clientSizePage)
            currentPage += 1
        Next

        If (frozencolcount > 0) Then
            grid.Model.Cols.FrozenCount = frozencolcount
        End If

        If (frozenrowcount > 1) Then
            grid.Model.Rows.FrozenCount = frozenrowcount
        End If

    End Sub

    ''' <summary>
    ''' Builds the cycle text from SelectedCycles. With several files there is one "File n: cycles"
    ''' line per file, joined by vbLf, in order of first appearance. With one file only the cycles
    ''' are shown, without the prefix. With no cycles the text is empty.
    ''' </summary>
    Private Function GetDisplayedFilesAndCycles() As String

        ' Each unique file will becomes its own line
        ' for each file, all selected cycles will show except for those that are in succession, these cycles will be displayed once as 10-14
        'cycle # must be shown from low to high but not in a reversed manner
        Dim files As New ArrayList()
        Dim fileNumber As Integer
        Dim displayFilesAndCycles As String = ""


        ' files stores boxed Integers, so Contains compares numbers and each file number is listed
        ' once.
        For Each o As String In _barChartInstance.Settings.SelectedCycles
            fileNumber = Util.GetFileNumber(o)
            If files.Contains(fileNumber) = False Then
                files.Add(fileNumber)
            End If
        Next

        If files.Count > 1 Then
            For Each fileNumber In files
                If displayFilesAndCycles = "" Then
                    displayFilesAndCycles = displayFilesAndCycles & _
                        "File " & fileNumber.ToString() & _
                        ": " & GetDisplayedCycles(fileNumber)
                Else
                    displayFilesAndCycles = displayFilesAndCycles & _
                        vbLf
                    displayFilesAndCycles = displayFilesAndCycles & _
                        "File " & fileNumber.ToString() & _
                        ": " & GetDisplayedCycles(fileNumber)
                End If
            Next
        ElseIf files.Count = 1 Then
            ' A single file produces no "File n:" prefix.
            displayFilesAndCycles = GetDisplayedCycles(CInt(files(0)))
        End If

        Return displayFilesAndCycles
    End Function

    ''' <summary>
    ''' Collects this file's cycle numbers from SelectedCycles, sorts them, and joins runs of
    ''' consecutive numbers. For example, {10, 11, 12, 14, 17, 18} gives "10-12, 14, 17-18".
    ''' </summary>
    Private Function GetDisplayedCycles(ByVal fileNumber As Integer) As String


        Dim cycleNumberFirstInSequence As Integer
        Dim cycleNumber As Integer
        Dim cycleNumbers As New List(Of Integer)
        Dim displayedCycles As String = ""


        For Each originalCycles As String In _barChartInstance.Settings.SelectedCycles
            If Util.GetFileNumber(originalCycles) = fileNumber Then
                cycleNumbers.Add(Util.GetCycleNumber(originalCycles))
            End If
        Next

        ' This guard keeps the indexing below from running on an empty list.
        If cycleNumbers.Count = 0 Then
            Return ""
        End If

        ' Sorting gives the ascending order that the range text needs. In this method cycleNumber
        ' holds the count, not a cycle.
        cycleNumbers.Sort()
        cycleNumber = cycleNumbers.Count

        ' A gap is a step of more than one. Tracing the example: at 12 to 14 it emits "10-12, "
        ' and the next run starts at index 3; at 14 to 17 it emits "14, ". Equal neighbours count
        ' as part of the same run.
        For i As Integer = 0 To cycleNumber - 2
            If cycleNumbers(i) < cycleNumbers(i + 1) - 1 Then
                displayedCycles = displayedCycles & GetCycleText(cycleNumbers(cycleNumberFirstInSequence), cycleNumbers(i)) & ", "
                cycleNumberFirstInSequence = i + 1
            End If
        Next
        ' The last run is always appended, ending at the largest number and without a trailing
        ' separator.
        displayedCycles = displayedCycles & GetCycleText(cycleNumbers(cycleNumberFirstInSequence), cycleNumbers(cycleNumber - 1))

        Return displayedCycles
    End Function


    ''' <summary>
    ''' Gives "7" when both ends are equal, otherwise "10-12".
    ''' </summary>
    Private Function GetCycleText(ByVal firstCycleNumber As Integer, ByVal lastCycleNumber As Integer) As String
        If (firstCycleNumber = lastCycleNumber) Then
            Return firstCycleNumber.ToString()
        End If
        Return firstCycleNumber.ToString() & "-" & lastCycleNumber.ToString()
    End Function

    ''' <summary>
    ''' Builds a 30 by 15 pixel legend swatch, filled with fillColor and framed in the system
    ''' window-frame color, as a metafile based on the form's device context.
    ''' </summary>
    Private Function CreateColorRectangleAsMetaFile(ByVal fillColor As System.Drawing.Color) As Metafile

        Dim colorMetafile As Metafile
        Dim positionWidth As Integer
        Dim positionHeight As Integer
        Dim formGraphics As System.Drawing.Graphics

        Dim windowsDeviceContext As System.IntPtr
        formGraphics = MyBase.CreateGraphics()

        windowsDeviceContext = formGraphics.GetHdc()

        ' The swatch size is fixed and does not depend on the report slot.
        positionWidth = 30
        positionHeight = 15

        colorMetafile = New Metafile(windowsDeviceContext, New Rectangle(0, 0, positionWidth, positionHeight), MetafileFrameUnit.Pixel)
        Dim graphicsMetafile As Graphics = Graphics.FromImage(colorMetafile)
        Using borderPen As New Pen(Color.Black, 1)
            graphicsMetafile.DrawRectangle(borderPen, 0, 0, positionWidth, positionHeight)
        End Using

        Dim rect As New Rectangle(0, 0, positionWidth, positionHeight)

        ' The fill covers the whole rectangle. The final border is the one drawn by
        ' ControlPaint.DrawBorder afterwards.
        Using fillBrush As New SolidBrush(fillColor)
            graphicsMetafile.FillRectangle(fillBrush, rect)
        End Using
        ControlPaint.DrawBorder(graphicsMetafile, rect, SystemColors.WindowFrame, ButtonBorderStyle.Solid)
        graphicsMetafile.Dispose()
        ' The metafile Graphics is disposed before the form's device context is released and the
        ' form Graphics disposed.
        formGraphics.ReleaseHdc(windowsDeviceContext)
        formGraphics.Dispose()
        Return colorMetafile
    End Function

#End Region


    ''' <summary>
    ''' Collects the distinct sample names of the selected cycles, in cycle grid row order. A cycle
    ''' grid row counts when its file and cycle display text, combined by Util.FileAndCycleAsString,
    ''' is found in SelectedCycles.
    ''' </summary>
    Private Function GetSelectedSampleNames() As ArrayList
        Dim cycleNumber As String = ""
        Dim fileAndCycle As String = ""
        Dim sampleName As String

        Dim list As New ArrayList()

        For i As Integer = 1 To _cycleGrid.RowCount
            cycleNumber = _cycleGrid(i, _CYCLE_COL).Text
            fileAndCycle = Util.FileAndCycleAsString(_cycleGrid(i, _FILE_COL).Text, cycleNumber)
            ' The match uses the cells' displayed Text, so it depends on FileAndCycleAsString
            ' producing the same form as the stored SelectedCycles entries.
            If _barChartInstance.Settings.SelectedCycles.Contains(fileAndCycle) Then
                sampleName = _cycleGrid(i, _SAMPLE_COL).Text
                If list.Contains(sampleName) = False Then
                    list.Add(sampleName)
                End If
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' Same row filter as GetSelectedSampleNames, collecting distinct concentration texts instead.
    ''' </summary>
    Private Function GetSelectedConcentrations() As ArrayList
        Dim cycleNumber As String = ""
        Dim fileAndCycle As String = ""
        Dim concentration As String

        Dim list As New ArrayList()

        For i As Integer = 1 To _cycleGrid.RowCount
            cycleNumber = _cycleGrid(i, _CYCLE_COL).Text
            fileAndCycle = Util.FileAndCycleAsString(_cycleGrid(i, _FILE_COL).Text, cycleNumber)
            If _barChartInstance.Settings.SelectedCycles.Contains(fileAndCycle) Then
                concentration = _cycleGrid(i, _CONC_COL).Text
                If list.Contains(concentration) = False Then
                    list.Add(concentration)
                End If
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' Same row filter as GetSelectedSampleNames, collecting distinct cycle purpose texts instead.
    ''' </summary>
    Private Function GetSelectedAssayStepPurposes() As ArrayList
        Dim cycleNumber As String = ""
        Dim fileAndCycle As String = ""
        Dim cyclePurpose As String

        Dim list As New ArrayList()

        For i As Integer = 1 To _cycleGrid.RowCount
            cycleNumber = _cycleGrid(i, _CYCLE_COL).Text
            fileAndCycle = Util.FileAndCycleAsString(_cycleGrid(i, _FILE_COL).Text, cycleNumber)
            If _barChartInstance.Settings.SelectedCycles.Contains(fileAndCycle) Then
                cyclePurpose = _cycleGrid(i, _CYCLE_PURPOSE_COL).Text
                If list.Contains(cyclePurpose) = False Then
                    list.Add(cyclePurpose)
                End If
            End If
        Next
        Return list
    End Function

#Region " MDIChildBaseForm Member"

    ''' <summary>
    ''' The name and class display name are read straight from _barChartInstance, so it must be set
    ''' before either is queried.
    ''' </summary>
    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _barChartInstance.Name
        End Get
    End Property

    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _barChartInstance.ClassDisplayName
        End Get
    End Property

    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            ' Uses the enum member's name text as the help topic key.
            Return Solrato.X100.Evaluation.BindingAnalysis.HelpTopic.Binding_Analysis.ToString()
        End Get
    End Property

    Public Overrides ReadOnly Property TutorialHelpTopic() As String
        Get
            Return "gs_bindinganalysis"
        End Get
    End Property


#End Region

#Region "selection cycleTable tab"

    ''' <summary>
    ''' Handles curve and cycle grid changes only; report point grid changes do not reach this
    ''' handler. Chart redraw is switched off while settings and chart are rebuilt, and switched on
    ''' again in Finally, even after an error.
    ''' </summary>
    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _curveGrid.SelectionChanged, _cycleGrid.SelectionChanged
        ' Reasons with the numeric values 3 and 4 return at once, with no chart update.
        If e.Reason = CType(4, GridSelectionReason) Or e.Reason = CType(3, GridSelectionReason) Then Exit Sub
        Try
            _barChart.Redraw(False)

            Cursor.Current = Cursors.WaitCursor

            UpdateSettingsAndChart()

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            _barChart.Redraw(True)
        End Try
    End Sub

#End Region
End Class
#End Region
