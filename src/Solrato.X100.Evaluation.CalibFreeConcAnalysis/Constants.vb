#Region "Imports"
Imports Solrato.Data.DataManagementBase
Imports Solrato.Math
Imports Solrato.X100.Evaluation.EvaluationManagement
#End Region

Public Module Constants
    ' Suffixes to model file MW-values
    Friend Const MW_SUFFIX As String = "MW"
    ''' <summary>
    ''' MW is contained in MW1 and MW2, so a contains-style match on MW also hits the numbered
    ''' suffixes; test the longer ones first.
    ''' </summary>
    Friend Const MW1_SUFFIX As String = "MW1"
    Friend Const MW2_SUFFIX As String = "MW2"


    '-- Default Settings for treating ctrl.curves --
    ''' <summary>Added to injection start in DBs</summary>
    Friend Const TIME_BEFORE_INJECTION_START As Integer = 30
    ''' <summary>
    ''' Zero adds nothing after dissociation end, while 30 is added at injection start.
    ''' </summary>
    Friend Const TIME_AFTER_DISSOCIATION_END As Integer = 0
    ''' <summary>offset used for automatic positioning of fit interval </summary>
    Friend Const FIT_START_OFFSET_BEFORE_INJECTION_START As Integer = 10
    ''' <summary>offset used for automatic positioning of fit interval </summary>
    Friend Const FIT_STOP_OFFSET_BEFORE_INJECTION_STOP As Integer = 5
    ''' <summary>Averaging start time for transform of Y for MT </summary>
    Friend Const Y_TRANSFORM_AVERAGING_START As Integer = -15
    ''' <summary>Averaging end time for transform of Y for MT </summary>
    Friend Const Y_TRANSFORM_AVERAGING_END As Integer = -5

    ' Used for serializing and deserializing cuts to the report Data
    Friend Const CUTSTRING_SEPARATOR As Char = vbTab
    ''' <summary>
    ''' Tab, colon and semicolon must stay distinct and must not occur inside serialized values,
    ''' or reading the report data back splits in the wrong places.
    ''' </summary>
    Friend Const CUT_SEPARATOR As Char = ":"
    Friend Const SERIES_SEPARATOR As Char = ";"

    ' Result grid column constants
    Friend Const GRID_COL_ROW_TYPE As Integer = 1
    ''' <summary>
    ''' Indexes are consecutive, so inserting a column in the middle shifts every later index.
    ''' </summary>
    Friend Const GRID_COL_CHECK As Integer = 2
    Friend Const GRID_COL_SERIES_INDEX As Integer = 3
    Friend Const GRID_COL_SUB_SERIES_INDEX As Integer = 4
    Friend Const GRID_COL_FILE As Integer = 5
    Friend Const GRID_COL_CYCLE As Integer = 6
    Friend Const GRID_COL_CURVE As Integer = 7
    Friend Const GRID_COL_LIGAND As Integer = 8
    Friend Const GRID_COL_SAMPLE As Integer = 9
    Friend Const GRID_COL_DILUTION_FACTOR As Integer = 10
    Friend Const GRID_COL_CONC As Integer = 11
    Friend Const GRID_COL_CALCULATED_CONC As Integer = 12
    Friend Const GRID_COL_FLOW As Integer = 13
    Friend Const GRID_COL_INITIAL_RATE As Integer = 14
    Friend Const GRID_COL_QC_RATIO As Integer = 15
    Friend Const GRID_COL_TEMP As Integer = 16
    Friend Const GRID_COL_MOLECULAR_WEIGHT As Integer = 17
    Friend Const GRID_COL_DIFFUSION As Integer = 18
    Friend Const GRID_COL_BLANK_USED As Integer = 19
    Friend Const GRID_COL_CHI_SQUARE As Integer = 20
    Friend Const GRID_COL_T As Integer = 21
    Friend Const GRID_COL_STANDARD_ERROR As Integer = 22
    Friend Const GRID_COL_INCLUDED_CYCLES As Integer = 23
    Friend Const GRID_COL_BLANK_SUBTRACTED As Integer = 24
    Friend Const GRID_COL_FIT_STATUS As Integer = 25

    ' Result grid column width constants
    Friend Const GRID_COL_WIDTH_CHECK As Integer = 50
    Friend Const GRID_COL_WIDTH_FILE As Integer = 50
    Friend Const GRID_COL_WIDTH_CYCLE As Integer = 50
    Friend Const GRID_COL_WIDTH_CURVE As Integer = 50
    Friend Const GRID_COL_WIDTH_LIGAND As Integer = 50
    Friend Const GRID_COL_WIDTH_SAMPLE As Integer = 50
    Friend Const GRID_COL_WIDTH_DILUTION_FACTOR As Integer = 60
    Friend Const GRID_COL_WIDTH_CONC As Integer = 90
    Friend Const GRID_COL_WIDTH_CALCULATED_CONC As Integer = 80
    Friend Const GRID_COL_WIDTH_FLOW As Integer = 60
    Friend Const GRID_COL_WIDTH_INITIAL_RATE As Integer = 74
    Friend Const GRID_COL_WIDTH_QC_RATIO As Integer = 54
    Friend Const GRID_COL_WIDTH_TEMP As Integer = 50
    Friend Const GRID_COL_WIDTH_MOLECULAR_WEIGHT As Integer = 50
    Friend Const GRID_COL_WIDTH_DIFFUSION As Integer = 70
    Friend Const GRID_COL_WIDTH_BLANK_USED As Integer = 50
    Friend Const GRID_COL_WIDTH_CHI_SQUARE As Integer = 70
    Friend Const GRID_COL_WIDTH_T As Integer = 70
    Friend Const GRID_COL_WIDTH_STANDARD_ERROR As Integer = 90
    Friend Const GRID_COL_WIDTH_INCLUDED_CYCLES As Integer = 90
    Friend Const GRID_COL_WIDTH_BLANK_SUBTRACTED As Integer = 50
    Friend Const GRID_COL_WIDTH_FIT_STATUS As Integer = 60

    ' Result grid metadata
    Friend Const GRID_FIRST_ROW As Integer = 1
    ''' <summary>
    ''' Column indexes run 1 to 25 without gaps, so this count equals GRID_COL_FIT_STATUS; a new
    ''' column needs a new index and a higher count here.
    ''' </summary>
    Friend Const NUMBER_OF_COLUMNS As Integer = 25 ' if expenting another column, remember to increase this number

    ' Grid row types
    Friend Const ROW_TYPE_SAMPLE_SERIES As String = "0"
    ''' <summary>
    ''' Row types are strings, so compare them as text, not as numbers.
    ''' </summary>
    Friend Const ROW_TYPE_SUB_ROW As String = "1"

    ' Increasing this number will increase minimum length of excluded line parts, making it less sensible for cycles
    ' interpreted as "repeatedly aspirated"
    Friend Const EXCLUDED_INCREASE_FACTOR As Integer = 180


    Friend Const MAX_DIFF_START As Single = 0.75
    Friend Const MAX_DIFF_STOP As Single = 0.75
    Friend Const MAX_DIFF_DISSEND As Single = 2

    Friend Const MAX_DIFF_FLOW As Single = 0.01


    ' for grid
    Friend Const PARAMETER_NA As String = "N/A"
    Friend Const PARAMETER_ND As String = "nd"

    ' Character used as a separator in the parameter options and property values
    Public Const PARAMETER_PROPERTY_SEPARATOR As Char = "|"c
    Public Const PARAMETER_KEY_SEPARATOR As String = ":"

    ' formatting of chi2 according to the IFC definition
    Friend Const _CHI2_DIGITS As Integer = 3

    'version control
    Friend Const NODE_VERSION As String = "Version"

    'The definitions of parameters and their pre-defined meanings are located in 
    'modules\evaluation\res_constants\resx
    Friend Const DEFAULT_IFC_TYPE As String = "TYPE105" 'Binding rate_Restricted_CalibFree

    Friend Const PARAMETER_NAME_TC As String = "tc" 'internal parameter for the first peak in R2
    Friend Const PARAMETER_NAME_D As String = "D" 'OnLine calculated parameter for diffusion
    Friend Const D_CALC_N293K As Double = 1.002 'Diffusion at about 293K in water
    Friend Const D_CALC_293K As Double = 293 'Diffusion at 293K in water

    Friend Const CM5_CHIP_COMPENSATION_PARAMEETER As Double = 0.81 'if CM5, rr = 1.0 -0.81 = 0.19 otherwise 1.0

    ''' <summary>
    ''' Renaming any of these changes the names written and looked up, so data saved under the
    ''' old names no longer matches.
    ''' </summary>
    Friend Const SECTION_MODEL As String = "Model"

    Friend Const NODE_ONLY_IN_PLUS_PACKAGE As String = "OnlyInPlusPackage"
    Friend Const NODE_EXPRESSION As String = "Expression"
    Friend Const NODE_EXPRESSION_TYPE As String = "ExpressionType"
    Friend Const NODE_VARIABLE As String = "Variable"
    Friend Const ATTRIBUTE_NAME As String = "Name"
    Friend Const ATTRIBUTE_TYPE As String = "Type"
    Friend Const ATTRIBUTE_DEFINITION As String = "Definition"
    Friend Const NODE_DESCRIPTION As String = "Description"
    Friend Const CONST_USER_DEFINED As String = "UserDefined"
    Friend Const CONST_PRE_DEFINED As String = "PreDefined"

End Module
