Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Syncfusion.Windows.Forms.Grid
Imports System.Collections.Specialized
Imports System.Globalization
Imports Solrato.Data.DataManagementBase
Imports Solrato.Math
Imports Solrato.Math.Expression
Imports Solrato.Math.Statistics
Imports Solrato.X100.SharedModules.ExportToExcel
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.XmlManagement
Imports Solrato.Data
Imports Solrato.S200.SharedModules

''' <summary>
''' Evaluation item that ties one CalibrationData to the wizard and result views and moves through
''' the modes held in _evaluationMode. Most members read the step controls of the view that is
''' currently live, so they depend on those fields being set; OnClose and DisconnectFromView clear
''' them.
''' </summary>
Public Class AffinityInSolution : Inherits EvaluationItemBase

#Region "Private members"

    'MENU
    Private _gridContextMenu As New ContextMenu

    ''' <summary>
    ''' Row context of the last right-click in the calibration grid. ShowContextMenu sets these
    ''' fields from the row's cell tags, and the exclude, include and show-sensorgram menu handlers
    ''' read them back to find the CalibrationItem under its "file:cycle" key.
    ''' </summary>
    Private _currentCycleNumber As Integer
    Private _currentCycleASP As CycleASP
    Private _currentGroupNumber As Integer
    Private _currentFileNumber As Integer
    ''' <summary>
    ''' Maps the curve number that the chart returns for a drawn fitted curve to the calibration
    ''' curve number. DrawCurve fills it, PlotCalibrationCurve clears it before each drawing, and
    ''' the mouse-up and mouse-move handlers look up the curve under the pointer in it.
    ''' </summary>
    Private _chartCalibCurveMap As New Hashtable

    ''' <summary>
    ''' Index of the curve within its curve type, read from a template by LoadSettings.
    ''' VerifySettings uses it with the curve type to find a curve name when the saved sensorgram
    ''' name does not exist in the current data.
    ''' </summary>
    Private _selectedCurveIndex As Integer

    'VARIABLES FOR VAIEV WINDOW AND USERCONTROLS
    Private WithEvents _affinityInSolutionWindow As AffinityInSolutionForm
    ''' <summary>
    ''' Result window. CreateInstanceOfResultForm creates it only when it is Nothing, so it survives
    ''' edits and supplies the step controls used in Result mode.
    ''' </summary>
    Private _affinityInSolutionResultForm As AffinityInSolutionResultForm
    ''' <summary>
    ''' Step controls of whichever form is live. Because the fields are WithEvents, assigning the
    ''' wizard's or the result form's controls to them re-attaches every Handles handler below to
    ''' the new controls.
    ''' </summary>
    Private WithEvents _concStepUserControl As ConcentrationStepUserControl
    Private WithEvents _affinityStepUserControl As AffinityStepUserControl


    'CHART
    Private _selectedPoint As BchartLib.IbcPointItem
    ''' <summary>
    ''' Calibration curve number of the fitted curve last under the mouse, looked up in
    ''' _chartCalibCurveMap. Assigning Nothing to this Integer stores 0 when no curve is hit.
    ''' </summary>
    Private _selectedCurve As Integer
    ''' <summary>
    ''' Whether point labels are shown. PointLabels toggles it, AddPointInPlot reads it for each new
    ''' point, and it is also passed to the data when the affinity view is drawn.
    ''' </summary>
    Private _isPointLabelsIncluded As Boolean = False

    ''' <summary>
    ''' Tooltip for chart hovering. InitChart creates a new one on every call, so after Init the
    ''' field holds the instance made by the last InitChart call.
    ''' </summary>
    Private _toolTip As ToolTip
    ''' <summary>
    ''' Set to True in OnCreate just before the first calibration update. While it is True,
    ''' CanFittingBePerformed does not show its too-few-points message when it switches the fitting
    ''' function; that method then sets it to False.
    ''' </summary>
    Private _firstTime As Boolean = False

    ''INI File -----

    '' Field where the name of a curve should be
    Private _linearCurveExpression As String = "slope*x + intercept"
    Private _fittingQualityValueCalibration As Double
    Private _calibrationParameterNames As New ArrayList
    Private _calculatedCalibParameterValues As New ArrayList
    ''' <summary>
    ''' Expression from the last successful fit. CalculateLinearFit and CalculateFourParameterFit
    ''' replace it only on success, so after a failed fit it still holds the previous expression (or
    ''' Nothing); _calibrationCurveCalculated tells whether the last attempt succeeded.
    ''' </summary>
    Private _expression As ExpressionBase

    'The below boolean variables are used to be able to decide if a calibration item should be calculated or not.
    Private _programStart As Boolean = True
    ''' <summary>
    ''' Whether the calibration curve combo has been filled for the current data. Together with
    ''' _programStart it decides in UpdateCalibrationData whether the sample and calibration combos
    ''' are refilled, and the step control reads it through GetCalibAndSampleControlStatus.
    ''' </summary>
    Private _calibrationCurveControlIsFilled As Boolean = False
    Private _sampleCurveControlIsFilled As Boolean = False

    ''' <summary>
    ''' The calibration data being evaluated: sensorgram, report point, response type, fitting
    ''' function, curves and sample curve. OnEdit puts a clone back when the user cancels, and
    ''' OnClose clears it.
    ''' </summary>
    Private _currentCalibrationData As CalibrationData
    Private _evaluationMode As EvaluationMode
    ''' <summary>
    ''' Accumulated user message. Methods reset it to a baseline (_START_MESSAGE or the no-analysis
    ''' text) before their work and append to it, and OnCreate shows it only when it differs from
    ''' the baseline that applies.
    ''' </summary>
    Friend _errorMessageAffinityInSolution As String
    ''' <summary>
    ''' Set by GetAndValidateCalibrationData on errors that must stop creation; OnCreate then shows
    ''' the message and cancels.
    ''' </summary>
    Private _interruptAnalysis As Boolean = False

    ''' <summary>
    ''' OnCreate chooses its message baseline by whether this holds ASE_BAD_DEFULT_SETTINGS.
    ''' </summary>
    Private _errorCode As Integer = ASE_OK

    ''' <summary>
    ''' Result of the last fit attempt. It decides whether the fitted curve is drawn, whether the
    ''' parameter box shows values or "Fitting Failed", and whether fit values are printed.
    ''' </summary>
    Private _calibrationCurveCalculated As Boolean

    ' response types
    Private Const RELATIVE_RESPONSE_SHORT As String = "Response"
    Private Const RELATIVE_RESPONSE_UNIT As String = "RU"
    Private Const SLOPE As String = "Slope"
    Private Const SLOPE_UNIT As String = "RU/s"
    ''' <summary>
    ''' Name that ResponseTypes.RelativeResponse gives through ToString. OnEdit compares against it
    ''' to map the saved response type onto the combo text "Relative response".
    ''' </summary>
    Private Const RELATIVE_RESPONSE_WITOUT_SPACE As String = "RelativeResponse"

    ' fitting functions
    Private Const PARAMETER_FUNCTION As String = "4-parameter"
    ''' <summary>
    ''' The fitting function names serve as combo items, as saved FittingFunction values and as the
    ''' keys compared in CalculateFitOfCalibrationData, so saved methods depend on these exact
    ''' texts.
    ''' </summary>
    Private Const LINEAR As String = "Linear"

    Private Const MINIMUM_OF_AFFINITY_DATA As Integer = 3
    ''' <summary>
    ''' Minimum number of distinct included ConcB values per calibration curve for each fit.
    ''' CanFittingBePerformed checks them directly, and CanPointBeExcluded requires one more before
    ''' it allows an exclusion.
    ''' </summary>
    Private Const MINIMUM_OF_LINEAR_FITTING As Integer = 2
    Private Const MINIMUM_OF_4PARAMETER_FITTING As Integer = 4

    ' calibration grid columns
    Private Const COL_FILE_NUMBER As Integer = 1
    ''' <summary>
    ''' Column layout of the calibration grid and its export copy: file, cycle, known ConcB,
    ''' response or slope, calculated ConcB, CV, included. The fill, export and print code
    ''' indexes cell texts by these; the cell tags hold other values and keep literal numbers.
    ''' </summary>
    Private Const COL_CYCLE As Integer = 2
    Private Const COL_KNOWN_CONC As Integer = 3
    Private Const COL_RESPONSE As Integer = 4
    Private Const COL_CALC_CONC As Integer = 5
    Private Const COL_CV As Integer = 6
    Private Const COL_INCLUDED As Integer = 7

    ' chart custom menu
    Private Const MENU_EXCLUDECYCLE_INDEX As Integer = 10
    ''' <summary>
    ''' These ids go to the chart as custom menu ids and come back as nID in the custom menu event.
    ''' They must stay distinct from each other and from the range 0 to -2, which InitChart notes is
    ''' reserved.
    ''' </summary>
    Private Const MENU_EXCLUDECYCLE_TEXT As String = "Exclude Cycle"
    Private Const MENU_INCLUDECYCLE_INDEX As Integer = 11
    Private Const MENU_INCLUDECYCLE_TEXT As String = "Include Cycle"
    Private Const MENU_SEPARATOR1_INDEX As Integer = 12
    Private Const MENU_SHOWSENSORGRAM_INDEX As Integer = 13
    Private Const MENU_SHOWSENSORGRAM_TEXT As String = "Show Sensorgram"
    Private Const MENU_SEPARATOR2_INDEX As Integer = 14
    Private Const MENU_POINT_LABELS_INDEX As Integer = 15
    Private Const MENU_POINT_LABELS_TEXT As String = "Labels"

    Private Const PROCENT_HEIGHT_OF_PARENT As Double = 0.8

    Private _lightGray As Color = Color.FromArgb(235, 235, 235)
    ''' <summary>
    ''' Row background colours. Only index 1 is read, so every calibration grid row, averaged rows
    ''' included, gets that colour.
    ''' </summary>
    Private _gridColorArray() As Color = {_lightGray, Color.White}

    ' markers
    Private Const MARKER_STYLE_INCLUDED As BchartLib.psMarkerStyle = CType(10, BchartLib.psMarkerStyle)
    ''' <summary>
    ''' Included and excluded calibration points differ only in marker style; PlotCalibrationCurve
    ''' chooses between these two.
    ''' </summary>
    Private Const MARKER_STYLE_EXCLUDED As BchartLib.psMarkerStyle = CType(9, BchartLib.psMarkerStyle)
    Private Const MARKER_SIZE As Integer = 15
    Private Const SAMPLE_MARKER_STYLE_INCLUDED As BchartLib.psMarkerStyle = CType(6, BchartLib.psMarkerStyle)
    Private Const SAMPLE_MARKER_STYLE_EXCLUDED As BchartLib.psMarkerStyle = CType(5, BchartLib.psMarkerStyle)

    Private Const INI_FILE As String = "S200Eval.ini"
    Private Const LINEAR_SECTION As String = "Linear Fit"
    Private Const FOUR_PARAMETER_SECTION As String = "4 Parameter Fit"
    Private Const SEPARATOR As String = ":"
    Private Const SPACE As String = "      "
    Private Const DEFAULT_TEXT_SIZE As Double = 8.25

    ' messages
    Friend Const AFFINITY_DIALOG_TITLE As String = "Affinity in Solution"
    Private Const CANNOT_APPLY_METHOD As String = "It is not possible to apply the method."
    ''' <summary>
    ''' The usual baseline of _errorMessageAffinityInSolution. OnCreate treats a message equal to
    ''' this text as nothing to report.
    ''' </summary>
    Private Const _START_MESSAGE_NO_ANALYSIS_CAN_BE_PERFORMED As String = "It is not possible to perform an Affinity in Solution analysis." & vbCrLf
    Private Const START_MESSAGE_CALIBRATION_CURVES_EXCLUDED As String = "One or more calibration curves contains too few data points for linear fitting." & vbCrLf & "The curve(s) is excluded."
    Private Const START_MESSAGE_SAMPLE_CURVES_EXCLUDED As String = "One or more sample series contains too few concentrations for fitting." & vbCrLf & "The sample series is excluded."
    Private Const NO_CALIBRATION_CURVES As String = "The calibration curve(s) contains too few data points. A calibration curve" & vbCrLf & "must contain at least two data points to perform a fit." & vbCrLf
    Private Const NO_SAMPLE_CURVES As String = "The sample series contains too few concentrations. A sample series " & vbCrLf & "must contain at least three concentrations to perform a fit." & vbCrLf
    Private Const _NO_CALIB_CURVES_IN_FILES As String = "There are no calibration cycles included in the file(s)." & vbCrLf
    Private Const _NO_SAMPLE_CURVES_IN_FILES As String = "There are no sample cycles included in the file(s)." & vbCrLf
    Private Const _NO_CONCB_EXISTS As String = "One or more of the pre-defined keywords ConcB-calibration, ConcA-variable or ConcB-fix are missing." & vbCrLf
    Private Const REPORT_POINT_DOESNOT_EXIST As String = "The default report point does not exists." & vbCrLf
    Private Const CORRECTION_MSG_SELECT_NEW_PARAMETERS_WHEN_FORM_IS_OPENED As String = vbCrLf & "Select other parameters when the window appears."
    Private Const CORRECTION_MESSEAGE_SELECT_NEW_PARAMETERS As String = vbCrLf & "Select other parameters."
    ''' <summary>
    ''' Baseline set by the event handlers. When _errorCode is ASE_BAD_DEFULT_SETTINGS, OnCreate
    ''' compares the message against this text instead of the no-analysis text.
    ''' </summary>
    Private Const _START_MESSAGE As String = "The data cannot be fitted to the model because: " & vbCrLf
    Private Const FITTING_OF_AFFINITY_DATA_INTERRUPTED As String = "- The concentration data was too bad to perform a fit, or the constant " & vbCrLf & "concentration was out of range." & vbCrLf
    Private Const TOO_FEW_DATAPOINTS_FOR_FITTING As String = "- There were too few valid data points." & vbCrLf
    Friend Const CORRECTION_MESSAGE As String = vbCrLf & "Select other parameters in wizard step 1, or change the constant " & vbCrLf & "concentration in the keyword table."
    Private Const NO_DATA_FOR_SELECTED_PARAMETERS As String = "No data exists for the " & vbCrLf & " selected parameters."
    Private Const ALL_CONCENTRATIONS_IS_NA As String = "- No samples have valid concentration." & vbCrLf

    ' general error values for Affinity in Solution
    Public Const ASE_OK As Short = 0
    ''' <summary>
    ''' Result codes of GetCalibrationData. GetAndValidateCalibrationData maps ASE_REPORTPOINT and
    ''' ASE_CONC_IS_NOT_NUMERICAL to messages.
    ''' </summary>
    Public Const ASE_NO_CURVES As Short = -1
    Public Const ASE_REPORTPOINT As Short = -3
    Private Const ASE_BAD_DEFULT_SETTINGS As Short = -4

    ' error values for Affinity in Solution
    Private Const ASE_CONC_IS_NOT_NUMERICAL As Short = -33
    Private Const ASE_FITTING_CANNOT_BE_PERFORMED As Short = -34

    ' strings for xml in method
    Private Const AFFINITY_IN_SOLUTION_XML_SECTION As String = "AffinityInSolutionDefinition"
    ''' <summary>
    ''' Element names inside the AffinityInSolutionDefinition section that SaveSettings writes and
    ''' LoadSettings reads. Renaming one stops saved evaluations and methods from loading.
    ''' </summary>
    Private Const EVAL_ITEM_NAME_XML_NODE As String = "Name"
    Private Const RESPONSE_TYPE_XML_NODE As String = "ResponseType"
    Private Const SENSORGRAM_XML_NODE As String = "Sensorgram"
    Private Const FITTING_FUNCTION_XML_NODE As String = "FittingFunction"
    Private Const REPORT_POINT_XML_NODE As String = "ReportPoint"

    Private Const CALIBRATION_CURVE As String = "CalibrationCurve"
    Private Const NAME_OF_EVALUATION As String = "NameOfEvaluation"
    Private Const CONSTANT_CONCENTRATION_B As String = "ConstantConcentrationB"

    ' XML constants used when opening a method which contains other curve types than sensorgrams
    Private Const CURVE_TYPE_XML_NODE As String = "CurveType"
    ''' <summary>
    ''' Written only into templates, so that VerifySettings can find an equivalent curve by type and
    ''' index in other data.
    ''' </summary>
    Private Const CURVE_INDEX_XML_NODE As String = "CurveIndex"

    ' XML ExcludedPoints constants
    Private Const EXCLUDED_CURVE_XML_SECTION As String = "ExcludedCurves"
    Private Const CURVE_NUMBER_XML_NODE As String = "CurveNumber"

    ' constants used when opening a method which contains other curve types than sensorgrams
    Friend Const REPORT_POINT As String = "<REPORT_POINT>"

    ' error messages for evaluation in method
    Friend Const _ERROR_MESSAGE_CURVE_TYPE_MISSING As String = "The specified curve type does not exist." & vbCrLf
    Friend Const _ERROR_MESSAGE_NOT_ENOUGH_CALIB_POINTS As String = "The required number of calibration points does not exist." & vbCrLf
    ''' <summary>
    ''' VerifySettings replaces the REPORT_POINT placeholder in this text with the missing report
    ''' point's name.
    ''' </summary>
    Friend Const _ERROR_MESSAGE_RPT_MISSING As String = "The report point '" & REPORT_POINT & "' does not exist." & vbCrLf

    ''' <summary>
    ''' Mode tags passed to DoModal together with the item name for the wizard title.
    ''' </summary>
    Private Const _CREATE_MODE As String = "[Create]"
    Private Const _EDIT_MODE As String = "[Edit]"

#End Region

#Region "Public members"

    Friend Event OnShow(ByVal MDIParent As Form)
    Friend Event OnCloseWindow()
    ''' <summary>
    ''' Current mode. OnCreate sets Create, OnEdit sets Edit during its set-up and then Create while
    ''' the wizard is open, and Result holds once the result form is in use.
    ''' </summary>
    Friend ReadOnly Property CurrentEvaluationMode() As EvaluationMode
        Get
            Return _evaluationMode
        End Get
    End Property
#End Region

#Region "Private methods"

    ''' <summary>
    ''' Refills every combo of the live concentration step control and re-initialises both charts
    ''' and the grid menu. _programStart is set first so that UpdateCalibrationData treats the fill
    ''' as start-up. In Result mode the wizard's active-control switch is skipped, since only the
    ''' result form is in use then.
    ''' </summary>
    Private Sub Init()
        _programStart = True
        FillReportPointComboBox()
        FillResponseTypeComboBox()
        FillFittingFunctionComboBox()
        FillSensorgramComboBox()
        ' False leaves the sample selection alone; UpdateCalibrationData later refills this combo
        ' with selection.
        FillSampleSeriesComboBox(False)

        InitChart(_concStepUserControl.Chart)
        InitChart(_affinityStepUserControl.Chart)
        InitGridContexMenu()

        If _evaluationMode <> EvaluationMode.Result Then
            _affinityInSolutionWindow.SetActiveUserControl(True)
        End If
    End Sub

    ''' <summary>
    ''' Lists each report point name from calibration cycles once; the combo then sorts the names
    ''' alphabetically.
    ''' </summary>
    Private Sub FillReportPointComboBox()
        _concStepUserControl.ReportPointComboBox.Items.Clear()
        For Each reportPoint As String In GetReportPointNames()
            _concStepUserControl.ReportPointComboBox.Items.Add(reportPoint)
        Next
        _concStepUserControl.ReportPointComboBox.Sorted = True
    End Sub

    ''' <summary>
    ''' Item 0 is the display text "Relative response", which other methods compare literally. Item
    ''' 1 is the boxed Slope enum value, so it displays as "Slope" and OnEdit can find it with
    ''' IndexOf on the enum.
    ''' </summary>
    Private Sub FillResponseTypeComboBox()
        _concStepUserControl.ResponseTypeComboBox.Items.Clear()
        _concStepUserControl.ResponseTypeComboBox.Items.Add("Relative response")
        _concStepUserControl.ResponseTypeComboBox.Items.Add(ResponseTypes.Slope)
    End Sub

    ''' <summary>
    ''' Item 0, the four-parameter fit, is the default that OnCreate picks. CanFittingBePerformed
    ''' moves the selection to the other item when there are too few points.
    ''' </summary>
    Private Sub FillFittingFunctionComboBox()
        _concStepUserControl.FittingFunctionComboBox.Items.Clear()
        _concStepUserControl.FittingFunctionComboBox.Items.Add(PARAMETER_FUNCTION)
        _concStepUserControl.FittingFunctionComboBox.Items.Add(LINEAR)
    End Sub


    ''' <summary>
    ''' Lists each curve name from all curves of calibration cycles once. The sorted item 0 serves
    ''' as the default sensorgram in OnCreate and SetDefaultReportPoint.
    ''' </summary>
    Private Sub FillSensorgramComboBox()
        _concStepUserControl.SensorgramComboBox.Items.Clear()
        For Each curve As String In GetSensorgramNames()
            _concStepUserControl.SensorgramComboBox.Items.Add(curve)
        Next
        _concStepUserControl.SensorgramComboBox.Sorted = True
    End Sub

    ''' <summary>
    ''' Fills the calibration curve combo with one entry per curve, named by assay step, and numbers
    ''' duplicate names in order. It then selects a curve: the first one in Create mode or when the
    ''' saved name is absent, otherwise the saved one. The resulting index is stored in the data.
    ''' </summary>
    Private Sub FillCalibrationCurveComboBox(ByVal theCalibrationData As CalibrationData, ByVal sampleSeriesIsChanged As Boolean)

        Dim i, j, k As Integer
        Dim theCalibrationItem As CalibrationItem
        Dim theCalibrationCurveCollection As CalibrationCurveCollectionItem
        Dim theCalibrationCurveItem As CalibrationCurveItem
        Dim numberOfCalibrationPoints As Integer
        Dim cc As Integer = 0
        Dim suffix As String = ""
        Dim arr(1, cc) As String

        _concStepUserControl.CalibrationCurveComboBox.Items.Clear()

        theCalibrationCurveCollection = theCalibrationData.CalibrationCurves
        numberOfCalibrationPoints = theCalibrationCurveCollection.Count()

        ' Column 0 of arr holds the assay step name and column 1 the duplicate number, which stays
        ' empty until it is assigned.
        For i = 0 To numberOfCalibrationPoints - 1
            ReDim Preserve arr(1, cc)
            theCalibrationCurveItem = theCalibrationCurveCollection.Item(i)
            arr(0, cc) = theCalibrationCurveItem.AssayStep
            arr(1, cc) = ""
            cc += 1
        Next

        numberOfCalibrationPoints = arr.Length / 2

        ' Numbers repeated names. For steps A, B, A, A the first A gets 1 and the later ones get 2
        ' and 3, giving "A(1)", "B", "A(2)" and "A(3)". Entries that are already numbered are not
        ' matched again.
        For i = 0 To numberOfCalibrationPoints - 1
            j = 1
            If numberOfCalibrationPoints >= (i + 1) Then
                For k = i + 1 To numberOfCalibrationPoints - 1
                    If arr(0, i) = arr(0, k) And arr(1, k) = "" Then
                        j = j + 1
                        arr(1, i) = "1"
                        arr(1, k) = j
                    End If
                Next
            End If
        Next

        For i = 0 To numberOfCalibrationPoints - 1
            If arr(1, i) <> "" Then suffix = "(" & arr(1, i) & ")"
            _concStepUserControl.CalibrationCurveComboBox.Items.Add(arr(0, i) & suffix)
            suffix = ""
        Next i

        'to avoid that the FillGridsAndChart is called when the sample series control is filled in
        'UpdateCalibrationData in OnEdit
        _calibrationCurveControlIsFilled = True

        If _evaluationMode = EvaluationMode.Create Then
            SetCalibrationCurveByDefault()
        ElseIf Not _concStepUserControl.CalibrationCurveComboBox.Items.Contains(_currentCalibrationData.CalibrationCurve) Then
            SetCalibrationCurveByDefault()
        Else
            Dim index As Integer
            index = _concStepUserControl.CalibrationCurveComboBox.Items.IndexOf(_currentCalibrationData.CalibrationCurve)
            _concStepUserControl.CalibrationCurveComboBox.SelectedItem = _concStepUserControl.CalibrationCurveComboBox.Items(index)
        End If
        ' The index is stored because Result mode reads this stored number through
        ' GetSelectedCurveNumber, so the result view shows the same curve.
        _currentCalibrationData.SelectedCalibrationCurveNo = _concStepUserControl.CalibrationCurveComboBox.SelectedIndex

    End Sub

    ''' <summary>
    ''' Fills the sample combo with each distinct pair of sample name and ConcB-fix value from
    ''' included sample cycles. A cycle is skipped when its sample keyword is missing or blank, or
    ''' when its ConcB-fix is missing or cannot be parsed. With selectSample the saved pair is
    ''' reselected, or the first entry is selected if that pair is gone.
    ''' </summary>
    Private Sub FillSampleSeriesComboBox(ByVal selectSample As Boolean)

        Dim itemExist As Boolean
        Dim anAL As New ArrayList
        Dim sampleNames As New ArrayList
        Dim concstant_B_fix As New ArrayList
        Dim selection As New DataSelection
        selection.AddCycleASP(CycleASP.Sample)
        Dim numberOfExcludedSampleCycles As Integer = 0
        Dim theSampleConcUnit As String

        For Each aCycle As CycleItem In _dataReader.GetCycles(selection)
            If aCycle.IsIncluded Then
                Dim curve As CurveItem = aCycle.Curves.AnyCurve
                Dim kw As KeywordItem = curve.GetKeyword(KeywordType.Sample)
                Dim sampleValue As String
                If kw IsNot Nothing AndAlso kw.Value.Trim.Length > 0 Then
                    sampleValue = kw.Value
                Else
                    sampleValue = Nothing
                End If

                ' Loop through keywords and get ConcB-fix value
                Dim concentrationValue As Double = Double.NaN
                ' Any keyword whose key ends with ConcB-fix, ignoring case, counts. If several
                ' match, the last one decides, and a failed parse leaves NaN.
                For Each item As KeywordItem In curve.KeyWords
                    If item.Key.ToUpper.EndsWith("ConcB-fix".ToUpper) Then
                        If Not Double.TryParse(item.Value, NumberStyles.Float, NumberFormatInfo.InvariantInfo, concentrationValue) Then
                            ' did not manage to parse the value, set it to invalid
                            concentrationValue = Double.NaN
                        End If
                    End If
                Next

                ' Now add data to combobox
                If Not (sampleValue Is Nothing Or Double.IsNaN(concentrationValue)) Then
                    ' both sampleValue and concentrationValue are valid
                    ' check if it already has been added
                    If Not anAL.Contains(sampleValue & ":" & concentrationValue.ToString(NumberFormatInfo.InvariantInfo)) Then
                        anAL.Add(sampleValue & ":" & concentrationValue.ToString(NumberFormatInfo.InvariantInfo))
                        sampleNames.Add(sampleValue)
                        concstant_B_fix.Add(concentrationValue)
                    End If
                End If
            End If
        Next

        ' File 1's unit is used for every entry; IsEvaluationPossible rejects files with mixed
        ' units when an item is created.
        theSampleConcUnit = _dataReader.GetConcentrationUnit(1, Nothing)
        _concStepUserControl.SampleComboClear()
        For i As Integer = 0 To sampleNames.Count - 1
            Dim sampleName As String = sampleNames(i)
            Dim concB As Double = concstant_B_fix(i)
            _concStepUserControl.SampleComboAddItem(sampleName, concB, theSampleConcUnit)
        Next

        If selectSample Then
            ' Make sure to set the current Sample/Concentration
            Dim currentIgnoreEventsState As Boolean = _concStepUserControl.IgnoreEvents
            _concStepUserControl.IgnoreEvents = True
            _concStepUserControl.SampleComboSetSelection(_currentCalibrationData.SampleName, _currentCalibrationData.SampleConcBFix)
            If Not _concStepUserControl.SampleComboIsSomethingSelected() Then
                ' Invalid selection, just pick first available
                _concStepUserControl.SampleComboSelectFirst()
            End If
            ' Restores the earlier ignore state instead of forcing it off, so suppression that a
            ' caller set stays in effect.
            _concStepUserControl.IgnoreEvents = currentIgnoreEventsState
        End If
    End Sub

    ''' <summary>
    ''' Returns the file concentration unit stored on the calibration curve that the given combo
    ''' currently selects, found through GetSelectedCurveNumber.
    ''' </summary>
    Private Function GetConcentrationUnitOfCurve(ByVal calibrationCurves As CalibrationCurveCollectionItem, ByVal curveComboBox As ComboBox) As String
        Dim curveNumber As Integer
        Dim concentrationUnit As String
        Dim calibrationCurve As CalibrationCurveItem

        curveNumber = GetSelectedCurveNumber(curveComboBox)
        calibrationCurve = calibrationCurves.Item(curveNumber)
        If Not calibrationCurves Is Nothing Then
            concentrationUnit = calibrationCurve.FileConcentrationUnit
        Else
            concentrationUnit = ""
        End If

        Return concentrationUnit
    End Function

    ''' <summary>
    ''' Sets up the chart dialogs and the custom right-click menu, whose items the mouse-up handler
    ''' shows or hides per click. It also initialises rescaling and creates the tooltip, with delays
    ''' given in milliseconds.
    ''' </summary>
    Private Sub InitChart(ByVal chart As AxBchartLib.AxBchart)
        ' Make sure custom menu is shown
        chart.AllowPopupMenu = True
        chart.DlgGridlines = 1
        chart.DlgLabels = 0
        chart.DlgLegend = 1
        chart.DlgScale = 1

        With chart
            ' the menuId can be set to anything, but the values 0 to -2 are reserved 
            ' for Copy, Print and About
            .CustomMenuClear()
            .CustomMenuAdd(MENU_EXCLUDECYCLE_TEXT, MENU_EXCLUDECYCLE_INDEX, True)
            .CustomMenuAdd(MENU_INCLUDECYCLE_TEXT, MENU_INCLUDECYCLE_INDEX, True)
            .CustomMenuAdd("-", MENU_SEPARATOR1_INDEX, True)
            .CustomMenuAdd(MENU_SHOWSENSORGRAM_TEXT, MENU_SHOWSENSORGRAM_INDEX, True)
            .CustomMenuAdd("-", MENU_SEPARATOR2_INDEX, True)
            .CustomMenuAdd(MENU_POINT_LABELS_TEXT, MENU_POINT_LABELS_INDEX, True)
        End With

        BChart5Util.BChartRescaleInitialize(chart)

        ' Init. tooltip
        _toolTip = New ToolTip()
        _toolTip.AutoPopDelay = 5000
        _toolTip.InitialDelay = 1000
        _toolTip.ReshowDelay = 500
    End Sub

    ''' <summary>
    ''' Builds the grid context menu. ShowContextMenu toggles MenuItems(0) as Exclude and
    ''' MenuItems(1) as Include, so these items must keep their order.
    ''' </summary>
    Private Sub InitGridContexMenu()
        Dim excludeItem As New MenuItem
        Dim includeItem As New MenuItem
        Dim showSensorgramItem As New MenuItem
        Dim separatorItem As New MenuItem

        If _gridContextMenu.MenuItems.Count > 0 Then
            _gridContextMenu.MenuItems.Clear()
        End If

        ' update the grid menu
        excludeItem.Text = "&" & MENU_EXCLUDECYCLE_TEXT
        excludeItem.Shortcut = Shortcut.CtrlE

        includeItem.Text = "&" & MENU_INCLUDECYCLE_TEXT
        includeItem.Shortcut = Shortcut.CtrlI

        showSensorgramItem.Text = "&" & MENU_SHOWSENSORGRAM_TEXT
        showSensorgramItem.Shortcut = Shortcut.CtrlS

        ' The handlers act on the row that ShowContextMenu stored in the _current fields.
        AddHandler excludeItem.Click, AddressOf excludeItem_Click
        AddHandler includeItem.Click, AddressOf includeItem_Click
        AddHandler showSensorgramItem.Click, AddressOf showSensorgramItem_Click

        _gridContextMenu.MenuItems.Add(excludeItem)
        _gridContextMenu.MenuItems.Add(includeItem)
        _gridContextMenu.MenuItems.Add("-")
        _gridContextMenu.MenuItems.Add(showSensorgramItem)
    End Sub

    ''' <summary>
    ''' Central refresh. When called without data outside Edit mode, it builds new CalibrationData
    ''' from the combo selections, then gathers and validates points, refills the sample and
    ''' calibration combos when the start-up flags require it, and fits when CanFittingBePerformed
    ''' allows. It returns False only when validation fails, after clearing the curve and sample
    ''' combos; a refused fit still returns True. pointTable limits the points to saved "file:cycle"
    ''' keys.
    ''' </summary>
    Private Function UpdateCalibrationData(ByVal theCalibrationData As CalibrationData, ByVal firstTime As Boolean, ByVal fromTemplate As Boolean, Optional ByVal pointTable As Hashtable = Nothing, Optional ByVal sampleSeriesIsChanged As Boolean = False) As Boolean

        ' Reset so that only messages from this run are reported.
        _errorMessageAffinityInSolution = _START_MESSAGE_NO_ANALYSIS_CAN_BE_PERFORMED
        If theCalibrationData Is Nothing And Not _evaluationMode = EvaluationMode.Edit Then
            Dim theResponseType As ResponseTypes
            ' Item 0 is plain text and item 1 an enum, so the text is compared instead of casting
            ' the selection.
            If CStr(_concStepUserControl.ResponseTypeComboBox.SelectedItem) = "Relative response" Then
                theResponseType = ResponseTypes.RelativeResponse
            Else
                theResponseType = ResponseTypes.Slope
            End If
            theCalibrationData = New CalibrationData(_dataReader, _concStepUserControl.SensorgramComboBox.SelectedItem, _concStepUserControl.SelectedReportPoint, theResponseType, _concStepUserControl.FittingFunctionComboBox.SelectedItem, _concStepUserControl.CalibrationCurveComboBox.SelectedItem)
            _currentCalibrationData = theCalibrationData
        End If

        ' get the calibration data and perform validation
        If Not GetAndValidateCalibrationData(pointTable, _NO_CALIB_CURVES_IN_FILES, REPORT_POINT_DOESNOT_EXIST & CORRECTION_MESSEAGE_SELECT_NEW_PARAMETERS, _START_MESSAGE_NO_ANALYSIS_CAN_BE_PERFORMED & NO_CALIBRATION_CURVES, firstTime, fromTemplate) Then
            ' no calibration curves, not valid
            _concStepUserControl.CalibrationCurveComboBox.Items.Clear()
            _concStepUserControl.SampleComboClear()
            If _affinityInSolutionWindow IsNot Nothing Then
                _affinityInSolutionWindow.SetStatusOfNextButton()
            End If
            Return False
        End If

        'This is placed here to make sure the sample combobox/sample conc. B combobox is filled during the program start.
        '_programStart is true during program start.
        If sampleSeriesIsChanged And Not _programStart Then
            SetCalibrationCurveByDefault()
        End If

        ' By operator precedence this reads (start-up And (not Result mode Or either combo
        ' unfilled)) Or (after start-up And calibration combo unfilled). The UpdateCalibration
        ' handler forces a refill by setting _programStart and clearing the filled flag.
        If ((Not _evaluationMode = EvaluationMode.Result) Or Not _calibrationCurveControlIsFilled Or Not _sampleCurveControlIsFilled) And _programStart Or (Not _programStart And Not _calibrationCurveControlIsFilled) Then

            FillSampleSeriesComboBox(True)

            'The below boolean variable is used to be able to decide if a calibration item should be calculated or not.
            'A calibration item should only be calculated when the user clicks on the calibration curve combobox and
            'not when the program reads the calibration curve name from a .eva file.
            FillCalibrationCurveComboBox(_currentCalibrationData, sampleSeriesIsChanged)

        End If

        ' CanFittingBePerformed clears _programStart, so start-up handling ends here whether or
        ' not a fit follows.
        If CanFittingBePerformed(theCalibrationData) Then
            pointTable = Nothing
            ' The combo now holds the final curve choice, so its name and index are stored before
            ' the calculation reads them.
            UpdateCalibrationDataWithResultParameters()
            UpdateCalculation()

            If _evaluationMode <> EvaluationMode.Result Then
                _affinityInSolutionWindow.SetStatusOfNextButton()
            End If
        End If

        '-------------------------------------------------'
        ' Calibration data is updated
        ' ------------------------------------------------'

        Return True
    End Function

    ''' <summary>
    ''' Runs GetCalibrationData and turns its result and the curve checks into messages.
    ''' ASE_CONC_IS_NOT_NUMERICAL, curves that are missing or all below two points, or a False
    ''' keyword flag set _interruptAnalysis. A missing report point appends its message only once.
    ''' It returns True only when every check passes.
    ''' </summary>
    Private Function GetAndValidateCalibrationData(ByVal pointTable As Hashtable, ByVal noCurveMessage As String, ByVal reportPointDoesNotExistsMessage As String, ByVal noCalibrationCurvesMessage As String, ByVal firstTime As Boolean, ByVal fromTemplate As Boolean) As Boolean
        Dim result As Short
        Dim numberOfCalibrationCurves As Integer
        Dim conKeywordsExists As Boolean

        ' Get the calibration data
        result = GetCalibrationData(_currentCalibrationData, pointTable, conKeywordsExists, fromTemplate, firstTime)

        ' Check result and evaluate any errors
        If result = ASE_CONC_IS_NOT_NUMERICAL Then
            _errorMessageAffinityInSolution = _errorMessageAffinityInSolution
            _interruptAnalysis = True
            Return False
        ElseIf result = ASE_REPORTPOINT Then
            ' InStr keeps the report point text from being appended twice when this runs
            ' repeatedly with the same message.
            If InStr(_errorMessageAffinityInSolution, reportPointDoesNotExistsMessage) = 0 Then
                _errorMessageAffinityInSolution = _errorMessageAffinityInSolution & reportPointDoesNotExistsMessage
            End If
            Return False
        End If

        ' Should always be checked for complete series
        If Not AtLeastOneCurveIsValid(_currentCalibrationData, numberOfCalibrationCurves) Then
            'No calibration curves valid
            _errorMessageAffinityInSolution = noCalibrationCurvesMessage
            _interruptAnalysis = True
            Return False
        ElseIf numberOfCalibrationCurves = 0 Then
            _errorCode = ASE_BAD_DEFULT_SETTINGS
            Return False
        End If

        If Not conKeywordsExists Then
            _errorMessageAffinityInSolution = _START_MESSAGE_NO_ANALYSIS_CAN_BE_PERFORMED & _NO_CONCB_EXISTS
            _interruptAnalysis = True
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Marks each curve with fewer than two points as containing too few points. Returns True when
    ''' at least one curve has two or more points, and False when there are no curves; the curve
    ''' count is passed back through the ByRef argument.
    ''' </summary>
    Private Function AtLeastOneCurveIsValid(ByRef theCalibrationData As CalibrationData, ByRef numberOfCalibrationCurves As Integer) As Boolean
        Dim i As Integer
        Dim minNumberOfPoints As Integer = 2
        Dim theCalibrationCurveItem As CalibrationCurveItem
        Dim valid As Boolean = True
        Dim calibrationCurves As CalibrationCurveCollectionItem

        calibrationCurves = theCalibrationData.CalibrationCurves

        numberOfCalibrationCurves = calibrationCurves.Count()

        If Not numberOfCalibrationCurves = 0 Then
            'Loops through the curves to see if there are enought points in one curve
            'If not the for loop is continued and the curve will not be included in curveItemSet
            For i = 0 To numberOfCalibrationCurves - 1

                theCalibrationCurveItem = calibrationCurves.Item(i)

                If theCalibrationCurveItem.CalibrationItemSet.Count < minNumberOfPoints Then
                    theCalibrationCurveItem.CurveContainsToFewDataPoints = True
                Else
                    valid = False
                End If
            Next

            If valid Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the combo's curve name and index into the data, so that saving, printing and Result
    ''' mode use the same curve.
    ''' </summary>
    Private Sub UpdateCalibrationDataWithResultParameters()

        _currentCalibrationData.CalibrationCurve = _concStepUserControl.CalibrationCurveComboBox.Text
        _currentCalibrationData.SelectedCalibrationCurveNo = _concStepUserControl.CalibrationCurveComboBox.SelectedIndex
    End Sub

    ''' <summary>
    ''' Collects each report point name once, in first-seen order, from one curve of every
    ''' calibration cycle, included or not. VerifySettings also uses this list to decide whether a
    ''' saved report point exists.
    ''' </summary>
    Private Function GetReportPointNames() As ArrayList
        Dim nameTable As New Hashtable
        Dim reportPointNames As New ArrayList

        ' Collect report point item names from the data management.
        Dim theSelection As New DataSelection()
        theSelection.AddCycleASP(CycleASP.Calibration)
        Dim theCycles As List(Of CycleItem) = _dataReader.GetCycles(theSelection)
        For Each theCycle As CycleItem In theCycles
            Dim theCurve As CurveItem = theCycle.Curves.AnyCurve
            For Each theReportPoint As ReportPointItem In theCurve.ReportPoints
                ' Don't add the report point name if it already has been added
                If Not nameTable.ContainsKey(theReportPoint.Name) Then
                    nameTable.Add(theReportPoint.Name, theReportPoint.Name)
                    reportPointNames.Add(theReportPoint.Name)
                End If
            Next
        Next

        Return reportPointNames
    End Function

    ''' <summary>
    ''' Collects each curve name once, from all curves of every calibration cycle.
    ''' </summary>
    Private Function GetSensorgramNames() As ArrayList
        Dim nameTable As New Hashtable
        Dim sensorgramNames As New ArrayList

        ' Collect sensorgram item names from the data management.
        Dim theSelection As New DataSelection()
        theSelection.AddCycleASP(CycleASP.Calibration)
        Dim theCycles As List(Of CycleItem) = _dataReader.GetCycles(theSelection)
        For Each theCycle As CycleItem In theCycles
            For Each theCurve As CurveItem In theCycle.Curves
                ' Don't add the sensorgram name if it already has added
                If Not nameTable.ContainsKey(theCurve.Name) Then
                    nameTable.Add(theCurve.Name, theCurve.Name)
                    sensorgramNames.Add(theCurve.Name)
                End If
            Next
        Next

        Return sensorgramNames
    End Function

    ''' <summary>
    ''' Walks every cycle in order and adds a CalibrationItem for each usable calibration cycle
    ''' under the key "file:cycle". Without pointTable only included cycles are taken; with it, only
    ''' cycles whose key was saved, whatever their current inclusion. A new group begins after a
    ''' change of file or a non-calibration cycle, or when the assay step changes, so cal A, cal A,
    ''' sample, cal A, cal B in one file give groups 0, 0, 1 and 2.
    ''' </summary>
    Private Function GetCalibrationData(ByVal theCalibrationData As CalibrationData, ByVal pointTable As Hashtable, ByRef concKeywordsExists As Boolean, ByVal fromTemplate As Boolean, ByVal firstTime As Boolean) As Short
        Dim i As Integer
        Dim anAL As New ArrayList()
        Dim theCurveNumber As Integer
        Dim groupId As Integer
        Dim fileN, cycleNr As Integer
        Dim theCycleItem As CycleItem
        Dim theSetCurveNumber As Integer
        Dim j As Integer
        Dim oldPoint As String
        Dim calibrationConcentration As Double
        Dim calculatedConc As Double
        Dim powerOfConcentration As Integer
        Dim tableHasSavedData As Boolean
        Dim oldCycleNumber As Integer
        Dim oldFreq As String = ""
        Dim index As Integer = 0
        Dim pointKey As String
        Dim fileNumber, cycleNumber As Integer
        Dim concentrationUnit As String = ""
        Dim freqTag As Integer = 0
        Dim fileConcentrationUnit As String = ""
        Dim addPoint As Boolean
        Dim theIndex As Integer
        Dim theCalCurvesAL As New ArrayList
        Dim numberOfCalibrationCurves As Integer
        Dim cc As Integer = 0

        concKeywordsExists = True

        'If firstTime and the method is not opened from a template the evaluation item is "reest" back to default reportpoint.
        If firstTime And Not fromTemplate And _concStepUserControl IsNot Nothing Then
            VerifyReportPoint(theCalibrationData)

        End If

        ' Stored for GetCalibrationCurve, which offsets the cycle numbers of later files by this
        ' total count.
        theCalibrationData.NumberOfCyclesInTheFile = _dataReader.Cycles.Count()

        oldCycleNumber = -1

        groupId = -1

        Dim firstTempCurve As Boolean = True

        For i = 0 To _dataReader.Cycles.Count() - 1 Step 1
            theCycleItem = CType(_dataReader.Cycles.Item(i), CycleItem)

            If theCycleItem.CycleASP = CycleASP.Calibration Then
                ' freqTag holds the file of the previous calibration cycle. A new file restarts
                ' grouping and reads that file's concentration unit.
                If Not freqTag = theCycleItem.FileNumber Then
                    firstTempCurve = True
                    fileConcentrationUnit = _dataReader.GetConcentrationUnit(theCycleItem.FileNumber, Nothing)
                End If

                freqTag = theCycleItem.FileNumber
                fileN = theCycleItem.FileNumber
                cycleNr = theCycleItem.CycleNumber


                pointKey = fileN & ":" & cycleNr
                ' And binds tighter than Or, so this reads (no table And cycle included) Or (table
                ' holds the key).
                If pointTable Is Nothing And theCycleItem.IsIncluded Or (Not pointTable Is Nothing AndAlso pointTable.Contains(pointKey)) Then
                    Dim theCalibrationItem As CalibrationItem = Nothing
                    Dim assayStep As String = ""
                    If GetCalibrationItem(theCalibrationData.Sensorgram, theCalibrationData.ReportPoint, theCalibrationData.CalibResponseType, theCycleItem, theCalibrationItem, assayStep) Then

                        If firstTempCurve Or Not oldFreq = assayStep Then
                            groupId = groupId + 1
                        End If

                        firstTempCurve = False

                        oldFreq = assayStep

                        theCalibrationData.CalibrationCurves.AddPoint(theCalibrationItem, pointKey, oldFreq, fileConcentrationUnit, groupId)
                    End If
                End If
            Else
                firstTempCurve = True
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds one CalibrationItem from a cycle. The named curve and report point must exist and the
    ''' report point must be valid; relative response is required only when it is the chosen type. A
    ''' ConcB-calibration keyword holding an invariant-format number must also exist. The assay
    ''' step, or "" when it is missing, is returned for grouping. Slope is always taken, and
    ''' relative response is NaN when it is invalid.
    ''' </summary>
    Private Function GetCalibrationItem(ByVal curveName As String, ByVal reportPointName As String, ByVal responseType As ResponseTypes, ByVal cycle As CycleItem, ByRef calib As CalibrationItem, ByRef assayStep As String) As Boolean
        Dim fileNumber As Integer = cycle.FileNumber
        Dim cycleNumber As Integer = cycle.CycleNumber

        Dim curve As CurveItem = cycle.Curves.Item(curveName)
        If curve Is Nothing Then Return False
        Dim reportPoint As ReportPointItem = curve.ReportPoints.Item(reportPointName)
        If reportPoint Is Nothing Then Return False
        If Not reportPoint.IsValid Then Return False
        Dim slope As Double = reportPoint.Slope
        Dim response As Double
        If reportPoint.IsRelativeResponseValid Then
            response = reportPoint.RelativeResponse
        Else
            response = Double.NaN
        End If

        If responseType = ResponseTypes.RelativeResponse And Double.IsNaN(response) Then
            Return False
        End If

        Dim keyword As KeywordItem = curve.GetKeyword(KeywordType.AssayStep)
        If keyword Is Nothing Then
            assayStep = ""
        Else
            assayStep = keyword.Value
        End If

        keyword = Nothing

        ' Keys are matched on their ending, ignoring case, and the first match wins.
        For Each item As KeywordItem In curve.KeyWords
            ' There might be other keywords with the same ending,
            ' but this is the only one of full interest here

            If item.Key.ToUpper.EndsWith("ConcB-calibration".ToUpper) Then
                keyword = item
                Exit For
            End If
        Next

        If keyword Is Nothing Then Return False

        Dim concB As Double
        ' Parsing uses the invariant culture: "1.5E-08" parses, while a comma decimal such as
        ' "1,5" fails, and then the cycle is skipped.
        If Not Double.TryParse(keyword.Value, NumberStyles.Float, NumberFormatInfo.InvariantInfo, concB) Then Return False

        calib = New CalibrationItem(cycle.FileNumber, cycle.CycleNumber, concB, reportPoint, True, slope, response)

        Return True
    End Function

    ''' <summary>
    ''' Each included cycle where the current report point exists without a valid relative response
    ''' starts a search through the combo items, with events suppressed. The first item with a valid
    ''' relative response becomes the data's ReportPoint. If no item qualifies, the combo is left on
    ''' its last item and ReportPoint keeps its value.
    ''' </summary>
    Private Sub VerifyReportPoint(ByVal theCalibrationData As CalibrationData)

        ' This method verifies that the default report point exists in method. If not, make a search to check if another
        ' report point exists. At the first match the search is stopped, and theCalibrationData.ReportPoint is set to the
        ' value of this reportpoint.

        'The below check if the default report point exist in the calibration curves for the current method/result file.
        Dim theCycle As CycleItem
        Dim theCurve As CurveItem
        Dim theReportPoint As ReportPointItem

        For i As Integer = 0 To _dataReader.Cycles.Count - 1
            theCycle = _dataReader.Cycles(i)
            If theCycle.IsIncluded Then
                theCurve = theCycle.Curves.Item(theCalibrationData.Sensorgram)
                If theCurve IsNot Nothing Then
                    theReportPoint = theCurve.ReportPoints.Item(theCalibrationData.ReportPoint)
                    If theReportPoint IsNot Nothing AndAlso Not theReportPoint.IsRelativeResponseValid Then
                        _concStepUserControl.IgnoreEvents = True
                        For rpc As Integer = 0 To _concStepUserControl.ReportPointComboBox.Items.Count - 1
                            _concStepUserControl.ReportPointComboBox.SelectedIndex = rpc
                            theReportPoint = theCurve.ReportPoints.Item(_concStepUserControl.ReportPointComboBox.SelectedItem)
                            If theReportPoint IsNot Nothing AndAlso theReportPoint.IsRelativeResponseValid Then
                                theCalibrationData.ReportPoint = _concStepUserControl.ReportPointComboBox.SelectedItem
                                _concStepUserControl.IgnoreEvents = False
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            End If
        Next
        _concStepUserControl.IgnoreEvents = False
    End Sub

    ''' <summary>
    ''' Removes a curve group with fewer than two points, or with exactly two points at the same
    ''' ConcB, since such points cannot define a line; two points both at 10 nM, for instance, are
    ''' removed. On removal, groupId is set to the removed id and anyCurveFailedToFit is raised.
    ''' </summary>
    Private Sub RemoveCurveIfNotValid(ByVal theCollection As Hashtable, ByRef groupId As Integer, ByVal tempGroupId As Integer, ByRef anyCurveFailedToFit As Boolean)
        Dim removeCurve As Boolean = False
        Dim concentrationAL As New ArrayList

        Dim theCalibrationCurve As CalibrationCurveItem = theCollection(tempGroupId)

        If theCollection.Count() > 0 AndAlso theCalibrationCurve.CalibrationItemSet.Count < 2 Then
            removeCurve = True
        ElseIf theCollection.Count > 0 AndAlso theCalibrationCurve.CalibrationItemSet.Count = 2 Then
            ' Check for duplicates of concentrations
            For Each item As CalibrationItem In theCalibrationCurve.CalibrationItemSet.Items
                If concentrationAL.Contains(item.ConcB) Then
                    removeCurve = True
                Else
                    concentrationAL.Add(item.ConcB)
                End If
            Next
        End If

        If removeCurve Then
            theCollection.Remove(tempGroupId)
            groupId = tempGroupId
            anyCurveFailedToFit = True
        End If

    End Sub

    ''' <summary>
    ''' Order matters: the fit sets _expression, the concentrations are then estimated on it, and
    ''' finally the sample curve is updated with the same expression and the sample pair selected in
    ''' the combo.
    ''' </summary>
    Private Sub UpdateCalculation()
        Dim sampleName = ""

        CalculateCalibrationCurve(_currentCalibrationData)
        CalculateConcentrations(_currentCalibrationData)

        Dim sampleConcBFix As Double
        _concStepUserControl.SampleComboGetSelected(sampleName, sampleConcBFix)
        _currentCalibrationData.UpdateSampleCurve(sampleName, sampleConcBFix, _expression)
    End Sub

    ''' <summary>
    ''' Rebuilds the calibration chart from scratch with redraw suspended. Any nonzero chart return
    ''' code raises BChartException, and RedrawChart turns redraw back on after rescaling.
    ''' </summary>
    Private Sub UpdateCalibrationChart(ByVal chart As AxBchartLib.AxBchart, ByVal theCalibrationData As CalibrationData)
        Dim result As Integer
        chart.AutoRedraw = False

        ' Delete markers and curves
        result = BChart5.cPointRemoveAll(chart.lChart)
        If result <> 0 Then
            Throw New BChartException("cPointRemoveAll", result)
        End If
        result = BChart5.cCrvDeleteAll(chart.lChart)
        If result <> 0 Then
            Throw New BChartException("cCrvDeleteAll", result)
        End If

        ' Plot calibration curve
        PlotCalibrationCurve(chart, theCalibrationData)

        ' Plot other curves
        theCalibrationData.UpdateCalibrationChart(chart, _isPointLabelsIncluded)

        ' Rescale
        RedrawChart(chart)
    End Sub

    ''' <summary>
    ''' Redraws the calibration chart and grid only when a calibration curve is selected, and the
    ''' affinity view only when a sample entry is selected.
    ''' </summary>
    Private Sub FillGridsAndCharts(ByVal theCalibrationData As CalibrationData)

        If _concStepUserControl.CalibrationCurveComboBox.SelectedIndex <> -1 Then
            UpdateCalibrationChart(_concStepUserControl.Chart, theCalibrationData)
            FillCalibrationGrid(_concStepUserControl.Grid)

        End If

        If _concStepUserControl.SampleComboIsSomethingSelected() Then
            theCalibrationData.UpdateAffinityControl(_affinityStepUserControl, _isPointLabelsIncluded)
        End If

    End Sub

    ''' <summary>
    ''' Fits the selected curve. Included items give x = ConcB and y = relative response or slope,
    ''' and the ConcB range of those items is stored as the curve's MinValue and MaxValue, which
    ''' bound later estimates. The parameter name and value lists are cleared first.
    ''' </summary>
    Private Function CalculateCalibrationCurve(ByVal theCalibrationData As CalibrationData) As Integer
        Dim groupId As Integer
        Dim index As Integer
        Dim calibrationValue As Double
        Dim calibrationCurveGroupCollection As CalibrationCurveCollectionItem
        Dim theCalibrationCurve As CalibrationCurveItem
        Dim theCalibrationItemSet As ArrayList
        Dim theCalibrationItem As CalibrationItem
        Dim XValues(0) As Double, YValues(0) As Double
        Dim minYValue As Double = Double.MaxValue
        Dim maxYValue As Double = Double.MinValue
        Dim j As Integer = 0

        calibrationCurveGroupCollection = theCalibrationData.CalibrationCurves

        _calculatedCalibParameterValues.Clear()
        _calibrationParameterNames.Clear()

        If calibrationCurveGroupCollection.Count() > 0 Then

            ' The curve number comes from the combo, or in Result mode from the stored number.
            groupId = GetSelectedCurveNumber(_concStepUserControl.CalibrationCurveComboBox)
            theCalibrationCurve = calibrationCurveGroupCollection.Item(groupId)
            theCalibrationItemSet = theCalibrationCurve.CalibrationItemSet.Items()

            ' Excluded items are left out of both the fit and the range, so for ConcB 1, 2 and 4
            ' with 4 excluded, the fit uses two points and the range is 1 to 2.
            For Each theCalibrationItem In theCalibrationItemSet

                Select Case theCalibrationData.CalibResponseType
                    Case ResponseTypes.RelativeResponse
                        calibrationValue = theCalibrationItem.RelativeResponse
                    Case ResponseTypes.Slope
                        calibrationValue = theCalibrationItem.Slope
                End Select

                If theCalibrationItem.Included Then
                    minYValue = System.Math.Min(minYValue, theCalibrationItem.ConcB)
                    maxYValue = System.Math.Max(maxYValue, theCalibrationItem.ConcB)
                    ReDim Preserve XValues(j)
                    ReDim Preserve YValues(j)
                    XValues(j) = theCalibrationItem.ConcB
                    YValues(j) = calibrationValue
                    j += 1
                End If


            Next theCalibrationItem

            'First check if enough data to make a fit.
            theCalibrationCurve.MinValue = minYValue
            theCalibrationCurve.MaxValue = maxYValue

            CalculateFitOfCalibrationData(XValues, YValues)

            ReDim XValues(0) : ReDim YValues(0)
            minYValue = Double.MaxValue
            maxYValue = Double.MinValue
        End If
    End Function

    ''' <summary>
    ''' For each item of the selected curve, estimates the concentration that gives its response
    ''' on the current fit, limited to the curve's ConcB range. When no fit has succeeded yet or
    ''' EstimateX fails the item gets NaN, which the grid shows as N/A.
    ''' </summary>
    Private Sub CalculateConcentrations(ByVal theCalibrationData As CalibrationData)
        ' Receives each estimate that EstimateX returns.
        Dim Xvalue As Double

        ' On exit: Concentration has been calculated for the selected calibration curve for
        '          all samples in all calibration curves.

        If theCalibrationData.CalibrationCurves.Count() > 0 Then

            Dim groupId As Integer
            Dim theCalibrationCurve As CalibrationCurveItem
            Dim calibrationItemSet As ArrayList
            Dim theCalibrationItem As CalibrationItem
            Dim independentValue As Double



            groupId = GetSelectedCurveNumber(_concStepUserControl.CalibrationCurveComboBox)

            theCalibrationCurve = theCalibrationData.CalibrationCurves.Item(groupId)

            For Each theCalibrationItem In theCalibrationCurve

                If theCalibrationItem.Included Then
                    Select Case theCalibrationData.CalibResponseType
                        Case ResponseTypes.RelativeResponse
                            independentValue = theCalibrationItem.RelativeResponse

                        Case ResponseTypes.Slope
                            independentValue = theCalibrationItem.Slope

                    End Select
                End If

                ' The curve's MinValue and MaxValue from CalculateCalibrationCurve bound the
                ' estimate.
                If _expression IsNot Nothing AndAlso _expression.EstimateX(independentValue, theCalibrationCurve.MinValue, theCalibrationCurve.MaxValue, Xvalue) Then
                    theCalibrationItem.CalcConcB = Xvalue
                Else
                    theCalibrationItem.CalcConcB = Double.NaN
                End If
            Next theCalibrationItem

        End If

    End Sub

    ''' <summary>
    ''' Picks the calibration curve nearest to a sample cycle by cycle number. Cycle numbers in
    ''' files after the first are shifted by file number times the total cycle count, so cycle 5 of
    ''' file 2 with 40 cycles becomes 85. Curves are compared by the cycle of their first point.
    ''' Excluded and too-small curves are skipped, and the too-small ones are subtracted from the
    ''' returned curve number.
    ''' </summary>
    Private Function GetCalibrationCurve(ByVal sampleCycleNumber As Integer, ByVal sampleFileNumber As Integer, ByRef theCalibrationCurveNumber As Integer, ByVal theCalibrationData As CalibrationData) As CalibrationCurveItem
        Dim i As Integer
        Dim numberOfcalibPoints As Integer
        Dim theCalibrationCurveGroupCollection As CalibrationCurveCollectionItem
        Dim theCalibrationCurveItem As CalibrationCurveItem
        Dim theSelectedCalibrationCurve As CalibrationCurveItem = Nothing
        Dim calibrationCurveNumber As Integer
        Dim theCalibrationItem As CalibrationItem
        Dim currMinDistance As Integer = 0
        Dim theDistance As Integer
        Dim calibrationCycleNumber As Integer
        Dim curveNumber As Integer = 0
        Dim numberOfExcludedCurves As Integer = 0

        ' If there are more than one file, make sure the cycle number also include
        ' for the file number otherwise it will not be possible to compare cycle numbers
        ' between different files.
        If sampleFileNumber > 1 Then
            sampleCycleNumber = sampleCycleNumber + (sampleFileNumber * theCalibrationData.NumberOfCyclesInTheFile)
        End If

        theCalibrationCurveGroupCollection = theCalibrationData.CalibrationCurves
        numberOfcalibPoints = theCalibrationCurveGroupCollection.Count()

        ' Make an investigation of how many excluded curves all together
        ' before looking for the closest calibration curve.
        For i = 1 To numberOfcalibPoints

            theCalibrationCurveItem = theCalibrationCurveGroupCollection.Item(i)
            If theCalibrationCurveItem.Included And Not theCalibrationCurveItem.CurveContainsToFewDataPoints Then
                theCalibrationItem = theCalibrationCurveItem.CalibrationItemSet.Items(0)
                If theCalibrationItem.FileNumber > 1 Then
                    ' Add the offset so that all points on the second result file seem to belong to a curve on the
                    ' first file (etc.), if the keyword is present.
                    ' This keyword will tell us what kind of curves we are dealing with. Different curves will have it
                    ' different keywords.
                    calibrationCycleNumber = CInt(theCalibrationItem.CycleNumber) + (theCalibrationItem.FileNumber * theCalibrationData.NumberOfCyclesInTheFile)
                Else
                    calibrationCycleNumber = theCalibrationItem.CycleNumber
                End If

                ' A negative distance means the calibration cycle comes before the sample. The
                ' first curve examined seeds the current minimum.
                theDistance = calibrationCycleNumber - sampleCycleNumber
                If currMinDistance = 0 Then
                    ' First time around, just use the theDistance value as a starting point.
                    currMinDistance = theDistance
                    theSelectedCalibrationCurve = theCalibrationCurveItem
                    theCalibrationCurveNumber = i     'Should be this if even the excluded curves should have grouId
                ElseIf theDistance < 0 And theDistance > currMinDistance Then
                    currMinDistance = theDistance
                    theSelectedCalibrationCurve = theCalibrationCurveItem
                    theCalibrationCurveNumber = i     'Should be this if even the excluded curves should have grouId
                ElseIf theDistance > 0 And theDistance < currMinDistance Then
                    currMinDistance = theDistance
                    theSelectedCalibrationCurve = theCalibrationCurveItem
                    theCalibrationCurveNumber = i     'Should be this if even the excluded curves should have grouId
                End If

            ElseIf theCalibrationCurveItem.CurveContainsToFewDataPoints Then
                numberOfExcludedCurves = numberOfExcludedCurves + 1
            End If
        Next

        ' Remove the number of excluded curves in order to get the correct order of the including curves.
        ' The order of excluded curves is taken care of by showing the excluded curves at the end of the combobox.
        ' That operation is done in the FillCalibrationCurveComboBox subroutine.
        theCalibrationCurveNumber = theCalibrationCurveNumber - numberOfExcludedCurves

        Return theSelectedCalibrationCurve
    End Function

    ''' <summary>
    ''' Splits a point tag of four colon-separated fields into strings using 1-based InStr
    ''' positions, so "0:12:1:2" gives "0", "12", "1" and "2". AddPointInPlot writes the curve
    ''' number, cycle number, cycle kind and file number in that order. The tag must hold at least
    ''' three colons.
    ''' </summary>
    Private Function GetPointInformation(ByVal pointTag As String) As ArrayList
        Dim theArray As New ArrayList
        Dim index, startIndex As Integer

        startIndex = InStr(pointTag, ":")
        theArray.Add(pointTag.Substring(0, startIndex - 1))
        index = startIndex
        startIndex = InStr(startIndex + 1, pointTag, ":")
        theArray.Add(pointTag.Substring(index, startIndex - index - 1))
        index = startIndex
        startIndex = InStr(startIndex + 1, pointTag, ":")
        theArray.Add(pointTag.Substring(index, startIndex - index - 1))
        theArray.Add(pointTag.Substring(startIndex, pointTag.Length - startIndex))

        Return theArray
    End Function

    ''' <summary>
    ''' Draws every item of the selected curve as a point, with the excluded marker for excluded
    ''' items. When the last fit succeeded, it also draws the fitted expression over the ConcB range
    ''' of the included items, and then refreshes the parameter text. Clearing _chartCalibCurveMap
    ''' first keeps curve numbers from an earlier drawing out of the lookups.
    ''' </summary>
    Friend Sub PlotCalibrationCurve(ByVal chart As AxBchartLib.AxBchart, ByVal theCalibrationData As CalibrationData)

        Dim totalNoOfpoints As Integer
        Dim marker As BchartLib.psMarkerStyle
        Dim labelText As String
        Dim minYValue As Double = Double.MaxValue
        Dim maxYValue As Double = Double.MinValue
        Dim calibrationValue As Double

        Dim theCalibrationCurveGroupCollection As CalibrationCurveCollectionItem
        Dim theCalibrationCurve As CalibrationCurveItem
        Dim theCalibrationItemSet As ArrayList
        Dim theCalibrationItem As CalibrationItem
        Dim concentrationUnit As String
        Dim groupId As Integer

        ' The dictionary must be cleared! It contains a map between plotted curve
        ' numbers and calibration curve numbers
        _chartCalibCurveMap.Clear()

        theCalibrationCurveGroupCollection = theCalibrationData.CalibrationCurves


        If theCalibrationCurveGroupCollection.Count() > 0 Then

            groupId = GetSelectedCurveNumber(_concStepUserControl.CalibrationCurveComboBox)
            theCalibrationCurve = theCalibrationCurveGroupCollection.Item(groupId)
            theCalibrationItemSet = theCalibrationCurve.CalibrationItemSet.Items()

            SetLabelOfCalibrationChart(chart, theCalibrationItemSet)

            For Each theCalibrationItem In theCalibrationCurve

                Select Case theCalibrationData.CalibResponseType
                    Case ResponseTypes.RelativeResponse
                        calibrationValue = theCalibrationItem.RelativeResponse
                    Case ResponseTypes.Slope
                        calibrationValue = theCalibrationItem.Slope
                End Select

                If theCalibrationItem.Included Then
                    marker = MARKER_STYLE_INCLUDED
                    minYValue = System.Math.Min(minYValue, theCalibrationItem.ConcB)
                    maxYValue = System.Math.Max(maxYValue, theCalibrationItem.ConcB)
                Else
                    marker = MARKER_STYLE_EXCLUDED
                End If

                ' The unit is looked up for each item, but it comes from the selected curve, so it
                ' is the same for all of them.
                concentrationUnit = GetConcentrationUnitOfCurve(theCalibrationCurveGroupCollection, _concStepUserControl.CalibrationCurveComboBox)

                ' With two files, an item in file 2, cycle 7, on curve Fc2 at ConcB 1.5E-08 M is
                ' labelled "#2-7: Fc2 Calibration ConcB=1.5E-08 M". With a single file, the "2-"
                ' part is left out.
                labelText = "#"
                If _dataReader.NumberOfResultFiles > 1 Then
                    labelText &= theCalibrationItem.FileNumber & "-"
                End If
                labelText = labelText & theCalibrationItem.CycleNumber & ": " & theCalibrationItem.ReportPoint.Curve.Name & " Calibration ConcB=" & DblToStr(theCalibrationItem.ConcB) & " " & concentrationUnit

                totalNoOfpoints += 1

                ' Add a point into the plot
                AddPointInPlot(groupId, theCalibrationItem.ConcB, calibrationValue, theCalibrationItem.CycleNumber, theCalibrationItem.FileNumber, Color.Black, marker, labelText, chart)

            Next theCalibrationItem

            ' The fitted curve is drawn only when the last fit succeeded, so after a failed fit
            ' the points have no line.
            If _calibrationCurveCalculated Then
                DrawCurve(CycleASP.Calibration, "Calibration curve " & groupId, groupId, chart, _expression.BChart5Expression, maxYValue, minYValue, Color.Black)
            End If
        End If
        AddCalibrationParameters(theCalibrationCurveGroupCollection)
    End Sub


    ''' <summary>
    ''' Writes the axis titles and units: label id 3 gets the response type name and id 0 its unit,
    ''' id 6 gets "Concentration B" and id 7 the selected curve's unit. Item 0 of calibrationCurve
    ''' is read, so the list must not be empty.
    ''' </summary>
    Private Sub SetLabelOfCalibrationChart(ByVal chart As AxBchartLib.AxBchart, ByVal calibrationCurve As ArrayList)
        Dim concentrationUnit As String
        Dim concentrationUnitText As String
        Dim responseTypeText As String
        Dim unitText As String

        concentrationUnit = GetConcentrationUnitOfCurve(_currentCalibrationData.CalibrationCurves, _concStepUserControl.CalibrationCurveComboBox)

        Dim firstCalibrationItem As CalibrationItem
        firstCalibrationItem = calibrationCurve.Item(0)

        Select Case _currentCalibrationData.CalibResponseType
            Case ResponseTypes.RelativeResponse
                unitText = RELATIVE_RESPONSE_UNIT
                responseTypeText = "Relative response"
                chart.LabelId = 3
                chart.LabelText = responseTypeText
                SetUnitOfAxis(chart, 0, unitText)
            Case ResponseTypes.Slope
                unitText = SLOPE_UNIT
                responseTypeText = SLOPE
                chart.LabelId = 3
                chart.LabelText = responseTypeText
                SetUnitOfAxis(chart, 0, unitText)
        End Select

        concentrationUnitText = "Concentration B"
        chart.LabelId = 6
        chart.LabelText = concentrationUnitText
        SetUnitOfAxis(chart, 7, concentrationUnit)

    End Sub

    ''' <summary>
    ''' Selects a chart label slot by id and sets its text to the unit in brackets, so "RU" becomes
    ''' "(RU)".
    ''' </summary>
    Private Sub SetUnitOfAxis(ByVal chart As AxBchartLib.AxBchart, ByVal labelId As Short, ByVal unit As String)

        chart.LabelId = labelId
        chart.LabelText = "(" & unit & ")"

    End Sub


    ''' <summary>
    ''' Adds one marker at (ConcB, response), both narrowed to Single, with its style, hover label
    ''' and the tag "curve:cycle:kind:file" that GetPointInformation parses back on clicks. Returns
    ''' the chart's code from cPointAdd; on any exception a dialog is shown and the function returns
    ''' 0.
    ''' </summary>
    Private Function AddPointInPlot(ByVal calibrationCurve As Integer, ByVal xValue As Double, ByVal yValue As Double, _
    ByVal cycleNumber As String, ByVal fileNumber As Integer, ByVal color As Color, ByVal markerStyle As BchartLib.psMarkerStyle, _
    ByVal labelText As String, ByVal chart As AxBchartLib.AxBchart) As Integer
        ' On exit:  No point and cursor has been added in the chart.

        ' Make a call to the chart and insert points in the plot.
        Dim result As Integer
        Dim thePoint As BchartLib.IbcPointItem

        Try

            thePoint = New BchartLib.bcPointItemClass
            With thePoint
                .x = CSng(xValue)
                .y = CSng(yValue)
                CType(thePoint, BchartLib.IbcPointItem).Style.MarkerStyle = markerStyle
                ' VB's RGB packs the colour channels into one integer, which is converted to
                ' unsigned for the chart style.
                CType(thePoint, BchartLib.IbcPointItem).Style.Color = Convert.ToUInt32(RGB(color.R, color.G, color.B))
                CType(thePoint, BchartLib.IbcPointItem).Style.Size = MARKER_SIZE
                ' The cycle kind is always written as Calibration here, so the menu handlers treat
                ' every point added by this method as a calibration point.
                .Tag = calibrationCurve.ToString & ":" & cycleNumber & ":" & CycleASP.Calibration & ":" & fileNumber.ToString
                Dim theData As BchartLib.IbcPointData = CType(thePoint.Data, BchartLib.IbcPointData)
                theData.Label = labelText
                .LabelOrientation = CType(270, BchartLib.piLabelOrientation)
                .LabelPlacement = CType(1, BchartLib.piLabelPlacement)
                .AllowExport = -1
                If _isPointLabelsIncluded Then
                    .LabelVisible = 1
                Else
                    .LabelVisible = 0
                End If

                ' Insert the point in the plot.
                result = BChart5.cPointAdd(chart.lChart, thePoint)
            End With

            Return result

        Catch ex As Exception

            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)

        End Try

    End Function

    ''' <summary>
    ''' Chooses the fit by the data's FittingFunction text and records success in
    ''' _calibrationCurveCalculated. Any other text leaves the flag unchanged.
    ''' </summary>
    Private Sub CalculateFitOfCalibrationData(ByRef xValues() As Double, ByVal yValues() As Double)
        ' On entry:  The chosen group is the calibration group data and should be valid for calculation of the fit.

        If _currentCalibrationData.FittingFunction = LINEAR Then

            _calibrationCurveCalculated = CalculateLinearFit(xValues, yValues)

        ElseIf _currentCalibrationData.FittingFunction = PARAMETER_FUNCTION Then

            _calibrationCurveCalculated = CalculateFourParameterFit(xValues, yValues)

        End If

    End Sub

    ''' <summary>
    ''' Fits a four-parameter expression and makes it current only on success. A FittingFailed math
    ''' exception returns False and leaves _expression unchanged; other math exceptions propagate to
    ''' the caller.
    ''' </summary>
    Private Function CalculateFourParameterFit(ByRef xValues() As Double, ByVal yValues() As Double) As Boolean
        ' On exit:  The fit values has been calculated for the calibration curve.

        ' Declare the parameters to use in the fitting procedure.

        ' Pick out the parameters which are interesting to evaluate.
        Dim theFourParameterExpression As New FourParameterExpression

        Try
            theFourParameterExpression.Fit(xValues, yValues)
        Catch ex As SolratoMathException
            'Handle cannot fit errors
            If ex.Type = SolratoMathExceptionType.FittingFailed Then
                Return False
            Else
                Throw
            End If
        End Try

        _expression = theFourParameterExpression

        Return True

    End Function

    ''' <summary>
    ''' Same scheme for the linear regression expression: it becomes current only when Fit does not
    ''' report FittingFailed.
    ''' </summary>
    Private Function CalculateLinearFit(ByRef xValues() As Double, ByVal yValues() As Double) As Boolean
        Dim theLinearExpression As New LinearRegressionExpression

        Try
            theLinearExpression.Fit(xValues, yValues)
        Catch ex As SolratoMathException
            'Handle cannot fit errors
            If ex.Type = SolratoMathExceptionType.FittingFailed Then
                Return False
            Else
                Throw
            End If
        End Try

        _expression = theLinearExpression

        Return True
    End Function


    ''' <summary>
    ''' Creates a chart curve from the expression string between minValue and maxValue in the given
    ''' colour, and records its chart curve number against the calibration curve number. A negative
    ''' curve number means failure and raises BChartException.
    ''' </summary>
    Private Sub DrawCurve(ByVal currentCycleASP As CycleASP, ByVal curveName As String, ByVal calibrationCurveNumber As Integer, ByVal chart As AxBchartLib.AxBchart, ByVal expression As String, ByVal maxValue As Double, ByVal minValue As Double, ByVal color As System.Drawing.Color)
        Dim result As Integer
        Dim chartCurveNumber As Integer
        Dim nDecimals As Integer = 1
        Dim nPixels = 0

        ' Draw the fitted curve.
        chartCurveNumber = BChart5.cCrvExprCreate(chart.lChart, curveName, expression, minValue, maxValue, nPixels, nDecimals, RGB(color.R, color.G, color.B))

        If chartCurveNumber < 0 Then
            Throw New BChartException("cCrvExprCreate", chartCurveNumber)
        End If

        ' Add to the dictionary to be able to find which results the selected curve correnspond to.
        _chartCalibCurveMap.Add(chartCurveNumber, calibrationCurveNumber)
    End Sub

    ''' <summary>
    ''' Rescales the chart with percent and pixel margins of 28 each, then turns back on the redraw
    ''' that the callers switched off.
    ''' </summary>
    Private Sub RedrawChart(ByVal chart As AxBchartLib.AxBchart)
        ' Constant values for the small space around the curve
        Dim dispMarginPct As Integer = 28 ' Standard 20 makes a cut
        Dim dispMarginPxMin As Integer = 28 ' Standard 20 makes a cut

        ' Rescale the chart to the new curve.
        BChart5Util.BChartRescale(chart, False, dispMarginPct, dispMarginPxMin)

        chart.AutoRedraw = True

    End Sub

    ''' <summary>
    ''' Fills the calibration grid for the selected curve. Each run of consecutive equal ConcB is
    ''' followed by an "Avg." row with the mean response, the mean calculated ConcB and the CV of
    ''' the calculated values, and then a blank spacer row. ConcB 1, 1, 2 gives items in rows 1 and
    ''' 2, Avg. in 3, a blank row 4, an item in 5 and Avg. in 6. Excluded rows are struck out in
    ''' red, and cell tags carry what the menus and print code need.
    ''' </summary>
    Friend Sub FillCalibrationGrid(ByVal grid As GridControl)
        Dim groupId As Integer = 0
        Dim rowCounter As Integer = 0
        Dim index As Integer
        Dim calibrationValue As Double
        Dim lastValue As Double
        Dim calibrationCurveGroupCollection As CalibrationCurveCollectionItem
        Dim theCalibrationCurve As CalibrationCurveItem
        Dim theCalibrationItemSet As ArrayList
        Dim theCalibrationItem As CalibrationItem

        Dim lastIncluded As Boolean = False
        Dim curveIncluded As Boolean = False
        Dim concentrationAL As New ArrayList
        Dim calibValueAL As New ArrayList
        Dim XValues(0) As Double, YValues(0) As Double
        Dim calibrationCurveNumber As Integer
        Dim cvValue As Double

        grid.BeginUpdate()
        grid.ReadOnly = False
        ' These modes are reset here because FillGridWithInformationMessage sets other values for
        ' the no-data message.
        grid.FloatCellsMode = CType(0, GridFloatCellsMode)
        grid.DefaultGridBorderStyle = CType(3, GridBorderStyle)
        grid.RowCount = 0


        calibrationCurveGroupCollection = _currentCalibrationData.CalibrationCurves
        If calibrationCurveGroupCollection.Count() > 0 Then
            Dim concentrationUnit As String = GetConcentrationUnitOfCurve(calibrationCurveGroupCollection, _concStepUserControl.CalibrationCurveComboBox)
            grid(0, COL_KNOWN_CONC).Text = "Conc. B (" & concentrationUnit & ")"
            grid(0, COL_CALC_CONC).Text = "Calc. Conc. B (" & concentrationUnit & ")"

            groupId = GetSelectedCurveNumber(_concStepUserControl.CalibrationCurveComboBox)
            theCalibrationCurve = calibrationCurveGroupCollection.Item(groupId)

            theCalibrationItemSet = theCalibrationCurve.CalibrationItemSet.Items()
            For Each theCalibrationItem In theCalibrationItemSet


                ' The response header is rewritten for every item; only the response type decides
                ' its text.
                Select Case _currentCalibrationData.CalibResponseType
                    Case ResponseTypes.RelativeResponse
                        grid(0, COL_RESPONSE).Text = "Response (RU)"
                        calibrationValue = theCalibrationItem.RelativeResponse

                    Case ResponseTypes.Slope
                        grid(0, COL_RESPONSE).Text = "Slope (RU/s)"
                        calibrationValue = theCalibrationItem.Slope

                End Select

                ' A change of ConcB from the previous row closes the run. Two rows are added, for
                ' the Avg. row and a spacer, and the run's averages are written only if it had at
                ' least one included item.
                If rowCounter <> 0 And Not theCalibrationItem.ConcB = lastValue Then

                    grid.Model.Data.RowCount = grid.Model.Data.RowCount + 2
                    grid.ResetVolatileData()

                    rowCounter = rowCounter + 1

                    ' Add style for the averaged rows
                    grid.RowStyles(rowCounter - 1).Borders.Bottom = New GridBorder(CType(1, GridBorderStyle))
                    grid.RowStyles(rowCounter).Borders.Top = New GridBorder(CType(6, GridBorderStyle))

                    ' With several result files, the file column is shown and holds "Avg.",
                    ' otherwise the cycle column holds it.
                    If _dataReader.NumberOfResultFiles > 1 Then
                        grid.Cols.Hidden(COL_FILE_NUMBER) = False
                        grid(rowCounter, COL_FILE_NUMBER).Text = "Avg."
                    Else
                        grid.Cols.Hidden(COL_FILE_NUMBER) = True
                        grid(rowCounter, COL_CYCLE).Text = "Avg."
                    End If
                    grid.RowStyles(rowCounter).BackColor = _gridColorArray(1)

                    If concentrationAL.Count() <> 0 And calibValueAL.Count <> 0 Then

                        ' concentrationAL holds the responses of the run, so this is the mean
                        ' response; calibValueAL holds the calculated ConcB values used next.
                        lastValue = CalculateAverage(concentrationAL)

                        If Double.IsNaN(lastValue) Then
                            grid(rowCounter, COL_RESPONSE).Text = "N/A"
                        Else
                            Select Case _currentCalibrationData.CalibResponseType
                                Case ResponseTypes.RelativeResponse
                                    grid(rowCounter, COL_RESPONSE).Text = NumberFormatter.FormatDecimals(lastValue, 1, NumberFormatInfo.CurrentInfo)
                                Case ResponseTypes.Slope
                                    grid(rowCounter, COL_RESPONSE).Text = NumberFormatter.FormatToSignificantDigits(lastValue, 4, NumberFormatInfo.CurrentInfo)
                                Case Else

                            End Select
                        End If

                        lastValue = CalculateAverage(calibValueAL)
                        If Double.IsNaN(lastValue) Then
                            grid(rowCounter, COL_CALC_CONC).Text = "N/A"
                        Else
                            grid(rowCounter, COL_CALC_CONC).Text = DblToStr(lastValue)
                        End If

                        ' CV is computed on the calculated concentrations; a math exception from
                        ' CV shows N/A.
                        Dim CVValueArray As Double() = ArrayListToDouble(calibValueAL)
                        Try
                            cvValue = CV(CVValueArray)
                            grid(rowCounter, COL_CV).Text = NumberFormatter.FormatToSignificantDigits(cvValue, 4, Nothing)

                        Catch ex As SolratoMathException
                            'the cv value cannot be calculated so it must be NaN, not a number
                            grid(rowCounter, COL_CV).Text = "N/A"
                        End Try

                        calibValueAL.Clear()
                        concentrationAL.Clear()

                    End If

                    ' The item that opened the new run starts the new lists.
                    If theCalibrationCurve.Included And theCalibrationItem.Included Then
                        calibValueAL.Add(theCalibrationItem.CalcConcB)
                        concentrationAL.Add(calibrationValue)
                    End If
                    rowCounter = rowCounter + 1

                ElseIf theCalibrationCurve.Included And theCalibrationItem.Included Then
                    calibValueAL.Add(theCalibrationItem.CalcConcB)
                    concentrationAL.Add(calibrationValue)
                End If
                rowCounter = rowCounter + 1
                grid.Model.Data.RowCount = grid.Model.Data.RowCount + 1
                grid.ResetVolatileData()

                grid(rowCounter, COL_FILE_NUMBER).Text = theCalibrationItem.FileNumber.ToString
                grid(rowCounter, COL_CYCLE).Text = theCalibrationItem.CycleNumber
                grid(rowCounter, COL_KNOWN_CONC).Text = DblToStr(theCalibrationItem.ConcB)

                Select Case _currentCalibrationData.CalibResponseType
                    Case ResponseTypes.RelativeResponse
                        grid(rowCounter, COL_RESPONSE).Text = NumberFormatter.FormatDecimals(calibrationValue, 1, NumberFormatInfo.CurrentInfo)
                    Case ResponseTypes.Slope
                        grid(rowCounter, COL_RESPONSE).Text = NumberFormatter.FormatToSignificantDigits(calibrationValue, 4, NumberFormatInfo.CurrentInfo)
                    Case Else
                End Select

                ' Calculated ConcB is shown only for included items of an included curve, and NaN
                ' from a failed estimate shows as N/A.
                If theCalibrationCurve.Included And theCalibrationItem.Included Then
                    If (Double.IsNaN(theCalibrationItem.CalcConcB)) Then
                        grid(rowCounter, COL_CALC_CONC).Text = "N/A"
                    Else
                        grid(rowCounter, COL_CALC_CONC).Text = NumberFormatter.FormatToSignificantDigits(theCalibrationItem.CalcConcB, 4, NumberFormatInfo.CurrentInfo)
                    End If
                End If

                If theCalibrationItem.Included = False Or theCalibrationCurve.Included = False Then
                    For index = 1 To grid.ColCount Step 1
                        grid(rowCounter, index).Font.FontStyle = FontStyle.Strikeout
                        grid(rowCounter, index).TextColor = Color.Red
                    Next
                End If

                ' Cell tags: column 1 holds the cycle number, 2 the cycle kind, 3 the calibration
                ' curve number, 4 the file number, 5 "True" when the item is excluded, and 6 the
                ' item itself. ShowContextMenu reads tags 1 to 4, the selection and mouse-down
                ' handlers read 6, and PrintCalibration reads 5.
                grid(rowCounter, 1).Tag = theCalibrationItem.CycleNumber
                grid(rowCounter, 2).Tag = CycleASP.Calibration
                grid(rowCounter, 3).Tag = theCalibrationItem.CalibrationCurveNumber
                grid(rowCounter, 4).Tag = theCalibrationItem.FileNumber
                If theCalibrationItem.Included Then
                    grid(rowCounter, 5).Tag = "False"
                Else
                    grid(rowCounter, 5).Tag = "True"
                End If
                grid(rowCounter, 6).Tag = theCalibrationItem
                grid.RowStyles(rowCounter).BackColor = _gridColorArray(1)
                ' Remembered for the run test and for the final Avg. row.
                lastValue = theCalibrationItem.ConcB
                lastIncluded = theCalibrationCurve.Included
                curveIncluded = theCalibrationItem.Included
            Next

            ' The last run gets its Avg. row here. Averages are written only if the curve and the
            ' last item are included, while the CV is attempted in every case.
            If Not grid.RowCount = 0 Then

                grid.Model.Data.RowCount = grid.Model.Data.RowCount + 1
                grid.ResetVolatileData()

                rowCounter = rowCounter + 1

                If _dataReader.NumberOfResultFiles > 1 Then
                    grid(rowCounter, COL_FILE_NUMBER).Text = "Avg."
                Else
                    grid(rowCounter, COL_CYCLE).Text = "Avg."
                End If
                grid.RowStyles(rowCounter).BackColor = _gridColorArray(1)

                If lastIncluded And curveIncluded Then

                    lastValue = CalculateAverage(concentrationAL)
                    If Double.IsNaN(lastValue) Then
                        grid(rowCounter, COL_RESPONSE).Text = "N/A"
                    Else
                        Select Case _currentCalibrationData.CalibResponseType
                            Case ResponseTypes.RelativeResponse
                                grid(rowCounter, COL_RESPONSE).Text = NumberFormatter.FormatDecimals(lastValue, 1, NumberFormatInfo.CurrentInfo)
                            Case ResponseTypes.Slope
                                grid(rowCounter, COL_RESPONSE).Text = NumberFormatter.FormatToSignificantDigits(lastValue, 4, NumberFormatInfo.CurrentInfo)
                        End Select

                    End If

                    lastValue = CalculateAverage(calibValueAL)
                    If Double.IsNaN(lastValue) Then
                        grid(rowCounter, COL_CALC_CONC).Text = "N/A"
                    Else
                        grid(rowCounter, COL_CALC_CONC).Text = DblToStr(lastValue)
                    End If
                End If
                grid.RowStyles(rowCounter - 1).Borders.Bottom = New GridBorder(CType(1, GridBorderStyle))
                grid.RowStyles(rowCounter).Borders.Top = New GridBorder(CType(6, GridBorderStyle))
                Dim CVValueArray As Double() = ArrayListToDouble(calibValueAL)

                Try
                    cvValue = CV(CVValueArray)
                    grid(rowCounter, COL_CV).Text = NumberFormatter.FormatToSignificantDigits(cvValue, 4, Nothing)
                Catch ex As SolratoMathException
                    grid(rowCounter, COL_CV).Text = "N/A"

                End Try
            End If
        Else
            ' With no curves, only the no-data message is shown.
            FillGridWithInformationMessage(grid, 2)
        End If

        ' The grid returns to read-only, and closing the update batch repaints it once.
        grid.ReadOnly = True
        grid.EndUpdate()
        grid.Refresh()
    End Sub

    ''' <summary>
    ''' Hides column 1, the file number column, in both step grids.
    ''' </summary>
    Private Sub HideFileColumn()
        _concStepUserControl.Grid.HideCols(1) = True
        _affinityStepUserControl.Grid.HideCols(1) = True
    End Sub

    ''' <summary>
    ''' Extends the grid by ten rows and writes the no-data message in bold red in row 6 of the
    ''' given column, with row 6 made 60 high. The float-cell and border modes are changed as well,
    ''' so FillCalibrationGrid resets them.
    ''' </summary>
    Private Sub FillGridWithInformationMessage(ByRef grid As GridControl, ByVal writeInColumnNo As Integer)
        grid.FloatCellsMode = CType(2, GridFloatCellsMode)
        grid.DefaultGridBorderStyle = CType(1, GridBorderStyle)
        grid.Model.Data.RowCount = grid.Model.Data.RowCount + 10
        grid.ResetVolatileData()
        grid(6, writeInColumnNo).Font.Bold = True
        grid(6, writeInColumnNo).TextColor = Color.Red
        grid(6, writeInColumnNo).TextAlign = CType(1, GridTextAlign)
        grid.RowHeights(6) = 60
        grid(6, writeInColumnNo).Text = NO_DATA_FOR_SELECTED_PARAMETERS
    End Sub

    ''' <summary>
    ''' Converts a list to Double(). Strings are parsed with the invariant culture, and one that
    ''' cannot be parsed makes the whole result Nothing; doubles are copied; any other type throws
    ''' InvalidOperationException. An empty list gives an empty array.
    ''' </summary>
    Private Function ArrayListToDouble(ByVal array As ArrayList) As Double()
        Dim doubleArray As Double()
        Dim calibValue As Double
        ReDim doubleArray(array.Count - 1)

        Dim index As Integer = 0
        For Each value As Object In array
            If TypeOf value Is String Then
                If Double.TryParse(CType(value, String), NumberStyles.Float, NumberFormatInfo.InvariantInfo, calibValue) Then
                    doubleArray(index) = calibValue
                Else
                    Return Nothing
                End If
            ElseIf TypeOf value Is Double Then
                doubleArray(index) = CType(value, Double)
            Else
                Throw (New InvalidOperationException("Invalid type."))
            End If
            index = index + 1
        Next

        Return doubleArray
    End Function

    ''' <summary>
    ''' Selects the first calibration curve. The combo must hold at least one item, since setting
    ''' SelectedIndex to 0 on an empty combo throws.
    ''' </summary>
    Private Sub SetCalibrationCurveByDefault()
        _concStepUserControl.CalibrationCurveComboBox.SelectedIndex = 0
        _currentCalibrationData.SelectedCalibrationCurveNo = 0
    End Sub

    ''' <summary>
    ''' Formats with four significant digits in the current culture ("G4"): 12345.6 gives
    ''' "1.235E+04" and 0.000123456 gives "0.0001235". Any formatting exception yields an empty
    ''' string.
    ''' </summary>
    Protected Function DblToStr(ByVal value As Double) As String
        Dim theString As String
        Dim nFormat As Integer = 4
        Dim theFormat As String = "G"

        Try
            ' Format the result with number of significant digits to display according to nFormat, and with
            ' the format of the currently selected culture
            theString = value.ToString(theFormat & nFormat.ToString)

            Return theString
        Catch exc As Exception
            ' If any problems occur, do not show any value.
            theString = ""
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Mean of a list of doubles, so 2, 4 and 6 give 4. An empty list gives 0/0, which is NaN and
    ''' shows as N/A. The list is passed ByRef and may be cleared by this method.
    ''' </summary>
    Private Function CalculateAverage(ByRef items As ArrayList) As Double
        Dim average As Double

        For i As Integer = 0 To items.Count - 1
            If items(i) Is "N/A" Then
                items.Clear()
                Return Double.NaN
            Else
                average += CType(items(i), Double)
            End If
        Next

        average = average / items.Count

        Return average
    End Function


    ''' <summary>
    ''' Decides whether the chosen fit has enough data in every curve not already marked as too
    ''' small, counting items and distinct included ConcB values. When the chosen function lacks
    ''' data in any curve, it switches the combo and the data to the other function, tells the user
    ''' unless this is the first check after creation, and returns False so that no fit runs now.
    ''' Start-up always ends here because _programStart is cleared.
    ''' </summary>
    Private Function CanFittingBePerformed(ByVal theCalibrationData As CalibrationData) As Boolean
        Dim canFitting As Boolean
        Dim theCalibrationCurve As CalibrationCurveItem
        Dim concentrationTooFew4ParameterStr As String = ""
        Dim concentrationTooFewLinearStr As String = ""
        Dim tooFewPointsMessage As String = ""
        Dim otherFittingFunction As String = ""

        _programStart = False

        If theCalibrationData.FittingFunction = PARAMETER_FUNCTION Then
            tooFewPointsMessage = "A calibration curve must contain at least four data points to perform a 4-parameter fit."
            otherFittingFunction = LINEAR
        ElseIf theCalibrationData.FittingFunction = LINEAR Then
            tooFewPointsMessage = "A calibration curve must contain at least two data points to perform a linear fit."
            otherFittingFunction = PARAMETER_FUNCTION
        End If


        ' Short curves are collected as text such as "0, 2, "; only whether the text is empty is
        ' tested later.
        For i As Integer = 0 To theCalibrationData.CalibrationCurves.Count - 1
            theCalibrationCurve = theCalibrationData.CalibrationCurves.Item(i)

            ' check that the curve is valid
            If Not theCalibrationCurve.CurveContainsToFewDataPoints Then

                ' Four-parameter needs at least four items and at least four distinct included
                ' concentrations.
                If theCalibrationCurve.CalibrationItemSet.Count < MINIMUM_OF_4PARAMETER_FITTING Or GetNumberOfPointsInCurve(i, theCalibrationData, False, 0) < MINIMUM_OF_4PARAMETER_FITTING Then
                    concentrationTooFew4ParameterStr = concentrationTooFew4ParameterStr & i & ", "
                End If
                ' Linear needs at least two items and, when linear is chosen, two distinct
                ' included concentrations; included ConcB 1 and 1 count as one.
                If theCalibrationCurve.CalibrationItemSet.Count < MINIMUM_OF_LINEAR_FITTING Or (theCalibrationData.FittingFunction = LINEAR And GetNumberOfPointsInCurve(i, theCalibrationData, False, 0) < MINIMUM_OF_LINEAR_FITTING) Then
                    concentrationTooFewLinearStr = concentrationTooFewLinearStr & i & ", "
                End If
            End If
        Next


        If concentrationTooFew4ParameterStr.Length > 0 And concentrationTooFewLinearStr.Length > 0 And theCalibrationData.CalibrationCurves.Count = 0 Then

            If _firstTime Then
                S200.Evaluation.Shared.Util.EvalMessageBox("The file does not contain required number of calibration" & vbCrLf & " samples to make an Affinity in Solution Analysis.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            Else
                _firstTime = False
                Return False
            End If


        ElseIf concentrationTooFew4ParameterStr.Length > 0 And theCalibrationData.FittingFunction = PARAMETER_FUNCTION Then

            If Not _firstTime Then
                S200.Evaluation.Shared.Util.EvalMessageBox(tooFewPointsMessage, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            _firstTime = False

            ' Change the displayed fitting type to linear so the user understands 
            ' that fitting is only allowed if >2 different concentrations.
            ' Update also theCalibrationData.FittingFunction.
            _concStepUserControl.FittingFunctionComboBox.SelectedItem = otherFittingFunction
            theCalibrationData.FittingFunction = otherFittingFunction
            _errorMessageAffinityInSolution = _START_MESSAGE_NO_ANALYSIS_CAN_BE_PERFORMED
            Return False

        ElseIf concentrationTooFewLinearStr.Length > 0 And theCalibrationData.FittingFunction = LINEAR Then

            If Not _firstTime Then
                S200.Evaluation.Shared.Util.EvalMessageBox(tooFewPointsMessage, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            _firstTime = False

            ' Change the displayed fitting type to the other fitting function.
            ' Update also theCalibrationData.FittingFunction.
            _concStepUserControl.FittingFunctionComboBox.SelectedItem = otherFittingFunction
            theCalibrationData.FittingFunction = otherFittingFunction
            _errorMessageAffinityInSolution = _START_MESSAGE_NO_ANALYSIS_CAN_BE_PERFORMED
            Return False

        End If

        _firstTime = False
        Return True
    End Function

    ''' <summary>
    ''' Counts the distinct included ConcB values of a curve in _currentCalibrationData. With
    ''' checkReplicates and two to four distinct values, one is added when concOfExcludedCycle
    ''' occurs more than once, since excluding one replicate leaves that concentration present.
    ''' ConcB 1, 2, 2 and 3 with a 2 being excluded gives 3 + 1 = 4.
    ''' </summary>
    Private Function GetNumberOfPointsInCurve(ByVal calibrationCurveNumber As Integer, ByVal theCalibrationData As CalibrationData, ByVal checkReplicates As Boolean, ByVal concOfExcludedCycle As Double) As Integer
        Dim returnValue As Integer
        Dim concentrationTable As New Hashtable()
        Dim numberOfPoints As Integer
        Dim theCalibrationItemSet As ArrayList
        Dim minNumberOfPoints As Integer = 1
        Dim theConcentration As Double
        Dim hasReplicates As Boolean

        Dim theCalibrationCurveItem As CalibrationCurveItem
        theCalibrationCurveItem = _currentCalibrationData.CalibrationCurves.Item(calibrationCurveNumber)

        theCalibrationItemSet = theCalibrationCurveItem.CalibrationItemSet.Items()

        For Each theCalibrationItem As CalibrationItem In theCalibrationCurveItem
            If theCalibrationItem.Included Then
                theConcentration = theCalibrationItem.ConcB
                If Not hasReplicates Then
                    If concentrationTable.ContainsKey(theConcentration) Then
                        numberOfPoints = concentrationTable(theConcentration)
                        numberOfPoints = numberOfPoints + 1
                        concentrationTable.Remove(theConcentration)
                        concentrationTable.Add(theConcentration, numberOfPoints)
                    Else
                        concentrationTable.Add(theConcentration, minNumberOfPoints)
                    End If
                End If
            End If
        Next

        ' Decide the returnValue, if it has replicates, then add 1
        ' because later on it will be checked if there is 3 or more
        ' different values in the side the chart area.
        If checkReplicates Then
            If concentrationTable.Count = 2 Or concentrationTable.Count = 3 Or concentrationTable.Count = 4 Then
                If (CInt(concentrationTable(concOfExcludedCycle)) > 1) Then
                    returnValue = concentrationTable.Count + 1
                Else
                    returnValue = concentrationTable.Count
                End If
            Else
                returnValue = concentrationTable.Count
            End If
        Else
            returnValue = concentrationTable.Count
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Returns an empty string when a point at concOfExcludedCycle may be excluded, and otherwise a
    ''' message. GetNumberOfPointsInCurve must reach the fit's minimum plus one, so linear needs 3
    ''' and four-parameter needs 5. With ConcB 1 and 2 and a replicate at 2, excluding a 2 counts 2
    ''' + 1 = 3 and is allowed, while excluding the 1 counts 2 and is refused.
    ''' </summary>
    Private Function CanPointBeExcluded(ByVal calibrationCurveNumber As Integer, ByVal concOfExcludedCycle As Double) As String
        Dim returnString As String = ""
        Dim theCalibrationItemSet As ArrayList
        Dim theCalibrationCollection As CalibrationCurveCollectionItem

        Dim numberOfPoints As Integer

        theCalibrationCollection = _currentCalibrationData.CalibrationCurves
        theCalibrationItemSet = theCalibrationCollection.Item(calibrationCurveNumber).CalibrationItemSet.Items()

        numberOfPoints = GetNumberOfPointsInCurve(calibrationCurveNumber, _currentCalibrationData, True, concOfExcludedCycle)

        If CStr(_concStepUserControl.FittingFunctionComboBox.SelectedItem) = LINEAR Then
            If numberOfPoints < (MINIMUM_OF_LINEAR_FITTING + 1) Then
                returnString = "Failed to exclude cycle. Current fitting function requires at least 2 points."
            End If
        ElseIf CStr(_concStepUserControl.FittingFunctionComboBox.SelectedItem) = PARAMETER_FUNCTION Then
            If numberOfPoints < (MINIMUM_OF_4PARAMETER_FITTING + 1) Then
                returnString = "Failed to exclude cycle. Current fitting function requires at least 4 points."
            End If
        End If

        Return returnString

    End Function

    ''' <summary>
    ''' Writes the fit parameters into the parameter box two per line, with names in bold. Linear
    ''' fits are labelled Slope and Intercept by position; other fits use the parameter names. A KD
    ''' parameter is divided by the factor of the curve's molar unit and labelled (M), so KD 5 with
    ''' unit nM shows "KD = 5E-09 (M)". The quality line shows Chi² or R², or N/A for NaN, and
    ''' without a successful fit the box shows "Fitting Failed" in red.
    ''' </summary>
    Private Sub AddCalibrationParameters(ByVal groupCollection As CalibrationCurveCollectionItem)
        Dim theUnitText As String = ""
        Dim theKDUnitText As String = ""
        Dim theKDUnit As Double
        Dim theKDUnitFactor As Double = 1
        Dim theKDMolar As Double

        Dim theName As String
        Dim theString As String
        Dim theValue As Double
        Dim theRichTextBox As RichTextBox
        Dim theKDText As String = " (M)"
        Dim theCurveQualityValueCalibration As Double

        ' Number labels labels, so that every second number can become a new line
        ' inserted in order to get the appearance "double column".
        Dim counter As Integer = 1

        theRichTextBox = _concStepUserControl.ParametersRichTextBox
        theRichTextBox.Clear()

        If _calibrationCurveCalculated Then


            theRichTextBox.Text = "Parameters:" & vbCrLf & vbCrLf
            CommonUserControlFunctions.SetBoldText(0, "Parameters:".Length, theRichTextBox)

            For Each parameter As ExpressionParameter In _expression.Parameters
                ' This will only work for KD parameter. Should Samples chart be unit independent?
                If parameter.Name = "KD" And groupCollection.Count() > 0 Then

                    Dim concentrationUnit As String = GetConcentrationUnitOfCurve(groupCollection, _concStepUserControl.CalibrationCurveComboBox)
                    Select Case concentrationUnit
                        Case "nM" 'nM
                            theKDUnitText = " (nM)"
                            theKDUnitFactor = 1000000000
                        Case "µM" 'µM
                            theKDUnitText = " (µM)"
                            theKDUnitFactor = 1000000
                        Case "mM" 'mM
                            theKDUnitText = " (mM)"
                            theKDUnitFactor = 1000
                        Case "M" 'M
                            theKDUnitText = " (M)"
                            theKDUnitFactor = 1
                    End Select
                Else
                    theKDUnitText = ""
                End If

                If TypeOf _expression Is LinearRegressionExpression Then
                    Select Case counter
                        Case 1
                            theName = SLOPE
                        Case 2
                            theName = "Intercept"
                        Case Else
                            theName = String.Empty
                    End Select
                Else
                    theName = parameter.Name
                End If

                theValue = parameter.Value
                theValue = theValue / theKDUnitFactor

                If parameter.Name = "KD" Then
                    theKDUnitText = theKDText

                Else
                    theKDUnitText = theKDUnitText
                End If
                theRichTextBox.AppendText(theName & " = " & DblToStr(theValue) & theKDUnitText & vbTab)
                CommonUserControlFunctions.SetTextProperties(theRichTextBox.Text.Length - (theName & " = " & DblToStr(theValue) & theKDUnitText & vbTab).Length, (theName & " = ").Length, theRichTextBox, True, Color.Black)
                theKDUnitText = theKDUnitText

                ' Each even counter ends a line, which gives the two-column layout.
                If counter Mod 2 = 0 Then
                    theRichTextBox.AppendText(vbCrLf)

                End If

                theKDUnitText = ""
                counter += 1
            Next

            Dim theCurveQualityText As String = ""
            Dim theCurveQualityAsText As String
            Dim postFix As String
            If TypeOf _expression Is FourParameterExpression Then
                theCurveQualityText = "Chi²"
                theCurveQualityValueCalibration = CType(CType(_expression, FourParameterExpression), Expression).Chi2()

            ElseIf TypeOf _expression Is LinearRegressionExpression Then
                theCurveQualityText = "R²"
                theCurveQualityValueCalibration = CType(_expression, LinearRegressionExpression).R2()
            End If

            If theCurveQualityText = "Chi²" And Not theKDText = " (M)" Then
                postFix = " " & theKDText & " ²"
            Else
                postFix = ""
            End If

            If Double.IsNaN(theCurveQualityValueCalibration) Then
                theCurveQualityAsText = "N/A"
            Else
                theCurveQualityAsText = DblToStr(theCurveQualityValueCalibration)
            End If
            theRichTextBox.AppendText(theCurveQualityText & " = " & theCurveQualityAsText & postFix)
            CommonUserControlFunctions.SetTextProperties(theRichTextBox.Text.Length - (theCurveQualityText & " = " & theCurveQualityAsText & postFix).Length, theCurveQualityText.Length, theRichTextBox, True, Color.Black)
        Else

            theRichTextBox.Text = "Fitting Failed"
            CommonUserControlFunctions.SetTextProperties(0, "Fitting failed".Length, theRichTextBox, True, Color.Red)

        End If
        theRichTextBox.ReadOnly = True
        theRichTextBox.Refresh()


    End Sub

    ''' <summary>
    ''' Returns the selected calibration curve number. In Result mode it returns the stored
    ''' SelectedCalibrationCurveNo when the combo is the calibration curve combo, matched by Name,
    ''' and 0 for any other combo. In other modes it returns the combo's selected index, or 0 when
    ''' nothing is selected.
    ''' </summary>
    Private Function GetSelectedCurveNumber(ByVal currentComboBox As ComboBox) As Integer

        If _evaluationMode = EvaluationMode.Result Then

            If currentComboBox.Name = _concStepUserControl.CalibrationCurveComboBox.Name Then
                Return _currentCalibrationData.SelectedCalibrationCurveNo

            End If

        Else

            If currentComboBox.SelectedIndex <> -1 Then
                Return currentComboBox.SelectedIndex
            Else
                Return 0
            End If

        End If

    End Function


    ''' <summary>
    ''' Clears the chart's points and curves and shows the no-data message in the grid. For every
    ''' chart other than the affinity chart (compared by Name), it also refreshes the calibration
    ''' parameter box.
    ''' </summary>
    Private Sub SetGridChartParameterFieldsToNotShowData(ByVal chart As AxBchartLib.AxBchart, ByVal grid As GridControl, ByVal parameterTextbox As RichTextBox)

        chart.AutoRedraw = False

        BChart5.cPointRemoveAll(chart.lChart)
        BChart5.cCrvDeleteAll(chart.lChart)
        RedrawChart(chart)

        grid.BeginUpdate()
        grid.ReadOnly = False
        grid.RowCount = 0
        FillGridWithInformationMessage(grid, 2)

        If Not (_currentCalibrationData Is Nothing) Then
            If Not chart.Name = _affinityStepUserControl.Chart.Name Then
                Dim theCalibrationCurveGroupCollection As CalibrationCurveCollectionItem
                theCalibrationCurveGroupCollection = _currentCalibrationData.CalibrationCurves
                AddCalibrationParameters(theCalibrationCurveGroupCollection)
            End If
        End If

        grid.ReadOnly = True
        grid.EndUpdate()
        grid.Refresh()

    End Sub

    ''' <summary>
    ''' Returns the key up to and including its second underscore, so "Sample_1_ConcB" gives
    ''' "Sample_1_". With fewer than two underscores it returns "", and on an exception it returns a
    ''' single space.
    ''' </summary>
    Private Function RetrieveInjectionName(ByVal currentKey As String) As String
        Try
            Dim startPos As Integer
            Dim firstInjectionName As String
            startPos = InStr(currentKey, ("_"))
            startPos = InStr(startPos + 1, currentKey, "_")
            If startPos > 0 Then
                firstInjectionName = currentKey.Substring(0, startPos)
            Else
                firstInjectionName = ""
            End If
            Return firstInjectionName
        Catch e As Exception
            Return " "
        End Try
    End Function

    ''' <summary>
    ''' The prefix test is case-sensitive: "Sample_1_ConcB-fix" yields "ConcB-fix", while
    ''' "sample_1_ConcB-fix" is not split.
    ''' </summary>
    Private Function SplitSample1InjectionKeyword(ByVal keywordKey As String, ByRef keywordSuffix As String) As Boolean
        ' On return, if True then the keyword is a sample 1 injection keyword and keywordSuffix
        ' will contain the part after the "Sample_1_" text. False if the parameter keywordKey
        ' is not of this type, in which case keywordSuffix is unchanged.

        If Not keywordKey.StartsWith("Sample_1_") Then Return False
        keywordSuffix = keywordKey.Substring("Sample_1_".Length)
        Return True
    End Function

#End Region

#Region "Overridden methods"

    ''' <summary>
    ''' This method is the "starting point" of the initialization of the class. It is also the method that shall check the
    ''' preconditions for creating an evaluation item of the specific type.
    ''' </summary>
    ''' <remarks>Must be overridden in the implementation class</remarks>
    Protected Overrides Sub Initialize()
        'Does nothing 
    End Sub


    ''' <summary>
    ''' Will be invoced when the Name property changed.
    ''' </summary>
    ''' <remarks>Must be overridden in the implementation class</remarks>
    Protected Overrides Sub updateName()
        ' The result form exists only after creation or opening; before that, a name change
        ' updates nothing visible.
        If _affinityInSolutionResultForm IsNot Nothing Then
            _affinityInSolutionResultForm.Name = "Affinity in Solution - " & Name
            _affinityInSolutionResultForm.Text = "Affinity in Solution - " & Name
        End If
    End Sub


    ''' <summary>
    ''' Called when the class is disconnected from the GUI.
    ''' </summary>
    Protected Overrides Sub OnClose()
        ' All view and data references are dropped before listeners are told to close the window.
        _currentCalibrationData = Nothing

        _affinityInSolutionWindow = Nothing
        _affinityInSolutionResultForm = Nothing

        _concStepUserControl = Nothing
        _affinityStepUserControl = Nothing
        _gridContextMenu = Nothing
        _currentCycleASP = 0
        _currentGroupNumber = 0
        _currentFileNumber = 0
        _calibrationParameterNames = Nothing
        _calculatedCalibParameterValues = Nothing
        _chartCalibCurveMap = Nothing
        _fittingQualityValueCalibration = 0
        _selectedPoint = Nothing

        ' Inform listeners (i.e. MDIController) that the MDIchild should be closed.
        RaiseEvent OnCloseWindow()

        ' Just make sure any other handlers are gone so we can be certain that all resources will be released
        _affinityInSolutionWindow = Nothing
    End Sub

    ''' <summary>
    ''' This function returns true if evaluation is possible. If not errorCode holds information on
    ''' the problem.
    ''' </summary>
    ''' <param name="errorMessage">Contains information about the problem if Evaluation is not possible.</param>
    Private Function IsEvaluationPossible(ByRef errorMessage As String) As Boolean
        ' hold first message to be displayed
        ' check for calibration data
        errorMessage = _START_MESSAGE_NO_ANALYSIS_CAN_BE_PERFORMED
        ' Checks in this order: calibration cycles exist and one is included; a
        ' Sample_1_ConcB-calibration keyword is on a calibration cycle; sample cycles exist and
        ' one is included; Sample_1_ConcA-variable and Sample_1_ConcB-fix occur on sample cycles;
        ' file 1 uses M, mM, µM or nM; all files share that unit. The first failure appends its
        ' text to the no-analysis opening and returns False, except mixed units, which replace the
        ' whole message.
        Dim selection As New DataSelection()
        selection.AddCycleASP(CycleASP.Calibration)
        Dim cycles As List(Of CycleItem) = _dataReader.GetCycles(selection)
        If cycles.Count = 0 Then
            errorMessage &= "There are no calibration cycles present in the file(s)."
            Return False
        End If

        ' check for included cycles
        Dim includedCycleExists As Boolean = False
        For Each cycle As CycleItem In cycles
            If cycle.IsIncluded Then
                includedCycleExists = True
                Exit For
            End If
        Next

        If Not includedCycleExists Then
            errorMessage &= "There are no included calibration cycles present in the file(s)."
            Return False
        End If

        '----------------------------------------------------------
        ' Here the missing keywords for calibration data will be checked.
        '----------------------------------------------------------

        Dim concentrationBcalibrationExists As Boolean = False
        For Each theCycleItem As CycleItem In cycles

            ' Make sure we only search for calibration keywords in the context of a calibration curve
            Dim theCurveItem As CurveItem = theCycleItem.Curves.AnyCurve

            For Each theKeywordItem As KeywordItem In theCurveItem.KeyWords
                Dim theKeywordSuffix As String = ""
                If SplitSample1InjectionKeyword(theKeywordItem.Key, theKeywordSuffix) Then
                    ' The suffix comparison ignores case.
                    If String.Compare(theKeywordSuffix.ToUpper, "ConcB-calibration".ToUpper, True) = 0 Then
                        concentrationBcalibrationExists = True
                        Exit For
                    End If
                End If
            Next

            If concentrationBcalibrationExists Then
                Exit For
            End If
        Next

        If Not concentrationBcalibrationExists Then
            errorMessage &= "One or more of the pre-defined keywords ConcB-calibration, ConcA-variable or ConcB-fix are missing."
            Return False
        End If

        ' check for sample data
        selection = New DataSelection()
        selection.AddCycleASP(CycleASP.Sample)
        cycles = _dataReader.GetCycles(selection)
        If cycles.Count = 0 Then
            errorMessage &= "There are no sample cycles present in the file(s)."
            Return False
        End If

        ' Check for included sample cycles
        includedCycleExists = False
        For Each cycle As CycleItem In cycles
            If cycle.IsIncluded Then
                includedCycleExists = True
                Exit For
            End If
        Next

        If Not includedCycleExists Then
            errorMessage &= "There are no included sample cycles present in the file(s)."
            Return False
        End If

        '----------------------------------------------------------
        ' Here the missing keywords for sample data will be checked.
        '----------------------------------------------------------

        Dim concentrationAvariableExists As Boolean = False
        ' Both flags accumulate over the cycles and are not reset for each cycle, so the two
        ' keywords may sit on different sample cycles.
        Dim concentrationBfixExists As Boolean = False
        For Each theCycleItem As CycleItem In cycles
            ' Make sure we only search for calibration keywords in the context of a calibration curve
            Dim theCurveItem As CurveItem = theCycleItem.Curves.AnyCurve

            For Each theKeywordItem As KeywordItem In theCurveItem.KeyWords
                Dim theKeywordSuffix As String = ""
                If SplitSample1InjectionKeyword(theKeywordItem.Key, theKeywordSuffix) Then
                    If String.Compare(theKeywordSuffix.ToUpper, "ConcA-variable".ToUpper, True) = 0 Then
                        concentrationAvariableExists = True
                    End If
                    If String.Compare(theKeywordSuffix.ToUpper, "ConcB-fix".ToUpper, True) = 0 Then
                        concentrationBfixExists = True
                    End If
                End If
            Next
            If concentrationAvariableExists And concentrationBfixExists Then
                Exit For
            End If
        Next theCycleItem
        If Not (concentrationAvariableExists And concentrationBfixExists) Then
            errorMessage &= "One or more of the pre-defined keywords ConcB-calibration, ConcA-variable or ConcB-fix are missing."
            Return False
        End If

        ' check for required concentration unit to make a fit
        Dim concUnit As String = _dataReader.GetConcentrationUnit(1, Nothing)
        ' Only these four unit strings pass; AddCalibrationParameters has KD factors for exactly
        ' these.
        If concUnit <> "M" AndAlso concUnit <> "mM" AndAlso concUnit <> "µM" AndAlso concUnit <> "nM" Then
            errorMessage &= "The file does not use a molar unit, which is required to perform an Affinity in Solution evaluation."
            Return False
        End If

        ' Check for equal concentration units for multiple result file analysis
        If _dataReader.NumberOfResultFiles >= 2 Then
            Dim sameConcentrationUnit As Boolean = True

            For fileNumber As Integer = 2 To _dataReader.NumberOfResultFiles
                If (_dataReader.GetConcentrationUnit(fileNumber, Nothing) <> concUnit) Then
                    sameConcentrationUnit = False
                    Exit For
                End If
            Next

            If (Not sameConcentrationUnit) Then
                errorMessage = "The result files contain mixed concentration units." & Environment.NewLine & _
                    "Edit the keyword table to use the same concentration unit in all result files before evaluating Affinity In Solution."
                Return False
            End If
        End If

        ' An empty message marks success.
        errorMessage = ""

        Return True
    End Function


    ''' <summary>
    ''' Handels the creation of the class.
    ''' </summary>
    ''' <remarks>Must be overridden in the implementation class</remarks>
    Protected Overrides Sub OnCreate(ByVal parent As Form, ByRef cancel As Boolean)

        ' Creation runs in order: pre-checks, wizard set-up with default selections, a first
        ' calibration update, messages, the modal wizard, and on OK the result form. cancel is set
        ' when a check fails, an interrupting error occurs or the wizard is not confirmed.
        Dim errorMessage As String = ""

        If Not IsEvaluationPossible(errorMessage) Then
            S200.Evaluation.Shared.Util.EvalMessageBox( _
                    errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Information)
            cancel = True
            Exit Sub
        End If

        ' Suppresses the first too-few-points message in CanFittingBePerformed.
        _firstTime = True
        _evaluationMode = EvaluationMode.Create

        'Create and show the eval window
        _affinityInSolutionWindow = New AffinityInSolutionForm(_evaluationMode, CreatedByPublishedMethod)
        _affinityStepUserControl = _affinityInSolutionWindow._affinityStepUserControl
        _concStepUserControl = _affinityInSolutionWindow._concentrationStepUserControl


        Init()

        'Make sure user selection changes are ignored while changing combobox selection
        _concStepUserControl.IgnoreEvents = True

        ' The defaults are the report point from SetDefaultReportPoint, item 0 of response type,
        ' fitting function and sensorgram, and the first sample entry.
        _concStepUserControl.ReportPointComboBox.SelectedItem = SetDefaultReportPoint()
        _concStepUserControl.ResponseTypeComboBox.SelectedItem = _concStepUserControl.ResponseTypeComboBox.Items(0)
        _concStepUserControl.FittingFunctionComboBox.SelectedItem = _concStepUserControl.FittingFunctionComboBox.Items(0)
        _concStepUserControl.SensorgramComboBox.SelectedItem = _concStepUserControl.SensorgramComboBox.Items(0)
        _concStepUserControl.SampleComboSelectFirst()

        _concStepUserControl.IgnoreEvents = False

        Dim sampleCurveName As String
        Dim sampleCurveConc As Double

        ' No data and firstTime True make UpdateCalibrationData build fresh data from these
        ' selections and check the report point. Because _programStart is still set, the
        ' sampleSeriesIsChanged value of True does not reset the curve choice.
        If UpdateCalibrationData(Nothing, True, False, Nothing, True) Then
            sampleCurveName = ""
            _concStepUserControl.SampleComboGetSelected(sampleCurveName, sampleCurveConc)
            ' The sample curve is updated again with the combo's selection and the current
            ' expression before drawing.
            _currentCalibrationData.UpdateSampleCurve(sampleCurveName, sampleCurveConc, _expression)

            FillGridsAndCharts(_currentCalibrationData)
        Else
            SetGridChartParameterFieldsToNotShowData(_concStepUserControl.Chart, _concStepUserControl.Grid, _concStepUserControl.ParametersRichTextBox)
            SetGridChartParameterFieldsToNotShowData(_affinityStepUserControl.Chart, _affinityStepUserControl.Grid, _affinityStepUserControl.ParametersRichTextBox)
        End If

        ' Interrupting errors cancel creation. Other messages are shown only when they differ from
        ' the baseline that matches _errorCode.
        If _interruptAnalysis Then

            S200.Evaluation.Shared.Util.EvalMessageBox( _
                    _errorMessageAffinityInSolution, MessageBoxButtons.OK, MessageBoxIcon.Information)
            cancel = True
            Return
        Else
            If _errorCode <> ASE_BAD_DEFULT_SETTINGS Then
                If _errorMessageAffinityInSolution <> _START_MESSAGE_NO_ANALYSIS_CAN_BE_PERFORMED Then
                    S200.Evaluation.Shared.Util.EvalMessageBox( _
                            _errorMessageAffinityInSolution, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                If _errorMessageAffinityInSolution <> _START_MESSAGE Then
                    S200.Evaluation.Shared.Util.EvalMessageBox( _
                            _errorMessageAffinityInSolution, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If

        _programStart = False

        'Should be after the above code
        _affinityInSolutionWindow.SetStatusOfNextButton()

        'Set the title
        Dim result As DialogResult = _affinityInSolutionWindow.DoModal(parent, Me, _name, _CREATE_MODE, EvaluationMode.Create)

        ' Only OK keeps the item; any other dialog result cancels creation.
        If result <> DialogResult.OK Then
            cancel = True
            Exit Sub
        End If

        'Generate window name when done
        _name = _evaluationManager.DefaultItemName(Me, _currentCalibrationData.SampleCurve.SampleName)

        ' Switches to Result mode on the result form's controls, which UpdateResultForm then
        ' fills.
        CreateInstanceOfResultForm()
        RaiseEvent OnShow(parent)
        UpdateResultForm()
    End Sub

    ''' <summary>
    ''' Sets ReportPointComboBox to the first report point called Stability, Stability_1 or Stability_early
    ''' with a relative response.
    ''' </summary>
    ''' <returns>Returns the default report point item if it exists. If not, the first
    ''' report point will be used.</returns>
    Private Function SetDefaultReportPoint() As Object
        Dim theCurveItem As CurveItem
        Dim theReportPointItem As ReportPointItem

        For i As Integer = 0 To _dataReader.Cycles.Count - 1
            Dim theCycleItem As CycleItem = _dataReader.Cycles(i)
            If theCycleItem.CycleASP = CycleASP.Calibration And theCycleItem.IsIncluded Then
                ' Only the first sensorgram of the sorted combo is checked, and names are matched
                ' ignoring case. The combo's selection moves during the search, and the caller
                ' then sets the returned item.
                theCurveItem = theCycleItem.Curves.Item(_concStepUserControl.SensorgramComboBox.Items(0))
                If theCurveItem IsNot Nothing Then
                    For rpc As Integer = 0 To _concStepUserControl.ReportPointComboBox.Items.Count - 1
                        _concStepUserControl.ReportPointComboBox.SelectedIndex = rpc
                        theReportPointItem = theCurveItem.ReportPoints.Item(_concStepUserControl.ReportPointComboBox.SelectedItem)
                        If theReportPointItem IsNot Nothing Then
                            If theReportPointItem.Name.ToUpper = "STABILITY" OrElse _
                               theReportPointItem.Name.ToUpper = "STABILITY_1" OrElse theReportPointItem.Name.ToUpper = "STABILITY_EARLY" Then
                                If theReportPointItem.IsRelativeResponseValid Then
                                    Return _concStepUserControl.ReportPointComboBox.Items(rpc)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' Falls back to the first report point, so the combo must not be empty.
        Return _concStepUserControl.ReportPointComboBox.Items(0)
    End Function

    ''' <summary>
    ''' Builds the default item name from the sample name cut to the maximum name length minus two;
    ''' with a maximum of 30, a 40-character name keeps its first 28 characters.
    ''' </summary>
    Private Sub GenerateWindowName()
        Dim maxNameLeng As Integer
        Dim temporarySampleName As String
        maxNameLeng = _evaluationManager.EvaluationNameMaxLength
        temporarySampleName = _currentCalibrationData.SampleName
        If temporarySampleName.Length > maxNameLeng - 2 Then
            temporarySampleName = temporarySampleName.Substring(0, maxNameLeng - 2)
        End If

        _name = _evaluationManager.DefaultItemName(Me, temporarySampleName)
    End Sub

    ''' <summary>
    ''' Creates the result form once, then switches to Result mode and points the WithEvents
    ''' step-control fields at the result form's controls, so later handlers and drawing use them.
    ''' </summary>
    Private Sub CreateInstanceOfResultForm()
        If _affinityInSolutionResultForm Is Nothing Then
            Dim resultForm As New AffinityInSolutionResultForm
            resultForm.Initialize(Me, _name)
            _affinityInSolutionResultForm = resultForm
        End If
        _evaluationMode = EvaluationMode.Result

        _concStepUserControl = Nothing
        _affinityStepUserControl = Nothing

        _concStepUserControl = _affinityInSolutionResultForm._concentrationStepUserControl
        _affinityStepUserControl = _affinityInSolutionResultForm._affinityStepUserControl

    End Sub

    ''' <summary>
    ''' Fills the result view from the current data without refitting. Init refills the result
    ''' controls, the settings labels show the saved choices, and the chart, affinity view and grid
    ''' are redrawn.
    ''' </summary>
    Private Sub UpdateResultForm()
        Init()
        _affinityStepUserControl.Init(_evaluationMode)
        _concStepUserControl.SensorgramResultLabelText = _currentCalibrationData.Sensorgram
        _concStepUserControl.ReportPointResultLabelText = _currentCalibrationData.ReportPoint
        If _currentCalibrationData.CalibResponseType = ResponseTypes.RelativeResponse Then
            _concStepUserControl.ResponseTypeResultLabelText = "Relative response"
        Else
            _concStepUserControl.ResponseTypeResultLabelText = _currentCalibrationData.CalibResponseType.ToString()
        End If
        _concStepUserControl.FittingFunctionResultLabelText = _currentCalibrationData.FittingFunction
        _concStepUserControl.CalibrationCurveSettingsLabelText = _currentCalibrationData.CalibrationCurve
        _concStepUserControl.SampleSeriesSettingsLabelText = _currentCalibrationData.SampleName
        UpdateCalibrationChart(_concStepUserControl.Chart, _currentCalibrationData)
        _currentCalibrationData.UpdateAffinityControl(_affinityStepUserControl, _isPointLabelsIncluded)
        FillCalibrationGrid(_concStepUserControl.Grid)
    End Sub


    ''' <summary>
    ''' Handels the editing of the class.
    ''' </summary>
    ''' <remarks>Must be overridden in the implementation class</remarks>
    Protected Overrides Function OnEdit(ByVal parent As MdiParentBaseForm) As Boolean
        ' Editing reopens the wizard on the current choices. The data is cloned and the expression
        ' reference kept in case of cancel, the wizard's combos are refilled and set to the saved
        ' choices with events suppressed, and a changed result file clears the curve and sample
        ' selections. On OK the result view is rebuilt; on cancel the saved data and expression
        ' are put back and the result controls are rebound.
        Dim contextMenu As ContextMenu
        Dim cloneOfCalibrationData As CalibrationData
        Dim fourParamExpressionClone As ExpressionBase
        Dim linearExpressionClone As ExpressionBase

        ' Create new instances of the base forms
        contextMenu = New ContextMenu

        ' Store original data in case user cancels
        _evaluationMode = EvaluationMode.Edit
        cloneOfCalibrationData = _currentCalibrationData.Clone()
        fourParamExpressionClone = TryCast(_expression, FourParameterExpression)
        linearExpressionClone = TryCast(_expression, LinearRegressionExpression)

        ' True when cycles around or inside the saved calibration curve, or the sample curve's
        ' files, no longer match what the curve holds.
        Dim changeOfResultFile As Boolean = HasResultFileChangedOnEdit(_currentCalibrationData.SelectedCalibrationCurve, _currentCalibrationData.SampleCurve)

        _affinityInSolutionWindow = New AffinityInSolutionForm(_evaluationMode, CreatedByPublishedMethod)

        _concStepUserControl = Nothing
        _affinityStepUserControl = Nothing
        _concStepUserControl = _affinityInSolutionWindow._concentrationStepUserControl
        _affinityStepUserControl = _affinityInSolutionWindow._affinityStepUserControl

        Init()

        FillCalibrationCurveComboBox(_currentCalibrationData, False)


        Dim reportInComboFound As Boolean = False
        Dim oldReportPoint As Integer
        ' The saved report point may be missing from the current data; in that case it is not
        ' selected and the charts are not drawn below.
        For Each reportPoint As String In _concStepUserControl.ReportPointComboBox.Items
            If reportPoint = _currentCalibrationData.ReportPoint Then
                oldReportPoint = _concStepUserControl.ReportPointComboBox.Items.IndexOf(_currentCalibrationData.ReportPoint)
                reportInComboFound = True
                Exit For
            End If
        Next

        Dim oldSensorgram As Integer = _concStepUserControl.SensorgramComboBox.Items.IndexOf(_currentCalibrationData.Sensorgram)
        Dim oldRespType As Integer
        ' Relative response is stored under its enum name but shown as "Relative response", so it
        ' is mapped to the text. Slope is found by the enum value that the combo holds.
        If _currentCalibrationData.CalibResponseType.ToString() = RELATIVE_RESPONSE_WITOUT_SPACE Then
            oldRespType = _concStepUserControl.ResponseTypeComboBox.Items.IndexOf("Relative response")
        Else
            oldRespType = _concStepUserControl.ResponseTypeComboBox.Items.IndexOf(_currentCalibrationData.CalibResponseType)
        End If
        Dim oldFittingFunc As Integer = _concStepUserControl.FittingFunctionComboBox.Items.IndexOf(_currentCalibrationData.FittingFunction)
        Dim oldCalibCurve As Integer = _concStepUserControl.CalibrationCurveComboBox.Items.IndexOf(_currentCalibrationData.CalibrationCurve)

        _concStepUserControl.IgnoreEvents = True

        If reportInComboFound Then
            _concStepUserControl.ReportPointComboBox.SelectedItem = _concStepUserControl.ReportPointComboBox.Items(oldReportPoint)
        Else
            _concStepUserControl.ReportPointComboBox.SelectedItem = -1
        End If

        _concStepUserControl.SensorgramComboBox.SelectedItem = _concStepUserControl.SensorgramComboBox.Items(oldSensorgram)
        _concStepUserControl.ResponseTypeComboBox.SelectedItem = _concStepUserControl.ResponseTypeComboBox.Items(oldRespType)
        _concStepUserControl.FittingFunctionComboBox.SelectedItem = _concStepUserControl.FittingFunctionComboBox.Items(oldFittingFunc)
        ' A changed result file clears the curve and sample choices, so the user has to pick them
        ' again.
        If changeOfResultFile Then
            _concStepUserControl.CalibrationCurveComboBox.SelectedIndex = -1
            _concStepUserControl.SampleComboSelectNothing()
            _concStepUserControl.SampleComboEnabled = True
        Else
            _concStepUserControl.CalibrationCurveComboBox.SelectedItem = _concStepUserControl.CalibrationCurveComboBox.Items(oldCalibCurve)
            _concStepUserControl.SampleComboSetSelection(_currentCalibrationData.SampleName, _currentCalibrationData.SampleConcBFix)
        End If
        _concStepUserControl.IgnoreEvents = False

        If reportInComboFound Then
            InitChart(_concStepUserControl.Chart)
            InitChart(_affinityStepUserControl.Chart)
            FillGridsAndCharts(_currentCalibrationData)
        End If

        _programStart = False

        ' The wizard then runs in Create mode, so handlers that act only in Create mode, such as
        ' window naming, also work during editing.
        _evaluationMode = EvaluationMode.Create
        _affinityInSolutionWindow.SetStatusOfNextButton()

        ' Ask for new setting using edit mode
        _name = _affinityInSolutionResultForm.EvaluationItemName

        Dim result As DialogResult = _affinityInSolutionWindow.DoModal(parent, Me, _name, _EDIT_MODE, EvaluationMode.Edit)

        ' Cancel restores the cloned data and the expression held before the dialog, and returns
        ' to Result mode on the result form's controls.
        If result <> DialogResult.OK Then
            ' User cancelled, restore old data
            _currentCalibrationData = cloneOfCalibrationData
            If fourParamExpressionClone Is Nothing Then
                _expression = linearExpressionClone
            Else
                _expression = fourParamExpressionClone
            End If

            _evaluationMode = EvaluationMode.Result
            _concStepUserControl = Nothing
            _affinityStepUserControl = Nothing
            _concStepUserControl = _affinityInSolutionResultForm._concentrationStepUserControl
            _affinityStepUserControl = _affinityInSolutionResultForm._affinityStepUserControl
            ' The grid copy menu is attached on both outcomes.
            _concStepUserControl.GridWrapper.AddCopyPasteMenu(contextMenu, True, False, False, False, True)
            Return False
        End If

        CreateInstanceOfResultForm()
        RaiseEvent OnShow(parent)
        UpdateResultForm()
        _concStepUserControl.GridWrapper.AddCopyPasteMenu(contextMenu, True, False, False, False, True)
        Return True
    End Function

    ''' <summary>
    ''' Hanles the display of show results for this item.
    ''' </summary>
    ''' <remarks>Must be overridden in the implementation class</remarks>
    Protected Overrides Sub OnShowResults(ByVal MDIParent As MdiParentBaseForm)
        RaiseEvent OnShow(MDIParent)
    End Sub

    ''' <summary>
    ''' Handles the opening of the class.
    ''' </summary>
    ''' <remarks>Must be overridden in the implementation class</remarks>
    Protected Overrides Sub OpenItemSpecific(ByVal section As XmlSection)
        ' Opens a saved evaluation: new data in Result mode, the result form, LoadSettings
        ' restoring choices and points without template handling, and then the result view is
        ' filled.
        Dim theCalibrationData As CalibrationData

        theCalibrationData = New CalibrationData(_dataReader)
        _evaluationMode = EvaluationMode.Result
        _programStart = True

        _currentCalibrationData = theCalibrationData

        CreateInstanceOfResultForm()

        LoadSettings(section, _currentCalibrationData, False, True)

        _affinityInSolutionResultForm.UpdateWindowName(_name)

        UpdateResultForm()

    End Sub

    ''' <summary>
    ''' Handles the opening of the class from a new method.
    ''' </summary>
    ''' <remarks>Must be overridden in the implementation class</remarks>
    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, ByRef cancel As Boolean, ByRef message As String)

        ' Applies a method to new data. The settings load as a template, VerifySettings may cancel
        ' with a message, and UpdateCalibrationData rebuilds the points from the current data. For
        ' a published method, the failure message gets a prefix.
        Dim theCalibrationData As CalibrationData

        theCalibrationData = New CalibrationData(_dataReader)
        _evaluationMode = EvaluationMode.Result
        _programStart = True

        _currentCalibrationData = theCalibrationData
        LoadSettings(section, _currentCalibrationData, True, True)

        ' VerifySettings returns True when the method cannot be applied.
        cancel = VerifySettings(_currentCalibrationData, message)

        If Not cancel Then
            CreateInstanceOfResultForm()

            ' Update the calibration data using the info from the xml method, true is sent since the values should always be shown for the PublishedMethod(no need to update data)
            If Not UpdateCalibrationData(_currentCalibrationData, False, True, Nothing, False) Then

                If CreatedByPublishedMethod Then
                    message = "Failed to create 'Affinity in Solution' evaluation." & vbCrLf & message
                End If

                cancel = True
                Exit Sub
            End If

            UpdateResultForm()
        Else
            If CreatedByPublishedMethod Then
                message = "Failed to create 'Affinity in Solution' evaluation." & vbCrLf & message
            End If
        End If

    End Sub


    ''' <summary>
    ''' Handels the saving of the class.
    ''' </summary>
    ''' <remarks>Must be overridden in the implementation class</remarks>
    Protected Overrides Sub SaveItemSpecific(ByRef section As XmlSection)

        'Only save if any data is selected and copy was performed
        If _currentCalibrationData IsNot Nothing Then
            SaveSettings(section, _currentCalibrationData, False)
        End If


    End Sub

    Protected Overrides Sub SaveToMethod(ByRef section As Solrato.XmlManagement.XmlSection, ByRef cancel As Boolean)
        ' Saves template form: the choices and the curve type and index, without point lists.
        SaveSettings(section, _currentCalibrationData, True)
    End Sub

    Protected Overrides Sub OnUpdate(ByVal type As UpdateType)
        ' Only a change of chart label options is handled; it redraws the affinity view with the
        ' current label flag.
        If (type And UpdateType.ChartLabelOptions) = UpdateType.ChartLabelOptions Then
            _currentCalibrationData.SampleCurve.UpdateAffinityControl(_affinityStepUserControl, _isPointLabelsIncluded)
        End If
    End Sub

    ''' <summary>
    ''' Disposes the forms and controls and drops the references; the Nothing checks allow repeated
    ''' calls.
    ''' </summary>
    Public Overrides Sub DisconnectFromView()
        If _affinityInSolutionResultForm IsNot Nothing Then
            _affinityInSolutionResultForm.Dispose()
            _affinityInSolutionResultForm = Nothing
        End If
        If _affinityInSolutionWindow IsNot Nothing Then
            _affinityInSolutionWindow.Dispose()
            _affinityInSolutionWindow = Nothing
        End If
        If _concStepUserControl IsNot Nothing Then
            _concStepUserControl.Dispose()
            _concStepUserControl = Nothing
        End If
        If _affinityStepUserControl IsNot Nothing Then
            _affinityStepUserControl.Dispose()
            _affinityStepUserControl = Nothing
        End If
    End Sub

#End Region

#Region "Event handlers"

    ''' <summary>
    ''' Reacts to a wizard selection change. It resets the message, forces combo refilling when
    ''' asked, rebuilds the data from the combos and reports the outcome through
    ''' updateDataSucceeded. On failure both views show the no-data state.
    ''' </summary>
    Private Sub _concStepUserControl_UpdateCalibration(ByRef updateDataSucceeded As Boolean, ByVal sampleSeriesIsChanged As Boolean, ByVal updateCalibrationComboBox As Boolean) Handles _concStepUserControl.UpdateCalibration
        Dim sampleName As String
        Dim sampleConcBFix As Double

        _errorMessageAffinityInSolution = _START_MESSAGE

        ' Refilling is forced by marking the calibration combo unfilled and re-entering start-up,
        ' which satisfies the refill test in UpdateCalibrationData.
        If updateCalibrationComboBox Then
            _calibrationCurveControlIsFilled = False
            _programStart = True
        Else
            _calibrationCurveControlIsFilled = True
        End If

        If UpdateCalibrationData(Nothing, False, False, Nothing, sampleSeriesIsChanged) Then

            sampleName = ""
            _concStepUserControl.SampleComboGetSelected(sampleName, sampleConcBFix)
            _currentCalibrationData.UpdateSampleCurve(sampleName, sampleConcBFix, _expression)

            FillGridsAndCharts(_currentCalibrationData)
            updateDataSucceeded = True
        Else
            SetGridChartParameterFieldsToNotShowData(_concStepUserControl.Chart, _concStepUserControl.Grid, _concStepUserControl.ParametersRichTextBox)
            SetGridChartParameterFieldsToNotShowData(_affinityStepUserControl.Chart, _affinityStepUserControl.Grid, _affinityStepUserControl.ParametersRichTextBox)
            updateDataSucceeded = False
        End If
    End Sub

    ''' <summary>
    ''' Ignored while _programStart is set. Otherwise the new function is stored and checked, and on
    ''' success the fit, the sample curve and the views are refreshed.
    ''' </summary>
    Private Sub _concStepUserControl_UpdateFittingFunction() Handles _concStepUserControl.UpdateFittingFunction
        Dim sampleName As String
        Dim sampleConcBFix As Double

        If Not _programStart Then
            _errorMessageAffinityInSolution = _START_MESSAGE
            _currentCalibrationData.FittingFunction = _concStepUserControl.FittingFunctionComboBox.SelectedItem

            If CanFittingBePerformed(_currentCalibrationData) Then
                UpdateCalculation()
                sampleName = ""
                _concStepUserControl.SampleComboGetSelected(sampleName, sampleConcBFix)
                _currentCalibrationData.UpdateSampleCurve(sampleName, sampleConcBFix, _expression)
                FillGridsAndCharts(_currentCalibrationData)
                UpdateCalibrationDataWithResultParameters()
            Else
                ' Displayed a message originating from CanFittingBePerformed
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only in Create mode does the name follow the sample choice.
    ''' </summary>
    Private Sub _concStepUserControl_UpdateAnalysisName() Handles _concStepUserControl.UpdateAnalysisName
        If _evaluationMode = EvaluationMode.Create Then
            GenerateWindowName()
            _affinityInSolutionWindow.UpdateWindowName()
        End If
    End Sub

    ''' <summary>
    ''' Acts on the right button only. It finds the point and fitted curve under the pointer, stores
    ''' the point for the menu handler, and shows Exclude or Include only for an included or
    ''' excluded calibration point outside Result mode; Show Sensorgram and its separator appear for
    ''' any point. Sample points never get include or exclude.
    ''' </summary>
    Private Sub _stepUserContol_CalibChartMouseUp(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _concStepUserControl.CalibChartMouseUp
        Dim itemFound As Boolean
        Dim result As Integer
        Dim pItem As BchartLib.IbcPointItem = Nothing
        Dim resultingCurve As Integer
        Dim pCrv As Integer = Nothing
        Dim curvePointNumber As Integer
        Dim isIncluded As Boolean
        Dim chart As AxBchartLib.AxBchart
        Dim selectedPointInformation As ArrayList
        Dim calibrationNr As String
        Dim cycleNumber As String
        Dim pointCycleASP As CycleASP
        Dim fileNr As String

        _errorMessageAffinityInSolution = _START_MESSAGE
        Dim sampleSelect As Boolean = False
        chart = CType(sender, AxBchartLib.AxBchart)

        Try

            ' Only the right mouse button
            If e.button <> 2 Then
                Exit Sub
            End If

            ' Get the click position for  point
            result = BChart5.cPt2Point(chart.lChart, e.x, e.y, pItem)

            ' Get the click position for the curve
            resultingCurve = BChart5.cPt2Crv(chart.lChart, e.x, e.y, pCrv)
            ' Curve numbers above 0 are looked up in _chartCalibCurveMap to get the calibration
            ' curve.
            If resultingCurve > 0 Then
                _selectedCurve = _chartCalibCurveMap.Item(resultingCurve)
                isIncluded = _currentCalibrationData.CalibrationCurves.Item(_selectedCurve).Included
            Else
                _selectedCurve = Nothing
            End If

            If result > 0 Then
                ' A point was selected
                _selectedPoint = pItem
                'Making sure that the points from the Sample Chart
                'can not be excluded, sampleSelect is set to disable the menu-option
                'when Sample is clicked in the Calibration graph.
                selectedPointInformation = GetPointInformation(_selectedPoint.Tag)
                fileNr = selectedPointInformation(0)
                calibrationNr = selectedPointInformation(1)
                pointCycleASP = selectedPointInformation(2)
                cycleNumber = selectedPointInformation(3)

                ' If Sample point is clicked
                If pointCycleASP = CycleASP.Sample Then
                    sampleSelect = True
                    ' If point is clicked in Calibration Chart
                ElseIf pointCycleASP = CycleASP.Calibration Then
                    If CType(_currentCalibrationData.CalibrationCurves.Item(CInt(fileNr)).CalibrationItemSet.Item(cycleNumber & ":" & calibrationNr), CalibrationItem).Included Then
                        isIncluded = True
                    Else
                        isIncluded = False
                    End If
                End If
            Else
                ' No point has been selected
                _selectedPoint = Nothing
            End If

            ' Include and exclude stay hidden in Result mode, which offers no include or exclude.
            chart.set_CustomMenuVisible(MENU_EXCLUDECYCLE_INDEX, result > 0 And isIncluded And Not sampleSelect And _evaluationMode <> EvaluationMode.Result)
            chart.set_CustomMenuVisible(MENU_INCLUDECYCLE_INDEX, result > 0 And Not isIncluded And Not sampleSelect And _evaluationMode <> EvaluationMode.Result)
            chart.set_CustomMenuVisible(MENU_SEPARATOR1_INDEX, result > 0 And Not sampleSelect And _evaluationMode <> EvaluationMode.Result)
            chart.set_CustomMenuVisible(MENU_SHOWSENSORGRAM_INDEX, result > 0)
            chart.set_CustomMenuVisible(MENU_SEPARATOR2_INDEX, result > 0)

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    ''' <summary>
    ''' When exactly one single-row range is selected, replaces the chart cursors with one at the
    ''' row's item (ConcB against response or slope), coloured by inclusion. Rows without an item
    ''' tag, such as Avg. rows, leave the chart without a cursor. Redraw is restored in Finally,
    ''' even on error.
    ''' </summary>
    Private Sub _concStepUserControl_CalibGridSelectionChanged() Handles _concStepUserControl.CalibGridSelectionChanged
        Dim grid As GridControl
        Dim chart As AxBchartLib.AxBchart
        Dim selectedRow As Integer
        Dim ranges As GridRangeInfo
        Dim result As Integer
        Dim cursorColor As Integer
        Dim cursorId As Integer

        Try

            grid = _concStepUserControl.Grid
            chart = _concStepUserControl.Chart

            If grid.Selections.Count <> 1 Then
                Exit Sub
            End If

            ranges = grid.Selections.Ranges(0)

            If ranges.IsEmpty Then
                Exit Sub
            End If

            ' Make sure that we don't try to show a cursor if more than one row
            ' is selected.
            If ranges.Top <> ranges.Bottom Then
                Exit Sub
            End If

            selectedRow = ranges.Top

            Try
                chart.AutoRedraw = False

                result = BChart5.cCursorDeleteAll(chart.lChart)
                If result <> 0 Then
                    Throw New BChartException("cCursorDeleteAll", result)
                End If

                Dim thePoint As CalibrationItem

                thePoint = CType(grid(selectedRow, 6).Tag, CalibrationItem)

                If thePoint Is Nothing Then
                    Exit Sub
                End If

                If thePoint.Included Then
                    cursorColor = 16711680
                Else
                    cursorColor = 255
                End If
                cursorId = BChart5.cCursorCreate(chart.lChart, 1216, cursorColor)
                If cursorId < 0 Then
                    Throw New BChartException("cCursorCreate", cursorId)
                End If

                Select Case _currentCalibrationData.CalibResponseType
                    Case ResponseTypes.RelativeResponse
                        result = BChart5.cCursorMove(chart.lChart, cursorId, thePoint.ConcB, thePoint.RelativeResponse)
                    Case ResponseTypes.Slope
                        result = BChart5.cCursorMove(chart.lChart, cursorId, thePoint.ConcB, thePoint.Slope)
                End Select

                If result <> 0 Then
                    Throw New BChartException("cCursorMove", result)
                End If

            Finally
                chart.AutoRedraw = True
            End Try

        Catch ex As Exception

            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(_concStepUserControl.FindForm(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' On a left click on a calibration point, finds the point's item and selects the grid row
    ''' whose column 6 tag is that same object.
    ''' </summary>
    Private Sub _concStepUserControl_CalibChartMouseDown(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _concStepUserControl.CalibChartMouseDown
        Dim result As Integer
        Dim calibrationRowCounter As Integer
        Dim calibrationItemNumber, groupId, fileNumber As Integer
        Dim theCycleASP As CycleASP
        Dim cycleNumber As Integer
        Dim theCalibrationItem As CalibrationItem
        Dim selectedPoint As BchartLib.IbcPointItem = Nothing
        Dim chart As AxBchartLib.AxBchart
        Dim grid As GridControl

        Try

            grid = _concStepUserControl.Grid
            chart = _concStepUserControl.Chart

            ' Take care of clicks in the plot, only the left mouse button
            If e.button <> 1 Then
                Exit Sub
            End If

            ' Get the click position
            result = BChart5.cPt2Point(chart.lChart, e.x, e.y, selectedPoint)
            If result <= 0 Then
                ' No point information retrieved
                Exit Sub
            End If

            Dim pointInformation As ArrayList
            pointInformation = GetPointInformation(selectedPoint.Tag)

            groupId = pointInformation(0)
            calibrationItemNumber = pointInformation(1)
            theCycleASP = pointInformation(2)
            cycleNumber = pointInformation(3)

            If theCycleASP <> CycleASP.Calibration Then
                ' Only support reference injections for the time being.
                Exit Sub
            End If

            theCalibrationItem = CType(_currentCalibrationData.CalibrationCurves.Item(groupId).CalibrationItemSet.Item(cycleNumber & ":" & calibrationItemNumber), CalibrationItem)

            ' Compares references: the grid tag holds the same CalibrationItem instance as the
            ' curve.
            For calibrationRowCounter = 1 To grid.RowCount Step 1
                If CType(grid(calibrationRowCounter, 6).Tag, CalibrationItem) Is theCalibrationItem Then
                    Exit For
                End If
            Next calibrationRowCounter

            grid.Selections.Clear()
            grid.Selections.Add(GridRangeInfo.Row(calibrationRowCounter))


        Catch ex As Exception

            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(_concStepUserControl.FindForm(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Handle BChart custom menu clicks in the chart.
    ''' </summary>
    Private Sub _concStepUserControl_CalibChartCustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _concStepUserControl.CalibChartCustomMenu
        ' The stored point's tag gives the curve and key. Only calibration points resolve to an
        ' item, and the mouse-up handler offers include and exclude only for such points.
        Dim conc As Double
        Dim concMessage As String = ""
        Dim cycleArray As ArrayList = Nothing
        Dim groupId As String
        Dim theCycleASP As CycleASP
        Dim fileNumber As Integer
        Dim cycleNumber As Integer
        Dim theCalibrationItem As CalibrationItem = Nothing

        _errorMessageAffinityInSolution = _START_MESSAGE
        If _selectedPoint IsNot Nothing Then
            cycleArray = GetPointInformation(_selectedPoint.Tag)
            groupId = cycleArray(0)
            fileNumber = cycleArray(1)
            theCycleASP = cycleArray(2)
            cycleNumber = cycleArray(3)

            If theCycleASP = CycleASP.Calibration Then
                theCalibrationItem = CType(_currentCalibrationData.CalibrationCurves.Item(CInt(groupId)).CalibrationItemSet.Item(cycleNumber & ":" & fileNumber), CalibrationItem)
            End If
        End If

        ' Explore the menu identifier to act upon the correct situation
        Try
            ' The menu ids are the ones InitChart registered.
            Select Case e.nID
                Case MENU_EXCLUDECYCLE_INDEX
                    ' ------------------- 'Exclude Cycle' menu action ----------------------
                    'toggle the cycle to unselected
                    If theCycleASP = CycleASP.Calibration Then
                        conc = theCalibrationItem.ConcB
                    ElseIf Not Double.IsNaN(theCalibrationItem.CalcConcB) Then
                        conc = theCalibrationItem.CalcConcB
                    End If

                    ' The exclusion check uses the point's concentration. An allowed exclusion
                    ' refits and redraws; a refused one shows the reason.
                    If Not (theCycleASP = CycleASP.Sample And Double.IsNaN(theCalibrationItem.CalcConcB)) Then
                        concMessage = CanPointBeExcluded(cycleArray(0), conc)
                    End If
                    If String.IsNullOrEmpty(concMessage) Then
                        theCalibrationItem.Included = False
                        If theCycleASP = CycleASP.Calibration Then
                            UpdateCalculation()
                            FillGridsAndCharts(_currentCalibrationData)
                        Else
                            FillGridsAndCharts(_currentCalibrationData)
                        End If
                    Else
                        S200.Evaluation.Shared.Util.EvalMessageBox(concMessage, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Case MENU_INCLUDECYCLE_INDEX
                    ' ------------------- 'Include Cycle' menu action ----------------------
                    'toggle the cycle to selected
                    theCalibrationItem.Included = True

                    If theCycleASP = CycleASP.Calibration Then
                        UpdateCalculation()
                        FillGridsAndCharts(_currentCalibrationData)
                    Else
                        FillGridsAndCharts(_currentCalibrationData)
                    End If
                Case MENU_SHOWSENSORGRAM_INDEX
                    ' ------------------- 'Show sensorgram' menu action ----------------------
                    'Show sensorgram to make it easy to select a different report point
                    ShowSensorgram(cycleNumber, fileNumber)
                ' Toggles labels in both charts.
                Case MENU_POINT_LABELS_INDEX
                    PointLabels()
            End Select

        Catch e_gen As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, e_gen)

        End Try

    End Sub


    ''' <summary>
    ''' Handles grid shortcuts. The current row's cycle text, and the file text when there are
    ''' several files, form the key "file:cycle" in the curve stored as selected. Exclude consults
    ''' CanPointBeExcluded only when the row has a calculated ConcB, Include refits without a check,
    ''' and Sensorgram opens the cycle.
    ''' </summary>
    Private Sub ShortCutCombinationSelected(ByVal sender As Object, ByVal currentKeyCodeCombination As Integer, ByVal currentCycleASP As Integer) Handles _concStepUserControl.ShortCutCombinationSelected
        ' The result view offers no include or exclude, only the sensorgram.
        If _evaluationMode = EvaluationMode.Result And currentKeyCodeCombination <> ShortCutCombination.Sensorgram Then Exit Sub
        Dim grid As GridControl = CType(sender, GridControl)

        Dim currentCell As GridCurrentCell = grid.CurrentCell
        Dim concMessage As String = ""
        Dim theCycleNumber As Integer = grid(currentCell.RowIndex, 2).Text
        Dim theFileNumber As Integer
        Dim groupId As Integer

        If _dataReader.NumberOfResultFiles > 1 Then
            theFileNumber = grid(currentCell.RowIndex, 1).Text
        Else
            theFileNumber = 1
        End If

        groupId = _currentCalibrationData.SelectedCalibrationCurveNo
        Dim theCalibrationItem As CalibrationItem = CType(_currentCalibrationData.CalibrationCurves.Item(groupId).CalibrationItemSet.Item(theFileNumber & ":" & theCycleNumber), CalibrationItem)

        Select Case currentKeyCodeCombination
            Case ShortCutCombination.Exclude
                Dim conc As Double = theCalibrationItem.ConcB

                If Not Double.IsNaN(theCalibrationItem.CalcConcB) Then
                    concMessage = CanPointBeExcluded(groupId, conc)
                End If
                If String.IsNullOrEmpty(concMessage) Then
                    theCalibrationItem.Included = False
                    UpdateCalculation()
                    FillGridsAndCharts(_currentCalibrationData)
                Else
                    S200.Evaluation.Shared.Util.EvalMessageBox(concMessage, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Case ShortCutCombination.Include
                theCalibrationItem.Included = True

                UpdateCalculation()
                FillGridsAndCharts(_currentCalibrationData)
            Case ShortCutCombination.Sensorgram
                ShowSensorgram(theFileNumber, theCycleNumber)
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Thin wrapper that sets the check mark of a chart custom menu item.
    ''' </summary>
    Public Sub SetChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal checked As Boolean, ByVal chart As AxBchartLib.AxBchart)
        chart.set_CustomMenuChecked(menuItemId, checked)
    End Sub

    ''' <summary>
    ''' Grid mouse-up goes to ShowContextMenu with the step control's grid wrapper.
    ''' </summary>
    Private Sub CurrentGridMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _concStepUserControl.GridMouseUp
        ShowContextMenu(sender, e, _concStepUserControl.GridWrapper)
    End Sub


    ''' <summary>
    ''' On a right click, finds the row under the pointer, or the current cell when the sender is
    ''' not a grid base, and for rows with a cycle tag stores cycle, kind, curve and file in the
    ''' _current fields. Outside Result mode it shows the grid menu with Exclude or Include to match
    ''' the item. In Result mode it hides those items and shows the wrapper's copy menu, first
    ''' moving the current cell to the clicked cell if it lies outside the selection.
    ''' </summary>
    Private Sub ShowContextMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal currentGridWrapper As GridWrapper)

        Dim currentGrid As GridControl = CType(sender, GridControl)
        Dim theCalibrationItem As CalibrationItem
        Dim selectionRange As New GridRangeInfoList

        Dim currentCell As GridCurrentCell = currentGrid.CurrentCell
        Dim pointInGrid As New Point(e.X, e.Y)

        Dim controlForMenu As Control
        Dim row, col As Integer
        Dim theBaseClass As GridControlBase = CType(sender, GridControlBase)

        If e.Button = MouseButtons.Right Then
            ' Right button, get correct control for menu

            ' Find out if the control exists to get the PointToRowCol to work as it should.
            ' In other words, if theBaseClass = Nothing, GridControlBase doesn't know the Control (sender) and no
            ' PointToRowCol can be executed. Otherwise the below method can be executed.

            If theBaseClass Is Nothing Then
                ' This can be tested if copy/pasting of calibration grid is executed when the first curve is inactivated,
                ' i.e. not shown as black (as the first curve is during starting).
                ' theBaseClass will be 'Nothing' when the first active curve is inactivated.

                ' get the currentCell from the first column since the row will 
                ' contain the information we are looking for
                controlForMenu = currentCell.Renderer.Control
                row = currentCell.RowIndex
                col = currentCell.ColIndex
            Else

                ' if GridWrapper.Grid is used the PointToRowCol method executes perfectly in GridWrapper.ShowContextMenu.
                ' if (currentGrid) is used instead of (currentGridWrapper.Grid), things can be different.
                ' If copy/pasting of calibration grid is executed in the 'Difference samples curves vs corresponding
                ' calibration curves' chart when the first curve is inactivated, i.e. not shown as black (as the first curve
                ' is during starting in this chart) everything works. theBaseClass will  be <> Nothing in this case.
                ' In other words, the problem in the if-sentence will only occur in the calibration chart, not in the difference
                ' chart.

                ' Bug with menu disappear if 2:nd row is activated and before first menu can be activated 3:rd row is activated
                ' solved with below code.
                ' get the currentCell from PointToRowCol so we can get the correct control
                controlForMenu = currentGrid

                currentGrid.PointToRowCol(pointInGrid, row, col, -1)
            End If

            ' Out of bounds or row/grouping row selected if the tag is missing
            If currentGrid(row, 1).Tag IsNot Nothing Then

                _currentCycleNumber = CInt(currentGrid(row, 1).Tag)
                _currentCycleASP = CType(currentGrid(row, 2).Tag, CycleASP)
                _currentGroupNumber = currentGrid(row, 3).Tag
                _currentFileNumber = currentGrid(row, 4).Tag
                theCalibrationItem = CType(_currentCalibrationData.CalibrationCurves.Item(_currentGroupNumber).CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem)
                If _evaluationMode <> EvaluationMode.Result Then
                    If theCalibrationItem.Included Then
                        _gridContextMenu.MenuItems(0).Visible = True
                        _gridContextMenu.MenuItems(1).Visible = False
                    Else
                        _gridContextMenu.MenuItems(0).Visible = False
                        _gridContextMenu.MenuItems(1).Visible = True
                    End If
                    _gridContextMenu.Show(controlForMenu, pointInGrid)
                End If
            End If

            If _evaluationMode = EvaluationMode.Result Then
                For Each item As MenuItem In _gridContextMenu.MenuItems
                    item.Visible = False
                Next

                currentGridWrapper.Grid = currentGrid

                ' select cell or range if right button is used and
                ' there is no current selection
                currentGrid.Selections.GetSelectedRanges(selectionRange, True)
                If Not selectionRange.AnyRangeIntersects(GridWrapper.CreateCellRange(row, col, row, col)) Then
                    '-- Select sell but don't change selections
                    currentGrid.Selections.Clear()
                    currentGrid.CurrentCell.MoveTo(row, col)
                End If
                currentGridWrapper.ShowContextMenu(sender, e)
            End If

        End If

    End Sub
    ''' <summary>
    ''' The name is regenerated only in Create mode, but the wizard title is refreshed whenever the
    ''' wizard exists.
    ''' </summary>
    Private Sub _affinityUserControl_UpdateWindowName() Handles _concStepUserControl.UpdateWindowName
        If _evaluationMode = EvaluationMode.Create Then
            GenerateWindowName()
        End If
        If Not _affinityInSolutionWindow Is Nothing Then
            _affinityInSolutionWindow.UpdateWindowName()
        End If
    End Sub

    ''' <summary>
    ''' Excludes the row stored by ShowContextMenu once CanPointBeExcluded agrees, then refits and
    ''' redraws; errors show a dialog.
    ''' </summary>
    Private Sub excludeItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorMessageAffinityInSolution = _START_MESSAGE
        Try
            Dim concMessage As String
            Dim theCalibrationItem As CalibrationItem = CType(_currentCalibrationData.CalibrationCurves.Item(_currentGroupNumber).CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem)

            concMessage = CanPointBeExcluded(_currentGroupNumber, theCalibrationItem.ConcB)
            If String.IsNullOrEmpty(concMessage) Then
                theCalibrationItem.Included = False
                UpdateCalculation()
                FillGridsAndCharts(_currentCalibrationData)
            Else
                S200.Evaluation.Shared.Util.EvalMessageBox(concMessage, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Includes the stored row without a check, since adding a point cannot push a curve below a
    ''' minimum, then refits and redraws.
    ''' </summary>
    Private Sub includeItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorMessageAffinityInSolution = _START_MESSAGE
        Try
            Dim theCalibrationItem As CalibrationItem = CType(_currentCalibrationData.CalibrationCurves.Item(_currentGroupNumber).CalibrationItemSet.Item(_currentFileNumber & ":" & _currentCycleNumber), CalibrationItem)
            theCalibrationItem.Included = True
            UpdateCalculation()
            FillGridsAndCharts(_currentCalibrationData)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    Private Sub showSensorgramItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ShowSensorgram(_currentFileNumber, _currentCycleNumber)

    End Sub

    ''' <summary>
    ''' Shows a sensorgram with reportpoint labels
    ''' </summary>
    Private Sub ShowSensorgram(ByVal fileNumber As Integer, ByVal cycleNumber As Integer)
        ' Opens a modal sensorgram window, 800 by 600, for one cycle of the current sensorgram
        ' with report point labels. The title names the file only when there are several result
        ' files.
        Const REPORT_POINT_LABELS As Boolean = True

        Dim sensorgramForm As New Solrato.S200.Evaluation.EvaluationManagement.ShowSensorgramForm(_dataReader)
        sensorgramForm.DisplayReportPointIDs = REPORT_POINT_LABELS

        Dim text As String
        If _dataReader.NumberOfResultFiles > 1 Then
            text = "File: " & fileNumber & "      Cycle: " & cycleNumber & "      Sensorgram: " & _currentCalibrationData.Sensorgram
        Else
            text = "Cycle: " & cycleNumber & "      Sensorgram: " & _currentCalibrationData.Sensorgram
        End If
        sensorgramForm.AddSensorgram(fileNumber, cycleNumber, _currentCalibrationData.Sensorgram, text)
        sensorgramForm.DoModal(_affinityStepUserControl.ParentForm, text, HelpTopicToString(HelpTopic.ShowSensorgram), 800, 600)
    End Sub

    ''' <summary>
    ''' Flips the label flag, sets the check mark in both charts, and redraws both views so every
    ''' point picks up the new label visibility.
    ''' </summary>
    Private Sub PointLabels()
        If _isPointLabelsIncluded Then
            _isPointLabelsIncluded = False
            SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _concStepUserControl.Chart)
            SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _affinityStepUserControl.Chart)
        Else
            _isPointLabelsIncluded = True
            SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _concStepUserControl.Chart)
            SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _affinityStepUserControl.Chart)
        End If
        UpdateCalibrationChart(_concStepUserControl.Chart, _currentCalibrationData)
        _currentCalibrationData.UpdateAffinityControl(_affinityStepUserControl, _isPointLabelsIncluded)
    End Sub

    ''' <summary>
    ''' The step control asks for the filled flags through this ByRef event.
    ''' </summary>
    Private Sub _concStepUserControl_GetCalibAndSampleControlStatus(ByRef calibrationControlIsFilled As Boolean, ByRef sampleControlIsFilled As Boolean) Handles _concStepUserControl.GetCalibAndSampleControlStatus
        calibrationControlIsFilled = _calibrationCurveControlIsFilled
        sampleControlIsFilled = _sampleCurveControlIsFilled
    End Sub

    ''' <summary>
    ''' The step control asks through this ByRef event whether start-up is still in progress.
    ''' </summary>
    Private Sub _concStepUserControl_GetProgramStatus(ByRef programStarts As Boolean) Handles _concStepUserControl.GetProgramStatus
        programStarts = _programStart
    End Sub

    ''' <summary>
    ''' While no left button is held, sets the chart tooltip to the label of the point under the
    ''' pointer, or to the calibration curve name when only a fitted curve is hit. The static lastX
    ''' and lastY are shared by all calls and skip repeated updates at the same position.
    ''' </summary>
    Private Sub _concStepUserControl_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent, ByVal leftMouseButtonDown As Boolean) Handles _concStepUserControl.MouseMoveEvent

        Dim toolTipText As String
        Dim resultingCurve As Integer
        Dim pItem As BchartLib.IbcPointItem = Nothing
        Dim pCrv As Integer = Nothing
        Dim chart As AxBchartLib.AxBchart

        toolTipText = ""
        chart = CType(sender, AxBchartLib.AxBchart)
        If Not leftMouseButtonDown Then

            Try
                ' Get the click position for  point
                Dim result As Integer = BChart5.cPt2Point(chart.lChart, e.x, e.y, pItem)

                ' Get the click position for the curve
                resultingCurve = BChart5.cPt2Crv(chart.lChart, e.x, e.y, pCrv)
                If resultingCurve > 0 Then
                    _selectedCurve = _chartCalibCurveMap.Item(resultingCurve)
                    _currentCalibrationData.CalibrationCurves.Item(_selectedCurve)
                    Dim calibrationName As String = _concStepUserControl.CalibrationCurveComboBox.Text
                    toolTipText = "Calibration curve: " & calibrationName
                End If

                If result > 0 Then
                    toolTipText = CType(pItem.Data, BchartLib.IbcPointData).Label
                End If

                Static lastX As Integer = Int32.MinValue
                Static lastY As Integer = Int32.MinValue

                ' Make sure that we do not set the tooltip more often than needed...
                If lastX <> e.x OrElse lastY <> e.y Then
                    _toolTip.SetToolTip(chart, toolTipText)
                    lastX = e.x
                    lastY = e.y
                End If

            Catch ex As Exception
                Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Save data in the method under the Evaluation / AffinityInSolution tab.
    ''' </summary>
    Private Sub SaveSettings(ByVal section As XmlSection, ByVal theCalibrationData As CalibrationData, ByVal isTemplate As Boolean)
        ' Writes an AffinityInSolutionDefinition section with the name, sensorgram, report point,
        ' response type as enum name, fitting function, curve name, sample name and ConcB-fix.
        ' Templates add the curve type and index. Saved evaluations add IncludedPoints, which
        ' lists every point key whether included or not, ExcludedPoints with the excluded keys,
        ' and the sample curve's own entries. Errors show a dialog and nothing is added.
        Dim evalSection, includedPoints, excludedPoints As XmlSection

        Dim currentCalibrationCurveGroupCollection As CalibrationCurveCollectionItem = theCalibrationData.CalibrationCurves
        Dim fileAndGroupAL As New ArrayList
        Dim ct As CurveType
        Dim ci As Integer

        Try
            evalSection = New XmlSection("<" & AFFINITY_IN_SOLUTION_XML_SECTION & "></" & AFFINITY_IN_SOLUTION_XML_SECTION & ">")
            evalSection.AddChildNode(EVAL_ITEM_NAME_XML_NODE, _name, XmlSectionValueNodeType.IsText)
            evalSection.AddChildNode(SENSORGRAM_XML_NODE, theCalibrationData.Sensorgram, XmlSectionValueNodeType.IsText)
            evalSection.AddChildNode(REPORT_POINT_XML_NODE, theCalibrationData.ReportPoint, XmlSectionValueNodeType.IsText)
            evalSection.AddChildNode(RESPONSE_TYPE_XML_NODE, theCalibrationData.CalibResponseType.ToString, XmlSectionValueNodeType.IsText)
            evalSection.AddChildNode(FITTING_FUNCTION_XML_NODE, theCalibrationData.FittingFunction, XmlSectionValueNodeType.IsText)
            evalSection.AddChildNode(CALIBRATION_CURVE, theCalibrationData.CalibrationCurve, XmlSectionValueNodeType.IsText)
            evalSection.AddChildNode("SampleCurve", theCalibrationData.SampleCurve.SampleName, XmlSectionValueNodeType.IsText)
            evalSection.AddChildNode(CONSTANT_CONCENTRATION_B, theCalibrationData.SampleCurve.ConcBFix)

            If isTemplate Then
                ' Add curve type to template
                _dataReader.GetCurveTypeAndIndex(theCalibrationData.Sensorgram, ct, ci)
                evalSection.AddChildNode(CURVE_TYPE_XML_NODE, ct.ToString, XmlSectionValueNodeType.IsText)
                evalSection.AddChildNode(CURVE_INDEX_XML_NODE, ci)
            End If

            ' Save per point data
            If Not isTemplate Then

                includedPoints = New XmlSection("<IncludedPoints></IncludedPoints>")

                For Each currentCalibrationCurve As CalibrationCurveItem In currentCalibrationCurveGroupCollection
                    ' Keys are "file:cycle", as GetCalibrationData built them; LoadSettings feeds
                    ' them back as pointTable.
                    For Each key As String In currentCalibrationCurve.CalibrationItemSet.Keys
                        ' Possibility to save which points that are included in the fit evaluation
                        ' as well as information about excluded cycles
                        Dim theCalibrationItem As CalibrationItem = CType(currentCalibrationCurve.CalibrationItemSet.Item(key), CalibrationItem)
                        includedPoints.AddChildNode("FileAndCycleNumber", key, XmlSectionValueNodeType.IsText)
                    Next
                Next

                excludedPoints = New XmlSection("<ExcludedPoints></ExcludedPoints>")
                For Each currentCalibrationCurve As CalibrationCurveItem In currentCalibrationCurveGroupCollection
                    For Each key As String In currentCalibrationCurve.CalibrationItemSet.Keys
                        If currentCalibrationCurve.CalibrationItemSet.ContainsKey(key) AndAlso Not CType(currentCalibrationCurve.CalibrationItemSet.Item(key), CalibrationItem).Included Then
                            excludedPoints.AddChildNode("FileAndCycleNumber", key.ToString, XmlSectionValueNodeType.IsText)
                        End If
                    Next
                Next

                ' Save analysis data for sample
                theCalibrationData.SampleCurve.SaveSettings(includedPoints, excludedPoints)
                evalSection.AddChildSection(includedPoints)
                evalSection.AddChildSection(excludedPoints)
            End If
            section.AddChildSection(evalSection)
        Catch ex As Exception

            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Load settings from a method.
    ''' </summary>
    Private Sub LoadSettings(ByVal section As XmlSection, ByVal theCalibrationData As CalibrationData, ByVal openedFromTemplate As Boolean, ByVal firstTime As Boolean)
        ' Reads what SaveSettings wrote. A template sets only the choices and the curve type. A
        ' saved evaluation rebuilds points from the saved keys through UpdateCalibrationData,
        ' marks the saved excluded keys as excluded, refits, and restores the sample curve from
        ' the section. Enum.Parse throws on an unknown response or curve type name.
        Dim evalSection, includeNode, excludeNode As XmlSection
        Dim index As Integer
        Dim pointHash As New Hashtable
        Dim fileNumberInAL As String
        Dim includedRowCounter As Integer
        Dim theCalItemSet As ArrayList
        Dim theCalibCurve As CalibrationCurveItem
        Dim excludedPoints As StringCollection
        Dim importedCalItemSet As ArrayList

        ' Restore settings filled on GUI from Evaluation/AffinityInSolution node.
        evalSection = section.GetSection(AFFINITY_IN_SOLUTION_XML_SECTION)
        _name = evalSection.GetString(EVAL_ITEM_NAME_XML_NODE)
        theCalibrationData.Sensorgram = evalSection.GetString(SENSORGRAM_XML_NODE)
        theCalibrationData.ReportPoint = evalSection.GetString(REPORT_POINT_XML_NODE)
        theCalibrationData.CalibResponseType = CType([Enum].Parse(GetType(ResponseTypes), evalSection.GetString(RESPONSE_TYPE_XML_NODE)), ResponseTypes)
        theCalibrationData.FittingFunction = evalSection.GetString(FITTING_FUNCTION_XML_NODE)
        theCalibrationData.CalibrationCurve = evalSection.GetString(CALIBRATION_CURVE)
        theCalibrationData.SampleName = evalSection.GetString("SampleCurve")
        theCalibrationData.SampleConcBFix = evalSection.GetDouble(CONSTANT_CONCENTRATION_B)
        If openedFromTemplate Then
            theCalibrationData.SelectedCurveType = CType([Enum].Parse(GetType(CurveType), evalSection.GetString(CURVE_TYPE_XML_NODE)), CurveType)
            _selectedCurveIndex = evalSection.GetInteger(CURVE_INDEX_XML_NODE)
        End If

        ' The point keys are loaded first because the exclusions can only be applied to items that
        ' already exist.
        If Not openedFromTemplate Then
            Dim includedPoints As XmlSection = evalSection.GetSection("IncludedPoints")
            For Each currentNodes As Xml.XmlNode In includedPoints.GetChildNodes("")
                pointHash.Add(currentNodes.InnerText, currentNodes.InnerText)
            Next

            UpdateCalibrationData(theCalibrationData, firstTime, openedFromTemplate, pointHash, False)

            Dim excludedCurvesSection As XmlSection
            excludedCurvesSection = evalSection.GetSection("ExcludedPoints")

            Dim currentCalibrationCurve As CalibrationCurveItem
            excludedPoints = New StringCollection
            For Each currentNodes As Xml.XmlNode In excludedCurvesSection.GetChildNodes("")
                excludedPoints.Add(currentNodes.InnerText())
            Next

            For Each currentCalibrationCurve In theCalibrationData.CalibrationCurves
                For Each key As String In excludedPoints
                    If currentCalibrationCurve.CalibrationItemSet.ContainsKey(key) Then
                        CType(currentCalibrationCurve.CalibrationItemSet.Item(key), CalibrationItem).Included = False
                    End If
                Next
            Next
            UpdateCalculation()
            theCalibrationData.UpdateSampleCurve(theCalibrationData.SampleName, theCalibrationData.SampleConcBFix, _expression, evalSection)
        End If
    End Sub

    ''' <summary>
    ''' Performs a more advanced permission check. This is done in OpenFromMethodItemSpecific() under section AnalysisMANAGer
    ''' </summary>
    Friend Function VerifySettings(ByVal theCalibrationData As CalibrationData, ByRef message As String) As Boolean
        ' Checks a method against the current data and returns True to cancel, with message set. A
        ' sensorgram that is missing by name is looked up by the saved curve type and index and
        ' renamed. Then calibration cycles must offer at least one report point, and the saved
        ' report point must be among them.
        Dim selection As New DataSelection()
        Dim selection2 As New DataSelection()
        Dim selection3 As New DataSelection()
        Dim radius As Integer
        Dim reportPointAl As ArrayList
        Dim addObject As Boolean = False
        Dim reportPointnamesInFittingfunctionCalculateConc As String = ""
        Dim reportpointnamesInBoth As String = ""
        Dim curveName As String = ""

        ' Only available as 'sensorgram' for the time being. Possibly even curve_1
        selection.AddCurve(theCalibrationData.Sensorgram)

        If _dataReader.CurveNames(selection).Count < 1 Then
            selection.Clear()

            ' add the curve type to the selection
            selection.AddCurveType(theCalibrationData.SelectedCurveType)

            ' Check that the specified curve type exist.
            If Not _dataReader.GetCurveName(theCalibrationData.SelectedCurveType, _selectedCurveIndex, curveName) Then

                message = _ERROR_MESSAGE_CURVE_TYPE_MISSING
                Return True
            Else
                theCalibrationData.Sensorgram = curveName
            End If

        End If

        reportPointAl = GetReportPointNames()

        ' check that sufficiently many points exist to do a valid analysis
        If reportPointAl.Count < 1 Then
            message = _ERROR_MESSAGE_NOT_ENOUGH_CALIB_POINTS

            Return True
        End If

        If reportPointAl.Contains(theCalibrationData.ReportPoint) = False Then

            message = _ERROR_MESSAGE_RPT_MISSING.Replace(REPORT_POINT, theCalibrationData.ReportPoint)
            Return True
        End If

        Return False
    End Function

#End Region

#Region "Print and export methods"

    ''' <summary>
    ''' Updates the print sections to be included for the item.
    ''' </summary>
    Public Overrides Sub UpdatePrintSections()
        ' Two print sections, named so that Print can tell them apart by the text after the last
        ' hyphen.
        ClearAllPrintSections()
        AddPrintSection("AffinityInSolution-Calibration", _classDisplayName & ": " & _name & "-Calibration", PrintInclusionStatus.Included)
        AddPrintSection("AffinityInSolution-SampleTable", _classDisplayName & ": " & _name & "-SampleTable", PrintInclusionStatus.Included)
    End Sub

    ''' <summary>
    ''' Event handler for printing.
    ''' </summary>
    Protected Overrides Sub Print(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        ' Any section whose name does not end in "Calibration" prints the sample table.
        Dim displayName As String = e.ReportSection.DisplayName
        If displayName.Substring(displayName.LastIndexOf("-") + 1) = "Calibration" Then
            PrintCalibration(e)
        Else
            _currentCalibrationData.SampleCurve.Print(e, _affinityStepUserControl.Chart)
        End If
    End Sub


    ''' <summary>
    ''' Fills the calibration report: the chart as a metafile sized by the report's Chart variable,
    ''' the settings, the fit parameters and quality, and one table row per calibration grid row, so
    ''' it reads whatever FillCalibrationGrid last wrote. The AddTableRow call before the loop adds
    ''' one empty row.
    ''' </summary>
    Friend Sub PrintCalibration(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        Dim row As Solrato.Windows.Forms.ReportControl.TableRowItem
        Dim calibrationCurveGroupCollection As CalibrationCurveCollectionItem
        calibrationCurveGroupCollection = _currentCalibrationData.CalibrationCurves

        Dim theReferenceDC As Solrato.Windows.Forms.ReportControl.ReferenceDC = e.GetReferenceDC()
        Dim hMF As Integer = BChart5.cChartCreateMemEMF( _
                _concStepUserControl.Chart.lChart, theReferenceDC.DC, e.GetVariableProperty("Chart", Solrato.Windows.Forms.ReportControl.VariableProperties.width), e.GetVariableProperty("Chart", Solrato.Windows.Forms.ReportControl.VariableProperties.height))
        theReferenceDC.Dispose()
        e.Variables.SetVariable("Chart", New System.Drawing.Imaging.Metafile(New IntPtr(hMF), True))

        e.Variables.SetVariable("Settings.ReportPoint", _currentCalibrationData.ReportPoint)
        e.Variables.SetVariable("Settings.FittingFunction", _currentCalibrationData.FittingFunction)
        e.Variables.SetVariable("Settings.SampleSelection", _currentCalibrationData.SampleName)
        If _currentCalibrationData.CalibResponseType = ResponseTypes.RelativeResponse Then
            e.Variables.SetVariable("Settings.ResponseType", "Relative response")
            e.Variables.SetVariable("Settings.ResponseTypeShort", RELATIVE_RESPONSE_SHORT)
            e.Variables.SetVariable("Settings.ResponseUnit", RELATIVE_RESPONSE_UNIT)
        Else
            e.Variables.SetVariable("Settings.ResponseUnit", SLOPE_UNIT)
            e.Variables.SetVariable("Settings.ResponseType", SLOPE)
            e.Variables.SetVariable("Settings.ResponseTypeShort", SLOPE)
        End If
        e.Variables.SetVariable("Settings.CalibCurve", _currentCalibrationData.CalibrationCurve)
        e.Variables.SetVariable("Settings.Curve", _currentCalibrationData.Sensorgram)
        e.Variables.SetVariable("Settings.ConcUnit", GetConcentrationUnitOfCurve(calibrationCurveGroupCollection, _concStepUserControl.CalibrationCurveComboBox))

        Dim counter As Integer
        Dim paramStr As String
        Dim paramValue As Double
        Dim curveQualityText As String
        Dim curveQualityValue As Double

        If _calibrationCurveCalculated Then

            counter = 1
            For Each parameter As ExpressionParameter In _expression.Parameters
                e.Variables.SetVariable("CurveFitting.Parameter" & counter, parameter.Name)
                e.Variables.SetVariable("CurveFitting.Parameter" & counter & "Value", DblToStr(parameter.Value))
                counter = counter + 1
            Next

            ' The quality value goes into slot 3 for a linear fit and slot 5 otherwise.
            If _currentCalibrationData.FittingFunction = LINEAR Then
                e.Variables.SetVariable("CurveFitting.Parameter3", "R²")
                curveQualityValue = CType(_expression, LinearRegressionExpression).R2()
                e.Variables.SetVariable("CurveFitting.Parameter3Value", DblToStr(curveQualityValue))
            Else
                e.Variables.SetVariable("CurveFitting.Parameter5", "Chi²")
                curveQualityValue = DirectCast(CType(_expression, FourParameterExpression), Expression).Chi2()
                e.Variables.SetVariable("CurveFitting.Parameter5Value", DblToStr(curveQualityValue))
            End If
        End If


        Dim theGrid As GridControl

        theGrid = _concStepUserControl.Grid
        row = e.TableRows.AddTableRow()
        For j As Integer = 1 To theGrid.RowCount Step 1
            row = e.TableRows.AddTableRow()

            If _dataReader.NumberOfResultFiles > 1 Then
                row.SetColumnVariable("CalibTable.File", theGrid(j, COL_FILE_NUMBER).Text)
            Else
                row.SetColumnVariable("CalibTable.File", "")
            End If
            row.SetColumnVariable("CalibTable.Cycle", theGrid(j, COL_CYCLE).Text)
            row.SetColumnVariable("CalibTable.ConcB", theGrid(j, COL_KNOWN_CONC).Text)
            row.SetColumnVariable("CalibTable.Response", theGrid(j, COL_RESPONSE).Text)
            row.SetColumnVariable("CalibTable.CalcConc", theGrid(j, COL_CALC_CONC).Text)
            row.SetColumnVariable("CalibTable.CV", theGrid(j, COL_CV).Text)

            ' The column 5 tag holds "True" for excluded rows and "False" for included ones; rows
            ' without a tag, such as Avg. rows, get an empty value.
            If CStr(theGrid(j, 5).Tag) IsNot Nothing Then
                row.SetColumnVariable("CalibTable.Excluded", CStr(theGrid(j, 5).Tag))
            Else
                row.SetColumnVariable("CalibTable.Excluded", "")
            End If

        Next j

        theGrid = Nothing

    End Sub

    ''' <summary>
    ''' This affects WizardBaseForm.OnSave
    ''' </summary>
    Protected Overrides Function IncludeInExportToExcel() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' This affects WizardBaseForm.OnSave
    ''' </summary>
    Protected Overrides Sub ExportToExcelItem(ByVal workSheet As ExcelWorkSheet)
        ' Writes the sample name and ConcB-fix, KD with the selected fit statistic and Chi², and
        ' the curve name, then the calibration table from a fresh grid filled for Excel and the
        ' sample table.
        workSheet.InsertTextRow("Sample:", _currentCalibrationData.SampleName.ToString(NumberFormatInfo.CurrentInfo))
        workSheet.InsertTextRow("Constant concentration B:", _currentCalibrationData.SampleConcBFix.ToString(NumberFormatInfo.CurrentInfo))
        workSheet.GotoNextRow()
        workSheet.InsertTextRow("KD:", _currentCalibrationData.SampleCurve.KDMolar.ToString(NumberFormatInfo.CurrentInfo))
        ' StandardError exports the standard error of KD and TValue its t-value; any other value
        ' exports neither.
        Select Case EvaluationItemBase.FitStatistics
            Case FitStatistics.StandardError
                workSheet.InsertTextRow("SE(KD):", _currentCalibrationData.SampleCurve.SEKDMolar.ToString(NumberFormatInfo.CurrentInfo))
            Case FitStatistics.TValue
                workSheet.InsertTextRow("T(KD):", _currentCalibrationData.SampleCurve.TValueKD.ToString(NumberFormatInfo.CurrentInfo))
        End Select
        workSheet.InsertTextRow("Chi2:", _currentCalibrationData.SampleCurve.Chi2.ToString(NumberFormatInfo.CurrentInfo))
        workSheet.GotoNextRow()
        workSheet.InsertTextRow("Calibration curve name:", _concStepUserControl.CalibrationCurveSettingsLabelText)
        workSheet.GotoNextRow()
        workSheet.InsertTextRow("Calibration table")
        ' A separate off-screen grid keeps the export's raw numbers apart from the visible grid's
        ' formatting.
        Dim fCalibrationGrid As New GridControl
        FillCalibrationGridForExport(fCalibrationGrid, ExportFormat.Excel)
        workSheet.InsertGrid(fCalibrationGrid, False, False)
        workSheet.InsertEmptyRows(1)

        workSheet.InsertTextRow("Sample table")

        fCalibrationGrid = New GridControl
        _currentCalibrationData.SampleCurve.UpdateGridForExport(fCalibrationGrid, ExportFormat.Excel)
        workSheet.InsertGrid(fCalibrationGrid, False, False)
    End Sub

    Protected Overrides Function IncludeInExportToXML() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Adds the curve name, the calibration table with the captions of visible columns, the sample
    ''' name and ConcB-fix with unit, the sample table, and then KD, the chosen fit statistic and
    ''' Chi² in invariant format.
    ''' </summary>
    Protected Overrides Sub ExportToXMLItem(ByRef section As XmlSection)
        Dim exportcolumn As New StringCollection()
        Dim columnHeader As New StringCollection()
        Dim headerRows As New StringCollection()
        Dim subSection As XmlSection
        Dim calibrationGrid, sampleGrid As GridControl

        ' Calibration curve name part
        section.AddChildNode("/" & section.Root.Name, "CalibrationCurveName", _concStepUserControl.CalibrationCurveSettingsLabelText, XmlSectionValueNodeType.IsText)

        ' Calibration table part
        calibrationGrid = New GridControl
        FillCalibrationGridForExport(calibrationGrid, ExportFormat.XML)

        ' Go through and get the column captions
        For i As Integer = 1 To calibrationGrid.Model.ColCount

            If calibrationGrid.Model.Cols.Hidden(i) = False Then
                ' FormattedText of header row 0 supplies the column captions.
                exportcolumn.Add(calibrationGrid(0, i).FormattedText)
            End If
        Next

        subSection = New XmlSection(Table2ExportXML.Table2XML("CalibrationTable", exportcolumn, headerRows, Table2ExportXML.Grid2String(calibrationGrid, 1, 0, calibrationGrid.Model.RowCount, calibrationGrid.Model.ColCount)))
        section.AddChildSection(subSection)

        ' Sample table part

        'Sample name
        section.AddChildNode("Sample", _currentCalibrationData.SampleName, XmlSectionValueNodeType.IsText)

        ' ConcB fix
        section.AddChildNode(CONSTANT_CONCENTRATION_B, _currentCalibrationData.SampleConcBFix & " (" & _currentCalibrationData.ConcUnit & ")", XmlSectionValueNodeType.IsText)

        headerRows.Clear()
        columnHeader.Clear()
        sampleGrid = New GridControl
        _currentCalibrationData.SampleCurve.UpdateGridForExport(sampleGrid, ExportFormat.XML)

        ' Go through and get the column captions
        For i As Integer = 1 To sampleGrid.ColCount
            If sampleGrid.Cols.Hidden(i) = False Then
                columnHeader.Add(sampleGrid(0, i).Text)
            End If
        Next
        section.AddChildSection(New XmlSection(Table2ExportXML.Table2XML("SampleTable", columnHeader, headerRows, Table2ExportXML.Grid2String(sampleGrid, 1, 0, sampleGrid.Model.RowCount, sampleGrid.Model.ColCount))))

        ' Other parameters part
        section.AddChildNode("KD", _currentCalibrationData.SampleCurve.KDMolar.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.IsText)
        Select Case EvaluationItemBase.FitStatistics
            Case FitStatistics.StandardError
                ' Standard error

                section.AddChildNode("SEKD", _currentCalibrationData.SampleCurve.SEKDMolar.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.IsText)
            Case FitStatistics.TValue
                ' T-value
                section.AddChildNode("TVALUEKD", _currentCalibrationData.SampleCurve.TValueKD.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.IsText)
        End Select
        section.AddChildNode("Chi2", _currentCalibrationData.SampleCurve.Chi2.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.IsText)

    End Sub

    ''' <summary>
    ''' Builds the text preview of the settings that SaveToMethod stores, using the descriptive
    ''' curve name, and always returns True.
    ''' </summary>
    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
        Dim previewGen As EvalItemPreviewGenerator = New EvalItemPreviewGenerator()
        previewGen.AddUnderlinedRow("Affinity in solution")
        previewGen.AddRow("Sensorgram:", _dataReader.GetDescriptiveCurveName(_currentCalibrationData.Sensorgram))
        previewGen.AddRow("Report point:", _currentCalibrationData.ReportPoint)
        Select Case _currentCalibrationData.CalibResponseType
            Case ResponseTypes.RelativeResponse
                previewGen.AddRow("Response type:", "Relative response")
            Case ResponseTypes.Slope
                previewGen.AddRow("Response type:", SLOPE)
        End Select
        previewGen.AddRow("Fitting function:", _currentCalibrationData.FittingFunction)
        previewGen.AddRow("Calibration curve:", _currentCalibrationData.CalibrationCurve)
        previewGen.AddRow("Sample:", _currentCalibrationData.SampleName)
        previewGen.AddRow("Concentration B:", _currentCalibrationData.SampleCurve.ConcBFix.ToString(NumberFormatInfo.CurrentInfo))
        evalItemPreview = previewGen.ToString

        Return True
    End Function

    ''' <summary>
    ''' Use the methods in WizardBaseForm to save the section.
    ''' </summary>
    Friend Sub FillCalibrationGridForExport(ByVal grid As GridControl, ByVal format As EvaluationManagement.ExportFormat)
        ' Uses the same row layout as FillCalibrationGrid, with runs of equal ConcB followed by
        ' Avg. and spacer rows. It writes plain numbers in the culture of the export format, adds
        ' an Included column of Yes or No, and sets no styles or tags. The file, cycle, CV and
        ' included headers are written here.
        Dim rowCounter As Integer = 0
        Dim calibrationCurveGroupCollection As CalibrationCurveCollectionItem
        calibrationCurveGroupCollection = _currentCalibrationData.CalibrationCurves

        Dim theCalibrationCurve As CalibrationCurveItem
        Dim theCalibrationItemSet As ArrayList
        Dim theCalibrationItem As CalibrationItem

        Dim lastIncluded As Boolean = False
        Dim curveIncluded As Boolean = False
        Dim concentrationAL As New ArrayList
        Dim calibValueAL As New ArrayList
        Dim XValues(0) As Double, YValues(0) As Double
        Dim cvValue As Double
        Dim CVValuesAL As ArrayList
        Dim calibrationValue As Double
        Dim lastvalue As Double

        ' Excel output uses the current culture and XML the invariant one, so 0.5 may appear as
        ' "0,5" in Excel but is always "0.5" in XML.
        Dim numberFormat As NumberFormatInfo = Nothing
        Select Case format
            Case ExportFormat.Excel
                numberFormat = NumberFormatInfo.CurrentInfo
            Case ExportFormat.XML
                numberFormat = NumberFormatInfo.InvariantInfo
        End Select

        grid.BeginUpdate()
        ' Column 0 is hidden so that only the data columns are exported.
        grid.HideCols(0) = True
        grid.RowCount = 0
        ' The whole table is cleared so that a reused grid keeps no old cells.
        grid.ClearCells(GridRangeInfo.Table, True)

        grid(0, COL_FILE_NUMBER).Text = ("File" & " #")
        grid(0, COL_CYCLE).Text = ("Cycle" & " #")
        grid(0, COL_CV).Text = ("CV" & "    (%)")
        grid(0, COL_INCLUDED).Text = ("Included")


        If calibrationCurveGroupCollection.Count() > 0 Then
            Dim i As Integer
            Dim concentrationUnit As String = GetConcentrationUnitOfCurve(calibrationCurveGroupCollection, _concStepUserControl.CalibrationCurveComboBox)
            grid(0, COL_KNOWN_CONC).Text = "Conc. B (" & concentrationUnit & ")"
            grid(0, COL_CALC_CONC).Text = "Calc. Conc. B (" & concentrationUnit & ")"


            i = GetSelectedCurveNumber(_concStepUserControl.CalibrationCurveComboBox)
            theCalibrationCurve = calibrationCurveGroupCollection.Item(i)

            theCalibrationItemSet = theCalibrationCurve.CalibrationItemSet.Items()
            For Each theCalibrationItem In theCalibrationItemSet

                Select Case _currentCalibrationData.CalibResponseType
                    Case ResponseTypes.RelativeResponse
                        grid(0, COL_RESPONSE).Text = "Response (RU)"
                        calibrationValue = theCalibrationItem.RelativeResponse

                    Case ResponseTypes.Slope
                        grid(0, COL_RESPONSE).Text = "Slope (RU/s)"
                        calibrationValue = theCalibrationItem.Slope

                End Select

                If rowCounter <> 0 And Not theCalibrationItem.ConcB = lastvalue Then


                    grid.Model.Data.RowCount = grid.Model.Data.RowCount + 2
                    grid.ResetVolatileData()
                    rowCounter = rowCounter + 1

                    If _dataReader.NumberOfResultFiles > 1 Then
                        grid(rowCounter, COL_FILE_NUMBER).Text = "Avg."
                    Else
                        grid(rowCounter, COL_CYCLE).Text = "Avg."
                    End If

                    If concentrationAL.Count() <> 0 And calibValueAL.Count() <> 0 Then

                        lastvalue = CalculateAverage(concentrationAL)
                        If Double.IsNaN(lastvalue) Then
                            grid(rowCounter, COL_RESPONSE).Text = "N/A"
                        Else
                            grid(rowCounter, COL_RESPONSE).Text = lastvalue.ToString(numberFormat)
                        End If


                        lastvalue = CalculateAverage(calibValueAL)
                        If Double.IsNaN(lastvalue) Then
                            grid(rowCounter, COL_CALC_CONC).Text = "N/A"
                        Else
                            grid(rowCounter, COL_CALC_CONC).Text = lastvalue.ToString(numberFormat)
                        End If

                        Dim CVValueArray As Double() = ArrayListToDouble(calibValueAL)
                        Try
                            cvValue = CV(CVValueArray)
                            grid(rowCounter, COL_CV).Text = NumberFormatter.FormatToSignificantDigits(cvValue, 4, Nothing)

                        Catch ex As SolratoMathException
                            'the cv value cannot be calculated so it must be NaN, not a number
                            grid(rowCounter, COL_CV).Text = "N/A"
                        End Try

                        calibValueAL.Clear()
                        concentrationAL.Clear()

                    End If

                    If theCalibrationCurve.Included And theCalibrationItem.Included Then
                        calibValueAL.Add(theCalibrationItem.CalcConcB)
                        concentrationAL.Add(calibrationValue)
                    End If
                    rowCounter = rowCounter + 1

                ElseIf theCalibrationCurve.Included And theCalibrationItem.Included Then

                    calibValueAL.Add(theCalibrationItem.CalcConcB)
                    concentrationAL.Add(calibrationValue)

                End If

                rowCounter = rowCounter + 1

                grid.Model.Data.RowCount = grid.Model.Data.RowCount + 1
                grid.ResetVolatileData()

                grid(rowCounter, COL_FILE_NUMBER).Text = theCalibrationItem.FileNumber.ToString(numberFormat)
                grid(rowCounter, COL_CYCLE).Text = theCalibrationItem.CycleNumber.ToString(numberFormat)
                grid(rowCounter, COL_KNOWN_CONC).Text = theCalibrationItem.ConcB.ToString(numberFormat)
                grid(rowCounter, COL_RESPONSE).Text = calibrationValue.ToString(numberFormat)
                If theCalibrationItem.Included Then
                    grid(rowCounter, COL_INCLUDED).Text = "Yes"
                Else
                    grid(rowCounter, COL_INCLUDED).Text = "No"
                End If
                If theCalibrationCurve.Included And theCalibrationItem.Included Then
                    If (Double.IsNaN(theCalibrationItem.CalcConcB)) Then
                        grid(rowCounter, COL_CALC_CONC).Text = "N/A"
                    Else
                        grid(rowCounter, COL_CALC_CONC).Text = theCalibrationItem.CalcConcB.ToString(numberFormat)
                    End If
                End If

                lastvalue = theCalibrationItem.ConcB
                lastIncluded = theCalibrationCurve.Included
                curveIncluded = theCalibrationItem.Included
            Next


            If Not grid.RowCount = 0 Then
                grid.Model.Data.RowCount = grid.Model.Data.RowCount + 1
                grid.ResetVolatileData()
                rowCounter = rowCounter + 1

                If _dataReader.NumberOfResultFiles > 1 Then
                    grid(rowCounter, COL_FILE_NUMBER).Text = "Avg."
                Else
                    grid(rowCounter, COL_CYCLE).Text = "Avg."
                End If

                If lastIncluded And curveIncluded Then
                    lastvalue = CalculateAverage(concentrationAL)
                    If Double.IsNaN(lastvalue) Then
                        grid(rowCounter, COL_RESPONSE).Text = "N/A"
                    Else
                        grid(rowCounter, COL_RESPONSE).Text = lastvalue.ToString(numberFormat)
                    End If
                    lastvalue = CalculateAverage(calibValueAL)
                    If Double.IsNaN(lastvalue) Then
                        grid(rowCounter, COL_CALC_CONC).Text = "N/A"
                    Else
                        grid(rowCounter, COL_CALC_CONC).Text = lastvalue.ToString(numberFormat)
                    End If
                End If
                CVValuesAL = calibValueAL
                Dim CVValueArray As Double() = ArrayListToDouble(CVValuesAL)
                Try
                    cvValue = CV(CVValueArray)
                    grid(rowCounter, COL_CV).Text = NumberFormatter.FormatToSignificantDigits(cvValue, 4, Nothing)

                Catch ex As SolratoMathException
                    grid(rowCounter, COL_CV).Text = "N/A"

                End Try
            End If
        Else
            'The empty calibration grid
            FillGridWithInformationMessage(grid, 2)
        End If
        ' Trims the grid to COL_INCLUDED, so the export has exactly these seven columns.
        grid.ColCount = COL_INCLUDED
        grid.EndUpdate()
        grid.Refresh()

    End Sub

#End Region

#Region "Help"
    ''' <summary>
    ''' Shows a help topic from a ShowSensorgramForm.
    ''' </summary>
    ''' <param name="owner">The owner of the help window.</param>
    ''' <param name="topic">The topic to show.</param>
    Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic)
        ' Help errors are shown in a dialog owned by the given form instead of being raised.
        Try
            Solrato.Help.HelpManager.Instance.ShowHelp( _
                    owner, HelpNavigator.Topic, HelpTopicToString(topic))
        Catch e As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, e)
        End Try
    End Sub
    ''' <summary>
    ''' Translates from helptopic enumeration to a string value
    ''' </summary>
    ''' <param name="topic"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overloads Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
        ' HelpTopic.ShowSensorgram, for example, gives "AffinityInSolution_ShowSensorgram".
        Return "AffinityInSolution_" & topic.ToString
    End Function


#End Region

#Region "AffinityStepUserControl Event Handlers"

    ''' <summary>
    ''' The affinity view's requests reuse the same sensorgram, label and redraw actions as the
    ''' calibration view.
    ''' </summary>
    Private Sub _affinityStepUserControl_ShowSensorgram(ByVal sender As Object, ByVal fileNumber As Integer, ByVal cycleNumber As Integer) Handles _affinityStepUserControl.ShowSensorgram
        ShowSensorgram(fileNumber, cycleNumber)
    End Sub

    Private Sub _affinityStepUserControl_PointLabels(ByVal sender As Object) Handles _affinityStepUserControl.PointLabels
        PointLabels()
    End Sub

    Private Sub _affinityStepUserControl_UpdateCalibrationChart() Handles _affinityStepUserControl.UpdateCalibrationChart
        UpdateCalibrationChart(_concStepUserControl.Chart, _currentCalibrationData)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Used by ResultTabControl
    ''' </summary>
    Friend ReadOnly Property SampleCurve() As SampleCurveItem
        Get
            ' Reads through _currentCalibrationData, so it needs data loaded; OnClose clears it.
            Return _currentCalibrationData.SampleCurve
        End Get
    End Property

#End Region

#Region "On Edit"
    ''' <summary>
    ''' Checks
    ''' 1. If the result file has been changed on edit
    ''' 1.1 If samples before the first calibration point is included add it to the unused sample cycle number list
    ''' </summary>
    ''' <param name="calibrationCurve"></param>
    ''' <param name="sampleCurve"></param>
    ''' <returns>True if changed result file</returns>
    ''' <remarks></remarks>
    Private Function HasResultFileChangedOnEdit(ByVal calibrationCurve As CalibrationCurveItem, ByVal sampleCurve As SampleCurveItem) As Boolean
        ' calibrationCurve must hold at least one point. Only the file of its first point is
        ' examined here; the sample curve then checks its own files. The points are sorted by
        ' concentration, so the first and last cycles of the curve are looked for among them.
        Dim firstCalibrationPoint As CalibrationItem = CType(calibrationCurve.CalibrationItemSet.Item(0), CalibrationItem)
        ' The loop replaces the first item with the points of the lowest and highest cycle
        ' numbers.
        Dim lastCalibrationPoint As CalibrationItem = firstCalibrationPoint
        For Each point As CalibrationItem In calibrationCurve.CalibrationItemSet
            If point.CycleNumberInteger < firstCalibrationPoint.CycleNumberInteger Then firstCalibrationPoint = point
            If point.CycleNumberInteger > lastCalibrationPoint.CycleNumberInteger Then lastCalibrationPoint = point
        Next
        Dim fileNumber As Integer = firstCalibrationPoint.FileNumber
        Dim i As Integer

        ' Check cycles before the first calibration point keywords for sample curve belonging to the current calibration curve
        i = firstCalibrationPoint.CycleNumberInteger - 1
        ' Walks backwards from the cycle before the first point while the cycles are calibration
        ' cycles of the same assay step; an included one would now join the curve, so the file
        ' counts as changed. The walk stops after cycle 1 or at the first cycle of another kind or
        ' step.
        Do While i <> 0
            Dim sampleCycle As CycleItem = _dataReader.GetCycle(fileNumber, i)
            If Not sampleCycle.CycleASP = CycleASP.Calibration OrElse If(sampleCycle.Curves.AnyCurve.GetKeyword(KeywordType.AssayStep)?.Value, "") <> calibrationCurve.AssayStep Then
                Exit Do
            ElseIf sampleCycle.IsIncluded Then
                Return True
            End If
            i -= 1
        Loop

        ' Check cycle by cycle for included/missing calibration points
        For i = firstCalibrationPoint.CycleNumberInteger To lastCalibrationPoint.CycleNumberInteger
            Dim sampleCycle As CycleItem = _dataReader.GetCycle(fileNumber, i)
            Dim calibration As CalibrationItem = calibrationCurve.GetCalibrationPoint(fileNumber, i)
            If calibration Is Nothing And sampleCycle.IsIncluded Then
                Return True
            ElseIf calibration IsNot Nothing And Not sampleCycle.IsIncluded Then
                Return True
            End If
        Next

        ' Check cycle after the last calibration point keywords for sample curve belonging to the current calibration curve
        i = lastCalibrationPoint.CycleNumberInteger + 1
        ' The same walk goes forward after the last point, up to the file's cycle count.
        Do While i <= _dataReader.NumberOfCyclesInResultFile(fileNumber)
            Dim sampleCycle As CycleItem = _dataReader.GetCycle(fileNumber, i)
            If Not sampleCycle.CycleASP = CycleASP.Calibration OrElse If(sampleCycle.Curves.AnyCurve.GetKeyword(KeywordType.AssayStep)?.Value, "") <> calibrationCurve.AssayStep Then
                Exit Do
            ElseIf sampleCycle.IsIncluded Then
                Return True
            End If
            i += 1
        Loop

        ' Check file changes in sample group
        If sampleCurve.HasResultFileChangedOnEdit(_dataReader) Then
            Return True
        End If

        Return False
    End Function
#End Region


End Class
