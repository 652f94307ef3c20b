' Holds every setting of one plot: the axes, the selected curves, the variable values, the cycle
' assay step purposes, fitting, ranking and value grid columns. It moves these to and from an XML
' PlotDefinition section through SaveSettings and LoadSettings, and both take a template flag.
' When the flag is set, the reader-specific lists are left out and the selected curves are stored
' as curve type and index pairs. VerifySettings later runs against an opened DataReader and a
' Plot: it turns those pairs back into curve names, checks that the axes, the color-by keyword and
' the grid columns exist, and calls PopulateAvaliableCurvesAndReportPointsAndVariables to refill
' the available curves, variable values and cycle ASP lists from the plot's report points.
' SaveSettingsPreview renders a text summary, and Clone copies the settings into a new instance
' bound to the same reader.
Imports Solrato.X100.Evaluation.Shared

''' <summary>
''' Implements ICloneable through Clone, which builds a fresh instance on the same DataReader and
''' copies the settings into it; most collections are copied item by item or through their own
''' Clone, so the copy's curve and variable lists can be edited without touching the original.
''' </summary>
Friend Class PlotSettings
    Implements System.ICloneable

#Region " Fields "
    ''' <summary>
    ''' Chooses between report point vs variable and report point vs report point; it decides which
    ''' x-axis fields the preview shows and whether
    ''' PopulateAvaliableCurvesAndReportPointsAndVariables gathers variable values at all.
    ''' </summary>
    Private _plotType As PlotType
    Private _plotName As String
    Private _resultMode As Boolean = False
    Private _xAxisReportPointName As String
    Private _yAxisReportPointName As String
    Private _xAxisResponseType As String
    Private _yAxisResponseType As String
    Private _yRightAxisReportPointName As String
    Private _yRightAxisResponseType As String
    Private _xAxisVariableName As String
    ''' <summary>
    ''' Variable items for the selected curves, refilled by VerifySettings through
    ''' PopulateVariablesForSelectedCurves; x-axis variable names, the color-by keyword and value
    ''' grid column names are all checked against it.
    ''' </summary>
    Private _variables As EvaluationManagement.VariableItems

    Private _legendVisible As Boolean = True
    ''' <summary>
    ''' Curve names that have report points in the current selection, narrowed by
    ''' _filteredCurveTypes when that collection is not empty; rebuilt by
    ''' PopulateAvaliableCurvesAndReportPointsAndVariables and saved only for non-template
    ''' definitions.
    ''' </summary>
    Private _availableCurveNames As SortedCollection
    ''' <summary>
    ''' Curve names picked for the plot; for a definition loaded from a template, VerifySettings
    ''' clears this list and rebuilds it from the stored curve type and index pairs.
    ''' </summary>
    Private _selectedCurveNames As ArrayList = New ArrayList
    Private _availableCycleASPs As SortedCollection
    ''' <summary>
    ''' Set only by LoadSettings; when True, SaveSettings writes the AllowFilter node and both
    ''' filter sections, and when False, none of them are written.
    ''' </summary>
    Private _allowFilter As Boolean
    ''' <summary>
    ''' Holds CurveType names as text, compared against curveType.ToString when curves are
    ''' collected; an empty collection means no filtering by curve type.
    ''' </summary>
    Private _filteredCurveTypes As SortedCollection
    ''' <summary>
    ''' Holds cycle ASP names in the form given by FirstDeclaredName; an empty collection means
    ''' every cycle ASP found is offered.
    ''' </summary>
    Private _filteredCycleASPs As SortedCollection
    ''' <summary>
    ''' Parallel to _selectedCurveIndexList: entry i of both lists describes one curve as a type
    ''' plus an index within that type, filled by LoadSettings from a template and turned into names
    ''' by VerifySettings.
    ''' </summary>
    Private _selectedCurveTypeList As ArrayList = New ArrayList
    Private _selectedCurveIndexList As ArrayList = New ArrayList
    ''' <summary>
    ''' Distinct variable values found on the selected report points;
    ''' PopulateAvaliableCurvesAndReportPointsAndVariables adds every new value here and to
    ''' _selectedVariableValues, so after a refill all values start out selected.
    ''' </summary>
    Private _availableVariableValues As SortedCollection
    Private _selectedVariableValues As ArrayList = New ArrayList
    ''' <summary>
    ''' Flag combination of the cycle ASPs chosen for display, tested bit by bit with And; zero
    ''' means none, and a template verification replaces zero with every type found in _cycleTypes.
    ''' </summary>
    Private _selectedCycleTypes As Data.EvaluationDataManagement.CycleASP
    ''' <summary>
    ''' Bitwise Or of the cycle ASPs present, computed either over all reader cycles by
    ''' GetCycleTypesFromOpenedFile or over the selected report points by
    ''' PopulateAvaliableCurvesAndReportPointsAndVariables; whichever runs last decides the value.
    ''' </summary>
    Private _cycleTypes As Data.EvaluationDataManagement.CycleASP
    ''' <summary>
    ''' Distinct CycleASP values of the reader's cycles in the order they were first met, as
    ''' returned by GetCycleTypes.
    ''' </summary>
    Private _cycleTypesArraylist As ArrayList

    Private _labelsVisible As Boolean
    Private _fittingFunction As FittingFunction
    Private _plotFittedCurves As Boolean
    Private _colorBy As String
    Private _showParameterGrid As Boolean
    Private _fitByColors As Boolean
    ''' <summary>
    ''' None by default; the preview shows one boundary from _firstRankingValue for One, and both
    ''' first and second values for Two, while the high and low values are only saved, loaded and
    ''' cloned here.
    ''' </summary>
    Private _rankingType As RankingType = RankingType.None
    Private _firstRankingValue As Double
    Private _secondRankingValue As Double
    Private _highRankingValue As Double
    Private _lowRankingValue As Double

    Private _showCaption As Boolean = True

    ''' <summary>
    ''' All value grid column names offered, next to the checked subset in the following field; both
    ''' stay Nothing until LoadSettings or a setter assigns them, which is why Clone and
    ''' VerifySettings test them for Nothing first.
    ''' </summary>
    Private _valueGridColumnListFull As ArrayList
    Private _valueGridColumnListChecked As ArrayList

    ''' <summary>
    ''' Grid sort column and direction are kept in memory only: SaveSettings does not write them,
    ''' but Clone copies them.
    ''' </summary>
    Private _sortedColumn As Integer
    Private _gridSortOrder As System.ComponentModel.ListSortDirection
    ''' <summary>
    ''' The DataReader given to the constructor; GetCycleTypes scans its cycles, curve filtering
    ''' asks it for curve types, and Clone passes it to the copy.
    ''' </summary>
    Private _reader As Data.EvaluationDataManagement.DataReader
    ''' <summary>
    ''' Saved by enum name and set to XAxisScaleEnum.IsNothing by LoadSettings when no stored value
    ''' is found.
    ''' </summary>
    Private _xAxisLabelFormat As XAxisScaleEnum

#End Region

#Region " Constants "

    ''' <summary>
    ''' XML element names shared by SaveSettings and LoadSettings; renaming any of them means
    ''' definitions already saved under the old name can no longer be found when loading.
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
    ''' <summary>
    ''' Section for template definitions, whose child nodes come in numbered pairs such as
    ''' CurveType1 and CurveIndex1, then CurveType2 and CurveIndex2.
    ''' </summary>
    Private Const _SELECTED_CURVE_TYPES_AND_INDEXES_XML_SECTION As String = "SelectedCurveTypesAndIndexes"
    ''' <summary>
    ''' Used as a numbered prefix starting at 1, giving CurveName1, CurveName2 and so on; the cycle
    ''' type and variable value lists use the same numbering.
    ''' </summary>
    Private Const _CURVE_NAMES_XML_NODE As String = "CurveName"
    Private Const _CURVE_TYPE_XML_NODE As String = "CurveType"
    Private Const _CURVE_INDEX_XML_NODE As String = "CurveIndex"
    Private Const _AVAILABLE_VARIABLE_VALUES_XML_SECTION As String = "AvailableVariableValues"
    Private Const _SELECTED_VARIABLE_VALUES_XML_SECTION As String = "SelectedVariableValues"
    Private Const _VARIABLE_VALUES_XML_NODE As String = "VariableValues"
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
    Private Const _FIRST_RANKING_VALUE_XML_NODE As String = "FirstRankingValue"
    Private Const _SECOND_RANKING_VALUE_XML_NODE As String = "SecondRankingValue"
    Private Const _HIGH_RANKING_VALUE_XML_NODE As String = "HighRankingValue"
    Private Const _LOW_RANKING_VALUE_XML_NODE As String = "LowRankingValue"
    Private Const _SHOW_CAPTION As String = "ShowCaption"
    Private Const _VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION As String = "ValueGridColumnListFull"
    Private Const _VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION As String = "ValueGridColumnListChecked"
    ''' <summary>
    ''' Value grid column nodes are numbered from 0, giving ValueGridColumnName0,
    ''' ValueGridColumnName1, unlike the curve and variable lists, which start at 1.
    ''' </summary>
    Private Const _VALUE_GRID_COLUMN_NAME_XML_NODE As String = "ValueGridColumnName"
    Private Const _PUBLISHED_MODE_XML_NODE As String = "PublishedMode"
    Private Const _BY_DEFAULT As String = "By default"
    Private Const _BY_KEYWORD_NAME As String = "By keyword name"

    ''' <summary>
    ''' The three response type names returned by GetResponseTypes; RELATIVE_RESPONSE is also the
    ''' constructor default for the x, y and right y axes.
    ''' </summary>
    Friend Const ABSOLUTE_RESPONSE As String = "Absolute Response"
    Friend Const RELATIVE_RESPONSE As String = "Relative Response"
    Friend Const SLOPE As String = "Slope"
    ''' <summary>
    ''' Pseudo variable whose values come from each cycle's number rather than from a keyword;
    ''' VerifySettings accepts it as an x-axis variable even when _variables does not contain it,
    ''' and _VALUE_GRID_COLUMN_NAME_CYCLE_NUMBER holds the same text.
    ''' </summary>
    Friend Const _CYCLE_NUMBER_VARIABLE As String = "Cycle Number"
    Friend Const _FILE_VARIABLE As String = "File"
    ''' <summary>
    ''' Concatenates to "File &amp; Cycle Number";
    ''' PopulateAvaliableCurvesAndReportPointsAndVariables builds its values from both numbers
    ''' joined by the separator below.
    ''' </summary>
    Friend Const _FILE_AND_CYCLE_NUMBER_VARIABLE As String = _FILE_VARIABLE & " & " & _CYCLE_NUMBER_VARIABLE
    ''' <summary>
    ''' Joins file number and cycle number into one variable value, so file 3 with cycle 12 gives
    ''' "3-12".
    ''' </summary>
    Friend Const _FILE_NO_CYCLE_NAME_SEPARATOR As String = "-"
    Friend Const _MW_ADJUSTED_RESPONSE As String = "MW Adjusted Response"
    ''' <summary>
    ''' Generic grid column names that do not map to a variable; VerifySettings skips them when
    ''' checking that every grid column exists in _variables.
    ''' </summary>
    Friend Const _VALUE_GRID_COLUMN_NAME_X_VALUE As String = "X-Value"
    Friend Const _VALUE_GRID_COLUMN_NAME_Y_VALUE As String = "Y-Value"
    Friend Const _VALUE_GRID_COLUMN_NAME_RANKING As String = "Ranking"
    Friend Const _VALUE_GRID_COLUMN_NAME_CYCLE_NUMBER As String = "Cycle Number"
    ''' <summary>
    ''' Placeholder token that the error messages below contain; VerifySettings swaps it for
    ''' _plotName with String.Replace before handing the message back.
    ''' </summary>
    Friend Const PLOT_NAME As String = "<PLOT_NAME>"
    ''' <summary>
    ''' Contains no placeholder, so VerifySettings returns it unchanged when the plot name is empty.
    ''' </summary>
    Friend Const _ERROR_MESSAGE_NO_PLOT_NAME As String = "Method does not contain any plot name"
    Friend Const _ERROR_MESSAGE_CURVE_TYPE_MISSING As String = "Failed to create plot '<PLOT_NAME>'." & vbCrLf & "The specified curve type does not exist."
    Friend Const _ERROR_MESSAGE_XAXIS_RPT_MISSING As String = "Failed to create plot '<PLOT_NAME>'." & vbCrLf & "The specified x-axis report point does not exist."
    Friend Const _ERROR_MESSAGE_XAXIS_VARIABLE_NAME_MISSING As String = "Failed to create plot '<PLOT_NAME>'." & vbCrLf & "The specified x-axis variable name does not exist."
    Friend Const _ERROR_MESSAGE_XAXIS_OR_VARIABLE_NAME_MISSING As String = "Failed to create plot '<PLOT_NAME>'." & vbCrLf & "The specified x-axis report point or variable name does not exist."
    Friend Const _ERROR_MESSAGE_YAXIS_RPT_MISSING As String = "Failed to create plot '<PLOT_NAME>'." & vbCrLf & "The specified y-axis report point does not exist."
    Friend Const _ERROR_MESSAGE_KEYWORD_USED_BY_COLORBY_MISSING As String = "Failed to create plot '<PLOT_NAME>'." & vbCrLf & "The specified keyword used by Color by does not exist."
    Friend Const _ERROR_MESSAGE_KEYWORD_USED_BY_VALUE_GRID_MISSING As String = "Failed to create plot '<PLOT_NAME>'." & vbCrLf & "The specified keyword used as a value grid column does not exist."
    Friend Const _ERROR_MESSAGE_ASSAY_STEP_PURPOSE_MISSING As String = "Failed to create plot '<PLOT_NAME>'." & vbCrLf & "The specified assay step purpose does not exist."
#End Region


#Region " Properties "

    Friend Property SortedColumn() As Integer
        Get
            Return _sortedColumn
        End Get
        Set(ByVal Value As Integer)
            _sortedColumn = Value
        End Set
    End Property

    Friend Property GridSortOrder() As System.ComponentModel.ListSortDirection
        Get
            Return _gridSortOrder
        End Get
        Set(ByVal Value As System.ComponentModel.ListSortDirection)
            _gridSortOrder = Value
        End Set
    End Property

    Friend Property RankingType() As RankingType
        Get
            Return _rankingType
        End Get
        Set(ByVal Value As RankingType)
            _rankingType = Value
        End Set
    End Property

    Friend Property FirstRankingValue() As Double
        Get
            Return _firstRankingValue
        End Get
        Set(ByVal Value As Double)
            _firstRankingValue = Value
        End Set
    End Property

    Friend Property SecondRankingValue() As Double
        Get
            Return _secondRankingValue
        End Get
        Set(ByVal Value As Double)
            _secondRankingValue = Value
        End Set
    End Property

    Friend Property HighRankingValue() As Double
        Get
            Return _highRankingValue
        End Get
        Set(ByVal Value As Double)
            _highRankingValue = Value
        End Set
    End Property


    Friend Property LowRankingValue() As Double
        Get
            Return _lowRankingValue
        End Get
        Set(ByVal Value As Double)
            _lowRankingValue = Value
        End Set
    End Property

    Friend Property ShowCaption() As Boolean
        Get
            Return _showCaption
        End Get
        Set(ByVal Value As Boolean)
            _showCaption = Value
        End Set
    End Property

    Friend Property ValueGridColumnListFull() As ArrayList
        Get

            Return _valueGridColumnListFull
        End Get
        Set(ByVal Value As ArrayList)
            _valueGridColumnListFull = Value
        End Set
    End Property

    Friend Property ValueGridColumnListChecked() As ArrayList
        Get

            Return _valueGridColumnListChecked
        End Get
        Set(ByVal Value As ArrayList)
            _valueGridColumnListChecked = Value
        End Set
    End Property


    Friend Property ShowParameterGrid() As Boolean
        Get
            Return _showParameterGrid
        End Get
        Set(ByVal Value As Boolean)
            _showParameterGrid = Value
        End Set
    End Property

    Friend Property FitByColors() As Boolean
        Get
            Return _fitByColors
        End Get
        Set(ByVal Value As Boolean)
            _fitByColors = Value
        End Set
    End Property

    Friend Property PlotFittedCurves() As Boolean
        Get
            Return _plotFittedCurves
        End Get
        Set(ByVal Value As Boolean)
            _plotFittedCurves = Value
        End Set
    End Property

    Friend Property Variables() As EvaluationManagement.VariableItems
        Get
            Return _variables
        End Get
        Set(ByVal Value As EvaluationManagement.VariableItems)
            _variables = Value
        End Set
    End Property

    Friend Property FittingFunction() As FittingFunction
        Get

            Return _fittingFunction
        End Get
        Set(ByVal Value As FittingFunction)
            _fittingFunction = Value
        End Set
    End Property

    Friend Property ResultMode() As Boolean
        Get
            Return _resultMode
        End Get
        Set(ByVal Value As Boolean)
            _resultMode = Value
        End Set
    End Property

    Friend Property PlotType() As PlotType
        Get
            Return _plotType
        End Get
        Set(ByVal Value As PlotType)
            _plotType = Value
        End Set
    End Property

    Friend Property PlotName() As String
        Get
            Return _plotName
        End Get
        Set(ByVal Value As String)
            _plotName = Value
        End Set
    End Property

    Friend Property ColorBy() As String
        Get
            Return _colorBy
        End Get
        Set(ByVal Value As String)
            _colorBy = Value
        End Set
    End Property

    Friend Property YAxisReportPointName() As String
        Get
            Return _yAxisReportPointName
        End Get
        Set(ByVal Value As String)
            _yAxisReportPointName = Value
        End Set
    End Property

    Friend Property YRightAxisReportPointName() As String
        Get
            Return _yRightAxisReportPointName
        End Get
        Set(ByVal Value As String)
            _yRightAxisReportPointName = Value
        End Set
    End Property

    Friend Property XAxisReportPointName() As String
        Get
            Return _xAxisReportPointName
        End Get
        Set(ByVal Value As String)
            _xAxisReportPointName = Value
        End Set
    End Property

    Friend Property YAxisResponseType() As String
        Get
            Return _yAxisResponseType
        End Get
        Set(ByVal Value As String)
            _yAxisResponseType = Value
        End Set
    End Property

    Friend Property YRightAxisResponseType() As String
        Get
            Return _yRightAxisResponseType
        End Get
        Set(ByVal Value As String)
            _yRightAxisResponseType = Value
        End Set
    End Property

    Friend Property XAxisResponseType() As String
        Get
            Return _xAxisResponseType
        End Get
        Set(ByVal Value As String)
            _xAxisResponseType = Value
        End Set
    End Property

    Friend Property XAxisVariableName() As String
        Get
            Return _xAxisVariableName
        End Get
        Set(ByVal Value As String)
            _xAxisVariableName = Value
        End Set
    End Property

    ''' <summary>
    ''' Each read scans all cycles of _reader again and, as a side effect, overwrites _cycleTypes
    ''' with the Or of the types found; this requires _reader to be set.
    ''' </summary>
    Friend ReadOnly Property GetCycleTypes() As ArrayList
        Get
            Me.GetCycleTypesFromOpenedFile(_reader)
            Return _cycleTypesArraylist
        End Get
    End Property

    Friend Property CycleTypes() As Data.EvaluationDataManagement.CycleASP
        Get
            Return _cycleTypes
        End Get
        Set(ByVal Value As Data.EvaluationDataManagement.CycleASP)
            _cycleTypes = Value
        End Set
    End Property

    Friend Property SelectedCycleTypes() As Data.EvaluationDataManagement.CycleASP
        Get
            Return _selectedCycleTypes
        End Get
        Set(ByVal Value As Data.EvaluationDataManagement.CycleASP)
            _selectedCycleTypes = Value
        End Set
    End Property


    Friend Property AvailableCurveNames() As SortedCollection
        Get
            Return _availableCurveNames
        End Get
        Set(ByVal Value As SortedCollection)
            _availableCurveNames = Value
        End Set
    End Property

    Friend Property SelectedCurveNames() As ArrayList
        Get
            Return _selectedCurveNames
        End Get
        Set(ByVal Value As ArrayList)
            _selectedCurveNames = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns a new list on every call, so changes made to it do not reach _selectedCurveNames.
    ''' </summary>
    Friend ReadOnly Property SelectedCurveNamesAsListOfString() As List(Of String)
        Get
            Dim list As New List(Of String)
            ' Make a list of singel strings foreach item in the arraylist
            For Each curveName As String In _selectedCurveNames
                list.Add(curveName)
            Next
            Return list
        End Get
    End Property

    Friend Property FilteredCurveTypes() As SortedCollection
        Get
            Return _filteredCurveTypes
        End Get
        Set(ByVal Value As SortedCollection)
            _filteredCurveTypes = Value
        End Set
    End Property

    Friend Property FilteredCycleASPs() As SortedCollection
        Get
            Return _filteredCycleASPs
        End Get
        Set(ByVal Value As SortedCollection)
            _filteredCycleASPs = Value
        End Set
    End Property

    Friend Property AvailableCycleASPs() As SortedCollection
        Get
            Return _availableCycleASPs
        End Get
        Set(ByVal Value As SortedCollection)
            _availableCycleASPs = Value
        End Set
    End Property


    Friend Property AvailableVariableValues() As SortedCollection
        Get
            Return _availableVariableValues
        End Get
        Set(ByVal Value As SortedCollection)
            _availableVariableValues = Value
        End Set
    End Property

    Friend Property SelectedVariableValues() As ArrayList
        Get
            Return _selectedVariableValues
        End Get
        Set(ByVal Value As ArrayList)
            _selectedVariableValues = Value
        End Set
    End Property

    Friend Property LabelsVisible() As Boolean
        Get
            Return _labelsVisible
        End Get
        Set(ByVal Value As Boolean)
            _labelsVisible = Value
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

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ByVal plotName As String, ByVal reader As Data.EvaluationDataManagement.DataReader)
        ' Sets every collection to a new empty instance, so LoadSettings can append to them right
        ' away; the value grid column lists are deliberately not created here and stay Nothing.
        _reader = reader
        _plotName = plotName
        ' Defaults describe an empty report point vs variable plot: no axis names, relative
        ' response on all axes, labels hidden and cycle types Undefined.
        _plotType = PlotType.ReportPointVsVariable
        _availableCurveNames = New SortedCollection
        _selectedCurveNames = New ArrayList
        _filteredCurveTypes = New SortedCollection
        _filteredCycleASPs = New SortedCollection
        _availableCycleASPs = New SortedCollection
        _availableVariableValues = New SortedCollection
        _selectedVariableValues = New ArrayList
        _labelsVisible = False
        _cycleTypes = Data.EvaluationDataManagement.CycleASP.Undefined
        _cycleTypesArraylist = New ArrayList
        _xAxisReportPointName = ""
        _xAxisResponseType = RELATIVE_RESPONSE
        _xAxisVariableName = ""
        _yAxisReportPointName = ""
        _yAxisResponseType = RELATIVE_RESPONSE
        _variables = New EvaluationManagement.VariableItems
        _yRightAxisReportPointName = ""
        _yRightAxisResponseType = RELATIVE_RESPONSE
    End Sub

#End Region

    ''' <summary>
    ''' Gathers the distinct cycle ASPs over all cycles of the reader and their combined flags. For
    ''' example, cycles with Sample, Sample and Calibration produce the list Sample, Calibration and
    ''' set _cycleTypes to Sample Or Calibration. sumOfTypes starts at the enum's default zero
    ''' value, so with no cycles the list is empty and _cycleTypes becomes zero.
    ''' </summary>
    Private Sub GetCycleTypesFromOpenedFile(ByVal reader As Data.EvaluationDataManagement.DataReader)
        Dim typesArrayList As New ArrayList
        Dim cyclePurpose As Data.EvaluationDataManagement.CycleASP
        Dim sumOfTypes As Data.EvaluationDataManagement.CycleASP

        ' The scan only runs while _cycleTypesArraylist is set; the constructor always creates it,
        ' so on an instance built normally the scan takes place on every call.
        If Not _cycleTypesArraylist Is Nothing Then
            For Each item As Data.EvaluationDataManagement.CycleItem In reader.Cycles
                cyclePurpose = item.CycleASP

                ' ArrayList.Contains compares the boxed enum values with Equals, so each CycleASP
                ' value is added and Or-ed in only once.
                If Not typesArrayList.Contains(cyclePurpose) Then
                    typesArrayList.Add(cyclePurpose)
                    'Add the new type to the sum of all types
                    sumOfTypes = sumOfTypes Or cyclePurpose
                End If
            Next
            _cycleTypesArraylist = typesArrayList
            _cycleTypes = sumOfTypes
        End If
    End Sub

    ''' <summary>
    ''' ArrayList.Contains compares by String.Equals, so the match is exact and case sensitive.
    ''' </summary>
    Friend Function IsInSelectedCurveNames(ByVal curveName As String) As Boolean
        Return _selectedCurveNames.Contains(curveName)
    End Function

    ''' <summary>
    ''' Builds a new PlotDefinition section and appends it to section as the last step. The plotName
    ''' argument is written rather than _plotName. isTemplate leaves out everything tied to a
    ''' particular data file, namely the available lists, the combined cycle types, the variable
    ''' values and the full grid list, and stores the selected curves a second time as type and
    ''' index pairs.
    ''' </summary>
    Friend Sub SaveSettings(ByVal section As XmlManagement.XmlSection, _
                            ByVal plotName As String, _
                            ByVal reader As Data.EvaluationDataManagement.DataReader, _
                            ByVal isTemplate As Boolean)
        Dim plotDefSection As XmlManagement.XmlSection
        Dim secSection As XmlManagement.XmlSection

        plotDefSection = New XmlManagement.XmlSection("<" & _PLOT__XML_SECTION & ">" & _
                                                                                          "</" & _PLOT__XML_SECTION & ">")

        plotDefSection.AddChildNode(_PLOT_EVAL_ITEM_NAME_XML_NODE, plotName, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_PLOT_TYPE_XML_NODE, _plotType.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_X_AXIS_REPORT_POINT_NAME_XML_NODE, _xAxisReportPointName, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_X_AXIS_RESPONSE_TYPE_XML_NODE, _xAxisResponseType.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_X_AXIS_VARIABLE_NAME_XML_NODE, _xAxisVariableName, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_Y_AXIS_REPORT_POINT_NAME_XML_NODE, _yAxisReportPointName, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_Y_AXIS_RESPONSE_TYPE_XML_NODE, _yAxisResponseType.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_X_AXIS_LABEL_FORMAT_XML_NODE, _xAxisLabelFormat.ToString, XmlManagement.XmlSectionValueNodeType.Text)

        ' LoadSettings reads this text back with Enum.Parse, so the name FirstDeclaredName
        ' produces must be one that Enum.Parse accepts for CycleASP; blank text is read back as
        ' zero.
        plotDefSection.AddChildNode(_SELECTED_CYCLE_TYPES_XML_NODE, Data.EvaluationDataManagement.FirstDeclaredName(_selectedCycleTypes), XmlManagement.XmlSectionValueNodeType.Text)

        ' The combined cycle types describe the opened data file, so they are written only for
        ' non-template definitions, and LoadSettings reads them only in that case.
        If Not isTemplate Then
            plotDefSection.AddChildNode(_CYCLE_TYPE_XML_NODE, Data.EvaluationDataManagement.FirstDeclaredName(_cycleTypes), XmlManagement.XmlSectionValueNodeType.Text)
        End If

        Dim obj As Object
        Dim tempString As String
        Dim index As Integer
        Dim curveType As Data.EvaluationDataManagement.CurveType
        Dim curveIndex As Integer

        ' For each selected curve name, the reader supplies its curve type and its index within
        ' that type, written as numbered pairs. For example, two selected curves yield
        ' CurveType1/CurveIndex1 and CurveType2/CurveIndex2, which LoadSettings reads back until a
        ' CurveType node is missing.
        If isTemplate Then
            secSection = New XmlManagement.XmlSection("<" & _SELECTED_CURVE_TYPES_AND_INDEXES_XML_SECTION & ">" & _
                                            "</" & _SELECTED_CURVE_TYPES_AND_INDEXES_XML_SECTION & ">")
            index = 1
            For Each tempString In _selectedCurveNames

                ' The name is read by position index - 1, which is the same item the loop variable
                ' holds on that pass.
                reader.GetCurveTypeAndIndex(CStr(_selectedCurveNames(index - 1)), curveType, curveIndex)
                secSection.AddChildNode(_CURVE_TYPE_XML_NODE & CStr(index), curveType.ToString, XmlManagement.XmlSectionValueNodeType.Text)
                ' The index is written through the overload without a node type, and LoadSettings
                ' reads it back with GetInteger.
                secSection.AddChildNode(_CURVE_INDEX_XML_NODE & CStr(index), curveIndex)
                index = index + 1
            Next
            plotDefSection.AddChildSection(secSection)
        End If

        ' The lists of curves and cycle ASPs that were available come from the opened file, so
        ' they are saved only for non-template definitions.
        If Not isTemplate Then
            secSection = New XmlManagement.XmlSection("<" & _AVAILABLE_CURVE_NAMES_XML_SECTION & ">" & _
                                         "</" & _AVAILABLE_CURVE_NAMES_XML_SECTION & ">")
            index = 1
            For Each tempString In _availableCurveNames
                secSection.AddChildNode(_CURVE_NAMES_XML_NODE & CStr(index), tempString, XmlManagement.XmlSectionValueNodeType.Text)
                index = index + 1
            Next
            plotDefSection.AddChildSection(secSection)


            secSection = New XmlManagement.XmlSection("<" & _AVAILABLE_CYCLE_ASP_XML_SECTION & ">" & _
                                              "</" & _AVAILABLE_CYCLE_ASP_XML_SECTION & ">")
            index = 1
            For Each tempString In _availableCycleASPs
                secSection.AddChildNode(_CYCLE_TYPE_XML_NODE & CStr(index), tempString, XmlManagement.XmlSectionValueNodeType.Text)
                index = index + 1
            Next
            plotDefSection.AddChildSection(secSection)
        End If

        ' AllowFilter is written only when it is True, and the two filter sections are written
        ' along with it under the same condition.
        If _allowFilter Then
            plotDefSection.AddChildNode(_ALLOW_FILTER, _allowFilter.ToString, XmlManagement.XmlSectionValueNodeType.Text)

            secSection = New XmlManagement.XmlSection("<" & _FILTERED_CURVE_TYPES_XML_SECTION & ">" & _
                                   "</" & _FILTERED_CURVE_TYPES_XML_SECTION & ">")
            index = 1
            For Each tempString In _filteredCurveTypes
                secSection.AddChildNode(_CURVE_TYPE_XML_NODE & CStr(index), tempString, XmlManagement.XmlSectionValueNodeType.Text)
                index = index + 1
            Next
            plotDefSection.AddChildSection(secSection)

            secSection = New XmlManagement.XmlSection("<" & _FILTERED_CYCLE_TYPES_XML_SECTION & ">" & _
                                            "</" & _FILTERED_CYCLE_TYPES_XML_SECTION & ">")
            index = 1
            For Each tempString In _filteredCycleASPs
                secSection.AddChildNode(_CYCLE_TYPE_XML_NODE & CStr(index), tempString, XmlManagement.XmlSectionValueNodeType.Text)
                index = index + 1
            Next
            plotDefSection.AddChildSection(secSection)
        End If

        ' Selected curve names are written in every case; for templates, LoadSettings also reads
        ' the type and index pairs, and VerifySettings rebuilds the names from those pairs.
        secSection = New XmlManagement.XmlSection("<" & _SELECTED_CURVE_NAMES_XML_SECTION & ">" & _
                                     "</" & _SELECTED_CURVE_NAMES_XML_SECTION & ">")
        index = 1
        For Each tempString In _selectedCurveNames
            secSection.AddChildNode(_CURVE_NAMES_XML_NODE & CStr(index), tempString, XmlManagement.XmlSectionValueNodeType.Text)
            index = index + 1
        Next
        plotDefSection.AddChildSection(secSection)

        If Not isTemplate Then
            secSection = New XmlManagement.XmlSection("<" & _AVAILABLE_VARIABLE_VALUES_XML_SECTION & ">" & _
                                          "</" & _AVAILABLE_VARIABLE_VALUES_XML_SECTION & ">")
            index = 1
            ' Double values go through the numeric AddChildNode overload and every other value
            ' through ToString as text; LoadSettings reads all of them back as strings regardless.
            For Each obj In _availableVariableValues
                If TypeOf obj Is Double Then
                    'Add double values as double
                    secSection.AddChildNode(_VARIABLE_VALUES_XML_NODE & CStr(index), CDbl(obj))
                Else
                    secSection.AddChildNode(_VARIABLE_VALUES_XML_NODE & CStr(index), obj.ToString, XmlManagement.XmlSectionValueNodeType.Text)
                End If
                index = index + 1
            Next
            plotDefSection.AddChildSection(secSection)


            secSection = New XmlManagement.XmlSection("<" & _SELECTED_VARIABLE_VALUES_XML_SECTION & ">" & _
                                          "</" & _SELECTED_VARIABLE_VALUES_XML_SECTION & ">")
            index = 1
            For Each obj In _selectedVariableValues
                If TypeOf obj Is Double Then
                    'Add double values as double
                    secSection.AddChildNode(_VARIABLE_VALUES_XML_NODE & CStr(index), CDbl(obj))
                Else
                    secSection.AddChildNode(_VARIABLE_VALUES_XML_NODE & CStr(index), obj.ToString, XmlManagement.XmlSectionValueNodeType.Text)
                End If

                index = index + 1
            Next
            plotDefSection.AddChildSection(secSection)
        End If

        ' Scalar display, fitting and ranking settings are written for templates and non-templates
        ' alike.
        plotDefSection.AddChildNode(_LABELS_VISIBLE_XML_NODE, _labelsVisible.ToString, XmlManagement.XmlSectionValueNodeType.Text)


        plotDefSection.AddChildNode(_COLOR_BY_XML_NODE, _colorBy, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_PLOT_FITTED_CURVES_NODE, _plotFittedCurves.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        'New properties added
        plotDefSection.AddChildNode(_SHOW_PARAMETER_TABLE_NODE, _showParameterGrid.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_FITTING_FUNCTION_NODE, FittingFunction.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        'End new properties
        plotDefSection.AddChildNode(_FIT_BY_COLOR_NODE, _fitByColors.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_RANKING_TYPE_XML_NODE, _rankingType.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        plotDefSection.AddChildNode(_FIRST_RANKING_VALUE_XML_NODE, _firstRankingValue)
        plotDefSection.AddChildNode(_SECOND_RANKING_VALUE_XML_NODE, _secondRankingValue)
        plotDefSection.AddChildNode(_HIGH_RANKING_VALUE_XML_NODE, _highRankingValue)
        plotDefSection.AddChildNode(_LOW_RANKING_VALUE_XML_NODE, _lowRankingValue)
        ' Written through the non-text overload; LoadSettings reads it with GetBoolean only when
        ' the node is present, and otherwise defaults it to True.
        plotDefSection.AddChildNode(_SHOW_CAPTION, _showCaption)


        ' The full grid column list is written only for non-template definitions, and LoadSettings
        ' likewise reads it only when not loading from a template.
        If Not isTemplate Then
            secSection = New XmlManagement.XmlSection("<" & _VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION & ">" & _
                                        "</" & _VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION & ">")
            index = 0
            For Each tempString In _valueGridColumnListFull
                secSection.AddChildNode(_VALUE_GRID_COLUMN_NAME_XML_NODE & CStr(index), tempString, XmlManagement.XmlSectionValueNodeType.Text)
                index = index + 1
            Next
            plotDefSection.AddChildSection(secSection)
        End If


        ' The checked grid column list is written in every case and read in every case, so a
        ' template keeps its chosen table columns.
        secSection = New XmlManagement.XmlSection("<" & _VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION & ">" & _
                                    "</" & _VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION & ">")
        index = 0
        For Each tempString In _valueGridColumnListChecked
            secSection.AddChildNode(_VALUE_GRID_COLUMN_NAME_XML_NODE & CStr(index), tempString, XmlManagement.XmlSectionValueNodeType.Text)
            index = index + 1
        Next
        plotDefSection.AddChildSection(secSection)

        section.AddChildSection(plotDefSection)

    End Sub

    ''' <summary>
    ''' Builds a human-readable summary through EvalItemPreviewGenerator in a fixed order: title,
    ''' type, color by, fitting, ranking, the y axis, the x axis, selected curves, selected cycle
    ''' ASPs and table columns. Values come from the properties as they stand; nothing is checked
    ''' against the reader except the descriptive curve names.
    ''' </summary>
    Friend Function SaveSettingsPreview(ByVal name As String, _
                                        ByVal dataReader As Data.EvaluationDataManagement.DataReader) As String
        Dim previewGenerator As New [Shared].EvalItemPreviewGenerator
        previewGenerator.AddUnderlinedRow("Plot: '" + name + "'")
        ' Any PlotType other than the two handled here adds no Type row.
        Select Case PlotType
            Case PlotType.ReportPointVsVariable
                previewGenerator.AddRow("Type:", "Report point vs Variable")
            Case PlotType.ReportPointVsReportPoint
                previewGenerator.AddRow("Type:", "Report point vs Report point")
        End Select
        previewGenerator.AddRow("Color by:", ColorBy)
        ' The fitting row appears only when fitted curves are plotted, and
        ' FittingFunction.Parameter is shown as "4-parameter".
        If PlotFittedCurves Then
            Select Case FittingFunction
                Case FittingFunction.Linear
                    previewGenerator.AddRow("Curve fitting", "Linear")
                Case FittingFunction.Parameter
                    previewGenerator.AddRow("Curve fitting", "4-parameter")
            End Select
        End If
        ' RankingType.One shows one boundary from FirstRankingValue, and Two shows both first and
        ' second values, each formatted with the current culture's number format.
        If RankingType <> RankingType.None Then
            Select Case RankingType
                Case RankingType.One
                    previewGenerator.AddRow("Ranking boundary:", FirstRankingValue.ToString(Globalization.NumberFormatInfo.CurrentInfo))
                Case RankingType.Two
                    previewGenerator.AddRow("Ranking boundary 1:", FirstRankingValue.ToString(Globalization.NumberFormatInfo.CurrentInfo))
                    previewGenerator.AddRow("Ranking boundary 2:", SecondRankingValue.ToString(Globalization.NumberFormatInfo.CurrentInfo))
            End Select
        End If
        previewGenerator.AddEmptyRow()
        previewGenerator.AddRow("Y-axis")
        previewGenerator.AddIndentedRow("Report point:", YAxisReportPointName)
        previewGenerator.AddIndentedRow("Response type:", YAxisResponseType)
        previewGenerator.AddEmptyRow()
        previewGenerator.AddRow("X-axis")
        ' For a variable plot only the variable name is shown on the x axis; for a report point
        ' plot the x report point and its response type are shown.
        Select Case PlotType
            Case PlotType.ReportPointVsVariable
                previewGenerator.AddIndentedRow("Variable:", XAxisVariableName)
            Case PlotType.ReportPointVsReportPoint
                previewGenerator.AddIndentedRow("Report point:", XAxisReportPointName)
                previewGenerator.AddIndentedRow("Response type:", XAxisResponseType)
        End Select

        previewGenerator.AddEmptyRow()
        previewGenerator.AddRow("Selected curves")
        ' Each stored name is shown through dataReader.GetDescriptiveCurveName, so dataReader must
        ' be set whenever curves are selected.
        For Each curve As String In _selectedCurveNames
            previewGenerator.AddIndentedRow(dataReader.GetDescriptiveCurveName(curve))
        Next

        previewGenerator.AddEmptyRow()
        previewGenerator.AddRow("Selected cycle ASPs")
        ' Each flag is tested on its own with And, so the lines come out in this fixed order
        ' rather than in the order of selection; Sample Or Calibration, for example, prints
        ' Calibration first and then Sample.
        If (SelectedCycleTypes And Data.EvaluationDataManagement.CycleASP.Calibration) > 0 Then
            previewGenerator.AddIndentedRow("Calibration")
        End If
        If (SelectedCycleTypes And Data.EvaluationDataManagement.CycleASP.Conditioning) > 0 Then
            previewGenerator.AddIndentedRow("Conditioning")
        End If
        If (SelectedCycleTypes And Data.EvaluationDataManagement.CycleASP.ControlSample) > 0 Then
            previewGenerator.AddIndentedRow("Control sample")
        End If
        If (SelectedCycleTypes And Data.EvaluationDataManagement.CycleASP.Other) > 0 Then
            previewGenerator.AddIndentedRow("Other")
        End If
        If (SelectedCycleTypes And Data.EvaluationDataManagement.CycleASP.Sample) > 0 Then
            previewGenerator.AddIndentedRow("Sample")
        End If
        If (SelectedCycleTypes And Data.EvaluationDataManagement.CycleASP.SolventCorrection) > 0 Then
            previewGenerator.AddIndentedRow("Solvent correction")
        End If
        If (SelectedCycleTypes And Data.EvaluationDataManagement.CycleASP.StartUp) > 0 Then
            previewGenerator.AddIndentedRow("Start up")
        End If
        If (SelectedCycleTypes And Data.EvaluationDataManagement.CycleASP.Undefined) > 0 Then
            previewGenerator.AddIndentedRow("Undefined")
        End If

        previewGenerator.AddEmptyRow()

        ' ValueGridColumnListChecked is read without a Nothing test, so it must already be
        ' assigned before a preview is built.
        If ValueGridColumnListChecked.Count > 0 Then
            previewGenerator.AddRow("Table columns")
            For Each col As String In ValueGridColumnListChecked
                previewGenerator.AddIndentedRow(col)
            Next
        End If

        Return previewGenerator.ToString
    End Function

    ''' <summary>
    ''' Reads the PlotDefinition child of section; opendFromTemplate mirrors isTemplate in
    ''' SaveSettings and skips the parts a template does not contain. The collections are appended
    ''' to, not cleared, so the expected input is a freshly constructed instance.
    ''' </summary>
    Friend Sub LoadSettings(ByVal section As XmlManagement.XmlSection, ByVal opendFromTemplate As Boolean)
        Dim plotDefSection As XmlManagement.XmlSection
        Dim node As System.Xml.XmlNode
        Dim secSection As XmlManagement.XmlSection

        plotDefSection = section.GetSection(_PLOT__XML_SECTION)

        Dim curveSetting As XmlManagement.XmlSection
        ' Each scalar is read by wrapping its node in an XmlSection and calling GetString or
        ' GetBoolean on that wrapper.
        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_PLOT_EVAL_ITEM_NAME_XML_NODE))
        _plotName = curveSetting.GetString

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_PLOT_TYPE_XML_NODE))
        ' Enum.Parse throws ArgumentException when the stored text is not a PlotType name, and the
        ' same holds for every Enum.Parse below.
        _plotType = CType([Enum].Parse(GetType(PlotType), curveSetting.GetString), PlotType)

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_X_AXIS_REPORT_POINT_NAME_XML_NODE))
        _xAxisReportPointName = curveSetting.GetString

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_X_AXIS_RESPONSE_TYPE_XML_NODE))
        _xAxisResponseType = curveSetting.GetString

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_X_AXIS_VARIABLE_NAME_XML_NODE))
        _xAxisVariableName = curveSetting.GetString

        Dim temp As String = plotDefSection.GetString(_X_AXIS_LABEL_FORMAT_XML_NODE)

        ' When GetString yields Nothing, the label format falls back to XAxisScaleEnum.IsNothing
        ' and is not parsed.
        If temp Is Nothing Then
            _xAxisLabelFormat = XAxisScaleEnum.IsNothing
        Else
            _xAxisLabelFormat = CType([Enum].Parse(GetType(XAxisScaleEnum), temp), XAxisScaleEnum)
        End If

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_Y_AXIS_REPORT_POINT_NAME_XML_NODE))
        _yAxisReportPointName = curveSetting.GetString

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_Y_AXIS_RESPONSE_TYPE_XML_NODE))
        _yAxisResponseType = curveSetting.GetString

        ' SaveSettings writes the filter sections only together with a True AllowFilter, so they
        ' are read here only when the flag reads True, and each missing section is skipped.
        _allowFilter = plotDefSection.GetBoolean(_ALLOW_FILTER)
        If _allowFilter Then
            Dim fileListingSection As XmlManagement.XmlSection = plotDefSection.GetSection(_FILTERED_CURVE_TYPES_XML_SECTION)
            If Not fileListingSection Is Nothing Then

                For Each node In fileListingSection.GetChildNodes
                    curveSetting = New XmlManagement.XmlSection(node)
                    ' The same string serves as both arguments of SortedCollection.Add, as in the
                    ' other lists read below.
                    _filteredCurveTypes.Add(curveSetting.GetString, curveSetting.GetString)
                Next
            End If

            fileListingSection = plotDefSection.GetSection(_FILTERED_CYCLE_TYPES_XML_SECTION)
            If Not fileListingSection Is Nothing Then

                For Each node In fileListingSection.GetChildNodes
                    curveSetting = New XmlManagement.XmlSection(node)
                    _filteredCycleASPs.Add(curveSetting.GetString, curveSetting.GetString)
                Next
            End If
        End If

        ' The available curve and cycle ASP lists exist only in non-template definitions, which is
        ' why they are read only in that case.
        If Not opendFromTemplate Then
            secSection = plotDefSection.GetSection(_AVAILABLE_CURVE_NAMES_XML_SECTION)
            If Not secSection Is Nothing Then
                For Each node In secSection.GetChildNodes
                    curveSetting = New XmlManagement.XmlSection(node)
                    _availableCurveNames.Add(curveSetting.GetString, curveSetting.GetString)
                Next
            End If

            secSection = plotDefSection.GetSection(_AVAILABLE_CYCLE_ASP_XML_SECTION)
            If Not secSection Is Nothing Then
                For Each node In secSection.GetChildNodes
                    curveSetting = New XmlManagement.XmlSection(node)
                    _availableCycleASPs.Add(curveSetting.GetString, curveSetting.GetString)
                Next
            End If
        End If

        If Not opendFromTemplate And _availableCycleASPs.Count = 0 Then
            For Each cycleAsp As Data.EvaluationDataManagement.CycleASP In Me.GetCycleTypes
                Me.AvailableCycleASPs.Add(Data.EvaluationDataManagement.FirstDeclaredName(cycleAsp), Data.EvaluationDataManagement.FirstDeclaredName(cycleAsp))
            Next
        End If

        ' Template definitions carry curve type and index pairs instead of usable names; they are
        ' collected into the parallel lists for VerifySettings to resolve against the opened data.
        If opendFromTemplate Then
            Dim curveType As Data.EvaluationDataManagement.CurveType
            Dim curveIndex As Integer

            secSection = plotDefSection.GetSection(_SELECTED_CURVE_TYPES_AND_INDEXES_XML_SECTION)
            If Not secSection Is Nothing Then
                Dim index As Integer = 1

' Loops through CurveType1, CurveType2 and so on until GetString yields Nothing for the next
' number. For example, with pairs 1 and 2 stored and no CurveType3, two entries land in each list,
' in order, each type matched with the index of the same number.
Da:
                Dim np As String = secSection.GetString(_CURVE_TYPE_XML_NODE & CStr(index))
                If np Is Nothing Then GoTo Cont

                curveType = CType([Enum].Parse(GetType(Data.EvaluationDataManagement.CurveType), _
                    secSection.GetString(_CURVE_TYPE_XML_NODE & CStr(index))), Data.EvaluationDataManagement.CurveType)
                curveIndex = secSection.GetInteger(_CURVE_INDEX_XML_NODE & CStr(index))

                _selectedCurveTypeList.Add(curveType)
                _selectedCurveIndexList.Add(curveIndex)
                index = index + 1
                GoTo Da
Cont:
            End If
        End If

        ' The selected curve names section is read without a Nothing test; SaveSettings always
        ' writes it, so any definition it produced contains it.
        secSection = plotDefSection.GetSection(_SELECTED_CURVE_NAMES_XML_SECTION)
        For Each node In secSection.GetChildNodes
            curveSetting = New XmlManagement.XmlSection(node)
            _selectedCurveNames.Add(curveSetting.GetString)

        Next

        ' Variable values are all read back as strings, including those saved as Double; the
        ' available list uses the same string as both key and value.
        If Not opendFromTemplate Then
            secSection = plotDefSection.GetSection(_AVAILABLE_VARIABLE_VALUES_XML_SECTION)
            For Each node In secSection.GetChildNodes
                curveSetting = New XmlManagement.XmlSection(node)
                _availableVariableValues.Add(curveSetting.GetString, curveSetting.GetString)
            Next

            secSection = plotDefSection.GetSection(_SELECTED_VARIABLE_VALUES_XML_SECTION)
            For Each node In secSection.GetChildNodes
                curveSetting = New XmlManagement.XmlSection(node)
                _selectedVariableValues.Add(curveSetting.GetString)
            Next
        End If


        ' Replaces any value GetCycleTypes set above with the stored combined cycle types;
        ' templates do not store them, so for a template the constructor's Undefined is left in
        ' place.
        If Not opendFromTemplate Then
            curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_CYCLE_TYPE_XML_NODE))
            _cycleTypes = CType([Enum].Parse(GetType(Data.EvaluationDataManagement.CycleASP), curveSetting.GetString), Data.EvaluationDataManagement.CycleASP)
        End If

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_SELECTED_CYCLE_TYPES_XML_NODE))
        ' Blank or whitespace text is parsed as "0", which gives the zero CycleASP value, meaning
        ' no cycle ASP selected.
        If curveSetting.GetString.Trim <> "" Then
            _selectedCycleTypes = CType([Enum].Parse(GetType(Data.EvaluationDataManagement.CycleASP), curveSetting.GetString), Data.EvaluationDataManagement.CycleASP)
        Else
            _selectedCycleTypes = CType([Enum].Parse(GetType(Data.EvaluationDataManagement.CycleASP), "0"), Data.EvaluationDataManagement.CycleASP)
        End If

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_LABELS_VISIBLE_XML_NODE))
        _labelsVisible = curveSetting.GetBoolean

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_COLOR_BY_XML_NODE))
        _colorBy = curveSetting.GetString

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_PLOT_FITTED_CURVES_NODE))
        _plotFittedCurves = curveSetting.GetBoolean
        'New properties
        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_SHOW_PARAMETER_TABLE_NODE))
        _showParameterGrid = curveSetting.GetBoolean
        ' Read straight from plotDefSection with GetBoolean rather than through a wrapped node,
        ' unlike the flags above.
        _fitByColors = plotDefSection.GetBoolean(_FIT_BY_COLOR_NODE)

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_FITTING_FUNCTION_NODE))
        _fittingFunction = CType([Enum].Parse(GetType(FittingFunction), curveSetting.GetString), FittingFunction)

        curveSetting = New XmlManagement.XmlSection(plotDefSection.GetNode(_RANKING_TYPE_XML_NODE))
        _rankingType = CType([Enum].Parse(GetType(RankingType), curveSetting.GetString), RankingType)
        _firstRankingValue = plotDefSection.GetDouble(_FIRST_RANKING_VALUE_XML_NODE)
        _secondRankingValue = plotDefSection.GetDouble(_SECOND_RANKING_VALUE_XML_NODE)
        _highRankingValue = plotDefSection.GetDouble(_HIGH_RANKING_VALUE_XML_NODE)
        _lowRankingValue = plotDefSection.GetDouble(_LOW_RANKING_VALUE_XML_NODE)

        'Show caption is first supported in 2.1.0 HF2. So default value is for older versions is true
        _showCaption = True
        ' Definitions without the node keep the True default set just before this check.
        If plotDefSection.ContainsSetting(_SHOW_CAPTION) Then
            _showCaption = plotDefSection.GetBoolean(_SHOW_CAPTION)
        End If

        ' The full grid list is replaced with a new ArrayList only when the section exists and the
        ' definition is not a template; otherwise the field keeps its previous value.
        If Not opendFromTemplate AndAlso plotDefSection.ContainsSetting(_VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION) Then
            secSection = plotDefSection.GetSection(_VALUE_GRID_COLUMN_LIST_FULL_XML_SECTION)
            If Not secSection Is Nothing Then
                _valueGridColumnListFull = New ArrayList
                For Each node In secSection.GetChildNodes
                    curveSetting = New XmlManagement.XmlSection(node)
                    _valueGridColumnListFull.Add(curveSetting.GetString)
                Next
            End If
        End If

        ' The checked grid list is read for templates as well; when the section is absent, the
        ' field keeps its previous value, which on a fresh instance is Nothing.
        If plotDefSection.ContainsSetting(_VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION) Then
            secSection = plotDefSection.GetSection(_VALUE_GRID_COLUMN_LIST_CHECKED_XML_SECTION)
            If Not secSection Is Nothing Then
                _valueGridColumnListChecked = New ArrayList
                For Each node In secSection.GetChildNodes
                    curveSetting = New XmlManagement.XmlSection(node)
                    _valueGridColumnListChecked.Add(curveSetting.GetString)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when a problem is found, with message holding the text; it returns False only
    ''' when every check passes. Along the way it rewrites _selectedCurveNames, _variables and
    ''' _legendVisible, and through PopulateAvaliableCurvesAndReportPointsAndVariables the available
    ''' lists and the cycle types. The checks run in this order: plot name, curves, x axis, y axis,
    ''' color by, then report points for the selected cycle ASPs, then grid columns; the first
    ''' failure ends the call.
    ''' </summary>
    Friend Function VerifySettings(ByVal defaultTemplate As Boolean, ByVal reader As Data.EvaluationDataManagement.DataReader, ByVal plotInstance As Plot, ByRef message As String) As Boolean

        ' defaultSelection collects the resolved curves; selection gets only the axis report
        ' points and is passed to the populate step; selectionNoVariables gets curves, report
        ' points and cycle ASPs to confirm that at least one report point exists.
        Dim defaultSelection As New Data.EvaluationDataManagement.DataSelection
        Dim selectionNoVariables As New Data.EvaluationDataManagement.DataSelection
        Dim selection As New Data.EvaluationDataManagement.DataSelection
        Dim cycleASPs As New ArrayList
        Dim selectedCurveName As String
        Dim tempColumnName As String = ""
        If _plotName = "" Then
            message = _ERROR_MESSAGE_NO_PLOT_NAME
            Return True
        End If

        ' The selected names are rebuilt from the type and index pairs; when no pairs were loaded,
        ' the list stays empty after the loop.
        _selectedCurveNames.Clear()

        Dim i As Integer


        For i = 0 To _selectedCurveIndexList.Count - 1
            ' GetCurveName looks up the curve for a type and index pair and writes the name into
            ' tempColumnName, returning False when no such curve exists.
            If Not reader.GetCurveName(CType(_selectedCurveTypeList.Item(i), Data.EvaluationDataManagement.CurveType), CType(_selectedCurveIndexList.Item(i), Integer), tempColumnName) Then
                ' Only a default template may fall back: a missing curve of a non-Standard type is
                ' replaced by Standard curve 0, unless a non-empty curve type filter leaves
                ' Standard out; a missing Standard curve, or any miss outside a default template,
                ' is an error.
                If defaultTemplate Then

                    If CInt(_selectedCurveTypeList(i)) <> Data.EvaluationDataManagement.CurveType.Standard Then
                        If _filteredCurveTypes.Count > 0 Then
                            If Not _filteredCurveTypes.Contains(Data.EvaluationDataManagement.CurveType.Standard.ToString) Then
                                message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PLOT_NAME, _plotName)
                                Return True
                            End If
                        End If

                        If Not reader.GetCurveName(Data.EvaluationDataManagement.CurveType.Standard, 0, tempColumnName) Then
                            message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PLOT_NAME, _plotName)
                            Return True
                        End If

                        defaultSelection.AddCurve(tempColumnName)
                        _selectedCurveNames.Add(tempColumnName)
                    Else
                        message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PLOT_NAME, _plotName)
                        Return True
                    End If
                Else
                    message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PLOT_NAME, _plotName)
                    Return (True)
                End If

            Else
                defaultSelection.AddCurve(tempColumnName)
                _selectedCurveNames.Add(tempColumnName)
            End If

        Next

        ' An AllSelected selection after resolving curves is reported as a missing curve type.
        If defaultSelection.AllSelected Then
            message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PLOT_NAME, _plotName)
            Return True
        End If


        'Temp code, added for publishing from template
        If reader.CurveNames(defaultSelection).Count < 1 Then
            ' When the resolved curves yield no names, all curves of the first stored type are
            ' taken and only the first of them is kept. For example, if that type has curves A and
            ' B, the selection becomes just A. This step relies on _selectedCurveTypeList holding
            ' at least one entry.
            _selectedCurveNames.Clear()

            defaultSelection.Clear()
            defaultSelection.AddCurveType(CType(_selectedCurveTypeList.Item(0), Data.EvaluationDataManagement.CurveType))

            For Each item In reader.CurveNames(defaultSelection)
                _selectedCurveNames.Add(item)
            Next

            If _selectedCurveNames.Count = 0 Then
                message = _ERROR_MESSAGE_CURVE_TYPE_MISSING.Replace(PLOT_NAME, _plotName)
                Return True
            End If

            selectionNoVariables.AddCurve(CStr(_selectedCurveNames(0)))
            selectedCurveName = CStr(_selectedCurveNames(0))

            _selectedCurveNames.Clear()

            _selectedCurveNames.Add(selectedCurveName)

        Else
            ' Otherwise every resolved name goes into the check selection as a string list.
            selectionNoVariables.AddCurve(ConvertArrayListToStringArrayList(_selectedCurveNames))
        End If
        ' The variables must be refreshed for the selected curves first, because the x-axis,
        ' color-by and grid column checks below look names up in _variables.
        _variables.PopulateVariablesForSelectedCurves(SelectedCurveNamesAsListOfString, reader)
        If _xAxisReportPointName <> "" Or _xAxisVariableName <> "" Then
            If _xAxisReportPointName <> "" Then
                ' An x-axis report point must appear in the plot's ReportPointNames; only the
                ' Cycle Number pseudo variable is accepted without being found in _variables.
                If plotInstance.ReportPointNames.IndexOf(_xAxisReportPointName) < 0 Then
                    message = _ERROR_MESSAGE_XAXIS_RPT_MISSING.Replace(PLOT_NAME, _plotName)
                    Return True
                Else
                    selection.AddReportPoint(_xAxisReportPointName)
                    selectionNoVariables.AddReportPoint(_xAxisReportPointName)
                End If
            Else
                If _xAxisVariableName <> "" Then
                    If _xAxisVariableName <> _CYCLE_NUMBER_VARIABLE AndAlso Not _variables.Contains(_xAxisVariableName) Then
                        message = _ERROR_MESSAGE_XAXIS_VARIABLE_NAME_MISSING.Replace(PLOT_NAME, _plotName)
                        Return True
                    End If
                Else
                    message = _ERROR_MESSAGE_XAXIS_OR_VARIABLE_NAME_MISSING.Replace(PLOT_NAME, _plotName)
                    Return True
                End If
            End If
        End If

        ' An empty y-axis report point skips the check; a non-empty one must exist in the plot's
        ' ReportPointNames and is added to both selections.
        If _yAxisReportPointName <> "" Then
            If plotInstance.ReportPointNames.IndexOf(_yAxisReportPointName) < 0 Then
                message = _ERROR_MESSAGE_YAXIS_RPT_MISSING.Replace(PLOT_NAME, _plotName)
                Return True
            Else
                selection.AddReportPoint(_yAxisReportPointName)
                selectionNoVariables.AddReportPoint(_yAxisReportPointName)
            End If
        End If

        ' "Curve" is accepted as a color-by value without a variable; any accepted non-empty
        ' color-by turns the legend on.
        If _colorBy <> "" Then
            If Not _variables.Contains(_colorBy) And _colorBy <> "Curve" Then
                message = _ERROR_MESSAGE_KEYWORD_USED_BY_COLORBY_MISSING.Replace(PLOT_NAME, _plotName)
                Return True
            Else
                _legendVisible = True
            End If
        End If

        ' Called with isTemplate True, so a zero _selectedCycleTypes becomes every cycle type
        ' found on the selected report points.
        PopulateAvaliableCurvesAndReportPointsAndVariables(plotInstance, selection, True)
        ' The cycle ASPs come from the plot instance and narrow selectionNoVariables, so the
        ' report point count below applies only to the chosen cycle ASPs.
        cycleASPs = plotInstance.GetSelectedCycleTypes
        Dim currentSelected As Data.EvaluationDataManagement.CycleASP

        For Each currentSelected In cycleASPs
            selectionNoVariables.AddCycleASP(currentSelected)
        Next

        'To check if anyreportpoints are selected for the selected cycleASPs. 
        'If not display error message.

        If (reader.GetReportPoints(selectionNoVariables).Count = 0) Then
            message = _ERROR_MESSAGE_ASSAY_STEP_PURPOSE_MISSING.Replace(PLOT_NAME, _plotName)
            Return True
        End If

        Dim valueGridColumnItem As String
        ' The full and checked grid lists follow the same rule: a list that is Nothing is skipped,
        ' and every non-generic column must be one of the display names of _variables rather than
        ' a real name.
        If Not _valueGridColumnListFull Is Nothing Then
            For Each valueGridColumnItem In _valueGridColumnListFull
                'Columns X-Value, Y-Value and Ranking are generic and are not related to a 
                'specific user select datapoint or variable
                If valueGridColumnItem <> _VALUE_GRID_COLUMN_NAME_X_VALUE And _
                    valueGridColumnItem <> _VALUE_GRID_COLUMN_NAME_Y_VALUE And _
                    valueGridColumnItem <> _VALUE_GRID_COLUMN_NAME_RANKING And _
                    valueGridColumnItem <> _VALUE_GRID_COLUMN_NAME_CYCLE_NUMBER Then
                    If Not _variables.GetDisplayNames.Contains(valueGridColumnItem) Then
                        message = _ERROR_MESSAGE_KEYWORD_USED_BY_VALUE_GRID_MISSING.Replace(PLOT_NAME, _plotName)
                        Return True
                    End If
                End If
            Next

        End If

        If Not _valueGridColumnListChecked Is Nothing Then
            For Each valueGridColumnItem In _valueGridColumnListChecked
                'Columns X-Value, Y-Value and Ranking are generic and are not related to a 
                'specific user select datapoint or variable
                If valueGridColumnItem <> _VALUE_GRID_COLUMN_NAME_X_VALUE And _
                    valueGridColumnItem <> _VALUE_GRID_COLUMN_NAME_Y_VALUE And _
                    valueGridColumnItem <> _VALUE_GRID_COLUMN_NAME_RANKING And _
                    valueGridColumnItem <> _VALUE_GRID_COLUMN_NAME_CYCLE_NUMBER Then
                    If Not _variables.GetDisplayNames.Contains(valueGridColumnItem) Then
                        message = _ERROR_MESSAGE_KEYWORD_USED_BY_VALUE_GRID_MISSING.Replace(PLOT_NAME, _plotName)
                        Return True
                    End If
                End If
            Next

        End If

        Return False
    End Function

    ''' <summary>
    ''' Shows the message in a box only for non-default templates, so verifying a default template
    ''' stays silent.
    ''' </summary>
    Private Sub DisplayErrorMessage(ByVal message As String, ByVal defaultTemplate As Boolean)
        If Not defaultTemplate Then
            Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

#Region " Internal help functions "

    'Find all curves to add to availableCurveNames
    Friend Sub PopulateAvaliableCurvesAndReportPointsAndVariables(ByVal plotInstance As Plot, _
                                                        ByVal selection As Data.EvaluationDataManagement.DataSelection, _
                                                        ByVal isTemplate As Boolean)
        ' Rebuilds the available curves, the variable values, the combined cycle types and the
        ' available cycle ASPs from plotInstance.ReportPoints(selection), clearing each list
        ' first, so repeated calls do not accumulate entries.
        Dim tempVariableValue As String
        Dim keyWord As Data.EvaluationDataManagement.KeywordItem
        Dim curveType As Data.EvaluationDataManagement.CurveType

        ' _cycleTypes restarts at zero and gets each report point's cycle ASP Or-ed in; report
        ' points from Sample and Calibration cycles leave Sample Or Calibration.
        _cycleTypes = CType(0, Data.EvaluationDataManagement.CycleASP)
        _availableCurveNames.Clear()
        _availableVariableValues.Clear()
        _selectedVariableValues.Clear()

        For Each reportPoint As Data.EvaluationDataManagement.ReportPointItem In plotInstance.ReportPoints(selection)
            If Not reportPoint Is Nothing Then
                _cycleTypes = _cycleTypes Or reportPoint.Curve.Cycle.CycleASP 'Creates the combine cycleType of all the selected report point
                ' Each curve name is added once; with a curve type filter, _reader supplies the
                ' curve's type and its name must be in the filter.
                If Not _availableCurveNames.Contains(reportPoint.Curve.Name) Then
                    If _filteredCurveTypes.Count > 0 Then
                        curveType = _reader.GetCurveTypeFromCurveName(reportPoint.Curve.Name)
                        If _filteredCurveTypes.Contains(curveType.ToString) Then
                            _availableCurveNames.Add(reportPoint.Curve.Name, reportPoint.Curve.Name)
                        End If
                    Else
                        _availableCurveNames.Add(reportPoint.Curve.Name, reportPoint.Curve.Name)
                    End If
                End If
                ' Variable values are gathered only for report point vs variable plots; each value
                ' new to the available list is also added to the selected list.
                If _plotType = PlotType.ReportPointVsVariable Then
                    ' For cycle numbers, the available list keeps the text and the selected list
                    ' keeps CStr(Val(text)), which for these integer values is the same text.
                    If _xAxisVariableName = _CYCLE_NUMBER_VARIABLE Then
                        tempVariableValue = CStr(reportPoint.Curve.Cycle.CycleNumber)
                        If tempVariableValue.Trim <> "" Then
                            If Not _availableVariableValues.Contains(tempVariableValue) Then
                                _availableVariableValues.Add(tempVariableValue, tempVariableValue)
                                _selectedVariableValues.Add(CStr(Val(tempVariableValue)))
                            End If
                        End If
                    ElseIf _xAxisVariableName = _FILE_VARIABLE Then
                        tempVariableValue = CStr(reportPoint.Curve.Cycle.FileNumber)
                        If tempVariableValue.Trim <> "" Then
                            If Not _availableVariableValues.Contains(tempVariableValue) Then
                                _availableVariableValues.Add(tempVariableValue, tempVariableValue)
                                _selectedVariableValues.Add(CStr(Val(tempVariableValue)))
                            End If
                        End If
                    ElseIf _xAxisVariableName = _FILE_AND_CYCLE_NUMBER_VARIABLE Then
                        ' The separator is always present, so the joined value is never blank;
                        ' file 3 and cycle 12 give "3-12", stored unchanged in both lists.
                        tempVariableValue = CStr(reportPoint.Curve.Cycle.FileNumber) & _
                            _FILE_NO_CYCLE_NAME_SEPARATOR & CStr(reportPoint.Curve.Cycle.CycleNumber)
                        If tempVariableValue.Trim <> "" Then
                            If Not _availableVariableValues.Contains(tempVariableValue) Then
                                _availableVariableValues.Add(tempVariableValue, tempVariableValue)
                                _selectedVariableValues.Add(tempVariableValue)
                            End If
                        End If
                    Else
                        ' Rewrites _xAxisVariableName with the real keyword name on every pass,
                        ' and the keyword is then looked up on the curve by the real name from
                        ' plotInstance's own PlotSettings.Variables.
                        _xAxisVariableName = PlotConfigSettings.GetRealKeywordName(_xAxisVariableName)
                        keyWord = reportPoint.Curve.KeyWords(plotInstance.PlotSettings.Variables.GetRealName(_xAxisVariableName))

                        ' A hidden keyword skips the rest of this pass, but the curve name and
                        ' cycle type were already recorded above.
                        If Not keyWord Is Nothing AndAlso _
                                                             PlotConfigSettings. _
                                                             HideKeyword(keyWord.Key) = True Then
                            Continue For
                        End If

                        ' For keywords listed as numerical, the raw text is the key while the
                        ' value and the selected entry use CStr(Val(text)); "12.0", for example,
                        ' is stored under "12.0" with "12" as its value and selected entry.
                        If plotInstance.DataReader.NumericalKeywordNames.IndexOf(plotInstance.PlotSettings.Variables.GetRealName(_xAxisVariableName)) >= 0 Then
                            If Not keyWord Is Nothing Then
                                tempVariableValue = keyWord.Value
                                If tempVariableValue.Trim <> "" Then
                                    If Not _availableVariableValues.Contains(tempVariableValue) Then
                                        _availableVariableValues.Add(tempVariableValue, CStr(Val(tempVariableValue)))
                                        _selectedVariableValues.Add(CStr(Val(tempVariableValue)))
                                    End If
                                End If
                            End If
                        Else
                            If Not keyWord Is Nothing Then
                                tempVariableValue = keyWord.Value
                                If tempVariableValue.Trim <> "" Then
                                    If Not _availableVariableValues.Contains(tempVariableValue) Then
                                        _availableVariableValues.Add(tempVariableValue, tempVariableValue)
                                        _selectedVariableValues.Add(tempVariableValue)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Rebuilt in the order of Plot.CycleASPs, keeping each type whose bit is in _cycleTypes
        ' and, when the cycle ASP filter is not empty, that the filter names.
        _availableCycleASPs.Clear()

        For Each cycleType As Data.EvaluationDataManagement.CycleASP In Plot.CycleASPs
            If CInt(_cycleTypes And cycleType) > 0 Then
                If _filteredCycleASPs.Count > 0 Then
                    If _filteredCycleASPs.Contains(Data.EvaluationDataManagement.FirstDeclaredName(cycleType)) Then
                        _availableCycleASPs.Add(Data.EvaluationDataManagement.FirstDeclaredName(cycleType), Data.EvaluationDataManagement.FirstDeclaredName(cycleType))
                    End If
                Else
                    _availableCycleASPs.Add(Data.EvaluationDataManagement.FirstDeclaredName(cycleType), Data.EvaluationDataManagement.FirstDeclaredName(cycleType))
                End If
            End If
        Next

        ' Only during template verification does an empty selection become every cycle type found;
        ' otherwise the stored selection is kept even if some of its types no longer occur.
        If isTemplate = True And _selectedCycleTypes = CType(0, Data.EvaluationDataManagement.CycleASP) Then
            _selectedCycleTypes = _cycleTypes
        End If

    End Sub

    'Find all response types to add to responseType box in ganttStack in evaluation item view
    Friend Function GetResponseTypes(ByVal plotInstance As Plot) As System.Collections.Specialized.StringCollection

        Dim responseTypes As New System.Collections.Specialized.StringCollection
        'Add the three default response types
        responseTypes.Add(ABSOLUTE_RESPONSE)
        responseTypes.Add(RELATIVE_RESPONSE)
        responseTypes.Add(SLOPE)

        Return responseTypes
    End Function

    ''' <summary>
    ''' True when at least one bit is shared: with Sample selected, a query for Sample Or
    ''' Calibration returns True.
    ''' </summary>
    Friend Function IsCycleTypeSelected(ByVal cycleType As Data.EvaluationDataManagement.CycleASP) As Boolean
        Return (_selectedCycleTypes And cycleType) > 0
    End Function

    ''' <summary>
    ''' Copies the items in order into a new typed list; each item must convert to String.
    ''' </summary>
    Friend Function ConvertArrayListToStringArrayList(ByVal array As ArrayList) As List(Of String)
        Dim labels As New List(Of String)
        For Each stringObject As String In array
            labels.Add(stringObject)
        Next
        Return labels
    End Function

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Starts from a constructor-built instance with an empty name, so every field not assigned
        ' below keeps the constructor's default.
        Dim tempEvaluationItem As New PlotSettings("", _reader)
        With tempEvaluationItem
            ._plotType = _plotType
            ._plotName = _plotName
            ._resultMode = _resultMode
            ._xAxisReportPointName = _xAxisReportPointName
            ._yAxisReportPointName = _yAxisReportPointName
            ._xAxisResponseType = _xAxisResponseType
            ._yAxisResponseType = _yAxisResponseType
            ._xAxisVariableName = _xAxisVariableName
            ' The variables are copied through their own Clone, so the copy's variable set is
            ' separate from this one.
            ._variables = CType(_variables.Clone, EvaluationManagement.VariableItems)
            .Variables = ._variables
            ' Selected curve names and selected variable values are added item by item to the
            ' empty lists the constructor created.
            For Each i As String In _selectedCurveNames
                ._selectedCurveNames.Add(i)
            Next
            ._availableCurveNames = CType(_availableCurveNames.Clone, [Shared].SortedCollection)
            ._filteredCurveTypes = CType(_filteredCurveTypes.Clone, [Shared].SortedCollection)
            ._filteredCycleASPs = CType(_filteredCycleASPs.Clone, [Shared].SortedCollection)
            ._availableCycleASPs = CType(_availableCycleASPs.Clone, [Shared].SortedCollection)
            For Each i As String In _selectedVariableValues
                ._selectedVariableValues.Add(i)
            Next
            ._availableVariableValues = CType(_availableVariableValues.Clone, [Shared].SortedCollection)
            ' The type and index lists are assigned by reference, so the clone and the original
            ' share the same two ArrayList instances and see each other's additions.
            ._selectedCurveTypeList = _selectedCurveTypeList
            ._selectedCurveIndexList = _selectedCurveIndexList
            ._selectedCycleTypes = _selectedCycleTypes
            ._cycleTypes = _cycleTypes
            ._labelsVisible = _labelsVisible
            ._fittingFunction = _fittingFunction
            ._plotFittedCurves = _plotFittedCurves
            ._colorBy = _colorBy
            ._showParameterGrid = _showParameterGrid
            ._rankingType = _rankingType
            ._firstRankingValue = _firstRankingValue
            ._secondRankingValue = _secondRankingValue
            ._highRankingValue = _highRankingValue
            ._lowRankingValue = _lowRankingValue
            ._gridSortOrder = _gridSortOrder
            ._sortedColumn = _sortedColumn
            ' The clone always gets non-Nothing grid lists, left empty when the original's list is
            ' Nothing.
            ._valueGridColumnListFull = New ArrayList
            If Not _valueGridColumnListFull Is Nothing Then
                For Each i As String In _valueGridColumnListFull
                    ._valueGridColumnListFull.Add(i)
                Next
            End If
            ._valueGridColumnListChecked = New ArrayList
            If Not _valueGridColumnListChecked Is Nothing Then
                For Each i As String In _valueGridColumnListChecked
                    ._valueGridColumnListChecked.Add(i)
                Next
            End If
        End With
        Return tempEvaluationItem
    End Function
End Class
