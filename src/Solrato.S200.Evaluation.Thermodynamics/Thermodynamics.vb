Imports System.Globalization
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato
Imports Solrato.SolratoMath
Imports Solrato.Math.Expression
Imports Solrato.ConfigurationManagement
Imports Solrato.S200.Evaluation
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.Shared.Util
Imports Solrato.S200.SharedModules
Imports Solrato.S200.SharedModules.ExportToExcel
Imports Solrato.S200.SharedModules.Grid
Imports Solrato.S200.SharedModules.Table2ExportXML
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.XmlManagement
Imports AxBchartLib
Imports BchartLib

''' <summary>
''' Evaluation item that imports kinetic and affinity results for one ligand and sample at
''' several temperatures. It fits a van't Hoff line or curve and Eyring association and
''' dissociation lines against 1/T, and stores the derived parameters in _kineticAffinityData.
''' The same instance drives both the Create/Edit dialog and the Result form. The control fields
''' are pointed at whichever of them is current.
''' </summary>
Public Class Thermodynamics
    Inherits EvaluationItemBase

#Region "Declaration"

    '****************************
    '*     FORMS & CONTROLS     *
    '****************************
    Private WithEvents _thermodynamicForm As ThermodynamicsForm
    Private WithEvents _thermodynamicUserControl As ThermodynamicsUserControl
    Private WithEvents _importEvaluationUserControl As ImportEvaluationsUserControl

    Private _thermodynamicResultForm As ThermodynamicsResultForm

    Private WithEvents _overViewUserControl As OverViewUserControl


    '****************************
    '*         GRIDS            *
    '****************************
    Private WithEvents _gridThermoWrapper As GridDataBoundWrapper
    Private WithEvents _gridImportWrapper As GridDataBoundWrapper
    Private WithEvents _gridResultThermoWrapper As GridDataBoundWrapper
    Private WithEvents _gridResultImportWrapper As GridDataBoundWrapper
    Private WithEvents _gridResultOverViewWrapper As GridDataBoundWrapper
    Private WithEvents _gridOverViewWrapper As GridDataBoundWrapper


    '****************************
    '*         EVENTS           *
    '****************************
    Friend Event OnShow(ByVal MDIParent As MdiParentBaseForm)

    Friend Event OnCloseWindow()


    '********************************************
    '*    GLOBALLY USED DATA INSTANCE VARIABLES *
    '********************************************
    Private _theDataSet As DataSet
    ''' <summary>
    ''' Holds the items grouped by ligand and sample, their included flags, the evaluation
    ''' temperature and the derived parameters.
    ''' </summary>
    Private _kineticAffinityData As KineticAffinityData
    ''' <summary>
    ''' Copy taken when Edit starts, restored on Cancel.
    ''' </summary>
    Private _tempkineticAffinityData As KineticAffinityData

    Private _calculatedVantHoffCurveExpression As Expression
    Private _calculatedEyringAssociationCurveExpression As Expression
    Private _calculatedEyringDissociationCurveExpression As Expression

    ''' <summary>
    ''' Filled by the fit methods: 0 is H and 1 is S, and the van't Hoff list also holds Cp at 2
    ''' for the non-linear fit. Empty after a skipped or failed fit.
    ''' </summary>
    Private _calculatedVantHoffParameterValues As New ArrayList
    Private _calculatedEyringAssParameterValues As New ArrayList
    Private _calculatedEyringDissParameterValues As New ArrayList

    ''' <summary>
    ''' R² for linear fits. For the non-linear van't Hoff fit it holds Chi².
    ''' </summary>
    Private _calculatedVantHoffCorrCoefficient As Double
    Private _calculatedEyringAssCorrCoefficient As Double
    Private _calculatedEyringDissCorrCoefficient As Double

    Private _vantHoffStandardErrors As New ArrayList
    Private _eyringAssStandardErrors As New ArrayList
    Private _eyringDissStandardErrors As New ArrayList


    '********************************************
    '*    INSTANCE VARIABLES                    *
    '********************************************
    Private _isPointLabelsIncluded As Boolean = False
    Private _selectedPoint As IbcPointItem
    Private _toolTip As ToolTip

    ' will be set to create or edit in order to determine state for UI controls and eval handling
    Private _evaluationMode As EvaluationMode

    'Is set to true when the evaluation is being loaded 
    Private _programStarts As Boolean

    ''' <summary>
    ''' Configured model names, read from the "Models" configuration section.
    ''' </summary>
    Private _modelNames As New ArrayList

    'In standard situations _fitingIsLinear is always set to true
    'even if the fitting mode changes  to nonLinear. The check
    'for _fitingIsLinear will happen during recalculations of the
    'fitting curve and parameters
    Private _isFittingLinear As Boolean = True

#End Region


    Private Enum Model
        kinetics
        affinity
    End Enum
    ''' <summary>
    ''' kLowerCase rows carry ka and kd with KD derived from them. KD rows carry KD, with ka and
    ''' kd only when known.
    ''' </summary>
    Private Enum KineticConstant
        kLowerCase
        KD
    End Enum
    ''' <summary>
    ''' The first three are the fitted 1/T plots. The last three are the overview plots against
    ''' temperature.
    ''' </summary>
    Private Enum ChartType
        VantHoff
        EyringAssociation
        EyringDissociation
        KA_lower_case
        KD_lower_case
        KD
    End Enum
    ''' <summary>
    ''' Create and Edit run in the modal dialog, and Result runs on the result form.
    ''' </summary>
    Friend Enum EvaluationMode
        Create
        Edit
        Result
    End Enum

#Region "Constants"

    '***************************************
    '*                                     *
    '*           Constants                 *
    '*                                     *
    '***************************************

    Public Const FORMAT_DOUBLE As String = "0.000E+0"
    Private Const _THERMO_DIALOG_TITLE As String = "Thermodynamics"

    Private Const THERMODYNAMICS_PARAMETER_TABLE As String = "Thermodynamics Data Table"
    Private Const IMPORT_TABLE As String = "Import Data Table"
    Private Const NO_DATA_EXISTS As String = "The file does not contain any kinetic or affinity evaluation items."
    Private Const MSG_KA_NOT_VALID As String = vbCrLf & _
        "               Some of the imported evaluations do not have valid ka."
    Private Const MSG_KDLOWERCASE_NOT_VALID As String = vbCrLf & _
        "               Some of the imported evaluations do not have valid kd."
    Private Const MSG_KD_NOT_VALID As String = vbCrLf & _
        "               Some of the imported evaluations do not have valid KDs."
    Private Const MSG_ERROR_CALCULATE_CURVES As String = _
                "The Thermodynamic evaluation failed to calculate curves. Item can not be showed."

    Private Const THERMO_COLUMN_NAME As String = "Parameter Name" 'Column where TPs names stored
    Private Const THERMO_COLUMN_VALUE As String = "Parameter Value" 'Column where TPs values stored
    Private Const THERMO_COLUMN_SE As String = "SE"
    Private Const THERMO_COLUMN_TV As String = "T-value"

    ''' <summary>
    ''' Grid row of ΔCp°. These grid row indexes run one ahead of the DataTable row order from
    ''' AddRowsToDataTable, where ΔCp° is the fifth row. The separator rows 6 and 12 below
    ''' follow the same offset.
    ''' </summary>
    Private Const THERMO_ROW_CP As Integer = 5


    'Table columns
    Friend Const IMPORT_COLUMN_IMPORT As String = "Import"
    Friend Const IMPORT_COLUMN_EVALUATION As String = "Evaluation"
    Friend Const IMPORT_COLUMN_TEMPERATURE As String = "Temperature"
    Friend Const IMPORT_COLUMN_MODEL As String = "Model"
    Friend Const IMPORT_COLUMN_MODEL_NUMBER As String = "Model Number"
    Friend Const IMPORT_COLUMN_EVAL_ITEM_NO As String = "Evaluation Item No"
    Friend Const IMPORT_COLUMN_DESCRIPTION As String = "Description"
    Friend Const IMPORT_COLUMN_KD As String = "KD"
    Friend Const IMPORT_COLUMN_KA_LOWERCASE As String = "ka"
    Friend Const IMPORT_COLUMN_KD_LOWERCASE As String = "kd"

    'Import Table header texts
    Friend Const UNIT_KA_LOWERCASE As String = "(1/Ms)"
    Friend Const UNIT_KD_LOWERCASE As String = "(1/s)"
    Friend Const UNIT_KD As String = "(M)"
    Friend Const UNIT_TEMPERATURE As String = "(°C)"

    'Factors for linear fitting of the vant Hoff data
    Friend Const UNIT_SLOPE_VANT_HOFF As String = "(MK)"
    Friend Const UNIT_SLOPE_EYRING_ASSOCIATION As String = "(1/(Ms))"
    Friend Const UNIT_SLOPE_EYRING_DISSOCIATION As String = "(1/s)"

    Friend Const UNIT_INTERCEPT_VANT_HOFF As String = "(M)"
    Friend Const UNIT_INTERCEPT_EYRING_ASSOCIATION As String = "(1/(MsK))"
    Friend Const UNIT_INTERCEPT_EYRING_DISSOCIATION As String = "(1/(sK))"

    Private Const MODEL_11KINETICS_STEADYSTATE As String = "1:1 kinetics/steady state affinity"
    Private Const MODEL_ALL As String = "All"

    'SortedLists
    Private Const SYSTEM_TYPE_STRING As String = "System.String"
    Private Const SYSTEM_TYPE_DOUBLE As String = "System.Double"

    'constants for Grid formatting
    Private Const COL_FIRST As Integer = 0
    Private Const HEIGHT_FIRST_HEADER As Integer = 27
    Private Const DEFAULT_COLUMN_WIDTH As Integer = 80

    'Markers for eval items that are only included in import table
    Private Const MARKER_STYLE_INCLUDED As psMarkerStyle = psMarkerStyle.psRING2
    Private Const MARKER_STYLE_EXCLUDED As psMarkerStyle = psMarkerStyle.psASTERISK
    Private Const SEPARATOR As String = ":"
    'Plot names
    Private Const PLOT_NAME_VANT_HOFF As String = "van't Hoff Plot"
    Private Const PLOT_NAME_EYRING_ASSOCIATION As String = "Eyring Association Plot"
    Private Const PLOT_NAME_EYRING_DISSOCIATION As String = "Eyring Dissociation Plot"

    Private Const THERMO_GRID_NO_OF_ROWS As Integer = 11

    'default temperature for pure evaluation data
    Private Const DEFAULT_EVAL_TEMPERATURE As Double = 25.0

    'Commands implemented in Thermodynamic user control
    'Chart Custom Menu Commands
    Private Const MENU_EXCLUDEPOINT_INDEX As Integer = 10
    Private Const MENU_EXCLUDEPOINT_TEXT As String = "Exclude Point"
    Private Const MENU_INCLUDEPOINT_INDEX As Integer = 11
    Private Const MENU_INCLUDEPOINT_TEXT As String = "Include Point"
    Private Const MENU_SEPARATOR1_INDEX As Integer = 12
    Private Const MENU_POINT_LABELS_INDEX As Integer = 13
    Private Const MENU_POINT_LABELS_TEXT As String = "Labels"

    'Minimal number of point for linear fitting
    Private Const MINIMUM_OF_LINEAR_FITTING As Integer = 2
    'Minimal number of point for non-linear fitting
    Private Const MINIMUM_OF_NON_LINEAR_FITTING As Integer = 4

    'List of Thermodynamic Parameter names with units (see CSS-6376)
    'vHoff names
    Private Const THERMO_VANTHOFF_ENTROPY As String = "ΔS°"
    Private Const THERMO_VANTHOFF_ENTHALPY As String = "ΔH°"
    Private Const THERMO_VANTHOFF_FREEENERGY As String = "ΔG°"
    Private Const THERMO_VANTHOFF_TS As String = "TΔS°"
    Private Const THERMO_VANTHOFF_CP As String = "ΔCp°"

    'EyringAssociation names
    Private Const THERMO_EYRING_ASS_ENTROPY As String = "ΔS°‡ ass."
    Private Const THERMO_EYRING_ASS_ENTHALPY As String = "ΔH°‡ ass."
    Private Const THERMO_EYRING_ASS_FREEENERGY As String = "ΔG°‡ ass."
    Private Const THERMO_EYRING_ASS_ACTIVATION_ENERGY As String = "Ea ass."
    Private Const THERMO_EYRING_ASS_TS As String = "TΔS°‡ ass."


    'EyringDissociation names
    Private Const THERMO_EYRING_DISS_ENTROPY As String = "ΔS°‡ diss."
    Private Const THERMO_EYRING_DISS_ENTHALPY As String = "ΔH°‡ diss."
    Private Const THERMO_EYRING_DISS_FREEENERGY As String = "ΔG°‡ diss."
    Private Const THERMO_EYRING_DISS_ACTIVATION_ENERGY As String = "Ea diss."
    Private Const THERMO_EYRING_DISS_TS As String = "TΔS°‡ diss."

    'Format string to create a greek delta character
    Private Const RTF_FORMAT As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}{\f1\froman\fprq2\fcharset2 Symbol;}}\viewkind4\uc1\pard\lang1053\f0\fs20 $(BeforeDelata)\lang1033$(Delta)\f0 $(AfterDelta)}"

    Private Const RTF_DELTA_FORMAT As String = "\f1 D"

    Private Const REPLACE_BEFORE_DELTA As String = "$(BeforeDelata)"
    Private Const REPLACE_DELTA As String = "$(Delta)"
    Private Const REPLACE_AFTER_DELTA As String = "$(AfterDelta)"

    'Units of the parameter values
    Private Const KILO_J_PER_MOL As String = "kJ/mol"
    Private Const J_PER_KELVIN_PER_MOL As String = "J/(K*mol)"
    Private Const KILO_J_PER_KELVIN_PER_MOL As String = "kJ/(K*mol)"

    'Correction for Kelvin to Celsius temperature conversion
    Private Const CELCIUS_CORRECTION As Double = 273.15

    'XML sections
    Private Const THERMODYNAMICS_XML_SECTION As String = "Thermodynamics"
    Private Const EVAL_ITEM_NAME_XML_NODE As String = "Name"
    Private Const LIGAND_XML_NODE As String = "Ligand"
    Private Const SAMPLE_XML_NODE As String = "Sample"
    Private Const MODEL_XML_NODE As String = "Model"
    Private Const EVAL_TEMPERATURE_XML_SECTION As String = "EvaluationTemperature"
    Private Const IS_VANT_HOFF_FITTING_LINEAR_XML_SECTION As String = "IsVantHoffFittingLinear"
    Private Const EXCLUDED_POINT_SECTION As String = "ExcludedPointSection"
    Private Const IMPORT_TABLE_XML_SECTION As String = "ImportTable"
    Private Const INCLUDED_POINT_XML_NODE As String = "IncludedPoint"
    'row XML section will be followed by the row number e.g. ROW_XML_SECTION & rownumber
    Private Const ROW_XML_SECTION As String = "RowSection"
    'Excluded point XML section
    Private Const KINETIC_AFFINITY_ITEM_KEY_XML_NODE As String = "KineticAffinityItemKey"
    Private Const KINETIC_AFFINITY_ITEM_NAME_XML_NODE As String = "KineticAffinityItemName"

    Private Const TEMPERATURE_XML_NODE As String = "Temperature"
    Private Const MODEL_NAME_XML_NODE As String = "ModelName"
    Private Const MODEL_NUMBER_XML_NODE As String = "ModelNumber"
    Private Const DESCRIPTION_XML_NODE As String = "Description"
    Private Const KA_XML_NODE As String = "ka"
    Private Const KD_LOWERCASE_XML_NODE As String = "kd"
    Private Const KD_XML_NODE As String = "KD"
    Private Const EVAL_ITEM_NUMBER_NODE As String = "EvaluationItemNumber"

    ' Tool tip related constants
    Private Const TOOLTIP_AUTO_POP_DELAY As Integer = 5000
    Private Const TOOLTIP_INITIAL_DELAY As Integer = 1000
    Private Const TOOLTIP_RESHOW_DELAY As Integer = 500

    ''' <summary>
    ''' Grid rows of the two blank rows that AddRowsToDataTable inserts after the van't Hoff and
    ''' Eyring association blocks. They are shrunk to SEPARATOR_ROW_HEIGTH.
    ''' </summary>
    Private Const FIRST_ROW_SEPARATOR As Integer = 6
    Private Const SECOND_ROW_SEPARATOR As Integer = 12
    Private Const SEPARATOR_ROW_HEIGTH As Integer = 1

#End Region

#Region "Constructor/Distructor"

#End Region


#Region "Initialization"

    ''' <summary>
    ''' Check if there are enough data available to perform an estimation/fitting. Also calculate and set all values 
    ''' that depend on the chosen model and data.
    ''' </summary>
    ''' <param name="evalMode"></param>
    ''' <param name="openFile"></param>
    ''' <returns>True if initialization succeed, false otherwise.</returns>
    Private Function InitiateControls(ByVal evalMode As EvaluationMode, ByVal openFile As Boolean) As Boolean
        'for non Result forms the legend is off
        InitChart(evalMode, _thermodynamicUserControl.VantHoffChart)
        InitChart(evalMode, _thermodynamicUserControl.EyringAssociationChart)
        InitChart(evalMode, _thermodynamicUserControl.EyringDisChart, False)
        InitChart(evalMode, _overViewUserControl.KaChart, True)
        InitChart(evalMode, _overViewUserControl.KdChart, True)
        InitChart(evalMode, _overViewUserControl.KbigDChart, True)

        ' Fails when no evaluation matches the selected ligand, sample and model. OnCreate
        ' then cancels.
        If Not UpdateImportGrid(openFile) Then
            Util.EvalMessageBox(NO_DATA_EXISTS, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If evalMode <> EvaluationMode.Result Then
            'Sets the status of the import table
            SetStatusOfNextButton()
        End If
        InitiateTemperatureControl(evalMode)

        InitiateFittingFunctionControl(evalMode)

        Return True
    End Function

    Private Sub InitiateTemperatureControl(ByVal evalMode As EvaluationMode)
        If evalMode = EvaluationMode.Create Then
            ' New evaluations start at 25 °C. Edit and Result show the stored evaluation
            ' temperature.
            _thermodynamicUserControl.CalculationTemperature = DEFAULT_EVAL_TEMPERATURE
        Else
            _thermodynamicUserControl.CalculationTemperature = _kineticAffinityData.EvaluationTemperature
        End If
    End Sub

    Private Sub InitiateFittingFunctionControl(ByVal evalMode As EvaluationMode)
        ' Combo-box index 0 is the linear fit and index 1 is the non-linear fit. Setting it
        ' raises the fitting event, which only records the mode while _programStarts is True.
        If evalMode = EvaluationMode.Create Or evalMode = EvaluationMode.Edit Then
            If _isFittingLinear Then
                _thermodynamicUserControl._vantHoffFittingFunctionComboBox.SelectedIndex = 0
            Else
                _thermodynamicUserControl._vantHoffFittingFunctionComboBox.SelectedIndex = 1
            End If
        ElseIf evalMode = EvaluationMode.Result Then
            If _isFittingLinear Then
                _thermodynamicUserControl._vantHoffFittingFunctionLabel.Text = "Linear"
            Else
                _thermodynamicUserControl._vantHoffFittingFunctionLabel.Text = "Non-linear"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Load the data into the overview grid for the thermodynamic result form
    ''' </summary>
    ''' <param name="evalMode">Create, Edit or Result mode</param>
    ''' <remarks></remarks>
    Private Sub UpdateOverViewGrid(ByVal evalMode As EvaluationMode)
        Dim contextMenu As New ContextMenu

        'Update the Parameter table only for the non Result mode
        If evalMode <> EvaluationMode.Result Then
            Dim tempDataTable As DataTable

            tempDataTable = _theDataSet.Tables(IMPORT_TABLE).Clone
            tempDataTable.TableName = "test"


            ' Matches the text "True" stored in the String-typed Import column.
            Dim rows As DataRow() = _theDataSet.Tables(IMPORT_TABLE).Select(IMPORT_COLUMN_IMPORT & "= '" & Boolean.TrueString & "'")


            'add all rows to table from the new dataset
            For Each row As DataRow In rows
                tempDataTable.ImportRow(row)
            Next


            _gridOverViewWrapper = New GridDataBoundWrapper(_overViewUserControl.ParameterGrid)

            With _gridOverViewWrapper

                .BeginUpdate()
                _overViewUserControl.Init(_gridOverViewWrapper, _evaluationMode)

                .SetDataSource(tempDataTable)

                .AddCopyPasteMenu(contextMenu, True)

                _gridOverViewWrapper.SortAscending(TEMPERATURE_XML_NODE)
                .EndUpdate()
            End With

        End If
    End Sub

    ''' <summary>
    ''' Load the data into the grid for the thermodynamic result form
    ''' </summary>
    ''' <param name="evalMode">Create, Edit or Result mode</param>
    ''' <remarks></remarks>
    Private Function UpdateThermodynamicParameterGrid(ByVal evalMode As EvaluationMode) As Boolean
        Dim contextMenu As New ContextMenu

        _gridThermoWrapper = New GridDataBoundWrapper(_thermodynamicUserControl.ParameterGrid)
        Dim imported As Boolean = LoadDataSet(THERMODYNAMICS_PARAMETER_TABLE)

        With _gridThermoWrapper

            ' Binding and formatting happen only once per wrapper. Row visibility and
            ' separator heights are applied on every call.
            If .GetDataSource Is Nothing Then
                .BeginUpdate()
                _thermodynamicUserControl.Init(_gridThermoWrapper, evalMode)

                .SetDataSource(_theDataSet.Tables(THERMODYNAMICS_PARAMETER_TABLE))


                FormatThermoTable(_gridThermoWrapper)

                .AddCopyPasteMenu(contextMenu, True)
                .EndUpdate()
            End If

            ' The ΔCp° row is hidden for the linear fit, which produces no Cp.
            If _isFittingLinear Then
                _thermodynamicUserControl.ParameterGrid.Model.Rows.Hidden(THERMO_ROW_CP) = True
            Else
                _thermodynamicUserControl.ParameterGrid.Model.Rows.Hidden(THERMO_ROW_CP) = False
            End If
            .SetRowHeight(SEPARATOR_ROW_HEIGTH, FIRST_ROW_SEPARATOR)
            .SetRowHeight(SEPARATOR_ROW_HEIGTH, SECOND_ROW_SEPARATOR)
        End With

        Return imported
    End Function

    ''' <summary>
    ''' Load the data into the import-grid
    ''' </summary>
    ''' <param name="openFile">Value True if a file is being opened, false for Create and Edit state</param>
    ''' <remarks></remarks>
    Private Function UpdateImportGrid(ByVal openFile As Boolean) As Boolean
        Dim contextMenu As New ContextMenu

        Dim imported As Boolean

        ' The Result form and the dialog have separate import grids, so the wrapper is rebuilt
        ' on whichever one is current.
        If _evaluationMode = EvaluationMode.Result Then


            _gridResultImportWrapper = Nothing
            _gridResultImportWrapper = New GridDataBoundWrapper(_thermodynamicResultForm._importEvaluationsUserControl.ImportGrid)

            With _gridResultImportWrapper
                .BeginUpdate()
                'Fill the grid only if a new file is imported or a file is opened 
                If Not openFile Then
                    imported = LoadDataSet(IMPORT_TABLE)
                Else
                    ' A file that was just opened already filled the table from the saved
                    ' rows, so it is not rebuilt from the shared data.
                    imported = True
                End If
                .SetDataSource(_theDataSet.Tables(IMPORT_TABLE))


                If imported Then
                    .AddCopyPasteMenu(contextMenu, True)
                    If _evaluationMode <> Thermodynamics.EvaluationMode.Result Then
                        .SetCheckBoxInColumn(IMPORT_COLUMN_IMPORT)
                        .RefreshGrid()
                    End If


                    ' After a reload every row is unticked. Edit then ticks exactly the rows
                    ' whose items are in the current data.
                    If _evaluationMode = EvaluationMode.Edit Then
                        SetStatusOfImportColumnInImportTable()
                    End If

                    _gridResultImportWrapper.SortAscending(TEMPERATURE_XML_NODE)
                End If
                .EndUpdate()
            End With
        Else

            _gridImportWrapper = Nothing


            _gridImportWrapper = New GridDataBoundWrapper(_thermodynamicForm._importEvaluationsUserControl.ImportGrid)

            With _gridImportWrapper

                .BeginUpdate()
                'Fill the grid only if a new file is imported or a file is opened 
                If Not openFile Then
                    imported = LoadDataSet(IMPORT_TABLE)
                Else
                    imported = True
                End If
                .SetDataSource(_theDataSet.Tables(IMPORT_TABLE))


                If imported Then
                    .AddCopyPasteMenu(contextMenu, True)
                    If _evaluationMode <> Thermodynamics.EvaluationMode.Result Then
                        .SetCheckBoxInColumn(IMPORT_COLUMN_IMPORT)
                        .RefreshGrid()
                    End If


                    If _evaluationMode = EvaluationMode.Edit Then
                        SetStatusOfImportColumnInImportTable()
                    End If

                    _gridImportWrapper.SortAscending(TEMPERATURE_XML_NODE)
                End If
                .EndUpdate()
            End With
        End If
        Return imported
    End Function

    Private Sub InitChart(ByVal evalMode As EvaluationMode, ByVal chart As AxBchart, Optional ByVal overviewChart As Boolean = False)
        With chart
            .AllowPopupMenu = True

            'Grid lines (horizontal)
            .DlgGridlines = 1

            'Labels (no labels are drawn by default)
            .DlgLabels = 0

            'Legend ( there is only one choice)
            If overviewChart Then
                .DlgLegend = 0
            Else
                .DlgLegend = 1
            End If


            ' Add custom menu items
            .CustomMenuClear()
            ' Point commands and the labels switch are offered only in the dialogs, not on the
            ' Result form.
            If evalMode <> EvaluationMode.Result Then
                .CustomMenuAdd(MENU_EXCLUDEPOINT_TEXT, MENU_EXCLUDEPOINT_INDEX, False)
                .CustomMenuAdd(MENU_INCLUDEPOINT_TEXT, MENU_INCLUDEPOINT_INDEX, False)
                .CustomMenuAdd("-", MENU_SEPARATOR1_INDEX, False)
                .CustomMenuAdd(MENU_POINT_LABELS_TEXT, MENU_POINT_LABELS_INDEX, False)

                'Sets the status of the check box
                SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, _isPointLabelsIncluded, chart)
            End If
        End With

        BChart5Util.BChartRescaleInitialize(chart)
        'Rescale and keep chart area
        chart.DlgScale = 3

        ' Each call creates a new ToolTip, so after initialisation the field refers to the
        ' last one.
        _toolTip = New ToolTip
        _toolTip.AutoPopDelay = TOOLTIP_AUTO_POP_DELAY
        _toolTip.InitialDelay = TOOLTIP_INITIAL_DELAY
        _toolTip.ReshowDelay = TOOLTIP_RESHOW_DELAY

    End Sub

#End Region

#Region "Data Importing, Add & Verify methods"

    ''' <summary>
    '''   Gathers the data from the Import side of the KineticAffinity User Control and
    '''   packs it.  tmpKineticAffinityData is defined within the
    '''   kineticAffinity interface so that this routine can place the packed data collection.
    '''   for each eval item in the collection, it will create a KineticAffinityItem object.
    '''   Each object stores the evaluation item's name, temperature, model name, and its 
    '''   ka & kd values or  KD.  Each model will have a collection of KineticAffinityItem
    '''   objects and the collection and be identified by a key:  (Model Name, Model Number)
    '''   So... to access the collection for model "kinetics #2", one would use the tuple
    '''   key..  (kinetics, 2)
    ''' </summary>
    ''' <param name="oldAnalysisIsOpened">
    '''    Although, Within KineticAffinityData, the same names exist for the instance variables
    '''    that are used to refer to the import side objects (ligand, sample, and model), it is not 
    '''    intuitive enough to grab those variables to gather the information that will identify 
    '''    the collection that the data will be stored in.  Rather, this routine will grab the
    '''    Ligand and Sample name directly off of the ImportEvaluationsUserControl object, where
    '''    they are the most recent and thus reflect the way the data is currently displayed
    '''    in the import grid.
    ''' </param>
    Private Sub ImportData(Optional ByVal oldAnalysisIsOpened As Boolean = False)
        Dim theTable As DataTable

        Dim evalItemName As String
        Dim temperature As String
        Dim modelName As String
        Dim modelNumber As String
        Dim KaLowerCase As String
        Dim KdLowerCase As String
        Dim KD As String
        Dim theKineticAffinityItem As KineticAffinityItem
        Dim theKineticAffinityItemCollection As KineticAffinityItemCollection = Nothing

        Dim evaluationItemIndex As String

        Dim rowIndex As Integer
        Dim currentRow As DataRow

        Dim evalItemKey As String


        theTable = _theDataSet.Tables(IMPORT_TABLE)


        Dim pointsToBeIncluded As List(Of String) = New List(Of String)
        Dim groupKey As LigandSampleKey

        'find out which points had been excluded before
        If _evaluationMode = EvaluationMode.Edit Then

            ' In Edit mode this still reads the previous data object. Its excluded keys must
            ' be collected here because the object is replaced just below. pointsToBeIncluded
            ' holds the excluded keys.
            groupKey = New LigandSampleKey(_kineticAffinityData.Ligand, _kineticAffinityData.Sample)

            For Each kaKey As String In _kineticAffinityData.KineticAffinityGroupCollection(groupKey).KineticAffinityItemSet.Keys

                Dim kAffinityGrp As KineticAffinityItem = _kineticAffinityData.KineticAffinityGroupCollection(groupKey).KineticAffinityItemSet.Item(kaKey)

                If kAffinityGrp IsNot Nothing AndAlso Not kAffinityGrp.Included Then
                    pointsToBeIncluded.Add(kaKey)
                End If
            Next

        End If

        Dim ligandName As String
        Dim analyteName As String


        'use radio button to select the correct kinetic/affinity data
        If oldAnalysisIsOpened Then
            ligandName = _kineticAffinityData.Ligand
            analyteName = _kineticAffinityData.Sample
        Else
            ' A new data object is built from the ticked rows. Items therefore come back
            ' included, and the Edit block at the end restores the exclusions.
            _kineticAffinityData = New KineticAffinityData

            ligandName = _importEvaluationUserControl.SelectedLigand
            analyteName = _importEvaluationUserControl.SampleComboBox.Text

            _kineticAffinityData.Ligand = _importEvaluationUserControl.SelectedLigand
            _kineticAffinityData.Sample = _importEvaluationUserControl.SampleComboBox.Text
            _kineticAffinityData.Model = _importEvaluationUserControl.ModelComboBox.Text
        End If


        For rowIndex = 0 To theTable.Rows.Count - 1

            currentRow = theTable.Rows(rowIndex)

            ' The Import column is typed String, so Boolean values written to it are stored as
            ' "True" or "False". Rows are compared as text, ignoring case.
            If String.Equals(currentRow.Item(IMPORT_COLUMN_IMPORT).ToString(), "True", StringComparison.InvariantCultureIgnoreCase) Then

                evalItemName = currentRow.Item(IMPORT_COLUMN_EVALUATION).ToString
                temperature = currentRow.Item(TEMPERATURE_XML_NODE).ToString
                modelName = currentRow.Item(IMPORT_COLUMN_MODEL).ToString
                modelNumber = currentRow.Item(IMPORT_COLUMN_MODEL_NUMBER).ToString
                KaLowerCase = currentRow.Item(IMPORT_COLUMN_KA_LOWERCASE).ToString
                KdLowerCase = currentRow.Item(IMPORT_COLUMN_KD_LOWERCASE).ToString
                KD = currentRow.Item(IMPORT_COLUMN_KD).ToString
                evaluationItemIndex = currentRow.Item(IMPORT_COLUMN_EVAL_ITEM_NO).ToString


                If KaLowerCase = "" Then KaLowerCase = Double.NaN
                If KdLowerCase = "" Then KdLowerCase = Double.NaN
                If KD = "" Then KD = Double.NaN
                If temperature = "" Then temperature = Double.NaN

                ' Item key layout is name:modelNumber:itemNumber. The same layout is rebuilt
                ' from chart point tags, from import table rows and in EvalItemIsIncluded, and
                ' it is what SaveSettings writes for excluded points. Any change must be made
                ' in all of those places.
                evalItemKey = evalItemName & SEPARATOR & modelNumber & SEPARATOR & evaluationItemIndex
                theKineticAffinityItem = New KineticAffinityItem(evalItemName, _
                                                                    CDbl(temperature), _
                                                                    modelName, _
                                                                    CInt(modelNumber), _
                                                                    Description, _
                                                                    CDbl(KaLowerCase), _
                                                                    CDbl(KdLowerCase), _
                                                                    CDbl(KD), _
                                                                    CInt(evaluationItemIndex) _
                                                                    )

                'Create a tooltip after the creation of the item
                theKineticAffinityItem.ToolTipText = theKineticAffinityItem.EvaluationItemName & "; " & _
                                                        theKineticAffinityItem.Temperature & "°C; " & _
                                                        theKineticAffinityItem.ModelName & ";  ka: " & _
                                                        theKineticAffinityItem.Ka.ToString(FORMAT_DOUBLE) & _
                                                        ";  kd: " & _
                                                        theKineticAffinityItem.KdLowerCase.ToString(FORMAT_DOUBLE) & _
                                                        ";  KD: " & _
                                                        theKineticAffinityItem.KD.ToString(FORMAT_DOUBLE)

                AddKineticAffinityData(_kineticAffinityData.KineticAffinityGroupCollection, _
                                       ligandName, _
                                       analyteName, _
                                          theKineticAffinityItem, _
                                          evalItemKey, _
                                          theKineticAffinityItemCollection, _
                                          _kineticAffinityData)

            End If

        Next

        'set back to excluded status 
        If _evaluationMode = EvaluationMode.Edit Then

            groupKey = New LigandSampleKey(_kineticAffinityData.Ligand, _kineticAffinityData.Sample)
            Dim itemCollection As KineticAffinityItemCollection = _kineticAffinityData.KineticAffinityGroupCollection(groupKey)

            For Each kaKey As String In pointsToBeIncluded
                If itemCollection.KineticAffinityItemSet.ContainsKey(kaKey) Then
                    ' Re-exclusion uses the current included count, so points go back to
                    ' excluded one at a time only while the fit minimum still holds. Example:
                    ' linear with 3 included and two old excluded keys re-excludes the first
                    ' (3 to 2) and leaves the second included.
                    If IsNothing(CanPointBeExcluded(groupKey.LigandName, groupKey.SampleName)) Then
                        CType(itemCollection.KineticAffinityItemSet.Item(kaKey), KineticAffinityItem).Included = False
                    End If
                End If
            Next
        End If

    End Sub

    Private Sub AddEvaluationTemperature()
        _kineticAffinityData.EvaluationTemperature = _thermodynamicUserControl.CalculationTemperature
    End Sub

    Private Sub AddKineticAffinityData(ByVal theCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection), _
                                       ByRef ligandName As String, _
                                       ByRef analyteName As String, _
                                       ByVal theKineticAffinityItem As KineticAffinityItem, _
                                       ByVal key As String, _
                                       ByVal theKineticAffinityItemCollection As KineticAffinityItemCollection, _
                                       ByVal theKineticAffinityData As KineticAffinityData)

        Try
            Dim groupKey As LigandSampleKey = New LigandSampleKey(ligandName, analyteName)
            If theCollection.ContainsKey(groupKey) Then
                theCollection(groupKey).AddKineticAffinityItem(key, theKineticAffinityItem)
            Else
                theKineticAffinityItemCollection = New KineticAffinityItemCollection
                theKineticAffinityItemCollection.AddKineticAffinityItem(key, theKineticAffinityItem)
                theKineticAffinityData.AddKineticAffinityGroup(groupKey, theKineticAffinityItemCollection)
            End If
        Catch ex As Exception
            EvalMessageBox("Thermodynamics: AddCollectionGroupToDataObject: " & ex.StackTrace, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Verifies if there are valid data in the import table
    ''' </summary>
    ''' <returns>True if there are data within the table, otherwise false</returns>
    Private Function VerifyData() As Boolean

        Dim theTable As DataTable

        Dim rowIndex As Integer
        Dim currentRow As DataRow
        Dim currentTemp As String
        Dim previousTemp As String = ""

        'Start processing the _theDataSet.Tables(IMPORT_TABLE) ****************************
        theTable = _theDataSet.Tables(IMPORT_TABLE)

        For rowIndex = 0 To theTable.Rows.Count - 1


            currentRow = theTable.Rows(rowIndex)

            If String.Equals(currentRow.Item(IMPORT_COLUMN_IMPORT).ToString(), "True", StringComparison.InvariantCultureIgnoreCase) Then


                currentTemp = currentRow.Item(TEMPERATURE_XML_NODE).ToString

                ' Returns True as soon as two ticked rows in a row have different
                ' temperatures. Example: 25, 25, 30 is enough. A ticked row with an empty
                ' temperature resets the comparison, so 25, empty, 30 is not enough.
                If previousTemp.Trim <> "" And currentTemp.Trim <> "" _
                   AndAlso currentTemp.ToUpper <> previousTemp.ToUpper Then
                    Return True
                Else
                    previousTemp = currentTemp
                End If

            End If

        Next


        Return False

    End Function

#End Region


#Region "Table & Dataset loading methods"

    Private Sub LoadLigandField(ByVal evalMode As EvaluationMode)

        'Set the label field in the Result mode
        If evalMode = EvaluationMode.Result Then

            'Set Ligand in the Ligand comboBox, for instance a ligand loaded from a saved file
            If Not _importEvaluationUserControl.ContainsLigand(_kineticAffinityData.Ligand) Then
                _importEvaluationUserControl.AddLigand(_kineticAffinityData.Ligand)
            End If
            _importEvaluationUserControl.SelectedLigand = _kineticAffinityData.Ligand
        Else

            'Read the EvaluationData XML results file to the evaluation items
            'create the import file
            Dim evalItemData As New EvaluationItemData
            Dim results As Solrato.XmlManagement.XmlSection
            Dim ligandName As String

            'Fill the EvaluationItems with Evaluation and model information
            evalItemData.CreateThermodynamicQuery()
            _evaluationManager.GetSharedData(evalItemData)
            results = evalItemData.Results

            If Not results Is Nothing AndAlso results.HasChildNodes Then

                For Each ligandNode As System.Xml.XmlNode In results.GetChildNodes
                    Dim ligandSection As New Solrato.XmlManagement.XmlSection(ligandNode)

                    'Read the ligandName Field
                    ligandName = (New Solrato.XmlManagement.XmlSection(ligandSection.GetNode("LigandName"))).GetString()

                    'Set Ligand as item in Ligand comboBox
                    If Not _importEvaluationUserControl.ContainsLigand(ligandName) Then
                        _importEvaluationUserControl.AddLigand(ligandName)
                    End If
                Next

                ' Create selects the first ligand. Edit reselects the one stored with the
                ' evaluation.
                If evalMode = EvaluationMode.Create Then
                    'Set first ligand in comboBox as selected Ligand
                    _importEvaluationUserControl.SelectFirstLigand()
                ElseIf evalMode = EvaluationMode.Edit Then
                    _importEvaluationUserControl.SelectedLigand = _kineticAffinityData.Ligand
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the Sample field with data depending on the EvaluationMode
    ''' </summary>
    ''' <param name="evalMode">Create, Edit or Result mode</param>
    Private Sub LoadSampleField(ByVal evalMode As EvaluationMode)

        'Remove all items from comboBox
        _importEvaluationUserControl.SampleComboBox.Items.Clear()

        'Set the label field in the Result mode
        If evalMode = EvaluationMode.Result Then

            'Load Label
            _importEvaluationUserControl.SampleFieldResultModeLabel.Text = _kineticAffinityData.Sample

            'Set Sample as item in Analayte comboBox
            If Not _importEvaluationUserControl.SampleComboBox.Items.Contains(_kineticAffinityData.Sample) Then
                _importEvaluationUserControl.SampleComboBox.Items.Add(_kineticAffinityData.Sample)
            End If
            _importEvaluationUserControl.SampleComboBox.Text = _kineticAffinityData.Sample
        Else

            'Read the EvaluationData XML results file and fill the EvaluationItems with information about the evaluations
            Dim evalItemData As New EvaluationItemData
            Dim results As Solrato.XmlManagement.XmlSection

            evalItemData.CreateThermodynamicQuery()
            _evaluationManager.GetSharedData(evalItemData)
            results = evalItemData.Results

            ' Create mode then selects the first sample, so the selected ligand must have at
            ' least one sample in the shared data.
            If Not results Is Nothing AndAlso results.HasChildNodes Then

                For Each ligandNode As System.Xml.XmlNode In results.GetChildNodes
                    Dim ligandSection As New Solrato.XmlManagement.XmlSection(ligandNode)

                    'read out Ligand name and Sample name
                    Dim ligandName As String = (New Solrato.XmlManagement.XmlSection(ligandSection.GetNode("LigandName"))).GetString()
                    Dim sampleName As String = (New Solrato.XmlManagement.XmlSection(ligandSection.GetNode("SampleName"))).GetString()


                    If _importEvaluationUserControl.SelectedLigand = ligandName Then

                        'Set Sample as item in Analayte comboBox
                        If Not _importEvaluationUserControl.SampleComboBox.Items.Contains(sampleName) Then
                            _importEvaluationUserControl.SampleComboBox.Items.Add(sampleName)
                        End If
                    End If
                Next

                'Select first Item
                If evalMode = EvaluationMode.Create Then
                    ' In create mode make first item selected
                    _importEvaluationUserControl.SampleComboBox.SelectedItem = _
                                         _importEvaluationUserControl.SampleComboBox.Items(0)
                ElseIf evalMode = EvaluationMode.Edit Then
                    Dim sampleIndex As Integer = _importEvaluationUserControl.SampleComboBox.Items.IndexOf(_kineticAffinityData.Sample)
                    _importEvaluationUserControl.SampleComboBox.SelectedItem = _
                        _importEvaluationUserControl.SampleComboBox.Items(sampleIndex)
                End If
            End If
        End If
    End Sub

    Private Sub LoadModelNames()
        Dim modelCollection As XmlSection = CType(ConfigurationManager.Instance.GetSection("Models"), XmlSection)
        Dim modelSection As XmlSection


        'Fill the arraylist named Modelnames with conficuration models/names  
        If Not modelCollection Is Nothing Then
            ' Each call appends again, so the list repeats entries. It is read only at indexes
            ' 0 and 1 and by membership tests, which repeats do not change.
            For Each childModelNode As System.Xml.XmlNode In modelCollection.GetChildNodes
                modelSection = New XmlSection(childModelNode)

                _modelNames.Add(modelSection.GetSection(EVAL_ITEM_NAME_XML_NODE).GetString)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Load the Model field depending on the EvaluationMode
    ''' </summary>
    ''' <param name="evalMode">Create, Edit or Result mode</param>
    Private Sub LoadModelField(ByVal evalMode As EvaluationMode)

        Dim evalData As EvaluationItemData
        Dim results As Solrato.XmlManagement.XmlSection
        Dim ligandNode As System.Xml.XmlNode
        Dim selectedLigandNode As Solrato.XmlManagement.XmlSection

        Dim modelNode As System.Xml.XmlNode
        Dim fitsSection As Solrato.XmlManagement.XmlSection
        Dim modelSection As Solrato.XmlManagement.XmlSection

        Dim ligandName As String
        Dim sampleName As String
        Dim modelName As String

        Dim existModel11Kinetics_steadystate As Boolean = False
        Dim existModelAll As Boolean = False

        Dim selectedModelIndex As Integer

        LoadModelNames()

        'Set the label field in the Result mode
        If evalMode = EvaluationMode.Result Then
            'Set Model in the Model comboBox and set selectedItem
            _importEvaluationUserControl.ModelFieldResultModeLabel.Text = _kineticAffinityData.Model
            _importEvaluationUserControl.ModelComboBox.Text = _kineticAffinityData.Model
        Else
            evalData = New EvaluationItemData

            'Read the information from the EvaluationData XMK file
            evalData.CreateThermodynamicQuery()
            _evaluationManager.GetSharedData(evalData)
            results = evalData.Results


            '  Read from the EvaluationData XMK file the ligand Nodes
            If Not results Is Nothing AndAlso results.HasChildNodes Then

                _importEvaluationUserControl.ModelComboBox.Items.Clear()

                For Each ligandNode In results.GetChildNodes

                    selectedLigandNode = New Solrato.XmlManagement.XmlSection(ligandNode)

                    modelSection = New Solrato.XmlManagement.XmlSection(selectedLigandNode.GetNode("LigandName"))
                    ligandName = modelSection.GetString()
                    modelSection = New Solrato.XmlManagement.XmlSection(selectedLigandNode.GetNode("SampleName"))
                    sampleName = modelSection.GetString()

                    'Select the model information from the selected eval item
                    If ligandName.ToUpper = _importEvaluationUserControl.SelectedLigand.ToUpper _
                    AndAlso sampleName.ToUpper = _importEvaluationUserControl.SampleComboBox.Text.ToUpper Then

                        'Set the fits node
                        fitsSection = selectedLigandNode.GetSection("Fits")

                        'Go through the fit node for models
                        For Each modelNode In fitsSection.GetChildNodes
                            modelSection = New Solrato.XmlManagement.XmlSection(modelNode)

                            'Set the model name
                            modelName = (New Solrato.XmlManagement.XmlSection(modelSection.GetNode(MODEL_NAME_XML_NODE))).GetString()

                            ' Needs at least two configured model names. Index 0 and index 1
                            ' are the two models that enable the 1:1 entry.
                            If modelName.ToUpper = _modelNames(0).ToString.ToUpper Then
                                existModel11Kinetics_steadystate = True
                            ElseIf modelName.ToUpper = _modelNames(1).ToString.ToUpper Then
                                existModelAll = True
                            End If
                        Next

                    End If
                Next

                'Set the available models in the comboBox
                If existModel11Kinetics_steadystate Or existModelAll Then
                    ' The 1:1 entry is offered only when one of the first two configured
                    ' models exists for this ligand and sample. "All" is always offered.
                    _importEvaluationUserControl.ModelComboBox.Items.Add(MODEL_11KINETICS_STEADYSTATE)
                End If

                _importEvaluationUserControl.ModelComboBox.Items.Add(MODEL_ALL)


                'Fill Model combo box and set 
                If evalMode = EvaluationMode.Create Then
                    _importEvaluationUserControl.ModelComboBox.SelectedItem = _
                        _importEvaluationUserControl.ModelComboBox.Items(0)
                ElseIf evalMode = EvaluationMode.Edit Then
                    selectedModelIndex = _importEvaluationUserControl.ModelComboBox.Items.IndexOf(_kineticAffinityData.Model)
                    _importEvaluationUserControl.ModelComboBox.SelectedItem = _
                        _importEvaluationUserControl.ModelComboBox.Items(selectedModelIndex)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Ensures that the Data Set declared in the thermodynamics interface only has one table,
    ''' either the parameter table or the import table.  To do this, all other tables are first removed.
    ''' Depending on the type of table specified by "dataTableName", the appropriate columns will be added
    ''' and the appropriate rows will be added.
    ''' </summary>
    ''' <param name="dataTableName">has two permissible values: either IMPORT_TABLE or PARAMETER_TABLE.</param>
    ''' <remarks></remarks>
    Private Function LoadDataSet(ByVal dataTableName As String) As Boolean
        Dim theTable As DataTable
        Dim rowWasAdded As Boolean

        Try
            ' An existing table keeps its columns and only loses its rows. A new table gets
            ' the columns for its name.
            If _theDataSet.Tables.Contains(dataTableName) Then
                _theDataSet.Tables(dataTableName).Clear()
                theTable = _theDataSet.Tables(dataTableName)
            Else
                ' The column set is chosen by table name in AddColumnsToDataTable.
                theTable = _theDataSet.Tables.Add(dataTableName)
                AddColumnsToDataTable(theTable)
            End If

            rowWasAdded = AddRowsToDataTable(theTable)

        Catch exc As Exception
            EvalMessageBox("Thermodynamics: LoadParameterDataSet: " & exc.StackTrace, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return rowWasAdded
    End Function

    ''' <summary>
    '''   Two possibilities exist for the table that is passed into this routine.  The
    '''   column possibilities are column headings that represent the parameter table or
    '''   those that represent the import table in Thermodynamics.
    '''   This function determines which table was passed and calls the appropriate helper
    '''   function.
    ''' </summary>
    ''' <param name="currentDataTable"></param>
    Private Sub AddColumnsToDataTable(ByVal currentDataTable As DataTable)
        ' Any name other than the parameter table gets the import columns. LoadSettings relies
        ' on this for IMPORT_TABLE.
        If currentDataTable.TableName = THERMODYNAMICS_PARAMETER_TABLE Then

            'Add the KineticConstant table headings
            AddColumn(currentDataTable, THERMO_COLUMN_NAME, Type.GetType(SYSTEM_TYPE_STRING))
            AddColumn(currentDataTable, THERMO_COLUMN_VALUE, Type.GetType(SYSTEM_TYPE_DOUBLE))
            AddColumn(currentDataTable, THERMO_COLUMN_SE, Type.GetType(SYSTEM_TYPE_DOUBLE))
            AddColumn(currentDataTable, THERMO_COLUMN_TV, Type.GetType(SYSTEM_TYPE_DOUBLE))
        Else

            'Add the Import Table table headings
            AddColumn(currentDataTable, IMPORT_COLUMN_IMPORT, Type.GetType(SYSTEM_TYPE_STRING))
            AddColumn(currentDataTable, IMPORT_COLUMN_EVALUATION, Type.GetType(SYSTEM_TYPE_STRING))
            AddColumn(currentDataTable, TEMPERATURE_XML_NODE, Type.GetType(SYSTEM_TYPE_DOUBLE))
            AddColumn(currentDataTable, IMPORT_COLUMN_MODEL, Type.GetType(SYSTEM_TYPE_STRING))
            AddColumn(currentDataTable, IMPORT_COLUMN_MODEL_NUMBER, Type.GetType(SYSTEM_TYPE_STRING))
            AddColumn(currentDataTable, IMPORT_COLUMN_EVAL_ITEM_NO, Type.GetType(SYSTEM_TYPE_STRING))
            AddColumn(currentDataTable, IMPORT_COLUMN_DESCRIPTION, Type.GetType(SYSTEM_TYPE_STRING))
            AddColumn(currentDataTable, IMPORT_COLUMN_KA_LOWERCASE, Type.GetType(SYSTEM_TYPE_DOUBLE))
            AddColumn(currentDataTable, IMPORT_COLUMN_KD_LOWERCASE, Type.GetType(SYSTEM_TYPE_DOUBLE))
            AddColumn(currentDataTable, IMPORT_COLUMN_KD, Type.GetType(SYSTEM_TYPE_DOUBLE))
        End If
    End Sub

    ''' <summary>
    '''    populates the evaluation items interface with the types of evaluation items for the
    '''    given ligand, analyte unit and provides a default model selection (Import side of tab1)
    ''' </summary>
    Private Function AddRowsToDataTable(ByVal currentDataTable As DataTable) As Boolean
        Dim imported As Boolean
        Dim unitTemperature As String = ""

        ' The parameter table is rebuilt from the stored parameter values. The import table is
        ' rebuilt from the shared evaluation data.
        If currentDataTable.TableName = THERMODYNAMICS_PARAMETER_TABLE Then

            ' The "at ..°C" note is added only when the evaluation temperature differs from 25
            ' °C by 0.1 or more. Example: at 37 the ΔG° row reads "ΔG° [kJ/mol]  at 37°C".
            If System.Math.Abs(_kineticAffinityData.EvaluationTemperature - DEFAULT_EVAL_TEMPERATURE) < 0.1 Then
                unitTemperature = ""
            Else
                unitTemperature = "  at " & _kineticAffinityData.EvaluationTemperature & "°C"
            End If

            ' This row order fixes THERMO_ROW_CP, FIRST_ROW_SEPARATOR and
            ' SECOND_ROW_SEPARATOR. Adding, removing or moving a row requires updating those
            ' constants.
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_VANTHOFF_ENTHALPY, KILO_J_PER_MOL)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_VANTHOFF_ENTROPY, J_PER_KELVIN_PER_MOL)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_VANTHOFF_TS, KILO_J_PER_MOL)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_VANTHOFF_FREEENERGY, KILO_J_PER_MOL, unitTemperature)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_VANTHOFF_CP, KILO_J_PER_KELVIN_PER_MOL)
            ' Blank separator row; it only has an empty name.
            AddBlankRowToThermodynamicTable(currentDataTable)

            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_ASS_ENTHALPY, KILO_J_PER_MOL)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_ASS_ENTROPY, J_PER_KELVIN_PER_MOL)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_ASS_TS, KILO_J_PER_MOL)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_ASS_FREEENERGY, KILO_J_PER_MOL, unitTemperature)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_ASS_ACTIVATION_ENERGY, KILO_J_PER_MOL, unitTemperature)
            AddBlankRowToThermodynamicTable(currentDataTable)

            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_DISS_ENTHALPY, KILO_J_PER_MOL)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_DISS_ENTROPY, J_PER_KELVIN_PER_MOL)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_DISS_TS, KILO_J_PER_MOL)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_DISS_FREEENERGY, KILO_J_PER_MOL, unitTemperature)
            AddNewRowToThermodynamicTable(currentDataTable, THERMO_EYRING_DISS_ACTIVATION_ENERGY, KILO_J_PER_MOL, unitTemperature)

            imported = True
        Else
            imported = LoadKineticAndAffinityData()
        End If

        Return imported
    End Function


    Private Function LoadKineticAndAffinityData() As Boolean
        Dim theData As DataTable

        theData = _theDataSet.Tables(IMPORT_TABLE)

        Dim evalData As EvaluationItemData
        Dim results As Solrato.XmlManagement.XmlSection
        Dim ligandNode As System.Xml.XmlNode
        Dim selectedLigandNode As Solrato.XmlManagement.XmlSection

        Dim modelNode As System.Xml.XmlNode
        Dim fitsSection As Solrato.XmlManagement.XmlSection
        Dim tempSection As Solrato.XmlManagement.XmlSection

        Dim evalItemName As String
        Dim ligandName As String
        Dim sampleName As String
        Dim modelName As String
        Dim modelNumber As String
        Dim description As String = ""
        Dim ThermodynamicEquations As New ThermodynamicEquations
        Dim temperature As Double
        ' Item numbers start at 1 and are unique only within one query result. They form the
        ' last part of the item key name:model:number.
        Dim index As Integer = 1

        'Handle the new Evalation List File ******************************
        evalData = New EvaluationItemData

        'Read the information from the EvaluationData XMK file
        evalData.CreateThermodynamicQuery()
        _evaluationManager.GetSharedData(evalData)
        results = evalData.Results

        '  Read from the EvaluationData XMK file the ligand Nodes
        If Not results Is Nothing AndAlso results.HasChildNodes Then

            For Each ligandNode In results.GetChildNodes

                selectedLigandNode = New Solrato.XmlManagement.XmlSection(ligandNode)

                tempSection = New Solrato.XmlManagement.XmlSection(selectedLigandNode.GetNode("LigandName"))
                ligandName = tempSection.GetString()
                tempSection = New Solrato.XmlManagement.XmlSection(selectedLigandNode.GetNode("SampleName"))
                sampleName = tempSection.GetString()

                'Select the model information from the selected eval item
                If ligandName.ToUpper = _importEvaluationUserControl.SelectedLigand.ToUpper AndAlso _
                    sampleName.ToUpper = _importEvaluationUserControl.SampleComboBox.Text.ToUpper Then
                    'Set the Evaluation
                    evalItemName = selectedLigandNode.GetString(EVAL_ITEM_NAME_XML_NODE)
                    tempSection = New Solrato.XmlManagement.XmlSection(selectedLigandNode.GetNode(TEMPERATURE_XML_NODE))
                    temperature = tempSection.GetDouble

                    'Set the fits node
                    fitsSection = selectedLigandNode.GetSection("Fits")

                    'Go through the fit node for models
                    For Each modelNode In fitsSection.GetChildNodes
                        tempSection = New Solrato.XmlManagement.XmlSection(modelNode)

                        'Set the model name
                        modelName = (New Solrato.XmlManagement.XmlSection(tempSection.GetNode(MODEL_NAME_XML_NODE))).GetString()

                        'Set the model number
                        modelNumber = (New Solrato.XmlManagement.XmlSection(tempSection.GetNode("Index"))).GetString()

                        description = ""
                        If tempSection.ContainsSetting(DESCRIPTION_XML_NODE) Then
                            description = (New XmlSection(tempSection.GetNode(DESCRIPTION_XML_NODE))).GetString()
                        End If

                        ' Rows are built only for models allowed by the current model
                        ' selection.
                        If ModelIsIncludedInSelection(modelName, _importEvaluationUserControl.ModelComboBox.Text) = True Then
                            CheckKdKaKDAndAddNewRowToImportTable(tempSection, theData, ligandName, sampleName, evalItemName, temperature, modelName, modelNumber, _
                             description, index, False)
                        End If

                        ' Counted for every model node, including those filtered out by the
                        ' model selection. The numbers therefore stay the same whatever model
                        ' is chosen, and the saved item keys and excluded points still match
                        ' after the selection changes.
                        index = index + 1

                    Next
                End If
            Next

        End If


        ' False when nothing matched. InitiateControls then reports that there is no data and
        ' the dialog is not shown.
        If theData.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' "All" accepts every model. Otherwise, the model must be one of the configured names,
    ''' compared without regard to case.
    ''' </summary>
    Private Function ModelIsIncludedInSelection(ByVal model As String, ByVal selectedModel As String) As Boolean
        If selectedModel = MODEL_ALL Then
            Return True
        Else
            For Each modelName As String In _modelNames
                If model.ToUpper = modelName.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End If

    End Function


    Private Sub AddNewImportTableRow(ByVal currentDataTable As DataTable, _
                                     ByVal evaluationItemName As String, _
                                     ByVal temperature As Double, _
                                     ByVal modelName As String, _
                                     ByVal modelNumber As String, _
                                     ByVal ka As String, _
                                     ByVal kdLowerCase As String, _
                                     ByVal KD As String, _
                                     ByVal currentConstant As KineticConstant, _
                                     ByVal description As String, _
                                     ByVal evaluationItemNo As String, _
                                     Optional ByVal include As Boolean = False)
        Dim currentRow As DataRow
        Dim currentThermodynamicEquations As New ThermodynamicEquations


        currentRow = currentDataTable.NewRow
        currentRow.Item(IMPORT_COLUMN_IMPORT) = include
        currentRow.Item(IMPORT_COLUMN_EVALUATION) = evaluationItemName
        currentRow.Item(IMPORT_COLUMN_TEMPERATURE) = temperature
        currentRow.Item(IMPORT_COLUMN_MODEL) = modelName
        currentRow.Item(IMPORT_COLUMN_MODEL_NUMBER) = modelNumber
        currentRow.Item(IMPORT_COLUMN_EVAL_ITEM_NO) = evaluationItemNo
        currentRow.Item(IMPORT_COLUMN_DESCRIPTION) = description


        Select Case currentConstant
            Case KineticConstant.kLowerCase
                ' Parsed with the invariant culture, so these strings must use "." as the
                ' decimal point.
                currentRow.Item(IMPORT_COLUMN_KA_LOWERCASE) = Double.Parse(ka, NumberFormatInfo.InvariantInfo)
                currentRow.Item(IMPORT_COLUMN_KD_LOWERCASE) = Double.Parse(kdLowerCase, NumberFormatInfo.InvariantInfo)
                ' For ka/kd rows KD is derived from ka and kd, not read from the file.
                currentRow.Item(IMPORT_COLUMN_KD) = currentThermodynamicEquations.KD(Double.Parse(ka, NumberFormatInfo.InvariantInfo), Double.Parse(kdLowerCase, NumberFormatInfo.InvariantInfo))
            Case KineticConstant.KD
                ' KD rows carry ka or kd only when the caller has them, as LoadSettings may.
                ' Otherwise those cells stay null.
                If ka <> "" Then
                    currentRow.Item(IMPORT_COLUMN_KA_LOWERCASE) = ka
                End If
                If kdLowerCase <> "" Then
                    currentRow.Item(IMPORT_COLUMN_KD_LOWERCASE) = kdLowerCase
                End If
                currentRow.Item(IMPORT_COLUMN_KD) = Double.Parse(KD, NumberFormatInfo.InvariantInfo)
            Case Else
        End Select

        currentDataTable.Rows.Add(currentRow)

    End Sub


    ''' <summary>
    ''' This function checks which of kd, ka or KD is available in the XML
    ''' file of the Kinetic and Affinity Data. 
    ''' It creates and adds a new row in the Import Table for each available
    ''' dataset of one evaluation item.
    ''' </summary>
    ''' <param name="tempSection"></param>
    ''' <param name="currentDataTable"></param>
    ''' <param name="ligandName"></param>
    ''' <param name="evaluationItemIndex"></param>
    ''' <param name="import">(optional) - Is set to false when we initially load the file</param>
    ''' <param name="sampleName"></param>
    ''' <param name="temperature"></param>
    ''' <param name="evalItemName"> </param>
    ''' <param name="modelNumber"></param>
    ''' <param name="description"></param>
    ''' <remarks></remarks>
    Private Sub CheckKdKaKDAndAddNewRowToImportTable(ByVal tempSection As Solrato.XmlManagement.XmlSection, _
                                                ByVal currentDataTable As DataTable, _
                                                ByVal ligandName As String, _
                                                ByVal sampleName As String, _
                                                ByVal evalItemName As String, _
                                                ByVal temperature As Double, _
                                                ByVal modelName As String, _
                                                ByVal modelNumber As String, _
                                                ByVal description As String, _
                                                ByRef evaluationItemIndex As Integer, _
                                                Optional ByVal import As Boolean = False, _
                                                Optional ByVal index As Integer = 0)

        Dim xmlStringIsProcessed As Boolean = True
        Dim kD As String
        Dim kdLowerCase As String
        Dim ka As String
        Dim KineticConstant As KineticConstant
        Dim addRow As Boolean = True  'This variable checks if a new row can be added

        ' Only the first matching form is used, in this order: KD, numbered KD1.., ka with kd,
        ' numbered kd1... A fit that has both KD and ka/kd therefore gets a KD row only.
        If tempSection.ContainsSetting("KD") Then

            kD = (New Solrato.XmlManagement.XmlSection(tempSection.GetNode("KD"))).GetString
            KineticConstant = Thermodynamics.KineticConstant.KD
            ' In Result mode only items present in the current data produce rows, and those
            ' rows are ticked. Rows for items not imported earlier are dropped.
            If _evaluationMode = EvaluationMode.Result Then
                If EvalItemIsIncluded(ligandName, sampleName, evalItemName, modelNumber, evaluationItemIndex) Then
                    import = True
                Else
                    Return
                End If
            End If
            AddNewImportTableRow(currentDataTable, evalItemName, temperature, modelName, modelNumber, _
                                      "", "", kD, KineticConstant, description, evaluationItemIndex.ToString, import)

        ElseIf tempSection.ContainsSetting("KD1") Then
            index = 0

            ' Numbered settings KD1, KD2, ... each get their own row and consecutive item
            ' numbers. Example: entering with evaluationItemIndex = 4 and KD1..KD3 present,
            ' the rows get 4, 5 and 6. The loop leaves 7, and the decrement below turns it
            ' into 6. The caller then adds 1, so the next model starts at 7.
            While xmlStringIsProcessed
                If tempSection.ContainsSetting("KD" & index + 1) Then
                    kD = (New Solrato.XmlManagement.XmlSection(tempSection.GetNode("KD" & index + 1))).GetString
                    KineticConstant = Thermodynamics.KineticConstant.KD
                    If _evaluationMode = EvaluationMode.Result Then
                        If EvalItemIsIncluded(ligandName, sampleName, evalItemName, modelNumber, evaluationItemIndex) Then
                            import = True
                            addRow = True
                        Else
                            addRow = False
                        End If
                    End If
                    If addRow Then
                        ' Numbered sets get "#modelNumber" after the model name to tell them
                        ' apart in the table.
                        AddNewImportTableRow(currentDataTable, evalItemName, _
                                             temperature, modelName & " #" & modelNumber, modelNumber, "", "", _
                                             kD, KineticConstant, description, evaluationItemIndex.ToString, import)
                    End If
                    evaluationItemIndex = evaluationItemIndex + 1
                Else
                    xmlStringIsProcessed = False
                    ' Undo the last increment, because the loop increments once past the final
                    ' set and LoadKineticAndAffinityData adds 1 after every model node.
                    ' Without this, one item number would be skipped after each numbered
                    ' model.
                    evaluationItemIndex = evaluationItemIndex - 1
                End If
                index = index + 1
            End While

        ElseIf tempSection.ContainsSetting("kd") And tempSection.ContainsSetting("ka") Then
            ka = (New Solrato.XmlManagement.XmlSection(tempSection.GetNode("ka"))).GetString
            kdLowerCase = (New Solrato.XmlManagement.XmlSection(tempSection.GetNode("kd"))).GetString
            KineticConstant = Thermodynamics.KineticConstant.kLowerCase
            If _evaluationMode = EvaluationMode.Result Then
                If EvalItemIsIncluded(ligandName, sampleName, evalItemName, modelNumber, evaluationItemIndex) = True Then
                    import = True
                Else
                    Return
                End If

            End If

            AddNewImportTableRow(currentDataTable, evalItemName, temperature, modelName, modelNumber, _
                            ka, kdLowerCase, "", KineticConstant, description, evaluationItemIndex.ToString, import)

        ElseIf tempSection.ContainsSetting("kd1") Then

            While xmlStringIsProcessed
                ' Each numbered set needs both kdN and kaN. The loop stops at the first N
                ' where either is missing.
                If tempSection.ContainsSetting("kd" & index + 1) And tempSection.ContainsSetting("ka" & index + 1) Then

                    ka = (New Solrato.XmlManagement.XmlSection(tempSection.GetNode("ka" & index + 1))).GetString
                    kdLowerCase = (New Solrato.XmlManagement.XmlSection(tempSection.GetNode("kd" & index + 1))).GetString
                    KineticConstant = Thermodynamics.KineticConstant.kLowerCase
                    If _evaluationMode = EvaluationMode.Result Then
                        If EvalItemIsIncluded(ligandName, sampleName, evalItemName, modelNumber, evaluationItemIndex) Then
                            import = True
                            addRow = True
                        Else
                            addRow = False
                        End If

                    End If
                    If addRow Then
                        AddNewImportTableRow(currentDataTable, evalItemName, _
                                        temperature, modelName & " #" & modelNumber, modelNumber, _
                                        ka, kdLowerCase, "", KineticConstant, description, evaluationItemIndex.ToString, import)
                    End If
                    evaluationItemIndex = evaluationItemIndex + 1
                Else
                    xmlStringIsProcessed = False
                    evaluationItemIndex = evaluationItemIndex - 1

                End If
                index = index + 1
            End While
        End If

    End Sub


    ''' <summary>
    ''' Returns true if the evaluation item with the given key exists in the
    ''' kinetic affinity collection of the given ligand and sample.
    ''' </summary>
    ''' <param name="ligandName"></param>
    ''' <param name="sampleName"></param>
    ''' <param name="evaluationItemIndex"></param>
    ''' <param name="modelNumber"></param>
    ''' <param name="evalItemName"> </param>
    ''' <remarks></remarks>
    Private Function EvalItemIsIncluded(ByVal ligandName As String, _
                                            ByVal sampleName As String, _
                                            ByVal evalItemName As String, _
                                            ByVal modelNumber As String, _
                                            ByVal evaluationItemIndex As Integer) As Boolean
        Dim kineticAffinityItem As KineticAffinityItem
        Dim evalItemKey As String
        Dim groupKey As LigandSampleKey
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)
        Dim theKineticAffinityItemCollection As KineticAffinityItemCollection = Nothing

        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection

        groupKey = New LigandSampleKey(ligandName, sampleName)

        evalItemKey = evalItemName & ":" & modelNumber & ":" & evaluationItemIndex
        ' True only when the group exists and contains the key name:modelNumber:itemNumber.
        If currentKineticAffinityGroupCollection.TryGetValue(groupKey, theKineticAffinityItemCollection) = True Then

            kineticAffinityItem = CType(theKineticAffinityItemCollection.KineticAffinityItemSet.Item(evalItemKey), KineticAffinityItem)
        Else
            kineticAffinityItem = Nothing
        End If

        If kineticAffinityItem Is Nothing Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    '''   Adds a row to the thermodyamic parameter table with the given parameter name if that parameter exists 
    '''   in the parameter collection
    '''   this function only adds the name column values!! use UpdateThermodynamicParameters to add remaining
    '''   column values.
    ''' </summary>
    ''' <param name="currentDataTable">the table in which a new row will be added</param>
    ''' <param name="parameterName">only the parameter name will be added</param>
    ''' <remarks>Important: the thermodynamic parameter table will be stored in the xml file. If
    '''          a parameter in this table is named with a greek symbol or a superscript
    '''          character, the process of reading and writing to the xml file will generate
    '''          an error outside of the program's control, resulting in loss of data.
    '''          therefore, any such parameter name which is discovered must be changed 
    '''          to the same character only as ascii value.
    '''          See variable names in LoadKineticAndAffinteyData().
    '''          An exception would be the constants M and R referring to molarity and the
    '''          universal gas constant; this is because they appear in the numerator 
    '''          of certain equations not relevant to reading the xml file, the values will be directly added to the calculation repositories.</remarks>
    Private Sub AddNewRowToThermodynamicTable(ByVal currentDataTable As DataTable, _
                                                ByVal parameterName As String, _
                                                ByVal unit As String, _
                                                Optional ByVal temperatureInformation As String = "")
        Dim currentRow As DataRow
        currentRow = currentDataTable.NewRow
        ' Display name is the parameter name, the unit in brackets, then the optional
        ' temperature note, for example "ΔH° [kJ/mol]". The values are looked up by the bare
        ' name, so the export code finds the Cp row with StartsWith.
        currentRow.Item(THERMO_COLUMN_NAME) = parameterName & " [" & unit & "]" & temperatureInformation
        Dim parameterValue As Double = Double.NaN
        If _kineticAffinityData.ThermodynamicParameters.ContainsKey(parameterName) Then
            parameterValue = CDbl(_kineticAffinityData.ThermodynamicParameters(parameterName))
            currentRow.Item(THERMO_COLUMN_VALUE) = parameterValue

        End If

        If _kineticAffinityData.ThermodynamicParametersSE.ContainsKey(parameterName) Then

            Dim parameterSE As Object = _kineticAffinityData.ThermodynamicParametersSE(parameterName)

            If TypeOf parameterSE Is Double Then
                Dim parameterSEdouble As Double = CDbl(parameterSE)

                If Not Double.IsNaN(parameterSEdouble) Then
                    currentRow.Item(THERMO_COLUMN_SE) = parameterSEdouble
                    ' The t-value is value / SE and is filled only for a real value and a
                    ' positive SE. Example: -50 with SE 2.5 gives -20. An SE of 0 gives NaN
                    ' instead of an infinite t-value.
                    If Not Double.IsNaN(parameterValue) AndAlso parameterSEdouble > 0 Then
                        currentRow.Item(THERMO_COLUMN_TV) = parameterValue / parameterSEdouble
                    Else
                        currentRow.Item(THERMO_COLUMN_TV) = Double.NaN
                    End If
                Else
                    currentRow.Item(THERMO_COLUMN_SE) = Double.NaN
                    currentRow.Item(THERMO_COLUMN_TV) = Double.NaN
                End If
            End If
        End If

        currentDataTable.Rows.Add(currentRow)
    End Sub

    Private Sub AddBlankRowToThermodynamicTable(ByVal currentDataTable As DataTable)
        Dim currentRow As DataRow
        currentRow = currentDataTable.NewRow
        currentRow.Item(THERMO_COLUMN_NAME) = ""
        currentDataTable.Rows.Add(currentRow)
    End Sub

#End Region


#Region "Calculations"

    ''' <summary>
    '''    Recalculates the van't Hoff, Eyring association and Eyring dissociation fitting
    '''    curves and their thermodynamic parameters.
    '''    Returns False if one of the fits fails.
    ''' </summary>
    Private Function UpdateCalculations() As Boolean

        If Not CalculateFittingCurve(ChartType.VantHoff) Then
            Return False
        End If

        If Not CalculateFittingCurve(ChartType.EyringAssociation) Then
            Return False
        End If

        If Not CalculateFittingCurve(ChartType.EyringDissociation) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    '''    Performs the statistics and gets the curve data for a fitting curve.
    '''    Once the statistics are collected, they are stored in the
    '''    thermodynamic parameter tables using helper function UpdateStatistics().
    ''' </summary>
    Private Function CalculateFittingCurve(ByVal currentCurveType As ChartType) As Boolean

        'Allocate the variables for the new calculation
        Dim xData(0) As Double
        Dim yData(0) As Double
        Dim xValue As Double
        Dim ln_KD_x As Double

        Dim item As KineticAffinityItem = Nothing
        Dim itemCollection As ArrayList

        Dim currentCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)

        Dim nrOfPoints As Integer = 0

        Dim groupKey As LigandSampleKey
        Dim nanIsPresent As Boolean = False

        'Sets a reference to the kineticAffinityData
        currentCollection = _kineticAffinityData.KineticAffinityGroupCollection

        'Empty the arrayList for the parameter values in case of VantHoff Plot
        If currentCurveType = ChartType.VantHoff Then
            ' The fit methods append to these lists, so they are emptied first. Index 0 holds
            ' H and index 1 holds S for every fit, and index 2 holds Cp for the non-linear
            ' van't Hoff fit only.
            _calculatedVantHoffParameterValues.Clear()
            _vantHoffStandardErrors.Clear()
        ElseIf currentCurveType = ChartType.EyringAssociation And Not nanIsPresent Then
            _calculatedEyringAssParameterValues.Clear()
            _eyringAssStandardErrors.Clear()
        ElseIf currentCurveType = ChartType.EyringDissociation And Not nanIsPresent Then
            _calculatedEyringDissParameterValues.Clear()
            _eyringDissStandardErrors.Clear()
        End If

        'Get groupKey to obtain "kineticAffinityItemCollection" from the collection
        groupKey = New LigandSampleKey(_kineticAffinityData.Ligand, _kineticAffinityData.Sample)

        ' Throws if there is no group for the stored ligand and sample. Callers rely on
        ' ImportData or LoadSettings having created it.
        itemCollection = currentCollection(groupKey).KineticAffinityItemSet.Items

        For Each item In itemCollection

            ' The fit runs in Kelvin. Example: 25 °C becomes 298.15 K, so the x value is
            ' 1/298.15 ≈ 0.0033540.
            xValue = item.Temperature + CELCIUS_CORRECTION

            ' This flag is never reset inside the loop. One item lacking ka or kd, whether
            ' included or excluded, therefore makes both Eyring branches skip their fit. Their
            ' lists were already cleared above, so they stay empty, and printing then shows
            ' the plot message instead of slope and intercept.
            If Double.IsNaN(item.Ka) Or Double.IsNaN(item.KdLowerCase) Then 'LimitOfFit temperature not included
                nanIsPresent = True
            End If

            'Add xValues and yValues only for included data points
            If item.Included Then

                'Calculate y values for the given type of curve
                If currentCurveType = ChartType.VantHoff Then
                    ln_KD_x = System.Math.Log(item.KD)
                ElseIf currentCurveType = ChartType.EyringAssociation And Not nanIsPresent Then
                    ln_KD_x = System.Math.Log(item.Ka / xValue)
                ElseIf currentCurveType = ChartType.EyringDissociation And Not nanIsPresent Then
                    ln_KD_x = System.Math.Log(item.KdLowerCase / xValue)
                End If

                ' Math.Log gives negative infinity for 0 and NaN for negative or NaN input, so
                ' points with a non-positive constant are left out of the fit. Checking xValue
                ' against 0 avoids dividing by zero at -273.15 °C.
                If ValueIsValid(ln_KD_x) And Not xValue = 0 Then

                    ' The arrays grow by one per accepted point. With no accepted point they
                    ' still hold the single zero element from Dim xData(0), and that one point
                    ' is passed to the fit.
                    ReDim Preserve xData(nrOfPoints)
                    ReDim Preserve yData(nrOfPoints)

                    xData(nrOfPoints) = 1 / xValue
                    yData(nrOfPoints) = ln_KD_x

                    nrOfPoints = nrOfPoints + 1
                End If
            End If

        Next



        If currentCurveType = ChartType.VantHoff Then
            If _isFittingLinear Then
                ' Linear fit
                If Not CalculateLinearFit(ChartType.VantHoff, xData, yData, _
                                          _calculatedVantHoffCurveExpression, _
                                          _calculatedVantHoffParameterValues, _
                                          _calculatedVantHoffCorrCoefficient, _
                                          _vantHoffStandardErrors) Then
                    Return False
                End If
            Else
                ' Non-Linear fit
                If Not CalculateNonLinearFit(xData, yData, _
                                             _calculatedVantHoffCurveExpression, _
                                             _calculatedVantHoffParameterValues, _
                                             _calculatedVantHoffCorrCoefficient, _
                                             _vantHoffStandardErrors) Then
                    Return False
                End If
            End If
            UpdateThermodynamicParametersVantHoff()
        ElseIf currentCurveType = ChartType.EyringAssociation And Not nanIsPresent Then

            If Not CalculateLinearFit(ChartType.EyringAssociation, xData, yData, _
                                      _calculatedEyringAssociationCurveExpression, _
                                      _calculatedEyringAssParameterValues, _
                                      _calculatedEyringAssCorrCoefficient, _
                                      _eyringAssStandardErrors) Then
                Return False
            End If

            UpdateThermodynamicParametersEyringAssociation()

        ElseIf currentCurveType = ChartType.EyringDissociation And Not nanIsPresent Then

            If Not CalculateLinearFit(ChartType.EyringDissociation, xData, yData, _
                                      _calculatedEyringDissociationCurveExpression, _
                                      _calculatedEyringDissParameterValues, _
                                      _calculatedEyringDissCorrCoefficient, _
                                      _eyringDissStandardErrors) Then
                Return False
            End If

            UpdateThermodynamicParametersEyringDissociation()
        End If

        'Empty the temporary variables after the calculations
        ReDim xData(0)
        ReDim yData(0)

        Return True
    End Function

    Private Function ValueIsValid(ByVal currentYValue As Double) As Boolean

        If Double.IsPositiveInfinity(currentYValue) Or _
           Double.IsNegativeInfinity(currentYValue) Or _
           Double.IsNaN(currentYValue) Or _
           Double.IsInfinity(currentYValue) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    '''   Some calculated values need calculation only after fitting is given by CalculateFittingCurve
    '''   like R2, the statistics and entropy and the gibbs energy... which are calculated from the
    '''   K_D value.  Other values like Heat, Heat Kcal, Temp1, Temp2, and the temperature test results
    '''   are calculated from k_d and ka... these are calculated in AddAssaySet, but since they depend
    '''   on Fitting curve data, which is calculated in CalculateFittingCurve, they areupdated again in
    '''   this routine.
    ''' </summary>
    Private Sub UpdateThermodynamicParametersVantHoff()
        Dim Temp1 As Double = _kineticAffinityData.EvaluationTemperature + CELCIUS_CORRECTION
        Dim currentThermodynamicEquations As New ThermodynamicEquations
        ' Index 0 is H and index 1 is S, in the order the fit methods add them.
        Dim ParameterHopts As Double = CDbl(_calculatedVantHoffParameterValues.Item(0))
        Dim sdParameterH As Double = CDbl(_vantHoffStandardErrors.Item(0))
        Dim ParameterSopts As Double = CDbl(_calculatedVantHoffParameterValues.Item(1))
        Dim sdParameterS As Double = CDbl(_vantHoffStandardErrors.Item(1))

        Dim ParameterCp, sdParameterCp As Double
        If _isFittingLinear Then
            ParameterCp = Double.NaN
            sdParameterCp = Double.NaN
        Else
            ParameterCp = CDbl(_calculatedVantHoffParameterValues.Item(2))
            sdParameterCp = CDbl(_vantHoffStandardErrors.Item(2))
        End If

        Dim Hopts As Double
        Dim sdH As Double
        Dim Sopts As Double
        Dim sdS As Double
        Dim sdCp As Double

        'Vant Hoff Plot Parameters         
        Hopts = ParameterHopts / 1000
        ' The fit returns H in J/mol and S in J/(K*mol). H and its SE are shown in kJ/mol,
        ' while S stays in J/(K*mol) as the table unit says.
        sdH = sdParameterH / 1000
        Sopts = ParameterSopts
        sdS = sdParameterS


        ' S is divided by 1000 so it is in kJ/(K*mol), the same energy unit as H. Example: S =
        ' -100 J/(K*mol) is passed as -0.1.
        Dim currentThermodynamicFreeEnergy As Double = currentThermodynamicEquations.FreeEnergyG(Temp1, Hopts, Sopts / 1000)
        Dim sdcurrentThermodynamicFreeEnergy As Double = Double.NaN
        Dim currentThermodynamicEntropy As Double = currentThermodynamicEquations.TdS(Temp1, Sopts / 1000)
        Dim sdcurrentThermodynamicEntropy As Double = Double.NaN
        Dim currentThermodynamicCpPt As Double

        currentThermodynamicCpPt = Double.NaN
        If Not Double.IsNaN(ParameterCp) Then
            currentThermodynamicCpPt = ParameterCp / 1000.0
        End If

        sdCp = Double.NaN
        If Not Double.IsNaN(sdParameterCp) Then
            sdCp = sdParameterCp / 1000.0
        End If

        UpdateThermodynamicParameter(THERMO_VANTHOFF_ENTHALPY, Hopts)
        UpdateThermodynamicParameterSE(THERMO_VANTHOFF_ENTHALPY, sdH)
        UpdateThermodynamicParameter(THERMO_VANTHOFF_ENTROPY, Sopts)
        UpdateThermodynamicParameterSE(THERMO_VANTHOFF_ENTROPY, sdS)
        UpdateThermodynamicParameter(THERMO_VANTHOFF_TS, currentThermodynamicEntropy)
        UpdateThermodynamicParameterSE(THERMO_VANTHOFF_TS, sdcurrentThermodynamicEntropy)
        UpdateThermodynamicParameter(THERMO_VANTHOFF_FREEENERGY, currentThermodynamicFreeEnergy)
        UpdateThermodynamicParameterSE(THERMO_VANTHOFF_FREEENERGY, sdcurrentThermodynamicFreeEnergy)
        UpdateThermodynamicParameter(THERMO_VANTHOFF_CP, currentThermodynamicCpPt)
        UpdateThermodynamicParameterSE(THERMO_VANTHOFF_CP, sdCp)


    End Sub

    Private Sub UpdateThermodynamicParametersEyringAssociation()
        Dim Temp1 As Double = _kineticAffinityData.EvaluationTemperature + CELCIUS_CORRECTION
        Dim currentThermodynamicEquations As New ThermodynamicEquations
        Dim ParameterHopts As Double = CDbl(_calculatedEyringAssParameterValues.Item(0))
        Dim sdParameterH As Double = CDbl(_eyringAssStandardErrors.Item(0))
        Dim ParameterSopts As Double = CDbl(_calculatedEyringAssParameterValues.Item(1))
        Dim sdParameterS As Double = CDbl(_eyringAssStandardErrors.Item(1))
        Dim currentThermodynamicFreeEnergy As Double
        Dim currentThermodynamicEntropy As Double
        Dim currentThermodynamicActivationEnergy As Double
        Dim sdcurrentThermodynamicFreeEnergy As Double
        Dim sdcurrentThermodynamicEntropy As Double
        Dim sdcurrentThermodynamicActivationEnergy As Double

        Dim Hopts As Double
        Dim sdH As Double
        Dim Sopts As Double
        Dim sdS As Double

        Hopts = ParameterHopts / 1000
        sdH = sdParameterH / 1000
        Sopts = ParameterSopts
        sdS = sdParameterS
        currentThermodynamicFreeEnergy = currentThermodynamicEquations.FreeEnergyG(Temp1, Hopts, Sopts / 1000)
        sdcurrentThermodynamicFreeEnergy = Double.NaN
        currentThermodynamicEntropy = currentThermodynamicEquations.TdS(Temp1, _
                                                                        Sopts / 1000)
        sdcurrentThermodynamicEntropy = Double.NaN
        ' Takes H in J/mol before conversion and divides the result by 1000, so Ea is shown in
        ' kJ/mol like the other energies.
        currentThermodynamicActivationEnergy = currentThermodynamicEquations.ActivationEnergy(Temp1, ParameterHopts) / 1000
        ' Ea gets the standard error of H. TΔS and ΔG get no standard error (NaN).
        sdcurrentThermodynamicActivationEnergy = sdH

        UpdateThermodynamicParameter(THERMO_EYRING_ASS_ENTHALPY, Hopts)
        UpdateThermodynamicParameterSE(THERMO_EYRING_ASS_ENTHALPY, sdH)
        UpdateThermodynamicParameter(THERMO_EYRING_ASS_ENTROPY, Sopts)
        UpdateThermodynamicParameterSE(THERMO_EYRING_ASS_ENTROPY, sdS)
        UpdateThermodynamicParameter(THERMO_EYRING_ASS_TS, currentThermodynamicEntropy)
        UpdateThermodynamicParameterSE(THERMO_EYRING_ASS_TS, sdcurrentThermodynamicEntropy)

        UpdateThermodynamicParameter(THERMO_EYRING_ASS_FREEENERGY, currentThermodynamicFreeEnergy)
        UpdateThermodynamicParameterSE(THERMO_EYRING_ASS_FREEENERGY, sdcurrentThermodynamicFreeEnergy)
        UpdateThermodynamicParameter(THERMO_EYRING_ASS_ACTIVATION_ENERGY, currentThermodynamicActivationEnergy)
        UpdateThermodynamicParameterSE(THERMO_EYRING_ASS_ACTIVATION_ENERGY, sdcurrentThermodynamicActivationEnergy)
    End Sub

    Private Sub UpdateThermodynamicParametersEyringDissociation()
        Dim Temp1 As Double = _kineticAffinityData.EvaluationTemperature + CELCIUS_CORRECTION
        Dim currentThermodynamicEquations As New ThermodynamicEquations
        Dim ParameterHopts As Double = CDbl(_calculatedEyringDissParameterValues.Item(0))
        Dim sdParameterH As Double = CDbl(_eyringDissStandardErrors.Item(0))
        Dim ParameterSopts As Double = CDbl(_calculatedEyringDissParameterValues.Item(1))
        Dim sdParameterS As Double = CDbl(_eyringDissStandardErrors.Item(1))
        Dim currentThermodynamicFreeEnergy As Double
        Dim currentThermodynamicEntropy As Double
        Dim currentThermodynamicActivationEnergy As Double
        Dim sdcurrentThermodynamicFreeEnergy As Double
        Dim sdcurrentThermodynamicEntropy As Double
        Dim sdcurrentThermodynamicActivationEnergy As Double

        Dim Hopts As Double
        Dim sdH As Double
        Dim Sopts As Double
        Dim sdS As Double

        Hopts = ParameterHopts / 1000
        sdH = sdParameterH / 1000
        Sopts = ParameterSopts
        sdS = sdParameterS
        currentThermodynamicFreeEnergy = currentThermodynamicEquations.FreeEnergyG(Temp1, Hopts, Sopts / 1000)
        sdcurrentThermodynamicFreeEnergy = Double.NaN
        currentThermodynamicEntropy = currentThermodynamicEquations.TdS(Temp1, Sopts / 1000)
        sdcurrentThermodynamicEntropy = Double.NaN
        currentThermodynamicActivationEnergy = currentThermodynamicEquations.ActivationEnergy(Temp1, ParameterHopts) / 1000
        sdcurrentThermodynamicActivationEnergy = sdH

        UpdateThermodynamicParameter(THERMO_EYRING_DISS_ENTHALPY, Hopts)
        UpdateThermodynamicParameterSE(THERMO_EYRING_DISS_ENTHALPY, sdH)
        UpdateThermodynamicParameter(THERMO_EYRING_DISS_ENTROPY, Sopts)
        UpdateThermodynamicParameterSE(THERMO_EYRING_DISS_ENTROPY, sdS)
        UpdateThermodynamicParameter(THERMO_EYRING_DISS_TS, currentThermodynamicEntropy)
        UpdateThermodynamicParameterSE(THERMO_EYRING_DISS_TS, sdcurrentThermodynamicEntropy)
        UpdateThermodynamicParameter(THERMO_EYRING_DISS_FREEENERGY, currentThermodynamicFreeEnergy)
        UpdateThermodynamicParameterSE(THERMO_EYRING_DISS_FREEENERGY, sdcurrentThermodynamicFreeEnergy)
        UpdateThermodynamicParameter(THERMO_EYRING_DISS_ACTIVATION_ENERGY, currentThermodynamicActivationEnergy)
        UpdateThermodynamicParameterSE(THERMO_EYRING_DISS_ACTIVATION_ENERGY, sdcurrentThermodynamicActivationEnergy)

    End Sub

    Private Sub UpdateThermodynamicParameter(ByVal parameterName As String, ByVal parameterValue As Double)
        If _kineticAffinityData.ThermodynamicParameters.Contains(parameterName) Then
            _kineticAffinityData.ThermodynamicParameters(parameterName) = parameterValue
        Else
            _kineticAffinityData.ThermodynamicParameters.Add(parameterName, parameterValue)
        End If
    End Sub

    Private Sub UpdateThermodynamicParameterSE(ByVal parameterName As String, ByVal SEValue As Double)
        If _kineticAffinityData.ThermodynamicParametersSE.Contains(parameterName) Then
            _kineticAffinityData.ThermodynamicParametersSE(parameterName) = SEValue
        Else
            _kineticAffinityData.ThermodynamicParametersSE.Add(parameterName, SEValue)
        End If
    End Sub

#End Region


#Region "Helper Methods"

    ''' <summary>
    '''    Returns an arraylist:  (AssayName, Model key, evaluation item index)
    ''' </summary>
    ''' <param name="pointTag">This is the tag that was added to the point in the chart
    '''                         used to make this selection.</param>
    Private Function GetPointInformation(ByVal pointTag As String) As ArrayList
        Dim returnArrayList As New ArrayList
        Dim separatorLocation As Integer

        'Get the name of the eval item
        separatorLocation = InStr(pointTag, SEPARATOR)
        ' Splits a tag at its first two separators. Example: "Run A:2:5" gives "Run A", "2"
        ' and "5". A name that contains ":" would be cut at its first colon.
        returnArrayList.Add(pointTag.Substring(0, separatorLocation - 1))
        'index of beginning of next substring
        Dim indexOfNextSubstring As Integer = separatorLocation

        'Get the model key
        separatorLocation = InStr(separatorLocation + 1, pointTag, SEPARATOR)
        returnArrayList.Add(pointTag.Substring(indexOfNextSubstring, separatorLocation - indexOfNextSubstring - 1))


        'Get the evaluationItemIndex           
        returnArrayList.Add(pointTag.Substring(separatorLocation, pointTag.Length - separatorLocation))

        Return returnArrayList
    End Function

#End Region


#Region "Custom Method"

    ''' <summary>
    ''' Changes the import statu for all eval items in the Import file
    ''' </summary>
    ''' <param name="includeAllItems">Inlude status of the Evaluation items</param>
    ''' <remarks></remarks>
    Private Sub SetIncludeStatusOfAllEvalItems(ByVal includeAllItems As Boolean) Handles _importEvaluationUserControl.SetIncludeStatusOfAllEvalItems
        ' Writing a Boolean into the String column stores "True" or "False", the texts the row
        ' filters compare against.
        For Each theDataRow As DataRow In _theDataSet.Tables(IMPORT_TABLE).Rows
            theDataRow(IMPORT_COLUMN_IMPORT) = includeAllItems
        Next
    End Sub


    Private Sub SetStatusOfImportColumnInImportTable()
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)
        Dim theDataRow As DataRow

        Dim evalItemKey As String

        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection
        Dim groupKey As LigandSampleKey = New LigandSampleKey(_importEvaluationUserControl.SelectedLigand, _importEvaluationUserControl.SampleComboBox.Text)

        For rowIndex As Integer = 0 To _theDataSet.Tables(IMPORT_TABLE).Rows.Count - 1
            theDataRow = _theDataSet.Tables(IMPORT_TABLE).Rows(rowIndex)
            evalItemKey = theDataRow(IMPORT_COLUMN_EVALUATION).ToString & ":" & theDataRow(IMPORT_COLUMN_MODEL_NUMBER).ToString & ":" & theDataRow(IMPORT_COLUMN_EVAL_ITEM_NO).ToString
            'If Not eval item is present in the ESkey item, remove the status of the import column
            'this might occur if an evaluation is removed from the list.  In the new list, this item will not
            'be there, but when reading this items in, it was imported by default.

            If CType(currentKineticAffinityGroupCollection(groupKey).KineticAffinityItemSet.Item(evalItemKey), KineticAffinityItem) Is Nothing Then
                theDataRow(IMPORT_COLUMN_IMPORT) = False
            Else
                theDataRow(IMPORT_COLUMN_IMPORT) = True
            End If
        Next

    End Sub

#End Region

#Region "Store and Load Settings"

    ''' <summary>
    '''    Pack the evaluation data in a string for storage
    ''' </summary>
    ''' <param name="section">saved</param>
    ''' <remarks></remarks>
    Private Sub SaveSettings(ByRef section As XmlSection)

        Dim sectionThermodynamics As XmlSection
        Dim sectionExcludedPoints As XmlSection
        Dim sectionImportTable As XmlSection
        Dim sectionRowN As XmlSection

        Dim theTable As DataTable
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)

        Dim rowIndex As Integer = 1
        Dim tempKineticAffinityItemCollection As KineticAffinityItemCollection

        theTable = _theDataSet.Tables(IMPORT_TABLE)
        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection

        ' Saves name, ligand, sample, model, evaluation temperature, fitting mode, every
        ' import table row and the excluded item keys. Fitted parameters are not saved,
        ' because OpenItemSpecific recomputes them.
        Try
            ' Save KineticAffinity
            sectionThermodynamics = New XmlSection("<" & THERMODYNAMICS_XML_SECTION & "></" & THERMODYNAMICS_XML_SECTION & ">")

            sectionThermodynamics.AddChildNode(EVAL_ITEM_NAME_XML_NODE, _name, XmlSectionValueNodeType.Text)
            sectionThermodynamics.AddChildNode(LIGAND_XML_NODE, _kineticAffinityData.Ligand, XmlSectionValueNodeType.Text)
            sectionThermodynamics.AddChildNode(SAMPLE_XML_NODE, _kineticAffinityData.Sample, XmlSectionValueNodeType.Text)
            sectionThermodynamics.AddChildNode(MODEL_XML_NODE, _kineticAffinityData.Model, XmlSectionValueNodeType.Text)
            sectionThermodynamics.AddChildNode(EVAL_TEMPERATURE_XML_SECTION, _kineticAffinityData.EvaluationTemperature)
            sectionThermodynamics.AddChildNode(IS_VANT_HOFF_FITTING_LINEAR_XML_SECTION, _isFittingLinear)

            sectionExcludedPoints = New XmlSection("<" & EXCLUDED_POINT_SECTION & "></" & EXCLUDED_POINT_SECTION & ">")

            'For each set of Ligand and sample
            For Each groupKey As LigandSampleKey In currentKineticAffinityGroupCollection.Keys

                tempKineticAffinityItemCollection = currentKineticAffinityGroupCollection(groupKey)

                ' Keys of excluded items from every ligand and sample group.
                ' LoadExcludedPointsSettings applies each key to every group that contains it.
                For Each evalItemKey As String In tempKineticAffinityItemCollection.KineticAffinityItemSet.Keys()
                    If Not CType(tempKineticAffinityItemCollection.KineticAffinityItemSet.Item(evalItemKey), KineticAffinityItem).Included Then
                        sectionExcludedPoints.AddChildNode(KINETIC_AFFINITY_ITEM_KEY_XML_NODE, evalItemKey, XmlSectionValueNodeType.Text)
                    End If
                Next
            Next

            sectionImportTable = New XmlSection("<" & IMPORT_TABLE_XML_SECTION & "></" & IMPORT_TABLE_XML_SECTION & ">")

            For Each currentRow As DataRow In theTable.Rows

                ' Row sections are numbered from 1 without gaps. LoadSettings reads them back
                ' in that order and stops at the first missing number.
                sectionRowN = New XmlSection("<" & ROW_XML_SECTION & rowIndex & "></" & ROW_XML_SECTION & rowIndex & ">")

                sectionRowN.AddChildNode(INCLUDED_POINT_XML_NODE, currentRow.Item(IMPORT_COLUMN_IMPORT).ToString, XmlSectionValueNodeType.Text)
                sectionRowN.AddChildNode(KINETIC_AFFINITY_ITEM_NAME_XML_NODE, currentRow.Item(IMPORT_COLUMN_EVALUATION).ToString, XmlSectionValueNodeType.Text)
                sectionRowN.AddChildNode(TEMPERATURE_XML_NODE, currentRow.Item(TEMPERATURE_XML_NODE).ToString, XmlSectionValueNodeType.Text)
                sectionRowN.AddChildNode(MODEL_NAME_XML_NODE, currentRow.Item(IMPORT_COLUMN_MODEL).ToString, XmlSectionValueNodeType.Text)
                sectionRowN.AddChildNode(MODEL_NUMBER_XML_NODE, currentRow.Item(IMPORT_COLUMN_MODEL_NUMBER).ToString, XmlSectionValueNodeType.Text)
                sectionRowN.AddChildNode(DESCRIPTION_XML_NODE, currentRow.Item(IMPORT_COLUMN_DESCRIPTION).ToString, XmlSectionValueNodeType.Text)

                ' ka, kd and KD are written only when the cell is not null. KD rows from the
                ' file may carry no ka and kd.
                If Not currentRow.IsNull(IMPORT_COLUMN_KA_LOWERCASE) Then
                    sectionRowN.AddChildNode(KA_XML_NODE, CDbl(currentRow.Item(IMPORT_COLUMN_KA_LOWERCASE)))
                End If

                If Not currentRow.IsNull(IMPORT_COLUMN_KD_LOWERCASE) Then
                    sectionRowN.AddChildNode(KD_LOWERCASE_XML_NODE, CDbl(currentRow.Item(IMPORT_COLUMN_KD_LOWERCASE)))
                End If

                If Not currentRow.IsNull(IMPORT_COLUMN_KD) Then
                    sectionRowN.AddChildNode(KD_XML_NODE, CDbl(currentRow.Item(IMPORT_COLUMN_KD)))
                End If
                sectionRowN.AddChildNode(EVAL_ITEM_NUMBER_NODE, currentRow.Item(IMPORT_COLUMN_EVAL_ITEM_NO).ToString, XmlSectionValueNodeType.Text)

                sectionImportTable.AddChildSection(sectionRowN)

                rowIndex = rowIndex + 1

            Next

            sectionThermodynamics.AddChildSection(sectionImportTable)
            sectionThermodynamics.AddChildSection(sectionExcludedPoints)

            section.AddChildSection(sectionThermodynamics)


        Catch exc As Exception
            EvalMessageBox("Thermodynamics: Save: " & exc.StackTrace, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    '''   LoadSettings is only used to load the previously-saved parameter table
    '''   information.  This is necessary to allow the correct statistics to be collected.
    ''' </summary>
    ''' <param name="section">is the section of the xml file from which data can be extracted.</param>
    ''' <remarks></remarks>
    Private Sub LoadSettings(ByVal section As XmlSection)

        Dim dontImportDataCollection As KineticAffinityItemCollection
        Dim dontImportDataCollectionGroup As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection) = _kineticAffinityData.KineticAffinityGroupCollection

        Dim theData As DataTable
        Dim dataCount As Integer
        Dim legalESKeys(9, 0) As String 'dimensioned to last index values
        dataCount = 0
        Dim tempSection As XmlSection
        Dim sectionRowN As XmlSection
        Dim SectionThermodynamics As XmlSection

        Dim includedPoint As Boolean
        Dim evalItemName As String
        Dim temperature As Double
        Dim modelName As String
        Dim modelNumber As String
        Dim evaluationItemIndex As String
        Dim kineticConstant As KineticConstant
        Dim description As String
        Dim KALowerCase As String
        Dim kdLowerCase As String
        Dim KD As String


        Dim importTable As XmlSection
        Dim index As Integer = 0
        theData = _theDataSet.Tables(IMPORT_TABLE)
        Dim proceed As Boolean = True


        ' Any exception ends loading without a message, keeping the rows read so far.
        Try
            SectionThermodynamics = section.GetSection(THERMODYNAMICS_XML_SECTION)
            If Not SectionThermodynamics Is Nothing Then


                tempSection = (New XmlSection(SectionThermodynamics.GetNode(EVAL_ITEM_NAME_XML_NODE)))
                _name = tempSection.GetString

                If SectionThermodynamics.ContainsSetting(LIGAND_XML_NODE) Then
                    _kineticAffinityData.Ligand = (SectionThermodynamics.GetString(LIGAND_XML_NODE))
                Else 'add message for depricated format
                    _kineticAffinityData.Ligand = String.Empty
                End If
                tempSection = (New XmlSection(SectionThermodynamics.GetNode(SAMPLE_XML_NODE)))
                _kineticAffinityData.Sample = tempSection.GetString
                tempSection = (New XmlSection(SectionThermodynamics.GetNode(MODEL_XML_NODE)))
                _kineticAffinityData.Model = tempSection.GetString
                tempSection = (New XmlSection(SectionThermodynamics.GetNode(EVAL_TEMPERATURE_XML_SECTION)))
                ' Val reads the leading number with "." as the decimal point whatever the
                ' current culture, and gives 0 for text it cannot read.
                _kineticAffinityData.EvaluationTemperature = Val(tempSection.GetString())

                ' Files without this setting are opened with the linear van't Hoff fit.
                If SectionThermodynamics.ContainsSetting(IS_VANT_HOFF_FITTING_LINEAR_XML_SECTION) Then
                    _isFittingLinear = SectionThermodynamics.GetBoolean(IS_VANT_HOFF_FITTING_LINEAR_XML_SECTION)
                Else
                    _isFittingLinear = True
                End If

                importTable = SectionThermodynamics.GetSection(IMPORT_TABLE_XML_SECTION)

                'Update all lines
                AddColumnsToDataTable(theData)

                ' Reads RowSection1, RowSection2, ... until the first missing number, so a gap
                ' ends the table at that point.
                While proceed
                    index = index + 1
                    sectionRowN = importTable.GetSection(ROW_XML_SECTION & index)

                    If sectionRowN Is Nothing Then
                        proceed = False
                        Exit While
                    End If

                    tempSection = New XmlSection(sectionRowN.GetNode(INCLUDED_POINT_XML_NODE))

                    ' Only the text "true" in any case ticks the row; anything else leaves it
                    ' unticked.
                    If tempSection.GetString().ToUpper = "TRUE" Then
                        includedPoint = True
                    Else
                        includedPoint = False
                    End If
                    tempSection = New XmlSection(sectionRowN.GetNode(KINETIC_AFFINITY_ITEM_NAME_XML_NODE))

                    evalItemName = tempSection.GetString
                    tempSection = New XmlSection(sectionRowN.GetNode(TEMPERATURE_XML_NODE))
                    temperature = tempSection.GetDouble

                    tempSection = New XmlSection(sectionRowN.GetNode(MODEL_NAME_XML_NODE))

                    modelName = tempSection.GetString
                    tempSection = New XmlSection(sectionRowN.GetNode(MODEL_NUMBER_XML_NODE))
                    modelNumber = tempSection.GetString
                    tempSection = New XmlSection(sectionRowN.GetNode(DESCRIPTION_XML_NODE))
                    description = tempSection.GetString

                    If sectionRowN.ContainsSetting(KA_XML_NODE) Then
                        tempSection = New XmlSection(sectionRowN.GetNode(KA_XML_NODE))
                        ' Written back with the invariant culture because AddNewImportTableRow
                        ' parses these strings with InvariantInfo.
                        KALowerCase = tempSection.GetDouble().ToString(NumberFormatInfo.InvariantInfo)
                    Else
                        KALowerCase = ""
                    End If
                    If sectionRowN.ContainsSetting(KD_LOWERCASE_XML_NODE) Then
                        tempSection = New XmlSection(sectionRowN.GetNode(KD_LOWERCASE_XML_NODE))
                        kdLowerCase = tempSection.GetDouble().ToString(NumberFormatInfo.InvariantInfo)
                        ' A saved kd makes the row a ka/kd row, and its KD is then recomputed
                        ' from ka and kd. Without kd the row is treated as a KD-only row.
                        kineticConstant = Thermodynamics.KineticConstant.kLowerCase
                    Else
                        kdLowerCase = ""
                        kineticConstant = Thermodynamics.KineticConstant.KD
                    End If

                    tempSection = New XmlSection(sectionRowN.GetNode(KD_XML_NODE))
                    ' Read without a presence check. SaveSettings always writes KD for rows
                    ' built by this class, since both row kinds fill that cell.
                    KD = tempSection.GetDouble().ToString(NumberFormatInfo.InvariantInfo)

                    tempSection = New XmlSection(sectionRowN.GetNode(EVAL_ITEM_NUMBER_NODE))
                    evaluationItemIndex = tempSection.GetString()

                    'Which of three cases applies?
                    AddNewImportTableRow(theData, evalItemName, temperature, modelName, modelNumber, _
                                                          KALowerCase, kdLowerCase, KD, kineticConstant, description, _
                                                          evaluationItemIndex, includedPoint)

                End While

            End If

        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Load the exclude status of the eval items from the current session    
    ''' Set eval data from storage only for the special property "included".
    ''' </summary>
    ''' <param name="section">XML section for load</param>
    ''' <remarks></remarks>
    Private Sub LoadExcludedPointsSettings(ByVal section As XmlSection)
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)
        Dim theKineticAffinityItemCollection As KineticAffinityItemCollection
        Dim sectionRowN As XmlSection
        Dim sectionThermodynamics As XmlSection
        Dim sectionExcludePoint As XmlSection
        Dim node As System.Xml.XmlNode


        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection


        sectionThermodynamics = section.GetSection(THERMODYNAMICS_XML_SECTION)
        sectionExcludePoint = sectionThermodynamics.GetSection(EXCLUDED_POINT_SECTION)

        For Each node In sectionExcludePoint.GetChildNodes
            sectionRowN = New XmlSection(node)


            'For each set of Ligand and sample
            For Each groupKey As LigandSampleKey In currentKineticAffinityGroupCollection.Keys

                theKineticAffinityItemCollection = currentKineticAffinityGroupCollection(groupKey)

                ' The saved key is applied in every ligand and sample group that contains it.
                If theKineticAffinityItemCollection.KineticAffinityItemSet.ContainsKey(sectionRowN.GetString) Then
                    CType(theKineticAffinityItemCollection.KineticAffinityItemSet.Item(sectionRowN.GetString), KineticAffinityItem).Included = False
                End If
            Next

        Next
    End Sub

#End Region

#Region "Thermodynamic Fitting methods"

    Private Function CalculateR2(ByVal xArray() As Double, _
                                    ByVal yArray() As Double, _
                                    ByRef expression As Expression) As Double
        Dim i As Integer
        Dim SSe, SSt As Double
        Dim ymean As Double
        Dim yEstimate() As Double

        ' Fewer than two points or mismatched lengths give NaN, which the text boxes then show
        ' as R².
        If xArray.Length < 2 Or yArray.Length <> xArray.Length Then
            Return Double.NaN
        End If

        ymean = 0.0
        For i = 0 To yArray.Length - 1
            ymean += yArray(i)
        Next
        ymean = ymean / yArray.Length

        SSe = 0.0
        SSt = 0.0

        yEstimate = expression.Calculate(xArray)

        For i = 0 To xArray.Length - 1
            SSe += (yEstimate(i) - yArray(i)) ^ 2
            SSt += (ymean - yArray(i)) ^ 2
        Next

        ' With all y values equal, SSt is 0 and the result becomes NaN or negative infinity
        ' instead of a value between 0 and 1.
        Return 1.0 - SSe / SSt
    End Function


    Private Function CalculateLinearFit(ByVal curveType As ChartType, ByVal xArray() As Double, ByVal yArray() As Double, _
         ByRef expr As Expression, ByRef parameterValuesGlobal As ArrayList, ByRef R2 As Double, ByRef standardErrors As ArrayList) As Boolean

        Dim parameter As ExpressionParameter
        Dim Rval As String
        Dim ln_Astr As String

        ' R is written as text with the invariant culture, so the expression always holds
        ' "8.314" whatever the current culture. The display code divides by the same 8.314.
        Rval = (8.314).ToString(Globalization.NumberFormatInfo.InvariantInfo)

        ' Natural log of a fixed constant that enters the Eyring line as the offset Log_BP.
        ' AddFittingParametersToField and PrintThirdPage add the same value back to the shown
        ' intercept, so all three copies must stay identical.
        Dim LnLP As Double = System.Math.Log(2.0814479638009052E+10)
        ln_Astr = LnLP.ToString(Globalization.NumberFormatInfo.InvariantInfo)

        If (curveType = ChartType.VantHoff) Then
            ' The van't Hoff line is ln KD = (H/R)·(1/T) - S/R. The slope is therefore H/R and
            ' the intercept is -S/R, which is how AddFittingParametersToField and
            ' PrintThirdPage turn H and S back into slope and intercept.
            expr = New Expression("H / R * x - S / R", "x")
            ' Start value for H is the slope between the points at the smallest and largest x,
            ' multiplied by R, because the line's slope is H/R. S starts at 0.
            expr.AddParameter("H", ParameterFitType.Fit, False, "((YAtXMax-YAtXMin)/(XMax-XMin))*" & Rval)
            expr.AddParameter("S", ParameterFitType.Fit, False, "0.0")
            expr.AddParameter("R", ParameterFitType.Constant, False, Rval)
        Else
            ' The Eyring line is ln(k/T) = -(H/R)·(1/T) + S/R + Log_BP. The slope is therefore
            ' -H/R and the intercept is S/R + Log_BP, and the start value for H carries the
            ' minus sign.
            expr = New Expression("-H / R * x + S / R + Log_BP", "x")
            expr.AddParameter("H", ParameterFitType.Fit, False, "(-(YAtXMax-YAtXMin)/(XMax-XMin))*" & Rval)
            expr.AddParameter("S", ParameterFitType.Fit, False, "0.0")
            expr.AddParameter("R", ParameterFitType.Constant, False, Rval)
            expr.AddParameter("Log_BP", ParameterFitType.Constant, False, ln_Astr)
        End If

        Try
            ' Only a FittingError turns into False, which lets callers revert the last point
            ' change. Every other math exception propagates.
            expr.Fit(xArray, yArray)
        Catch ex As Math.SolratoMathException
            If ex.Type = Math.SolratoMathExceptionType.FittingFailed Then
                Return False
            Else
                Throw
            End If
        End Try

        ' Parameter H is in J/mol * Temperature in K = J/Mol !!
        parameter = expr.GetParameter("H")
        parameterValuesGlobal.Add(parameter.Value)
        standardErrors.Add(parameter.StandardError)

        ' Parameter S is in J/mol/K * Temperature in K = J/Mol !!
        parameter = expr.GetParameter("S")
        parameterValuesGlobal.Add(parameter.Value)
        standardErrors.Add(parameter.StandardError)

        R2 = CalculateR2(xArray, yArray, expr)

        Return True
    End Function

    Private Function CalculateNonLinearFit(ByVal xArray() As Double, ByVal yArray() As Double, _
        ByRef expr As Expression, ByRef parameterValuesGlobal As ArrayList, ByRef corrCoefficient As Double, ByRef standardErrors As ArrayList) As Boolean

        Dim parameter As ExpressionParameter
        Dim Rval As String
        Dim Tval As String

        Rval = (8.314).ToString(Globalization.NumberFormatInfo.InvariantInfo)
        ' T0 is the evaluation temperature in Kelvin, so Cp, H and S from this fit refer to
        ' that temperature. Example: 25 °C gives T0 = 298.15.
        Tval = (CELCIUS_CORRECTION + _kineticAffinityData.EvaluationTemperature).ToString(NumberFormatInfo.InvariantInfo)

        ' Correspondes to equation 37 in the technical-note-thermodynamics-... (version 24.10.2005)
        expr = New Expression("(ln(T0) * Cp + Cp - S) / R + x * (H - Cp * T0) / R - ln(1/x) * Cp / R", "x")
        ' All three free parameters start at 0. The fit needs at least
        ' MINIMUM_OF_NON_LINEAR_FITTING included points, which the UI handlers enforce before
        ' switching.
        expr.AddParameter("H", ParameterFitType.Fit, False, "0.0")
        expr.AddParameter("S", ParameterFitType.Fit, False, "0.0")
        expr.AddParameter("Cp", ParameterFitType.Fit, False, "0.0")
        expr.AddParameter("T0", ParameterFitType.Constant, False, Tval)
        expr.AddParameter("R", ParameterFitType.Constant, False, Rval)

        Try
            expr.Fit(xArray, yArray)
        Catch ex As Math.SolratoMathException
            If ex.Type = Math.SolratoMathExceptionType.FittingFailed Then
                Return False
            Else
                Throw
            End If
        End Try

        ' Parameter H is in J/mol * T in K = J/Mol
        parameter = expr.GetParameter("H")
        parameterValuesGlobal.Add(parameter.Value)
        standardErrors.Add(parameter.StandardError)


        ' Parameter S is in J/mol/K * T in K = J/mol
        parameter = expr.GetParameter("S")
        parameterValuesGlobal.Add(parameter.Value)
        standardErrors.Add(parameter.StandardError)

        parameter = expr.GetParameter("Cp")
        parameterValuesGlobal.Add(parameter.Value)
        standardErrors.Add(parameter.StandardError)

        ' For the non-linear fit the "correlation coefficient" field receives Chi², not R².
        ' The van't Hoff text box and the print page then label it Chi².
        corrCoefficient = expr.Chi2

        Return True
    End Function

#End Region

#Region "Chart & Grid Display"

    ''' <summary>
    ''' This method updates and parameter, parameter summary grid and the chart.
    ''' </summary>
    ''' <param name="evalMode">Create, Edit or Result mode</param>
    ''' <remarks></remarks>
    Private Sub FillGridsAndChart(ByVal evalMode As EvaluationMode)
        ' Messages are hidden first. PlotData shows them again for charts that still lack ka
        ' or kd.
        _thermodynamicUserControl.MessageEyringAssPlotLabel.Visible = False
        _thermodynamicUserControl.MessageEyringDissPlotLabel.Visible = False
        _thermodynamicUserControl.MessageVantHoffPlotLabel.Visible = False

        PlotData(_thermodynamicUserControl.VantHoffChart, ChartType.VantHoff)
        PlotData(_thermodynamicUserControl.EyringAssociationChart, ChartType.EyringAssociation)
        PlotData(_thermodynamicUserControl.EyringDisChart, ChartType.EyringDissociation)
        If EvaluationManager.FitStatistics = FitStatistics.StandardError Then
            ' Grid columns 3 and 4 are the SE and T-value columns of the parameter table. Only
            ' the one chosen by the fit-statistics setting is shown.
            _thermodynamicUserControl.ParameterGrid.Model.Cols.Hidden(3) = False
            _thermodynamicUserControl.ParameterGrid.Model.Cols.Hidden(4) = True
        Else
            _thermodynamicUserControl.ParameterGrid.Model.Cols.Hidden(3) = True
            _thermodynamicUserControl.ParameterGrid.Model.Cols.Hidden(4) = False
        End If

        ' The parameter table is rebuilt here from the latest fitted values, so this must
        ' follow a recalculation.
        UpdateThermodynamicParameterGrid(evalMode)

        PlotOverviewData(_overViewUserControl.KaChart, ChartType.KA_lower_case)
        PlotOverviewData(_overViewUserControl.KdChart, ChartType.KD_lower_case)
        PlotOverviewData(_overViewUserControl.KbigDChart, ChartType.KD)


        UpdateOverViewGrid(evalMode)
    End Sub

    Private Sub ClearChart(ByVal chart As AxBchart)
        ' Removes points and curves, then rescales, which also turns automatic redraw back on.
        chart.AutoRedraw = False
        BChart5.cPointRemoveAll(chart.lChart)
        BChart5.cCrvDeleteAll(chart.lChart)
        RedrawChart(chart)
    End Sub

    ''' <summary>
    '''   PlotOverviewData takes the kd or ka or KD data and plots it directly against the
    '''   temperature rather than 1/T.  Because this overview chart happens directly after
    '''   importing data, the assumption is made that the data is all included and analyzed
    '''   as is.  No excluded data or additional point information is taken into account as
    '''   there is no fitting in this plot.
    ''' </summary>
    Private Sub PlotOverviewData(ByVal chart As AxBchart, ByVal currentChartType As ChartType)
        Dim markerStyle As psMarkerStyle
        Dim pointTagLabel As String
        Dim groupKey As LigandSampleKey
        Dim temperature, yValue As Double
        Dim theKineticAffinityItem As KineticAffinityItem
        Dim theItemCollection As ArrayList
        Dim theKineticAffinityItemCollection As KineticAffinityItemCollection
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)

        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection


        Try

            groupKey = New LigandSampleKey(_kineticAffinityData.Ligand, _kineticAffinityData.Sample)
            theKineticAffinityItemCollection = currentKineticAffinityGroupCollection(groupKey)
            theItemCollection = theKineticAffinityItemCollection.KineticAffinityItemSet.Items


            chart.AutoRedraw = False
            BChart5.cPointRemoveAll(chart.lChart)
            For Each theKineticAffinityItem In theItemCollection
                temperature = theKineticAffinityItem.Temperature
                ' This check is on the Celsius value, so items measured at exactly 0 °C do not
                ' appear in these overview charts.
                If Not temperature = 0 Then
                    If theKineticAffinityItem.Included Then
                        markerStyle = MENU_EXCLUDEPOINT_INDEX
                    Else
                        markerStyle = MARKER_STYLE_EXCLUDED
                    End If
                    ' The overview charts plot the raw constant against temperature in °C and
                    ' use no fit. Excluded points still appear, drawn with the excluded
                    ' marker.
                    If currentChartType = ChartType.KD Then yValue = theKineticAffinityItem.KD
                    If currentChartType = ChartType.KA_lower_case Then yValue = theKineticAffinityItem.Ka
                    If currentChartType = ChartType.KD_lower_case Then yValue = theKineticAffinityItem.KdLowerCase

                    pointTagLabel = theKineticAffinityItem.Temperature & "°C" & ": " & Format(yValue, FORMAT_DOUBLE)

                    If ValueIsValid(yValue) And Not temperature = 0 Then
                        AddPointInPlot(temperature, yValue, chart, markerStyle, Color.Red, pointTagLabel, _
                                        theKineticAffinityItem.EvaluationItemName, theKineticAffinityItem.ModelNumber, theKineticAffinityItem.EvaluationItemIndex)
                    End If
                End If
            Next

            RedrawChart(chart)

        Catch ex As Exception
            EvalMessageBox("Thermodynamics: PlotOverviewData: " & ex.StackTrace, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    '''   Plots every point of the selected ligand/sample combination and the fitted curve.
    '''   The standard x value for the van't Hoff and Eyring charts is 1/absolute temp in Kelvin.
    '''   For each point, the logarithm of KD (van't Hoff) or of ka/T and kd/T (Eyring) is
    '''   plotted as y value. Excluded points get a different marker style.
    '''   AddPointInPlot adds the actual bchart information to the chart and adds the tag and
    '''   label info.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PlotData(ByVal chart As AxBchart, ByVal currentChartType As ChartType)
        Dim markerStyle As psMarkerStyle
        Dim pointTagLabel As String
        Dim theExpression As Expression = Nothing
        Dim yMaxExpression As String = ""
        Dim groupKey As LigandSampleKey
        Dim temperature As Double
        Dim xMin As Double = Double.MaxValue
        Dim xMax As Double = Double.MinValue
        Dim xValue, yValue As Double
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)

        Dim theItemCollection As ArrayList
        Dim xArray(0) As Double
        Dim yArray(0) As Double
        Dim dataPointCounter As Integer = 0

        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection

        groupKey = New LigandSampleKey(_kineticAffinityData.Ligand, _kineticAffinityData.Sample)

        'Set a reference to the itemCollection which contains the items 
        'for the this specific ligand-sample combination   
        theItemCollection = currentKineticAffinityGroupCollection(groupKey).KineticAffinityItemSet.Items


        'Show message if a log(-ka/Temperature) or log (-kdlowerCase/Temperature) 
        If currentChartType <> ChartType.VantHoff Then

            ' Any item, included or excluded, without ka or kd clears the whole Eyring chart
            ' and shows the message. This is the same rule that makes CalculateFittingCurve
            ' skip the Eyring fit.
            For Each currentKineticAffinityItem As KineticAffinityItem In theItemCollection

                If Double.IsNaN(currentKineticAffinityItem.Ka) And currentChartType = ChartType.EyringAssociation Then
                    _thermodynamicUserControl.MessageEyringAssPlotLabel.Text = MSG_KA_NOT_VALID
                    _thermodynamicUserControl.MessageEyringAssPlotLabel.Visible = True

                    ClearChart(chart)
                    Return

                ElseIf Double.IsNaN(currentKineticAffinityItem.KdLowerCase) And currentChartType = ChartType.EyringDissociation Then
                    _thermodynamicUserControl.MessageEyringDissPlotLabel.Text = MSG_KDLOWERCASE_NOT_VALID
                    _thermodynamicUserControl.MessageEyringDissPlotLabel.Visible = True

                    ClearChart(chart)
                    Return
                ElseIf Double.IsNaN(currentKineticAffinityItem.KD) And currentChartType = ChartType.VantHoff Then
                    _thermodynamicUserControl.MessageVantHoffPlotLabel.Text = MSG_KD_NOT_VALID
                    _thermodynamicUserControl.MessageVantHoffPlotLabel.Visible = True

                End If
            Next

        End If

        chart.AutoRedraw = False

        BChart5.cPointRemoveAll(chart.lChart)
        BChart5.cCrvDeleteAll(chart.lChart)


        For Each currentKineticAffinityItem As KineticAffinityItem In theItemCollection

            temperature = currentKineticAffinityItem.Temperature + CELCIUS_CORRECTION

            If Not temperature = 0 Then

                'Set markerstyle depending if the item is included or excuded
                If currentKineticAffinityItem.Included Then
                    ' The curve's x range covers only included points, so excluded points can
                    ' lie outside the drawn line.
                    markerStyle = MENU_EXCLUDEPOINT_INDEX
                    xMin = System.Math.Min(xMin, 1 / temperature)
                    xMax = System.Math.Max(xMax, 1 / temperature)
                Else
                    markerStyle = MARKER_STYLE_EXCLUDED
                End If


                'Calculate the yvalue for the given type of Plot
                'Calculate the xValue depnding on the kind of Plot: Thermodynamic
                'or Eyring Ass. or Diss.
                If currentChartType = ChartType.VantHoff Then
                    ' Despite the names, xValue holds the plotted y coordinate (the logarithm)
                    ' and yValue holds the raw constant shown in the point label.
                    xValue = System.Math.Log(currentKineticAffinityItem.KD)
                    yValue = currentKineticAffinityItem.KD
                ElseIf currentChartType = ChartType.EyringAssociation Then
                    xValue = System.Math.Log(currentKineticAffinityItem.Ka / temperature)
                    yValue = currentKineticAffinityItem.Ka
                ElseIf currentChartType = ChartType.EyringDissociation Then
                    xValue = System.Math.Log(currentKineticAffinityItem.KdLowerCase / temperature)
                    yValue = currentKineticAffinityItem.KdLowerCase
                End If

                pointTagLabel = currentKineticAffinityItem.Temperature & "°C" & ": " & Format(yValue, FORMAT_DOUBLE)

                If ValueIsValid(xValue) And Not temperature = 0 Then


                    'plot the data
                    AddPointInPlot(1 / temperature, xValue, chart, markerStyle, Color.Red, pointTagLabel, _
                                    currentKineticAffinityItem.EvaluationItemName, currentKineticAffinityItem.ModelNumber, currentKineticAffinityItem.EvaluationItemIndex)

                    ReDim Preserve xArray(dataPointCounter)
                    ReDim Preserve yArray(dataPointCounter)

                    xArray(dataPointCounter) = 1 / temperature
                    yArray(dataPointCounter) = xValue

                    dataPointCounter += 1
                End If
            End If
        Next

        If currentChartType = ChartType.VantHoff Then
            theExpression = _calculatedVantHoffCurveExpression
            yMaxExpression = PLOT_NAME_VANT_HOFF

        ElseIf currentChartType = ChartType.EyringAssociation Then
            theExpression = _calculatedEyringAssociationCurveExpression
            yMaxExpression = PLOT_NAME_EYRING_ASSOCIATION

        ElseIf currentChartType = ChartType.EyringDissociation Then
            theExpression = _calculatedEyringDissociationCurveExpression
            yMaxExpression = PLOT_NAME_EYRING_DISSOCIATION
        End If

        ' The curve is skipped when all plotted points coincide, including the case of no
        ' plotted point. The arrays still hold the single zero element then.
        If Not AllDataPointsHaveSameXAndYValues(xArray, yArray) Then
            DrawCurve(chart, theExpression.BChart5Expression, xMax, xMin, Color.Black, yMaxExpression)
        End If

        RedrawChart(chart)
    End Sub

    ''' <summary>
    '''    In the case where a user has selected a set of points that lead to a linear fit,
    '''    then by selecting a point, this set of points will reduce to only one.  The resultant
    '''    y values will be fit to a line and the user will see a perfect fit of a 1-dimensional
    '''    line.  In other words, if only one point is found (greater than infinity, infinity,
    '''    or any other valid value) then a linear fit will be performed.   So here we go above
    '''    and beyond to make the statistics perform as expected.  The maximum R2 test is true
    '''    only when, sum(y_array) - sum(yfit) = 0, in other words when any given yi - yfiti = 0
    '''    During calculation of the linear fit, if a linear fit is calculated, the convergeance
    '''    radius will be equal to 0.0 making the corr_coeff = 1.0. (as logica deduction would have
    '''    predicted).  If the set was touched and still reduced to a single point vased on the
    '''    user's selection manipulations, then this is the only situation when this will happen.
    ''' </summary>
    ''' <param name="xValue"></param>
    ''' <param name="yValue"></param>
    ''' <remarks></remarks>
    Private Function AllDataPointsHaveSameXAndYValues(ByVal xValue() As Double, ByVal yValue() As Double) As Boolean
        Dim xLastNotEqual As Boolean
        Dim yLastNotEqual As Boolean
        Dim index As Integer
        Dim numberOfData As Integer
        numberOfData = xValue.Length
        ' The arrays always have at least one element because the callers dimension them with
        ' (0), so reading index 0 does not fail. It returns True only when every x and every y
        ' equal the first.
        Dim x As Double = xValue(0)
        Dim y As Double = yValue(0)

        For index = 0 To numberOfData - 1
            If (x <> xValue(index)) Then xLastNotEqual = True
            If (y <> yValue(index)) Then yLastNotEqual = True
            x = xValue(index)
            y = yValue(index)
        Next

        If xLastNotEqual Or yLastNotEqual Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    '''    Puts points into the plot
    ''' </summary>
    ''' <param name="xValue">x value a double</param>
    ''' <param name="yValue">y value as a double</param>
    ''' <remarks></remarks>
    Private Function AddPointInPlot(ByVal xValue As Double, ByVal yValue As Double, ByVal chart As AxBchart, ByVal markerStyle As psMarkerStyle, ByVal color As Color, ByVal labelText As String, ByVal evaluationItemName As String, ByVal modelNo As Integer, ByVal evaluationItemNo As Integer) As Integer
        Try
            Dim item As New bcPointItem

            item.X = xValue
            item.Y = yValue
            item.Style.MarkerStyle = markerStyle
            item.Style.Color = Convert.ToUInt32(RGB(color.R, color.G, color.B))
            ' Tag has the same layout as the item key built in ImportData. It is rebuilt from
            ' the Integer modelNo, so it matches the key only when the stored model number
            ' text is a plain integer such as "2".
            item.Tag = evaluationItemName & SEPARATOR & modelNo.ToString & SEPARATOR & evaluationItemNo
            item.Data.Label = labelText
            item.LabelOrientation = BchartLib.piLabelOrientation.piORIENT_270
            item.LabelPlacement = piLabelPlacement.piPLACE_OUTSIDE_TOP_RIGHT
            item.AllowExport = True

            If _isPointLabelsIncluded Then
                item.LabelVisible = 1
            Else
                item.LabelVisible = 0
            End If

            Return BChart5.cPointAdd(chart.lChart, item)

        Catch ex As Exception
            EvalMessageBox("Thermodynamics - AddPointInPlot : " & ex.StackTrace, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Function

    ''' <summary>
    '''    Draws the curve
    ''' </summary>
    Private Sub DrawCurve(ByVal chart As AxBchart, ByVal expression As String, ByVal maxValue As Double, ByVal minValue As Double, ByVal color As Color, ByVal curveName As String)
        Dim curveSkip As Integer = 0
        Dim curveRes As Integer = 1

        Dim retCode As Integer

        ' The curve runs from the smallest to the largest included x. The callers pass the
        ' maximum first, and it is swapped into place here.
        retCode = BChart5.cCrvExprCreate(chart.lChart, curveName, expression, minValue, maxValue, curveSkip, curveRes, RGB(color.R, color.G, color.B))
        If retCode < 0 Then
            Throw New BChartException("cCrvExprCreate", retCode)
        End If
    End Sub

    Private Sub RedrawChart(ByVal chart As AxBchart)

        'Local redraw, keep margin, no automatic redraw
        Dim xAxisOptions As Integer = 28
        Dim yAxisOptions As Integer = 28

        BChartRescaleLocal(chart, False, xAxisOptions, yAxisOptions)

        chart.AutoRedraw = True

    End Sub

    Public Sub BChartRescaleLocal(ByVal chart As AxBchart, ByVal keepZoomStack As Boolean, Optional ByVal xAxisOptions As Integer = 16, Optional ByVal yAxisOptions As Integer = 16)
        Dim retCode As Integer
        Dim redrawValue As Boolean
        Dim coll As Collection
        Dim zoomScaleValue As Integer
        Dim zoomScaleValue1 As String

        coll = New Collection

        'Axis 0 is the x axis, axis 2 the y axis
        chart.AxisId = 2
        chart.AxisId = 0
        ' AxisId chooses the axis that the following property reads and writes apply to. The
        ' auto-scale state of both axes is read before anything is reset.
        Dim autoScaleX As Boolean = chart.AxisAutoScale <> 0
        chart.AxisId = 2
        Dim autoScaleY As Boolean = chart.AxisAutoScale <> 0
        redrawValue = chart.AutoRedraw
        chart.AutoRedraw = False
        If keepZoomStack Then
            ' When keepZoomStack is set, every saved zoom scale is popped and kept so the
            ' stack can be rebuilt after the axes are rescaled.
            retCode = BChart5.cZoomGetStackSize(chart.lChart)
            If retCode = 0 Or retCode = -13 Then
                retCode = BChart5.cZoomPushScale(chart.lChart)
            End If
            Do
                'Save current zoom scale in the collection
                zoomScaleValue = 0
                zoomScaleValue1 = BChart5.cAttrStreamGetStr(chart.lChart, 1, zoomScaleValue)
                retCode = BChart5.cZoomPopScale(chart.lChart)
                If retCode = 0 Then
                    If coll.Count > 0 Then
                        ' Each popped scale goes to the front, so the collection ends up
                        ' ordered from the oldest scale to the most recent.
                        coll.Add(zoomScaleValue1, Key:=Nothing, Before:=1, After:=Nothing)
                    Else
                        coll.Add(zoomScaleValue1, Key:=Nothing, Before:=Nothing, After:=Nothing)
                    End If
                End If
            Loop Until retCode <> 0
        End If
        chart.ClearZoomStack()
        chart.AxisAutoScaleValid = True
        chart.AxisId = 0
        If autoScaleX Then
            chart.AxisAutoScale = 3
            retCode = BChart5.cAxisAdjustScale(chart.lChart, 0, xAxisOptions)
        Else
            chart.AxisAutoScale = 0
        End If
        chart.AxisId = 2
        If autoScaleY Then
            chart.AxisAutoScale = 3
            retCode = BChart5.cAxisAdjustScale(chart.lChart, 2, yAxisOptions)
        Else
            chart.AxisAutoScale = 0
        End If
        ' AxisId is still 2 here, so only the y axis falls back to its fixed limits when auto
        ' scaling gives an empty or reversed range.
        If chart.AxisAutoMin >= chart.AxisAutoMax Then
            chart.AxisAutoMin = chart.AxisMin
            chart.AxisAutoMax = chart.AxisMax
        End If
        chart.AxisId = 0
        If keepZoomStack Then
            'Restore Zoom Stack
            For Each zoomScaleValue1 In coll
                ' Pushing from the oldest scale forward restores the stack with the most
                ' recent zoom on top.
                retCode = BChart5.cZoomPushScale(chart.lChart)
                retCode = BChart5.cAttrStreamSet(chart.lChart, 1, zoomScaleValue1)
            Next
        End If
        chart.AutoRedraw = redrawValue
    End Sub

#End Region

#Region "Form & Grid Display"

    ''' <summary>
    '''   The Import coming into the User Control will have either the kinetic, affinity or both
    '''   within the data collection, and can be packed with the appropriate values as long as
    '''   the EvaluationItemDataUserControl is not set to the by default "None" in ModelComboBox.
    '''   For setting up the tables, this very fact matters.  The tables will be set up empty if
    '''   the State of the KineticAffinityUserControl is Edit.... this is because the data has
    '''   not been obtained as of yet.  But in the Result state, the data has been gathered and
    '''   so will be available.
    '''   this implementation makes the same code work for Edit and Result.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateResultForm(ByVal openFile As Boolean)

        Dim contextMenuResultImportGrid As New ContextMenu
        Dim contextMenuResultThermoGrid As New ContextMenu
        Dim contextMenuResultOverViewGrid As New ContextMenu

        ' _thermodynamicResultForm may already be opened when the Kinetics Affinity tab is being loaded.
        If _thermodynamicResultForm Is Nothing Then
            ' The result form is created once and reused on later edits.
            _thermodynamicResultForm = New ThermodynamicsResultForm
            _thermodynamicResultForm.Initialize(Me, _name)
        End If

        _thermodynamicUserControl = Nothing
        _importEvaluationUserControl = Nothing
        _overViewUserControl = Nothing
        _thermodynamicUserControl = _thermodynamicResultForm._thermodynamicsUserControl
        _importEvaluationUserControl = _thermodynamicResultForm._importEvaluationsUserControl
        _overViewUserControl = _thermodynamicResultForm._overViewUserControl

        ' Edit mode refills the ligand list from the shared data and selects the stored
        ' ligand.
        LoadLigandField(EvaluationMode.Edit)
        LoadSampleField(EvaluationMode.Result)
        LoadModelField(EvaluationMode.Result)

        _gridResultThermoWrapper = New GridDataBoundWrapper(_thermodynamicResultForm._thermodynamicsUserControl.ParameterGrid)
        _gridResultImportWrapper = New GridDataBoundWrapper(_thermodynamicResultForm._importEvaluationsUserControl.ImportGrid)
        _gridResultOverViewWrapper = New GridDataBoundWrapper(_thermodynamicResultForm._overViewUserControl.ParameterGrid)


        'Sets the Show values and Check box status to the defualt value
        InitiateControls(EvaluationMode.Result, openFile)

        With _gridResultImportWrapper
            .BeginUpdate()
            _importEvaluationUserControl.Init(_gridResultImportWrapper, _
                                                EvaluationMode.Result, _
                                                _theDataSet.Tables(IMPORT_TABLE).Columns.IndexOf(IMPORT_COLUMN_IMPORT), _
                                                _theDataSet.Tables(IMPORT_TABLE).Columns.IndexOf(IMPORT_COLUMN_MODEL_NUMBER), _
                                                _theDataSet.Tables(IMPORT_TABLE).Columns.IndexOf(IMPORT_COLUMN_EVAL_ITEM_NO))
            .SetDataSource(_theDataSet.Tables(IMPORT_TABLE))
            FormatImportTableHeaders(_gridResultImportWrapper)


            .AddCopyPasteMenu(contextMenuResultImportGrid, True)


            .EndUpdate()
        End With

        With _gridResultThermoWrapper
            .BeginUpdate()
            _thermodynamicUserControl.Init(_gridResultThermoWrapper, _evaluationMode)

            .SetDataSource(_theDataSet.Tables(THERMODYNAMICS_PARAMETER_TABLE))

            FormatThermoTable(_gridResultThermoWrapper)

            .AddCopyPasteMenu(contextMenuResultThermoGrid, True)
            .EndUpdate()
        End With

        With _gridResultOverViewWrapper
            .BeginUpdate()
            _overViewUserControl.Init(_gridResultOverViewWrapper, _evaluationMode)

            .SetDataSource(_theDataSet.Tables(IMPORT_TABLE))

            .AddCopyPasteMenu(contextMenuResultOverViewGrid, True)

            _gridResultOverViewWrapper.SortAscending(TEMPERATURE_XML_NODE)
            .EndUpdate()
        End With


        FillGridsAndChart(_evaluationMode)

        With _thermodynamicUserControl
            AddFittingParametersToField(.VantHoffRichTextBox, _calculatedVantHoffParameterValues, _calculatedVantHoffCorrCoefficient, UNIT_SLOPE_VANT_HOFF, UNIT_INTERCEPT_VANT_HOFF)
            AddFittingParametersToField(.EyringAssociationRichTextBox, _calculatedEyringAssParameterValues, _calculatedEyringAssCorrCoefficient, UNIT_SLOPE_EYRING_ASSOCIATION, UNIT_INTERCEPT_EYRING_ASSOCIATION)
            AddFittingParametersToField(.EyringDisRichTextBox, _calculatedEyringDissParameterValues, _calculatedEyringDissCorrCoefficient, UNIT_SLOPE_EYRING_DISSOCIATION, UNIT_INTERCEPT_EYRING_DISSOCIATION)
        End With

    End Sub

    ''' <summary>
    ''' Add a column to the given data table
    ''' </summary>
    ''' <param name="table">DataTable where is the column to add</param>
    ''' <param name="columnName">Name of the new column</param>
    ''' <param name="FormatType">Data Type of the new column</param>
    ''' <remarks></remarks>
    Private Sub AddColumn(ByVal table As DataTable, ByVal columnName As String, ByVal FormatType As Type)
        table.BeginInit()
        table.Columns.Add(columnName)
        table.Columns(columnName).DataType = FormatType

        ' Only the Import column is editable, so the user can tick rows but cannot change
        ' imported values.
        If columnName = IMPORT_COLUMN_IMPORT Then
            table.Columns(columnName).ReadOnly = False
        Else
            table.Columns(columnName).ReadOnly = True
        End If

        table.EndInit()
    End Sub

    ''' <summary>
    ''' Get the number of active points 
    ''' </summary>
    ''' <param name="ligandName">Selected ligand name</param>
    ''' <param name="analyteName">Selected analyte name</param>
    ''' <returns>-1 if not found otherwise included point count</returns>
    ''' <remarks></remarks>
    Private Function NrOfIncludedPoints(ByVal ligandName As String, ByVal analyteName As String) As Integer
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)
        Dim theItemList As ArrayList
        Dim i As Integer

        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection

        ' Get groupKey to obtain "kineticAffinityItemCollection" from the collection
        Dim groupKey As LigandSampleKey = New LigandSampleKey(ligandName, analyteName)

        If Not currentKineticAffinityGroupCollection.ContainsKey(groupKey) Then
            Return -1
        End If

        theItemList = currentKineticAffinityGroupCollection(groupKey).KineticAffinityItemSet.Items

        i = 0

        For Each theKineticAffinityItem As KineticAffinityItem In theItemList
            If (theKineticAffinityItem.Included) Then
                ' select an included item
                i = i + 1
            End If
        Next

        Return i

    End Function

    ''' <summary>
    ''' Test if a point can be excluded
    ''' </summary>
    ''' <param name="ligandName">Ligand name</param>
    ''' <param name="analyteName">Analyte name</param>
    ''' <returns>Error code about including included data points</returns>
    ''' <remarks></remarks>
    Private Function CanPointBeExcluded(ByVal ligandName As String, ByVal analyteName As String) As String
        Dim count As Integer
        Dim ErrorCode As String = Nothing

        count = NrOfIncludedPoints(ligandName, analyteName)

        If _isFittingLinear Then
            ' Counts the points left after the exclusion. Linear: 3 included leaves 2, which
            ' is allowed, while 2 included is refused. Non-linear needs 5 included to exclude
            ' one. A missing group gives -1 and is always refused.
            If count - 1 < MINIMUM_OF_LINEAR_FITTING Then
                ErrorCode = "A minimum of " & MINIMUM_OF_LINEAR_FITTING & " points is required for linear curve fit."
            End If
        ElseIf count - 1 < MINIMUM_OF_NON_LINEAR_FITTING Then
            ErrorCode = "A minimum of " & MINIMUM_OF_NON_LINEAR_FITTING & " points is required for non-linear curve fit."
        End If

        Return ErrorCode

    End Function

    ''' <summary>
    ''' Check if there enough data available for a desired non-linear estimation/fitting, shows a message to the
    ''' user and switch back to a linear fitting if necessary.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VerifyNonLinearFitting() Handles _thermodynamicForm.VerifyNonLinearFitting
        If NrOfIncludedPoints(_importEvaluationUserControl.SelectedLigand, _importEvaluationUserControl.SampleComboBox.Text) < MINIMUM_OF_NON_LINEAR_FITTING Then
            _thermodynamicUserControl._vantHoffFittingFunctionComboBox.SelectedIndex = 0

            EvalMessageBox("A minimum of " & MINIMUM_OF_NON_LINEAR_FITTING & " points is required for non-linear curve fit." & _
                " Changed to linear fitting.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub AddFittingParametersToField(ByRef parameterControl As RichTextBox, _
                                                ByVal parameterValues As ArrayList, _
                                                ByVal calculatedChi2orR2 As Double, _
                                                ByVal slopeUnit As String, _
                                                ByVal interceptUnit As String)
        Dim LnLP As Double
        Dim R2Text As String
        Dim Chi2Text As String

        LnLP = System.Math.Log(2.0814479638009052E+10)
        ' ChrW(&HB2) is the superscript two, giving "R²" and "Chi ²".
        R2Text = "R" & ChrW(&HB2).ToString
        Chi2Text = "Chi " & ChrW(&HB2).ToString

        parameterControl.Clear()
        parameterControl.Text = "Parameters:" & vbCrLf
        setBoldText(0, "Parameters:".Length, parameterControl)


        ' For the non-linear van't Hoff fit only Chi² is shown, because the slope and
        ' intercept of a line do not apply.
        If parameterControl Is _thermodynamicUserControl.VantHoffRichTextBox AndAlso Not _isFittingLinear Then
            parameterControl.AppendText(Chi2Text & " = " & NumberFormatter.FormatToSignificantDigits(calculatedChi2orR2, 4))
            Return
        End If

        If parameterValues.Count > 0 Then
            Dim slope, intercept As Double
            If parameterControl Is _thermodynamicUserControl.VantHoffRichTextBox Then
                ' Turns fitted H and S back into slope and intercept of the plotted line.
                ' Example: a van't Hoff H of -50000 J/mol gives a slope of -50000/8.314 ≈
                ' -6014 MK. An Eyring H of 40000 J/mol gives a slope of about -4811.
                slope = CDbl(parameterValues.Item(0)) / 8.314
                intercept = -CDbl(parameterValues.Item(1)) / 8.314
            Else
                slope = -CDbl(parameterValues.Item(0)) / 8.314
                intercept = CDbl(parameterValues.Item(1)) / 8.314 + LnLP
            End If
            parameterControl.AppendText("Slope = " & NumberFormatter.FormatToSignificantDigits(slope, 4) & " " & slopeUnit & vbTab)
            parameterControl.AppendText("Intercept = " & NumberFormatter.FormatToSignificantDigits(intercept, 4) & " " & interceptUnit & vbTab)
            parameterControl.AppendText(R2Text & " = " & NumberFormatter.FormatToSignificantDigits(calculatedChi2orR2, 4))
        End If

    End Sub

    ''' <summary>
    ''' Set a bold font in a given richTextBox
    ''' </summary>
    ''' <param name="startPos">set starting position for the font change</param>
    ''' <param name="endPos">set ending position for the font change</param>
    ''' <param name="rtfBox">Given RichTextBox where the font will be changed</param>
    ''' <remarks></remarks>
    Private Sub setBoldText(ByVal startPos As Integer, ByVal endPos As Integer, ByVal rtfBox As RichTextBox)
        ' RichTextBox.Select takes a start and a length. With start 0, endPos works as the
        ' length.
        rtfBox.Select(startPos, endPos)
        rtfBox.SelectionFont = New Drawing.Font(rtfBox.Font, FontStyle.Bold)
    End Sub


    ''' <summary>
    ''' This function generates the Name of Thermodynamics Result Form   
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GenerateWindowName()
        Dim _windowNameSuffix As Integer = 2
        Dim evaluationNameMaxLength As Integer

        evaluationNameMaxLength = _evaluationManager.EvaluationNameMaxLength
        ' The window name is derived from the selected sample.
        _name = _importEvaluationUserControl.SampleComboBox.Text
        'trim to maximum name length minus 2 to leave room for frame type abreviation
        If _name.Length > evaluationNameMaxLength - 2 Then _name = _name.Substring(0, evaluationNameMaxLength - 2)

        ' Adds a numeric suffix starting at 2 until the name is accepted, for example "Sample
        ' 2", then "Sample 3". The suffixed names use the full sample text, not the trimmed
        ' one.
        While Not _evaluationManager.VerifyEvaluationItemName(Me, _name, True)
            _name = _importEvaluationUserControl.SampleComboBox.Text & " " & _windowNameSuffix.ToString
            _windowNameSuffix += 1
        End While
    End Sub

    ''' <summary>
    ''' SetStatusOfNextButton verifies the number of checked parameters in the Import grid and sets the 
    ''' status of the next_Button based on theat number.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetStatusOfNextButton()
        Dim theTable As DataTable

        Dim countIncludedRows As Integer = 0
        Dim enabledNextButton As Boolean = False

        'Start processing the _theDataSet.Tables(IMPORT_TABLE) ****************************
        theTable = _theDataSet.Tables(IMPORT_TABLE)

        For Each currentRow As DataRow In theTable.Rows

            If String.Equals(currentRow.Item(IMPORT_COLUMN_IMPORT).ToString(), "True", StringComparison.InvariantCultureIgnoreCase) Then

                countIncludedRows = countIncludedRows + 1

                ' At least two ticked rows enable Next. VerifyData adds the rule that they
                ' must differ in temperature.
                If countIncludedRows >= 2 Then
                    enabledNextButton = True
                    Exit For
                End If

            End If
        Next

        _thermodynamicForm._nextButton.Enabled = enabledNextButton

    End Sub

    ''' <summary>
    ''' Return a string wiht formated value
    ''' </summary>
    ''' <param name="theValue">Value to format</param>
    ''' <param name="formatString">format style of the value</param>
    ''' <remarks></remarks>
    Private Function FormatValueToExponent(ByVal theValue As Double, ByVal formatString As String) As String
        Dim valueIsFormated As Boolean = False
        Dim factor As Long = 1
        Dim exponent As Integer = 0
        Dim returnValue As Double

        Dim theExponent As String

        If Not Double.IsNaN(theValue) And Not Double.IsInfinity(theValue) And Not theValue = 0 Then
            While Not valueIsFormated
                ' Multiplies by 10 until the magnitude exceeds 1. Example: 0.00123 becomes
                ' 1.23 with suffix "E-3". A value of exactly 1.0 becomes 10 with "E-1". Zero,
                ' NaN, infinity and magnitudes above 1 keep factor 1 and get no suffix.
                If System.Math.Abs(theValue * factor) > 1 Or factor > Long.MaxValue Then Exit While

                factor = 10 * factor
                exponent = exponent + 1
            End While
        End If

        returnValue = theValue * factor

        If factor = 1 Then
            theExponent = ""
        Else
            theExponent = "E-" & exponent
        End If

        Return returnValue.ToString(formatString) & theExponent

    End Function

    ''' <summary>
    '''   Set header text for specific columns 
    ''' </summary>
    ''' <param name="theGridWrapper">Grid where to set the headings</param>
    ''' <remarks></remarks>
    Private Sub FormatImportTableHeaders(ByVal theGridWrapper As GridDataBoundWrapper)

        Dim theTable As DataTable = _theDataSet.Tables(IMPORT_TABLE)

        'SetHeaders
        For Each theColumn As DataColumn In theTable.Columns

            Dim theColumnName As String = theColumn.ColumnName
            Dim theColumnIndex As Integer = theTable.Columns.IndexOf(theColumnName)

            Select Case theColumnName

                Case IMPORT_COLUMN_KA_LOWERCASE
                    theGridWrapper.SetHeaderTextOfColumn(theColumnIndex, theColumnName & " " & UNIT_KA_LOWERCASE)
                    theGridWrapper.Grid.Binder.InternalColumns(theColumnIndex).StyleInfo.CellValueType = GetType(Double)
                    ' "0.000E+0" shows four significant digits in scientific form. Example:
                    ' 0.00123 is shown as 1.230E-3.
                    theGridWrapper.Grid.Binder.InternalColumns(theColumnIndex).StyleInfo.Format = FORMAT_DOUBLE

                Case IMPORT_COLUMN_KD_LOWERCASE
                    theGridWrapper.SetHeaderTextOfColumn(theColumnIndex, theColumnName & " " & UNIT_KD_LOWERCASE)
                    theGridWrapper.Grid.Binder.InternalColumns(theColumnIndex).StyleInfo.CellValueType = GetType(Double)
                    theGridWrapper.Grid.Binder.InternalColumns(theColumnIndex).StyleInfo.Format = FORMAT_DOUBLE

                Case IMPORT_COLUMN_KD
                    theGridWrapper.SetHeaderTextOfColumn(theColumnIndex, theColumnName & " " & UNIT_KD)
                    theGridWrapper.Grid.Binder.InternalColumns(theColumnIndex).StyleInfo.CellValueType = GetType(Double)
                    theGridWrapper.Grid.Binder.InternalColumns(theColumnIndex).StyleInfo.Format = FORMAT_DOUBLE

                Case IMPORT_COLUMN_TEMPERATURE
                    theGridWrapper.SetHeaderTextOfColumn(theColumnIndex, theColumnName & " " & UNIT_TEMPERATURE)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' FormatThermoTable() sets all imported columns to the same format
    ''' except the first column ( that holds string information ).
    ''' </summary>
    ''' <param name="theGridWrapper">Parameter table wrapper where the formating has to be done</param>
    ''' <remarks></remarks>
    Private Sub FormatThermoTable(ByVal theGridWrapper As GridDataBoundWrapper)
        Dim theTable As DataTable = _theDataSet.Tables(THERMODYNAMICS_PARAMETER_TABLE)
        Dim theColumnIndex As Integer
        Dim theColumnName As String

        If theTable Is Nothing Then
            Exit Sub
        End If

        For Each theColumn As DataColumn In theTable.Columns
            theColumnName = theColumn.ColumnName
            theColumnIndex = theTable.Columns.IndexOf(theColumnName)

            If theColumnName = THERMO_COLUMN_VALUE OrElse _
               theColumnName = THERMO_COLUMN_SE OrElse _
               theColumnName = THERMO_COLUMN_TV Then

                theGridWrapper.Grid.Binder.InternalColumns(theColumnIndex).StyleInfo.CellValueType = GetType(Double)
                ' "G2" keeps two significant digits. Example: -29.815 is shown as -30.
                theGridWrapper.Grid.Binder.InternalColumns(theColumnIndex).StyleInfo.Format = "G2"
            End If
        Next
    End Sub

    ''' <summary>
    '''    handles the checked or unchecked state of each custom menu item.
    '''    When a chart is drawn, it is a set of points, a set of lines, an axis object, and the chart
    '''    itself.  This collection of items is remembered by the bchart ActiveX control.  This collection
    '''    of items is managed as a chart object.
    '''    Any chart that is drawn MULTIPLE times by the user control should have its state re-set each time.
    '''    The axis is reset before all charting takes place, the point size is reset when the 
    '''    points are first plotted,  and the lines are reset by calling DeleteAllCurves. This is
    '''    done so that the connection between the bchart active xcontrol and the user control is
    '''    not confused by old information.
    '''    For this reason, the customMenuCheck must be re-set with a check if the status is true
    '''    and an uncheck is the status is false. for each chart.
    ''' </summary>
    ''' <param name="menuItemId">is the id of the custom menu item</param>
    ''' <param name="checked">if true, the menu item is checked.  If false, it gets unchecked.</param>
    ''' <remarks></remarks>
    Friend Sub SetChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal checked As Boolean, ByVal chart As AxBchart)
        chart.CustomMenuChecked(menuItemId) = checked
    End Sub

#End Region

#Region "Controls Event Methods"

#Region "Dialog Form Events"

#End Region

#Region "User Control events"

    ''' <summary>
    '''    upon pressing next from import data to parameters, the modelParamters should be correct 
    '''    for the given data can be used either to provide informationfor the model that requires
    '''    input, or for the one that must estimate the initial conditions to be used by both.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateEvaluation(ByVal updateImportedData As Boolean, ByRef dataIsValid As Boolean) Handles _thermodynamicForm.UpdateEvaluation
        ' Without two different temperatures among the ticked rows nothing is imported or
        ' fitted.
        If VerifyData() Then
            dataIsValid = True
        Else
            dataIsValid = False
            Exit Sub
        End If

        ' Rebuilds the items from the ticked rows. Edit mode keeps earlier exclusions where
        ' the fit minimum allows.
        If updateImportedData Then
            ImportData()
        End If

        ' The evaluation temperature must be stored before fitting, because the non-linear fit
        ' and the ΔG, TΔS and Ea values use it.
        AddEvaluationTemperature()

        If UpdateCalculations() Then

            ' The grids are filled only after a successful fit, because the parameter table is
            ' rebuilt from the fitted values.
            FillGridsAndChart(_evaluationMode)

            With _thermodynamicUserControl
                AddFittingParametersToField(.VantHoffRichTextBox, _calculatedVantHoffParameterValues, _calculatedVantHoffCorrCoefficient, UNIT_SLOPE_VANT_HOFF, UNIT_INTERCEPT_VANT_HOFF)
                AddFittingParametersToField(.EyringAssociationRichTextBox, _calculatedEyringAssParameterValues, _calculatedEyringAssCorrCoefficient, UNIT_SLOPE_EYRING_ASSOCIATION, UNIT_INTERCEPT_EYRING_ASSOCIATION)
                AddFittingParametersToField(.EyringDisRichTextBox, _calculatedEyringDissParameterValues, _calculatedEyringDissCorrCoefficient, UNIT_SLOPE_EYRING_DISSOCIATION, UNIT_INTERCEPT_EYRING_DISSOCIATION)
            End With
        Else
            'This should happened if the change of the State of point is not succesfull
            dataIsValid = False
        End If
    End Sub

    ''' <summary>
    '''   Allow the user control to update the import table on receipt of an event from it's
    '''   RefreshImportTable stub.
    ''' </summary>
    Private Sub UpdateImportTable() Handles _importEvaluationUserControl.UpdateImportTable
        If Not _programStarts Then
            UpdateImportGrid(False)
            'Set the status of Next_Button 
            SetStatusOfNextButton()
        End If
    End Sub

    Private Sub UpdateSampleField() Handles _importEvaluationUserControl.UpdateSampleField
        LoadSampleField(EvaluationMode.Create)
    End Sub

    Private Sub UpdateModelField() Handles _importEvaluationUserControl.UpdateModelField
        LoadModelField(EvaluationMode.Create)
    End Sub

    ''' <summary>
    '''   Provides a stub for the user control to collect the held data grid
    ''' </summary>
    ''' <param name="currentDataTable"></param>
    ''' <param name="gridName"></param>
    ''' <remarks></remarks>
    Private Sub GetDataTable(ByRef currentDataTable As DataTable, ByVal gridName As String) Handles _gridImportWrapper.GetDataTable, _gridResultImportWrapper.GetDataTable
        currentDataTable = _theDataSet.Tables(IMPORT_TABLE)
    End Sub

#End Region

#Region "Chart Event Methods"

    Private Sub _thermodynamicUserControl_ChartMouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _thermodynamicUserControl.ChartMouseUpEvent, _overViewUserControl.ChartMouseUpEvent
        Dim theChart As AxBchart
        Dim indexPointItem As Integer

        Dim selectedPoint As IbcPointItem = Nothing
        Dim selectedIncludeValue As Boolean

        Dim ligand, analyte As String
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)
        Dim currentKineticAffinityItem As KineticAffinityItem = Nothing
        Dim pointInformation As ArrayList
        Dim evaluationItemNameString As String
        Dim modelNumberString As String
        Dim evaluationItemIndexString As String
        Dim evaluationItemString As String

        Dim groupKey As LigandSampleKey

        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection
        theChart = sender

        Try

            If Not e.button = 2 Then 'Right mouse button
                Exit Sub
            End If
            indexPointItem = BChart5.cPt2Point(theChart.lChart, e.x, e.y, selectedPoint)
            'Reset the selection parameters
            If indexPointItem > 0 Then 'One point selected

                'Set ligand and sample name
                ligand = _importEvaluationUserControl.SelectedLigand
                analyte = _importEvaluationUserControl.SampleComboBox.Text

                _selectedPoint = selectedPoint

                ' The tag is turned back into the item key and looked up under the ligand and
                ' sample currently selected in the import control.
                pointInformation = GetPointInformation(_selectedPoint.Tag)
                'Sets the informtion of the selected point
                evaluationItemNameString = CStr(pointInformation.Item(0))
                modelNumberString = CStr(pointInformation.Item(1))
                evaluationItemIndexString = CStr(pointInformation.Item(2))
                'Build the itemKey for the collection
                evaluationItemString = evaluationItemNameString & SEPARATOR & modelNumberString & SEPARATOR & evaluationItemIndexString

                'set legal legal key
                groupKey = New LigandSampleKey(ligand, analyte)

                If currentKineticAffinityGroupCollection.ContainsKey(groupKey) Then
                    currentKineticAffinityItem = CType(currentKineticAffinityGroupCollection(groupKey).KineticAffinityItemSet.Item(evaluationItemString), KineticAffinityItem)

                    If currentKineticAffinityItem.Included Then
                        selectedIncludeValue = True
                    Else
                        selectedIncludeValue = False
                    End If
                Else
                    _selectedPoint = Nothing
                End If
            Else
                _selectedPoint = Nothing
            End If

            ' Exclude is offered only for included points and Include only for excluded ones.
            ' The Result form has no point commands at all.
            If _evaluationMode <> EvaluationMode.Result Then
                ' Exclude Point is offered for included points
                theChart.CustomMenuVisible(MENU_EXCLUDEPOINT_INDEX) = (indexPointItem > 0 And selectedIncludeValue = True And Not _evaluationMode = EvaluationMode.Result)
                ' Include Point is offered for excluded points
                theChart.CustomMenuVisible(MENU_INCLUDEPOINT_INDEX) = (indexPointItem > 0 And selectedIncludeValue = False And Not _evaluationMode = EvaluationMode.Result)
                ' Diplay separetor
                theChart.CustomMenuVisible(MENU_SEPARATOR1_INDEX) = (indexPointItem > 0 And Not _evaluationMode = EvaluationMode.Result)
            End If


        Catch ex As System.Exception

            EvalMessageBox("Thermodynamics:_thermodynamicUserControl_ChartMouseUpEvent " & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Handle the chart custom menu events
    ''' </summary>
    ''' <param name="sender">Object which fired the event</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Private Sub _thermodynamicUserControl_ChartCustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _thermodynamicUserControl.ChartCustomMenu, _overViewUserControl.ChartCustomMenu
        Dim errorMessage As String
        Dim ligand As String = ""
        Dim analyte As String = ""


        Dim evaluationItemNameString As String
        Dim modelNumberString As String
        Dim evaluationItemIndexString As String
        Dim evaluationItemString As String
        Dim groupKey As LigandSampleKey
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)
        Dim currentKineticAffinityItem As KineticAffinityItem = Nothing

        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection

        ' Without a selected point the item stays Nothing. Only the labels command can then
        ' run without touching an item.
        If Not _selectedPoint Is Nothing Then

            'Set ligand and sample name
            ligand = _importEvaluationUserControl.SelectedLigand
            analyte = _importEvaluationUserControl.SampleComboBox.Text

            Dim pointInformation As ArrayList = GetPointInformation(_selectedPoint.Tag)
            'Read the information of the selected point from the Tag of the selected point
            evaluationItemNameString = CStr(pointInformation.Item(0))
            modelNumberString = CStr(pointInformation.Item(1))
            evaluationItemIndexString = CStr(pointInformation.Item(2))
            'Builds the itemkey for the collection
            evaluationItemString = evaluationItemNameString & SEPARATOR & modelNumberString & SEPARATOR & evaluationItemIndexString


            'Set groupKey to get the kineticAffinityItem
            groupKey = New LigandSampleKey(ligand, analyte)

            If currentKineticAffinityGroupCollection.ContainsKey(groupKey) Then
                currentKineticAffinityItem = CType(currentKineticAffinityGroupCollection(groupKey).KineticAffinityItemSet.Item(evaluationItemString), KineticAffinityItem)
            End If

        End If

        Try
            Select Case e.nID
                Case MENU_EXCLUDEPOINT_INDEX
                    'checks if excluding  will result in calculation failure and 
                    'provide an error message instead of an excpetion

                    errorMessage = CanPointBeExcluded(ligand, analyte)
                    If String.IsNullOrEmpty(errorMessage) Then

                        ' If the fit fails without this point, it is included again and the
                        ' fits are recomputed, so the displayed results match the state before
                        ' the click.
                        currentKineticAffinityItem.Included = False

                        If Not UpdateCalculations() Then
                            currentKineticAffinityItem.Included = True
                            UpdateCalculations()
                        End If

                        FillGridsAndChart(_evaluationMode)

                        With _thermodynamicUserControl
                            AddFittingParametersToField(.VantHoffRichTextBox, _calculatedVantHoffParameterValues, _calculatedVantHoffCorrCoefficient, UNIT_SLOPE_VANT_HOFF, UNIT_INTERCEPT_VANT_HOFF)
                            AddFittingParametersToField(.EyringAssociationRichTextBox, _calculatedEyringAssParameterValues, _calculatedEyringAssCorrCoefficient, UNIT_SLOPE_EYRING_ASSOCIATION, UNIT_INTERCEPT_EYRING_ASSOCIATION)
                            AddFittingParametersToField(.EyringDisRichTextBox, _calculatedEyringDissParameterValues, _calculatedEyringDissCorrCoefficient, UNIT_SLOPE_EYRING_DISSOCIATION, UNIT_INTERCEPT_EYRING_DISSOCIATION)
                        End With
                    Else
                        EvalMessageBox(errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                Case MENU_INCLUDEPOINT_INDEX
                    ' No minimum check is needed when adding a point. A failing fit is undone
                    ' the same way as in the exclude case.
                    currentKineticAffinityItem.Included = True

                    If Not UpdateCalculations() Then
                        currentKineticAffinityItem.Included = False
                        UpdateCalculations()
                    End If

                    FillGridsAndChart(_evaluationMode)
                    With _thermodynamicUserControl
                        AddFittingParametersToField(.VantHoffRichTextBox, _calculatedVantHoffParameterValues, _calculatedVantHoffCorrCoefficient, UNIT_SLOPE_VANT_HOFF, UNIT_INTERCEPT_VANT_HOFF)
                        AddFittingParametersToField(.EyringAssociationRichTextBox, _calculatedEyringAssParameterValues, _calculatedEyringAssCorrCoefficient, UNIT_SLOPE_EYRING_ASSOCIATION, UNIT_INTERCEPT_EYRING_ASSOCIATION)
                        AddFittingParametersToField(.EyringDisRichTextBox, _calculatedEyringDissParameterValues, _calculatedEyringDissCorrCoefficient, UNIT_SLOPE_EYRING_DISSOCIATION, UNIT_INTERCEPT_EYRING_DISSOCIATION)
                    End With

                Case MENU_POINT_LABELS_INDEX
                    ' The flag is toggled on all six charts together. The redraw below applies
                    ' it because AddPointInPlot reads _isPointLabelsIncluded for every point.
                    If _isPointLabelsIncluded Then
                        _isPointLabelsIncluded = False
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _thermodynamicUserControl.VantHoffChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _thermodynamicUserControl.EyringAssociationChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _thermodynamicUserControl.EyringDisChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _overViewUserControl.KaChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _overViewUserControl.KdChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, False, _overViewUserControl.KbigDChart)

                    Else
                        _isPointLabelsIncluded = True
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _thermodynamicUserControl.VantHoffChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _thermodynamicUserControl.EyringAssociationChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _thermodynamicUserControl.EyringDisChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _overViewUserControl.KaChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _overViewUserControl.KdChart)
                        SetChartCustomMenuChecked(MENU_POINT_LABELS_INDEX, True, _overViewUserControl.KbigDChart)
                    End If

                    FillGridsAndChart(_evaluationMode)

            End Select

        Catch ex As Exception
            EvalMessageBox("Thermodynamics:_thermodynamicUserControl_ChartCustomMenu " & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Handle the chart mouse move events
    ''' </summary>
    ''' <param name="sender">Object which fired the event</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Private Sub _thermodynamicUserControl_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _thermodynamicUserControl.MouseMoveEvent, _overViewUserControl.MouseMoveEvent
        Dim selectedPoint As IbcPointItem = Nothing
        Dim theChart As AxBchart
        Dim toolTipText As String = ""
        Dim evalItemName As String
        Dim modelNumber As String
        Dim evaluationItemIndex As String
        Dim currentKineticAffinityGroupCollection As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)
        Dim groupKey As LigandSampleKey
        Dim evaluationItemNumber As String
        Dim ligandName As String = _importEvaluationUserControl.SelectedLigand
        Dim analyteName As String = _importEvaluationUserControl.SampleComboBox.Text

        'Mini optimization
        Static oldMouseX As Integer = Integer.MinValue
        ' Static locals keep the last mouse position between calls. The tooltip is set again
        ' only when the pointer has moved.
        Static oldMouseY As Integer = Integer.MinValue


        currentKineticAffinityGroupCollection = _kineticAffinityData.KineticAffinityGroupCollection

        'mouse move event
        If Not e.button = 1 Then

            ' Skipped while the left button is held. When no point is under the pointer, the
            ' tooltip is set to empty text, which clears it.
            theChart = sender
            'Add something to point tooltip for the selected point
            Try
                If BChart5.cPt2Point(theChart.lChart, e.x, e.y, selectedPoint) > 0 Then
                    'One point selected
                    Dim pointInformation As ArrayList = GetPointInformation(selectedPoint.Tag)
                    'Read the information of the selected point from the Tag of the selected point

                    evalItemName = CStr(pointInformation.Item(0))
                    modelNumber = CStr(pointInformation.Item(1))
                    evaluationItemIndex = CStr(pointInformation.Item(2))
                    'Builds the itemkey for the collection
                    evaluationItemNumber = evalItemName & SEPARATOR & modelNumber & SEPARATOR & evaluationItemIndex

                    groupKey = New LigandSampleKey(ligandName, analyteName)

                    toolTipText = CType(currentKineticAffinityGroupCollection(groupKey).KineticAffinityItemSet.Item(evaluationItemNumber), KineticAffinityItem).ToolTipText

                End If

                'optimization
                If oldMouseX <> e.x OrElse oldMouseY <> e.y Then
                    ' Only the ToolTip created by the last InitChart call is referenced, and
                    ' it serves every chart.
                    _toolTip.SetToolTip(theChart, toolTipText)
                    oldMouseX = e.x
                    oldMouseY = e.y
                End If

            Catch ex As System.Exception

                EvalMessageBox("Thermodynamics:_thermodynamicUserControl_MouseMoveEvent " & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End If

    End Sub

    ''' <summary>
    '''   Called when the user switches the van't Hoff fitting function between linear
    '''   and non-linear. Checks that there are enough included points, recalculates the
    '''   van't Hoff fit and redraws each plot.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="isLinear"></param>
    ''' <remarks></remarks>
    Private Sub _thermodynamicUserControl_FittingChangeEvent(ByVal sender As Object, ByVal isLinear As Boolean) Handles _thermodynamicUserControl.FittingChangedEvent

        _isFittingLinear = isLinear

        If Not _programStarts Then
            ' The switch to non-linear is refused with fewer than
            ' MINIMUM_OF_NON_LINEAR_FITTING included points. The combo box is set back to
            ' index 0, the linear entry.
            If NrOfIncludedPoints(_importEvaluationUserControl.SelectedLigand, _importEvaluationUserControl.SampleComboBox.Text) < MINIMUM_OF_NON_LINEAR_FITTING And Not _isFittingLinear Then
                EvalMessageBox("A minimum of " & MINIMUM_OF_NON_LINEAR_FITTING & " points is required for non-linear curve fit.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                _thermodynamicUserControl._vantHoffFittingFunctionComboBox.SelectedIndex = 0
            Else
                ' Only the van't Hoff fit depends on the fitting mode, so the Eyring results
                ' are left as they are.
                If Not CalculateFittingCurve(ChartType.VantHoff) Then
                    EvalMessageBox("Fitting could not be completed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                FillGridsAndChart(_evaluationMode)
                With _thermodynamicUserControl
                    AddFittingParametersToField(.VantHoffRichTextBox, _calculatedVantHoffParameterValues, _calculatedVantHoffCorrCoefficient, UNIT_SLOPE_VANT_HOFF, UNIT_INTERCEPT_VANT_HOFF)
                    AddFittingParametersToField(.EyringAssociationRichTextBox, _calculatedEyringAssParameterValues, _calculatedEyringAssCorrCoefficient, UNIT_SLOPE_EYRING_ASSOCIATION, UNIT_INTERCEPT_EYRING_ASSOCIATION)
                    AddFittingParametersToField(.EyringDisRichTextBox, _calculatedEyringDissParameterValues, _calculatedEyringDissCorrCoefficient, UNIT_SLOPE_EYRING_DISSOCIATION, UNIT_INTERCEPT_EYRING_DISSOCIATION)
                End With
            End If
        End If
    End Sub

    Private Sub _importEvaluationUserConrtol_UpdateWindowName() Handles _importEvaluationUserControl.UpdateAnalysisName

        If _evaluationMode = EvaluationMode.Create Then
            GenerateWindowName()
            _thermodynamicForm.UpdateWindowName()

        End If
    End Sub

    Private Sub _importEvalUserControl_SetStatusOfNextButton() Handles _importEvaluationUserControl.SetStatusOfNextButton
        SetStatusOfNextButton()
    End Sub

#End Region

#Region "Event Methods for EvaluationItem.vb"

    Protected Overrides Sub OnClose()

        _thermodynamicForm = Nothing
        _thermodynamicResultForm = Nothing

        RaiseEvent OnCloseWindow()
    End Sub

    ''' <summary>
    '''   OnCreate is over-written from EvaluationItem base which is overloaded so that the
    '''   cancel variable is passed in the parameter list.
    '''   Create calls in the base class and then initializes and displays the user form.
    '''   To kick it off, a default load of the user control is performed with data from 
    '''   default model "Kinetics".  This initalization of the user control is performed
    '''   in Initializecontrols().
    ''' </summary>
    ''' <param name="parent">the MDI base form is for window management and is passed as
    '''   a parameter to the creates so that it is known with which MDI container to associate 
    '''   the child form.</param>
    ''' <param name="cancel">is an output parameter set by this function indicating whether or not
    '''   the new button was pressed (true) or cancel was pressed (false)</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnCreate(ByVal parent As Form, ByRef cancel As Boolean)

        ' While this is True, the combo-box change handlers only record the new value. Filling
        ' the ligand, sample, model and fitting controls does not reload the import table or
        ' refit.
        _programStarts = True

        _theDataSet = New DataSet

        ' dialog with one tab control
        _thermodynamicForm = New ThermodynamicsForm


        _thermodynamicUserControl = _thermodynamicForm.ThermodynamicsUserCtrl
        _importEvaluationUserControl = _thermodynamicForm.ImportEvaluationsUserCtrl
        _overViewUserControl = _thermodynamicForm._overViewUserControl
        _evaluationMode = EvaluationMode.Create

        LoadLigandField(EvaluationMode.Create)
        LoadSampleField(EvaluationMode.Create)
        LoadModelField(EvaluationMode.Create)
        GenerateWindowName()

        If Not InitiateControls(EvaluationMode.Create, False) Then
            cancel = True
            Exit Sub
        End If

        ' InitiateControls must run first. It creates _gridImportWrapper and the import table
        ' whose column indexes are passed here.
        _importEvaluationUserControl.Init(_gridImportWrapper, _
                                          EvaluationMode.Create, _
                                          _theDataSet.Tables(IMPORT_TABLE).Columns.IndexOf(IMPORT_COLUMN_IMPORT), _
                                          _theDataSet.Tables(IMPORT_TABLE).Columns.IndexOf(IMPORT_COLUMN_MODEL_NUMBER), _
                                          _theDataSet.Tables(IMPORT_TABLE).Columns.IndexOf(IMPORT_COLUMN_EVAL_ITEM_NO))

        FormatImportTableHeaders(_gridImportWrapper)

        _programStarts = False

        Dim defaultChartLabelStatus As Boolean = _isPointLabelsIncluded
        ' OK switches to Result mode and builds the result form. Cancel leaves no evaluation
        ' behind.
        If _thermodynamicForm.DoModal(parent, Me, _name, False) = DialogResult.OK Then
            _evaluationMode = EvaluationMode.Result
            ' False means the import table is rebuilt from the shared data and ticked to match
            ' the current items.
            UpdateResultForm(False)
        Else
            cancel = True
            ' Label toggles made in a cancelled dialog are discarded.
            _isPointLabelsIncluded = defaultChartLabelStatus

        End If
    End Sub

    ''' <summary>
    '''   The ThermodynamicsUserControl is shared between this form and the result form.  However, by the
    '''   time that OnEdit is called and is responsible for updating the controls, the Evaluation
    '''   controls have already been created and, will be never updated.  So, they have to be completely
    '''   updated in edit mode.  This is what occurs here.  The main difference is pressing okay
    '''   in edit mode does not cause the result form to be unhidden, because it is already visible.
    '''   Another difference is that when opened in a different state (edit vs. result), controls
    '''   with the same name are shared, but not accessible.  So, different variable names must exist
    '''   for these controls.  For this reason if the user presses cancel, the system attempts to
    '''   determine whether or not to restore the previous dataset and settings by tracking the
    '''   changes on the evaluation form within in edit mode.
    ''' </summary>
    ''' <param name="parent">the MDI base form is for window management and is passed as
    '''   a parameter to the creates so that it is known with which MDI container to associate 
    '''   the child form.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function OnEdit(ByVal parent As MdiParentBaseForm) As Boolean
        _evaluationMode = EvaluationMode.Edit
        _programStarts = True

        Dim tempDataSet As DataSet = _theDataSet

        _theDataSet = New DataSet
        _thermodynamicForm = New ThermodynamicsForm

        ' Copy taken before the dialog changes anything, so Cancel can put back the previous
        ' data together with the previous dataset.
        _tempkineticAffinityData = DirectCast(_kineticAffinityData.Clone, KineticAffinityData)

        _thermodynamicUserControl = Nothing
        _importEvaluationUserControl = Nothing
        _overViewUserControl = Nothing
        ' Assigning a WithEvents field moves its Handles subscriptions to the new control, so
        ' from here on the handlers react to the edit dialog. The cancel branch below points
        ' them back at the result form.
        _thermodynamicUserControl = _thermodynamicForm.ThermodynamicsUserCtrl
        _importEvaluationUserControl = _thermodynamicForm.ImportEvaluationsUserCtrl
        _overViewUserControl = _thermodynamicForm._overViewUserControl


        LoadLigandField(EvaluationMode.Edit)
        LoadSampleField(EvaluationMode.Edit)
        LoadModelField(EvaluationMode.Edit)

        InitiateControls(EvaluationMode.Edit, False)


        _importEvaluationUserControl.Init(_gridImportWrapper, _
                                          EvaluationMode.Edit, _
                                          _theDataSet.Tables(IMPORT_TABLE).Columns.IndexOf(IMPORT_COLUMN_IMPORT), _
                                          _theDataSet.Tables(IMPORT_TABLE).Columns.IndexOf(IMPORT_COLUMN_MODEL_NUMBER), _
                                          _theDataSet.Tables(IMPORT_TABLE).Columns.IndexOf(IMPORT_COLUMN_EVAL_ITEM_NO))

        FormatImportTableHeaders(_gridImportWrapper)

        _programStarts = False
        Dim defaultChartLabelStatus As Boolean = _isPointLabelsIncluded

        If _thermodynamicForm.DoModal(parent, Me, _name, True) <> DialogResult.OK Then

            ' Cancel restores the dataset, the data and the label flag exactly as they were
            ' before the dialog opened.
            _theDataSet = tempDataSet
            _kineticAffinityData = _tempkineticAffinityData
            _isPointLabelsIncluded = defaultChartLabelStatus

            _evaluationMode = EvaluationMode.Result

            ' set to result form
            _thermodynamicUserControl = Nothing
            _importEvaluationUserControl = Nothing
            _overViewUserControl = Nothing
            _thermodynamicUserControl = _thermodynamicResultForm._thermodynamicsUserControl
            _importEvaluationUserControl = _thermodynamicResultForm._importEvaluationsUserControl
            _overViewUserControl = _thermodynamicResultForm._overViewUserControl

            Return False
        Else

            ' update result form
            _evaluationMode = EvaluationMode.Result
            UpdateResultForm(False)

            Return True
        End If

    End Function

    Protected Overrides Sub OnShowResults(ByVal MDIParent As Solrato.S200.Evaluation.EvaluationManagement.MdiParentBaseForm)
        RaiseEvent OnShow(MDIParent)
    End Sub

    ''' <summary>
    ''' OpenItemSpecific opens an xml file previouysly saved by ThermodynamicTab
    ''' </summary>
    ''' <param name="section">is a saved XmlSection</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OpenItemSpecific(ByVal section As XmlManagement.XmlSection)

        Dim tempKineticAffinityData As New KineticAffinityData

        _theDataSet = New DataSet
        _theDataSet.Tables.Add(IMPORT_TABLE)
        _evaluationMode = EvaluationMode.Result
        _programStarts = True
        _kineticAffinityData = tempKineticAffinityData

        ' Order matters. LoadSettings refills the import table, ImportData(True) builds the
        ' items from its ticked rows using the saved ligand and sample, and only then can the
        ' saved exclusions be applied to existing items.
        LoadSettings(section)
        ImportData(True)
        ' Exclusions are applied to items, so this must follow ImportData.
        LoadExcludedPointsSettings(section)

        ' Parameters are not stored in the file; they are recomputed here from the rows and
        ' exclusions. If that fails, the item is opened without a result form.
        If Not UpdateCalculations() Then
            EvalMessageBox(MSG_ERROR_CALCULATE_CURVES, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            UpdateResultForm(True)
        End If

    End Sub

    ''' <summary>
    '''    Pack the evaluation data in string for storage
    ''' </summary>
    ''' <param name="section"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub SaveItemSpecific(ByRef section As XmlManagement.XmlSection)
        SaveSettings(section)
    End Sub

    Protected Overrides Sub updateName()
        If Not _thermodynamicResultForm Is Nothing Then
            _thermodynamicResultForm.Name = "Thermodynamics - " & Me.Name
            _thermodynamicResultForm.Text = "Thermodynamics - " & Me.Name
        End If

    End Sub

    Protected Overrides Sub Initialize()

    End Sub

    Protected Overrides Sub OnUpdate(ByVal type As Solrato.S200.Evaluation.EvaluationManagement.UpdateType)

        ' Bit test: redraws when the update includes UnitUpdateAllGrids, even if other flags
        ' are set too.
        If (type And UpdateType.UnitUpdateAllGrids) = UpdateType.UnitUpdateAllGrids Then
            FillGridsAndChart(_evaluationMode)

            With _thermodynamicUserControl
                AddFittingParametersToField(.VantHoffRichTextBox, _calculatedVantHoffParameterValues, _calculatedVantHoffCorrCoefficient, UNIT_SLOPE_VANT_HOFF, UNIT_INTERCEPT_VANT_HOFF)
                AddFittingParametersToField(.EyringAssociationRichTextBox, _calculatedEyringAssParameterValues, _calculatedEyringAssCorrCoefficient, UNIT_SLOPE_EYRING_ASSOCIATION, UNIT_INTERCEPT_EYRING_ASSOCIATION)
                AddFittingParametersToField(.EyringDisRichTextBox, _calculatedEyringDissParameterValues, _calculatedEyringDissCorrCoefficient, UNIT_SLOPE_EYRING_DISSOCIATION, UNIT_INTERCEPT_EYRING_DISSOCIATION)
            End With
        End If
    End Sub


    Public Overrides Sub DisconnectFromView()

        MyBase.DisconnectFromView()

        If Not _thermodynamicResultForm Is Nothing Then
            _thermodynamicResultForm.Dispose()
            _thermodynamicResultForm = Nothing
        End If

    End Sub

    ''' <summary>
    '''   Exports the contents of the import table and parameter table to excel
    ''' </summary>
    Protected Overrides Function IncludeInExportToExcel() As Boolean
        Return True
    End Function

    Protected Overrides Sub ExportToExcelItem(ByVal workSheet As X100.SharedModules.ExportToExcel.ExcelWorkSheet)

        'Export the Import Table
        workSheet.InsertTextRow("Kinetic & Affinity Data")
        workSheet.InsertTextRow("Ligand:", _kineticAffinityData.Ligand)
        workSheet.InsertTextRow("Sample:", _kineticAffinityData.Sample)
        workSheet.InsertTextRow("Model:", _kineticAffinityData.Model)
        workSheet.GotoNextRow()

        Dim grid As New Syncfusion.Windows.Forms.Grid.GridControl()
        FillImportGridForExport(grid)
        If (grid.RowCount > 0) Then
            workSheet.InsertGrid(grid, False, False)
        Else
            workSheet.InsertTextRow("(No Kinetic & Affinity Data)")
        End If

        'add two empty lines
        workSheet.InsertEmptyRows(2)

        'Export the Parameter Table
        workSheet.InsertTextRow("Thermodynamic Evaluation")

        If Me._isFittingLinear = True Then
            workSheet.InsertTextRow("Fitting function (van't Hoff):", "Linear")
        Else
            workSheet.InsertTextRow("Fitting function (van't Hoff):", "Non-linear")
        End If
        workSheet.GotoNextRow()

        grid = New Syncfusion.Windows.Forms.Grid.GridControl()
        FillParameterGridForExport(grid)
        If (grid.RowCount > 0) Then
            workSheet.InsertGrid(grid, False, False)
        Else
            workSheet.InsertText("(No Thermodynamic Evaluation)", New ExcelCell(workSheet.CurrentRowNumber, 2))
        End If
    End Sub

    Protected Sub FillImportGridForExport(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl)
        grid.RowCount = 0
        ' Column 0 holds row headers and is hidden. Columns 1 to 7 take seven of the ten
        ' import table columns, leaving out Import, Model Number and Evaluation Item No.
        grid.ColCount = 7
        grid.HideCols(0) = True

        grid(0, 1).Text = IMPORT_COLUMN_EVALUATION
        grid(0, 2).Text = TEMPERATURE_XML_NODE & " " & UNIT_TEMPERATURE
        grid(0, 3).Text = IMPORT_COLUMN_MODEL
        grid(0, 4).Text = IMPORT_COLUMN_DESCRIPTION
        grid(0, 5).Text = IMPORT_COLUMN_KA_LOWERCASE & " " & UNIT_KA_LOWERCASE
        grid(0, 6).Text = IMPORT_COLUMN_KD_LOWERCASE & " " & UNIT_KD_LOWERCASE
        grid(0, 7).Text = IMPORT_COLUMN_KD & " " & UNIT_KD


        Dim table As DataTable = _theDataSet.Tables(IMPORT_TABLE)
        grid.RowCount = table.Rows.Count

        For rowIndex As Integer = 0 To table.Rows.Count - 1
            Dim currentRow As DataRow = table.Rows(rowIndex)
            grid(rowIndex + 1, 1).CellValue = currentRow.Item(IMPORT_COLUMN_EVALUATION)
            grid(rowIndex + 1, 2).CellValue = currentRow.Item(TEMPERATURE_XML_NODE)
            grid(rowIndex + 1, 3).CellValue = currentRow.Item(IMPORT_COLUMN_MODEL)
            grid(rowIndex + 1, 4).CellValue = currentRow.Item(IMPORT_COLUMN_DESCRIPTION)
            grid(rowIndex + 1, 5).CellValue = currentRow.Item(IMPORT_COLUMN_KA_LOWERCASE)
            grid(rowIndex + 1, 6).CellValue = currentRow.Item(IMPORT_COLUMN_KD_LOWERCASE)
            grid(rowIndex + 1, 7).CellValue = currentRow.Item(IMPORT_COLUMN_KD)
        Next
    End Sub

    Protected Sub FillParameterGridForExport(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl)
        grid.RowCount = 0
        grid.ColCount = 3

        grid(0, 1).Text = THERMO_COLUMN_NAME
        grid(0, 2).Text = THERMO_COLUMN_VALUE
        If EvaluationManager.FitStatistics = FitStatistics.StandardError Then
            grid(0, 3).Text = THERMO_COLUMN_SE
        Else
            grid(0, 3).Text = THERMO_COLUMN_TV
        End If
        grid.HideCols(0) = True

        Dim table As DataTable = _theDataSet.Tables(THERMODYNAMICS_PARAMETER_TABLE)
        grid.RowCount = table.Rows.Count
        For rowIndex As Integer = 0 To table.Rows.Count - 1
            Dim currentRow As DataRow = table.Rows(rowIndex)
            grid(rowIndex + 1, 1).CellValue = currentRow.Item(THERMO_COLUMN_NAME)
            ' For the linear fit ΔCp° is not a fitted quantity, so the row is exported as N/A
            ' instead of NaN.
            If _isFittingLinear And currentRow.Item(THERMO_COLUMN_NAME).ToString.StartsWith(THERMO_VANTHOFF_CP) Then
                grid(rowIndex + 1, 2).CellValue = "N/A"
                grid(rowIndex + 1, 3).CellValue = "N/A"

            Else
                grid(rowIndex + 1, 2).CellValue = currentRow.Item(THERMO_COLUMN_VALUE)
                Select Case EvaluationManager.FitStatistics
                    Case FitStatistics.StandardError
                        grid(rowIndex + 1, 3).CellValue = currentRow.Item(THERMO_COLUMN_SE)
                    Case FitStatistics.TValue
                        grid(rowIndex + 1, 3).CellValue = currentRow.Item(THERMO_COLUMN_TV)
                End Select
            End If

        Next
    End Sub

    ''' <summary>
    ''' Exports the settings to a XML file
    ''' </summary>
    Protected Overrides Function IncludeInExportToXML() As Boolean
        Return True
    End Function
    Protected Overrides Sub ExportToXMLItem(ByRef section As XmlSection)
        Dim headers As New System.Collections.Specialized.StringCollection
        Dim measurementGroups As New System.Collections.Specialized.StringCollection

        'Ligand info
        section.AddChildNode("/" & section.Root.Name, "LigandName", _importEvaluationUserControl.SelectedLigand, XmlSectionValueNodeType.Text)
        section.AddChildNode("/" & section.Root.Name, "SampleName", _importEvaluationUserControl.SampleComboBox.Text, XmlSectionValueNodeType.Text)

        'Import Table
        Dim grid As GridDataBoundGrid = _importEvaluationUserControl.ImportGrid
        ' Headers are taken only from visible grid columns. The hidden statistic column, SE or
        ' T-value, therefore gets no header.
        For colIndex As Integer = 0 To grid.Model.ColCount
            If Not grid.Model.Cols.Hidden(colIndex) Then
                headers.Add(grid(0, colIndex).FormattedText)
            End If
        Next
        Dim sectionImportTable As New XmlSection(Table2XML(IMPORT_TABLE_XML_SECTION, headers, measurementGroups, _
                           Grid2String(grid, 1, 0, grid.Model.RowCount, grid.Model.ColCount)))
        section.AddChildSection(sectionImportTable)
        measurementGroups.Clear()
        headers.Clear()


        'Parameter table
        grid = _thermodynamicUserControl.ParameterGrid
        For colIndex As Integer = 0 To grid.Model.ColCount
            If Not grid.Model.Cols.Hidden(colIndex) Then
                headers.Add(grid(0, colIndex).FormattedText)
            End If
        Next
        Dim sectionResultTable As New XmlSection(Table2XML("ResultTable", headers, measurementGroups, _
                           Grid2String(grid, 1, 0, grid.Model.RowCount, grid.Model.ColCount)))
        section.AddChildSection(sectionResultTable)

    End Sub

    Protected Overrides Sub Print(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)

        Select Case e.ReportSection.ReportSectionName
            Case "ThermodynamicsPage1"
                PrintFirstPage(e)
            Case "ThermodynamicsPage2"
                PrintSecondPage(e)
            Case "ThermodynamicsPage3"
                PrintThirdPage(e)
        End Select
    End Sub

    Public Overrides Sub UpdatePrintSections()
        MyBase.ClearAllPrintSections()
        ' The section names must match the cases in Print.
        MyBase.AddPrintSection("ThermodynamicsPage1", _className & " Page1: " & _name, PrintInclusionStatus.Included)
        MyBase.AddPrintSection("ThermodynamicsPage2", _className & " Page2: " & _name, PrintInclusionStatus.Included)
        MyBase.AddPrintSection("ThermodynamicsPage3", _className & " Page3: " & _name, PrintInclusionStatus.Included)
    End Sub

    Friend Sub PrintThirdPage(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        Dim thermoRow As TableRowItem
        Dim thermoGrid As GridDataBoundGrid
        Dim LnLP As Double = System.Math.Log(2.0814479638009052E+10)

        e.Variables.SetVariable("ParameterTableHeaderCol1", THERMO_COLUMN_NAME)
        e.Variables.SetVariable("ParameterTableHeaderCol2", THERMO_COLUMN_VALUE)
        Select Case EvaluationManager.FitStatistics
            Case FitStatistics.StandardError
                e.Variables.SetVariable("ParameterTableHeaderCol3", THERMO_COLUMN_SE)
            Case FitStatistics.TValue
                e.Variables.SetVariable("ParameterTableHeaderCol3", THERMO_COLUMN_TV)
        End Select


        If _isFittingLinear Then
            e.Variables.SetVariable("vantHoffFittingFunctionName", "Linear")
        Else
            e.Variables.SetVariable("vantHoffFittingFunctionName", "Non-linear")
        End If

        thermoGrid = _thermodynamicUserControl.ParameterGrid
        ' Hidden grid rows are skipped, so the ΔCp° row is not printed for the linear fit.
        For rowToExport As Integer = 1 To _thermodynamicUserControl.ParameterGrid.Model.RowCount
            If Not thermoGrid.Model.Rows.Hidden(rowToExport) Then
                thermoRow = e.TableRows.AddTableRow
                Dim rtfLine As String = RTF_FORMAT
                Dim parameterName As String = ""
                parameterName = thermoGrid(rowToExport, 1).FormattedText

                ' Splits the name at its last Δ and writes that character as "D" in the Symbol
                ' font so the report shows a delta. Example: "ΔH°‡ ass. [kJ/mol]" becomes
                ' empty text, the delta, then "H°‡ ass. [kJ/mol]".
                If parameterName.LastIndexOf("Δ"c) = -1 Then
                    rtfLine = rtfLine.Replace(REPLACE_BEFORE_DELTA, parameterName)
                    rtfLine = rtfLine.Replace(REPLACE_DELTA, "")
                    rtfLine = rtfLine.Replace(REPLACE_AFTER_DELTA, "")
                Else
                    rtfLine = rtfLine.Replace(REPLACE_BEFORE_DELTA, parameterName.Substring(0, parameterName.LastIndexOf("Δ"c)))
                    rtfLine = rtfLine.Replace(REPLACE_DELTA, RTF_DELTA_FORMAT)
                    If parameterName.LastIndexOf("Δ"c) = parameterName.Length - 1 Then
                        rtfLine = rtfLine.Replace(REPLACE_AFTER_DELTA, "")
                    Else
                        rtfLine = rtfLine.Replace(REPLACE_AFTER_DELTA, parameterName.Substring(parameterName.LastIndexOf("Δ"c) + 1, parameterName.Length - (parameterName.LastIndexOf("Δ"c) + 1)))
                    End If
                End If

                thermoRow.SetColumnVariable("ParameterTable.Name", rtfLine)
                thermoRow.SetColumnVariable("ParameterTable.Value", thermoGrid(rowToExport, 2).FormattedText)

                Select Case EvaluationManager.FitStatistics
                    Case FitStatistics.StandardError
                        thermoRow.SetColumnVariable("ParameterTable.SD", thermoGrid(rowToExport, 3).FormattedText)
                    Case FitStatistics.TValue
                        thermoRow.SetColumnVariable("ParameterTable.SD", thermoGrid(rowToExport, 4).FormattedText)
                End Select
            End If
        Next

        'Draw Eyring association chart
        Dim rdc As ReferenceDC = e.GetReferenceDC
        Dim hEMF As Integer = BChart5.cChartCreateMemEMF(_thermodynamicUserControl.EyringAssociationChart.lChart, rdc.DC, _
            e.GetVariableProperty("EyringAssChart", VariableProperties.ImageWidth), _
            e.GetVariableProperty("EyringAssChart", VariableProperties.ImageHeight))
        rdc.Dispose()
        ' True hands the EMF handle to the Metafile, which deletes it when the Metafile is
        ' disposed.
        e.Variables.SetVariable("EyringAssChart", New System.Drawing.Imaging.Metafile(New IntPtr(hEMF), True))

        'Draw Eyring dissociation chart
        rdc = e.GetReferenceDC
        hEMF = BChart5.cChartCreateMemEMF(_thermodynamicUserControl.EyringDisChart.lChart, rdc.DC, _
            e.GetVariableProperty("EyringDissChart", VariableProperties.ImageWidth), _
            e.GetVariableProperty("EyringDissChart", VariableProperties.ImageHeight))
        rdc.Dispose()
        e.Variables.SetVariable("EyringDissChart", New System.Drawing.Imaging.Metafile(New IntPtr(hEMF), True))

        'Draw Vanthoff chart
        rdc = e.GetReferenceDC
        hEMF = BChart5.cChartCreateMemEMF(_thermodynamicUserControl.VantHoffChart.lChart, rdc.DC, _
            e.GetVariableProperty("vantHoffChart", VariableProperties.ImageWidth), _
            e.GetVariableProperty("vantHoffChart", VariableProperties.ImageHeight))
        rdc.Dispose()
        e.Variables.SetVariable("vantHoffChart", New System.Drawing.Imaging.Metafile(New IntPtr(hEMF), True))

        ' An empty parameter list means this fit was skipped or failed. The plot's message
        ' text is printed instead of the values.
        If _calculatedEyringAssParameterValues.Count > 0 Then

            e.Variables.SetVariable("EyAssFittingParam.Slope", NumberFormatter.FormatToSignificantDigits(-CDbl(_calculatedEyringAssParameterValues.Item(0)) / 8.314, 4) & " " & UNIT_SLOPE_EYRING_ASSOCIATION)
            e.Variables.SetVariable("EyAssFittingParam.Intercept", NumberFormatter.FormatToSignificantDigits(CDbl(_calculatedEyringAssParameterValues.Item(1)) / 8.314 + LnLP, 4) & " " & UNIT_INTERCEPT_EYRING_ASSOCIATION)
            e.Variables.SetVariable("EyAssFittingParam.R2", NumberFormatter.FormatToSignificantDigits(_calculatedEyringAssCorrCoefficient, 4))
        Else
            e.Variables.SetVariable("EyAssFittingParam.Error", _thermodynamicUserControl.MessageEyringAssPlotLabel.Text)
        End If

        If _calculatedEyringDissParameterValues.Count > 0 Then

            e.Variables.SetVariable("EyDissFittingParam.Slope", NumberFormatter.FormatToSignificantDigits(-CDbl(_calculatedEyringDissParameterValues.Item(0)) / 8.314, 4) & " " & UNIT_SLOPE_EYRING_DISSOCIATION)
            e.Variables.SetVariable("EyDissFittingParam.Intercept", NumberFormatter.FormatToSignificantDigits(CDbl(_calculatedEyringDissParameterValues.Item(1)) / 8.314 + LnLP, 4) & " " & UNIT_INTERCEPT_EYRING_DISSOCIATION)
            e.Variables.SetVariable("EyDissFittingParam.R2", NumberFormatter.FormatToSignificantDigits(_calculatedEyringDissCorrCoefficient, 4))
        Else
            e.Variables.SetVariable("EyDissFittingParam.Error", _thermodynamicUserControl.MessageEyringDissPlotLabel.Text)
        End If


        If _calculatedVantHoffParameterValues.Count > 0 Then

            If _isFittingLinear Then

                e.Variables.SetVariable("vantHoffFittingParam.Slope", NumberFormatter.FormatToSignificantDigits(CDbl(_calculatedVantHoffParameterValues.Item(0)) / 8.314, 4) & " " & UNIT_SLOPE_VANT_HOFF)
                e.Variables.SetVariable("vantHoffFittingParam.Intercept", NumberFormatter.FormatToSignificantDigits(-CDbl(_calculatedVantHoffParameterValues.Item(1)) / 8.314, 4) & " " & UNIT_INTERCEPT_VANT_HOFF)
                e.Variables.SetVariable("vantHoffFittingParam.R2", NumberFormatter.FormatToSignificantDigits(_calculatedVantHoffCorrCoefficient, 4))

            Else
                e.Variables.SetVariable("vantHoffFittingParam.Chi2", NumberFormatter.FormatToSignificantDigits(_calculatedVantHoffCorrCoefficient, 4))
            End If
        Else
            e.Variables.SetVariable("vantHoffFittingParam.Error", _thermodynamicUserControl.MessageVantHoffPlotLabel.Text)

        End If

    End Sub

    Friend Sub PrintSecondPage(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)

        Dim rdc As ReferenceDC
        Dim hEMF As Integer

        ' draw bigD chart
        rdc = e.GetReferenceDC
        hEMF = BChart5.cChartCreateMemEMF(_overViewUserControl.KbigDChart.lChart, rdc.DC, _
            e.GetVariableProperty("ChartKD", VariableProperties.ImageWidth), _
            e.GetVariableProperty("ChartKD", VariableProperties.ImageHeight))
        rdc.Dispose()
        e.Variables.SetVariable("ChartKD", New System.Drawing.Imaging.Metafile(New IntPtr(hEMF), True))

        ' draw kd chart
        rdc = e.GetReferenceDC
        hEMF = BChart5.cChartCreateMemEMF(_overViewUserControl.KdChart.lChart, rdc.DC, _
            e.GetVariableProperty("ChartKdLowercase", VariableProperties.ImageWidth), _
            e.GetVariableProperty("ChartKdLowercase", VariableProperties.ImageHeight))
        rdc.Dispose()
        e.Variables.SetVariable("ChartKdLowercase", New System.Drawing.Imaging.Metafile(New IntPtr(hEMF), True))
    End Sub

    Friend Sub PrintFirstPage(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)

        If String.IsNullOrEmpty(_kineticAffinityData.Ligand) = False Then
            e.Variables.SetVariable("Data.Ligand", _kineticAffinityData.Ligand)
        Else
            e.Variables.SetVariable("Data.Ligand", "N/A")
        End If
        e.Variables.SetVariable("Data.Sample", _kineticAffinityData.Sample)
        e.Variables.SetVariable("Data.Model", _kineticAffinityData.Model)

        'Fill the variables which refers to the import table
        Dim importGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
        importGrid = _importEvaluationUserControl.ImportGrid
        ' Grid columns run one ahead of the DataTable columns from AddColumnsToDataTable: 2
        ' Evaluation, 3 Temperature, 4 Model, 7 Description, 8 ka, 9 kd, 10 KD. Import, Model
        ' Number and Evaluation Item No are not printed.
        For importRow As Integer = 1 To _importEvaluationUserControl.ImportGrid.Model.RowCount
            Dim importTableRow As TableRowItem = e.TableRows.AddTableRow
            importTableRow.SetColumnVariable("ImportTable.Evaluation", importGrid(importRow, 2).FormattedText)
            importTableRow.SetColumnVariable("ImportTable.Temperature", importGrid(importRow, 3).FormattedText)
            importTableRow.SetColumnVariable("ImportTable.Model", importGrid(importRow, 4).FormattedText)
            importTableRow.SetColumnVariable("ImportTable.Description", importGrid(importRow, 7).FormattedText)
            importTableRow.SetColumnVariable("ImportTable.KaLowercase", importGrid(importRow, 8).FormattedText)
            importTableRow.SetColumnVariable("ImportTable.KdLowercase", importGrid(importRow, 9).FormattedText)
            importTableRow.SetColumnVariable("ImportTable.KD", importGrid(importRow, 10).FormattedText)
        Next

        Dim rdc As ReferenceDC
        Dim hEMF As Integer

        'Draw Ka chart
        rdc = e.GetReferenceDC
        hEMF = BChart5.cChartCreateMemEMF(_overViewUserControl.KaChart.lChart, rdc.DC, _
            e.GetVariableProperty("ChartKa", VariableProperties.ImageWidth), _
            e.GetVariableProperty("ChartKa", VariableProperties.ImageHeight))
        rdc.Dispose()
        e.Variables.SetVariable("ChartKa", New System.Drawing.Imaging.Metafile(New IntPtr(hEMF), True))

    End Sub


    Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic)
        Try
            Solrato.Help.HelpManager.Instance.ShowHelp(owner, HelpNavigator.Topic, HelpTopicToString(topic))
        Catch exception As Exception

            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, exception)
        End Try
    End Sub

    Friend Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
        ' Builds names like "Thermodynamics_" followed by the enum member name.
        Return "Thermodynamics" & "_" & topic.ToString()
    End Function

#End Region

#End Region

End Class
