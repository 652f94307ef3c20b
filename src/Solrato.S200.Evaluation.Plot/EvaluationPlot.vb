' Builds Syncfusion grids for export: one summarizing report point adjustments per axis, and one
' summarizing ranking or cut-off calibrations. It also defines the binding level screen plot. Each
' public builder creates a 400-pixel grid with hidden column 0 and light gray headings in row 0.
' It fills cells between BeginUpdate and EndUpdate, turning each written cell white so unwritten
' cells stay gray, and returns the grid. Filling is driven by a running row index passed ByRef to
' private helpers: each helper writes at the current row and leaves the index on the next free row
' for the following call.
Imports Solrato.Math.Expression
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Grid
Imports System.Linq

''' <summary> Helper class for exports </summary>
Public Class [Export]

#Region "Adjustments"

    ''' <summary>
    ''' Prepare a <see cref="GridControl"/> with report point adjustments
    ''' </summary>
    ''' <param name="xReportPointAdjustments"> The report points to present </param>
    ''' <param name="yReportPointAdjustments"> The report points to present </param>
    ''' <param name="displayAxisInfo"> Display axis even if no report point on that axis </param>
    ''' <returns> A grid with the adjustments and their settings </returns>
    Friend Shared Function PresentAdjustmentsInGrid(ByVal xReportPointAdjustments As ReportPointAdjustment, ByVal yReportPointAdjustments As ReportPointAdjustment, ByVal displayAxisInfo As Boolean) As GridControl
        ' Row 0 holds the headings, so data starts at row 1; this index is shared ByRef with the
        ' private overload and points at the next free row after each axis.
        Dim rowIndex As Integer = 0

        Dim newGrid As New GridControl
        newGrid.Width = 400
        With newGrid
            ' Painting is suspended until EndUpdate below, so the many cell writes are applied as
            ' one batch.
            .BeginUpdate()
            ' Hides the state identifier column 
            .HideCols(0) = True
            ' Define how many columns of data the grid will show 
            .ColCount = 2
            ' Initially the grid consists of 0 data rows, only the column headings 
            .RowCount = 0
            ' Define width of the desriptive column 
            .ColWidths(1) = 200
            .ColWidths(2) = 400
            'Set color gray for the column headings 
            .BackColor = Color.LightGray

            ' Add column headings 
            .Item(0, 1).Text = "Report point adjustments"
            .Item(0, 2).Text = "Settings"
            ' Add the first adjustment item
            rowIndex += 1

            ' If neither axis has a valid adjustment, a single message row is written instead of
            ' any axis sections.
            If xReportPointAdjustments.AxisHasValidAdjustment OrElse yReportPointAdjustments.AxisHasValidAdjustment Then
                If xReportPointAdjustments.AxisHasValidAdjustment Then
                    ' The "X axis:" label row appears only if both axes have adjustments or the
                    ' caller asks for axis info; with only X valid and displayAxisInfo False, X's
                    ' adjustments are listed without a label.
                    If displayAxisInfo OrElse yReportPointAdjustments.AxisHasValidAdjustment Then
                        .RowCount += 1
                        .Item(rowIndex, 1).Text = "X axis:"
                        .Item(rowIndex, 1).Font.Bold = True
                        rowIndex += 1
                    End If
                    ' Appends X's active adjustments and advances rowIndex, so the Y section below
                    ' starts on the next free row.
                    PresentAdjustmentsInGrid(rowIndex, newGrid, xReportPointAdjustments)
                End If
                If yReportPointAdjustments.AxisHasValidAdjustment Then
                    If displayAxisInfo OrElse xReportPointAdjustments.AxisHasValidAdjustment Then
                        .RowCount += 1
                        .Item(rowIndex, 1).Text = "Y axis:"
                        .Item(rowIndex, 1).Font.Bold = True
                        rowIndex += 1
                    End If
                    PresentAdjustmentsInGrid(rowIndex, newGrid, yReportPointAdjustments)
                End If
            Else
                ' RowCount grows from 0 to 1 so row 1 exists for the message.
                .RowCount += 1
                ' Tell user we have no adjustments 
                .Item(rowIndex, 1).Text = "No report point adjustments applied"
                .Item(rowIndex, 1).BackColor = Color.White
            End If

            .EndUpdate()
        End With

        Return newGrid
    End Function

    ''' <summary>
    ''' Writes each active adjustment of one axis from rowindex on. The first settings line goes in
    ''' column 1 and later lines in column 2. For settings "Name / A / B" starting at row r: r gets
    ''' Name and A, r+1 gets B, and rowindex ends at r+2.
    ''' </summary>
    Private Shared Sub PresentAdjustmentsInGrid(ByRef rowindex As Integer, ByVal [reportGrid] As GridControl, ByVal reportPointAdjustments As ReportPointAdjustment)

        With reportGrid
            ' Only active adjustments are listed, in order of their AdjustmentType.
            For Each [adjb] As AdjustmentBase In _
                (From adj In reportPointAdjustments.AxisAdjustments.Values Where adj.IsActive _
                Order By adj.AdjustmentType Select adj).ToList

                Dim firstRowForAdjustment As Boolean = True
                ' Remembers the adjustment's starting row, so the second line can be placed beside
                ' the title instead of on a new row.
                Dim previousRowIndex As Integer = rowindex
                ' Each line is trimmed, which also drops leftover line-break characters, and blank
                ' lines are skipped.
                For Each settingsLine As String In [adjb].GetSettingsInfo().ToString().Split(Environment.NewLine)

                    settingsLine = settingsLine.Trim()

                    If Not String.IsNullOrEmpty(settingsLine) Then
                        ' A row is added for the title line and for every line after the second;
                        ' the second line shares the title's row.
                        If firstRowForAdjustment OrElse previousRowIndex <> rowindex Then
                            .RowCount = .RowCount + 1
                        End If

                        ' The title line does not advance rowindex, leaving that row open for the
                        ' first setting in column 2.
                        If firstRowForAdjustment Then
                            .Item(rowindex, 1).Text = settingsLine
                            .Item(rowindex, 1).BackColor = Color.White
                            firstRowForAdjustment = False
                        Else
                            .Item(rowindex, 2).Text = settingsLine
                            .Item(rowindex, 2).BackColor = Color.White
                            rowindex += 1
                        End If
                    End If
                Next

                ' If only the title line was written, rowindex is still on the title row and is
                ' moved past it here.
                If previousRowIndex = rowindex Then
                    rowindex += 1
                End If
            Next
        End With
    End Sub

#End Region


#Region "Cut off and Ranking"

    ''' <summary>
    ''' Prepare a gridControl with the ranking/cutoff calibrations
    ''' </summary>
    ''' <param name="mode"> Specifies whether the results are ranking or cutoff</param>
    ''' <param name="rankingCutOff">The calibration parameters for ranking and cutoff</param>
    ''' <param name="numericalFormat"> Specifies the number format to use..</param>
    ''' <param name="statisticsMap"> Specifies the statistics to export. May be null if there is no binding behavior</param>
    ''' <returns> A grid with the ranking/cutoff calibrations </returns>

    Friend Shared Function PresentCutOffAndRankingInGrid(ByVal mode As RankingMode, ByVal rankingCutOff As RankingCutOff, ByVal [numericalFormat] As String,
        ByVal statisticsMap As Dictionary(Of String, BindingStatistics)) As GridControl

        ' Both indexes start at 0 and are moved to 1 after the headings, so writing begins at row
        ' 1, column 1.
        Dim columnIndex As Integer = 0
        Dim rowIndex As Integer = 0

        Dim newGrid As New GridControl
        newGrid.Width = 400

        With newGrid
            .BeginUpdate()
            ' Hides the state identifier column 
            .HideCols(0) = True
            ' Define how many columns of data the grid will show 
            .ColCount = 2
            ' Initially the grid would consist of 0 data rows, but 2 rows is added here for the column headings 
            .RowCount = 2
            ' Define width of the descriptive column 
            .ColWidths(1) = 200
            .ColWidths(2) = 400
            'Set color gray for the column headings 
            .BackColor = Color.LightGray

            ' Add column headings 
            .Item(0, 1).Text = "Ranking/Cut-off"
            .Item(0, 2).Text = " "
            ' AddRow and AddColumn advance these ByRef, so every write depends on the preceding
            ' ones.
            rowIndex += 1
            columnIndex += 1

            If mode = RankingMode.None Then
                .Item(1, 1).Text = "No ranking or cut-off applied"
            ElseIf mode = RankingMode.Ranking Then
                ' Ranking uses three columns: row 1 holds "Ranking", row 2 holds
                ' Name/Response/Value headings, and items follow from row 3.
                .ColCount = 3
                .Item(0, 3).Text = " "
                ' With N ranking items RowCount becomes 2 + N, covering the title row, heading row
                ' and N item rows.
                .RowCount += rankingCutOff.RankingList.Count

                AddRow(newGrid, rowIndex, columnIndex, "Ranking")
                AddColumn(newGrid, rowIndex, columnIndex, "Name")
                AddColumn(newGrid, rowIndex, columnIndex, "Response")
                AddRow(newGrid, rowIndex, columnIndex, "Value")

                ' Items are listed by Value from highest to lowest; each row restarts at column 1
                ' through its own colIndex.
                For Each rankingItem As Ranking In (From r As Ranking In rankingCutOff.RankingList Order By r.Value Descending Select r)
                    Dim colIndex As Integer = 1
                    AddColumn(newGrid, rowIndex, colIndex, rankingItem.Name)
                    ' Equals is used because NaN compared with = is never true, whereas
                    ' Double.Equals treats NaN as equal to NaN; missing levels print as "NA".
                    If rankingItem.Level.Equals(Double.NaN) Then
                        AddColumn(newGrid, rowIndex, colIndex, "NA")
                    Else
                        AddColumn(newGrid, rowIndex, colIndex, rankingItem.Level.ToString(numericalFormat))
                    End If
                    AddRow(newGrid, rowIndex, colIndex, rankingItem.Value.ToString())
                Next
            ElseIf mode = RankingMode.CutOff Then
                ' Each curve needs one response row, plus two statistic rows when a statistics map
                ' is given, hence 1 or 3 rows per curve.
                If statisticsMap Is Nothing Then
                    .RowCount += rankingCutOff.CurveNameAndCutOffs.Count
                Else
                    .RowCount += 3 * rankingCutOff.CurveNameAndCutOffs.Count
                End If
                AddRow(newGrid, rowIndex, columnIndex, "Cut-off")

                For Each cutOffEntry As KeyValuePair(Of String, CutOff) In rankingCutOff.CurveNameAndCutOffs
                    Dim curveName = cutOffEntry.Key
                    Dim curveCutOff As CutOff = cutOffEntry.Value
                    ' Automatic cut-offs add four label/value rows (control sample name, average,
                    ' SD, number of SD) before the response row, hence the four extra rows.
                    If curveCutOff.CutOffMode = CutOffMode.Automatic Then
                        .RowCount += 4
                        AddColumn(newGrid, rowIndex, columnIndex, "Control sample name")
                        AddRow(newGrid, rowIndex, columnIndex, curveCutOff.ControlSampleName)
                        ' AddColumn leaves the column at 2 and AddRow does not reset it, so the
                        ' column is moved back to 1 before each new label.
                        columnIndex = 1
                        AddColumn(newGrid, rowIndex, columnIndex, "Control sample series Avg response")
                        If curveCutOff.ControlSampleSeries.AverageResponse.Equals(Double.NaN) Then
                            AddRow(newGrid, rowIndex, columnIndex, "NA")
                        Else
                            AddRow(newGrid, rowIndex, columnIndex,
                                   curveCutOff.ControlSampleSeries.AverageResponse.ToString(numericalFormat))
                        End If
                        columnIndex = 1
                        AddColumn(newGrid, rowIndex, columnIndex, "Control sample series SD")
                        If curveCutOff.ControlSampleSeries.StandardDeviation.Equals(Double.NaN) Then
                            AddRow(newGrid, rowIndex, columnIndex, "NA")
                        Else
                            AddRow(newGrid, rowIndex, columnIndex,
                                   curveCutOff.ControlSampleSeries.StandardDeviation.ToString(numericalFormat))
                        End If
                        columnIndex = 1
                        AddColumn(newGrid, rowIndex, columnIndex, "No. of SD")
                        If curveCutOff.NrOfStDev.Equals(Double.NaN) Then
                            AddRow(newGrid, rowIndex, columnIndex, "NA")
                        Else
                            AddRow(newGrid, rowIndex, columnIndex, curveCutOff.NrOfStDev.ToString(numericalFormat))
                        End If
                        columnIndex = 1
                    End If

                    ' The label carries the curve name when there is one; an empty or null name
                    ' gives just "Response".
                    AddColumn(newGrid, rowIndex, columnIndex,
                              "Response" + If(Not String.IsNullOrEmpty(curveName), " " + curveName, String.Empty))
                    If curveCutOff.Level.Equals(Double.NaN) Then
                        AddRow(newGrid, rowIndex, columnIndex, "NA")
                    Else
                        AddRow(newGrid, rowIndex, columnIndex, curveCutOff.Level.ToString(numericalFormat))
                    End If

                    columnIndex = 1
                    ' The statistics map must contain every curve name as a key, since the
                    ' dictionary indexer throws otherwise.
                    If statisticsMap IsNot Nothing Then
                        ' The columns are widened to fit the longer statistic labels; this repeats
                        ' for each curve with the same widths.
                        .ColWidths(1) = 300
                        .ColWidths(2) = 300
                        ' Add cutoff statistics for interaction curves if they exists
                        Dim statistics As BindingStatistics = statisticsMap(curveName)
                        AddColumn(newGrid, rowIndex, columnIndex, "  Above cut-off")
                        ' Counts and percentage are formatted with the current culture's number
                        ' settings.
                        AddRow(newGrid, rowIndex, columnIndex, String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, "{0} points of total included {1} ({2} %)", statistics.IncludedAbove, statistics.IncludedTotal, statistics.IncludedPercentAbove))
                        columnIndex = 1
                        AddColumn(newGrid, rowIndex, columnIndex, "  Above cut-off without binding behavior markers")
                        AddRow(newGrid, rowIndex, columnIndex,
                               String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, "{0} points",
                                             statistics.IncludedAboveWithoutMarkers))
                        columnIndex = 1
                    End If
                Next
            End If

            .EndUpdate()
        End With

        Return newGrid
    End Function

    ''' <summary>
    ''' Writes a white cell at the current position and moves rowIndex down; the column is left
    ''' unchanged, so callers reset it for the next label.
    ''' </summary>
    Private Shared Sub AddRow(ByVal reportGrid As GridControl, ByRef rowIndex As Integer, ByVal colIndex As Integer,
                              ByVal text As String)

        reportGrid.Item(rowIndex, colIndex).Text = text
        reportGrid.Item(rowIndex, colIndex).BackColor = Color.White
        rowIndex += 1
    End Sub

    ''' <summary>
    ''' Writes a white cell and moves colIndex right on the same row, so a label followed by AddRow
    ''' places its value in the next column.
    ''' </summary>
    Private Shared Sub AddColumn(ByVal reportGrid As GridControl, ByVal rowIndex As Integer, ByRef colIndex As Integer,
                                 ByVal text As String)
        reportGrid.Item(rowIndex, colIndex).Text = text
        reportGrid.Item(rowIndex, colIndex).BackColor = Color.White
        colIndex += 1
    End Sub

#End Region

End Class

''' <summary>
''' Result plot for the binding level screen: it marks its plot type, supplies its own settings form
''' and refreshes report points through the base class on every update.
''' </summary>
Public Class BindingLevelScreen
    Inherits ResultPlot

#Region "Constructor"

    Public Sub New()

        ' Sets the plot type at construction so the inherited plot logic can tell this plot apart.
        EvaluationPlotType = EvaluationPlotType.BindingLevelScreen

    End Sub

#End Region

    Protected Overrides Function CreatePlotSettingsForm() As IPlotSettingsForm

        ' A new settings form is created on each call.
        Return New PlotSettingsForm

    End Function

    Protected Overrides Sub OnUpdate(ByVal type As UpdateType)

        ' Every update type is passed straight to the base class's report point refresh.
        UpdateReportPoints(type)

    End Sub

End Class
