' Fills the concentration-analysis tables held in Syncfusion grids from a CalibrationData object.
' There is a calibration table split into blocks by sample concentration, and a sample or
' control-sample table split into blocks by group. Each block is closed by an average row whose
' values come from Statistics. Column 1 holds the file number and is hidden when _dataReader
' reports at most one result file. Data rows carry tags (cycle number, cycle type, curve, file
' number, inverted inclusion flag, the item itself) that HandleSelectionChanged reads back into
' the _current fields, so a grid must be filled before its selections are handled. After filling,
' the group boxes on _concAnalysisUserContol are widened to the grid's columns.
#Region " Imports "

Imports AxBchartLib

Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.EvaluationDataManagement.CycleASP
Imports Solrato.Math
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Grid
Imports BchartLib

Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms

Imports System.Collections
Imports System.Drawing

#End Region

Partial Public Class ConcentrationAnalysis

    Inherits EvaluationItemBase
#Region " Member Variables "

#End Region

#Region " Constants "
#End Region


#Region " Start Region Grid "

#Region " Validate Boxes "
    ''' <summary>
    ''' Builds the calibration table with one row per calibration item across all curves. Whenever
    ''' the sample concentration changes, an "Avg." row and a blank separator row are inserted, so
    ''' each run of equal concentrations is closed by its CV, average response and average
    ''' calculated concentration. Only items whose curve and item are both included feed those
    ''' statistics; excluded rows are still shown, struck out in red. The cell tags written here are
    ''' what HandleSelectionChanged reads back.
    ''' </summary>
    Private Sub FillCalibrationGrid(ByVal grid As GridControl, ByVal theCalibrationData As CalibrationData)
        ' These indices address tag cells, not displayed text, and share column numbers with the
        ' display constants below. Column 5 therefore carries the inverted Included flag as its
        ' tag, and column 6 carries the CalibrationItem object itself.
        Const CYCLENUMBER_COL_INDEX As Integer = 1
        Const CYCLETYPE_COL_INDEX As Integer = 2
        Const CALIBCURVE_COL_INDEX As Integer = 3
        Const FILENUMBER_COL_INDEX As Integer = 4
        Const RELATIVERESPONSE_COL_INDEX As Integer = 5
        Const CALCCONC_COL_INDEX As Integer = 6


        ' FillIncrementer is the grid row last written; it stays 0 until the first item row, which
        ' the block-break test relies on. ROW_INDEX_CORRECTION of 2 makes the fill-color index
        ' alternate between 0 and 1.
        Dim FillIncrementer As Integer = 0, ROW_INDEX_CORRECTION As Integer = 2
        Dim h_index As Integer = 0, BodyFillColorIncrementer As Integer = 0
        ' Groups are read by integer keys from 1 to Count, so the table is expected to hold curves
        ' keyed consecutively from 1.
        Dim calibrationGroupColl As System.Collections.Hashtable = theCalibrationData.CalibrationGroupCollection

        Dim calibCurve As Integer

        Dim group As CalibrationCurveItem = Nothing

        ' Note: I have used ArrayLists and not strongly typed arrays below because when I tried to use strongly
        ' typed arrays, some values were not sent to the arrays.

        Dim relativeArList As New System.Collections.ArrayList
        Dim tempCalibItem As CalibrationItem = Nothing
        ' Both collectors hold the current block's included values (calculated concentrations as
        ' stored on the items, responses as invariant-culture strings) and are emptied each time a
        ' block's averages are written.
        Dim calcConcCollector As New System.Collections.ArrayList
        Dim calcConcStats As Double()
        Dim relativeStats As Double()
        Dim strrelativeResponse As String = ""
        Dim cv As Double
        ' Concentration of the previous item row; a different value on the next item starts a new
        ' block.
        Dim lastSampleConc As Double
        Dim included As Boolean
        Dim value As Double

#Region " Constants "
        Const NUMERIC_NAME_COL_INDEX As Integer = 1
        Const SAMPLE_COL_INDEX As Integer = 2
        Const CYCLE_COL_INDEX As Integer = 3
        Const CONC_COL_INDEX As Integer = 4
        Const RESPONSE_COL_INDEX As Integer = 5
        Const CALCCONC_COL_INDEX_CIT As Integer = 6
        Const CV_COL_INDEX_CIT As Integer = 7
#End Region

        grid.BeginUpdate()
        grid.ReadOnly = False
        grid.FloatCellsMode = GridFloatCellsMode.None
        grid.DefaultGridBorderStyle = GridBorderStyle.Solid
        ' The file-number column is only visible when more than one result file is loaded.
        If _dataReader.NumberOfResultFiles <= 1 Then
            grid.Cols.Hidden(NUMERIC_NAME_COL_INDEX) = True
        Else
            grid.Cols.Hidden(NUMERIC_NAME_COL_INDEX) = False
        End If

        ' The grid is rebuilt from no rows on every call, and rows are then added one or two at a
        ' time as the items are walked.
        grid.RowCount = 0

        ' The response header follows the calibration response type; any other type leaves the
        ' header text as it was.
        If theCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE Then
            grid.Item(0, RESPONSE_COL_INDEX).Text = "Response (RU)"
        ElseIf theCalibrationData.CalibResponseType = SLOPE_TYPE Then
            grid.Item(0, RESPONSE_COL_INDEX).Text = "Slope (RU/s)"
        End If
        grid.Item(0, CONC_COL_INDEX).Text = "Conc.   (" & theCalibrationData.ConcentrationUnit & ")"
        grid.Item(0, CALCCONC_COL_INDEX_CIT).Text = "Calc. Conc.   (" & theCalibrationData.ConcentrationUnit & ")"

        For calibCurve = 1 To calibrationGroupColl.Count
            group = CType(calibrationGroupColl.Item(calibCurve), CalibrationCurveItem)
            Dim calibItemArrayList As System.Collections.ArrayList = group.CalibrationItemSet.Items()
            For Each tempCalibItem In calibItemArrayList


#Region " Get Relative Calculated Concentration "
                ' Comparing a Double with Nothing tests against 0, so a relative response of
                ' exactly 0 falls through to the slope, and an item with both at 0 shows "0". The
                ' value is kept as an invariant-culture string so it parses back the same way
                ' below whatever the current culture is.
                If Not (tempCalibItem.RelativeResponse = Nothing) Then
                    value = tempCalibItem.RelativeResponse
                    strrelativeResponse = value.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                ElseIf Not (tempCalibItem.Slope = Nothing) Then
                    value = tempCalibItem.Slope
                    strrelativeResponse = value.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                Else
                    strrelativeResponse = "0"
                End If
#End Region

                ' Integer Nothing is 0, so no block is closed before the first item row. Trace for
                ' concentrations 1, 1, 2: items one and two go to rows 1 and 2. The third item
                ' differs, so the grid grows to 4 rows, row 3 becomes the average of the first
                ' two, row 4 stays blank, and the third item lands on row 5.
                If (FillIncrementer <> Nothing) And Not (tempCalibItem.SampleConcentration = lastSampleConc) Then
                    grid.Model.Data.RowCount += 2
                    grid.ResetVolatileData()
                    FillIncrementer = FillIncrementer + 1
                    ' The dash-dot top border sets the average row off from the block above it.
                    grid.RowStyles.Item(FillIncrementer - 1).Borders.Bottom = New GridBorder(GridBorderStyle.None)
                    grid.RowStyles.Item(FillIncrementer).Borders.Top = New GridBorder(GridBorderStyle.DashDot)

                    If _dataReader.NumberOfResultFiles > 1 Then
                        grid.Item(FillIncrementer, NUMERIC_NAME_COL_INDEX).Text = "Avg."
                    Else
                        grid.Item(FillIncrementer, SAMPLE_COL_INDEX).Text = "Avg."
                    End If
                    ' BodyFillColorIncrementer has not yet been updated for the current item, so
                    ' the average and separator rows take the color of the block they close.
                    grid.RowStyles.Item(FillIncrementer).BackColor = _gridColorArray(BodyFillColorIncrementer)
                    grid.RowStyles.Item(FillIncrementer + 1).BackColor = _gridColorArray(BodyFillColorIncrementer)

                    ' Count compared with Nothing means a nonzero count; a block with no included
                    ' items gets its "Avg." label but empty statistic cells.
                    If (relativeArList.Count <> Nothing And calcConcCollector.Count <> Nothing) Then
                        calcConcStats = ArrayListToDouble(calcConcCollector)

                        Try
                            ' Only SolratoMathException is turned into "N/A". Any other exception
                            ' ends the fill.
                            cv = Statistics.CV(calcConcStats)
                            grid.Item(FillIncrementer, CV_COL_INDEX_CIT).Text = SharedModules.NumberFormatter.FormatToSignificantDigits(cv, 4, Nothing)
                        Catch ex As SolratoMathException
                            grid.Item(FillIncrementer, CV_COL_INDEX_CIT).Text = "N/A"
                        End Try

                        relativeStats = ArrayListToDouble(relativeArList)
                        Try
                            value = Statistics.Average(relativeStats)
                            ' Relative responses are shown with one decimal; slopes go through
                            ' DblToStr.
                            If theCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE Then
                                grid.Item(FillIncrementer, RESPONSE_COL_INDEX).Text = value.ToString("F1")
                            ElseIf theCalibrationData.CalibResponseType = SLOPE_TYPE Then
                                grid.Item(FillIncrementer, RESPONSE_COL_INDEX).Text = DblToStr(value)
                            End If
                        Catch ex As SolratoMathException
                            grid.Item(FillIncrementer, RESPONSE_COL_INDEX).Text = "N/A"
                        End Try

                        Try
                            value = Statistics.Average(calcConcStats)
                            grid.Item(FillIncrementer, CALCCONC_COL_INDEX_CIT).Text = DblToStr(value)
                        Catch ex As SolratoMathException
                            grid.Item(FillIncrementer, CALCCONC_COL_INDEX_CIT).Text = "N/A"
                        End Try

                        ' Clearing here starts the new block empty before the current item is
                        ' added just below.
                        relativeArList.Clear()
                        calcConcCollector.Clear()

                    End If

                    ' Steps over the blank separator row so the current item lands after it.
                    FillIncrementer = FillIncrementer + 1
                    ' The current item is the first member of the new block, so it is collected
                    ' here rather than in the ElseIf branch.
                    If group.Included And tempCalibItem.Included Then
                        calcConcCollector.Add(tempCalibItem.CalculatedConcentration)
                        relativeArList.Add(strrelativeResponse)
                    End If

                ElseIf group.Included And tempCalibItem.Included Then
                    calcConcCollector.Add(tempCalibItem.CalculatedConcentration)
                    relativeArList.Add(strrelativeResponse)
                End If

                ' Odd-numbered curves get color index 1 and even-numbered curves index 0; for
                ' example, curve 3 gives 3 Mod 2 = 1.
                BodyFillColorIncrementer = calibCurve Mod ROW_INDEX_CORRECTION
                FillIncrementer = FillIncrementer + 1
                grid.Model.Data.RowCount += 1
                grid.ResetVolatileData()

                grid.Item(FillIncrementer, SAMPLE_COL_INDEX).Text = tempCalibItem.CalibrationCurve.ToString
                grid.Item(FillIncrementer, CYCLE_COL_INDEX).Text = tempCalibItem.CycleNumber
                grid.Item(FillIncrementer, CONC_COL_INDEX).Text = DblToStr(tempCalibItem.SampleConcentration)

                If theCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE Then
                    ' Parsing the same invariant string keeps the shown value identical to the one
                    ' collected for the average; relative responses show one decimal, so 123.456
                    ' becomes 123.5.
                    grid.Item(FillIncrementer, RESPONSE_COL_INDEX).Text = Double.Parse(strrelativeResponse, System.Globalization.NumberFormatInfo.InvariantInfo).ToString("F1")
                ElseIf theCalibrationData.CalibResponseType = SLOPE_TYPE Then
                    grid.Item(FillIncrementer, RESPONSE_COL_INDEX).Text = DblToStr(Double.Parse(strrelativeResponse, System.Globalization.NumberFormatInfo.InvariantInfo))
                End If

                grid.Item(FillIncrementer, NUMERIC_NAME_COL_INDEX).Text = tempCalibItem.FileNumber.ToString

                ' Calculated concentration is shown only for included rows. "N/A" is written as
                ' is, and any other text is parsed as an invariant-culture number before
                ' formatting.
                If group.Included And tempCalibItem.Included Then
                    If Not (tempCalibItem.CalculatedConcentration Is Nothing) Then
                        If tempCalibItem.CalculatedConcentration = "N/A" Then
                            grid.Item(FillIncrementer, CALCCONC_COL_INDEX_CIT).Text = tempCalibItem.CalculatedConcentration
                        Else
                            grid.Item(FillIncrementer, CALCCONC_COL_INDEX_CIT).Text = DblToStr(Double.Parse(tempCalibItem.CalculatedConcentration, System.Globalization.NumberFormatInfo.InvariantInfo))
                        End If
                    End If
                End If

                If Not tempCalibItem.Included Or Not group.Included Then
                    'this checks that the curve or the sample have not been excluded.
                    For h_index = 1 To grid.ColCount
                        ' Each cell from column 1 to ColCount is styled separately, leaving the
                        ' row-header column untouched.
                        grid.Item(FillIncrementer, h_index).Font.FontStyle = FontStyle.Strikeout
                        grid.Item(FillIncrementer, h_index).TextColor = Color.Red
                    Next
                End If

                'The tag on the cells are used to event throw up correct information to the script when an event is thrown. These tags are carried with the event.
                grid.Item(FillIncrementer, CYCLENUMBER_COL_INDEX).Tag = tempCalibItem.CycleNumber
                grid.Item(FillIncrementer, CYCLETYPE_COL_INDEX).Tag = CycleASP.CalibrationCycle
                grid.Item(FillIncrementer, CALIBCURVE_COL_INDEX).Tag = tempCalibItem.CalibrationCurve
                grid.Item(FillIncrementer, FILENUMBER_COL_INDEX).Tag = tempCalibItem.FileNumber

                ' The tag holds the inverse of Included as text: "False" for an included item and
                ' "True" for an excluded one.
                If tempCalibItem.Included = True Then
                    grid.Item(FillIncrementer, RELATIVERESPONSE_COL_INDEX).Tag = "False"
                Else
                    grid.Item(FillIncrementer, RELATIVERESPONSE_COL_INDEX).Tag = "True"
                End If

                ' The item object itself rides on the row so that the event handlers receiving
                ' these tags can reach it.
                grid.Item(FillIncrementer, CALCCONC_COL_INDEX).Tag = tempCalibItem


                grid.RowStyles.Item(FillIncrementer).BackColor = _gridColorArray(BodyFillColorIncrementer)
                ' This value is carried across curve boundaries, so a new curve whose first
                ' concentration equals the previous item's does not start a new block.
                lastSampleConc = tempCalibItem.SampleConcentration
                included = tempCalibItem.Included
            Next
        Next

        ' RowCount is nonzero only if at least one item row was written. The last block gets a
        ' single average row and, unlike the blocks closed inside the loop, no separator row after
        ' it.
        If grid.RowCount <> Nothing Then
            grid.Model.Data.RowCount += 1
            grid.ResetVolatileData()
            FillIncrementer = FillIncrementer + 1

            If _dataReader.NumberOfResultFiles > 1 Then
                grid.Item(FillIncrementer, NUMERIC_NAME_COL_INDEX).Text = "Avg."
            Else
                grid.Item(FillIncrementer, SAMPLE_COL_INDEX).Text = "Avg."
            End If

            grid.RowStyles.Item(FillIncrementer).BackColor = _gridColorArray(BodyFillColorIncrementer)

            ' The final averages are written only when the last block collected included
            ' values, as in the close inside the loop.
            If (relativeArList.Count <> Nothing And calcConcCollector.Count <> Nothing) Then

                calcConcStats = ArrayListToDouble(calcConcCollector)
                Try
                    cv = Statistics.CV(calcConcStats)
                    grid.Item(FillIncrementer, CV_COL_INDEX_CIT).Text = SharedModules.NumberFormatter.FormatToSignificantDigits(cv, 4, Nothing)
                Catch ex As SolratoMathException
                    grid.Item(FillIncrementer, CV_COL_INDEX_CIT).Text = "N/A"
                End Try

                relativeStats = ArrayListToDouble(relativeArList)

                Try
                    value = Statistics.Average(relativeStats)
                    If theCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE Then
                        grid.Item(FillIncrementer, RESPONSE_COL_INDEX).Text = value.ToString("F1")
                    ElseIf theCalibrationData.CalibResponseType = SLOPE_TYPE Then
                        grid.Item(FillIncrementer, RESPONSE_COL_INDEX).Text = DblToStr(value)
                    End If
                Catch ex As SolratoMathException
                    grid.Item(FillIncrementer, RESPONSE_COL_INDEX).Text = "N/A"
                End Try

                Try
                    value = Statistics.Average(calcConcStats)
                    grid.Item(FillIncrementer, CALCCONC_COL_INDEX_CIT).Text = DblToStr(value)
                Catch ex As SolratoMathException
                    grid.Item(FillIncrementer, CALCCONC_COL_INDEX_CIT).Text = "N/A"
                End Try
            End If
            grid.RowStyles.Item(FillIncrementer - 1).Borders.Bottom = New GridBorder(GridBorderStyle.None)
            grid.RowStyles.Item(FillIncrementer).Borders.Top = New GridBorder(GridBorderStyle.DashDot)
        End If

        ' With no curves, ten empty rows are added below the header so that the message in row 6,
        ' column 2 sits inside the table. Floating cells let that long text spread into the empty
        ' cells beside it.
        If calibrationGroupColl.Count = 0 Then
            'When grid is empty.
            grid.FloatCellsMode = GridFloatCellsMode.OnDemandCalculation
            grid.DefaultGridBorderStyle = GridBorderStyle.None
            grid.Model.Data.RowCount += 10
            grid.ResetVolatileData()
            grid.Item(6, 2).Font.Bold = True
            grid.Item(6, 2).TextColor = Color.Red
            grid.Item(6, 2).TextAlign = GridTextAlign.Left

            grid.Item(6, 2).Text = "No calibration curves exist for these settings"

        End If


        ' The calibration group box is widened to the total of all column widths, header column
        ' included, plus a fixed 22 pixels and the vertical scroll bar width.
        _concAnalysisUserContol._calibrationTableGroupBox.Width = grid.ColWidths.GetTotal(0, grid.ColCount) + 22 + SystemInformation.VerticalScrollBarWidth
        ' The grid is writable only while it is being filled and is returned to read-only before
        ' the batched update ends.
        grid.ReadOnly = True
        grid.EndUpdate()

        grid.Refresh()
    End Sub
#End Region

#End Region

#Region " Resize grids "

    ''' <summary>
    ''' Sets the visibility of file-number column 1 from the result-file count, then sizes the
    ''' calibration group box to the columns of the given grid. The widths of columns 1 to ColCount
    ''' are summed, leaving out header column 0, and 2 pixels plus the scroll bar width are added;
    ''' the box keeps its height.
    ''' </summary>
    Private Sub resizeGrid(ByVal grid As GridControl)

        If _dataReader.NumberOfResultFiles <= 1 Then
            grid.Cols.Hidden(1) = True
        Else
            grid.Cols.Hidden(1) = False
        End If

        Dim width As Integer
        Dim i As Integer
        For i = 1 To grid.ColCount
            width += (grid.ColWidths.Item(i))
        Next i
        _concAnalysisUserContol._calibrationTableGroupBox.Size = New Size(width + 2 + SystemInformation.VerticalScrollBarWidth, _concAnalysisUserContol._calibrationTableGroupBox.Size.Height)

    End Sub
#End Region

#Region " Fill Sample Grid "

    ''' <summary>
    ''' Builds the sample or control-sample table with one row per item in each group of the
    ''' matching collection. After each group comes an "Avg." row with CV and average calculated
    ''' concentration (and average recovery for control samples), then a blank separator row. Unlike
    ''' the calibration table, blocks break by group, not by concentration. Sample concentrations
    ''' are multiplied by the dilution factor when _dilutionFactorIncluded is set.
    ''' </summary>
    Private Sub FillSampleGrid(ByVal gridWrapper As GridWrapper, ByVal theCycleType As CycleASP, ByVal theCalibrationData As CalibrationData)
        Dim avgRelativeResponse As Double
        Dim RECOVERY_COL As Integer, DILFACTOR_COL As Integer
        Dim dilfacvalue As Double
        Dim j As Integer
        Dim FillIncrementer As Integer = 0, ROW_INDEX_CORRECTION As Integer = 2

        Dim groupCollection As Hashtable = Nothing
        Dim group As CalibrationCurveItem
        Dim calibItemArrayList As System.Collections.ArrayList
        Dim calibrationGroupColl As System.Collections.Hashtable = theCalibrationData.CalibrationGroupCollection

        ' avgCVList collects recovery percentages of included control-sample items;
        ' calcconc_avgList collects calculated concentrations as strings for the group's
        ' statistics.
        Dim avgCVList As New System.Collections.ArrayList
        Dim avgCV2 As Double()
        Dim calcconc_avgList As New System.Collections.ArrayList
        Dim relArray As Double()
        Dim tempCalibItem As CalibrationItem = Nothing
        Dim smplConc As Double
        Dim itemCount As Integer
        Dim NUMERIC_NAME_COL As Integer, CYCLENUMBER_COL As Integer, SAMPLEID_COL As Integer, CONC_COL As Integer, _
        RESPONSE_COL As Integer, CALCCONC_COL As Integer, CV_COL As Integer, CALIBCURVE_COL As Integer


        ' CycleASP.ControlSample selects the control-sample layout and
        ' ControlSampleGroupCollection throughout this method. The sample layout has no
        ' concentration or recovery column: CONC_COL is 0 and RECOVERY_COL keeps its default of 0.
        If theCycleType = CycleASP.ControlSample Then
            NUMERIC_NAME_COL = 1
            CYCLENUMBER_COL = 2
            SAMPLEID_COL = 3
            CONC_COL = 4
            RESPONSE_COL = 5
            CALCCONC_COL = 6
            CV_COL = 7
            RECOVERY_COL = 8
            CALIBCURVE_COL = 9
        Else
            CONC_COL = 0
            NUMERIC_NAME_COL = 1
            CYCLENUMBER_COL = 2
            SAMPLEID_COL = 3
            DILFACTOR_COL = 4
            RESPONSE_COL = 5
            CALCCONC_COL = 6
            CV_COL = 7
            CALIBCURVE_COL = 8
        End If

        ' A non-positive factor clears the flag and scanning goes on; the first positive factor
        ' other than 1 sets it and stops. For factors 1, 0, 2 the result is True. Factors equal to
        ' 1 leave the flag as it was, since it is a field kept between calls.
        If theCycleType = CycleASP.Sample Then

            For Each dilfacvalue In _dilutionFactorList
                If Not (dilfacvalue > 0.0) Then
                    _dilutionFactorIncluded = False
                Else
                    If dilfacvalue <> 1.0 Then
                        _dilutionFactorIncluded = True
                        Exit For
                    End If
                End If
            Next

            If _dilutionFactorIncluded = False Then
                ' Column 4 holds the dilution factor in the sample layout; this method only hides
                ' it and never shows it again.
                gridWrapper.Grid.Cols.Hidden(4) = True
            End If
        End If

        gridWrapper.Grid.BeginUpdate()
        gridWrapper.Grid.ReadOnly = False
        If _dataReader.NumberOfResultFiles <= 1 Then
            gridWrapper.Grid.Cols.Hidden(1) = True
        Else
            gridWrapper.Grid.Cols.Hidden(1) = False
        End If

        ' The group collection and unit headers depend on the cycle type; the sample layout has no
        ' concentration column to label.
        Select Case theCycleType
            Case CycleASP.Sample
                groupCollection = theCalibrationData.SampleGroupCollection
                gridWrapper.Grid.Item(0, CALCCONC_COL).Text = "Calc. Conc.   (" & theCalibrationData.ConcentrationUnit & ")"
            Case CycleASP.ControlSample
                groupCollection = theCalibrationData.ControlSampleGroupCollection
                gridWrapper.Grid.Item(0, CONC_COL).Text = "Conc.   (" & theCalibrationData.ConcentrationUnit & ")"
                gridWrapper.Grid.Item(0, CALCCONC_COL).Text = "Calc. Conc.   (" & theCalibrationData.ConcentrationUnit & ")"
        End Select
        gridWrapper.Grid.RowCount = 0
        ' Groups are read by integer keys from 1 to Count.
        itemCount = groupCollection.Count

        For j = 1 To itemCount
            group = CType(groupCollection.Item(j), CalibrationCurveItem)
            calibItemArrayList = group.CalibrationItemSet.Items
            Dim temp As CalibrationCurveItem = CType(calibrationGroupColl.Item(j), CalibrationCurveItem)
            For Each tempCalibItem In calibItemArrayList


                ' Same zero test as in the calibration table: a response of exactly 0 falls back
                ' to the slope. The response header is set per item from whichever value is
                ' nonzero, so the last such item decides it.
                If Not (tempCalibItem.RelativeResponse = Nothing) Then
                    gridWrapper.Grid.Item(0, RESPONSE_COL).Text = "Response (RU)"
                    avgRelativeResponse = tempCalibItem.RelativeResponse
                ElseIf Not (tempCalibItem.Slope = Nothing) Then
                    gridWrapper.Grid.Item(0, RESPONSE_COL).Text = "Slope (RU/s)"
                    avgRelativeResponse = tempCalibItem.Slope
                Else
                    avgRelativeResponse = 0
                End If

                Dim j_index As Integer

                j_index = j Mod ROW_INDEX_CORRECTION
                ' Each item gets its own new row, and FillIncrementer is the row being written.
                FillIncrementer = FillIncrementer + 1
                gridWrapper.Grid.Model.Data.RowCount += 1
                gridWrapper.Grid.ResetVolatileData()

                If _dataReader.NumberOfResultFiles > 1 Then
                    gridWrapper.Grid.Item(FillIncrementer, NUMERIC_NAME_COL).Text = "Avg."
                Else
                    gridWrapper.Grid.Item(FillIncrementer, CYCLENUMBER_COL).Text = "Avg."
                End If

                gridWrapper.Grid.Item(FillIncrementer, CYCLENUMBER_COL).Text = tempCalibItem.CycleNumber
                gridWrapper.Grid.Item(FillIncrementer, SAMPLEID_COL).Text = tempCalibItem.SampleId
                If _dilutionFactorIncluded Then
                    gridWrapper.Grid.Item(FillIncrementer, DILFACTOR_COL).Text = DblToStr(tempCalibItem.DilutionFactor)
                End If

                If theCycleType = CycleASP.ControlSample Then

                    gridWrapper.Grid.Item(FillIncrementer, CONC_COL).Text = DblToStr(tempCalibItem.SampleConcentration)

                End If
                If theCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE Then
                    gridWrapper.Grid.Item(FillIncrementer, RESPONSE_COL).Text = avgRelativeResponse.ToString("F1")
                ElseIf theCalibrationData.CalibResponseType = SLOPE_TYPE Then
                    gridWrapper.Grid.Item(FillIncrementer, RESPONSE_COL).Text = DblToStr(avgRelativeResponse)
                End If
                gridWrapper.Grid.Item(FillIncrementer, NUMERIC_NAME_COL).Text = tempCalibItem.FileNumber.ToString


                ' Missing or "N/A" concentrations are displayed as they are and are still added to
                ' the average list whether or not the item is included; recovery is set to "N/A".
                If tempCalibItem.CalculatedConcentration = "N/A" Or tempCalibItem.CalculatedConcentration = "" Then
                    gridWrapper.Grid.Item(FillIncrementer, CALCCONC_COL).Text = tempCalibItem.CalculatedConcentration
                    calcconc_avgList.Add(tempCalibItem.CalculatedConcentration)
                    gridWrapper.Grid.Item(FillIncrementer, RECOVERY_COL).Text = "N/A"
                Else
                    smplConc = Double.Parse(tempCalibItem.CalculatedConcentration, System.Globalization.NumberFormatInfo.InvariantInfo)
                    ' Sample results are scaled back by the dilution factor; for example, 2.5
                    ' measured at a factor of 4 shows 10.
                    If theCycleType = CycleASP.Sample And _dilutionFactorIncluded Then
                        smplConc = smplConc * tempCalibItem.DilutionFactor
                    End If
                    gridWrapper.Grid.Item(FillIncrementer, CALCCONC_COL).CellValue = DblToStr(smplConc)
                    ' Only included items count toward the group's statistics.
                    If tempCalibItem.Included Then
                        calcconc_avgList.Add(smplConc.ToString(System.Globalization.NumberFormatInfo.InvariantInfo))
                    End If

                    If theCycleType = CycleASP.ControlSample Then

                        Dim calcConcRec As Double
                        Dim calConc As String
                        Try
                            ' Recovery is the calculated concentration as a percentage of the
                            ' known one; for example, 4.8 against 5 gives 96. Any exception raised
                            ' while calculating or formatting shows "N/A", and nothing is
                            ' collected.
                            calcConcRec = 100 * (smplConc / tempCalibItem.SampleConcentration)
                            calConc = DblToStr(calcConcRec)
                            If tempCalibItem.Included Then
                                avgCVList.Add(calcConcRec)
                            End If
                        Catch ex As Exception
                            calConc = "N/A"
                        End Try

                        gridWrapper.Grid.Item(FillIncrementer, RECOVERY_COL).Text = calConc


                    End If

                End If

                gridWrapper.Grid.Item(FillIncrementer, CALIBCURVE_COL).CellValue = tempCalibItem.CalibrationCurve


                ' Excluded rows are struck out through the row style, which covers the whole row
                ' at once.
                If Not tempCalibItem.Included Or Not group.Included Then
                    gridWrapper.Grid.RowStyles.Item(FillIncrementer).Font.FontStyle = FontStyle.Strikeout
                    gridWrapper.Grid.RowStyles.Item(FillIncrementer).TextColor = Color.Red
                End If

                ' Columns 1, 2, 4, 5 and 6 get the same tag contents as in the calibration table,
                ' which HandleSelectionChanged reads. Column 3 holds the group index j instead,
                ' and the curve number goes to CALIBCURVE_COL.
                gridWrapper.Grid.Item(FillIncrementer, 1).Tag = tempCalibItem.CycleNumber
                gridWrapper.Grid.Item(FillIncrementer, 2).Tag = theCycleType
                gridWrapper.Grid.Item(FillIncrementer, 3).Tag = j
                gridWrapper.Grid.Item(FillIncrementer, 4).Tag = tempCalibItem.FileNumber
                gridWrapper.Grid.Item(FillIncrementer, CALIBCURVE_COL).Tag = tempCalibItem.CalibrationCurve

                If tempCalibItem.Included = True Then
                    gridWrapper.Grid.Item(FillIncrementer, 5).Tag = "False"
                Else
                    gridWrapper.Grid.Item(FillIncrementer, 5).Tag = "True"
                End If

                gridWrapper.Grid.Item(FillIncrementer, 6).Tag = tempCalibItem

            Next
            ' RowCount is nonzero once any row exists, and two rows are added for the average and
            ' the separator. For a first group of three items, rows 1 to 3 hold items, row 4 the
            ' average and row 5 the separator, and the next group starts at row 6.
            If (gridWrapper.Grid.RowCount <> Nothing) Then
                gridWrapper.Grid.Model.Data.RowCount += 2
                gridWrapper.Grid.ResetVolatileData()
                FillIncrementer = FillIncrementer + 1

                If _dataReader.NumberOfResultFiles > 1 Then
                    gridWrapper.Grid.Item(FillIncrementer, NUMERIC_NAME_COL).CellValue = "Avg."
                Else
                    gridWrapper.Grid.Item(FillIncrementer, CYCLENUMBER_COL).CellValue = "Avg."
                    'CellValue used because it uses InvariantCulture.
                End If


                Dim stats_CV2 As Double
                Dim ststsConc_Avg As Double

                ' Statistics are written only when the group collected at least one value; CV and
                ' average both come from the same calculated-concentration list.
                If calcconc_avgList.Count <> Nothing Then

                    relArray = ArrayListToDouble(calcconc_avgList)

                    Try
                        stats_CV2 = Statistics.CV(relArray)
                        gridWrapper.Grid.Item(FillIncrementer, CV_COL).Text = SharedModules.NumberFormatter.FormatToSignificantDigits(stats_CV2, 4, Nothing)
                    Catch ex As SolratoMathException
                        gridWrapper.Grid.Item(FillIncrementer, CV_COL).Text = "N/A"
                    End Try

                    Try
                        ststsConc_Avg = Statistics.Average(relArray)

                        gridWrapper.Grid.Item(FillIncrementer, CALCCONC_COL).CellValue = DblToStr(ststsConc_Avg)
                    Catch ex As SolratoMathException
                        gridWrapper.Grid.Item(FillIncrementer, CALCCONC_COL).CellValue = "N/A"
                    End Try

                    ' For control samples, the average recovery is taken from the separate
                    ' recovery list.
                    If theCycleType = CycleASP.ControlSample Then
                        avgCV2 = ArrayListToDouble(avgCVList)
                        Try
                            ststsConc_Avg = Statistics.Average(avgCV2)
                            gridWrapper.Grid.Item(FillIncrementer, RECOVERY_COL).CellValue = DblToStr(ststsConc_Avg)
                        Catch ex As SolratoMathException
                            gridWrapper.Grid.Item(FillIncrementer, RECOVERY_COL).CellValue = "N/A"
                        End Try

                    End If

                    ' Cleared so the next group's statistics start empty.
                    avgCVList.Clear()
                    calcconc_avgList.Clear()
                End If

                gridWrapper.Grid.RowStyles.Item(FillIncrementer - 1).Borders.Bottom = New GridBorder(GridBorderStyle.None)
                gridWrapper.Grid.RowStyles.Item(FillIncrementer).Borders.Top = New GridBorder(GridBorderStyle.DashDot)

                ' Steps over the blank separator row.
                FillIncrementer = FillIncrementer + 1
            End If
        Next

        ' Only the sample ID column is fitted to its contents, from header to last row, before the
        ' group box width is taken from the column total.
        gridWrapper.Grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(0, SAMPLEID_COL, gridWrapper.Grid.RowCount, SAMPLEID_COL))

        Select Case theCycleType
            Case CycleASP.Sample
                ' The sample box also adds MENU_EXCLUDECURVE_INDEX to its width; the
                ' control-sample box does not.
                _concAnalysisUserContol._sampleGroupBox.Width = gridWrapper.Grid.ColWidths.GetTotal(0, gridWrapper.Grid.ColCount) + 2 + SystemInformation.VerticalScrollBarWidth + MENU_EXCLUDECURVE_INDEX
            Case CycleASP.ControlSample
                _concAnalysisUserContol._controlSampleGroupBox.Width = gridWrapper.Grid.ColWidths.GetTotal(0, gridWrapper.Grid.ColCount) + 2 + SystemInformation.VerticalScrollBarWidth
        End Select
        gridWrapper.Grid.ReadOnly = True
        gridWrapper.Grid.EndUpdate()
        gridWrapper.Grid.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' Fits column widths over the given cell range, turning the two flags into Syncfusion resize
    ''' options and combining them with Or when both are set.
    ''' </summary>
    Public Sub ResizeColumnsToFitContents(ByVal grid As GridControl, ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer, _
    ByVal includeHeaders As Boolean, ByVal includeCoveredCells As Boolean)

        If includeHeaders And includeCoveredCells Then
            grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), GridResizeToFitOptions.IncludeHeaders Or GridResizeToFitOptions.ResizeCoveredCells)
        ElseIf includeHeaders Then
            grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), GridResizeToFitOptions.IncludeHeaders)
        ElseIf includeCoveredCells Then
            grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), GridResizeToFitOptions.ResizeCoveredCells)
        Else
            grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right))
        End If
    End Sub

    ''' <summary>
    ''' Reads the tags of the selected row into the current cycle number, cycle type, calibration
    ''' curve and file number. It replots the sample chart when a sample or control-sample row
    ''' points at a curve other than the current one.
    ''' </summary>
    Protected Sub HandleSelectionChanged(ByVal grid As GridControl)
        Const CYCLENUMBER_COL As Integer = 1
        Const CYCLETYPE_COL As Integer = 2
        Const CALIBCURVE_COL As Integer = 3
        Const FILE_COL As Integer = 4
        Dim help As Integer
        Dim ROW_INDEX As Integer

        ' The curve number is read from column 9 in the control-sample grid and column 8 in the
        ' sample grid, matching CALIBCURVE_COL in FillSampleGrid, and from tag column 3 in the
        ' calibration grid.
        If grid Is _concAnalysisUserContol.ControlSampleGrid Then
            ROW_INDEX = 9
        ElseIf grid Is _concAnalysisUserContol.SampleGrid Then
            ROW_INDEX = 8
        Else
            ROW_INDEX = CALIBCURVE_COL
        End If
        ' Takes the top row of the first selected range.
        help = grid.Selections.GetSelectedRows(True, False)(0).Top

        ' Average, separator, header and message rows carry no tags, so selecting them changes
        ' nothing.
        If Not grid(help, CYCLENUMBER_COL).Tag Is Nothing Then

            Dim flag As Boolean = False
            ' The comparison uses the tag in column 3, which holds the group index in the sample
            ' grids. It must run before _currentCalibCurve is overwritten below.
            If CInt(grid(help, CALIBCURVE_COL).Tag) <> _currentCalibCurve And grid IsNot _concAnalysisUserContol.CalibrationGrid Then
                flag = True
            End If

            _currentCycleNumber = CInt(grid(help, CYCLENUMBER_COL).Tag)
            _currentCycleType = CType(grid.Item(help, CYCLETYPE_COL).Tag, CycleASP)
            _currentCalibCurve = CInt(grid.Item(help, ROW_INDEX).Tag)
            _currentFileNumber = CInt(grid.Item(help, FILE_COL).Tag)

            ' The replot happens only after all current fields have been updated, and selections
            ' in the calibration grid never trigger it.
            If flag Then
                PlotCurvesInSampleChart(_currentCalibrationData)
            End If
        End If

    End Sub

#Region " Private ToolTips"

#End Region

End Class 'CA
