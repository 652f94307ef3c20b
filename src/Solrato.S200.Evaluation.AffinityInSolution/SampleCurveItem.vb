' Builds one sample curve for the affinity-in-solution evaluation: it collects the sample cycles
' that match a sample name and a fixed concentration B, asks each point to estimate its B
' concentration from the calibration expression, then fits KD to those estimates against
' concentration A. The constructors run a fixed sequence (init fields, gather points, apply saved
' settings, estimate, fit), and every later display, export, print and save call reads the _points
' list and the _validState and _expression that UpdateFit leaves behind. The grid, the sample
' chart and the report show the same points, and grid rows are mapped back to points through their
' file and cycle numbers.
Option Strict On
Option Explicit On

Imports System.Collections.Specialized
Imports System.Xml
Imports Solrato.S200.SharedModules
Imports System.Drawing
Imports AxBchartLib
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.AffinityCalibration
Imports Solrato.XmlManagement
Imports Solrato.Data.EvaluationDataManagement
Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.Math.Expression
Imports Syncfusion.Windows.Forms.Grid
Imports System.Drawing.Imaging
Imports Solrato.Math
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.Data.DataManagementBase

#Region "SampleCurveItem"

Friend Class SampleCurveItem

#Region "Enum SampleGridMode"

    ''' <summary>
    ''' Picks how UpdateGrid formats cells: rounded values for on-screen use, full precision in the
    ''' current culture for Excel, and full precision in the invariant culture for XML.
    ''' </summary>
    Private Enum SampleGridMode
        WizardOrResult
        ExportToXML
        ExportToExcel
    End Enum

#End Region

#Region "Fields"

    ''' <summary>
    ''' Holds SamplePointItem objects in the order they were read from the data, which is also the
    ''' grid row order and the report row order.
    ''' </summary>
    Private _points As ArrayList
    ''' <summary>
    ''' Set only by UpdateFit; every other member that shows fit results checks it for Valid before
    ''' touching _expression.
    ''' </summary>
    Private _validState As SampleCurveValidState
    ''' <summary>
    ''' Range of concentration A over the included valid points, set by UpdateFit and used as the
    ''' x-range of the drawn fit curve.
    ''' </summary>
    Private _minConcA As Double
    Private _maxConcA As Double
    Private _curveName As String
    Private _sampleName As String
    ''' <summary>
    ''' Constant concentration B of this sample; a point joins the curve only if its own ConcBFix
    ''' equals this value exactly, and the value also seeds the fitted concB parameter.
    ''' </summary>
    Private _concBFix As Double
    Private _reportPointName As String
    Private _responseType As ResponseTypes
    Private _concUnit As String
    ''' <summary>
    ''' When false, the file column is hidden in the grid and left blank in the report, because
    ''' every point comes from the same file.
    ''' </summary>
    Private _moreThanOneResultFile As Boolean
    ''' <summary>
    ''' Stays Nothing until UpdateFit passes all point-count checks, so KDMolar, SEKDMolar, TValueKD
    ''' and Chi2 need a curve that reached the fit.
    ''' </summary>
    Private _expression As Expression

#End Region

#Region "Const._..."

    ''' <summary>
    ''' Free B concentration in a 1:1 binding equilibrium, as a function of total A, total B and KD.
    ''' Example: concB=10, concA=4, KD=0 gives 0.5*6 + (0.25*196 - 40)^0.5 = 3 + 3 = 6, i.e. all of
    ''' A is bound.
    ''' </summary>
    Private Const _MODEL As String = "0.5*(concB-concA-KD) +(0.25*((concA+concB+KD)^2) -(concA*concB))^0.5"
    Private Const _PARAMETER_CONCA As String = "concA"
    ''' <summary>
    ''' KD's start value is passed as the text XMedian, and concB's start value is passed as the
    ''' invariant-culture text of _concBFix.
    ''' </summary>
    Private Const _PARAMETER_KD As String = "KD"
    Private Const _PARAMETER_KD_START As String = "XMedian"
    Private Const _PARAMETER_CONCB As String = "concB"

    ''' <summary>
    ''' Column 0 exists but stays hidden; file and cycle text in columns 1 and 2 are what the
    ''' row-to-point lookups parse back.
    ''' </summary>
    Private Const _COL_FILE As Integer = 1
    Private Const _COL_FILE_TEXT As String = "File #"
    Private Const _COL_FILE_WIDTH As Integer = 30
    Private Const _COL_CYCLE As Integer = 2
    Private Const _COL_CYCLE_TEXT As String = "Cycle #"
    Private Const _COL_CYCLE_WIDTH As Integer = 40
    Private Const _COL_CONCA As Integer = 3
    Private Const _COL_CONCA_TEXT As String = "Conc. A"
    Private Const _COL_CONCA_WIDTH As Integer = 60
    Private Const _COL_RESPONSE As Integer = 4
    Private Const _COL_RESPONSE_TEXT_RESPONSE As String = "Response (RU)"
    Private Const _COL_RESPONSE_TEXT_SLOPE As String = "Slope (RU/s)"
    Private Const _COL_RESPONSE_WIDTH As Integer = 65
    Private Const _COL_CALC_CONCB As Integer = 5
    Private Const _COL_CALC_CONCB_TEXT As String = "Calc. Conc. Beq"
    Private Const _COL_CALC_CONCB_WIDTH As Integer = 100
    Private Const _COL_INCLUDED As Integer = 6
    Private Const _COL_INCLUDED_TEXT As String = "Included"
    Private Const _COL_INCLUDED_WIDTH As Integer = 100

    ''' <summary>
    ''' _LINE_COLOR is a field rather than a constant because Color cannot be declared Const, so
    ''' each constructor assigns it.
    ''' </summary>
    Private Const _LINE_STYLE As Integer = 0
    Private Const _LINE_WIDTH As Integer = 0
    Private _LINE_COLOR As Color

    Private Const _X_AXIS_LABEL As String = "Concentration A"
    Private Const _Y_AXIS_LABEL As String = "Calculated concentration Beq"

    ''' <summary>
    ''' Used as the minimum for all three UpdateFit checks (valid points, included points and
    ''' distinct concentration A values), not only the distinct-concentration one.
    ''' </summary>
    Private Const _MIN_NUMBER_OF_UNIQUE_CONCENTRATIONS_FOR_FIT As Integer = 3

    Private Const _START_MESSAGE As String = "The data cannot be fitted to the model because: " & ControlChars.CrLf
    Private Const _FITTING_FAILED As String = "The data quality is too low."
    Private Const _TOO_FEW_DATAPOINTS_FOR_FITTING As String = "There are too few valid data points."

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Used only by Clone, which fills every other field itself; it still sets the line colour so
    ''' clones draw the fit in the same colour.
    ''' </summary>
    Private Sub New()
        _LINE_COLOR = Color.Red
    End Sub

    ''' <summary>
    ''' Builds a curve from live data using only cycles that are included in the data. The order
    ''' matters: GetPoints reads the fields set before it, estimation must precede UpdateFit because
    ''' the fit uses each point's calculated B concentration.
    ''' </summary>
    Friend Sub New(ByVal dataReader As DataReader, ByVal curveName As String, ByVal reportPointName As String, ByVal responseType As ResponseTypes, _
                   ByVal sampleName As String, ByVal sampleConcBFix As Double, ByVal concUnit As String, _
                   ByVal calibCurveExpression As ExpressionBase, ByVal minValue As Double, ByVal maxValue As Double)
        _LINE_COLOR = Color.Red
        InitMemberVariables(dataReader, curveName, reportPointName, responseType, concUnit)
        _sampleName = sampleName
        _concBFix = sampleConcBFix
        GetPoints(dataReader, False)
        CalculateUnknownConcentrations(calibCurveExpression, minValue, maxValue)
        UpdateFit()
    End Sub

    ''' <summary>
    ''' Rebuilds a curve from saved settings. Excluded cycles are gathered too, so LoadPointSettings
    ''' can restore points the user had kept in the list but switched off.
    ''' </summary>
    Friend Sub New(ByVal dataReader As DataReader, ByVal curveName As String, ByVal reportPointName As String, ByVal responseType As ResponseTypes, _
                   ByVal section As XmlSection, ByVal concUnit As String, _
                   ByVal calibCurveExpression As ExpressionBase, ByVal minValue As Double, ByVal maxValue As Double)
        _LINE_COLOR = Color.Red
        InitMemberVariables(dataReader, curveName, reportPointName, responseType, concUnit)
        _sampleName = section.GetString("SampleCurve")
        _concBFix = section.GetDouble("ConstantConcentrationB")
        GetPoints(dataReader, True)
        LoadPointSettings(section)
        CalculateUnknownConcentrations(calibCurveExpression, minValue, maxValue)
        UpdateFit()
    End Sub

#End Region

#Region "Init and load points"

    Private Sub InitMemberVariables(ByVal dataReader As DataReader, ByVal curveName As String, ByVal reportPointName As String, ByVal responseType As ResponseTypes, ByVal concUnit As String)
        _curveName = curveName
        _reportPointName = reportPointName
        _responseType = responseType
        ' Checked once here; later changes to the reader do not update the grid and report
        ' file-column handling.
        _moreThanOneResultFile = (dataReader.NumberOfResultFiles > 1)
        _concUnit = concUnit
    End Sub

    ''' <summary>
    ''' alsoExcludedCycles=True lets cycles marked as excluded in the data still become points.
    ''' SampleName must already hold the sample name, and only points whose own ValidState is Valid
    ''' and whose fixed B matches _concBFix exactly are kept.
    ''' </summary>
    Private Sub GetPoints(ByVal dataReader As DataReader, ByVal alsoExcludedCycles As Boolean)
        _points = New ArrayList
        Dim selection As New DataSelection
        selection.AddCycleASP(CycleASP.Sample)
        selection.AddCurve(_curveName)
        For Each curve As CurveItem In dataReader.GetCurves(selection)
            If curve.Cycle.IsIncluded Or alsoExcludedCycles Then
                Dim sampleKeyword As KeywordItem = curve.GetKeyword(KeywordType.Sample)
                If Not (sampleKeyword Is Nothing) Then
                    If sampleKeyword.Value = SampleName Then
                        Dim point As New SamplePointItem(curve, _responseType, _reportPointName, dataReader.NumberOfResultFiles > 1, _concUnit)
                        If point.ConcBFix = _concBFix And point.ValidState = SamplePointValidState.Valid Then
                            _points.Add(point)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps only points whose file-and-cycle key is listed under IncludedPoints, in their original
    ''' order, then marks as not included those also listed under ExcludedPoints. An empty
    ''' IncludedPoints list leaves no points, and UpdateFit then reports TooFewValidPoints.
    ''' </summary>
    Private Sub LoadPointSettings(ByVal section As XmlSection)
        Dim newPoints As New ArrayList
        Dim includedPoints As New StringCollection
        Dim excludedPoints As New StringCollection
        For Each nodeToCollect As XmlNode In section.GetChildNodes("IncludedPoints")
            includedPoints.Add(nodeToCollect.InnerText)
        Next
        For Each nodeToCollect As XmlNode In section.GetChildNodes("ExcludedPoints")
            excludedPoints.Add(nodeToCollect.InnerText)
        Next
        For Each point As SamplePointItem In _points
            If includedPoints.Contains(point.FileAndCycleNumber) Then
                newPoints.Add(point)
            End If
        Next
        _points = newPoints
        ' Runs after the filter, so an excluded-list key that is not in the kept list has no
        ' effect.
        For Each point As SamplePointItem In _points
            If excludedPoints.Contains(point.FileAndCycleNumber) Then
                point.Included = False
            End If
        Next
    End Sub

#End Region

#Region "Process"

    ''' <summary>
    ''' Must run again whenever the calibration expression or its range changes, followed by
    ''' UpdateFit, because the fit reads each point's calculated B.
    ''' </summary>
    Friend Sub CalculateUnknownConcentrations(ByVal expression As ExpressionBase, ByVal minValue As Double, ByVal maxValue As Double)
        For Each point As SamplePointItem In _points
            point.UpdateEstimation(expression, minValue, maxValue)
        Next
    End Sub

    ''' <summary>
    ''' Checks are tried in order and the first failure wins. Example: 5 valid points, 4 included,
    ''' but only 2 distinct concentration A values gives TooFewIncludedValidUniqueConcA, and
    ''' _expression keeps its previous value.
    ''' </summary>
    Friend Sub UpdateFit()
        Dim numberOfValidPoints As Integer
        Dim numberOfIncludedPoints As Integer
        Dim numberOfIncludedValidUniqueConcentrationsA As Integer
        ExaminePoints(numberOfValidPoints, numberOfIncludedPoints, numberOfIncludedValidUniqueConcentrationsA)
        If numberOfValidPoints < _MIN_NUMBER_OF_UNIQUE_CONCENTRATIONS_FOR_FIT Then
            _validState = SampleCurveValidState.TooFewValidPoints
            Return
        ElseIf numberOfIncludedPoints < _MIN_NUMBER_OF_UNIQUE_CONCENTRATIONS_FOR_FIT Then
            _validState = SampleCurveValidState.TooFewIncludedPoints
            Return
        ElseIf numberOfIncludedValidUniqueConcentrationsA < _MIN_NUMBER_OF_UNIQUE_CONCENTRATIONS_FOR_FIT Then
            _validState = SampleCurveValidState.TooFewIncludedValidUniqueConcA
            Return
        End If
        ' Starting at the extreme doubles means the first included point sets both bounds.
        _minConcA = Double.MaxValue
        _maxConcA = Double.MinValue
        ' Sized from the included-valid count from ExaminePoints, which uses the same Valid and
        ' Included test as the loop below, so every slot is filled.
        Dim concA(numberOfIncludedPoints - 1) As Double
        Dim concB(numberOfIncludedPoints - 1) As Double
        Dim pointCount As Integer = 0
        For Each point As SamplePointItem In _points
            If point.Valid AndAlso point.Included Then
                concA(pointCount) = point.ConcAVariable
                concB(pointCount) = point.ConcBCalculated
                pointCount += 1
                _minConcA = System.Math.Min(_minConcA, point.ConcAVariable)
                _maxConcA = System.Math.Max(_maxConcA, point.ConcAVariable)
            End If
        Next
        ' A new expression per fit, so earlier fitted parameter values are not carried over; both
        ' KD and concB are fitted, with concB starting at the fixed concentration.
        _expression = New Expression(_MODEL, _PARAMETER_CONCA)
        _expression.AddParameter(_PARAMETER_KD, ParameterFitType.Fit, True, _PARAMETER_KD_START)
        _expression.AddParameter(_PARAMETER_CONCB, ParameterFitType.Fit, True, _concBFix.ToString(System.Globalization.NumberFormatInfo.InvariantInfo))
        Try
            _expression.Fit(concA, concB)
            _validState = SampleCurveValidState.Valid
        Catch ex As SolratoMathException
            ' Only a FittingFailed math exception marks the curve as failed; other exceptions of
            ' this type leave it Valid, and exceptions of any other type propagate to the caller.
            If (ex.Type = SolratoMathExceptionType.FittingFailed) Then
                _validState = SampleCurveValidState.FittingFailed
            Else
                _validState = SampleCurveValidState.Valid
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes every part of the step control from the current fit state, so UpdateFit must have
    ''' run for the parameters text and fit line to match the points.
    ''' </summary>
    Friend Sub UpdateAffinityControl(ByVal affinityControl As AffinityStepUserControl, ByVal displayPointLabels As Boolean)
        UpdateGrid(affinityControl.Grid, SampleGridMode.WizardOrResult)
        UpdateParametersTextBox(affinityControl.ParametersRichTextBox)
        UpdateSampleChart(affinityControl.Chart, displayPointLabels)
        ' Update info
        affinityControl.SampleNameLabelText = _sampleName
        affinityControl.ConcBLabelText = NumberFormatter.FormatToMaxDigits(_concBFix, 4, System.Globalization.NumberFormatInfo.CurrentInfo) & " (" & _concUnit & ")"
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the whole grid, with header texts in row 0 and one row per point from
    ''' row 1. Editing is enabled only while cells are written, and BeginUpdate/EndUpdate wrap the
    ''' fill so the grid repaints once.
    ''' </summary>
    Private Sub UpdateGrid(ByVal grid As GridControl, ByVal gridMode As SampleGridMode)
        With grid
            .ReadOnly = False
            .BeginUpdate()
            .RowCount = 0
            .ClearCells(GridRangeInfo.Table, False)
            ' Update properties
            grid.Cols.Hidden(0) = True ' Invisible but needed for selection
            Select Case gridMode
                Case SampleGridMode.WizardOrResult
                    ' In export modes the file column's hidden state is not set here, so it keeps
                    ' whatever state the grid already had.
                    .Cols.Hidden(_COL_FILE) = Not _moreThanOneResultFile
                Case SampleGridMode.ExportToXML, SampleGridMode.ExportToExcel
                    .Cols.Hidden(_COL_INCLUDED) = False
            End Select
            Select Case gridMode
                Case SampleGridMode.WizardOrResult
                    .Cols.Hidden(_COL_INCLUDED) = True
                Case SampleGridMode.ExportToXML, SampleGridMode.ExportToExcel
                    .Cols.Hidden(_COL_INCLUDED) = False
            End Select
            ' Settings
            .ColCount = _COL_INCLUDED
            ' Row count is set before the header and rows are written, since cells outside the
            ' current row range are not shown.
            .RowCount = _points.Count
            .Item(0, _COL_FILE).Text = _COL_FILE_TEXT
            .ColWidths(_COL_FILE) = _COL_FILE_WIDTH
            .Item(0, _COL_CYCLE).Text = _COL_CYCLE_TEXT
            .ColWidths(_COL_CYCLE) = _COL_CYCLE_WIDTH
            .Item(0, _COL_CONCA).Text = _COL_CONCA_TEXT & " (" & _concUnit & ")"
            .ColWidths(_COL_CONCA) = _COL_CONCA_WIDTH
            Select Case _responseType
                Case ResponseTypes.RelativeResponse
                    .Item(0, _COL_RESPONSE).Text = _COL_RESPONSE_TEXT_RESPONSE
                Case ResponseTypes.Slope
                    .Item(0, _COL_RESPONSE).Text = _COL_RESPONSE_TEXT_SLOPE
            End Select
            .ColWidths(_COL_RESPONSE) = _COL_RESPONSE_WIDTH
            .Item(0, _COL_CALC_CONCB).Text = _COL_CALC_CONCB_TEXT & " (" & _concUnit & ")"
            .ColWidths(_COL_CALC_CONCB) = _COL_CALC_CONCB_WIDTH
            .Item(0, _COL_INCLUDED).Text = _COL_INCLUDED_TEXT
            .ColWidths(_COL_INCLUDED) = _COL_INCLUDED_WIDTH
            ' Insert points
            Dim row As Integer = 1
            For Each point As SamplePointItem In _points
                .RowStyles(row).HorizontalAlignment = GridHorizontalAlignment.Right
                ' Written even when the file column is hidden, because GetSamplePoint and
                ' SelectRowInGrid parse these cells.
                .Item(row, _COL_FILE).Text = point.FileNumber.ToString
                .Item(row, _COL_CYCLE).Text = point.CycleNumber.ToString
                Select Case gridMode
                    Case SampleGridMode.WizardOrResult
                        ' Concentration A is written with full precision in every mode, while
                        ' response and calculated B are rounded only on screen: 1 decimal for
                        ' response, 4 significant digits for slope and B.
                        .Item(row, _COL_CONCA).Text = point.ConcAVariable.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
                        Select Case _responseType
                            Case ResponseTypes.RelativeResponse
                                .Item(row, _COL_RESPONSE).Text = NumberFormatter.FormatDecimals(point.Value, 1, System.Globalization.NumberFormatInfo.CurrentInfo)
                            Case ResponseTypes.Slope
                                .Item(row, _COL_RESPONSE).Text = NumberFormatter.FormatToSignificantDigits(point.Value, 4, System.Globalization.NumberFormatInfo.CurrentInfo)
                        End Select
                        If point.ValidState = SamplePointValidState.Valid Then
                            .Item(row, _COL_CALC_CONCB).Text = NumberFormatter.FormatToSignificantDigits(point.ConcBCalculated, 4, System.Globalization.NumberFormatInfo.CurrentInfo)
                        Else
                            .Item(row, _COL_CALC_CONCB).Text = "N/A"
                        End If
                    Case SampleGridMode.ExportToExcel
                        .Item(row, _COL_CONCA).Text = point.ConcAVariable.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
                        .Item(row, _COL_RESPONSE).Text = point.Value.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
                        If point.ValidState = SamplePointValidState.Valid Then
                            .Item(row, _COL_CALC_CONCB).Text = point.ConcBCalculated.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
                        Else
                            .Item(row, _COL_CALC_CONCB).Text = "N/A"
                        End If
                    Case SampleGridMode.ExportToXML
                        ' Invariant culture keeps the decimal separator a dot, so the exported XML
                        ' reads the same on any locale.
                        .Item(row, _COL_CONCA).Text = point.ConcAVariable.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                        .Item(row, _COL_RESPONSE).Text = point.Value.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                        If point.ValidState = SamplePointValidState.Valid Then
                            .Item(row, _COL_CALC_CONCB).Text = point.ConcBCalculated.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                        Else
                            .Item(row, _COL_CALC_CONCB).Text = "N/A"
                        End If
                End Select
                If point.Included Then
                    .Item(row, _COL_INCLUDED).Text = "Yes"
                Else
                    .Item(row, _COL_INCLUDED).Text = "No"
                End If
                ' Style
                If point.Included Then
                    .RowStyles(row).Font.FontStyle = FontStyle.Regular
                    .RowStyles(row).TextColor = Color.Black
                Else
                    .RowStyles(row).Font.FontStyle = FontStyle.Strikeout
                    .RowStyles(row).TextColor = Color.Red
                End If
                row += 1
            Next
            .ReadOnly = True
            .EndUpdate()
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Formats other than Excel and Xml leave the grid untouched.
    ''' </summary>
    Friend Sub UpdateGridForExport(ByRef grid As GridControl, ByVal format As ExportFormat)
        Select Case format
            Case ExportFormat.Excel
                UpdateGrid(grid, SampleGridMode.ExportToExcel)
            Case ExportFormat.Xml
                UpdateGrid(grid, SampleGridMode.ExportToXML)
        End Select
    End Sub

    Friend Sub UpdateGridForPrint()

    End Sub

    ''' <summary>
    ''' Rebuilds the chart with redraw off: clears all points and curves, sets axis labels, draws
    ''' the valid points, adds the fit curve when valid, then rescales. Chart calls that return a
    ''' non-OK code throw BChartException, so a failure stops the rebuild with redraw still off.
    ''' </summary>
    Private Sub UpdateSampleChart(ByVal chart As AxBchart, ByVal displayPointLabels As Boolean)
        chart.AutoRedraw = False
        Dim resCode As Integer
        With chart
            resCode = BChart5.cPointRemoveAll(.lChart)
            If resCode <> BCE_OK Then
                Throw New BChartException("cPointRemoveAll", resCode)
            End If
            resCode = BChart5.cCrvDeleteAll(.lChart)
            If resCode <> BCE_OK Then
                Throw New BChartException("cCrvDeleteAll", resCode)
            End If
            ' Each LabelText applies to the label slot chosen by the LabelId set just before it,
            ' so these assignments must stay in pairs.
            .LabelId = CType(BCLP_CB, Short)
            .LabelText = _X_AXIS_LABEL
            .LabelId = CType(BCLP_RB, Short)
            .LabelText = "(" & _concUnit & ")"
            .LabelId = CType(BCLP_LC, Short)
            .LabelText = _Y_AXIS_LABEL
            .LabelId = CType(BCLP_LT, Short)
            .LabelText = "(" & _concUnit & ")"
        End With
        ' Sample points
        For Each point As SamplePointItem In _points
            ' Points that are valid but excluded are still drawn; DrawSampleChart receives the
            ' point and decides how it looks.
            If point.Valid Then
                point.DrawSampleChart(chart, displayPointLabels)
            End If
        Next
        ' Fit line
        If (Me._validState = SampleCurveValidState.Valid) Then
            ' The fit curve spans only from the smallest to the largest included concentration A,
            ' and a negative return code marks failure for this call.
            resCode = BChart5.cCrvExprCreate(chart.lChart, "ToDo", _expression.BChart5Expression, _minConcA, _maxConcA, 0, 0, ColorTranslator.ToWin32(_LINE_COLOR))
            If resCode < 0 Then
                Throw New BChartException("cCrvExprCreate", resCode)
            End If
        End If
        Dim btmMargin As Integer = 28
        Dim leftOrRightMargin As Integer = 28
        BChart5Util.BChartRescale(chart, False, btmMargin, leftOrRightMargin)
        chart.AutoRedraw = True
    End Sub

    ''' <summary>
    ''' Adds points to a chart owned by the calibration view without clearing it, so the caller is
    ''' responsible for removing earlier points.
    ''' </summary>
    Friend Sub UpdateCalibrationChart(ByVal chart As AxBchart, ByVal showPointLabels As Boolean)
        For Each point As SamplePointItem In _points
            If point.Valid Then
                point.DrawCalibrationChart(chart, showPointLabels)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the first point with this file and cycle number, or Nothing when no point matches.
    ''' </summary>
    Private Function GetSamplePoint(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As SamplePointItem
        For Each samplePoint As SamplePointItem In _points
            If (samplePoint.FileNumber = fileNumber And samplePoint.CycleNumber = cycleNumber) Then
                Return samplePoint
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a point only when exactly one selection range covers a single row; otherwise
    ''' Nothing. File and cycle texts are read from columns 1 and 2, and Integer.Parse throws if
    ''' those cells do not hold integers.
    ''' </summary>
    Friend Function GetSamplePoint(ByVal grid As GridControl) As SamplePointItem
        If grid.Selections.Count <> 1 Then
            Return Nothing
        End If
        Dim selectedRows As GridRangeInfo = grid.Selections.GetSelectedRows(True, False)(0)
        If selectedRows.Top <> selectedRows.Bottom Then
            Return Nothing
        End If
        Dim fileNumber As Integer = Integer.Parse(grid.Item(selectedRows.Top, 1).Text)
        Dim cycleNumber As Integer = Integer.Parse(grid.Item(selectedRows.Top, 2).Text)
        Return GetSamplePoint(fileNumber, cycleNumber)
    End Function

    ''' <summary>
    ''' The item data packs file number, cycle number and included flag; only file and cycle are
    ''' used for the lookup.
    ''' </summary>
    Friend Function GetSamplePoint(ByVal pointItemData As Integer) As SamplePointItem
        Dim fileNumber As Integer
        Dim cycleNumber As Integer
        Dim included As Boolean
        SamplePointItem.FromItemData(pointItemData, fileNumber, cycleNumber, included)
        Return GetSamplePoint(fileNumber, cycleNumber)
    End Function

    ''' <summary>
    ''' True only when more than the minimum number of distinct concentration A values are included.
    ''' Example: 4 distinct values gives True, 3 gives False, even if the point to exclude shares
    ''' its concentration with another point.
    ''' </summary>
    Friend Function IsItPossibleToExcludeOneMorePoint() As Boolean
        Dim numberOfValidPoints As Integer
        Dim numberOfIncludedPoints As Integer
        Dim numberOfIncludedValidUniqueConcentrationsA As Integer
        ExaminePoints(numberOfValidPoints, numberOfIncludedPoints, numberOfIncludedValidUniqueConcentrationsA)
        If numberOfIncludedValidUniqueConcentrationsA > _MIN_NUMBER_OF_UNIQUE_CONCENTRATIONS_FOR_FIT Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Scans grid rows 1 to RowCount for the point's file and cycle numbers. If no row matches, the
    ''' loop ends with row equal to RowCount + 1 and that index is passed to SelectRange.
    ''' </summary>
    Friend Sub SelectRowInGrid(ByVal grid As GridControl, ByVal selectedPoint As SamplePointItem)
        grid.Selections.Clear()
        Dim row As Integer = 1
        Dim cycleNumber As Integer
        While row <= grid.RowCount
            Dim fileNumber As Integer = Integer.Parse(grid.Item(row, 1).Text)
            cycleNumber = Integer.Parse(grid.Item(row, 2).Text)
            If fileNumber = selectedPoint.FileNumber And cycleNumber = selectedPoint.CycleNumber Then
                Exit While
            End If
            row += 1
        End While
        grid.Selections.SelectRange(GridRangeInfo.Row(row), True)
    End Sub

    ''' <summary>
    ''' Counts in one pass: all valid points, valid points that are included, and distinct
    ''' concentration A values among the included valid points.
    ''' </summary>
    Private Sub ExaminePoints(ByRef numberOfValidPoints As Integer, ByRef numberOfIncludedValidPoints As Integer, ByRef numberOfIncludedValidUniqueConcA As Integer)
        numberOfValidPoints = 0
        numberOfIncludedValidPoints = 0
        numberOfIncludedValidUniqueConcA = 0
        Dim concAList As New ArrayList
        For Each point As SamplePointItem In _points
            If point.Valid Then
                numberOfValidPoints += 1
                If point.Included Then
                    numberOfIncludedValidPoints += 1
                    ' ArrayList.Contains compares the boxed doubles with Equals, so only exactly
                    ' equal values merge; 1.0 and 1.0000001 count as two concentrations.
                    If Not (concAList.Contains(point.ConcAVariable)) Then
                        concAList.Add(point.ConcAVariable)
                    End If
                End If
            End If
        Next
        numberOfIncludedValidUniqueConcA = concAList.Count
    End Sub

    ''' <summary>
    ''' Any state other than Valid, including the too-few-points states, shows the red text "Fitting
    ''' Failed". The second statistic follows the shared FitStatistics setting: the standard error
    ''' in molar, or the unitless T value.
    ''' </summary>
    Private Sub UpdateParametersTextBox(ByVal rtfControl As RichTextBox)
        rtfControl.Clear()
        If (Me._validState = SampleCurveValidState.Valid) Then
            rtfControl.Text = "Parameters:" & ControlChars.CrLf & ControlChars.CrLf
            ' The heading is written as plain text first and then made bold by character range, so
            ' the range length must match the heading text.
            CommonUserControlFunctions.SetBoldText(0, "Parameters:".Length, rtfControl)
            'append text with bold KD
            CommonUserControlFunctions.AppendText(rtfControl, "KD = ", True, Color.Black)
            CommonUserControlFunctions.AppendText(rtfControl, NumberFormatter.FormatToSignificantDigits(Me.KDMolar, 4, System.Globalization.NumberFormatInfo.CurrentInfo) & " (M)" & ControlChars.CrLf, False, Color.Black)
            Select Case EvaluationItemBase.FitStatistics
                Case FitStatistics.StandardError
                    CommonUserControlFunctions.AppendText(rtfControl, "SE(KD) = ", True, Color.Black)
                    CommonUserControlFunctions.AppendText(rtfControl, NumberFormatter.FormatToSignificantDigits(Me.SEKDMolar, 4, System.Globalization.NumberFormatInfo.CurrentInfo) & " (M)" & ControlChars.CrLf, False, Color.Black)
                Case FitStatistics.TValue
                    CommonUserControlFunctions.AppendText(rtfControl, "T(KD) = ", True, Color.Black)
                    CommonUserControlFunctions.AppendText(rtfControl, NumberFormatter.FormatToSignificantDigits(Me.TValueKD, 4, System.Globalization.NumberFormatInfo.CurrentInfo) & ControlChars.CrLf, False, Color.Black)
            End Select
            'append text with bold Chi2
            CommonUserControlFunctions.AppendText(rtfControl, "Chi² = ", True, Color.Black)
            CommonUserControlFunctions.AppendText(rtfControl, NumberFormatter.FormatToSignificantDigits(_expression.Chi2, 4, System.Globalization.NumberFormatInfo.CurrentInfo), False, Color.Black)
        Else
            rtfControl.Text = "Fitting Failed"
            CommonUserControlFunctions.SetTextProperties(0, rtfControl.TextLength, rtfControl, True, Color.Red)
        End If
        rtfControl.ReadOnly = True
        rtfControl.Refresh()
    End Sub

#End Region

#Region "Save settings"

    ''' <summary>
    ''' allCycles receives every current point and excludedCycles only the switched-off points, the
    ''' same two-list shape LoadPointSettings reads back (a kept list that filters points and an
    ''' excluded list that clears Included).
    ''' </summary>
    Friend Sub SaveSettings(ByRef allCycles As XmlSection, ByRef excludedCycles As XmlSection)
        For Each point As SamplePointItem In _points
            Dim fileAndCycleNumberString As String = point.FileAndCycleNumber
            allCycles.AddChildNode("FileAndCycleNumber", fileAndCycleNumberString, XmlSectionValueNodeType.NotNull)
            If Not (point.Included) Then
                excludedCycles.AddChildNode("FileAndCycleNumber", fileAndCycleNumberString, XmlSectionValueNodeType.NotNull)
            End If
        Next
    End Sub

#End Region

#Region "Clone"

    ''' <summary>
    ''' Deep copy: each point and the expression are cloned, so editing the copy's inclusion flags
    ''' or refitting it leaves this curve unchanged. A curve that never reached the fit clones with
    ''' _expression left as Nothing.
    ''' </summary>
    Friend Function Clone() As SampleCurveItem
        Dim newCurve As New SampleCurveItem
        With newCurve
            ._validState = Me._validState
            ._minConcA = Me._minConcA
            ._maxConcA = Me._maxConcA
            If Not (Me._expression Is Nothing) Then
                ._expression = DirectCast(Me._expression.Clone, Expression)
            End If
            ._curveName = Me._curveName
            ._sampleName = Me._sampleName
            ._reportPointName = Me._reportPointName
            ._responseType = Me._responseType
            ._concUnit = Me._concUnit
            ._moreThanOneResultFile = Me._moreThanOneResultFile
            ._concBFix = Me._concBFix
            ._points = New ArrayList
            For Each point As SamplePointItem In Me._points
                ._points.Add(point.Clone)
            Next
        End With
        Return newCurve
    End Function

    ''' <summary>
    ''' Compares the cycles in the reader that carry this sample name with the current points. It
    ''' returns True if an included cycle has no point or a point exists for an excluded cycle; the
    ''' sample keyword is read from any one curve of each cycle.
    ''' </summary>
    Friend Function HasResultFileChangedOnEdit(ByVal dataReader As DataReader) As Boolean
        Dim cyclesOfInterest As New ArrayList
        For Each cycle As CycleItem In dataReader.Cycles
            Dim keyword As KeywordItem = cycle.Curves.AnyCurve.GetKeyword(KeywordType.Sample)
            If Not (keyword Is Nothing) Then
                If keyword.Value = _sampleName Then
                    cyclesOfInterest.Add(cycle)
                End If
            End If
        Next
        For Each cycle As CycleItem In cyclesOfInterest
            Dim samplePoint As SamplePointItem = GetSamplePoint(cycle.FileNumber, cycle.CycleNumber)
            If samplePoint Is Nothing And cycle.IsIncluded = True Then
                Return True
            ElseIf Not (samplePoint Is Nothing) And cycle.IsIncluded = False Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region "Printing"

    ''' <summary>
    ''' Fills the report section. The chart is rendered into an in-memory enhanced metafile at the
    ''' report's desired size; the reference DC is released once the metafile exists, and the
    ''' Metafile wrapper is created with ownership of the handle.
    ''' </summary>
    Friend Sub Print(ByVal e As PrepareReportSectionEventArgs, ByVal chart As AxBchart)
        Dim referenceDC As ReferenceDC = e.GetReferenceDC()
        Dim metaFile As Integer = BChart5.cChartCreateMemEMF(chart.lChart, referenceDC.DC, e.GetVariableProperty("Chart", VariableProperties.DesiredWidth), e.GetVariableProperty("Chart", VariableProperties.DesiredHeight))
        referenceDC.Dispose()
        e.Variables.SetVariable("Chart", New Imaging.Metafile(New IntPtr(metaFile), True))
        'fill in Labels on form
        e.Variables.SetVariable("Settings.SampleSelection", _sampleName)
        e.Variables.SetVariable("Settings.ConstConcB", _concBFix.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
        If _responseType = ResponseTypes.RelativeResponse Then
            e.Variables.SetVariable("Settings.ResponseUnit", "RU")
            e.Variables.SetVariable("Settings.ResponseTypeShort", "Response")
        Else
            e.Variables.SetVariable("Settings.ResponseUnit", "RU/s")
            e.Variables.SetVariable("Settings.ResponseTypeShort", "Slope")
        End If
        e.Variables.SetVariable("Settings.ConcUnit", _concUnit)
        'set parameters
        Dim row As TableRowItem
        Dim m As String = " (M)"
        ' Parameter values are written only for a valid fit; otherwise only the failure text is
        ' set, so templates must tolerate missing parameter variables.
        If (Me._validState = SampleCurveValidState.Valid) Then
            e.Variables.SetVariable("Params.Parameter1", _PARAMETER_KD)
            e.Variables.SetVariable("Params.Parameter1Value", NumberFormatter.FormatToSignificantDigits(Me.KDMolar, 4, System.Globalization.NumberFormatInfo.CurrentInfo) & m)
            Select Case EvaluationItemBase.FitStatistics
                Case FitStatistics.StandardError
                    e.Variables.SetVariable("Params.Parameter2", "SE(KD)")
                    e.Variables.SetVariable("Params.Parameter2Value", NumberFormatter.FormatToSignificantDigits(Me.SEKDMolar, 4, System.Globalization.NumberFormatInfo.CurrentInfo) & m)
                Case FitStatistics.TValue
                    e.Variables.SetVariable("Params.Parameter2", "T(KD)")
                    e.Variables.SetVariable("Params.Parameter2Value", NumberFormatter.FormatToSignificantDigits(Me.TValueKD, 4, System.Globalization.NumberFormatInfo.CurrentInfo))
            End Select
            e.Variables.SetVariable("Params.Parameter3", "Chi²")
            e.Variables.SetVariable("Params.Parameter3Value", NumberFormatter.FormatToSignificantDigits(Me.Chi2, 4, System.Globalization.NumberFormatInfo.CurrentInfo))
        Else
            e.Variables.SetVariable("Params.FittingFailed", "Fitting failed")
        End If
        'set columns and rows
        For Each point As SamplePointItem In _points
            row = e.TableRows.AddTableRow
            If (_moreThanOneResultFile) Then
                row.SetColumnVariable("SampleTable.File", point.FileNumber.ToString)
            Else
                row.SetColumnVariable("SampleTable.File", "")
            End If
            row.SetColumnVariable("SampleTable.Cycle", point.CycleNumber.ToString)
            row.SetColumnVariable("SampleTable.ConcA", point.ConcAVariable.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
            row.SetColumnVariable("SampleTable.Response", NumberFormatter.FormatDecimals(point.Value, 1, System.Globalization.NumberFormatInfo.CurrentInfo))
            If point.Valid Then
                row.SetColumnVariable("SampleTable.CalcConcBeq", NumberFormatter.FormatToSignificantDigits(point.ConcBCalculated, 4, System.Globalization.NumberFormatInfo.CurrentInfo))
            Else
                row.SetColumnVariable("SampleTable.CalcConcBeq", "N/A")
            End If
            If point.Included Then
                row.SetColumnVariable("SampleTable.Excluded", "")
            Else
                row.SetColumnVariable("SampleTable.Excluded", "True")
            End If
        Next
    End Sub

#End Region

#Region "Properties"

    Friend ReadOnly Property SampleName() As String
        Get
            Return _sampleName
        End Get
    End Property

    Friend ReadOnly Property Valid() As Boolean
        Get
            Return _validState = SampleCurveValidState.Valid
        End Get
    End Property

    Friend ReadOnly Property ConcBFix() As Double
        Get
            Return _concBFix
        End Get
    End Property

    ''' <summary>
    ''' Adds a reason only for TooFewValidPoints and FittingFailed; for other states the message
    ''' ends after the opening sentence.
    ''' </summary>
    Friend ReadOnly Property ErrorMessage() As String
        Get
            Dim message As String = _START_MESSAGE
            Select Case _validState
                Case SampleCurveValidState.TooFewValidPoints
                    message &= _TOO_FEW_DATAPOINTS_FOR_FITTING
                Case SampleCurveValidState.FittingFailed
                    message &= _FITTING_FAILED
            End Select
            Return message
        End Get
    End Property

    ''' <summary>
    ''' Converts the fitted KD from the curve's concentration unit to molar; NaN is passed as the
    ''' last argument of the conversion. Needs _expression, so only valid after a fit has run.
    ''' </summary>
    Friend ReadOnly Property KDMolar() As Double
        Get
            Dim KDM As Double
            ConcentrationConverter.RecalcConc(_expression.GetParameter(_PARAMETER_KD).Value, _concUnit, KDM, "M", Double.NaN)
            Return KDM
        End Get
    End Property

    Friend ReadOnly Property SEKDMolar() As Double
        Get
            Dim SEKDM As Double
            ConcentrationConverter.RecalcConc(_expression.GetParameter(_PARAMETER_KD).StandardError, _concUnit, SEKDM, "M", Double.NaN)
            Return SEKDM
        End Get
    End Property

    ''' <summary>
    ''' Ratio of fitted KD to its standard error, both in the curve's own unit, so the result is
    ''' unitless. Example: KD 20 nM with SE 4 nM gives 5.
    ''' </summary>
    Friend ReadOnly Property TValueKD() As Double
        Get
            Dim KDM As ExpressionParameter = _expression.GetParameter(_PARAMETER_KD)
            Return KDM.Value / KDM.StandardError
        End Get
    End Property

    Friend ReadOnly Property Chi2() As Double
        Get
            Return _expression.Chi2
        End Get
    End Property

#End Region

End Class

#End Region
