Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.S200.SharedModules
Imports Syncfusion.Windows.Forms.Grid
Imports System.ComponentModel

Partial Friend Class PlotWindow
    Inherits MDIChildBaseForm

    ''' <summary>
    ''' Instance of Plot class for DB access.
    ''' </summary>
    Private _plotInstance As Plot
    Private _pendingUpdate As Boolean

    ''' <summary>
    ''' Currently selected curve point
    ''' </summary>
    Private _selectedPoint As BchartLib.bcPointItem

    ''' <summary>
    ''' Because this is declared WithEvents, assigning a new menu to it detaches Handles-bound
    ''' handlers from the old instance and attaches them to the new one. Setting it to Nothing
    ''' detaches them.
    ''' </summary>
    Private WithEvents _valueGridContextMenu As ContextMenuStrip

    ''' <summary>
    ''' Keep track of the definitions and filtering of columns in the value grid
    ''' </summary>
    Private _valueGridWrapper As GridWrapper

    ''' <summary>
    ''' Keeps track of the definitions and filtering of columns in the parameter grid
    ''' </summary>
    Private _parameterGridWrapper As GridWrapper

    ''' <summary>
    ''' Keeps track of the definitions and filtering of columns in the ranking grid
    ''' </summary>
    Private _rankingGridWrapper As GridWrapper

    ''' <summary>
    ''' Is left mouse button down?
    ''' </summary>
    Private _leftMouseButtonDown As Boolean

    ''' <summary>
    ''' Dialog to select columns in value grid
    ''' </summary>
    Private WithEvents _tableColumnsDialog As TableColumnsDialog

    ''' <summary>
    ''' Contains info about the ranking line which is currently being moved in the curve chart
    ''' </summary>    
    Private WithEvents _currentMovingRankingLine As Ranking

    ''' <summary>
    ''' Contains info about the cutoff line which is currently being moved in the curve chart
    ''' </summary>    
    Private WithEvents _currentMovingCutOffLine As CutOff

    ''' <summary>
    ''' Holds information regarding global public CutOff level and one or more ranking lines.
    ''' </summary>
    Private WithEvents _rankingCutOff As RankingCutOff

    Private _numericalFormat As String
    Private _isResultView As Boolean

    ''' <summary>
    ''' A class-level Const without an access modifier is Private, so this width and the constants
    ''' below are visible only inside PlotWindow.
    ''' </summary>
    Const VALUE_GRID_COLUMN_WIDTH As Integer = 65
    ''' <summary>
    ''' This has the same value as _COL_ALIGN_RIGHT, so the value grid default alignment is
    ''' right-aligned.
    ''' </summary>
    Const VALUE_GRID_ALIGN As Integer = 1

#Region "Value grid column/row index and default values"

    ''' <summary>
    ''' _INIT_TAG_COLUMN is one column to the right of _TAG_COLUMN. Changing one without the other
    ''' changes how far apart the two columns are.
    ''' </summary>
    Const _TAG_COLUMN As Integer = 1
    Const _INIT_TAG_COLUMN As Integer = 2

    Const _COL_ALIGN_LEFT As Integer = 0
    Const _COL_ALIGN_RIGHT As Integer = 1

    Const _CURVE_NAME_ROW_NUMBER As Integer = 1
    Const _FUNCTION_NAME_ROW_NUMBER As Integer = 1
    Const _RHI_COL_NUMBER As Integer = 1
    Const _RLO_COL_NUMBER As Integer = 1
    Const _A1_COL_NUMBER As Integer = 1
    Const _A2_COL_NUMBER As Integer = 1
    Const _CHI2_COL_NUMBER As Integer = 1
    Const _SLOPE_COL_NUMBER As Integer = 1
    Const _INTERCEPT_COL_NUMBER As Integer = 1
    Const _R2_COL_NUMBER As Integer = 1
#End Region

#Region "Constants"
    ''' <summary>
    ''' Integer identifiers for custom chart menu entries. Items use 10 to 14 and the two separators
    ''' use 21 and 22, so all seven values are distinct.
    ''' </summary>
    Const _CUSTOM_MENU_CAPTION As Integer = 10
    Const _CUSTOM_MENU_LABELS As Integer = 11
    Const _CUSTOM_MENU_EXCLUDE_CYCLE As Integer = 12
    Const _CUSTOM_MENU_SENSORGRAM As Integer = 13
    Const _CUSTOM_MENU_EXPORT_POINTS As Integer = 14
    Const _CUSTOM_MENU_SEPARATOR_1 As Integer = 21
    Const _CUSTOM_MENU_SEPARATOR_2 As Integer = 22

    ' Names of context menu items
    Const _TOOLS_MENU_COLOR_BY As String = "Color By"
    Const _TOOLS_MENU_SORT As String = "Sort"
    Const _TOOLS_MENU_ADJUSTMENT As String = "Adjustment for controls..."
    Const _TOOLS_MENU_MEDIAN_FILTERING As String = "Median Filtering..."
    Const _TOOLS_MENU_CURVE_FITTING As String = "Curve Fitting"
    Const _TOOLS_MENU_RANKING As String = "Ranking..."

    ' Curve fitting
    Const _PARAMETER_MAX_HEIGHT As Integer = 100

    Const _NUMERICAL_FORMAT_F1 As String = "F1"
    Const UNIT_MW As String = "100*RU/Da"
#End Region

    Private WithEvents _leftPanel As System.Windows.Forms.Panel
    Private WithEvents _chartPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' AxBchart is an ActiveX host wrapper. The underlying COM control must be registered on the
    ''' machine, or creating the window fails when the control is instantiated.
    ''' </summary>
    Private WithEvents _bchart As AxBchartLib.AxBchart
    Private WithEvents _zoomLockCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _horizontalSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _bottomPanel As System.Windows.Forms.Panel
    Private WithEvents _settingsTabControl As System.Windows.Forms.TabControl
    Private WithEvents _reportPointAdjTabPage As System.Windows.Forms.TabPage
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents _adjustmentInfoLabel As System.Windows.Forms.Label
    Friend WithEvents _valueGridPanel As System.Windows.Forms.Panel

    Private Const ADJUSTED_LABEL_EXTENSION As String = "Adjusted"

    Private components As IContainer

End Class 'PlotWindow
