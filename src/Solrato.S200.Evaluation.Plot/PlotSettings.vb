Imports Solrato.S200.Evaluation.Shared
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Text
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports System.Linq
Imports Solrato.XmlManagement

''' <summary>
''' Cloning goes through SaveSettings and LoadSettings, so any field that those two methods do not
''' write and read is not carried over to the copy.
''' </summary>
Friend Class PlotSettings
    Implements System.ICloneable

#Region "Variables"

    'Common
    Private _plotType As PlotType
    ''' <summary>
    ''' Set by the constructor and overwritten by LoadSettings from the PlotName node.
    ''' VerifySettings and LoadSettings insert it into user messages in place of the PLOT_NAME
    ''' placeholder.
    ''' </summary>
    Private _plotName As String
    ''' <summary>
    ''' Exposed only through ResultMode; SaveSettings and LoadSettings neither write nor read it, so
    ''' a cloned or reloaded instance starts with False.
    ''' </summary>
    Private _resultMode As Boolean = False
    Private _xAxisReportPointName As String
    Private _yAxisReportPointName As String
    ''' <summary>
    ''' Response types are kept as display strings such as RELATIVE_RESPONSE, not as enum values.
    ''' YAxisResponseTypeAsEnum and XAxisResponseTypeAsEnum convert them when an adjustment is
    ''' built.
    ''' </summary>
    Private _xAxisResponseType As String
    Private _yAxisResponseType As String
    Private _yRightAxisReportPointName As String
    Private _yRightAxisResponseType As String
    ''' <summary>
    ''' Either one of the fixed names "Cycle", "File" or "File &amp; Cycle", or a keyword name.
    ''' LoadSettings maps older spellings onto the fixed names, and
    ''' PopulateAvaliableCurvesAndReportPointsAndVariables replaces a keyword with its real keyword
    ''' name.
    ''' </summary>
    Private _xAxisVariableName As String
    ''' <summary>
    ''' Starts as True and is set to True again by VerifySettings when a valid color-by value is
    ''' found. It is not written by SaveSettings or read by LoadSettings.
    ''' </summary>
    Private _legendVisible As Boolean = True

    'Available items
    Private _availableCurveNames As SortedCollection
    ''' <summary>
    ''' Holds curve name strings. VerifySettings may clear this list and rebuild it from the saved
    ''' curve types and indexes, so any reference held to it sees those changes.
    ''' </summary>
    Private _selectedCurveNames As New ArrayList
    Private _availableCycleASPs As SortedCollection
    ''' <summary>
    ''' Assigned only in LoadSettings from the AllowFilter node. When True, both filter lists are
    ''' saved and loaded; when False, SaveSettings writes neither the flag nor the filter sections.
    ''' </summary>
    Private _allowFilter As Boolean
    ''' <summary>
    ''' Keys are enum names as strings. When a list is non-empty, it restricts which curve types or
    ''' cycle assay step purposes can enter the available lists; when empty, nothing is filtered.
    ''' </summary>
    Private _filteredCurveTypes As SortedCollection
    Private _filteredCycleASPs As SortedCollection
    ''' <summary>
    ''' Parallel lists that are filled only when loading from a template: entry i of the type list
    ''' pairs with entry i of the index list. VerifySettings resolves each pair to a curve name
    ''' through the DataReader.
    ''' </summary>
    Private _selectedCurveTypeList As New ArrayList
    Private _selectedCurveIndexList As New ArrayList

    'Available and selected data values
    Private _availableVariableValues As SortedCollection
    ''' <summary>
    ''' Numeric variables are added as Double and all others as String.
    ''' PopulateAvaliableCurvesAndReportPointsAndVariables puts every available value in here, so a
    ''' freshly populated plot starts with all values selected.
    ''' </summary>
    Private _selectedVariableValues As New ArrayList
    'Binary representation of selected type & ASP, used in filters to exclude this if need
    Private _selectedCycleTypes As CycleASP

    'Internal helper variables
    Private _cycleTypes As CycleASP
    ''' <summary>
    ''' Distinct CycleASP values found in the reader's cycles, refreshed each time GetCycleTypes is
    ''' read. _cycleTypes holds the same values combined with Or.
    ''' </summary>
    Private _cycleTypesArraylist As ArrayList
    'Labels props
    Private _labelsVisible As Boolean
    'Fit
    Private _fittingFunction As FittingFunction
    ''' <summary>
    ''' Saved and loaded as a Boolean string. SaveSettingsPreview prints the fitting function only
    ''' when this is True.
    ''' </summary>
    Private _plotFittedCurves As Boolean
    ''' <summary>
    ''' A variable display name or one of the fixed choices accepted in VerifySettings, such as
    ''' "Curve" or "Residual Binding". SaveSettings writes it through
    ''' PlotConfigSettings.GetRealKeywordName.
    ''' </summary>
    Private _colorBy As String
    Private _showParameterGrid As Boolean
    Private _fitByColors As Boolean
    'Caption
    Private _showCaption As Boolean = True
    Private _showCustomCaption As Boolean = False
    Private _customCaption As String = ""
    'Value grid content
    Private _valueGridColumnListFull As ArrayList
    Private _valueGridColumnListChecked As ArrayList
    ''' <summary>
    ''' Runtime state of the parameter grid only; neither value is written by SaveSettings.
    ''' </summary>
    Private _sortedColumn As Integer
    Private _gridSortOrder As ListSortDirection
    'Sort of the curves in legend
    Private _sortOrder As SortOrder
    ''' <summary>
    ''' Supplied once by the constructor. It is used to look up curve types, to build report point
    ''' adjustments, and to find the next cycle's report point in GetNextReportPoint.
    ''' </summary>
    Private _dataReader As DataReader


    ''' <summary>
    ''' Becomes XAxisScaleEnum.IsNothing when the saved section has no label format node.
    ''' </summary>
    Private _xAxisLabelFormat As XAxisScaleEnum

    ''' <summary>
    ''' Created lazily by the matching properties or explicitly by InitializeReportPointAdjustment.
    ''' Each one is bound to the curve and cycle selection that exists when it is created.
    ''' </summary>
    Private _reportPointYAxisAdjustment As ReportPointAdjustment
    Private _reportPointXAxisAdjustment As ReportPointAdjustment
    Private _rankingCutOff As RankingCutOff
    Private _bindingBehaviorSettings As BindingBehaviorSettings
    Private _excludedFileCycles As List(Of FileCycleKey)
    ''' <summary>
    ''' Recorded by LoadSettings and read by VerifySettings to decide whether the saved curve names
    ''' can be used directly.
    ''' </summary>
    Private _openedFromTemplate As Boolean

#End Region

#Region "XML Constants"


    ''' <summary>
    ''' SaveSettings writes section tags as literal strings such as
    ''' "&lt;PlotDefinition&gt;&lt;/PlotDefinition&gt;", while LoadSettings finds them through these
    ''' constants. Renaming a section therefore has to be done in both places.
    ''' </summary>
    Private Const _PLOT__XML_SECTION As String = "PlotDefinition"
    Private Const _PLOT_EVAL_ITEM_NAME_XML_NODE As String = "PlotName"
    Private Const _PLOT_TYPE_XML_NODE As String = "PlotType"

    Private Const _X_AXIS_CURVE_NAME_XML_NODE As String = "XAxisCurveName"
    Private Const _X_AXIS_REPORT_POINT_NAME_XML_NODE As String = "XAxisReportPointName"
    Private Const _X_AXIS_RESPONSE_TYPE_XML_NODE As String = "XAxisResponseType"
    Private Const _X_AXIS_RESPONSE_TYPE_NAME_XML_NODE As String = "XAxisResponseTypeName"
    Private Const _X_AXIS_VARIABLE_NAME_XML_NODE As String = "XAxisVariableName"
    Private Const _X_AXIS_LABEL_FORMAT_XML_NODE As String = "XAxisLabelFormat"

    Private Const _Y_AXIS_REPORT_POINT_NAME_XML_NODE As String = "YAxisReportPointName"
    Private Const _Y_AXIS_RESPONSE_TYPE_XML_NODE As String = "YAxisResponseType"
    Private Const _Y_AXIS_RESPONSE_TYPE_NAME_XML_NODE As String = "YAxisResponseTypeName"

    Private Const _Y_RIGHT_AXIS_REPORT_POINT_NAME_XML_NODE As String = "YRightAxisReportPointName"
    Private Const _Y_RIGHT_AXIS_RESPONSE_TYPE_XML_NODE As String = "YRightAxisResponseType"

    Private Const _ALLOW_FILTER As String = "AllowFilter"
    Private Const _AVAILABLE_CURVE_NAMES_XML_SECTION As String = "AvailableCurveNames"
    Private Const _AVAILABLE_CYCLE_ASP_XML_SECTION As String = "AvailableCycleASP"
    Private Const _SELECTED_CURVE_NAMES_XML_SECTION As String = "SelectedCurveNames"

    Private Const _FILTERED_CURVE_TYPES_XML_SECTION As String = "FilteredCurveTypes"
    Private Const _FILTERED_CYCLE_TYPES_XML_SECTION As String = "FilteredCycleASPs"
    Private Const _SELECTED_CURVE_TYPES_AND_INDEXES_XML_SECTION As String = "SelectedCurveTypesAndIndexes"
    ''' <summary>
    ''' Child node names get a running counter appended when saved, giving CurveName1, CurveName2
    ''' and so on. Loading walks the child nodes in order, except for the template curve type/index
    ''' pairs, which are read by number until one is missing.
    ''' </summary>
    Private Const _CURVE_NAMES_XML_NODE As String = "CurveName"
    Private Const _CURVE_TYPE_XML_NODE As String = "CurveType"
    Private Const _CURVE_INDEX_XML_NODE As String = "CurveIndex"

    Private Const _AVAILABLE_VARIABLE_VALUES_XML_SECTION As String = "AvailableVariableValues"
    Private Const _SELECTED_VARIABLE_VALUES_XML_SECTION As String = "SelectedVariableValues"
    Private Const _VARIABLE_VALUES_XML_NODE As String = "VariableValues"

    ''' <summary>
    ''' Both are written with FirstDeclaredName and read back with Enum.Parse. The CycleTypes name
    ''' is also used, with a counter, for the children of the AvailableCycleASP and
    ''' FilteredCycleASPs sections.
    ''' </summary>
    Private Const _SELECTED_CYCLE_TYPES_XML_NODE As String = "SelectedCycleTypes"
    Private Const _CYCLE_TYPE_XML_NODE As String = "CycleTypes"

    Private Const _LABELS_VISIBLE_XML_NODE As String = "LabelsVisible"
    Private Const _LEGEND_VISIBLE_XML_NODE As String = "LegendVisible"

    Private Const _COLOR_BY_XML_NODE As String = "ColorBy"
    Private Const _PLOT_FITTED_CURVES_NODE As String = "PlotFittedCurves"
    Private Const _FITTING_FUNCTION_NODE As String = "FittingFunction"
    Private Const _SHOW_PARAMETER_TABLE_NODE As String = "ShowParameterTable"
    Private Const _FIT_BY_COLOR_NODE As String = "FitByColor"
    Private Const _RANKING_TYPE_XML_NODE As String = "RankingType"

    'used to determine if the file is from 2.0, to display message to notify ranking and
    'adjustment for control samples is lost. This section does not exist in 3.0 or later.
    Private Const _ADJUSTMENT_FOR_CONTROLS_XML_SECTION As String = "AdjustmentForControlsSection"
    ''' <summary>
    ''' Read inside the adjustment-for-controls node. When it is True, LoadSettings lists adjustment
    ''' for controls among the functions that are no longer applied.
    ''' </summary>
    Private Const _VALID_AFC As String = "ValidAfc"

    'used to determine if the file is from 1.4, to display message
    Private Const _MW_ADJUSTED_RESPONSE As String = "MW Adjusted Response"

    Private Const _FILE_VERSION As String = "Version"

    ''' <summary>
    ''' All three caption nodes are optional on load; when one is missing, the default from the
    ''' field initializer (or True for ShowCaption) is kept.
    ''' </summary>
    Private Const _SHOW_CAPTION As String = "ShowCaption"
    Private Const _SHOW_CUSTOM_CAPTION As String = "ShowCustomCaption"
    Private Const _CUSTOM_CAPTION As String = "CustomCaption"

    'Value grid column list
    Private Const _VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION As String = "ValueGridColumnListFull"
    Private Const _VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION As String = "ValueGridColumnListChecked"
    ''' <summary>
    ''' Unlike curve names, value grid column nodes are numbered from 0, giving
    ''' ValueGridColumnName0, ValueGridColumnName1 and so on.
    ''' </summary>
    Private Const _VALUE_GRID_COLUMN_NAME_XML_NODE As String = "ValueGridColumnName"

    'Report point adjustment
    Private Const _REPORTPOINT_YADJUSTMENT_SECTION As String = "reportPointAdjustment"
    Private Const _REPORTPOINT_XADJUSTMENT_SECTION As String = "reportPointXAdjustment"
    Private Const _RANKING_CUTOFF_SECTION As String = "rankingCutOff"
    Private Const _BINDING_BEHAVIOR_SECTION As String = "BindingBehavior"

    'Values saved to template not to method, results from annotations
    Private Const _CURVEANNOTATIONMAPPING_SECTION As String = "CurveAnnotationMapping"

#End Region

    Private Const _BY_DEFAULT As String = "By default"
    Private Const _BY_KEYWORD_NAME As String = "By keyword name"

    ''' <summary>
    ''' Loaded with case-insensitive Enum.Parse, so a node value in any letter case maps onto
    ''' SortOrder.
    ''' </summary>
    Private Const _PLOT_SORT_ORDER As String = "PlotSortOrder"

    'Types of responses
    Friend Const ABSOLUTE_RESPONSE As String = "Absolute Response"
    ''' <summary>
    ''' The AsEnum properties compare these strings case-insensitively. GetResponseTypes offers only
    ''' the first three, so BASELINE_DIFFERENCE is not among the choices it returns.
    ''' </summary>
    Friend Const RELATIVE_RESPONSE As String = "Relative Response"
    Friend Const SLOPE As String = "Slope"
    Friend Const BASELINE_DIFFERENCE As String = "Baseline Difference (Cycle n+1 - Cycle n)"

    ''' <summary>
    ''' GetBaselineDifference only accepts a report point named exactly "baseline" (ordinal
    ''' comparison). It looks for either name in the next cycle.
    ''' </summary>
    Friend Const BASELINE_NAME = "baseline"
    Friend Const SOLVENT_BASELINE_NAME = "solvent_baseline_1"
    Friend Const BINDING_EARLY_NAME As String = "binding_early"
    Friend Const DEFAULT_CUTOFF_LEVEL As Double = 100
    Friend Const DEFAULT_CLEAN_SCREEN_CUTOFF_LEVEL As Double = 5


    'Value grid column names in the grid
    Friend Const _CYCLE_NUMBER_VARIABLE As String = "Cycle Number"
    Friend Const _CYCLE_VARIABLE As String = "Cycle"
    Friend Const _CYCLE_NUMBER_VARIABLE_LOWER_CASE As String = "Cycle number"
    Friend Const _FILE_VARIABLE As String = "File"
    Friend Const _FILE_AND_CYCLE_NUMBER_VARIABLE As String = "File & Cycle Number"
    Friend Const _FILE_AND_CYCLE_VARIABLE As String = "File & Cycle"
    ''' <summary>
    ''' Joins file and cycle number for the "File &amp; Cycle" variable; file 2, cycle 7 gives the
    ''' value "2-7".
    ''' </summary>
    Friend Const _FILE_NO_CYCLE_NAME_SEPARATOR As String = "-"

    ''' <summary>
    ''' These built-in column names are skipped by the keyword existence checks at the end of
    ''' VerifySettings, because they are not variables.
    ''' </summary>
    Friend Const _VALUE_GRID_COLUMN_NAME_X_VALUE As String = "X-Value"
    Friend Const _VALUE_GRID_COLUMN_NAME_Y_VALUE As String = "Y-Value"
    Friend Const _VALUE_GRID_COLUMN_NAME_SAMPLE As String = "Sample"

    Friend Const _VALUE_GRID_COLUMN_NAME_FILE_NUMBER As String = "File Number"
    Friend Const _VALUE_GRID_COLUMN_NAME_RESULT_FILE As String = "Result File"
    Friend Const _VALUE_GRID_COLUMN_NAME_CYCLE As String = "Cycle"
    Friend Const _VALUE_GRID_COLUMN_NAME_RANKING As String = "Ranking"
    Friend Const _VALUE_GRID_COLUMN_NAME_RANKING_VALUE As String = "Ranking value"
    Friend Const _VALUE_GRID_COLUMN_NAME_CUTOFF As String = "Cut-off"
    Friend Const _VALUE_GRID_COLUMN_NAME_INCLUDED As String = "Included"
    Friend Const _VALUE_GRID_COLUMN_NAME_RESIDUAL_BINDING As String = "Residual Binding"
    Friend Const _VALUE_GRID_COLUMN_NAME_R_LARGER_THAN_RMAX As String = "R > Rmax"
    Friend Const _VALUE_GRID_COLUMN_NAME_SLOW_DISS As String = "Slow Diss"
    Friend Const _VALUE_GRID_COLUMN_NAME_SLOPE As String = "Slope"
    Friend Const _VALUE_GRID_COLUMN_NAME_RACK_POSITION As String = "Sample Position"
    Friend Const _VALUE_GRID_COLUMN_NAME_FC As String = "Fc"
    Friend Const _VALUE_GRID_COLUMN_NAME_LIGAND As String = "Ligand"

    'For error messages
    Friend Const PLOT_NAME As String = "<PLOT_NAME>"
    Friend Const _ERROR_MESSAGE_NO_PLOT_NAME As String = "Method does not contain any plot name"
    Friend Const _ERROR_MESSAGE_CURVE_TYPE_MISSING As String = _
        "Failed to create plot '" & PLOT_NAME & "'." & vbNewLine & _
        "The specified curve type does not exist."
    Friend Const _ERROR_MESSAGE_XAXIS_RPT_MISSING As String = _
        "Failed to create plot '" & PLOT_NAME & "'." & vbNewLine & _
        "The specified x-axis report point does not exist."
    Friend Const _ERROR_MESSAGE_XAXIS_VARIABLE_NAME_MISSING As String = _
        "Failed to create plot '" & PLOT_NAME & "'." & vbNewLine & _
        "The specified x-axis variable name does not exist."
    Friend Const _ERROR_MESSAGE_XAXIS_OR_VARIABLE_NAME_MISSING As String = _
        "Failed to create plot '" & PLOT_NAME & "'." & vbNewLine & _
        "The specified x-axis report point or variable name does not exist."
    Friend Const _ERROR_MESSAGE_YAXIS_RPT_MISSING As String = _
        "Failed to create plot '" & PLOT_NAME & "'." & vbNewLine & _
        "The specified y-axis report point does not exist."
    Friend Const _ERROR_MESSAGE_KEYWORD_USED_BY_COLORBY_MISSING As String = _
        "Failed to create plot '" & PLOT_NAME & "'." & vbNewLine & _
        "The specified keyword used by Color by does not exist."
    Friend Const _ERROR_MESSAGE_KEYWORD_USED_BY_VALUE_GRID_MISSING As String = _
        "Failed to create plot '" & PLOT_NAME & "'." & vbNewLine & _
        "The specified keyword used as a value grid column does not exist."
    Friend Const _ERROR_MESSAGE_ASSAY_STEP_PURPOSE_MISSING As String = _
"Failed to create plot '" & PLOT_NAME & "'." & vbNewLine & _
"The specified assay step purpose does not exist."

    'resultPlotMode
    Private _ResultPlotCurves As New List(Of ResultPlotCurve)
    ''' <summary>
    ''' One entry per file number, cycle number and curve name. For plots other than QC plots, only
    ''' report points with a matching entry contribute x-axis variable values. LoadSettings replaces
    ''' the whole list from the saved mapping.
    ''' </summary>
    Friend Property ResultPlotCurves() As List(Of ResultPlotCurve)
        Get
            Return _ResultPlotCurves
        End Get
        Set(ByVal value As List(Of ResultPlotCurve))
            _ResultPlotCurves = value
        End Set
    End Property

    Friend ReadOnly Property DataReader() As DataReader
        Get
            Return _dataReader
        End Get
    End Property


    ''' <summary>
    ''' True when any result plot curve has the same file number, cycle number and curve name as the
    ''' report point's curve. All three must match.
    ''' </summary>
    Friend Function IncludeReportPoint(ByVal rPoint As ReportPointItem) As Boolean
        Return ResultPlotCurves.Any(Function(x) x.FileNo = rPoint.Curve.Cycle.FileNumber AndAlso x.CycleNo = rPoint.Curve.Cycle.CycleNumber AndAlso x.CurveName = rPoint.Curve.Name)
    End Function

    ''' <summary>
    ''' Uses the same three-part match as IncludeReportPoint but returns the first matching entry,
    ''' or Nothing when none matches.
    ''' </summary>
    Friend Function GetResultPlotCurve(ByVal rPoint As ReportPointItem) As ResultPlotCurve
        Return ResultPlotCurves.FirstOrDefault(Function(x) x.FileNo = rPoint.Curve.Cycle.FileNumber AndAlso x.CycleNo = rPoint.Curve.Cycle.CycleNumber AndAlso x.CurveName = rPoint.Curve.Name)
    End Function

#Region "Properties, get/set methods"

    'Properties to store the current sorted column and sort order used in the parameter grid
    Friend Property SortedColumn() As Integer
        Get
            Return _sortedColumn
        End Get
        Set(ByVal value As Integer)
            _sortedColumn = value
        End Set
    End Property

    Friend Property GridSortOrder() As ListSortDirection
        Get
            Return _gridSortOrder
        End Get
        Set(ByVal value As ListSortDirection)
            _gridSortOrder = value
        End Set
    End Property


    ''' <summary>
    ''' SaveSettingsPreview combines this flag with ShowCustomCaption: with both set, it prints the
    ''' plot name and then the custom caption on the next row.
    ''' </summary>
    Friend Property ShowCaption() As Boolean
        Get
            Return _showCaption
        End Get
        Set(ByVal value As Boolean)
            _showCaption = value
        End Set
    End Property
    Friend Property ShowCustomCaption() As Boolean
        Get
            Return _showCustomCaption
        End Get
        Set(ByVal value As Boolean)
            _showCustomCaption = value
        End Set
    End Property
    Friend Property CustomCaption() As String
        Get
            Return _customCaption
        End Get
        Set(ByVal value As String)
            _customCaption = value
        End Set
    End Property

    Friend Property ValueGridColumnListFull() As ArrayList
        Get
            Return _valueGridColumnListFull
        End Get
        Set(ByVal value As ArrayList)
            _valueGridColumnListFull = value
        End Set
    End Property

    Friend Property ValueGridColumnListChecked() As ArrayList
        Get
            Return _valueGridColumnListChecked
        End Get
        Set(ByVal value As ArrayList)
            _valueGridColumnListChecked = value
        End Set
    End Property

    Friend Property ShowParameterGrid() As Boolean
        Get
            Return _showParameterGrid
        End Get
        Set(ByVal value As Boolean)
            _showParameterGrid = value
        End Set
    End Property

    Friend Property FitByColors() As Boolean
        Get
            Return _fitByColors
        End Get
        Set(ByVal value As Boolean)
            _fitByColors = value
        End Set
    End Property

    'Returns true if geometry or parameters are fitted after marker buttons from 
    'user and not cycle based, or if curve is plotted from a result file and
    'result model is used
    Friend Property PlotFittedCurves() As Boolean
        Get
            Return _plotFittedCurves
        End Get
        Set(ByVal value As Boolean)
            _plotFittedCurves = value
        End Set
    End Property

    ''' <summary>
    ''' Created empty by the constructor. VerifySettings fills it for the selected curves before
    ''' checking the x-axis variable, the color-by value and the value grid columns against it.
    ''' </summary>
    Friend Property Variables() As Solrato.S200.Evaluation.EvaluationManagement.VariableItems

    Friend Property FittingFunction() As FittingFunction
        Get
            Return _fittingFunction
        End Get
        Set(ByVal value As FittingFunction)
            _fittingFunction = value
        End Set
    End Property

    Friend Property ResultMode() As Boolean
        Get
            Return _resultMode
        End Get
        Set(ByVal value As Boolean)
            _resultMode = value
        End Set
    End Property

#Region "Common"

    Friend Property PlotType() As PlotType
        Get
            Return _plotType
        End Get
        Set(ByVal value As PlotType)
            _plotType = value
        End Set
    End Property

    Friend Property PlotName() As String
        Get
            Return _plotName
        End Get
        Set(ByVal value As String)
            _plotName = value
        End Set
    End Property

    Friend Property ColorBy() As String
        Get
            Return _colorBy
        End Get
        Set(ByVal value As String)
            _colorBy = value
        End Set
    End Property

    'Axises

    Friend Property YAxisReportPointName() As String
        Get
            Return _yAxisReportPointName
        End Get
        Set(ByVal value As String)
            _yAxisReportPointName = value
        End Set
    End Property

    Friend Property YRightAxisReportPointName() As String
        Get
            Return _yRightAxisReportPointName
        End Get
        Set(ByVal value As String)
            _yRightAxisReportPointName = value
        End Set
    End Property
    Friend Property XAxisReportPointName() As String
        Get
            Return _xAxisReportPointName
        End Get
        Set(ByVal value As String)
            _xAxisReportPointName = value
        End Set
    End Property


    Friend Property YAxisResponseType() As String
        Get
            Return _yAxisResponseType
        End Get
        Set(ByVal value As String)
            _yAxisResponseType = value
        End Set
    End Property

    Friend Property YRightAxisResponseType() As String
        Get
            Return _yRightAxisResponseType
        End Get
        Set(ByVal value As String)
            _yRightAxisResponseType = value
        End Set
    End Property
    Friend Property XAxisResponseType() As String
        Get
            Return _xAxisResponseType
        End Get
        Set(ByVal value As String)
            _xAxisResponseType = value
        End Set
    End Property

    Friend Property XAxisVariableName() As String
        Get
            Return _xAxisVariableName
        End Get
        Set(ByVal value As String)
            _xAxisVariableName = value
        End Set
    End Property

    'Available items

    'Read from the opened file
    Friend ReadOnly Property GetCycleTypes() As ArrayList
        Get
            Me.GetCycleTypesFromOpenedFile(_dataReader)
            Return _cycleTypesArraylist
        End Get
    End Property
    Friend Property CycleTypes() As CycleASP
        Get
            Return _cycleTypes
        End Get
        Set(ByVal value As CycleASP)
            _cycleTypes = value
        End Set
    End Property
    Friend Property SelectedCycleTypes() As CycleASP
        Get
            Return _selectedCycleTypes
        End Get
        Set(ByVal value As CycleASP)
            _selectedCycleTypes = value
        End Set
    End Property

    'Curves available after filter
    Friend Property AvailableCurveNames() As SortedCollection
        Get
            Return _availableCurveNames
        End Get
        Set(ByVal value As SortedCollection)
            _availableCurveNames = value
        End Set
    End Property
    ''' <summary>
    ''' Builds a new dictionary on every read, looking up each curve's type through the DataReader
    ''' one name at a time.
    ''' </summary>
    Friend ReadOnly Property AvailableCurveNamesAndTypes() As Dictionary(Of String, CurveType)
        Get
            Dim list As New Dictionary(Of String, CurveType)
            For Each name As Object In AvailableCurveNames
                list.Add(CStr(name), _dataReader.GetCurveTypeFromCurveName(CStr(name)))
            Next
            Return list
        End Get
    End Property
    Friend Property SelectedCurveNames() As ArrayList
        Get
            Return _selectedCurveNames
        End Get
        Set(ByVal value As ArrayList)
            _selectedCurveNames = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a new list, so callers can change the result without touching the selection.
    ''' SelectedCurveNamesAsListOfString below builds the same copy.
    ''' </summary>
    Friend ReadOnly Property SelectedCurveNamesList() As List(Of String)
        Get
            Dim list As New List(Of String)
            For Each curveName As String In SelectedCurveNames
                list.Add(curveName)
            Next
            Return list
        End Get
    End Property
    ''' <summary>
    ''' The check is a plain ArrayList.Contains, so it is case-sensitive and exact.
    ''' </summary>
    Friend Function IsInSelectedCurveNames(ByVal curveName As String) As Boolean
        Return _selectedCurveNames.Contains(curveName)
    End Function
    Friend ReadOnly Property SelectedCurveNamesAsListOfString() As List(Of String)
        Get
            Dim list As New List(Of String)
            For Each curvename As String In _selectedCurveNames
                list.Add(curvename)
            Next
            Return list
        End Get
    End Property

    Friend Property FilteredCurveTypes() As SortedCollection
        Get
            Return _filteredCurveTypes
        End Get
        Set(ByVal value As SortedCollection)
            _filteredCurveTypes = value
        End Set
    End Property

    'Cycletypes available after filter
    Friend Property FilteredCycleASPs() As SortedCollection
        Get
            Return _filteredCycleASPs
        End Get
        Set(ByVal value As SortedCollection)
            _filteredCycleASPs = value
        End Set
    End Property
    Friend Property AvailableCycleASPs() As SortedCollection
        Get
            Return _availableCycleASPs
        End Get
        Set(ByVal value As SortedCollection)
            _availableCycleASPs = value
        End Set
    End Property

    'Available and selected data values
    Friend Property AvailableVariableValues() As SortedCollection
        Get
            Return _availableVariableValues
        End Get
        Set(ByVal value As SortedCollection)
            _availableVariableValues = value
        End Set
    End Property
    Friend Property SelectedVariableValues() As ArrayList
        Get
            Return _selectedVariableValues
        End Get
        Set(ByVal value As ArrayList)
            _selectedVariableValues = value
        End Set
    End Property

#End Region

    'Labels props
    Friend Property LabelsVisible() As Boolean
        Get
            Return _labelsVisible
        End Get
        Set(ByVal value As Boolean)
            _labelsVisible = value
        End Set
    End Property

    Friend Property LegendVisible() As Boolean
        Get
            Return _legendVisible
        End Get
        Set(ByVal value As Boolean)
            _legendVisible = value
        End Set
    End Property


    Friend Property XAxisLabelFormat() As XAxisScaleEnum
        Get
            Return _xAxisLabelFormat
        End Get
        Set(ByVal value As XAxisScaleEnum)
            _xAxisLabelFormat = value
        End Set
    End Property

    'Sort of the curves in legend
    Friend Property SortOrder() As SortOrder
        Get
            Return _sortOrder
        End Get
        Set(ByVal value As SortOrder)
            _sortOrder = value
        End Set
    End Property

#Region "Helper"

    ''' <summary>
    ''' Matches the stored string case-insensitively against the four response type constants. A
    ''' string that matches none falls out of the Select and returns the zero value of ResponseType.
    ''' </summary>
    Friend ReadOnly Property YAxisResponseTypeAsEnum() As ResponseType
        Get
            Select Case YAxisResponseType.ToUpper
                Case ABSOLUTE_RESPONSE.ToUpper
                    Return ResponseType.AbsoluteResponse
                Case RELATIVE_RESPONSE.ToUpper
                    Return ResponseType.RelativeResponse
                Case "Slope".ToUpper
                    Return ResponseType.Slope
                Case BASELINE_DIFFERENCE.ToUpper
                    Return ResponseType.BaselineDifference
            End Select
        End Get
    End Property

    Friend ReadOnly Property XAxisResponseTypeAsEnum() As ResponseType
        Get
            Select Case XAxisResponseType.ToUpper
                Case ABSOLUTE_RESPONSE.ToUpper
                    Return ResponseType.AbsoluteResponse
                Case RELATIVE_RESPONSE.ToUpper
                    Return ResponseType.RelativeResponse
                Case "Slope".ToUpper
                    Return ResponseType.Slope
                Case BASELINE_DIFFERENCE.ToUpper
                    Return ResponseType.BaselineDifference
            End Select
        End Get
    End Property

#End Region

#Region "Report Point Adjustment"

    ''' <summary>
    ''' Creates the adjustment on first read from AvailableCycleASPs, the curve names and the y-axis
    ''' report point current at that moment. Reading it before the available lists are populated
    ''' binds it to an empty selection.
    ''' </summary>
    Friend ReadOnly Property ReportPointYAxisAdjustment() As ReportPointAdjustment
        Get
            If _reportPointYAxisAdjustment Is Nothing Then
                InitializeReportPointAdjustment(True)
            End If
            Return _reportPointYAxisAdjustment
        End Get
    End Property

    Friend ReadOnly Property ReportPointXAxisAdjustment() As ReportPointAdjustment
        Get
            If _reportPointXAxisAdjustment Is Nothing Then
                InitializeReportPointAdjustment(False)
            End If
            Return _reportPointXAxisAdjustment
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Created on first read. For fragment screen plots InitializeRankingCutOff also switches it to
    ''' cut-off mode.
    ''' </summary>
    Friend ReadOnly Property RankingCutOff() As RankingCutOff
        Get
            If _rankingCutOff Is Nothing Then
                InitializeRankingCutOff()
            End If
            Return _rankingCutOff
        End Get
    End Property

    ''' <summary>
    ''' Created with default settings on first read. SaveSettings checks the backing field rather
    ''' than this property, so settings that were never read or loaded are not written.
    ''' </summary>
    Friend ReadOnly Property BindingBehaviorSettings() As BindingBehaviorSettings
        Get
            If (_bindingBehaviorSettings Is Nothing) Then
                _bindingBehaviorSettings = New BindingBehaviorSettings()
            End If
            Return _bindingBehaviorSettings
        End Get
    End Property

    Friend Property EvaluationPlotType() As EvaluationPlotType

    'Helper property for indicating the current mode for this plot
    Friend ReadOnly Property IsFragmentScreen() As Boolean
        Get
            Return EvaluationPlotType = EvaluationPlotType.CleanScreen _
                OrElse EvaluationPlotType = EvaluationPlotType.BindingLevelScreen
        End Get
    End Property

    ''' <summary>
    ''' The owning Plot is passed in by the constructor and reused by Clone. It supplies the data
    ''' selection for result plot curves, the number of joined files checked in VerifySettings, and
    ''' the ICycleIsIncluded passed to each adjustment.
    ''' </summary>
    Private Property CycleIsIncludedInfoProvider() As Plot

    ''' <summary>
    ''' Loaded only for plots other than QC plots, so it stays Nothing for QC plots. SaveSettings
    ''' and SaveSettingsPreview skip it when it is Nothing.
    ''' </summary>
    Public Property Annotations() As List(Of [Shared].Annotation)

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Constructor for reading plot settings from a template
    ''' </summary>
    ''' <param name="plotName"></param>
    ''' <param name="reader"></param>
    ''' <param name="cycleIsIncludedInfoProvider"></param>
    ''' <param name="evaluationPlotType"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal plotName As String, _
                   ByVal reader As DataReader, _
                   ByVal cycleIsIncludedInfoProvider As Plot, _
                   ByVal evaluationPlotType As EvaluationPlotType)

        ' Gives every list an empty instance and every axis an empty name with relative response.
        ' The value grid lists are not created here and stay Nothing until LoadSettings or a
        ' setter assigns them.
        Me.EvaluationPlotType = evaluationPlotType
        _dataReader = reader
        _plotName = plotName

        _plotType = PlotType.ReportPointVsVariable

        _availableCurveNames = New SortedCollection
        _selectedCurveNames = New ArrayList
        _filteredCurveTypes = New SortedCollection
        _filteredCycleASPs = New SortedCollection
        _availableCycleASPs = New SortedCollection
        _availableVariableValues = New SortedCollection
        _selectedVariableValues = New ArrayList
        _labelsVisible = False

        _cycleTypes = CycleASP.UNDEFINED
        _cycleTypesArraylist = New ArrayList

        _xAxisReportPointName = ""
        _xAxisResponseType = RELATIVE_RESPONSE
        _xAxisVariableName = ""

        _yAxisReportPointName = ""
        _yAxisResponseType = RELATIVE_RESPONSE

        _Variables = New Solrato.S200.Evaluation.EvaluationManagement.VariableItems

        _yRightAxisReportPointName = ""
        _yRightAxisResponseType = RELATIVE_RESPONSE

        _sortOrder = [Shared].SortOrder.AsDefined

        Me.CycleIsIncludedInfoProvider = cycleIsIncludedInfoProvider

    End Sub
    ''' <summary>
    ''' Gets the selected cycletype from the File
    ''' </summary>
    ''' <param name="reader"></param>
    ''' <remarks></remarks>
    Private Sub GetCycleTypesFromOpenedFile(ByVal reader As DataReader)
        ' collectedCycleTypes starts at zero as an uninitialized VB local. Each distinct value is
        ' then combined with Or; cycles of CALIBRATION and SAMPLECYCLE types give a list of those
        ' two values and a combined flag holding both bits.
        Dim collectedCycleTypes As CycleASP
        Dim cycletype As CycleASP
        Dim cycleTypesArraylist As ArrayList = New ArrayList

        ' The rescan only runs when the list already exists; the constructor creates it, so it
        ' always runs for a constructed instance.
        If (_cycleTypesArraylist Is Nothing = False) Then
            For Each cyc As CycleItem In reader.Cycles
                cycletype = cyc.CycleASP
                If cycleTypesArraylist.Contains(cycletype) = False Then
                    cycleTypesArraylist.Add(cycletype)
                    collectedCycleTypes = collectedCycleTypes Or cycletype
                End If
            Next
            _cycleTypesArraylist = cycleTypesArraylist
            _cycleTypes = collectedCycleTypes
        End If
    End Sub


#End Region

#Region "Methods"



#Region "Save"


    'Save plot settings for plot named plotName to section
    Friend Sub SaveSettings(ByVal section As XmlSection, ByVal plotName As String, ByVal reader As DataReader, ByVal isTemplate As Boolean)

        ' The plot's nodes are collected in a fresh PlotDefinition section and appended to section
        ' as the very last step. The annotations and curve mapping go directly into section.
        Dim plotSection As New XmlSection("<PlotDefinition></PlotDefinition>")
        Dim nodeSection As XmlSection
        Dim valueNodeObject As Object
        Dim valueNodeString As String
        Dim selectedCurveType As CurveType
        Dim curveIndex As Integer
        Dim nodeCounter As Integer

        'Common
        plotSection.AddChildNode(_PLOT_EVAL_ITEM_NAME_XML_NODE, plotName, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_PLOT_TYPE_XML_NODE, _plotType.ToString, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_X_AXIS_REPORT_POINT_NAME_XML_NODE, _xAxisReportPointName, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_X_AXIS_RESPONSE_TYPE_XML_NODE, _xAxisResponseType.ToString, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_X_AXIS_VARIABLE_NAME_XML_NODE, _xAxisVariableName, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_Y_AXIS_REPORT_POINT_NAME_XML_NODE, _yAxisReportPointName, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_Y_AXIS_RESPONSE_TYPE_XML_NODE, _yAxisResponseType.ToString, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_X_AXIS_LABEL_FORMAT_XML_NODE, _xAxisLabelFormat.ToString, XmlSectionValueNodeType.String)
        ' The selected cycle assay step purposes are always written. The combined cycle types
        ' found in the data are written only outside templates, because a template is applied to
        ' other data.
        plotSection.AddChildNode(_SELECTED_CYCLE_TYPES_XML_NODE, FirstDeclaredName(_selectedCycleTypes), XmlSectionValueNodeType.String)
        If isTemplate = False Then
            plotSection.AddChildNode(_CYCLE_TYPE_XML_NODE, FirstDeclaredName(_cycleTypes), XmlSectionValueNodeType.String)
        End If

        ' A template stores each selected curve as a type plus index pair instead of relying on
        ' the name alone. VerifySettings can then find the matching curve in a different data set;
        ' the first selected name becomes CurveType1 and CurveIndex1.
        If isTemplate = True Then
            'Save the curve type and index
            nodeSection = New XmlSection("<SelectedCurveTypesAndIndexes></SelectedCurveTypesAndIndexes>")
            nodeCounter = 1
            For Each valueNodeObject In _selectedCurveNames
                valueNodeString = valueNodeObject
                ' Indexes the list with nodeCounter - 1 instead of using the loop variable; both
                ' refer to the same element because the counter starts at 1 and advances once per
                ' item.
                reader.GetCurveTypeAndIndex(_selectedCurveNames(nodeCounter - 1), selectedCurveType, curveIndex)
                nodeSection.AddChildNode(_CURVE_TYPE_XML_NODE & nodeCounter, selectedCurveType.ToString, XmlSectionValueNodeType.String)
                nodeSection.AddChildNode(_CURVE_INDEX_XML_NODE & nodeCounter, curveIndex)
                nodeCounter += 1
            Next
            plotSection.AddChildSection(nodeSection)
        End If

        ' The available curve names and cycle assay step purposes describe the current data, so
        ' they are saved only when not writing a template.
        If isTemplate = False Then
            'saving available items
            'Curve names
            nodeSection = New XmlSection("<AvailableCurveNames></AvailableCurveNames>")
            nodeCounter = 1
            For Each valueNodeObject In _availableCurveNames
                valueNodeString = valueNodeObject
                nodeSection.AddChildNode(_CURVE_NAMES_XML_NODE & nodeCounter, valueNodeString, XmlSectionValueNodeType.String)
                nodeCounter += 1
            Next
            plotSection.AddChildSection(nodeSection)


            'Cycle asp
            nodeSection = New XmlSection("<AvailableCycleASP></AvailableCycleASP>")
            nodeCounter = 1
            For Each valueNodeObject In _availableCycleASPs
                valueNodeString = valueNodeObject
                nodeSection.AddChildNode(_CYCLE_TYPE_XML_NODE & nodeCounter, valueNodeString, XmlSectionValueNodeType.String)
                nodeCounter += 1
            Next
            plotSection.AddChildSection(nodeSection)
        End If


        ' Filter lists are written only when filtering was enabled on load; otherwise even
        ' non-empty filter lists are not saved.
        If _allowFilter = True Then
            plotSection.AddChildNode(_ALLOW_FILTER, _allowFilter.ToString, XmlSectionValueNodeType.String)

            'Curve Types
            nodeSection = New XmlSection("<FilteredCurveTypes></FilteredCurveTypes>")
            nodeCounter = 1
            For Each valueNodeObject In _filteredCurveTypes
                valueNodeString = valueNodeObject
                nodeSection.AddChildNode(_CURVE_TYPE_XML_NODE & nodeCounter, valueNodeString, XmlSectionValueNodeType.String)
                nodeCounter += 1
            Next
            plotSection.AddChildSection(nodeSection)

            'Cycle types
            nodeSection = New XmlSection("<FilteredCycleASPs></FilteredCycleASPs>")
            nodeCounter = 1
            For Each valueNodeObject In _filteredCycleASPs
                valueNodeString = valueNodeObject
                nodeSection.AddChildNode(_CYCLE_TYPE_XML_NODE & nodeCounter, valueNodeString, XmlSectionValueNodeType.String)
                nodeCounter += 1
            Next
            plotSection.AddChildSection(nodeSection)

        End If

        'saving selected items
        nodeSection = New XmlSection("<SelectedCurveNames></SelectedCurveNames>")
        ' The selected curve names are saved in both modes, so a template keeps them alongside the
        ' type/index pairs.
        nodeCounter = 1
        For Each valueNodeObject In _selectedCurveNames
            valueNodeString = valueNodeObject
            nodeSection.AddChildNode(_CURVE_NAMES_XML_NODE & nodeCounter, valueNodeString, XmlSectionValueNodeType.String)
            nodeCounter += 1
        Next
        plotSection.AddChildSection(nodeSection)

        ' Double values are written as numeric nodes and other values as strings. LoadSettings
        ' reads both lists back with GetString, so after loading the selected values are held as
        ' strings.
        If isTemplate = False Then
            'Available variable values
            nodeSection = New XmlSection("<AvailableVariableValues></AvailableVariableValues>")
            nodeCounter = 1
            For Each valueNodeObject In _availableVariableValues
                If TypeOf valueNodeObject Is Double Then
                    nodeSection.AddChildNode(_VARIABLE_VALUES_XML_NODE & nodeCounter, CDbl(valueNodeObject))
                Else
                    nodeSection.AddChildNode(_VARIABLE_VALUES_XML_NODE & nodeCounter, valueNodeObject.ToString, XmlSectionValueNodeType.String)
                End If
                nodeCounter += 1
            Next
            plotSection.AddChildSection(nodeSection)

            'Selected variable values
            nodeSection = New XmlSection("<SelectedVariableValues></SelectedVariableValues>")
            nodeCounter = 1
            For Each valueNodeObject In _selectedVariableValues
                If TypeOf valueNodeObject Is Double Then
                    nodeSection.AddChildNode(_VARIABLE_VALUES_XML_NODE & nodeCounter, CDbl(valueNodeObject))
                Else
                    nodeSection.AddChildNode(_VARIABLE_VALUES_XML_NODE & nodeCounter, valueNodeObject.ToString, XmlSectionValueNodeType.String)
                End If
                nodeCounter += 1
            Next
            plotSection.AddChildSection(nodeSection)
        End If

        'Labels props
        plotSection.AddChildNode(_LABELS_VISIBLE_XML_NODE, _labelsVisible.ToString, XmlSectionValueNodeType.String)

        'Fit
        plotSection.AddChildNode(_COLOR_BY_XML_NODE, PlotConfigSettings.GetRealKeywordName(_colorBy), XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_PLOT_FITTED_CURVES_NODE, _plotFittedCurves.ToString, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_SHOW_PARAMETER_TABLE_NODE, _showParameterGrid.ToString, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_FITTING_FUNCTION_NODE, FittingFunction.ToString, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_FIT_BY_COLOR_NODE, _fitByColors.ToString, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_SHOW_CAPTION, _showCaption)
        plotSection.AddChildNode(_SHOW_CUSTOM_CAPTION, _showCustomCaption)
        plotSection.AddChildNode(_CUSTOM_CAPTION, _customCaption, XmlSectionValueNodeType.String)
        plotSection.AddChildNode(_PLOT_SORT_ORDER, _sortOrder.ToString, XmlSectionValueNodeType.String)


        ' Only the full value grid column list is data-specific. The checked list below is written
        ' in both modes.
        If isTemplate = False Then
            'Value grid columns
            nodeSection = New XmlSection("<ValueGridColumnListFull></ValueGridColumnListFull>")
            nodeCounter = 0
            For Each valueNodeString In _valueGridColumnListFull
                nodeSection.AddChildNode(_VALUE_GRID_COLUMN_NAME_XML_NODE & nodeCounter, valueNodeString, XmlSectionValueNodeType.String)
                nodeCounter += 1
            Next
            plotSection.AddChildSection(nodeSection)
        End If

        'checked grid column markers
        nodeSection = New XmlSection("<ValueGridColumnListChecked></ValueGridColumnListChecked>")
        nodeCounter = 0
        For Each valueNodeString In _valueGridColumnListChecked
            nodeSection.AddChildNode(_VALUE_GRID_COLUMN_NAME_XML_NODE & nodeCounter, valueNodeString, XmlSectionValueNodeType.String)
            nodeCounter += 1
        Next
        plotSection.AddChildSection(nodeSection)

        ' For templates, an active median filtering adjustment on the y-axis triggers an
        ' information box. The isTemplate flag is also handed on to the adjustment's own Save.
        If (isTemplate = True) AndAlso (ReportPointYAxisAdjustment.GetSpecificAdjustment(AdjustmentType.MedianFiltering).IsActive) Then
            Util.EvalMessageBox(_plotName & Environment.NewLine & "Median Filtering will not be included in the method.", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End If

        'Save report point adjustments
        nodeSection = New XmlSection("<reportPointAdjustment></reportPointAdjustment>")
        ' Reading ReportPointYAxisAdjustment here creates the adjustment if it does not exist yet,
        ' so an adjustment section is always written; the same holds for the x-axis adjustment
        ' below.
        ReportPointYAxisAdjustment.Save(nodeSection, isTemplate)
        plotSection.AddChildSection(nodeSection)

        nodeSection = New XmlSection("<reportPointXAdjustment></reportPointXAdjustment>")
        ReportPointXAxisAdjustment.Save(nodeSection, isTemplate)
        plotSection.AddChildSection(nodeSection)


        'Save ranking/cutoff
        nodeSection = New XmlSection("<rankingCutOff></rankingCutOff>")
        ' Going through the property ensures a ranking/cut-off object exists, so this section is
        ' also always written.
        Me.RankingCutOff.Save(nodeSection)
        plotSection.AddChildSection(nodeSection)

        'Save binding behavior
        If (_bindingBehaviorSettings IsNot Nothing) Then
            nodeSection = New XmlSection("<BindingBehavior></BindingBehavior>")
            _bindingBehaviorSettings.Save(nodeSection)
            plotSection.AddChildSection(nodeSection)
        End If

        ' QC plots carry neither annotations nor result plot curves, so neither is written for
        ' them.
        If EvaluationPlotType() <> EvaluationPlotType.QcPlot Then
            'Result plot info
            'annotation
            If (Annotations IsNot Nothing) Then
                section.AddChildSection(AnnotationHandler.SaveAnnotations(Annotations, section.Document))
            End If

            'result plot curves are saved to template and to file preview
            'if as method (plotFittedCurves = false)the annotation mapping is
            'created on method open 
            If (isTemplate = False) AndAlso (ResultPlotCurves IsNot Nothing) Then
                nodeSection = New XmlSection("<CurveAnnotationMapping></CurveAnnotationMapping>")
                For Each rpc As ResultPlotCurve In ResultPlotCurves
                    rpc.SaveToXmlSection(nodeSection)
                Next
                section.AddChildSection(nodeSection)
            End If
        End If

        section.AddChildSection(plotSection)

    End Sub
    ''' <summary>
    ''' Builds a human-readable summary for display and writes nothing to XML. The dataReader is
    ''' used only to turn selected curve names into descriptive names.
    ''' </summary>
    Friend Function SaveSettingsPreview(ByVal name As String, ByVal dataReader As DataReader) As String

        Dim txtGen As New EvalItemPreviewGenerator
        If EvaluationPlotType() = EvaluationPlotType.QcPlot Then
            txtGen.AddUnderlinedRow("QC Plot: '" & name & "'")
        ElseIf EvaluationPlotType() = EvaluationPlotType.ResultPlot Then
            txtGen.AddUnderlinedRow("Result Plot: '" & name & "'")
        ElseIf EvaluationPlotType() = EvaluationPlotType.CleanScreen Then
            txtGen.AddUnderlinedRow("Clean Screen: '" & name & "'")
        ElseIf EvaluationPlotType() = EvaluationPlotType.BindingLevelScreen Then
            txtGen.AddUnderlinedRow("Binding Level Screen: '" & name & "'")
        End If

        txtGen.AddEmptyRow()

        'Caption
        If ShowCaption AndAlso ShowCustomCaption Then
            txtGen.AddRow("Chart caption:", name)
            txtGen.AddRow("", CustomCaption)
        ElseIf ShowCustomCaption Then
            txtGen.AddRow("Chart caption:", CustomCaption)
        ElseIf ShowCaption Then
            txtGen.AddRow("Chart caption:", name)
        Else
            txtGen.AddRow("Chart caption:", "")
        End If

        txtGen.AddEmptyRow()

        Select Case Me.PlotType()
            Case PlotType.ReportPointVsVariable
                txtGen.AddRow("Type:", "Report point vs Variable")
            Case PlotType.ReportPointVsReportPoint
                txtGen.AddRow("Type:", "Report point vs Report point")
        End Select

        txtGen.AddEmptyRow()

        'Color by
        txtGen.AddRow("Color by:", ColorBy)

        If PlotFittedCurves Then
            txtGen.AddEmptyRow()
            Select Case FittingFunction()
                Case FittingFunction.Linear
                    txtGen.AddRow("Curve fitting", "Linear")
                Case FittingFunction.Parameter
                    txtGen.AddRow("Curve fitting", "4-parameter")
            End Select
        End If

        ' Ranking rows are listed from the highest Level down. Double.Equals treats NaN as equal
        ' to NaN, unlike the = operator, which is why the NaN check uses Equals and prints "NA".
        If RankingCutOff.RankingMode = RankingMode.Ranking Then
            txtGen.AddEmptyRow()
            txtGen.AddRow(_VALUE_GRID_COLUMN_NAME_RANKING)
            For Each r As Ranking In (From item In RankingCutOff.RankingList Order By item.Level Descending)
                If r.Level.Equals(Double.NaN) Then
                    txtGen.AddRow(r.Name & ". Response: NA. Value: " & r.Value.ToString)
                Else
                    txtGen.AddRow(r.Name & ". Response: " & r.Level.ToString(System.Globalization.NumberFormatInfo.CurrentInfo) & ". Value: " & r.Value.ToString)
                End If
            Next
        End If

        If RankingCutOff.RankingMode = RankingMode.CutOff Then
            txtGen.AddEmptyRow()
            txtGen.AddRow(_VALUE_GRID_COLUMN_NAME_CUTOFF)
            ' One block per curve name. An empty key adds no suffix, while a key "A" with a manual
            ' level of 12 prints "Response A: 12". Automatic cut-offs print the control sample
            ' name and the number of standard deviations instead of a level.
            For Each curveNameCutOff As KeyValuePair(Of String, CutOff) In RankingCutOff.CurveNameAndCutOffs
                Dim curveCutOff As CutOff = curveNameCutOff.Value
                Dim appendingString As String = If(String.IsNullOrEmpty(curveNameCutOff.Key), String.Empty, " " & curveNameCutOff.Key)

                If curveCutOff.CutOffMode = CutOffMode.Automatic Then
                    txtGen.AddRow("Control sample name" & appendingString & ": " & curveCutOff.ControlSampleName)
                    If curveCutOff.NrOfStDev.Equals(Double.NaN) Then
                        txtGen.AddRow("No. of SD" & appendingString & ": " & "NA")
                    Else
                        txtGen.AddRow("No. of SD" & appendingString & ": " & curveCutOff.NrOfStDev.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
                    End If
                Else
                    If curveCutOff.Level.Equals(Double.NaN) Then
                        txtGen.AddRow("Response" & appendingString & ": " & "NA")
                    Else
                        txtGen.AddRow("Response" & appendingString & ": " & curveCutOff.Level.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
                    End If
                End If
            Next

        End If

        'y-axis
        txtGen.AddEmptyRow()
        txtGen.AddRow("Y-axis")
        txtGen.AddIndentedRow("Report point:", YAxisReportPointName)
        txtGen.AddIndentedRow("Response type:", YAxisResponseType)

        'x-axis
        txtGen.AddEmptyRow()
        txtGen.AddRow("X-axis")
        Select Case Me.PlotType()
            Case PlotType.ReportPointVsVariable
                txtGen.AddIndentedRow("Variable:", XAxisVariableName)
            Case PlotType.ReportPointVsReportPoint
                txtGen.AddIndentedRow("Report point:", XAxisReportPointName)
                txtGen.AddIndentedRow("Response type:", XAxisResponseType)
                ' X-axis adjustments only apply when the x-axis is a report point; the y-axis
                ' adjustments are always listed below.
                SaveReportPointAdjustmentsForPreview("Report point adjustment: X-axis", txtGen, ReportPointXAxisAdjustment)
        End Select

        'Report point adjustment
        SaveReportPointAdjustmentsForPreview("Report point adjustment: Y-axis", txtGen, ReportPointYAxisAdjustment)

        txtGen.AddEmptyRow()
        'Selected curves
        txtGen.AddRow("Selected curves")

        For Each curvename As String In _selectedCurveNames
            txtGen.AddIndentedRow(dataReader.GetDescriptiveCurveName(curvename))
        Next

        txtGen.AddEmptyRow()
        'Selected cycle types
        txtGen.AddRow("Selected cycle assay step purposes")
        ' Each assay step purpose is tested as a bit of the combined value. A selection holding
        ' both the CALIBRATION and SAMPLECYCLE bits prints "Calibration" and "Sample" as separate
        ' rows.
        If (CInt(SelectedCycleTypes) And CInt(CycleASP.CALIBRATION)) > 0 Then
            txtGen.AddIndentedRow("Calibration")
        End If
        If (CInt(SelectedCycleTypes) And CInt(CycleASP.CONDITIONING)) > 0 Then
            txtGen.AddIndentedRow("Conditioning")
        End If
        If (CInt(SelectedCycleTypes) And CInt(CycleASP.CONTROL)) > 0 Then
            txtGen.AddIndentedRow("Control sample")
        End If
        If (CInt(SelectedCycleTypes) And CInt(CycleASP.OTHER)) > 0 Then
            txtGen.AddIndentedRow("Other")
        End If
        If (CInt(SelectedCycleTypes) And CInt(CycleASP.SAMPLECYCLE)) > 0 Then
            txtGen.AddIndentedRow("Sample")
        End If
        If (CInt(SelectedCycleTypes) And CInt(CycleASP.SOLVENTCORRECTION)) > 0 Then
            txtGen.AddIndentedRow("Solvent correction")
        End If
        If (CInt(SelectedCycleTypes) And CInt(CycleASP.STARTUP)) > 0 Then
            txtGen.AddIndentedRow("Start up")
        End If
        If (CInt(SelectedCycleTypes) And CInt(CycleASP.UNDEFINED)) > 0 Then
            txtGen.AddIndentedRow("Undefined")
        End If

        txtGen.AddEmptyRow()

        'Value grid columns
        If ValueGridColumnListChecked.Count > 0 Then
            txtGen.AddRow("Table columns")
            For Each columnName As String In ValueGridColumnListChecked
                txtGen.AddIndentedRow(columnName)
            Next
            txtGen.AddEmptyRow()
        End If

        If (Annotations IsNot Nothing) Then
            txtGen.AddRow("Annotations")
            For Each annot As [Shared].Annotation In Annotations
                txtGen.AddIndentedRow(annot.Value)
                For Each annotComment As Solrato.S200.Evaluation.Shared.Comment In annot.Comments
                    txtGen.AddIndentedRow("", annotComment.Value)
                Next
            Next
        End If

        Return txtGen.ToString

    End Function
    ''' <summary>
    ''' Lists only active adjustments, ordered by adjustment type, and leaves out median filtering.
    ''' Nothing is printed when the axis has no valid adjustment.
    ''' </summary>
    Private Shared Sub SaveReportPointAdjustmentsForPreview(ByVal caption As String, ByVal txtGen As EvalItemPreviewGenerator, ByVal reportPointAdjustments As ReportPointAdjustment)
        If reportPointAdjustments.AxisHasValidAdjustment Then
            txtGen.AddEmptyRow()
            txtGen.AddRow(caption)
            txtGen.AddEmptyRow()
            Dim adjustmentList As List(Of AdjustmentBase) = (From a In (reportPointAdjustments.AxisAdjustments).Values
                         Where a.IsActive
                         Order By a.AdjustmentType
                         Select a).ToList()

            For Each adjustment As AdjustmentBase In adjustmentList
                If adjustment.AdjustmentType <> AdjustmentType.MedianFiltering Then
                    ' CChar keeps only the first character of Environment.NewLine. On Windows the
                    ' text is therefore split at the carriage return, and Trim removes the line
                    ' feed left at the start of the next piece; empty pieces are dropped.
                    Dim txtRow As String() = adjustment.GetSettingsInfo().ToString().Split(CChar(Environment.NewLine))
                    For Each row As String In txtRow
                        row = row.Trim()
                        If row <> "" Then
                            txtGen.AddRow(row)
                        End If
                    Next
                    txtGen.AddEmptyRow()
                End If
            Next
        End If
    End Sub

#End Region


#Region "Load"


    ''' <summary>
    ''' Loads settings from the specified section
    ''' </summary>
    ''' <param name="section"></param>
    ''' <remarks></remarks>
    Friend Sub LoadSettings(ByVal section As XmlSection, ByVal openedFromTemplate As Boolean, Optional ByRef message As String = "")
        ' The lists are appended to rather than replaced, so this expects a newly constructed
        ' instance. The message parameter collects the texts returned by the adjustments' Open
        ' calls and is merged, not overwritten, for the x-axis.
        Dim node As System.Xml.XmlNode
        Dim plotSection, subSection, nodeSection As XmlSection
        Dim valueNodeString As String
        Dim loadedCurveType As CurveType
        Dim curveIndex As Integer
        Dim nodeCounter As Integer
        Dim valueGridColumnName As String
        Me._openedFromTemplate = openedFromTemplate

        plotSection = section.GetSection(_PLOT__XML_SECTION)

        ' Required nodes are read through GetNode with no presence check. Enum.Parse throws when a
        ' stored plot type, cycle type or fitting function name is not a member of its enum.
        nodeSection = New XmlSection(plotSection.GetNode(_PLOT_EVAL_ITEM_NAME_XML_NODE))
        _plotName = nodeSection.GetString()

        nodeSection = New XmlSection(plotSection.GetNode(_PLOT_TYPE_XML_NODE))
        _plotType = CType(System.Enum.Parse(GetType(PlotType), nodeSection.GetString), PlotType)

        'X axis
        nodeSection = New XmlSection(plotSection.GetNode(_X_AXIS_REPORT_POINT_NAME_XML_NODE))
        _xAxisReportPointName = nodeSection.GetString
        nodeSection = New XmlSection(plotSection.GetNode(_X_AXIS_RESPONSE_TYPE_XML_NODE))
        _xAxisResponseType = nodeSection.GetString
        nodeSection = New XmlSection(plotSection.GetNode(_X_AXIS_VARIABLE_NAME_XML_NODE))
        _xAxisVariableName = nodeSection.GetString

        ' Older variable names are mapped onto the current ones before anything compares against
        ' them. "File & Cycle Number" becomes "File & Cycle", and either spelling of "Cycle
        ' number" becomes "Cycle".
        If _xAxisVariableName = _FILE_AND_CYCLE_NUMBER_VARIABLE Then
            _xAxisVariableName = _FILE_AND_CYCLE_VARIABLE
        End If

        If _xAxisVariableName = _CYCLE_NUMBER_VARIABLE Or _xAxisVariableName = _CYCLE_NUMBER_VARIABLE_LOWER_CASE Then
            _xAxisVariableName = _CYCLE_VARIABLE
        End If

        ' The label format is optional: a missing node (Nothing) maps to IsNothing, and any other
        ' text must be an XAxisScaleEnum member name.
        Dim strLabelFormat As String = plotSection.GetString(_X_AXIS_LABEL_FORMAT_XML_NODE)
        If strLabelFormat Is Nothing Then
            _xAxisLabelFormat = XAxisScaleEnum.IsNothing
        Else

            _xAxisLabelFormat = CType(System.Enum.Parse(GetType(XAxisScaleEnum), strLabelFormat), XAxisScaleEnum)
        End If
        'Y axis

        nodeSection = New XmlSection(plotSection.GetNode(_Y_AXIS_REPORT_POINT_NAME_XML_NODE))
        _yAxisReportPointName = nodeSection.GetString
        nodeSection = New XmlSection(plotSection.GetNode(_Y_AXIS_RESPONSE_TYPE_XML_NODE))
        _yAxisResponseType = nodeSection.GetString

        ' When the AllowFilter node is missing or false, the filter lists stay empty and no
        ' filtering applies on later population.
        _allowFilter = plotSection.GetBoolean(_ALLOW_FILTER)

        If _allowFilter = True Then
            'Filtered curve types
            subSection = plotSection.GetSection(_FILTERED_CURVE_TYPES_XML_SECTION)
            If (Not subSection Is Nothing) Then
                _filteredCurveTypes.StartUpdate()
                For Each node In subSection.GetChildNodes("")
                    nodeSection = New XmlSection(node)
                    _filteredCurveTypes.Add(nodeSection.GetString, nodeSection.GetString)
                Next
                _filteredCurveTypes.EndUpdate()
            End If

            'Filtered Cycle ASPs
            subSection = plotSection.GetSection(_FILTERED_CYCLE_TYPES_XML_SECTION)
            If (Not subSection Is Nothing) Then
                _filteredCycleASPs.StartUpdate()
                For Each node In subSection.GetChildNodes("")
                    nodeSection = New XmlSection(node)
                    _filteredCycleASPs.Add(nodeSection.GetString, nodeSection.GetString)
                Next
                _filteredCycleASPs.EndUpdate()
            End If
        End If


        ' Available lists are data-specific, so they are restored only when opening saved plot
        ' data. A template leaves them empty for VerifySettings to refill.
        If openedFromTemplate = False Then
            'Load available items
            'Available curve names
            subSection = plotSection.GetSection(_AVAILABLE_CURVE_NAMES_XML_SECTION)
            If (Not subSection Is Nothing) Then
                _availableCurveNames.StartUpdate()
                For Each node In subSection.GetChildNodes("")
                    nodeSection = New XmlSection(node)
                    _availableCurveNames.Add(nodeSection.GetString, nodeSection.GetString)
                Next
                _availableCurveNames.EndUpdate()
            End If

            'Available cycle ASPs
            subSection = plotSection.GetSection(_AVAILABLE_CYCLE_ASP_XML_SECTION)
            If (Not subSection Is Nothing) Then
                _availableCycleASPs.StartUpdate()
                For Each node In subSection.GetChildNodes("")
                    nodeSection = New XmlSection(node)

                    _availableCycleASPs.Add(nodeSection.GetString, nodeSection.GetString)
                Next
                _availableCycleASPs.EndUpdate()
            End If
        End If

        ' When the saved data had no available cycle assay step purposes, they are rebuilt from
        ' the opened file. Reading GetCycleTypes also refreshes _cycleTypes as a side effect.
        If openedFromTemplate = False And _availableCycleASPs.Count = 0 Then

            AvailableCycleASPs.StartUpdate()

            For Each fileCycleType As CycleASP In GetCycleTypes
                AvailableCycleASPs.Add(FirstDeclaredName(fileCycleType), FirstDeclaredName(fileCycleType))
            Next

            AvailableCycleASPs.EndUpdate()

        End If

        ' Reads numbered CurveType/CurveIndex pairs starting at 1 until a type node is missing.
        ' With nodes CurveType1, CurveType2 and CurveType3, three pairs are added to the parallel
        ' lists.
        If openedFromTemplate Then
            subSection = plotSection.GetSection(_SELECTED_CURVE_TYPES_AND_INDEXES_XML_SECTION)
            If (Not subSection Is Nothing) Then
                nodeCounter = 1
                valueNodeString = subSection.GetString(_CURVE_TYPE_XML_NODE & nodeCounter)
                While (Not valueNodeString Is Nothing)
                    loadedCurveType = CType(System.Enum.Parse(GetType(CurveType), valueNodeString), CurveType)
                    curveIndex = subSection.GetInteger(_CURVE_INDEX_XML_NODE & nodeCounter)
                    _selectedCurveTypeList.Add(loadedCurveType)
                    _selectedCurveIndexList.Add(curveIndex)

                    nodeCounter += 1
                    valueNodeString = subSection.GetString(_CURVE_TYPE_XML_NODE & nodeCounter)
                End While
            End If
        End If


        'Selected curve names
        subSection = plotSection.GetSection(_SELECTED_CURVE_NAMES_XML_SECTION)

        ' The selected curve names section is read without a null check, so every saved plot is
        ' expected to contain it; SaveSettings always writes it.
        For Each node In subSection.GetChildNodes("")
            nodeSection = New XmlSection(node)
            _selectedCurveNames.Add(nodeSection.GetString)
        Next

        ' Variable values describe the current data and are only restored outside templates. Both
        ' the key and the value are read as strings.
        If openedFromTemplate = False Then
            'Available and selected variable values
            'Available
            subSection = plotSection.GetSection(_AVAILABLE_VARIABLE_VALUES_XML_SECTION)

            'Sorted collection has to be in update mode to avoid checking duplicates.
            'If not, correct order is not maintained
            _availableVariableValues.StartUpdate()
            For Each node In subSection.GetChildNodes("")
                nodeSection = New XmlSection(node)
                _availableVariableValues.Add(nodeSection.GetString, nodeSection.GetString)
            Next
            _availableVariableValues.EndUpdate()

            subSection = plotSection.GetSection(_SELECTED_VARIABLE_VALUES_XML_SECTION)
            For Each node In subSection.GetChildNodes("")
                nodeSection = New XmlSection(node)
                _selectedVariableValues.Add(nodeSection.GetString)
            Next
        End If
        If openedFromTemplate = False Then
            nodeSection = New XmlSection(plotSection.GetNode(_CYCLE_TYPE_XML_NODE))
            _cycleTypes = CType(System.Enum.Parse(GetType(CycleASP), nodeSection.GetString), CycleASP)
        End If

        nodeSection = New XmlSection(plotSection.GetNode(_SELECTED_CYCLE_TYPES_XML_NODE))
        ' An empty or blank node means no assay step purpose is selected (zero). When
        ' VerifySettings later populates in template mode, PopulateAvaliableCycleASPs replaces
        ' zero with every type present in the data.
        If (nodeSection.GetString.Trim() <> "") Then
            _selectedCycleTypes = CType(System.Enum.Parse(GetType(CycleASP), nodeSection.GetString), CycleASP)
        Else
            _selectedCycleTypes = CType(0, CycleASP) ' Zero
        End If

        nodeSection = New XmlSection(plotSection.GetNode(_LABELS_VISIBLE_XML_NODE))
        _labelsVisible = nodeSection.GetBoolean


        nodeSection = New XmlSection(plotSection.GetNode(_COLOR_BY_XML_NODE))
        _colorBy = nodeSection.GetString
        nodeSection = New XmlSection(plotSection.GetNode(_PLOT_FITTED_CURVES_NODE))
        _plotFittedCurves = nodeSection.GetBoolean
        nodeSection = New XmlSection(plotSection.GetNode(_SHOW_PARAMETER_TABLE_NODE))
        _showParameterGrid = nodeSection.GetBoolean
        ' Read through plotSection.GetBoolean by name rather than through GetNode. This is the
        ' same call that is used for the optional caption flags.
        _fitByColors = plotSection.GetBoolean(_FIT_BY_COLOR_NODE)
        nodeSection = New XmlSection(plotSection.GetNode(_FITTING_FUNCTION_NODE))
        _fittingFunction = CType(System.Enum.Parse(GetType(FittingFunction), nodeSection.GetString), FittingFunction)
        'Set show caption default to true when loading if caption option is false
        _showCaption = True
        If plotSection.ContainsSetting(_SHOW_CAPTION) Then
            _showCaption = plotSection.GetBoolean(_SHOW_CAPTION)
        End If
        If plotSection.ContainsSetting(_SHOW_CUSTOM_CAPTION) Then
            _showCustomCaption = plotSection.GetBoolean(_SHOW_CUSTOM_CAPTION)
        End If
        If plotSection.ContainsSetting(_CUSTOM_CAPTION) Then
            nodeSection = New XmlSection(plotSection.GetNode(_CUSTOM_CAPTION))
            _customCaption = nodeSection.GetString
        End If

        If plotSection.ContainsSetting(_PLOT_SORT_ORDER) Then
            nodeSection = New XmlSection(plotSection.GetNode(_PLOT_SORT_ORDER))
            _sortOrder = CType(System.Enum.Parse(GetType([Shared].SortOrder), nodeSection.GetString, True), [Shared].SortOrder)
        End If

        ' "Cycle Number" is mapped to "Cycle" by exact comparison here, while the checked list
        ' below compares case-insensitively.
        If openedFromTemplate = False AndAlso plotSection.ContainsSetting(_VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION) Then

            'Value grid columns
            subSection = plotSection.GetSection(_VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION)
            If (Not subSection Is Nothing) Then
                _valueGridColumnListFull = New ArrayList
                For Each node In subSection.GetChildNodes("")
                    nodeSection = New XmlSection(node)
                    valueGridColumnName = nodeSection.GetString()

                    If (valueGridColumnName = _CYCLE_NUMBER_VARIABLE) Then
                        valueGridColumnName = _CYCLE_VARIABLE
                    End If

                    _valueGridColumnListFull.Add(valueGridColumnName)
                Next
            End If
        End If

        ' For templates the result plot curves are not read from XML. The owning plot supplies its
        ' current data selection and adds matching result plot curves itself.
        If openedFromTemplate Then
            Dim _selection As DataSelection = CycleIsIncludedInfoProvider.GetDataSelection()
            Me.CycleIsIncludedInfoProvider.AddToResultPlotCurves(_selection)
        End If

        ' Annotations are read from the parent section for plots other than QC plots. The saved
        ' curve mapping is loaded only outside templates and is linked to those annotations.
        If EvaluationPlotType() <> EvaluationPlotType.QcPlot Then
            Annotations = AnnotationHandler.CreateAnnotationsList(section)

            If (openedFromTemplate = False) AndAlso (section.ContainsSetting(_CURVEANNOTATIONMAPPING_SECTION)) Then
                'do not load curve annotation mapping from method, this must be done when report points are added
                Dim nodeList = section.GetChildNodes(_CURVEANNOTATIONMAPPING_SECTION)
                ResultPlotCurves = ResultPlotCurve.LoadCurvesFromXmlNodes(nodeList, Annotations)
            End If
        End If

        'drop rankin/cut off
        Dim droppedMessage As Boolean = False
        ' These flags mark saved features that this code no longer applies. Each one set adds a
        ' line to the information box shown after the checks.
        Dim droppedRanking As Boolean = False
        Dim droppedAdjustmentForControls As Boolean = False

        'loading checked columns
        If (plotSection.ContainsSetting(_VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION)) Then
            subSection = plotSection.GetSection(_VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION)
            If (Not subSection Is Nothing) Then
                _valueGridColumnListChecked = New ArrayList

                For Each node In subSection.GetChildNodes("")
                    nodeSection = New XmlSection(node)

                    valueGridColumnName = nodeSection.GetString()

                    If valueGridColumnName.ToUpper = _CYCLE_NUMBER_VARIABLE.ToUpper Then
                        valueGridColumnName = _CYCLE_VARIABLE
                    End If

                    _valueGridColumnListChecked.Add(valueGridColumnName)
                Next
            End If
        End If


        'check response type MW adjusted
        If _yAxisResponseType = _MW_ADJUSTED_RESPONSE Or _xAxisResponseType = _MW_ADJUSTED_RESPONSE Then
            droppedMessage = True
            If _xAxisResponseType = _MW_ADJUSTED_RESPONSE Then
                _xAxisResponseType = RELATIVE_RESPONSE
            End If
            If _yAxisResponseType = _MW_ADJUSTED_RESPONSE Then
                _yAxisResponseType = RELATIVE_RESPONSE
            End If
        End If

        'check ranking
        If (plotSection.ContainsSetting(_RANKING_TYPE_XML_NODE)) Then
            Dim rankingObject As New XmlSection(plotSection.GetNode(_RANKING_TYPE_XML_NODE))
            Dim ranking As RankingType = CType(System.Enum.Parse(GetType(RankingType), rankingObject.GetString), RankingType)
            If ranking <> RankingType.CutOff Then
                droppedRanking = True
                If (_valueGridColumnListChecked.Contains(_VALUE_GRID_COLUMN_NAME_RANKING)) Then
                    _valueGridColumnListChecked.Remove(_VALUE_GRID_COLUMN_NAME_RANKING)
                End If
            End If
        End If

        'check adjustment for controls
        If (plotSection.ContainsSetting(_ADJUSTMENT_FOR_CONTROLS_XML_SECTION)) Then
            Dim afc As New XmlSection(plotSection.GetNode(_ADJUSTMENT_FOR_CONTROLS_XML_SECTION))
            If afc.GetBoolean(_VALID_AFC) Then
                droppedAdjustmentForControls = True
            End If
        End If

        'show message
        If droppedMessage Or droppedRanking Or droppedAdjustmentForControls Then
            Dim mBuilder As New StringBuilder
            mBuilder.AppendLine("The following functions were applied in a previous software version:")
            If droppedMessage Then
                mBuilder.AppendLine(" •" & " Molecular weight adjustment")
            End If
            If droppedRanking Then
                mBuilder.AppendLine(" •" & " Ranking")
            End If
            If droppedAdjustmentForControls Then
                mBuilder.AppendLine(" •" & " Adjustment for controls")
            End If
            mBuilder.AppendLine("")
            If droppedMessage Then
                mBuilder.AppendLine("Molecular weight adjustment can be applied in QC Plot and Result Plot.")
            End If
            If droppedRanking Or droppedAdjustmentForControls Then
                mBuilder.AppendLine("Ranking, Adjustment for controls and Curve fitting can be applied in Result Plot.")
            End If

            Util.EvalMessageBox(_plotName & Environment.NewLine & mBuilder.ToString, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End If

        'Load report point adjustments
        If (plotSection.ContainsSetting(_REPORTPOINT_YADJUSTMENT_SECTION)) Then
            subSection = plotSection.GetSection(_REPORTPOINT_YADJUSTMENT_SECTION)
            If (subSection IsNot Nothing) Then
                InitializeReportPointAdjustment(True)
                ReportPointYAxisAdjustment.Open(subSection, openedFromTemplate, message)
            End If
        End If

        ' The x-axis message is appended to any y-axis message on a new line. For example, "A" and
        ' then "B" give "A", newline, "B"; with no earlier text it is used as is.
        If (plotSection.ContainsSetting(_REPORTPOINT_XADJUSTMENT_SECTION)) Then
            Dim tmpMessage As String = ""
            subSection = plotSection.GetSection(_REPORTPOINT_XADJUSTMENT_SECTION)
            If (subSection IsNot Nothing) Then
                InitializeReportPointAdjustment(False)
                ReportPointXAxisAdjustment.Open(subSection, openedFromTemplate, tmpMessage)
                If (tmpMessage <> "") Then
                    If message <> "" Then
                        message = message & System.Environment.NewLine & tmpMessage
                    Else
                        message = tmpMessage
                    End If
                End If
            End If
        End If

        'Load ranking/cutoff
        If (Not openedFromTemplate OrElse String.IsNullOrEmpty(message)) Then
            If (plotSection.ContainsSetting(_RANKING_CUTOFF_SECTION)) Then
                subSection = plotSection.GetSection(_RANKING_CUTOFF_SECTION)
                If (subSection IsNot Nothing) Then
                    InitializeRankingCutOff()
                    RankingCutOff.Open(subSection)
                End If
            End If
        Else
            'ranking/cutoffs can only be removed when open from template
            'and dataset is not for all files
            RemoveRankingCutOffColumn(_VALUE_GRID_COLUMN_NAME_RANKING)
            RemoveRankingCutOffColumn(_VALUE_GRID_COLUMN_NAME_RANKING_VALUE)
            RemoveRankingCutOffColumn(_VALUE_GRID_COLUMN_NAME_CUTOFF)
        End If

        ' Binding behavior settings are replaced only when their section exists; otherwise the
        ' property creates defaults on first read.
        If plotSection.ContainsSetting(_BINDING_BEHAVIOR_SECTION) Then
            _bindingBehaviorSettings = New BindingBehaviorSettings(plotSection.GetSection(_BINDING_BEHAVIOR_SECTION))
        End If
    End Sub

#End Region


#Region "Verify"


    ''' <summary>
    ''' Returns True when a problem was found, with message holding the user text and the plot name
    ''' filled in, and False when all checks pass. On the way it rebuilds _selectedCurveNames and
    ''' repopulates the available lists.
    ''' </summary>
    Friend Function VerifySettings(ByVal defaultTemplate As Boolean, _
                                   ByVal reader As DataReader, _
                                   ByVal plotInstance As Plot, _
                                   ByRef message As String) As Boolean
        Dim selection As New DataSelection()
        Dim baselineDiffSelection As New DataSelection()
        Dim rpCurvesSelection As New DataSelection()
        Dim cycleTypesArraylist As New ArrayList
        Dim curveName1 As String
        Dim curveName As String = ""
        Dim variableName As String
        Dim nodeCounter As Integer
        Dim plotCheckOk As Boolean
        Dim isStandard As Boolean
        'Check if name of plot is empty
        If _plotName = "" Then
            message = _ERROR_MESSAGE_NO_PLOT_NAME
        Else
            'default template does not have curve type index
            If _selectedCurveIndexList.Count = 0 AndAlso _openedFromTemplate AndAlso _selectedCurveNames.Count > 0 Then
                For Each curveName In _selectedCurveNames
                    selection.AddCurve(curveName)
                Next
                curveName = ""
            ElseIf _openedFromTemplate AndAlso EvaluationPlotType() <> EvaluationPlotType.QcPlot Then
                For Each curveName In _selectedCurveNames
                    selection.AddCurve(curveName)
                Next
                curveName = ""
            Else
                'Check if curve exists
                _selectedCurveNames.Clear()
                For nodeCounter = 0 To _selectedCurveIndexList.Count - 1
                    plotCheckOk = reader.GetCurveName(CType(_selectedCurveTypeList.Item(nodeCounter), CurveType), _
                                                      CType(_selectedCurveIndexList.Item(nodeCounter), Integer), _
                                                      curveName)
                    If plotCheckOk = False Then
                        ' For the default template, a missing curve of another type falls back to
                        ' the first SourceStandard curve (index 0). This is refused when an active
                        ' curve type filter excludes SourceStandard.
                        If defaultTemplate = True Then
                            If CType(_selectedCurveTypeList.Item(nodeCounter), CurveType) <> CurveType.SourceStandard Then
                                'check if source standard exists
                                If _filteredCurveTypes.Count > 0 Then
                                    If Not _filteredCurveTypes.Contains(CurveType.SourceStandard.ToString) Then
                                        message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                                        Return True
                                    End If
                                End If
                                If reader.GetCurveName(CurveType.SourceStandard, 0, curveName) = False Then
                                    message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                                    Return True
                                Else
                                    selection.AddCurve(curveName)
                                    _selectedCurveNames.Add(curveName)
                                    Continue For
                                End If
                            Else
                                message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                                Return True
                            End If
                        Else
                            message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                            Return True
                        End If
                    End If

                    selection.AddCurve(curveName)
                    _selectedCurveNames.Add(curveName)
                Next
            End If

            'Check if return index as -1 means both Curvetype and CurveIndex set to All
            If selection.AllSelected Then
                message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                Return True
            Else
                'Check if return index as -1 means both CurveType and Curve index set to NoCurve
                If reader.CurveNames(selection).Count < 1 Then
                    If _selectedCurveTypeList.Count > 0 Then
                        _selectedCurveNames.Clear()
                        selection.Clear()
                        selection.AddCurveType(CType(_selectedCurveTypeList.Item(0), CurveType))
                        For Each selectedCurveName As String In reader.CurveNames(selection)
                            _selectedCurveNames.Add(selectedCurveName)
                        Next
                    End If
                    If _selectedCurveNames.Count = 0 Then
                        message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                        Return True
                    Else
                        rpCurvesSelection.AddCurve(CStr(_selectedCurveNames.Item(0)))
                        curveName1 = CStr(_selectedCurveNames.Item(0))
                        _selectedCurveNames.Clear()
                        _selectedCurveNames.Add(curveName1)
                    End If
                Else
                    'add curve names to rpCurvesSelection
                    rpCurvesSelection.AddCurve(ConvertArrayListToStringArrayList(_selectedCurveNames))

                End If
            End If

            ' Variables are rebuilt for the curves just selected, so the keyword checks below only
            ' accept keywords those curves have.
            Variables.PopulateVariablesForSelectedCurves(Me.SelectedCurveNamesAsListOfString, reader)
            'Check if report point or variable exists
            If (_xAxisReportPointName <> "") Or (_xAxisVariableName <> "") Then
                If _xAxisReportPointName <> "" Then

                    If Not plotInstance.ReportPointNames.IndexOf(_xAxisReportPointName) >= 0 Then
                        message = _ERROR_MESSAGE_XAXIS_RPT_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                        Return True
                    End If
                    baselineDiffSelection.AddReportPoint(_xAxisReportPointName)
                    rpCurvesSelection.AddReportPoint(_xAxisReportPointName)


                Else
                    If _xAxisVariableName <> "" Then
                        If Not (String.Equals(_xAxisVariableName, "Cycle", StringComparison.InvariantCultureIgnoreCase) _
                                Or String.Equals(_xAxisVariableName, _FILE_AND_CYCLE_VARIABLE, StringComparison.InvariantCultureIgnoreCase)) Then
                            If Not Variables.Contains(_xAxisVariableName) Then
                                message = _ERROR_MESSAGE_XAXIS_VARIABLE_NAME_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                                Return True
                            End If
                        Else
                            ' "File & Cycle" is rejected when only one file is joined, while
                            ' "Cycle" is accepted in any case; any other variable must exist in
                            ' Variables.
                            If CycleIsIncludedInfoProvider.NumberOfJoinedFiles = 1 _
                            AndAlso String.Equals(_xAxisVariableName, _FILE_AND_CYCLE_VARIABLE, StringComparison.InvariantCultureIgnoreCase) Then
                                message = _ERROR_MESSAGE_XAXIS_VARIABLE_NAME_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                                Return True
                            End If
                        End If
                    Else
                        message = _ERROR_MESSAGE_XAXIS_OR_VARIABLE_NAME_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                        Return True
                    End If
                End If
            End If

            If _yAxisReportPointName <> "" Then

                If Not plotInstance.ReportPointNames.IndexOf(_yAxisReportPointName) >= 0 Then
                    message = _ERROR_MESSAGE_YAXIS_RPT_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                    Return True
                End If
                baselineDiffSelection.AddReportPoint(_yAxisReportPointName)


                rpCurvesSelection.AddReportPoint(_yAxisReportPointName)
            End If

            ' Color by accepts a known variable or one of the fixed choices "Curve", "Residual
            ' Binding", "Binding Behavior", "Ranking" and "Ranking value". A valid value also
            ' turns the legend on.
            If _colorBy <> "" Then
                'look if keyword exists in variable names
                If Not Variables.Contains(_colorBy) AndAlso _colorBy <> "Curve" AndAlso _colorBy <> _VALUE_GRID_COLUMN_NAME_RESIDUAL_BINDING AndAlso _colorBy <> "Binding Behavior" AndAlso _colorBy <> _VALUE_GRID_COLUMN_NAME_RANKING AndAlso _colorBy <> _VALUE_GRID_COLUMN_NAME_RANKING_VALUE Then
                    message = _ERROR_MESSAGE_KEYWORD_USED_BY_COLORBY_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                    Return True
                Else
                    _legendVisible = True
                End If

            End If
        End If


        ' The selection passed here holds only axis report point names, and isTemplate is True, so
        ' an empty assay step purpose selection is replaced by every type found.
        PopulateAvaliableCurvesAndReportPointsAndVariables(plotInstance, baselineDiffSelection, True)


        'cycle types
        cycleTypesArraylist = plotInstance.GetSelectedCycleTypes()
        For Each selectedCycleAsp As CycleASP In cycleTypesArraylist
            rpCurvesSelection.AddCycleASP(selectedCycleAsp)
        Next

        Dim reportPointsCount As Integer = reader.GetReportPoints(rpCurvesSelection).Count
        If reportPointsCount = 0 Then
            message = _ERROR_MESSAGE_ASSAY_STEP_PURPOSE_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
            Return True
        End If

        'Check that variables exists
        If _valueGridColumnListFull IsNot Nothing Then
            For Each variableName In _valueGridColumnListFull

                If variableName <> _VALUE_GRID_COLUMN_NAME_X_VALUE AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_Y_VALUE AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_RANKING AndAlso variableName <> "Cycle" AndAlso variableName <> _CYCLE_NUMBER_VARIABLE_LOWER_CASE AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_FILE_NUMBER AndAlso _
                         variableName <> _VALUE_GRID_COLUMN_NAME_RESULT_FILE AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_INCLUDED AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_RESIDUAL_BINDING AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_R_LARGER_THAN_RMAX AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_SLOW_DISS AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_SLOPE AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_RACK_POSITION Then
                    If Not Variables.GetDisplayNames.Contains(variableName) Then
                        message = _ERROR_MESSAGE_KEYWORD_USED_BY_VALUE_GRID_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                        Return True
                    End If
                End If
            Next
        End If

        ' A checked column also passes when PlotConfigSettings maps a variable display name onto
        ' it, or when it equals "Annot:" followed by an annotation value. For example, an
        ' annotation with value X matches the column "Annot:X".
        If _valueGridColumnListChecked IsNot Nothing Then
            For Each variableName In _valueGridColumnListChecked

                If variableName <> _VALUE_GRID_COLUMN_NAME_X_VALUE AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_Y_VALUE _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_RANKING AndAlso variableName <> "Cycle" _
                    AndAlso variableName <> _CYCLE_NUMBER_VARIABLE_LOWER_CASE _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_FILE_NUMBER _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_RESULT_FILE _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_INCLUDED _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_RANKING _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_RANKING_VALUE _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_CUTOFF _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_RESIDUAL_BINDING _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_R_LARGER_THAN_RMAX _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_SLOW_DISS _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_SLOPE _
                    AndAlso variableName <> _VALUE_GRID_COLUMN_NAME_RACK_POSITION Then
                    'loop is needed because annotations from templates does not have display name
                    isStandard = False
                    For Each variableDisplayName As String In Variables.GetDisplayNames()
                        If variableDisplayName.Equals(variableName) OrElse _
                            PlotConfigSettings.GetDisplayName(variableDisplayName).Equals(variableName) Then
                            isStandard = True
                            Exit For
                        End If
                    Next

                    If Not isStandard Then
                        'search annotation
                        For Each annot As [Shared].Annotation In Annotations
                            If "Annot:" & annot.Value = variableName Then
                                isStandard = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not isStandard Then
                        message = _ERROR_MESSAGE_KEYWORD_USED_BY_VALUE_GRID_MISSING.Replace(PlotSettings.PLOT_NAME, _plotName)
                        Return True
                    End If
                End If

            Next
        End If

        Return False

    End Function
    ''' <summary>
    ''' Shows the message in an exclamation box unless defaultTemplate is True, in which case
    ''' nothing is shown.
    ''' </summary>
    Private Sub DisplayErrorMessage(ByVal message As String, ByVal defaultTemplate As Boolean)
        If defaultTemplate = False Then
            Util.EvalMessageBox(message, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End If
    End Sub

#End Region

    'Available curve names and report point  and variable values
    Friend Sub PopulateAvaliableCurvesAndReportPointsAndVariables(ByVal plotInstance As Plot, ByVal selection As DataSelection, ByVal isTemplate As Boolean)
        ' Rebuilds the available curve names, the available and selected variable values, and the
        ' combined cycle types from the plot's report points for the selection, then refreshes the
        ' available cycle assay step purposes. Every available value ends up selected.
        Dim variableValue As String
        Dim currentRp As ReportPointItem
        Dim keyword As KeywordItem
        Dim curveType1 As Solrato.Data.EvaluationDataManagement.CurveType

        ' The combined cycle types are recomputed from zero. Each report point's assay step
        ' purpose is combined with Or, so types that no longer appear in the selection drop out.
        _cycleTypes = CType(0, CycleASP) ' Zero

        'Init
        _availableCurveNames.Clear()
        _availableVariableValues.Clear()
        _selectedVariableValues.Clear()

        _availableCurveNames.StartUpdate()
        _availableVariableValues.StartUpdate()

        'Curve names and Variables
        For Each rp As ReportPointItem In plotInstance.ReportPoints(selection)
            If Not rp Is Nothing Then
                currentRp = rp
                _cycleTypes = _cycleTypes Or currentRp.Curve.Cycle.CycleASP
                'Curve names
                If (_availableCurveNames.Contains(currentRp.Curve.Name)) = False Then
                    If _filteredCurveTypes.Count > 0 Then
                        curveType1 = _dataReader.GetCurveTypeFromCurveName(currentRp.Curve.Name)
                        If _filteredCurveTypes.Contains(curveType1.ToString) Then
                            _availableCurveNames.Add(currentRp.Curve.Name, currentRp.Curve.Name)
                        End If
                    Else
                        _availableCurveNames.Add(currentRp.Curve.Name, currentRp.Curve.Name)
                    End If

                End If

                'variables
                If _plotType = PlotType.ReportPointVsVariable Then
                    ' "Cycle" is matched case-insensitively. Cycle 7 is stored under the key "7"
                    ' with the Double value 7.0, so values sort numerically.
                    If String.Equals(_xAxisVariableName, _CYCLE_VARIABLE, StringComparison.InvariantCultureIgnoreCase) Then

                        ' For plots other than QC plots, report points without a matching result
                        ' plot curve add no variable value. Their curve name and cycle type were
                        ' already recorded above.
                        If EvaluationPlotType() <> EvaluationPlotType.QcPlot AndAlso ResultPlotCurves.Any(Function(p As ResultPlotCurve) p.CurveName = currentRp.Curve.Name AndAlso _
                                                                                                            p.CycleNo = currentRp.Curve.Cycle.CycleNumber AndAlso _
                                                                                                            p.FileNo = currentRp.Curve.Cycle.FileNumber) = False Then
                            Continue For
                        End If

                        variableValue = currentRp.Curve.Cycle.CycleNumber.ToString
                        If variableValue.Trim <> "" AndAlso _availableVariableValues.ContainsKey(variableValue) = False Then
                            _availableVariableValues.Add(variableValue, CDbl(Val(variableValue)))
                            _selectedVariableValues.Add(CDbl(Val(variableValue)))
                        End If

                    ElseIf _xAxisVariableName = _FILE_VARIABLE Then

                        If EvaluationPlotType() <> EvaluationPlotType.QcPlot AndAlso ResultPlotCurves.Any(Function(p As ResultPlotCurve) p.CurveName = currentRp.Curve.Name AndAlso _
                                                                                                            p.CycleNo = currentRp.Curve.Cycle.CycleNumber AndAlso _
                                                                                                            p.FileNo = currentRp.Curve.Cycle.FileNumber) = False Then
                            Continue For
                        End If

                        variableValue = currentRp.Curve.Cycle.FileNumber.ToString
                        If variableValue.Trim <> "" AndAlso _availableVariableValues.ContainsKey(variableValue) = False Then
                            _availableVariableValues.Add(variableValue, CDbl(Val(variableValue)))
                            _selectedVariableValues.Add(CDbl(Val(variableValue)))
                        End If

                    ElseIf String.Equals(_xAxisVariableName, _FILE_AND_CYCLE_VARIABLE, StringComparison.InvariantCultureIgnoreCase) Then

                        If EvaluationPlotType() <> EvaluationPlotType.QcPlot AndAlso ResultPlotCurves.Any(Function(p As ResultPlotCurve) p.CurveName = currentRp.Curve.Name AndAlso _
                                                                                                            p.CycleNo = currentRp.Curve.Cycle.CycleNumber AndAlso _
                                                                                                            p.FileNo = currentRp.Curve.Cycle.FileNumber) = False Then
                            Continue For
                        End If

                        ' The combined value stays a string, so file 2, cycle 7 is stored as "2-7"
                        ' both as key and as value.
                        variableValue = currentRp.Curve.Cycle.FileNumber.ToString & _FILE_NO_CYCLE_NAME_SEPARATOR & currentRp.Curve.Cycle.CycleNumber.ToString
                        If variableValue.Trim <> "" AndAlso _availableVariableValues.Contains(variableValue) = False Then
                            _availableVariableValues.Add(variableValue, variableValue)
                            _selectedVariableValues.Add(variableValue)
                        End If

                    Else
                        ' Any other variable name is replaced in the field by its real keyword
                        ' name, and the curve's keyword is looked up through
                        ' Variables.GetRealName. An empty name yields no keyword.
                        _xAxisVariableName = PlotConfigSettings.GetRealKeywordName(_xAxisVariableName)
                        If String.IsNullOrEmpty(_xAxisVariableName) = False Then
                            keyword = currentRp.Curve.KeyWords(plotInstance.PlotSettings.Variables.GetRealName(_xAxisVariableName))
                        Else
                            keyword = Nothing
                        End If

                        'Only enter if a valid keyword
                        If keyword IsNot Nothing AndAlso PlotConfigSettings.HideKeyword(keyword.Key) = False Then

                            ' Keywords the DataReader lists as numerical are stored as Doubles
                            ' through Val, and all others as strings. Blank values and hidden
                            ' keywords are never added.
                            If plotInstance.DataReader.NumericalKeywordNames().IndexOf(plotInstance.PlotSettings.Variables.GetRealName(_xAxisVariableName)) >= 0 Then
                                If keyword IsNot Nothing Then
                                    variableValue = keyword.Value
                                    If variableValue.Trim <> "" AndAlso _availableVariableValues.ContainsKey(variableValue) = False Then
                                        _availableVariableValues.Add(variableValue, CDbl(Val(variableValue)))
                                        _selectedVariableValues.Add(CDbl(Val(variableValue)))
                                    End If
                                End If
                            Else
                                If keyword IsNot Nothing Then
                                    variableValue = keyword.Value
                                    If variableValue.Trim <> "" AndAlso _availableVariableValues.Contains(variableValue) = False Then

                                        _availableVariableValues.Add(variableValue, variableValue)
                                        _selectedVariableValues.Add(variableValue)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        _availableCurveNames.EndUpdate()
        _availableVariableValues.EndUpdate()

        PopulateAvaliableCycleASPs(isTemplate)
    End Sub


    ''' <summary>
    ''' Adds the name of each assay step purpose whose bit is set in _cycleTypes, subject to the
    ''' filter list. With CALIBRATION and SAMPLECYCLE bits set and no filter, both names are added.
    ''' </summary>
    Private Sub PopulateAvaliableCycleASPs(ByVal isTemplate As Boolean)
        Dim enumValue As CycleASP

        _availableCycleASPs.Clear()

        _availableCycleASPs.StartUpdate()
        For Each enumValue In Plot.CycleASPs
            If CInt(_cycleTypes And enumValue) > 0 Then
                If _filteredCycleASPs.Count > 0 Then
                    If _filteredCycleASPs.Contains(FirstDeclaredName(enumValue)) Then
                        _availableCycleASPs.Add(FirstDeclaredName(enumValue), FirstDeclaredName(enumValue))
                    End If
                Else
                    _availableCycleASPs.Add(FirstDeclaredName(enumValue), FirstDeclaredName(enumValue))
                End If

            End If
        Next
        _availableCycleASPs.EndUpdate()

        'Set SelectedCycleTypes to current cycle types for a new plot if method is not empty
        If (isTemplate = True) And (_selectedCycleTypes = CType(0, CycleASP)) Then
            _selectedCycleTypes = _cycleTypes
        End If
    End Sub
    ''' <summary>
    ''' Offers absolute response, relative response and slope, in that order; baseline difference is
    ''' not included.
    ''' </summary>
    Friend Function GetResponseTypes(ByVal plotInstance As Plot) As System.Collections.Specialized.StringCollection
        Dim responseTypes As New System.Collections.Specialized.StringCollection()

        responseTypes.Add(ABSOLUTE_RESPONSE)
        responseTypes.Add(RELATIVE_RESPONSE)

        responseTypes.Add(SLOPE)

        Return responseTypes
    End Function

    ''' <summary>
    ''' Tests the bits with And. With CALIBRATION and SAMPLECYCLE selected, asking for CALIBRATION
    ''' gives True and asking for CONTROL gives False.
    ''' </summary>
    Friend Function IsCycleTypeSelected(ByVal cycleType As CycleASP) As Boolean
        Return (_selectedCycleTypes And cycleType) > 0
    End Function

    ''' <summary>
    ''' Copies each element, which must be a String, into a new generic list in the same order.
    ''' </summary>
    Friend Function ConvertArrayListToStringArrayList(ByVal array As ArrayList) As List(Of String)
        Dim list As New List(Of String)

        For Each item As String In array
            list.Add(item)
        Next
        Return list
    End Function


    ''' <summary>
    ''' Builds the report point selection for one axis and stores the resulting adjustment in the
    ''' matching field. Available cycle assay step purpose names must parse back into CycleASP
    ''' members, since they are turned into enum values here.
    ''' </summary>
    Friend Sub InitializeReportPointAdjustment(ByVal isYAxis As Boolean)
        Dim rpSelection As New DataSelection()
        Dim cycleAspName As String
        For Each cycleAspName In AvailableCycleASPs
            rpSelection.AddCycleASP(CType(System.Enum.Parse(GetType(CycleASP), cycleAspName), CycleASP))
        Next

        ' QC plots adjust over all available curves, while other plots only use the selected
        ' curves.
        If EvaluationPlotType() <> EvaluationPlotType.QcPlot Then
            For Each curveName As String In Me.SelectedCurveNamesList
                rpSelection.AddCurve(curveName)
            Next
        Else
            For Each curveName As String In AvailableCurveNames
                rpSelection.AddCurve(curveName)
            Next
        End If

        Dim reportPointName = YAxisReportPointName
        Dim axisResponseType As Solrato.S200.Evaluation.Shared.ResponseType = YAxisResponseTypeAsEnum

        If Not isYAxis Then
            reportPointName = XAxisReportPointName
            axisResponseType = XAxisResponseTypeAsEnum
        End If

        ' The owning plot is cast to ICycleIsIncluded, so it must implement that interface for the
        ' adjustment to be created.
        Dim adjustment As New ReportPointAdjustment(_dataReader, rpSelection, reportPointName, axisResponseType, CType(CycleIsIncludedInfoProvider, [Shared].ICycleIsIncluded))
        If isYAxis Then
            _reportPointYAxisAdjustment = adjustment
        Else
            _reportPointXAxisAdjustment = adjustment
        End If
    End Sub

    ''' <summary>
    ''' Always replaces any existing object with a fresh one, so earlier ranking or cut-off settings
    ''' are discarded.
    ''' </summary>
    Friend Sub InitializeRankingCutOff()
        _rankingCutOff = New RankingCutOff(Me)
        If IsFragmentScreen Then
            _rankingCutOff.RankingMode = RankingMode.CutOff
        End If
    End Sub

    ''' <summary>
    ''' Removes only the first occurrence of the column from each list; a column that is absent, or
    ''' a list that is Nothing, is left alone.
    ''' </summary>
    Friend Sub RemoveRankingCutOffColumn(ByVal columnName As String)
        'This function should only be called when method is not opened as template and selection is not for all files
        Dim index As Integer

        If (_valueGridColumnListFull IsNot Nothing) Then
            index = _valueGridColumnListFull.IndexOf(columnName)
            If (index >= 0) AndAlso (index <> -1) Then
                _valueGridColumnListFull.RemoveAt(index)
            End If
        End If
        If (_valueGridColumnListChecked IsNot Nothing) Then
            index = _valueGridColumnListChecked.IndexOf(columnName)
            If (index <> -1) Then
                _valueGridColumnListChecked.RemoveAt(index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a valid "baseline" report point qualifies. The result is the next cycle's baseline
    ''' response minus this one; 100 now and 130 next gives 30. In the last cycle, the average at
    ''' the end of this curve is used instead.
    ''' </summary>
    Friend Function GetBaselineDifference(ByVal reportPoint As ReportPointItem, ByRef value As Single) As Boolean
        value = Single.NaN

        If (reportPoint Is Nothing) _
            OrElse (Not reportPoint.IsValid) _
            OrElse (Not String.Equals(reportPoint.Name, BASELINE_NAME, StringComparison.Ordinal)) Then

            Return False
        End If

        Dim baselineResponse As Double
        ' The next cycle is searched for "baseline" first and "solvent_baseline_1" second. An
        ' invalid next report point returns False, and value stays NaN.
        Dim nextReportPoint As ReportPointItem = GetNextReportPoint(reportPoint, {BASELINE_NAME, SOLVENT_BASELINE_NAME})
        If (nextReportPoint IsNot Nothing) Then
            If (nextReportPoint.IsValid) Then
                baselineResponse = nextReportPoint.AbsoluteResponse
            Else
                Return False
            End If
        Else
            ' No next report point (for example in the last cycle of the file) falls back to
            ' averaging this curve's last window of data.
            If (Not GetLastResponse(reportPoint, baselineResponse)) Then
                Return False
            End If
        End If

        value = CSng(baselineResponse - reportPoint.AbsoluteResponse)

        Return True
    End Function

    ''' <summary>
    ''' Tries the names in order and returns the first report point found; Nothing when none of them
    ''' exists in the next cycle.
    ''' </summary>
    Private Function GetNextReportPoint(ByVal reportPoint As ReportPointItem, ByVal namesToTry As IEnumerable(Of String)) As ReportPointItem
        For Each name As String In namesToTry
            Dim nextReportPoint As ReportPointItem = GetNextReportPoint(reportPoint, name)
            If (nextReportPoint IsNot Nothing) Then
                Return nextReportPoint
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing when the cycle is the last one in its file: cycle 10 in a file of 10 cycles
    ''' has no next cycle. Otherwise it selects cycle number + 1 of the same file and curve.
    ''' </summary>
    Private Function GetNextReportPoint(ByVal reportPoint As ReportPointItem, ByVal name As String) As ReportPointItem
        If (reportPoint.Curve.Cycle.CycleNumber >= _dataReader.NumberOfCyclesInResultFile(reportPoint.Curve.Cycle.FileNumber)) Then
            Return Nothing
        End If

        Dim selection As New DataSelection()
        selection.AddCycle(reportPoint.Curve.Cycle.FileNumber, 1 + reportPoint.Curve.Cycle.CycleNumber)
        selection.AddCurve(reportPoint.Curve.Name)
        selection.AddReportPoint(name)
        Return _dataReader.GetReportPoints(selection).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Averages every response whose time lies within the report point's window before the last
    ''' time point. With a last time of 60 and a window of 5, the samples from 55 to 60 are
    ''' averaged.
    ''' </summary>
    Private Shared Function GetLastResponse(ByVal reportPoint As ReportPointItem, ByRef response As Double) As Boolean
        Dim time() As Single = Nothing
        Dim resp() As Single = Nothing
        reportPoint.Curve.GetArrays(True, time, resp)

        'Find out the last time in baseline
        Dim endOfBaselineTime As Single = time(time.Length - 1)
        'Find out the response average for all values before end of baseline - window size
        Dim responseSum As Double
        Dim numberOfSelectedValues As Integer
        For i As Integer = time.Length - 1 To 0 Step -1
            If (time(i) < endOfBaselineTime - reportPoint.Window) Then
                Exit For
            End If

            responseSum += resp(i)
            numberOfSelectedValues += 1
        Next

        ' When no sample falls inside the window, the response is set to NaN and the method
        ' returns False.
        If (numberOfSelectedValues > 0) Then
            response = responseSum / numberOfSelectedValues
            Return True
        End If

        response = Double.NaN
        Return False
    End Function

    ''' <summary>
    ''' Copies by writing the settings to a temporary section as non-template data and loading them
    ''' into a new instance that shares the same reader, owning plot and plot type. Any opening
    ''' message is shown in a box.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        'Create a temporary section to store the properties
        Dim tempSection As New XmlSection("<xmlCopy></xmlCopy>")
        Dim objOpeningMessage As String = ""

        'Save the settings to a temporary section
        Me.SaveSettings(tempSection, Me._plotName, _dataReader, False)

        'Create a new PlotSettings object and load the properties from the temporary section
        Dim tempSettings As New PlotSettings(_plotName, _dataReader, CycleIsIncludedInfoProvider(), EvaluationPlotType())
        tempSettings.LoadSettings(tempSection, False, objOpeningMessage)

        If objOpeningMessage <> "" Then
            Util.EvalMessageBox(objOpeningMessage, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End If
        Return tempSettings

    End Function
#End Region


End Class
