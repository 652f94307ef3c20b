''' <summary>
''' Keyword names, XML node and section names, and tooltip delay values used across the evaluation.
''' SamplePointItem compares the two concentration keywords, upper-cased, against the end of each
''' cycle keyword key, so any key with that ending matches.
''' </summary>
Friend Module Constants

    Friend Const KEYWORD_CONCA_VARIABLE As String = "ConcA-variable"
    Friend Const KEYWORD_CONCB_CALIBRATION As String = "ConcB-calibration"
    Friend Const KEYWORD_CONCB_FIX As String = "ConcB-fix"
    Friend Const RELATIVE_RESPONSE As String = "Relative response"

    Friend Const FILE_AND_CYCLE_NUMBER_XML_NODE As String = "FileAndCycleNumber"
    Friend Const SAMPLE_CURVE_XML_NODE As String = "SampleCurve"
    Friend Const SAMPLE_CONCB_XML_NODE As String = "ConstantConcentrationB"
    Friend Const INCLUDED_POINTS_XML_SECTION As String = "IncludedPoints"
    Friend Const EXCLUDED_POINTS_XML_SECTION As String = "ExcludedPoints"

    Friend Const TOOLTIP_AUTO_POP_DELAY As Integer = 5000
    Friend Const TOOLTIP_INITIAL_DELAY As Integer = 1000
    Friend Const TOOLTIP_RESHOW_DELAY As Integer = 500


End Module
