' Runs a concentration fit for each included sample series and shows the results in a grid and a
' chart, as one step of a wizard. Init must run first, because every other member reads the
' calibration-free instance it stores and the grid it sets up. PrepareGrid then sizes the grid
' with hidden rows, and AddGridRow fills those rows in order from _currentRowIndex. Fit clones the
' model template for each included series and passes this control to the model's Fit call, while
' the button handlers only set flags exposed through AbortFit, AcceptFit and AbortCurrentFit.
' Selecting a grid row redraws the chart from the stored fit for that series, and the export
' methods copy the visible grid rows to Excel or XML.
Option Explicit On 
Option Strict On

Imports System
Imports System.Collections
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml

Imports Solrato.X100.SharedModules.ExportToExcel
Imports Solrato.X100.Evaluation.Shared


' ************************************************************
'   CLASS:   ConcentrationFitControl    (UserControl)
'
'   Purpose: Control for presentation of fit result
'
'   Inherits from: UserControl
'
'   Interfaces: IWizStep
'
'   Uses:    WizardGridControl, ConcChartControl
'
' ************************************************************
Public Class ConcentrationFitControl
    Inherits System.Windows.Forms.UserControl
    Implements IWizStep

#Region " Private members "

    ''' <summary>
    ''' Supplies the curve set, the model template and the chart display for all fits. It is set
    ''' only by Init.
    ''' </summary>
    Private _calibrationFreeConcInstance As CalibrationFreeConc
    ''' <summary>
    ''' Holds the fitted model clones in fit order. A series' FitIndex is used as a position in this
    ''' list, so only included series that reach the Add in Fit are stored here.
    ''' </summary>
    Private _fits As ArrayList
    ''' <summary>
    ''' Set by the abort button and cleared at the start of Fit. Once it is set, Fit batches grid
    ''' updates until the loop ends. It is exposed read-only as AbortFit.
    ''' </summary>
    Private _abortRemaining As Boolean
    ''' <summary>
    ''' Set by the accept button and reset to False before each series in Fit, so a click applies to
    ''' one series only.
    ''' </summary>
    Private _acceptFit As Boolean
    ''' <summary>
    ''' Set by the abort-current button and reset before each series in Fit, like _acceptFit.
    ''' </summary>
    Private _abortCurrentFit As Boolean
    ''' <summary>
    ''' Gray text colour for grid rows whose fit was aborted or failed.
    ''' </summary>
    Private ABORTED_ROW_TEXT_COLOR As Color = Color.FromArgb(100, 100, 100)
    ''' <summary>
    ''' Next grid row that AddGridRow writes to. PrepareGrid resets it to 1, since row 0 is the
    ''' header. Each AddGridRow call advances it by one row plus one row per cycle curve.
    ''' </summary>
    Private _currentRowIndex As Int32

#End Region


#Region " Constants "
    Private Const _NODE_SAMPLE As String = "Sample"
    Private Const _NODE_TEMPERATURE As String = "Temperature"
    ' for reading methods
    Private Const _SECTION_SUBSET As String = "Subset"
    Private Const _NODE_CURVE_NAME As String = "CurveName"
    Private Const _NODE_CYCLES As String = "Cycles"

#End Region


#Region " Public events "
    ' event for show results
    Friend Event ShowBlankSubtracedDataChanged(ByVal useBlankSubtraction As Boolean)
    Friend Event CycleExpandChanged(ByVal expanded As Boolean)
#End Region


#Region " Public properties"
    ''' <summary>
    ''' The setter calls Refresh so the label repaints at once, even while a long fit keeps the UI
    ''' thread busy.
    ''' </summary>
    Friend Property ProgressLabelText() As String
        Get
            Return _fitProgressLabel.Text
        End Get
        Set(ByVal value As String)
            _fitProgressLabel.Text = value
            _fitProgressLabel.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of _abortRemaining.
    ''' </summary>
    Friend ReadOnly Property AbortFit() As Boolean
        Get
            Return _abortRemaining
        End Get
    End Property

    Friend Property AcceptFit() As Boolean
        Get
            Return _acceptFit
        End Get
        Set(ByVal Value As Boolean)
            _acceptFit = Value
        End Set
    End Property

    Friend Property AbortCurrentFit() As Boolean
        Get
            Return _abortCurrentFit
        End Get
        Set(ByVal Value As Boolean)
            _abortCurrentFit = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives callers direct access to the chart that DisplaySeriesInChart and the fit models draw
    ''' into.
    ''' </summary>
    Public ReadOnly Property Chart() As ConcChartControl
        Get
            Return _chart
        End Get
    End Property

    ''' <summary>
    ''' Passes through the id of the embedded chart.
    ''' </summary>
    Friend ReadOnly Property ChartId() As Int32
        Get
            Return _chart.ChartId
        End Get
    End Property

#End Region


#Region " Constructors "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


#Region " Public methods "

    ''' <summary>
    ''' Resets the per-run state and puts the controls in the idle state. It sets up the chart axes
    ''' from resources and rebuilds the grid header. It always returns True.
    ''' </summary>
    Friend Function Init(ByVal calibrationFreeConcInstance As CalibrationFreeConc, _
                         ByVal noEdit As Boolean) As Boolean

        _calibrationFreeConcInstance = calibrationFreeConcInstance
        _fits = New ArrayList
        _abortRemaining = False
        _abortCurrentFit = False
        _acceptFit = False

        ' Hides the progress panel and enables the grid, chart and checkbox, so the control starts
        ' in the idle state.
        Me.UpdateControls(False)

        ' reset color for fit status when reanalysing
        _fitProgressPicBox.BackColor = Color.White

        ' For ReadOnly ...
        If noEdit = True Then
            ' Read-only mode disables the three fit-control buttons; the grid receives the same
            ' noEdit flag in InitGrid.
            _abortButton.Enabled = False
            _acceptButton.Enabled = False
            _abortCurrentButton.Enabled = False
        End If

        _chart.Init(My.Resources.CHART_X_AXIS_HEADER, My.Resources.CHART_X_AXIS_UNIT, My.Resources.CHART_Y_AXIS_HEADER, My.Resources.CHART_Y_AXIS_UNIT, False, True)
        Me.InitGrid(noEdit)
        Return True

    End Function

    ''' <summary>
    ''' Clears the chart and redraws one series with its fit curve and without overlaying the series
    ''' identifier. BeginUpdate and EndUpdate bracket the clear and the redraw, so the chart
    ''' repaints once.
    ''' </summary>
    Friend Sub DisplaySeriesInChart(ByVal serinesIndex As Int32)

        Dim overlaySeriesIdentifier As Boolean = False
        Dim displayFitCurve As Boolean = True

        Chart.BeginUpdate()
        Chart.Clear()
        _calibrationFreeConcInstance.DisplayInChart(Chart, serinesIndex, displayFitCurve, overlaySeriesIdentifier)
        Chart.EndUpdate()

    End Sub

    ''' <summary>
    ''' Selects the last sample-series row by scanning upward from the bottom row and skipping cycle
    ''' sub-rows. Example: RowCount 3 with a series row at 1 and sub-rows at 2 and 3 checks rows 3,
    ''' 2 and then 1, and selects row 1. If no series row exists, the loop ends at row 0 and selects
    ''' that row.
    ''' </summary>
    Friend Sub SetSelectedSeries()

        Dim rowIndex As Int32

        ' An empty grid has nothing to select.
        If _grid.Grid.RowCount < 1 Then
            Exit Sub
        End If

        _grid.Grid.Selections.Clear()

        rowIndex = _grid.Grid.RowCount
        Do Until rowIndex < 1
            If _grid.Grid.Item(rowIndex, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SAMPLE_SERIES Then
                Exit Do
            End If
            rowIndex -= 1
        Loop

        _grid.Grid.Selections.SelectRange(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Row(rowIndex), True)
        _grid.Grid.Refresh()

    End Sub

    ''' <summary>
    ''' Fits every included series in turn. allowFinish is reported back ByRef, and silent mode
    ''' leaves the controls and progress panel untouched.
    ''' </summary>
    Friend Sub Fit(ByVal silent As Boolean, Optional ByRef allowFinish As Boolean = True)

        Dim curveSeriesIndex As Int32
        Dim cancelled As Boolean
        Dim errorText As String = ""
        Dim fitModel As ModelBase
        Dim fitIndex As Int32

        ' Only a failed fit that reports a message sets this to False below; a Prepare failure
        ' leaves it True.
        allowFinish = True

        ' ensure that label is updated ...
        Application.DoEvents()

        Me.ProgressLabelText = ""
        _abortRemaining = False

        If Not silent Then
            Me.UpdateControls(True) ' showing fit progress.. disable controls..
        End If

        _fits.Clear()
        fitIndex = 0
        ' Visits every series in the curve set, but only included ones are fitted and stored.
        For curveSeriesIndex = 0 To _calibrationFreeConcInstance.CurveSet.NumberOfSeries - 1

            ' The first time the abort flag is seen, one grid BeginUpdate opens; the cancelled
            ' guard keeps it from opening twice. The loop itself carries on.
            If _abortRemaining Then
                If Not cancelled Then
                    _grid.BeginUpdate()
                End If
                cancelled = True
            End If
            ' Per-series flags are cleared, so a button press during one series does not carry
            ' over to the next.
            _abortCurrentFit = False
            _acceptFit = False

            ' Each series gets its own clone, so every stored model keeps its own result and the
            ' template in the instance stays unchanged.
            fitModel = _calibrationFreeConcInstance.Model.Clone
            fitModel.AddCurveSet(_calibrationFreeConcInstance.CurveSet, errorText)
            Dim series As SampleSeriesItem = _calibrationFreeConcInstance.CurveSet.GetSeries(curveSeriesIndex)
            ' Every series, included or not, gets the current count of stored fits. Example:
            ' series 0 included, 1 excluded and 2 included get FitIndex 0, 1 and 1.
            series.FitIndex = fitIndex

            If series.Included Then
                fitModel.Index = fitIndex
                ' prepare fit
                If Not fitModel.Prepare(True, Me.FindForm, errorText) Then
                    If errorText = "" Then ' User Aborted in..
                    Else
                        Util.EvalMessageBox(errorText, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    GoTo FitDone
                End If

                ' call fit with curveSeriesIndex as arguments
                If Not fitModel.Fit(Me, curveSeriesIndex, fitIndex, errorText, silent) Then
                    If fitModel.FitStatus = EnumsAndHelp.FitResultStatus.Failed And errorText <> "" Then
                        Util.EvalMessageBox(errorText, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        allowFinish = False
                        GoTo FitDone
                    End If
                End If

                ' The model is stored at position fitIndex, matching both series.FitIndex and
                ' fitModel.Index.
                _fits.Add(fitModel)

                fitIndex += 1
            End If
            ' Lets button clicks set their flags and the grid repaint between series.
            Application.DoEvents()
        Next curveSeriesIndex

' Reached after the loop or after an early exit. The batched grid update is closed only if it was
' opened above.
FitDone:
        If cancelled Then ' update rows..
            _grid.EndUpdate()
            _grid.Grid.Refresh()
        End If

        If Not silent Then
            Application.DoEvents() ' updates screen ready for next step..
        End If

        If Not silent Then
            ' In silent mode the controls were never disabled, so there is nothing to restore.
            Me.UpdateControls(False) ' fit done..enable controls...
        End If

    End Sub

    ''' <summary>
    ''' Switches between the fitting state and the idle state. While fitting, the progress panel is
    ''' shown and enabled with its animation timer running, and the grid, chart and checkbox are
    ''' disabled. Suspending layout applies all the changes in one pass.
    ''' </summary>
    Private Sub UpdateControls(ByVal fitStarted As Boolean)

        Me.SuspendLayout()
        _fitProgressPanel.Enabled = fitStarted
        Me.Chart.Enabled = Not fitStarted
        _fitProgressAnimationTimer.Enabled = fitStarted
        _fitProgressPanel.Visible = fitStarted
        _grid.Grid.Enabled = Not fitStarted
        _expandAllCyclesCheckBox.Enabled = Not fitStarted
        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Hands out the control's own ArrayList reference, so a later Fit that clears and refills it
    ''' changes what the caller holds.
    ''' </summary>
    Friend Sub GetFitResult(ByRef fits As ArrayList)
        fits = _fits
    End Sub

    ''' <summary>
    ''' Shows or hides all cycle sub-rows through the grid, inside one update.
    ''' </summary>
    Friend Sub ChangeCycleExpand(ByVal expanded As Boolean)
        ' If we only have one row (the add row) we do not try to change expand...
        If _grid.Grid.RowCount <= 1 Then Exit Sub

        _grid.Grid.BeginUpdate()
        _grid.ChangeExpandState(expanded)
        _grid.Grid.EndUpdate()
        _grid.Grid.Refresh()

    End Sub

    ''' <summary>
    ''' Moving forward is always allowed.
    ''' </summary>
    Friend Function OnNext() As Boolean Implements IWizStep.OnNext

        Return True

    End Function

    ''' <summary>
    ''' Going back is allowed only when the user answers Yes to the warning that results will be
    ''' lost.
    ''' </summary>
    Friend Function OnBack() As Boolean Implements IWizStep.OnBack

        If Util.EvalMessageBox(My.Resources.MESSAGE_RESULT_LOST, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Rebuilds the grid with the saved concentration unit; only the unit is read from the settings
    ''' here. PrepareGrid reads the curve set, so Init must have run first.
    ''' </summary>
    Public Sub LoadWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.LoadWizStepSettings

        PrepareGrid(wizardSettings.ConcentrationDisplayUnit)

    End Sub

    ''' <summary>
    ''' Stores the grid's current unit and the expand-all checkbox state.
    ''' </summary>
    Public Sub SaveWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.SaveWizStepSettings

        wizardSettings.ConcentrationDisplayUnit = _grid.ConcentrationUnit
        wizardSettings.CyclesExpanded = _expandAllCyclesCheckBox.Checked

    End Sub

    Friend Sub ClearChart()
        _chart.Clear()
    End Sub

#End Region


#Region " Private methods "

    ''' <summary>
    ''' Puts the grid into concentration-result mode and clears it. Setting the column count to zero
    ''' before DisplayHeader lets the header call lay out the result columns from scratch. Only one
    ''' row can be selected at a time.
    ''' </summary>
    Private Sub InitGrid(ByVal noEdit As Boolean)

        _grid.Init(EnumsAndHelp.WizardGridMode.ConcentrationResult, noEdit)
        _grid.BeginUpdate()
        _grid.Clear()
        _grid.Grid.ColCount = 0
        _grid.Grid.ListBoxSelectionMode = SelectionMode.One
        _grid.DisplayHeader(EnumsAndHelp.WizardGridMode.ConcentrationResult, False)
        _grid.EndUpdate()
        _grid.Refresh()

    End Sub

    ''' <summary>
    ''' Writes one series row at _currentRowIndex and then one sub-row per cycle curve, advancing
    ''' the index each time. The rows must already exist from PrepareGrid, and results are numeric
    ''' only for Completed or Accepted fits.
    ''' </summary>
    Friend Sub AddGridRow(ByVal seriesIndex As Int32, ByVal conc As Double, ByVal chi2 As Double, _
        ByVal tValue As Double, ByVal stdErrorConc As Double, ByVal fitStatus As EnumsAndHelp.FitResultStatus)

        Dim cycleItems As New ArrayList
        Dim curveItem As ConcCurveItem

        Dim series As SampleSeriesItem = _calibrationFreeConcInstance.CurveSet.GetSeries(seriesIndex)
        Dim sampleSeriesInfo As SampleSeriesInformation = series.SampleSeriesInfo

        ' set sample series items ..
        With _grid.Grid
            .Item(_currentRowIndex, GRID_COL_FILE).Text = CStr(sampleSeriesInfo.FileNumber)
            .Item(_currentRowIndex, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SAMPLE_SERIES
            .Item(_currentRowIndex, GRID_COL_SERIES_INDEX).Text = seriesIndex.ToString()
            .Item(_currentRowIndex, GRID_COL_CURVE).Text = sampleSeriesInfo.Curve
            .Item(_currentRowIndex, GRID_COL_LIGAND).Text = sampleSeriesInfo.Ligand
            .Item(_currentRowIndex, GRID_COL_SAMPLE).Text = sampleSeriesInfo.Sample
            .Item(_currentRowIndex, GRID_COL_TEMP).CellValue = sampleSeriesInfo.Temp
            ' A NaN QC ratio is shown as the text nd; otherwise the number is stored as the cell
            ' value.
            .Item(_currentRowIndex, GRID_COL_QC_RATIO).CellValue = IIf(Double.IsNaN(series.QCRatio), "nd", series.QCRatio)
            .Item(_currentRowIndex, GRID_COL_MOLECULAR_WEIGHT).CellValue = sampleSeriesInfo.MolecularWeight
            .Item(_currentRowIndex, GRID_COL_DIFFUSION).CellValue = sampleSeriesInfo.DiffusionConstant
            .Item(_currentRowIndex, GRID_COL_DILUTION_FACTOR).CellValue = sampleSeriesInfo.DilutionFactor
            ' set results of fit...

            If fitStatus = EnumsAndHelp.FitResultStatus.Completed Or fitStatus = EnumsAndHelp.FitResultStatus.Accepted Then
                .Item(_currentRowIndex, GRID_COL_CONC).CellValue = conc
                ' The calculated concentration is the fitted value times the dilution factor.
                ' Example: 2.5 with a factor of 4 gives 10.
                .Item(_currentRowIndex, GRID_COL_CALCULATED_CONC).CellValue = conc * sampleSeriesInfo.DilutionFactor
                .Item(_currentRowIndex, GRID_COL_CHI_SQUARE).CellValue = chi2
                .Item(_currentRowIndex, GRID_COL_T).CellValue = tValue
                .Item(_currentRowIndex, GRID_COL_STANDARD_ERROR).CellValue = stdErrorConc
            Else
                .Item(_currentRowIndex, GRID_COL_CONC).Text = "N/A"
                .Item(_currentRowIndex, GRID_COL_CALCULATED_CONC).Text = "N/A"
                .Item(_currentRowIndex, GRID_COL_CHI_SQUARE).Text = "N/A"
                .Item(_currentRowIndex, GRID_COL_T).Text = "N/A"
                .Item(_currentRowIndex, GRID_COL_STANDARD_ERROR).Text = "N/A"
            End If
            .Item(_currentRowIndex, GRID_COL_BLANK_SUBTRACTED).Text = CStr(IIf(series.BlankSubtracted, _
                My.Resources.MESSAGE_YES, My.Resources.MESSAGE_NO))
            .Item(_currentRowIndex, GRID_COL_INCLUDED_CYCLES).Text = series.GetIncludedCyclesString()
            Select Case fitStatus
                Case EnumsAndHelp.FitResultStatus.Completed
                    .Item(_currentRowIndex, GRID_COL_FIT_STATUS).Text = My.Resources.FIT_STATUS_COMPLETED
                Case EnumsAndHelp.FitResultStatus.Accepted
                    .Item(_currentRowIndex, GRID_COL_FIT_STATUS).Text = My.Resources.FIT_STATUS_ACCEPTED
                Case EnumsAndHelp.FitResultStatus.Aborted
                    ' Aborted rows, and rows for any status other than Completed or Accepted, get
                    ' gray text.
                    .RowStyles(_currentRowIndex).TextColor = ABORTED_ROW_TEXT_COLOR
                    .Item(_currentRowIndex, GRID_COL_FIT_STATUS).Text = My.Resources.FIT_STATUS_ABORTED
                Case Else
                    .RowStyles(_currentRowIndex).TextColor = ABORTED_ROW_TEXT_COLOR
                    .Item(_currentRowIndex, GRID_COL_FIT_STATUS).Text = My.Resources.FIT_STATUS_FAILED
            End Select

            ' The grid recalculates the concentration only for rows that hold fit results.
            If fitStatus = EnumsAndHelp.FitResultStatus.Accepted Or fitStatus = EnumsAndHelp.FitResultStatus.Completed Then
                _grid.RecalculateConcentration(_currentRowIndex)
            End If

            ' PrepareGrid hid every row, so each series row becomes visible only here.
            .HideRows(_currentRowIndex) = False
        End With

        ' One sub-row is written per curve that remains after the cut.
        cycleItems = series.GetCurvesAfterCut()

        _currentRowIndex += 1

        Dim curveIndex As Int32 = 0

        ' Sub-rows blank the series-level columns but keep the series index, so a selected sub-row
        ' still maps back to its series. Their sub-index counts from 0.
        For Each curveItem In cycleItems
            ' Mimic temperature and sample, as a cycle can not have these values in practice
            With _grid.Grid
                .Item(_currentRowIndex, GRID_COL_SUB_SERIES_INDEX).Text = curveIndex.ToString()
                .Item(_currentRowIndex, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SUB_ROW
                .Item(_currentRowIndex, GRID_COL_CHECK).Text = ""
                .Item(_currentRowIndex, GRID_COL_FILE).Text = ""
                .Item(_currentRowIndex, GRID_COL_SERIES_INDEX).Text = seriesIndex.ToString()

                .Item(_currentRowIndex, GRID_COL_LIGAND).Text = ""
                .Item(_currentRowIndex, GRID_COL_CURVE).Text = ""
                .Item(_currentRowIndex, GRID_COL_SAMPLE).Text = ""
                .Item(_currentRowIndex, GRID_COL_TEMP).Text = ""
                .Item(_currentRowIndex, GRID_COL_MOLECULAR_WEIGHT).Text = ""
                .Item(_currentRowIndex, GRID_COL_DIFFUSION).Text = ""

            End With

            ' The curve item fills in its own cycle columns.
            curveItem.DisplayInGrid(_grid.Grid, _currentRowIndex)
            With _grid.Grid
                ' Sub-row visibility follows the expand-all checkbox at the time the row is added.
                .HideRows(_currentRowIndex) = Not _expandAllCyclesCheckBox.Checked
                .RowStyles(_currentRowIndex).BackColor = _grid.SAMPLE_SERIES_SUBROW_COLOR
            End With

            _currentRowIndex += 1
            curveIndex += 1

        Next

        ' Column widths are refitted after every series, because the new values can be wider.
        ResizeColumns()

    End Sub

    ''' <summary>
    ''' Fits the widths of grid columns 8 and 9 to their contents over all rows, header included.
    ''' </summary>
    Friend Sub ResizeColumns()
        _grid.Grid.Model.ColWidths.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(0, 8, _grid.Grid.RowCount, 9), Syncfusion.Windows.Forms.Grid.GridResizeToFitOptions.None)
    End Sub

    ''' <summary>
    ''' Allocates one row per included series plus one per curve. Example: two included series with
    ''' 3 and 2 curves give 2+3+2 = 7 rows. AddGridRow writes one row per curve from
    ''' GetCurvesAfterCut, so its count must agree with the count taken here.
    ''' </summary>
    Friend Sub PrepareGrid(ByVal concUnit As String)
        Dim addedRows As Int32 = 0
        _currentRowIndex = 1

        Dim series As List(Of SampleSeriesItem) = _calibrationFreeConcInstance.CurveSet.GetSeriesList()

        For Each item As SampleSeriesItem In series
            If item.Included Then
                addedRows += 1
                addedRows += item.GetNumberOfCurves()
            End If
        Next

        _grid.Grid.BeginUpdate()
        _grid.ConcentrationUnit = concUnit

        '   Reset grid, and add a new row for each sample series
        '   No rows are initially shown
        _grid.Grid.RowCount = 0
        _grid.Grid.RowCount = addedRows
        ' Hides rows 1 through RowCount, so only AddGridRow makes rows visible. With a single row,
        ' the range call is skipped.
        If _grid.Grid.RowCount > 1 Then
            _grid.Grid.HideRows.SetRange(1, _grid.Grid.RowCount, True)
        End If

        _grid.Grid.Model.RowHeights.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Table)

        _grid.Grid.EndUpdate()
        _grid.Refresh()

    End Sub

#End Region


#Region " Public export methods "

    ''' <summary>
    ''' Writes every visible row, header row 0 included, to the worksheet, one cell per visible
    ''' column of width above zero. An Included column comes first when the cycle column is shown.
    ''' Numbers use the current culture.
    ''' </summary>
    Public Sub ExportToExcel(ByVal workSheet As SharedModules.ExportToExcel.ExcelWorkSheet)

        Dim value As Double
        Dim cellText As String

        ' An empty row is inserted before the table.
        workSheet.InsertEmptyRows(1)

        With _grid.Grid
            ' The range runs from 0 to RowCount inclusive, because row 0 is the header row.
            For rowIndex As Int32 = 0 To .RowCount
                If .HideRows.Item(rowIndex) = False Then
                ' column 'included'
                If .ColWidths.Item(GRID_COL_CYCLE) > 0 Then
                    If rowIndex = 0 Then
                        workSheet.InsertText(My.Resources.COL_INCLUDED)

                    ElseIf .Item(rowIndex, GRID_COL_CYCLE).Text.Length > 0 Then
                        If CBool(.Item(rowIndex, GRID_COL_CYCLE).CellValue) Then
                            workSheet.InsertText(My.Resources.MESSAGE_YES)
                        Else
                            workSheet.InsertText(My.Resources.MESSAGE_NO)
                        End If
                    Else
                        workSheet.InsertText("")
                    End If
                End If

                    ' This loop starts at column 0, the row-header column, unlike the XML export,
                    ' which starts at 1.
                    For colIndex As Int32 = 0 To .ColCount
                        If Not .HideCols.Item(colIndex) And .ColWidths.Item(colIndex) > 0 Then
                            If TypeOf .Item(rowIndex, colIndex).CellValue Is Double Then
                                value = CDbl(.Item(rowIndex, colIndex).CellValue)
                                workSheet.InsertText(value.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))

                            ElseIf rowIndex = 0 And colIndex = 11 Then
                                workSheet.InsertText(My.Resources.HEADER_COL_CONC + " (" + _grid.ConcentrationUnit + ")")
                            ElseIf rowIndex = 0 And colIndex = 12 Then
                                workSheet.InsertText(My.Resources.HEADER_COL_CALC_CONC + " (" + _grid.ConcentrationUnit + ")")

                            ' Checkbox cells export their description instead of their check
                            ' value.
                            ElseIf .Item(rowIndex, colIndex).CellType = "CheckBox" Then
                                workSheet.InsertText(.Item(rowIndex, colIndex).Description)
                            Else
                                cellText = .Item(rowIndex, colIndex).Text
                                If colIndex = 23 Then
                                    ' A leading apostrophe makes Excel keep the column 23 text as
                                    ' text instead of converting it.
                                    cellText = "'" + cellText
                                End If
                                ' Embedded line feeds would break the cell, so they become spaces.
                                cellText = cellText.Replace(vbLf, " ")
                                workSheet.InsertText(cellText)
                            End If
                        End If
                    Next colIndex

                    workSheet.GotoNextRow()
                End If
            Next rowIndex

        End With
    End Sub


    ''' <summary>
    ''' Builds a tab-separated table of the visible rows below the header and adds it to the section
    ''' as a child section. Column titles come from row 0, with the unit appended for columns 11 and
    ''' 12.
    ''' </summary>
    Friend Sub ExportToXMLItem(ByRef section As Solrato.XmlManagement.XmlSection)

        Dim columnTitels As Specialized.StringCollection
        Dim rowTexts As Specialized.StringCollection
        Dim rowText As StringBuilder
        Dim cellText As String = System.String.Empty
        Dim value As Double
        Dim tableElement As XmlElement

        With _grid.Grid

            ' Nothing is written when the grid has no rows.
            If Not .RowCount = 0 Then

                ' Save header
                columnTitels = New Specialized.StringCollection
                ' column 'included'
                If .ColWidths.Item(GRID_COL_CYCLE) > 0 Then
                    columnTitels.Add(My.Resources.COL_INCLUDED)
                End If

                For colIndex As Int32 = 1 To .ColCount
                    If Not .HideCols.Item(colIndex) And .ColWidths.Item(colIndex) > 0 Then
                        If colIndex = 11 Then
                            columnTitels.Add(My.Resources.HEADER_COL_CONC + " (" + _grid.ConcentrationUnit + ")")
                        ElseIf colIndex = 12 Then
                            columnTitels.Add(My.Resources.HEADER_COL_CALC_CONC + " (" + _grid.ConcentrationUnit + ")")
                        Else
                            cellText = .Item(0, colIndex).Text
                            cellText = cellText.Replace(vbLf, " ")
                            columnTitels.Add(cellText)
                        End If
                    End If
                Next colIndex

                ' Generate texts
                rowTexts = New Specialized.StringCollection
                rowText = New StringBuilder

                For rowIndex As Int32 = 1 To .RowCount
                    If .HideRows.Item(rowIndex) = False Then
                        ' column 'included'
                        If .ColWidths.Item(GRID_COL_CYCLE) > 0 Then
                            If .Item(rowIndex, GRID_COL_CYCLE).Text.Length > 0 Then
                                If CBool(.Item(rowIndex, GRID_COL_CYCLE).CellValue) Then
                                    rowText.Append(My.Resources.MESSAGE_YES)
                                Else
                                    rowText.Append(My.Resources.MESSAGE_NO)
                                End If
                            End If
                            rowText.Append(vbTab)
                        End If

                        For colIndex As Int32 = 1 To .ColCount
                            If Not .HideCols.Item(colIndex) And .ColWidths.Item(colIndex) > 0 Then
                                If TypeOf .Item(rowIndex, colIndex).CellValue Is Double Then
                                    value = CDbl(.Item(rowIndex, colIndex).CellValue)
                                    ' The invariant culture keeps the decimal separator
                                    ' independent of the user's locale, unlike the Excel export.
                                    rowText.Append(value.ToString(System.Globalization.NumberFormatInfo.InvariantInfo))
                                ElseIf .Item(rowIndex, colIndex).CellType = "CheckBox" Then
                                    rowText.Append(.Item(rowIndex, colIndex).Description)
                                Else
                                    rowText.Append(.Item(rowIndex, colIndex).Text)
                                End If
                                rowText.Append(vbTab)
                            End If
                        Next colIndex

                        ' Removes the trailing tab so that each row ends directly with the line
                        ' feed.
                        rowText.Length -= 1
                        rowText.Append(vbLf)
                    End If
                Next rowIndex

                ' Save section
                tableElement = SharedModules.Table2ExportXML.Table2XML("Concentration result", columnTitels, rowTexts, rowText.ToString)
                section.AddChildSection(New XmlManagement.XmlSection(tableElement))
            End If

        End With

    End Sub

#End Region


#Region " Private event handlers"

    ' ------------------------------------------------------------------------------------
    ' Animation for Fit Progress
    ' ------------------------------------------------------------------------------------
    Private Sub _fitProgressAnimationTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fitProgressAnimationTimer.Tick
        Try
            ' Static keeps the index between ticks. It steps backward through the image list and
            ' wraps from -1 to the last image. Example: with 4 images, the order is 0, 3, 2, 1, 0,
            ' 3 and so on.
            Static imageIndex As Int32 = 0
            If imageIndex < 0 Then
                imageIndex = _imageList.Images.Count - 1
            End If
            _fitProgressPicBox.Image = _imageList.Images(imageIndex)
            imageIndex -= 1
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)

        End Try

    End Sub

    ''' <summary>
    ''' Disables the progress panel so it takes no further clicks, and sets the flag read by Fit and
    ''' by AbortFit.
    ''' </summary>
    Private Sub _abortButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _abortButton.Click
        Try
            _fitProgressPanel.Enabled = False
            _abortRemaining = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)

        End Try

    End Sub

    Private Sub _acceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _acceptButton.Click
        Try
            _acceptFit = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)

        End Try

    End Sub

    Private Sub _abortCurrentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _abortCurrentButton.Click
        Try
            _abortCurrentFit = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the checkbox in step with an expand change made in the grid. In WinForms,
    ''' CheckedChanged fires only on a real change, so the grid is not changed again for the same
    ''' state.
    ''' </summary>
    Private Sub _grid_CycleExpandChanged(ByVal expanded As Boolean) Handles _grid.CycleExpandChanged
        Try
            _expandAllCyclesCheckBox.Checked = expanded

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)

        End Try
    End Sub


    ' ------------------------------------------------------------------------------------
    ' Result for selected cycle changed
    ' ------------------------------------------------------------------------------------
    Private Sub _grid_ResultRowSelected(ByVal seriesIndex As Integer) Handles _grid.ResultRowSelected
        ' Chooses the chart source for the selected series. If fits exist and the series' FitIndex
        ' is inside the list, the stored model draws it. If fits exist but the index is outside
        ' the list, the plain series is shown. With no fits, the instance draws its results.
        Try
            If _fits.Count > 0 Then
                Dim fitIndex As Int32 = _calibrationFreeConcInstance.CurveSet.GetSeries(seriesIndex).FitIndex
                If fitIndex < _fits.Count Then
                    CType(_fits.Item(fitIndex), ModelBase).DisplayInChart(Me, seriesIndex)
                Else
                    DisplaySeriesInChart(seriesIndex)
                End If
            Else
                _calibrationFreeConcInstance.DisplayResultsInChart(Me, seriesIndex)
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Expands or collapses all cycle sub-rows to match the checkbox.
    ''' </summary>
    Private Sub _expandAllCyclesCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _expandAllCyclesCheckBox.CheckedChanged
        Try
            Me.ChangeCycleExpand(_expandAllCyclesCheckBox.Checked)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

#End Region

End Class
