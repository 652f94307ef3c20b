' Hosts the concentration-step page of an evaluation, which holds settings combo boxes, a sample
' series combo, a calibration grid and a calibration chart, and turns user actions on them into
' events for the owning form. Init must run first. It stores the evaluation mode, which later
' decides which controls are enabled or swapped for result labels, how the grid is formatted, and
' whether the grid's current cell is held to column 0. The value-change handlers check
' IgnoreEvents, then ask the owner for status through ByRef query events before raising
' UpdateCalibration and the follow-up events. The chart, grid and key handlers mostly forward what
' they receive, and every handler sends exceptions to the ExceptionManager dialog.
Imports Solrato.ExceptionManagement
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.X100.SharedModules.Grid
Imports AxBchartLib
Imports System.Globalization
Imports Solrato.S200.Evaluation.Shared

''' <summary>
''' The owner drives this control through its Friend members and by handling its events; apart from
''' the mode and the ignore flag it keeps no fields of its own, as the combo boxes, grid and chart
''' hold the data.
''' </summary>
Friend Class ConcentrationStepUserControl
    Inherits System.Windows.Forms.UserControl

#Region " Fields "

    'flag indicating if the current evaluation mode;
    'Unpublished_Initialize = 0;
    'Unpublished = 1;
    'Published = 2;
    Private _evaluationMode As Integer

    ''' <summary>
    ''' When True, the five combo-box change handlers return at once, so the owner can fill or
    ''' reselect combos without raising UpdateCalibration, UpdateFittingFunction,
    ''' UpdateAnalysisName, UpdateSampleName or UpdateWindowName; the chart, grid and key handlers
    ''' do not check it.
    ''' </summary>
    Private _ignoreEvents As Boolean

    'Constant for _calibrationGrid
    'file number
    Friend Const _CURVE_COL_TEXT As String = "Curve #"
    Private Const _CURVE_COL_WIDTH As Integer = 40
    Friend Const _FILE_NUM_COL_TEXT As String = "File #"
    Private Const _FILE_NUM_COL_WIDTH As Integer = 30
    'cycle number
    Friend Const _CYCLE_COL_TEXT As String = "Cycle #"
    Private Const _CYCLE_COL_WIDTH As Integer = 40
    'concentration B value of a certain cycle
    Friend Const _CONC_COL_TEXT As String = "Conc. B"
    Private Const _CONC_COL_WIDTH As Integer = 60
    'response value of a cetain cycle
    Friend Const _RESPONSE_COL_TEXT As String = "Response (RU)"
    Private Const _RESPONSE_COL_WIDTH As Integer = 65
    'slope value of a cetain cycle
    Friend Const _SLOPE_COL_TEXT As String = "Slope (RU/s)"
    Private Const _SLOPE_COL_WIDTH As Integer = 65
    'calculated conc value of a cetain cycle
    Friend Const _CALC_CONC_COL_TEXT As String = "Calc. Conc. B"
    Private Const _CALC_CONC_COL_WIDTH As Integer = 80
    'coefficient of variation=standard deviation/mean value * 100
    Friend Const _CV_COL_TEXT As String = "CV    (%)"
    Private Const _CV_COL_WIDTH As Integer = 50

    ''' <summary>
    ''' Used as the alignment entry for every grid column built in InitiateCalibrationGrid.
    ''' </summary>
    Private Const _COL_ALIGN_RIGHT As Integer = 1

    'labels for the Chart
    Friend Const _CONCENTRATION_LABEL As String = "Concentration B"
    ''' <summary>
    ''' Also the exact text SelectedResponseType compares the response-type selection against, so
    ''' the combo must list this string verbatim for RelativeResponse to be chosen.
    ''' </summary>
    Friend Const _RESPONSE_LABEL As String = "Relative response"
    Friend Const _SLOPE_LABEL As String = "Slope"

    ''' <summary>
    ''' Handlers report back through updateDataSucceeded; sampleSeriesIsChanged is True only when
    ''' the sample combo triggered the update, and updateCalibrationComboBox is True only when the
    ''' settings combos did.
    ''' </summary>
    Friend Event UpdateCalibration(ByRef updateDataSucceeded As Boolean, ByVal sampleSeriesIsChanged As Boolean, ByVal updateCalibrationComboBox As Boolean)
    Friend Event UpdateFittingFunction()
    Friend Event UpdateAnalysisName()
    Friend Event UpdateSampleName()
    Friend Event CalibChartMouseUp(ByVal sender As Object, ByVal e As _DBchartEvents_MouseUpEvent)
    Friend Event CalibChartCustomMenu(ByVal sender As Object, ByVal e As _DBchartEvents_CustomMenuEvent)
    Friend Event GridMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' This and GetProgramStatus are queries: the raiser passes local Booleans ByRef and a handler
    ''' answers by assigning them; with no handler attached they stay False.
    ''' </summary>
    Friend Event GetCalibAndSampleControlStatus(ByRef calibrationControlStatus As Boolean, ByRef sampleControlStatus As Boolean)
    Friend Event MouseMoveEvent(ByVal sender As Object, ByVal e As _DBchartEvents_MouseMoveEvent, ByVal leftMouseButtonDown As Boolean)
    Friend Event GetProgramStatus(ByRef programStarts As Boolean)
    Friend Event ShortCutCombinationSelected(ByVal sender As Object, ByVal currentKeyCodeCombination As Integer, ByVal currentCycleType As Integer)
    Friend Event UpdateWindowName()
    Friend Event CalibGridSelectionChanged()
    Friend Event CalibChartMouseDown(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent)

#End Region

#Region " Private methods, functions "

    Public Sub New()
        '
        ' Required for Windows Form Designer support
        '
        Me.InitializeComponent()
    End Sub

    '''<summary>
    ''' Initiate the usercontrol
    '''</summary>
    Public Function Init(ByVal currentEvaluationMode As Integer, Optional ByVal isPublished As Boolean = False) As Boolean

        'the evaluation mode will be be different only in unpublished, publisehd or result state
        _evaluationMode = currentEvaluationMode
        ' The flag picks which set of mode rules applies; Result in either set switches to the
        ' result layout.
        If isPublished Then
            'initiate the controls when it is published
            InitiateControlsInPublishedMode()
        Else
            'initiate the controls when it is unpublished
            InitiateControlsInUnpublishedMode()
        End If

        'initiate the calibration grid
        InitiateCalibrationGrid()
        ' The mode must be stored and the controls set before the grid is formatted, since
        ' FormatGrid receives _evaluationMode; the result is whatever InitCharts returns for the
        ' calibration chart with the concentration and response labels.
        Return CommonUserControlFunctions.InitCharts(False, _calibrationChart, _
                                                     _CONCENTRATION_LABEL, _
                                                     _RESPONSE_LABEL)
    End Function
    '''<summary>
    ''' Initiate the usercontrol in unpublished mode
    '''</summary>
    '''<remarks>
    ''' According to the current evaluation mode, set the control in different state
    '''</remarks>
    Private Sub InitiateControlsInUnpublishedMode()
        'set the controls in the correct state
        Select Case _evaluationMode
            ' Only the sensorgram and sample combos are touched here; the other settings keep
            ' their designer state. There is no Case Else, so a mode other than these three changes
            ' nothing.
            Case EvaluationMode.Create
                _sensorgramComboBox.Enabled = True
                _sampleSeriesComboBox.Enabled = True
            Case EvaluationMode.Edit
                ' In Edit neither choice can be changed here; SampleComboEnabled can re-enable the
                ' sample combo afterwards.
                _sensorgramComboBox.Enabled = False
                _sampleSeriesComboBox.Enabled = False
            Case EvaluationMode.Result
                InitiateControlsInResultMode()
        End Select
    End Sub
    '''<summary>
    ''' Initiate the usercontrol in published mode
    '''</summary>
    ''' <remarks>
    ''' According to the current evaluation mode, set the control in different state
    ''' </remarks>
    Private Sub InitiateControlsInPublishedMode()
        'set the controls in the correct state

        Select Case _evaluationMode
            ' Create locks the curve settings but leaves the sample combo enabled; Edit also
            ' locks the sample. Any value other than Create and Edit falls to the result layout.
            Case EvaluationMode.Create
                _sensorgramComboBox.Enabled = False
                _reportPointComboBox.Enabled = False
                _responseTypeComboBox.Enabled = False
                _fittingFunctionComboBox.Enabled = False
            Case EvaluationMode.Edit
                _sensorgramComboBox.Enabled = False
                _reportPointComboBox.Enabled = False
                _responseTypeComboBox.Enabled = False
                _fittingFunctionComboBox.Enabled = False
                _sampleSeriesComboBox.Enabled = False
            Case Else  'result state
                InitiateControlsInResultMode()
        End Select
    End Sub
    '''<summary>
    ''' Initiate the usercontrol in result mode when the result is made
    '''</summary>
    Private Sub InitiateControlsInResultMode()
        ' Each settings combo is hidden and its read-only result label shown in its place; the
        ' owner fills those labels through the ResultLabelText properties.
        _sensorgramComboBox.Visible = False
        _reportPointComboBox.Visible = False
        _responseTypeComboBox.Visible = False
        _fittingFunctionComboBox.Visible = False
        _settingsPanel.Visible = True
        _sensorgramResultLabel.Visible = True
        _reportPointResultLabel.Visible = True
        _responseTypeResultLabel.Visible = True
        _fittingFunctionResultLabel.Visible = True

        'change the font to bold
        _sensorgramLabel.Font = New System.Drawing.Font(_sensorgramLabel.Font, System.Drawing.FontStyle.Bold)
        _reportPointLabel.Font = New System.Drawing.Font(_reportPointLabel.Font, System.Drawing.FontStyle.Bold)
        _responseTypeLabel.Font = New System.Drawing.Font(_responseTypeLabel.Font, System.Drawing.FontStyle.Bold)
        _fittingFunctionLabel.Font = New System.Drawing.Font(_fittingFunctionLabel.Font, System.Drawing.FontStyle.Bold)
        ' The curve and sample combos are likewise replaced by the labels set through
        ' CalibrationCurveSettingsLabelText and SampleSeriesSettingsLabelText.
        _calibrationCurveComboBox.Visible = False
        _sampleSeriesComboBox.Visible = False
        _curveSelectionPanel.Visible = True
        _calibrationCurveSettingsLabel.Visible = True
        _sampleSeriesSettingsLabel.Visible = True
        ' These two take their font from _sensorgramLabel, already made bold above, so they end up
        ' with its family and size rather than their own.
        _calibrationCurveLabel.Font = New System.Drawing.Font(_sensorgramLabel.Font, System.Drawing.FontStyle.Bold)
        _sampleSeriesLabel.Font = New System.Drawing.Font(_sensorgramLabel.Font, System.Drawing.FontStyle.Bold)
    End Sub
    '''<summary>
    ''' Initiate the calibration grid
    '''</summary>
    Private Sub InitiateCalibrationGrid()

        ' The three lists are parallel: entry i of each describes grid column i, so a column is
        ' added by appending to all three at the same position; six columns are built here, File #
        ' through CV.
        Dim colHeaders As New ArrayList
        Dim colWidths As New ArrayList
        Dim colAlignment As New ArrayList

        colHeaders.Add(_FILE_NUM_COL_TEXT)
        colWidths.Add(_FILE_NUM_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colHeaders.Add(_CYCLE_COL_TEXT)
        colWidths.Add(_CYCLE_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colHeaders.Add(_CONC_COL_TEXT)
        colWidths.Add(_CONC_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colHeaders.Add(_RESPONSE_COL_TEXT)
        colWidths.Add(_RESPONSE_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colHeaders.Add(_CALC_CONC_COL_TEXT)
        colWidths.Add(_CALC_CONC_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)
        colHeaders.Add(_CV_COL_TEXT)
        colWidths.Add(_CV_COL_WIDTH)
        colAlignment.Add(_COL_ALIGN_RIGHT)

        ' FormatGrid also gets the evaluation mode, which is why Init sets _evaluationMode before
        ' calling this.
        CommonUserControlFunctions.FormatGrid(_calibrationGrid, _
                                              colHeaders, colWidths, colAlignment, _
                                              _evaluationMode)

    End Sub

#End Region

#Region " Friend methods, functions "

    ''' <summary>
    ''' A caller that sets this True around programmatic changes must set it back to False, or user
    ''' selections stop reaching the owner.
    ''' </summary>
    Friend Property IgnoreEvents() As Boolean
        Get
            Return _ignoreEvents
        End Get
        Set(ByVal Value As Boolean)
            _ignoreEvents = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads CommonUserControlFunctions.CurrentGridWrapper rather than a field of this control, so
    ''' the value depends on what that class currently holds, not on this instance's grid.
    ''' </summary>
    Friend ReadOnly Property GridWrapper() As GridWrapper
        Get
            Return CommonUserControlFunctions.CurrentGridWrapper
        End Get
    End Property


#Region "get the control"

    ''' <summary>
    ''' These getters expose the designer controls so the owner can fill items and read or draw data
    ''' directly; changes made through them still run this control's handlers unless IgnoreEvents is
    ''' set.
    ''' </summary>
    Friend ReadOnly Property ReportPointComboBox() As ComboBox
        Get
            Return _reportPointComboBox
        End Get
    End Property

    Friend ReadOnly Property ResponseTypeComboBox() As ComboBox
        Get
            Return _responseTypeComboBox
        End Get
    End Property

    Friend ReadOnly Property FittingFunctionComboBox() As ComboBox
        Get
            Return _fittingFunctionComboBox
        End Get
    End Property


    Friend ReadOnly Property SensorgramComboBox() As ComboBox
        Get
            Return _sensorgramComboBox
        End Get
    End Property

    Friend ReadOnly Property CalibrationCurveComboBox() As ComboBox
        Get
            Return _calibrationCurveComboBox
        End Get
    End Property

    Friend ReadOnly Property Chart() As AxBchart
        Get
            Return _calibrationChart
        End Get
    End Property

    Friend ReadOnly Property Grid() As GridControl
        Get
            Return _calibrationGrid
        End Get
    End Property

    Friend ReadOnly Property ParametersRichTextBox() As RichTextBox
        Get
            Return _parameterRichTextBox
        End Get
    End Property


#End Region

#Region "set and get the resultlabel "

    ''' <summary>
    ''' These setters write the read-only labels that replace the combos in the Result layout.
    ''' </summary>
    Friend Property SensorgramResultLabelText() As String
        Get
            Return _sensorgramResultLabel.Text
        End Get
        Set(ByVal Value As String)
            _sensorgramResultLabel.Text = Value
        End Set
    End Property

    Friend Property ReportPointResultLabelText() As String
        Get
            Return _reportPointResultLabel.Text
        End Get
        Set(ByVal Value As String)
            _reportPointResultLabel.Text = Value
        End Set
    End Property

    Friend Property ResponseTypeResultLabelText() As String
        Get
            Return _responseTypeResultLabel.Text
        End Get
        Set(ByVal Value As String)
            _responseTypeResultLabel.Text = Value
        End Set
    End Property

    Friend Property FittingFunctionResultLabelText() As String
        Get
            Return _fittingFunctionResultLabel.Text
        End Get
        Set(ByVal Value As String)
            _fittingFunctionResultLabel.Text = Value
        End Set
    End Property

    Friend Property CalibrationCurveSettingsLabelText() As String
        Get
            Return _calibrationCurveSettingsLabel.Text
        End Get
        Set(ByVal Value As String)
            _calibrationCurveSettingsLabel.Text = Value
        End Set
    End Property

    Friend Property SampleSeriesSettingsLabelText() As String
        Get
            Return _sampleSeriesSettingsLabel.Text
        End Get
        Set(ByVal Value As String)
            _sampleSeriesSettingsLabel.Text = Value
        End Set
    End Property

#End Region

#Region "get the selected index "

    Friend ReadOnly Property SelectedCurveName() As String
        Get
            ' SelectedItem is Nothing when the sensorgram combo has no selection, so ToString then
            ' throws NullReferenceException; callers need a selection first.
            Return _sensorgramComboBox.SelectedItem.ToString
        End Get
    End Property

    Friend ReadOnly Property SelectedReportPoint() As String
        Get
            Return _reportPointComboBox.SelectedItem.ToString
        End Get
    End Property

    Friend ReadOnly Property SelectedResponseType() As ResponseTypes
        Get
            ' CStr yields Nothing for no selection, which never equals the label, so an empty
            ' selection, like any item text other than the response label, gives Slope.
            If CStr(_responseTypeComboBox.SelectedItem) = _RESPONSE_LABEL Then
                Return ResponseTypes.RelativeResponse
            Else
                Return ResponseTypes.Slope
            End If
        End Get
    End Property

#End Region

#End Region

#Region " Events "

#Region "Combobox in setting group"

    Private Sub CalibrationSettings_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
                            _sensorgramComboBox.SelectedValueChanged, _
                            _reportPointComboBox.SelectedValueChanged, _
                            _responseTypeComboBox.SelectedValueChanged

        Try
            If _ignoreEvents Then
                Exit Sub
            End If

            ' All four settings combos must hold a selection, the fitting function included even
            ' though its own changes go to a separate handler; until then a partial choice raises
            ' nothing. And evaluates every operand, which does no harm here.
            If _sensorgramComboBox.SelectedItem IsNot Nothing And _
                _responseTypeComboBox.SelectedItem IsNot Nothing And _
               _reportPointComboBox.SelectedItem IsNot Nothing And _
               _fittingFunctionComboBox.SelectedItem IsNot Nothing Then

                Dim updateDataSucceeded As Boolean

                ' Raised with sampleSeriesIsChanged False and updateCalibrationComboBox True.
                RaiseEvent UpdateCalibration(updateDataSucceeded, _
                                             False, _
                                             True)

            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    Private Sub FittingFunction_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
                                        _fittingFunctionComboBox.SelectedValueChanged

        Try
            If _ignoreEvents Then
                Exit Sub
            End If

            ' Fitting function changes go to their own event with no completeness check, so a
            ' handler may receive it while other settings combos are still empty.
            RaiseEvent UpdateFittingFunction()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

#End Region

#Region "combobox in curve... combo box in Curve Series Selection groupbox "

    Private Sub CalibrationCurve_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
                        _calibrationCurveComboBox.SelectedValueChanged
        Try
            If _ignoreEvents Then
                Exit Sub
            End If

            Dim sampleControlStatus As Boolean
            Dim calibrationControlStatus As Boolean
            Dim programStarts As Boolean
            ' Both query events must be raised before the test below, because their handlers fill
            ' the local flags; with no handler they stay False.
            RaiseEvent GetCalibAndSampleControlStatus(calibrationControlStatus, sampleControlStatus)

            RaiseEvent GetProgramStatus(programStarts)

            ' Trace: with programStarts False, UpdateCalibration is raised whatever the selection;
            ' with programStarts True it is raised only when a curve is selected and
            ' calibrationControlStatus is False.
            If (_calibrationCurveComboBox.SelectedItem IsNot Nothing And _
                calibrationControlStatus = False) Or (programStarts = False) Then
                Dim updateDataSucceeded As Boolean

                ' Both flags are False, so neither the sample series nor the settings combos are
                ' marked as the source.
                RaiseEvent UpdateCalibration(updateDataSucceeded, _
                                             False, _
                                             False)
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

#Region "combobox in sample series"

    Private Sub SampleSeries_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
                                    _sampleSeriesComboBox.SelectedValueChanged

        Try
            If _ignoreEvents Then
                Exit Sub
            End If

            Dim sampleControlStatus As Boolean
            Dim calibrationControlStatus As Boolean

            ' Starts True so that, when no handler assigns it, the analysis and sample name events
            ' still follow the update.
            Dim calibrationUpdateSucceeded As Boolean = True
            Dim programStarts As Boolean
            RaiseEvent GetCalibAndSampleControlStatus(calibrationControlStatus, sampleControlStatus)

            RaiseEvent GetProgramStatus(programStarts)

            ' Same rule as the curve handler, but gated on sampleControlStatus: with programStarts
            ' True, a sample selected and sampleControlStatus True, nothing is raised.
            If (_sampleSeriesComboBox.SelectedItem IsNot Nothing And _
                sampleControlStatus = False) Or (programStarts = False) Then

                'updated datas in calibration grid and calibration curve
                'and updates the calibration instrument.
                'returns parameter indicating if update was successfull
                RaiseEvent UpdateCalibration(calibrationUpdateSucceeded, _
                                             True, _
                                             False)

                ' A handler that sets the flag False stops both name events, so names change only
                ' after a successful calibration update, with UpdateAnalysisName raised before
                ' UpdateSampleName.
                If calibrationUpdateSucceeded Then
                    'updated only when there are datas in sample series
                    RaiseEvent UpdateAnalysisName()
                    RaiseEvent UpdateSampleName()
                End If

            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

#End Region

#End Region

#Region "Chart mouse events"

    ''' <summary>
    ''' The chart and grid mouse handlers in this group pass sender and arguments through unchanged,
    ''' so the owner sees the chart or grid itself as sender.
    ''' </summary>
    Private Sub _calibrationChart_CustomMenu(ByVal sender As Object, _
                ByVal e As _DBchartEvents_CustomMenuEvent) _
                Handles _calibrationChart.CustomMenu
        Try
            RaiseEvent CalibChartCustomMenu(sender, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    Private Sub _calibrationChart_MouseUpEvent(ByVal sender As Object, ByVal e As _DBchartEvents_MouseUpEvent) _
    Handles _calibrationChart.MouseUpEvent
        Try
            RaiseEvent CalibChartMouseUp(sender, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    Private Sub _calibrationGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles _calibrationGrid.MouseUp

        Try


            RaiseEvent GridMouseUp(sender, e)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    Private Sub _calibrationChart_MouseMoveEvent(ByVal sender As Object, ByVal e As _DBchartEvents_MouseMoveEvent) Handles _calibrationChart.MouseMoveEvent

        Dim leftMouseButtonDown As Boolean

        Try
            ' Only a button value of exactly 1 counts as left down; any other value, such as 3,
            ' sends False with the event.
            If e.button = 1 Then leftMouseButtonDown = True

            RaiseEvent MouseMoveEvent(sender, e, leftMouseButtonDown)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub
#End Region

    Private Sub _calibrationGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
            _calibrationGrid.KeyDown
        Try

            If e.Control Then
                Select Case e.KeyCode
                    Case System.Windows.Forms.Keys.E
                        RaiseEvent ShortCutCombinationSelected(sender, _
                                                               0, _
                                                               128)
                    Case System.Windows.Forms.Keys.I
                        RaiseEvent ShortCutCombinationSelected(sender, _
                                                               1, _
                                                               128)
                    Case System.Windows.Forms.Keys.S
                        RaiseEvent ShortCutCombinationSelected(sender, _
                                                               2, _
                                                               128)
                End Select
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

#Region "CurrentCellActivating events in Calibration Grid"

    Private Sub OnGridCurrentCellActivating(ByVal sender As Object, ByVal e As GridCurrentCellActivatingEventArgs) _
        Handles _calibrationGrid.CurrentCellActivating
        Try
            ' Outside Result the current cell is forced into column 0, so no cell in another
            ' column becomes current; only in Result can it move freely. The moving handler
            ' below applies the same rule.
            If _evaluationMode <> EvaluationMode.Result Then
                e.ColIndex = 0
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub OnGridCurrentCellMoving(ByVal sender As Object, ByVal e As GridCurrentCellMovingEventArgs) _
        Handles _calibrationGrid.CurrentCellMoving
        Try
            If _evaluationMode <> EvaluationMode.Result Then
                ' Only the column is rewritten and the target row is kept, so moving between rows
                ' still works outside Result.
                e.ColIndex = 0
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Runs alongside SampleSeries_ValueChanged for the same combo; this one updates only the
    ''' window name and leaves the calibration alone.
    ''' </summary>
    Private Sub _sampleSeriesComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _sampleSeriesComboBox.SelectedIndexChanged
        Try
            If _ignoreEvents Then
                Exit Sub
            End If

            'this is the event happens when we load the evaluation file
            If _evaluationMode = EvaluationMode.Create Then
                ' Only in Create does a sample index change raise UpdateWindowName.
                RaiseEvent UpdateWindowName()
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    Private Sub _calibrationGrid_SelectionChanged(ByVal sender As Object, _
               ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) _
               Handles _calibrationGrid.SelectionChanged
        Try
            ' Forwards every selection change without an IgnoreEvents check, so selections made in
            ' code also reach the owner.
            RaiseEvent CalibGridSelectionChanged()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _calibrationChart_MouseDownEvent(ByVal sender As Object, ByVal e As _DBchartEvents_MouseDownEvent) Handles _calibrationChart.MouseDownEvent
        Try
            RaiseEvent CalibChartMouseDown(sender, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

#End Region

#Region " Private sample combo methods, functions used by public interface"

    ''' <summary>
    ''' Lets the owner override the enabled state the Initiate methods set, for example re-enabling
    ''' the sample combo in Edit.
    ''' </summary>
    Friend Property SampleComboEnabled() As Boolean
        Get
            Return _sampleSeriesComboBox.Enabled
        End Get
        Set(ByVal Value As Boolean)
            _sampleSeriesComboBox.Enabled = Value
        End Set
    End Property

    Friend Sub SampleComboClear()
        ' Items are re-added through SampleComboAddItem, whose SampleComboBoxItem type the
        ' selection methods below cast each item to.
        _sampleSeriesComboBox.Items.Clear()
    End Sub

    Friend Sub SampleComboAddItem(ByVal sampleName As String, _
                           ByVal sampleConcBFix As Double, ByVal concUnit As String)
        ' Every item is created with displayConcB True, so its text shows the name plus the fixed
        ' concentration and unit.
        _sampleSeriesComboBox.Items.Add(New SampleComboBoxItem(sampleName, sampleConcBFix, concUnit, True))
    End Sub

    Friend Function SampleComboIsSomethingSelected() As Boolean
        Return (_sampleSeriesComboBox.SelectedIndex <> -1)
    End Function

    ''' <summary>
    ''' With nothing selected both ByRef arguments keep the caller's values, so callers should check
    ''' SampleComboIsSomethingSelected or initialise them.
    ''' </summary>
    Friend Sub SampleComboGetSelected(ByRef sampleName As String, ByRef sampleConcBFix As Double)
        If SampleComboIsSomethingSelected() Then
            Dim comboBoxItem As SampleComboBoxItem = CType(_sampleSeriesComboBox.SelectedItem, _
                                                           SampleComboBoxItem)
            sampleName = comboBoxItem.SampleName
            sampleConcBFix = comboBoxItem.ConcB
        End If
    End Sub

    Friend Sub SampleComboSelectFirst()
        ' On an empty combo index 0 is out of range and WinForms throws
        ' ArgumentOutOfRangeException; otherwise the selection change runs the sample handlers
        ' unless IgnoreEvents is set.
        _sampleSeriesComboBox.SelectedIndex = 0
    End Sub

    Friend Sub SampleComboSetSelection(ByVal sampleName As String, ByVal sampleConcBFix As Double)
        For Each comboBoxItem As SampleComboBoxItem In _sampleSeriesComboBox.Items
            ' Name and concentration must both match, the Double by exact equality; the first
            ' match is selected, and with no match the current selection stays.
            If comboBoxItem.SampleName = sampleName And comboBoxItem.ConcB = sampleConcBFix Then
                _sampleSeriesComboBox.SelectedItem = comboBoxItem
                Exit For
            End If
        Next
    End Sub

    Friend Sub SampleComboSelectNothing()
        ' Index -1 clears the selection; SampleSeries_ValueChanged then sees Nothing and raises
        ' UpdateCalibration only when the program-status query leaves programStarts False.
        _sampleSeriesComboBox.SelectedIndex = -1
    End Sub

#Region "Private class types"

    ''' <summary>
    ''' Holds one sample entry; the combo displays its ToString, while SampleComboGetSelected and
    ''' SampleComboSetSelection read SampleName and ConcB.
    ''' </summary>
    Private Class SampleComboBoxItem
        Private _sampleName As String
        Private _concB As Double
        Private _concUnit As String
        ''' <summary>
        ''' Shared, so every constructor call overwrites it for all items at once, and the last item
        ''' built decides how each item's text is shown.
        ''' </summary>
        Private Shared _displayConcB As Boolean

        Friend Sub New(ByVal sampleName As String, ByVal concB As Double, ByVal concUnit As String, ByVal displayConcB As Boolean)
            _sampleName = sampleName
            _concB = concB
            _concUnit = concUnit
            _displayConcB = displayConcB
        End Sub

        Friend ReadOnly Property SampleName() As String
            Get
                Return (_sampleName)
            End Get
        End Property

        Friend ReadOnly Property ConcB() As Double
            Get
                Return _concB
            End Get
        End Property


        Public Overrides Function ToString() As String
            If _displayConcB Then
                ' For example, name "S1", ConcB 2.5 and unit "nM" give "S1  ConcB-Fix=2.5 (nM)",
                ' with two spaces after the name; the number uses the current culture's decimal
                ' separator.
                Return _sampleName & "  ConcB-Fix=" & _
                                     _concB.ToString(NumberFormatInfo.CurrentInfo) & _
                                     " (" & _concUnit & ")"
            Else
                Return _sampleName
            End If
        End Function

    End Class

#End Region

#End Region
End Class
