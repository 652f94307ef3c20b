#Region "Usings"

Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Xml

Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Math
Imports Solrato.Math.Expression
Imports Solrato.Math.Graph
Imports Solrato.XmlManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules
Imports Solrato.Windows.Forms.ReportControl

Imports AxBchartLib
Imports BchartLib
Imports Syncfusion.Windows.Forms.Grid


#End Region

Partial Public Class ConcentrationAnalysis
    Inherits EvaluationItemBase


#Region "Class Member Declarations"

    ' String constant, used as an property (Pop-up list) to set the curve fitting function

    ' String constants, used as an options to choose in the curve fitting function.

    'Constants for chart right button menu


#End Region ' Class Member Declarations


#Region "Properties"

    ''' <summary>
    ''' Gets the ConcentrationAnalysisUserControl
    ''' </summary>
    Friend ReadOnly Property ConcAnalysisUserContol() As ConcentrationAnalysisUserControl
        Get
            Return _concAnalysisUserContol
        End Get
    End Property

    ''' <summary>
    ''' Gets the DataReader
    ''' </summary>
    Friend ReadOnly Property DataReader() As Solrato.Data.EvaluationDataManagement.DataReader
        Get
            Return _dataReader
        End Get
    End Property


    ''' <summary>
    ''' Return the edit status
    ''' </summary>
    Friend ReadOnly Property EditMode() As Boolean
        Get
            Return _onEdit
        End Get
    End Property

#End Region


#Region "Private Enum"

#End Region

#Region "IXCCommunicator"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Convert an arraylist of string to an array of double
    ''' </summary>
    ''' <param name="array"></param>
    ''' <returns>The double array or nothing if it cannot convert</returns>
    ''' <remarks></remarks>
    Private Function ArrayListToDouble(ByVal array As ArrayList) As Double()
        ' An empty list gives a zero-length array. Items must be strings, or the For Each
        ' conversion throws.
        Dim doubleArray(array.Count - 1) As Double
        Dim item As String
        Dim res As Double
        Dim i As Integer = 0

        For Each item In array
            ' NumberStyles.Float with invariant settings accepts "1.5" or "-2e-3" but not
            ' "1,000". One failing item returns Nothing for the whole list.
            If Double.TryParse(item, NumberStyles.Float, NumberFormatInfo.InvariantInfo, res) Then
                doubleArray(i) = res
            Else
                Return Nothing
            End If

            i += 1
        Next
        Return doubleArray
    End Function

    ''' <summary>
    ''' Checks whether any sample attached to this cycleItem from the selected file exists
    ''' </summary>
    ''' <param name="theCycleASP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AnySamplesInFile(ByVal theCycleASP As CycleASP) As Boolean
        For Each cycleItem As CycleItem In _dataReader.Cycles
            If cycleItem.CycleASP = theCycleASP Then
                Return True
            End If
        Next cycleItem
        Return False
    End Function

    ''' <summary>
    ''' Creates a new curvename (ControlSamples) even though there is no corresponding curve
    ''' </summary>
    ''' <param name="curveName"></param>
    ''' <remarks></remarks>
    Private Sub CreateFakeCurveForControlSamplePoint(ByVal curveName As String, ByVal markerColor As Color)
        Dim hChart As Integer = _concAnalysisUserContol.ControlSampleChart.lChart
        ' The curve gets no points and exists only for its marker and name in the legend.
        ' ColorTranslator.ToWin32 gives the Win32 COLORREF form of the color.
        Dim newCurveNumber As Integer = BChart5.cCrvCreate(hChart, curveName, 6, 16, 0, 0, System.Drawing.ColorTranslator.ToWin32(markerColor))
        ' Negative return values signal errors and are raised as BChartException.
        If newCurveNumber < 0 Then
            Throw New BChartException("cCrvCreate", newCurveNumber)
        End If

        Dim reply As Integer = BChart5.cCrvShowInLegend(hChart, newCurveNumber, BChartBoolean.bcTrue)
        If reply < 0 Then
            Throw New BChartException("cCrvShowInLegend", reply)
        End If
    End Sub


#End Region

#Region "Public Methods"

    Public Overrides Sub UpdatePrintSections()
        ' Sections are cleared first so that repeated calls do not add duplicates.
        MyBase.ClearAllPrintSections()
        Dim i As Integer

        ' There is one section per calibration curve, numbered 1 to Count. Print reads the
        ' number back from the text after the last space, so the "-Calibration " + i shape has
        ' to stay.
        For i = 1 To _currentCalibrationData.CalibrationGroupCollection.Count
            MyBase.AddPrintSection("ConcentrationAnalysis-Calibration", _className + ":" + _name + "-Calibration " + CStr(i), PrintInclusionStatus.OPTIONAL_ENABLED)
        Next
        MyBase.AddPrintSection("ConcentrationAnalysis-Sample", _className + ":" + _name + "-Sample", PrintInclusionStatus.OPTIONAL_ENABLED)
    End Sub

#End Region

#Region "Protected Methods"

    Protected Overrides Sub Print(ByVal e As PrepareReportSectionEventArgs)
        Dim displayName As String = e.ReportSection.DisplayName
        ' This takes the text after the last "-". For example, "...-Sample" gives "Sample" and
        ' "...-Calibration 3" gives "Calibration 3".
        Dim strPrint As String = displayName.Substring(displayName.LastIndexOf("-") + 1)

        If strPrint <> "Control" Then
            If strPrint = "Sample" Then
                ' The True and False calls bracket the sample printing and must stay paired.
                TrackSelectedRowAllGrids(True)

                ' Delete any cursor lines from the chart (but don't redraw the chart)
                BChart5.cCursorDeleteAll(_concAnalysisUserContol.ControlSampleChart.lChart)
                PrintSample(e)
                TrackSelectedRowAllGrids(False)

            Else
                ' The number is the text after the last space, e.g. "Calibration 3" gives 3. A
                ' tail that is not an integer throws InvalidCastException.
                Dim calibCurveItem As Integer = CType(strPrint.Substring(strPrint.LastIndexOf(" ") + 1), Integer)
                PrintCalibration(calibCurveItem, e)
            End If
        End If
    End Sub

    'PrintCalibration
    ''' <summary>
    ''' Export the selected calibration information to the specified print object
    ''' </summary>
    ''' <param name="calibCurveNumber"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub PrintCalibration(ByVal calibCurveNumber As Integer, ByVal e As PrepareReportSectionEventArgs)

        ' PrintChart is reused for every calibration section, so it is emptied first to drop
        ' the previous curve.
        Dim chart As AxBchart = _concAnalysisUserContol.PrintChart
        ' Lookups use the integer curve number, and Hashtable returns Nothing for a missing
        ' key.
        Dim calibGroupCollection As Hashtable = _currentCalibrationData.CalibrationGroupCollection
        Dim posX, posY As Integer
        Dim theCalibrationCurveItem As CalibrationCurveItem
        Dim calibrationItems As ArrayList
        Dim xList(1000) As Double
        Dim yList(1000) As Double
        Dim response As Double
        Dim chartTitle, legendStr As String
        Dim markerStyle As psMarkerStyle
        Dim markerColor As Integer = 6
        Dim nColor As Integer
        Dim calibration As CalibrationItem
        Dim minXValue As Double = Double.MaxValue
        Dim maxXValue As Double = Double.MinValue

        Dim hdc As ReferenceDC
        Dim reply As Integer


        BChart5Util.BChartRescaleInitialize(chart)

        ' Redraw stays off while points and curves are removed and added, and is turned back
        ' on before rescaling.
        chart.AutoRedraw = False

        'Empty the chart

        BChart5.cPointRemoveAll(chart.lChart)
        BChart5.cCrvDeleteAll(chart.lChart)

        ' Get the calibration curve item
        theCalibrationCurveItem = CType(calibGroupCollection(calibCurveNumber), CalibrationCurveItem)


        'Create the points in the plot
        calibrationItems = theCalibrationCurveItem.CalibrationItemSet.Items

        For Each calibration In calibrationItems

            ' When RelativeResponse is zero, Slope is used.
            If calibration.RelativeResponse <> 0 Then
                response = calibration.RelativeResponse
            ElseIf calibration.Slope <> 0 Then
                response = calibration.Slope
            Else
                response = 0
            End If

            ' Every point of an excluded curve is drawn gray with a vertical-line marker,
            ' whatever the sample's own flag.
            If theCalibrationCurveItem.Included Then    'If the calibration curve is in included

                If calibration.Included Then   'If the calibration SAMPLE is included
                    markerStyle = MARKER_STYLE_INCLUDED
                    markerColor = 6

                    'Find min and max x value 
                    minXValue = System.Math.Min(minXValue, calibration.SampleConcentration)
                    maxXValue = System.Math.Max(maxXValue, calibration.SampleConcentration)
                    xList(posX) = calibration.SampleConcentration
                    yList(posX) = response
                Else 'If the calibration sample is NOT included
                    markerStyle = psMarkerStyle.psVLine
                End If
            Else 'If the calibration curve is NOT included

                'Make all the dots gray
                markerColor = 2
                markerStyle = psMarkerStyle.psVLine
            End If


            legendStr = "#"

            If _dataReader.NumberOfResultFiles > 1 Then
                legendStr &= CStr(calibration.FileNumber) + "-"
            End If


            legendStr &= calibration.CycleNumber + ": " + "Conc=" + DblToStr(calibration.SampleConcentration) + " " + _currentCalibrationData.ConcentrationUnit

            posX += 1

            'Add point to chart
            AddPointInPlot(calibCurveNumber, calibration.SampleConcentration, response, calibration.CycleNumber, calibration.FileNumber, _chartColorArray(nColor), markerStyle, legendStr, chart)

        Next

        ReDim Preserve xList(posX - 1)
        ReDim Preserve yList(posX - 1)

        ' Add the line on the chart
        If theCalibrationCurveItem.FittingSuccessful Then
            chartTitle = GetChartTitle(calibGroupCollection, calibrationItems, 1)
            DrawCurve(calibCurveNumber, "Calibration curve " + CStr(calibCurveNumber), chart, theCalibrationCurveItem.BChart5Expression, theCalibrationCurveItem.MaxValue, theCalibrationCurveItem.MinValue, _chartColorArray(nColor), markerColor, chartTitle)
        End If


        chart.AutoRedraw = True


        ' posX and posY are reused here as arguments to BChartRescale, no longer as counters.
        posX = 28
        posY = 28

        BChart5Util.BChartRescale(chart, False, posX, posY)

        ' The reference DC is needed only while the EMF is created and is released right
        ' after.
        hdc = e.GetReferenceDC
        reply = BChart5.cChartCreateMemEMF(chart.lChart, _
                                              hdc.DC, _
                                              e.GetVariableProperty("Chart", VariableProperties.Height), _
                                              e.GetVariableProperty("Chart", VariableProperties.Width))
        hdc.Dispose()

        ' With deleteEmf True, the Metafile takes ownership of the returned handle and deletes
        ' it when disposed.
        e.Variables.SetVariable("Chart", New Metafile(New IntPtr(reply), True))

        e.Variables.SetVariable("Settings.Flowcell", _currentCalibrationData.FlowCell)
        e.Variables.SetVariable("Settings.ReportPoint", _currentCalibrationData.ReportPoint)
        ' This first sets the raw type. The branches below overwrite it for the two known
        ' types, and only they set ResponseTypeShort and ResponseUnit.
        e.Variables.SetVariable("Settings.ResponseType", _currentCalibrationData.CalibResponseType)
        e.Variables.SetVariable("Settings.FittingFunction", _currentCalibrationData.FittingFunction)

        ' Check what curve response type that is used
        If _currentCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE Then
            e.Variables.SetVariable("Settings.ResponseType", RELATIVE_RESPONSE_TYPE)
            e.Variables.SetVariable("Settings.ResponseTypeShort", RELATIVE_RESPONSE_TYPE_SHORT)
            e.Variables.SetVariable("Settings.ResponseUnit", _RELATIVE_RESPONSE_UNIT)
        ElseIf _currentCalibrationData.CalibResponseType = SLOPE_TYPE Then
            e.Variables.SetVariable("Settings.ResponseUnit", _SLOPE_UNIT)
            e.Variables.SetVariable("Settings.ResponseType", SLOPE_TYPE)
            e.Variables.SetVariable("Settings.ResponseTypeShort", SLOPE_TYPE)
        End If

        e.Variables.SetVariable("Settings.ConcUnit", _currentCalibrationData.ConcentrationUnit)

        ' Print the calibration results (curve, slope and Intercept)
        e.Variables.SetVariable("CurveFitting.Curve", calibCurveNumber.ToString())

        ' Check what curve fitting function that is used
        Dim intercept, slope, r2, chi2 As Double
        ' The linear slope is labelled with the SLOPE_TYPE text, so renaming that constant
        ' also changes this report label.
        Dim intercept_s As String = "Intercept"
        Dim response_s As String = SLOPE_TYPE
        ' When FittingFunction is LINEAR, Expression must be a LinearRegressionExpression, or
        ' the casts below throw InvalidCastException.
        If _currentCalibrationData.FittingFunction = LINEAR Then
            'Linear curve fitting was used

            intercept = CType(theCalibrationCurveItem.Expression, LinearRegressionExpression).Intercept
            slope = CType(theCalibrationCurveItem.Expression, LinearRegressionExpression).Slope
            r2 = CType(theCalibrationCurveItem.Expression, LinearRegressionExpression).R2

            e.Variables.SetVariable("CurveFitting.Parameter1", response_s)
            e.Variables.SetVariable("CurveFitting.Parameter1Value", DblToStr(slope))
            e.Variables.SetVariable("CurveFitting.Parameter2", intercept_s)
            e.Variables.SetVariable("CurveFitting.Parameter2Value", DblToStr(intercept))
            e.Variables.SetVariable("CurveFitting.Parameter3", "R" + ChrW(&HB2))
            e.Variables.SetVariable("CurveFitting.Parameter3Value", DblToStr(r2))
        Else
            'Use the expression to retrieve the parameter names and values
            Dim counter As Integer = 1
            ' Parameters are numbered from 1 in their given order, and Chi² takes the next
            ' number. For example, three parameters fill Parameter1 to Parameter3 and Chi²
            ' goes to Parameter4.
            For Each p As ExpressionParameter In theCalibrationCurveItem.Expression.Parameters()
                e.Variables.SetVariable("CurveFitting.Parameter" + CType(counter, String), p.Name)
                e.Variables.SetVariable("CurveFitting.Parameter" + CType(counter, String) + "Value", DblToStr(p.Value))
                counter += 1
            Next

            'Add the chi2 value
            Dim chi2VariableName As String = "CurveFitting.Parameter" + counter.ToString()
            chi2 = theCalibrationCurveItem.Chi2
            e.Variables.SetVariable(chi2VariableName, "Chi" + ChrW(&HB2))
            e.Variables.SetVariable(chi2VariableName + "Value", DblToStr(chi2))

        End If

        ' Save the current calibration table
        Dim grid As GridControl = _concAnalysisUserContol.CalibrationGrid
        Dim curveColNr As Integer
        Dim nrOfRows As Integer = grid.RowCount
        Dim r As TableRowItem
        ' With several result files the "Avg." marker is looked for in column 1, otherwise in
        ' column 2.
        If _dataReader.NumberOfResultFiles > 1 Then
            curveColNr = 1
        Else
            curveColNr = 2
        End If

        For rowNr As Integer = 1 To nrOfRows
            ' This matches by text, so the curve cell must hold the plain integer (e.g. "3",
            ' not "3.0"). An "Avg." row belongs to the curve of the row just above it, and for
            ' row 1 that is heading row 0. Or and And evaluate every operand.
            If calibCurveNumber.ToString() = grid(rowNr, 2).Text Or _
              ((grid(rowNr, curveColNr).Text = "Avg.") And _
               (calibCurveNumber.ToString() = grid(rowNr - 1, 2).Text)) Then

                r = e.TableRows.AddTableRow
                If _dataReader.NumberOfResultFiles > 1 Then
                    r.SetColumnVariable("CalibTable.File", grid(rowNr, 1).Text)
                Else
                    r.SetColumnVariable("CalibTable.File", "")
                End If
                r.SetColumnVariable("CalibTable.Curve", grid(rowNr, 2).Text)
                r.SetColumnVariable("CalibTable.Cycle", grid(rowNr, 3).Text)
                r.SetColumnVariable("CalibTable.Conc", grid(rowNr, 4).Text)
                r.SetColumnVariable("CalibTable.Response", grid(rowNr, 5).Text)
                r.SetColumnVariable("CalibTable.CalcConc", grid(rowNr, 6).Text)
                r.SetColumnVariable("CalibTable.CV", grid(rowNr, 7).Text)
                ' The response cell's Tag carries the exclusion text, and an untagged cell
                ' prints as empty.
                If (CType(grid(rowNr, 5).Tag, String) IsNot Nothing) Then
                    r.SetColumnVariable("CalibTable.Excluded", CType(grid(rowNr, 5).Tag, String))
                Else
                    r.SetColumnVariable("CalibTable.Excluded", "")
                End If

            End If

        Next
        grid = Nothing


    End Sub


    'PrintSample
    ''' <summary>
    ''' Export the sample information to the specified print object
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub PrintSample(ByVal e As PrepareReportSectionEventArgs)

        Dim r As TableRowItem
        Dim grid As GridControl = _concAnalysisUserContol.SampleGrid

        e.Variables.SetVariable("Settings.ConcUnit", _currentCalibrationData.ConcentrationUnit)

        ' Check what curve response type that is used
        If _currentCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE Then
            e.Variables.SetVariable("Settings.ResponseUnit", _RELATIVE_RESPONSE_UNIT)
            e.Variables.SetVariable("Settings.ResponseTypeShort", RELATIVE_RESPONSE_TYPE_SHORT)
        Else
            e.Variables.SetVariable("Settings.ResponseUnit", _SLOPE_UNIT)
            e.Variables.SetVariable("Settings.ResponseTypeShort", SLOPE_TYPE)
        End If

        If _dilutionFactorIncluded Then
            ' The report reads this flag as the text "True" or "False".
            e.Variables.SetVariable("Settings.DilutionColumnIncluded", "True")
        Else
            e.Variables.SetVariable("Settings.DilutionColumnIncluded", "False")
        End If

        ' Save the current sample table 
        For rowNr As Integer = 1 To grid.RowCount
            r = e.TableRows.AddTableRow
            ' The file column is left empty when only one result file is loaded.
            If _dataReader.NumberOfResultFiles > 1 Then
                r.SetColumnVariable("SampleTable.File", grid(rowNr, 1).Text) 'File column = 1
            Else
                r.SetColumnVariable("SampleTable.File", "")
            End If
            r.SetColumnVariable("SampleTable.Cycle", grid(rowNr, 2).Text)
            r.SetColumnVariable("SampleTable.SampleId", grid(rowNr, 3).Text)
            r.SetColumnVariable("SampleTable.DilutionFactor", grid(rowNr, 4).Text)
            r.SetColumnVariable("SampleTable.Response", grid(rowNr, 5).Text)
            r.SetColumnVariable("SampleTable.CalcConc", grid(rowNr, 6).Text)
            r.SetColumnVariable("SampleTable.CV", grid(rowNr, 7).Text)
            r.SetColumnVariable("SampleTable.Curve", grid(rowNr, 8).Text)
            If (CType(grid(rowNr, 5).Tag, String) IsNot Nothing) Then
                r.SetColumnVariable("SampleTable.Excluded", CType(grid(rowNr, 5).Tag, String))
            Else
                r.SetColumnVariable("SampleTable.Excluded", "")
            End If
        Next

        grid = Nothing

    End Sub
#End Region

#Region "XML treatment"

    Protected Overloads Overrides Function IncludeInExportToXML() As Boolean
        Return True
    End Function

    Protected Overloads Overrides Sub ExportToXMLItem(ByRef section As XmlSection)
        Dim cScol As Hashtable = _currentCalibrationData.CalibrationGroupCollection
        Dim cScurveItems As New ArrayList
        Dim cSitems As New ArrayList
        Dim fitted As New Specialized.StringCollection
        Dim calcConc As New Specialized.StringCollection
        Dim included As New Specialized.StringCollection
        Dim excluded As New Specialized.StringCollection

    End Sub
    ' End ExportToXMLItem

    ''' <summary>
    ''' Fill the calibration grid when exporting to html
    ''' </summary>
    ''' <param name="grid">the grid with 5 columns</param>
    ''' <remarks></remarks>
    Private Sub FillCalibrationGridForExport(ByVal grid As GridControl)

        ' This is the index of the last grid row written. Data rows are 1-based below heading
        ' row 0.
        Dim calibrationCounter As Integer = 0
        Dim colorIndex As Integer = 0
        Dim calibCurveItem As CalibrationCurveItem = Nothing
        Dim calibItem As CalibrationItem = Nothing
        Dim prevDilution As Double
        Dim relativeResponses As New ArrayList
        Dim excCalibCol As Hashtable = _currentCalibrationData.CalibrationGroupCollection
        Dim calibCollection As ArrayList
        Dim calibItemCollection As New ArrayList
        Dim concentrations() As Double
        Dim responseStr As String = ""
        Dim avgResponse, cv As Double
        Dim responses() As Double
        Dim avgCalConc As Double

        Const COL_NR_FILE_NUMBER As Integer = 1
        Const COL_NR_CALIB_CURVE As Integer = 2
        Const COL_NR_CYCLE_NUMBER As Integer = 3
        Const COL_NR_CONC_3 As Integer = 4
        Const COL_NR_RESPONSE As Integer = 5
        Const COL_NR_CALC_CONC As Integer = 6         'Used to store calculated concentrations
        Const COL_NR_CV As Integer = 7
        Const COL_NR_INCLUDED As Integer = 8

        ' Initialize the calibration table and its rows
        grid.BeginUpdate()
        grid.ReadOnly = False
        ' Column 0 is hidden, and the data columns run from 1 to 8 as in the constants.
        grid.HideCols(0) = True
        grid.FloatCellsMode = Syncfusion.Windows.Forms.Grid.GridFloatCellsMode.None
        grid.DefaultGridBorderStyle = GridBorderStyle.Custom
        grid(0, COL_NR_FILE_NUMBER).Text = "File #"
        grid(0, COL_NR_CYCLE_NUMBER).Text = "Cycle #"
        grid(0, COL_NR_CV).Text = "CV    (%)"
        grid(0, COL_NR_CALIB_CURVE).Text = "Calib. Curve"
        grid(0, COL_NR_INCLUDED).Text = "Included"

        grid.RowCount = 0 ' Init - Only the headings showed
        Try
            ' Fill up the response column if Relative response type is used
            If (_currentCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE) Then
                grid(0, COL_NR_RESPONSE).Text = "Response (RU)"
                ' Fill up the response column if slope type is used
            ElseIf (_currentCalibrationData.CalibResponseType = SLOPE_TYPE) Then
                grid(0, COL_NR_RESPONSE).Text = "Slope (RU/s)"
            End If
            grid(0, COL_NR_CONC_3).Text = "Conc.   (" + _currentCalibrationData.ConcentrationUnit + ")"                             ' Print the selected concentration unit in the heading
            grid(0, COL_NR_CALC_CONC).Text = "Calc. Conc.   (" + _currentCalibrationData.ConcentrationUnit + ")"                             ' Print the selected concentration unit in the heading

            ' Run through all the calibration curves in the calibrationContainer 
            For excCalibrationCounter As Integer = 1 To excCalibCol.Count
                ' The keys are expected to be the integers 1 to Count. A missing key gives
                ' Nothing, and the next line then throws, which is caught below as a message
                ' box.
                calibCurveItem = CType(excCalibCol(excCalibrationCounter), CalibrationCurveItem)
                calibCollection = calibCurveItem.CalibrationItemSet.Items ' Set the collection of calibration-points(calibration items) from the calibrationsgroup

                ' Run through all the calibrationpoints in calibrationcollection
                For Each calibItem In calibCollection

                    If calibItem.RelativeResponse <> 0 Then
                        ' The invariant culture is needed because the same string is parsed
                        ' back with invariant settings below and in ArrayListToDouble.
                        ' RelativeResponse takes precedence, and a zero value counts as
                        ' absent.
                        responseStr = calibItem.RelativeResponse.ToString(CultureInfo.InvariantCulture)
                    ElseIf calibItem.Slope <> 0 Then
                        responseStr = calibItem.Slope.ToString(CultureInfo.InvariantCulture)
                    Else
                        responseStr = "0"
                    End If

                    ' Check if this is a new dilution (calibrationpoint is after the first)
                    If calibrationCounter <> 0 And Not calibItem.SampleConcentration = prevDilution Then
                        ' Add another row for the average row
                        With CType(grid.Model.Data, GridData)
                            ' Two rows are added here: the "Avg." row for the finished group
                            ' and a blank separator row. For example, items at rows 1 to 3
                            ' share one concentration and the next differs: Avg. goes to row
                            ' 4, row 5 stays blank, and the new item lands on row 6.
                            .RowCount += 2
                        End With

                        grid.ResetVolatileData()                    ' Recalculates the cell count

                        calibrationCounter += 1
                        grid.RowStyles(calibrationCounter - 1).Borders.Bottom = New GridBorder(GridBorderStyle.Solid)
                        grid.RowStyles(calibrationCounter).Borders.Top = New GridBorder(GridBorderStyle.Dash)
                        grid(calibrationCounter, COL_NR_FILE_NUMBER).Text = "Avg."

                        ' Both lists always grow together. They are empty only when no item in
                        ' the finished group had both itself and its curve included, and then
                        ' the Avg. row shows just its label.
                        If relativeResponses.Count <> 0 And calibItemCollection.Count <> 0 Then

                            ' This list holds CalculatedConcentration strings, so the CV and
                            ' the average are of calculated concentrations, not nominal ones.
                            ' A single "N/A" among them makes ArrayListToDouble return Nothing
                            ' for the whole group.
                            concentrations = ArrayListToDouble(calibItemCollection)
                            Try
                                cv = Statistics.CV(concentrations)
                                grid(calibrationCounter, COL_NR_CV).CellValueType = GetType(Double) ' Store cv in grid as double value.
                                grid(calibrationCounter, COL_NR_CV).CellValue = cv
                            Catch iex As SolratoMathException
                                grid(calibrationCounter, COL_NR_CV).Text = "N/A"
                            End Try

                            responses = ArrayListToDouble(relativeResponses)

                            ' Calculate average on the relative response
                            Try
                                avgResponse = Statistics.Average(responses)
                                grid(calibrationCounter, COL_NR_RESPONSE).CellValueType = GetType(Double) ' Store avgResponse in grid as double value.
                                grid(calibrationCounter, COL_NR_RESPONSE).CellValue = avgResponse
                            Catch iex As SolratoMathException
                                grid(calibrationCounter, COL_NR_RESPONSE).Text = "N/A"
                            End Try

                            ' Calculate average on the calc. concentration
                            Try
                                avgCalConc = Statistics.Average(concentrations)
                                grid(calibrationCounter, COL_NR_CALC_CONC).CellValueType = GetType(Double)
                                grid(calibrationCounter, COL_NR_CALC_CONC).CellValue = avgCalConc
                            Catch iex As SolratoMathException
                                grid(calibrationCounter, COL_NR_CALC_CONC).Text = "N/A"
                            End Try


                            ' The lists are cleared before the item that opened the new group
                            ' is added below. Swapping the order would drop that item from its
                            ' own group's average.
                            relativeResponses.Clear()
                            calibItemCollection.Clear()

                        End If

                        calibrationCounter += 1

                        If calibCurveItem.Included And calibItem.Included Then 'Only save included calibrationpoints
                            calibItemCollection.Add(calibItem.CalculatedConcentration)
                            relativeResponses.Add(responseStr)
                        End If

                    Else    ' This is not a new dilution (no avg. row is required)

                        If calibCurveItem.Included And calibItem.Included Then 'Only save included calibrationpoints
                            calibItemCollection.Add(calibItem.CalculatedConcentration)

                            relativeResponses.Add(responseStr)
                        End If


                    End If


                    ' This advances to the item's own row, and RowCount rises by one to match,
                    ' so calibrationCounter is always the last row index.
                    calibrationCounter += 1



                    ' Add a new row in the grid
                    With CType(grid.Model.Data, GridData)
                        .RowCount += 1
                    End With
                    grid.ResetVolatileData()

                    grid(calibrationCounter, COL_NR_CALIB_CURVE).CellValueType = GetType(Double) ' Store calibcurve group in grid as double value.
                    grid(calibrationCounter, COL_NR_CALIB_CURVE).CellValue = calibItem.CalibrationCurve
                    grid(calibrationCounter, COL_NR_CYCLE_NUMBER).CellValueType = GetType(Double) ' Store cyclenumber in grid as double value.
                    grid(calibrationCounter, COL_NR_CYCLE_NUMBER).CellValue = calibItem.CycleNumber


                    grid(calibrationCounter, COL_NR_CONC_3).CellValueType = GetType(Double)
                    grid(calibrationCounter, COL_NR_CONC_3).CellValue = calibItem.SampleConcentration


                    'Display the response value (use rounding)
                    If (_currentCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE) Then
                        ' Relative response is shown at full precision in the current culture,
                        ' and slope goes through DblToStr. responseStr itself stays invariant
                        ' for the averages.
                        grid(calibrationCounter, COL_NR_RESPONSE).Text = (Double.Parse(responseStr, CultureInfo.InvariantCulture)).ToString
                    ElseIf (_currentCalibrationData.CalibResponseType = SLOPE_TYPE) Then
                        grid(calibrationCounter, COL_NR_RESPONSE).Text = DblToStr(Double.Parse(responseStr, CultureInfo.InvariantCulture))
                    End If

                    ' Add the data into the cells that can be treated as double datatype (for sorting)
                    grid(calibrationCounter, COL_NR_FILE_NUMBER).CellValueType = GetType(Double) ' Store filenumber in grid as double value.
                    grid(calibrationCounter, COL_NR_FILE_NUMBER).CellValue = calibItem.FileNumber

                    ' Set "Yes" or "No" in the Included column in the calibrationgrid
                    If calibItem.Included Then
                        grid(calibrationCounter, COL_NR_INCLUDED).Text = "Yes"
                    Else
                        grid(calibrationCounter, COL_NR_INCLUDED).Text = "No"
                    End If

                    ' Print the calculated concentration only if this calibration SAMPLE is included in this calibration CURVE.
                    If calibCurveItem.Included And calibItem.Included Then
                        ' CalculatedConcentration is expected to be "N/A" or an
                        ' invariant-format number. Any other text makes Double.Parse throw,
                        ' which ends the fill in the outer Catch.
                        If (calibItem.CalculatedConcentration = "N/A") Then
                            grid(calibrationCounter, COL_NR_CALC_CONC).Text = calibItem.CalculatedConcentration
                        Else
                            grid(calibrationCounter, COL_NR_CALC_CONC).CellValueType = GetType(Double)

                            grid(calibrationCounter, COL_NR_CALC_CONC).CellValue = Double.Parse(calibItem.CalculatedConcentration, CultureInfo.InvariantCulture)
                        End If
                    End If

                    ' This value is compared with the next item's concentration to detect a
                    ' new dilution.
                    prevDilution = calibItem.SampleConcentration


                Next

            Next

            ' Add the last average row
            If grid.RowCount <> 0 Then
                ' Add a new row in the grid
                With CType(grid.Model.Data, GridData)
                    ' The final group has no following concentration change, so its Avg. row
                    ' is added here and no blank row follows it.
                    .RowCount += 1
                End With
                grid.ResetVolatileData()

                calibrationCounter += 1
                grid(calibrationCounter, COL_NR_FILE_NUMBER).Text = "Avg."
                ' colorIndex stays 0, so this uses the first entry of _gridColorArray, which
                ' must hold at least one color.
                grid.RowStyles(calibrationCounter).BackColor = _gridColorArray(colorIndex) ' Same color as the chart title

                If relativeResponses.Count <> 0 And calibItemCollection.Count <> 0 Then
                    concentrations = ArrayListToDouble(calibItemCollection)
                    Try
                        cv = Statistics.CV(concentrations)
                        grid(calibrationCounter, COL_NR_CV).CellValueType = GetType(Double) ' Store cv in grid as double value.
                        grid(calibrationCounter, COL_NR_CV).CellValue = cv
                    Catch iex As SolratoMathException
                        grid(calibrationCounter, COL_NR_CV).Text = "N/A"
                    End Try

                    responses = ArrayListToDouble(relativeResponses)
                    Try
                        avgResponse = Statistics.Average(responses)
                        grid(calibrationCounter, COL_NR_RESPONSE).CellValueType = GetType(Double)
                        grid(calibrationCounter, COL_NR_RESPONSE).CellValue = avgResponse
                    Catch iex As SolratoMathException
                        grid(calibrationCounter, COL_NR_RESPONSE).Text = "N/A"
                    End Try

                    Try
                        avgCalConc = Statistics.Average(concentrations)
                        grid(calibrationCounter, COL_NR_CALC_CONC).CellValueType = GetType(Double)
                        grid(calibrationCounter, COL_NR_CALC_CONC).CellValue = avgCalConc
                    Catch iex As SolratoMathException
                        grid(calibrationCounter, COL_NR_CALC_CONC).Text = "N/A"
                    End Try
                End If
                grid.RowStyles(calibrationCounter - 1).Borders.Bottom = New GridBorder(GridBorderStyle.Solid) ' Solid line above the avg. row
                grid.RowStyles(calibrationCounter).Borders.Top = New GridBorder(GridBorderStyle.Dash) ' Dashed line at the top of the avg. row
            End If


            ' Add a no content row if there are no calibrations at all for this selection
            If excCalibCol.Count = 0 Then
                grid.FloatCellsMode = Syncfusion.Windows.Forms.Grid.GridFloatCellsMode.BeforeDisplayCalculation
                grid.DefaultGridBorderStyle = GridBorderStyle.Solid
                With CType(grid.Model.Data, GridData)
                    ' This adds MENU_EXCLUDECURVE_INDEX (10) rows so that row 6 exists for the
                    ' message. Changing that constant below 6 would leave no row for it.
                    .RowCount += MENU_EXCLUDECURVE_INDEX
                End With
                grid.ResetVolatileData()
                grid(6, 2).Font.Bold = True
                grid(6, 2).TextColor = Color.Red
                grid(6, 2).TextAlign = GridTextAlign.Center
                grid(6, 2).Text = "No calibration curves exist for these settings"
            End If

            grid.ReadOnly = True
            grid.EndUpdate()
            grid.Refresh()


        Catch ex As Exception
            MsgBox("ConcentrationAnalysis:FillCalibrationGridForExport " + ex.Message())

        End Try
    End Sub
    ' End FillCalibrationGridForExport

#End Region

End Class
