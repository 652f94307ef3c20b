' Fills a grid with the sample or control-sample results of the current calibration data, so they
' can be exported to a file. The cycle type picks both the source collection and the column
' layout. Each group in that collection adds one row per calibration item, then an "Avg." row and
' one blank row. The included items of a group collect calculated concentrations and responses in
' two lists, which feed the CV and the averages on that group's "Avg." row and are then cleared.
' Any exception other than SolratoMathException inside the statistics ends the fill and is
' reported in a message box.
#Region " Imports "

Imports Solrato.ApplicationFramework.Core
Imports Solrato.Data.DataContainerManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.EvaluationFramework
Imports Solrato.ExceptionManagement
Imports Solrato.Framework
Imports Solrato.Math
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules
Imports Syncfusion.Windows.Forms.Grid
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms

#End Region

Partial Public Class ConcentrationAnalysis
    Inherits EvaluationItemBase

#Region " Preserved class item definitions "

    ''' <summary>
    ''' Members take Short values from 0 in declared order, so LeftTop is 0 and RightBottom is 7.
    ''' </summary>
    Public Enum LabelPosition As Short
        LeftTop
        CenterTop
        RightTop
        LeftCenter
        RightCenter
        LeftBottom
        CenterBottom
        RightBottom
    End Enum

    ''' <summary>
    ''' Members take Short values from 0 in declared order, so Horizontal is 0 and VerticalBottomUp
    ''' is 3.
    ''' </summary>
    Public Enum LabelOrientation As Short
        Horizontal
        VerticalTopDown
        UpSideDown
        VerticalBottomUp
    End Enum

    Friend Delegate Sub OnCloseWindowEventHandler()

    Friend Delegate Sub OnShowEventHandler(ByVal MDIParent As Form)

#End Region

#Region " Members "


    ' This list contains the list of dilution factors for the samplegrid context menu


    Private d As Integer

#End Region


#Region " Private methods "

    ''' <summary>
    ''' Fills Results grids for export to file 
    ''' </summary>
    ''' <param name="grid">Reults grid</param>
    ''' <param name="theCycleType">CycleType</param>
    ''' <remarks>Used by File Export</remarks>
    Private Sub FillSampleGridForExport(ByVal grid As GridControl, ByVal theCycleType As CycleASP)
        ' Holds the grid row index last written; row 0 is the header row, so the first data row of
        ' the first group is 1.
        Dim numberOfSamples As Integer = 0
        Dim CalibrationSetIndex As Integer = 2

        Dim CurveCollection As Hashtable = Nothing
        Dim sampleGroup As CalibrationCurveItem
        Dim sampleGroupList As ArrayList
        Dim tempCell As String
        Dim sampleCV As Double
        Dim sampleConcentrationArray() As Double
        Dim avgResponseValue As Double
        Dim avgConcentrationValue As Double
        Dim t As Double
        Dim fillColumn As Integer
        Dim sampleControlIndex As Integer
        Dim fileNrColumn As Integer
        Dim cycleNrColumn As Integer
        Dim sampleIdColumn As Integer
        Dim sampleConcentrationColumn As Integer
        Dim responseColumn As Integer
        Dim calculatedValueColumn As Integer
        Dim compToExpectedColumn As Integer
        Dim cvColumn As Integer
        Dim curveFitColumn As Integer
        Dim dilutionFactorRow As Integer
        Dim inIncludedColumn As Integer
        Dim existDilFact As Boolean

        Dim summaryHashtable As Hashtable = _currentCalibrationData.CalibrationGroupCollection

        Dim midRespList As New ArrayList
        Dim responseArray() As Double
        Dim allSampleConcentrationList As New ArrayList
        Dim calcConcentration As Double

        ' Control samples use ten columns, with expected concentration at 4 and comparison to
        ' expected at 8. Samples use nine columns, with the dilution factor at 4, the calibration
        ' curve at 8 and Included at 9.
        If theCycleType = CycleASP.ControlSample Then
            fileNrColumn = 1
            cycleNrColumn = 2
            sampleIdColumn = 3
            sampleConcentrationColumn = 4
            responseColumn = 5
            calculatedValueColumn = 6
            cvColumn = 7
            compToExpectedColumn = 8
            curveFitColumn = 9
            inIncludedColumn = 10
        Else
            fileNrColumn = 1
            cycleNrColumn = 2
            sampleIdColumn = 3
            dilutionFactorRow = 4
            responseColumn = 5
            calculatedValueColumn = 6
            cvColumn = 7
            curveFitColumn = 8
            inIncludedColumn = 9
        End If

        ' Column 0 is hidden so the visible data starts at column 1, which is also where the
        ' "Avg." label goes.
        grid.HideCols(0) = True

        grid(0, fileNrColumn).Text = "File #"
        grid(0, cycleNrColumn).Text = "Cycle #"
        grid(0, sampleIdColumn).Text = "Sample Id"
        grid(0, cvColumn).Text = "CV    (%)"
        grid(0, curveFitColumn).Text = "Calib. Curve"

        grid(0, inIncludedColumn).Text = "Included"

        Try
            ' Check if dilution factor has been set to a value... else don't show it
            ' in the context menu
            If theCycleType = CycleASP.Sample Then
                grid(0, dilutionFactorRow).Text = "Dil. Fact."
                ' The loop stops at the first value that is above 0 and not 1. For {1, 2.5}
                ' existDilFact becomes True. For {1, 1} it stays False. A value of 0 or less sets
                ' it False but does not stop the loop, so {0, 3} still ends True.
                For Each value As Double In _dilutionFactorList
                    If value > 0 Then
                        If value = 1 Then
                            ' 1 is the default value and don't count as an actually 
                            ' set value... so don't display it in the context menu
                        Else
                            existDilFact = True
                            Exit For
                        End If
                    Else
                        existDilFact = False
                    End If
                Next

                If Not existDilFact Then
                End If
            Else
                'calculate comparison to expected only for control samples
                grid(0, compToExpectedColumn).Text = "Comp. to Expected (%)"
            End If

            ' BeginUpdate holds back painting until EndUpdate, and ReadOnly is lifted so the cells
            ' below can be written.
            grid.BeginUpdate()
            grid.ReadOnly = False

            fillColumn = 1

            ' Only these two cycle types assign CurveCollection. Any other type leaves it Nothing,
            ' and reading Count below then goes to the outer catch.
            Select Case theCycleType
                Case CycleASP.Sample
                    CurveCollection = _currentCalibrationData.SampleGroupCollection

                    grid(0, calculatedValueColumn).Text = "Calc. Conc.   (" & _currentCalibrationData.ConcentrationUnit & ")"

                Case CycleASP.ControlSample

                    CurveCollection = _currentCalibrationData.ControlSampleGroupCollection

                    grid(0, sampleConcentrationColumn).Text = "Conc.   (" & _currentCalibrationData.ConcentrationUnit & ")"

                    grid(0, calculatedValueColumn).Text = "Calc. Conc.   (" & _currentCalibrationData.ConcentrationUnit & ")"
            End Select

            grid.RowCount = 0
            ' Both CurveCollection and summaryHashtable are read with Integer keys from 1 to
            ' Count.
            For i As Integer = 1 To CurveCollection.Count
                sampleGroup = CType(CurveCollection(i), CalibrationCurveItem)
                sampleGroupList = sampleGroup.CalibrationItemSet.Items

                Dim groupCalibration As CalibrationCurveItem = CType(summaryHashtable(i), CalibrationCurveItem)

                For Each sampleItem As CalibrationItem In sampleGroupList
                    ' RelativeResponse wins over Slope. The column header follows the last item
                    ' that had a non-zero value of either, and an item with both at zero shows a
                    ' response of 0.
                    If sampleItem.RelativeResponse <> 0 Then
                        grid(0, responseColumn).Text = "Response (RU)"
                        t = sampleItem.RelativeResponse
                    ElseIf sampleItem.Slope <> 0 Then
                        grid(0, responseColumn).Text = "Slope (RU/s)"
                        t = sampleItem.Slope
                    Else
                        t = 0
                    End If
                    sampleControlIndex = i Mod CalibrationSetIndex
                    numberOfSamples = numberOfSamples + 1
                    ' The model grows by one row before its cells are written, and
                    ' ResetVolatileData makes the new row usable, so numberOfSamples is the new
                    ' row's index.
                    grid.Model.Data.RowCount += 1
                    grid.ResetVolatileData()

                    grid(numberOfSamples, cycleNrColumn).Text = sampleItem.CycleNumber
                    grid(numberOfSamples, sampleIdColumn).Text = sampleItem.SampleId
                    ' When no real dilution factor exists, every sample row shows 1 instead of the
                    ' item's own value.
                    If theCycleType = CycleASP.Sample Then
                        grid(numberOfSamples, dilutionFactorRow).CellValueType = GetType(Double)
                        If existDilFact Then
                            grid(numberOfSamples, dilutionFactorRow).CellValue = sampleItem.DilutionFactor
                        Else
                            grid(numberOfSamples, dilutionFactorRow).CellValue = 1
                        End If
                    End If

                    If theCycleType = CycleASP.ControlSample Then
                        grid(numberOfSamples, sampleConcentrationColumn).CellValueType = GetType(Double)
                        grid(numberOfSamples, sampleConcentrationColumn).CellValue = sampleItem.SampleConcentration
                    End If

                    grid(numberOfSamples, responseColumn).CellValueType = GetType(Double)
                    grid(numberOfSamples, responseColumn).CellValue = t

                    grid(numberOfSamples, fileNrColumn).CellValueType = GetType(Double)
                    grid(numberOfSamples, fileNrColumn).CellValue = sampleItem.FileNumber

                    If sampleItem.Included Then
                        grid(numberOfSamples, inIncludedColumn).Text = "Yes"
                    Else
                        grid(numberOfSamples, inIncludedColumn).Text = "No"
                    End If

                    ' Only items that are included and belong to an included group fill the
                    ' calculated concentration and curve columns and add values to the two
                    ' statistics lists. Excluded items show only their identity, response and
                    ' "No".
                    If sampleGroup.Included And sampleItem.Included Then
                        If (sampleItem.CalculatedConcentration = "N/A") Or (sampleItem.CalculatedConcentration = "") Then
                            grid(numberOfSamples, calculatedValueColumn).Text = sampleItem.CalculatedConcentration
                            allSampleConcentrationList.Add(sampleItem.CalculatedConcentration)
                            If theCycleType = CycleASP.ControlSample Then
                                grid(numberOfSamples, compToExpectedColumn).Text = "N/A"
                            End If
                        Else
                            ' The stored text is parsed with invariant culture. For example, "2.5"
                            ' with a dilution factor of 4 gives 10 when a real dilution factor
                            ' exists.
                            calcConcentration = Double.Parse(sampleItem.CalculatedConcentration, NumberFormatInfo.InvariantInfo)

                            ' Apply the dilution factor to the curve conc here:
                            If existDilFact Then
                                calcConcentration = calcConcentration * sampleItem.DilutionFactor
                            End If

                            grid(numberOfSamples, calculatedValueColumn).CellValueType = GetType(Double)
                            grid(numberOfSamples, calculatedValueColumn).CellValue = calcConcentration
                            ' The value is stored as invariant text, the same form as the stored
                            ' concentrations, so every entry in the list has one format before
                            ' conversion to an array.
                            allSampleConcentrationList.Add(calcConcentration.ToString(NumberFormatInfo.InvariantInfo))
                            If theCycleType = CycleASP.ControlSample Then
                                Try
                                    ' The result is a percentage of the expected concentration:
                                    ' 9.5 calculated against 10 expected gives 95. Any exception
                                    ' while dividing or formatting shows "N/A" instead.
                                    tempCell = DblToStrFull(100 * (calcConcentration / (sampleItem.SampleConcentration)))
                                Catch ex As Exception
                                    tempCell = "N/A"
                                End Try
                                grid(numberOfSamples, compToExpectedColumn).Text = tempCell
                            End If
                        End If

                        grid(numberOfSamples, curveFitColumn).CellValueType = GetType(Double)
                        grid(numberOfSamples, curveFitColumn).CellValue = sampleItem.CalibrationCurve

                        midRespList.Add(t.ToString(NumberFormatInfo.InvariantInfo))
                    End If
                Next
                'Add two blank rows between different sample curves
                If grid.RowCount <> 0 Then
                    ' Two rows are added: the first becomes the "Avg." row, and the second stays
                    ' empty as a separator before the next group.
                    grid.Model.Data.RowCount += 2
                    grid.ResetVolatileData()
                    numberOfSamples = numberOfSamples + 1

                    grid(numberOfSamples, fillColumn).CellValue = "Avg."

                    ' Both lists are filled together for each included item, so they are either
                    ' both empty or both filled. With no included items, the "Avg." row keeps only
                    ' its label.
                    If allSampleConcentrationList.Count <> 0 And midRespList.Count <> 0 Then

                        'Put sample Concentration and response median values in arrays
                        sampleConcentrationArray = ArrayListToDouble(allSampleConcentrationList)
                        ' The CV is computed over the calculated concentrations (with the dilution
                        ' factor applied), not over the responses.
                        Try
                            ' Only SolratoMathException becomes "N/A". Other exceptions end
                            ' the whole fill through the outer catch.
                            sampleCV = Statistics.CV(sampleConcentrationArray)
                            grid(numberOfSamples, cvColumn).CellValueType = GetType(Double)
                            grid(numberOfSamples, cvColumn).CellValue = sampleCV

                        Catch exp As SolratoMathException
                            grid(numberOfSamples, cvColumn).Text = "N/A"
                        End Try

                        responseArray = ArrayListToDouble(midRespList)
                        Try
                            avgResponseValue = Statistics.Average(responseArray)
                            grid(numberOfSamples, responseColumn).CellValueType = GetType(Double)
                            grid(numberOfSamples, responseColumn).CellValue = avgResponseValue

                        Catch exp As SolratoMathException

                            grid(numberOfSamples, responseColumn).CellValue = "N/A"
                        End Try

                        'Calculate Average control and sample concentrations
                        Try
                            avgConcentrationValue = Statistics.Average(sampleConcentrationArray)
                            grid(numberOfSamples, calculatedValueColumn).CellValueType = GetType(Double)
                            grid(numberOfSamples, calculatedValueColumn).CellValue = avgConcentrationValue

                        Catch exp As SolratoMathException

                            grid(numberOfSamples, calculatedValueColumn).CellValue = "N/A"
                        End Try


                        ' Clearing here keeps each group's statistics from mixing with the next
                        ' group's values.
                        allSampleConcentrationList.Clear()

                        midRespList.Clear()

                    End If
                    ' The row above the "Avg." row gets a solid bottom border, which closes the
                    ' group's data rows.
                    grid.RowStyles((numberOfSamples - 1)).Borders.Bottom = New GridBorder(GridBorderStyle.Solid)

                    ' Style the row below
                    ' To most importantly get the pen width to always
                    ' use the device unit instead of world units
                    ' in case of zooming.
                    grid.RowStyles(numberOfSamples).Borders.Top = New GridBorder(GridBorderStyle.Standard)
                    ' This step moves past the blank separator row, so the next group's first item
                    ' lands on the row after it.
                    numberOfSamples = numberOfSamples + 1
                End If
            Next

            ' The grid becomes read-only again once filling is done, and EndUpdate with Refresh
            ' repaints it in one pass.
            grid.ReadOnly = True

            grid.EndUpdate()
            grid.Refresh()

        Catch ex As Exception
            ' The message names this method in front of the exception text, and the rows written
            ' before the failure remain in the grid.
            [Shared].Util.EvalMessageBox("ConcentrationAnalysis:FillSampleGridForExport " & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub


#End Region


End Class
