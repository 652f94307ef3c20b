Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The strings of My.Resources (Resources.resx).
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Solrato.X100.Evaluation.CalibFreeConcAnalysis.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CHART_X_AXIS_HEADER() As String
            Get
                Return ResourceManager.GetString("CHART_X_AXIS_HEADER")
            End Get
        End Property

        Friend ReadOnly Property CHART_X_AXIS_UNIT() As String
            Get
                Return ResourceManager.GetString("CHART_X_AXIS_UNIT")
            End Get
        End Property

        Friend ReadOnly Property CHART_Y_AXIS_HEADER() As String
            Get
                Return ResourceManager.GetString("CHART_Y_AXIS_HEADER")
            End Get
        End Property

        Friend ReadOnly Property CHART_Y_AXIS_UNIT() As String
            Get
                Return ResourceManager.GetString("CHART_Y_AXIS_UNIT")
            End Get
        End Property

        Friend ReadOnly Property COL_INCLUDED() As String
            Get
                Return ResourceManager.GetString("COL_INCLUDED")
            End Get
        End Property

        Friend ReadOnly Property EVAL_RANGE_TEXT_INDIVIDUAL_RANGE() As String
            Get
                Return ResourceManager.GetString("EVAL_RANGE_TEXT_INDIVIDUAL_RANGE")
            End Get
        End Property

        Friend ReadOnly Property EVAL_RANGE_TEXT_SAME_RANGE() As String
            Get
                Return ResourceManager.GetString("EVAL_RANGE_TEXT_SAME_RANGE")
            End Get
        End Property

        Friend ReadOnly Property FIT_STATUS_ABORTED() As String
            Get
                Return ResourceManager.GetString("FIT_STATUS_ABORTED")
            End Get
        End Property

        Friend ReadOnly Property FIT_STATUS_ACCEPTED() As String
            Get
                Return ResourceManager.GetString("FIT_STATUS_ACCEPTED")
            End Get
        End Property

        Friend ReadOnly Property FIT_STATUS_COMPLETED() As String
            Get
                Return ResourceManager.GetString("FIT_STATUS_COMPLETED")
            End Get
        End Property

        Friend ReadOnly Property FIT_STATUS_FAILED() As String
            Get
                Return ResourceManager.GetString("FIT_STATUS_FAILED")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_BLANK_SUBTRACTED() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_BLANK_SUBTRACTED")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_BLANK_USED() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_BLANK_USED")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_CALC_CONC() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_CALC_CONC")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_CHECK() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_CHECK")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_CHI_SQUARE() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_CHI_SQUARE")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_COL_T() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_COL_T")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_CONC() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_CONC")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_CURVE() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_CURVE")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_CYCLE() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_CYCLE")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_DIFFUSION() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_DIFFUSION")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_FILE() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_FILE")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_FINAL() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_FINAL")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_FIT_STATUS() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_FIT_STATUS")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_FLOW() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_FLOW")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_INCLUDED_CYCLES() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_INCLUDED_CYCLES")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_INITIAL_RATE() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_INITIAL_RATE")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_LIGAND() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_LIGAND")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_MOLECULAR_WEIGHT() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_MOLECULAR_WEIGHT")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_PARAMETER_FIT() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_PARAMETER_FIT")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_PARAMETER_INITIAL_VALUE() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_PARAMETER_INITIAL_VALUE")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_PARAMETER_NAME() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_PARAMETER_NAME")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_PRELIMINARY() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_PRELIMINARY")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_QC_RATIO() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_QC_RATIO")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_ROW_TYPE() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_ROW_TYPE")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_SAMPLE() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_SAMPLE")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_SERIES_INDEX() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_SERIES_INDEX")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_STANDARD_ERROR() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_STANDARD_ERROR")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_SUB_SERIES_INDEX() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_SUB_SERIES_INDEX")
            End Get
        End Property

        Friend ReadOnly Property HEADER_COL_TEMP() As String
            Get
                Return ResourceManager.GetString("HEADER_COL_TEMP")
            End Get
        End Property

        Friend ReadOnly Property HEADER_DILUTION_FACTOR() As String
            Get
                Return ResourceManager.GetString("HEADER_DILUTION_FACTOR")
            End Get
        End Property

        Friend ReadOnly Property LABEL_PROGRESS_INFO_ITERATION() As String
            Get
                Return ResourceManager.GetString("LABEL_PROGRESS_INFO_ITERATION")
            End Get
        End Property

        Friend ReadOnly Property LABEL_PROGRESS_INFO_MAX_REL_CHANGE() As String
            Get
                Return ResourceManager.GetString("LABEL_PROGRESS_INFO_MAX_REL_CHANGE")
            End Get
        End Property

        Friend ReadOnly Property LABEL_PROGRESS_INFO_PROCESSING() As String
            Get
                Return ResourceManager.GetString("LABEL_PROGRESS_INFO_PROCESSING")
            End Get
        End Property

        Friend ReadOnly Property MENU_EXCLUDE_CURVES() As String
            Get
                Return ResourceManager.GetString("MENU_EXCLUDE_CURVES")
            End Get
        End Property

        Friend ReadOnly Property MENU_EXPAND_CYCLES() As String
            Get
                Return ResourceManager.GetString("MENU_EXPAND_CYCLES")
            End Get
        End Property

        Friend ReadOnly Property MENU_INCLUDE_CURVES() As String
            Get
                Return ResourceManager.GetString("MENU_INCLUDE_CURVES")
            End Get
        End Property

        Friend ReadOnly Property MENU_TEXT_INCLUDED_BLANK_CYCLES() As String
            Get
                Return ResourceManager.GetString("MENU_TEXT_INCLUDED_BLANK_CYCLES")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_CFC_PRECONDITION() As String
            Get
                Return ResourceManager.GetString("MESSAGE_CFC_PRECONDITION")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_D_CALC_ERROR() As String
            Get
                Return ResourceManager.GetString("MESSAGE_D_CALC_ERROR")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_ENTIRE_FIT_RANGES_REMOVED() As String
            Get
                Return ResourceManager.GetString("MESSAGE_ENTIRE_FIT_RANGES_REMOVED")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_EVAL_METHOD_CONC_UNIT() As String
            Get
                Return ResourceManager.GetString("MESSAGE_EVAL_METHOD_CONC_UNIT")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_EVAL_METHOD_FAILED_REASON_FIT() As String
            Get
                Return ResourceManager.GetString("MESSAGE_EVAL_METHOD_FAILED_REASON_FIT")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_EVAL_METHOD_FAILED_REASON_FIT_INIT() As String
            Get
                Return ResourceManager.GetString("MESSAGE_EVAL_METHOD_FAILED_REASON_FIT_INIT")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_EVAL_METHOD_FAILED_REASON_NO_ACTIVE_DATA() As String
            Get
                Return ResourceManager.GetString("MESSAGE_EVAL_METHOD_FAILED_REASON_NO_ACTIVE_DATA")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_EVAL_METHOD_FAILED_REASON_NO_REF_SUBTRACTED_DATA() As String
            Get
                Return ResourceManager.GetString("MESSAGE_EVAL_METHOD_FAILED_REASON_NO_REF_SUBTRACTED_DATA")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_EVAL_METHOD_FAILED_TO_CREATE() As String
            Get
                Return ResourceManager.GetString("MESSAGE_EVAL_METHOD_FAILED_TO_CREATE")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_EVAL_METHOD_REF_SUBTRACTED_DATA() As String
            Get
                Return ResourceManager.GetString("MESSAGE_EVAL_METHOD_REF_SUBTRACTED_DATA")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_FLOATING_POINT_ERROR() As String
            Get
                Return ResourceManager.GetString("MESSAGE_FLOATING_POINT_ERROR")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_FLOW_CELL_INFO_ERROR() As String
            Get
                Return ResourceManager.GetString("MESSAGE_FLOW_CELL_INFO_ERROR")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_FOLLOWING_SAMPLE_SERIES_MISSING_FLOWRATE() As String
            Get
                Return ResourceManager.GetString("MESSAGE_FOLLOWING_SAMPLE_SERIES_MISSING_FLOWRATE")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_INCOMPLETE_SAMPLE_INJECTION() As String
            Get
                Return ResourceManager.GetString("MESSAGE_INCOMPLETE_SAMPLE_INJECTION")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_INVALID_INIT_VALUE() As String
            Get
                Return ResourceManager.GetString("MESSAGE_INVALID_INIT_VALUE")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_MISSING_D() As String
            Get
                Return ResourceManager.GetString("MESSAGE_MISSING_D")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_MISSING_LIGAND() As String
            Get
                Return ResourceManager.GetString("MESSAGE_MISSING_LIGAND")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_MISSING_MW() As String
            Get
                Return ResourceManager.GetString("MESSAGE_MISSING_MW")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_MISSING_SAMPLE() As String
            Get
                Return ResourceManager.GetString("MESSAGE_MISSING_SAMPLE")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_MODEL_MISSING_START_VALUE() As String
            Get
                Return ResourceManager.GetString("MESSAGE_MODEL_MISSING_START_VALUE")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_NO() As String
            Get
                Return ResourceManager.GetString("MESSAGE_NO")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_NOT_ENOUGH_POINTS() As String
            Get
                Return ResourceManager.GetString("MESSAGE_NOT_ENOUGH_POINTS")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_NO_REF_SUB_DATA_EXIST() As String
            Get
                Return ResourceManager.GetString("MESSAGE_NO_REF_SUB_DATA_EXIST")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_RESULT_LOST() As String
            Get
                Return ResourceManager.GetString("MESSAGE_RESULT_LOST")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_TOO_MANY_PARAMETERS() As String
            Get
                Return ResourceManager.GetString("MESSAGE_TOO_MANY_PARAMETERS")
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_YES() As String
            Get
                Return ResourceManager.GetString("MESSAGE_YES")
            End Get
        End Property

        Friend ReadOnly Property MODEL_DEFAULT() As String
            Get
                Return ResourceManager.GetString("MODEL_DEFAULT")
            End Get
        End Property

        Friend ReadOnly Property TOOLTIP_FITTED() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_FITTED")
            End Get
        End Property

        Friend ReadOnly Property UNIT_CHI_SQUARE() As String
            Get
                Return ResourceManager.GetString("UNIT_CHI_SQUARE")
            End Get
        End Property

        Friend ReadOnly Property UNIT_CONCENTRATION() As String
            Get
                Return ResourceManager.GetString("UNIT_CONCENTRATION")
            End Get
        End Property

        Friend ReadOnly Property UNIT_DIFFUSION_CONSTANT() As String
            Get
                Return ResourceManager.GetString("UNIT_DIFFUSION_CONSTANT")
            End Get
        End Property

        Friend ReadOnly Property UNIT_FLOW() As String
            Get
                Return ResourceManager.GetString("UNIT_FLOW")
            End Get
        End Property

        Friend ReadOnly Property UNIT_INITIAL_RATE() As String
            Get
                Return ResourceManager.GetString("UNIT_INITIAL_RATE")
            End Get
        End Property

        Friend ReadOnly Property UNIT_MW() As String
            Get
                Return ResourceManager.GetString("UNIT_MW")
            End Get
        End Property

        Friend ReadOnly Property UNIT_TEMPERATURE() As String
            Get
                Return ResourceManager.GetString("UNIT_TEMPERATURE")
            End Get
        End Property

        Friend ReadOnly Property WINDOW_TITLE() As String
            Get
                Return ResourceManager.GetString("WINDOW_TITLE")
            End Get
        End Property

        Friend ReadOnly Property WIZARD_ALL_SAMPLE_SERIES() As String
            Get
                Return ResourceManager.GetString("WIZARD_ALL_SAMPLE_SERIES")
            End Get
        End Property

        Friend ReadOnly Property WIZARD_SINGLE_SAMPLE_SERIES() As String
            Get
                Return ResourceManager.GetString("WIZARD_SINGLE_SAMPLE_SERIES")
            End Get
        End Property

        Friend ReadOnly Property WIZARD_STEP1_TITLE() As String
            Get
                Return ResourceManager.GetString("WIZARD_STEP1_TITLE")
            End Get
        End Property

        Friend ReadOnly Property WIZARD_STEP3_TITLE() As String
            Get
                Return ResourceManager.GetString("WIZARD_STEP3_TITLE")
            End Get
        End Property

        Friend ReadOnly Property WIZARD_VIEW_SETTINGS() As String
            Get
                Return ResourceManager.GetString("WIZARD_VIEW_SETTINGS")
            End Get
        End Property

    End Module

End Namespace
