''' <summary>
''' Gathers the shared constants of the kinetics and affinity evaluation: data set sheet column
''' indexes, separator characters for cycle, cut and parameter strings, user message templates,
''' fitting and affinity report-point settings, mapping labels, and the element and attribute names
''' of the user defined model XML. Message templates are built at compile time by joining literals,
''' CR/LF pairs and placeholder tokens, and callers replace tokens such as &lt;VAR&gt; with real
''' text before showing them. Most members are Friend and so visible only inside this assembly,
''' while the parameter separators, the STRING_ names and the Rmax report name are Public and can be
''' read from other assemblies.
''' </summary>
Public Module Constants

#Region " Public constants for layer and plug-in communication"

	'Mappings
	Friend Const CONC_SUFFIX As String = "CONC"
	Friend Const MW_SUFFIX As String = "MW"
	Friend Const CONC1_SUFFIX As String = "CONC1"
	Friend Const MW1_SUFFIX As String = "MW1"
	Friend Const CONC2_SUFFIX As String = "CONC2"
	Friend Const MW2_SUFFIX As String = "MW2"

#End Region

#Region "Private constants"

	Friend Const TIME_BEFORE_INJECTION_START = 60
	Friend Const TIME_AFTER_DISSOCIATION_END = 0

	''' <summary>
	''' The three separators are different characters, so a string can be split on one of them
	''' without cutting through fields that use another, for instance a tab-separated cut string
	''' whose pieces are each split again on the colon.
	''' </summary>
	Friend Const CYCLE_SEPARATOR As Char = ";"c
	Friend Const CUTSTRING_SEPARATOR As Char = vbTab
	Friend Const CUT_SEPARATOR As Char = ":"c

	''' <summary>
	''' The window's start, -15, lies below its end, -5, giving a span of 10 on the same scale.
	''' </summary>
	Friend Const Y_TRANSFORM_AVERAGING_START = -15
	Friend Const Y_TRANSFORM_AVERAGING_END = -5

	' Column identities (data set sheet).
	Friend Const COL_CHECK As Integer = 1
	''' <summary>
	''' Indexes start at 1 and run without gaps up to 12, so inserting a column means renumbering
	''' every later constant.
	''' </summary>
	Friend Const COL_SUBSET As Integer = 2
	Friend Const COL_FILE As Integer = 3
	Friend Const COL_CYCLE As Integer = 4
	Friend Const COL_SAMPLE As Integer = 5
	Friend Const COL_CURVE As Integer = 6
	Friend Const COL_CONC As Integer = 7
	Friend Const COL_ASSAY_STEP As Integer = 8
	Friend Const COL_FLOW As Integer = 9
	Friend Const COL_ASS As Integer = 10
	Friend Const COL_DISS As Integer = 11
	Friend Const COL_LIGAND As Integer = 12
	' Special selections.
	Friend Const OTHER_BLANKS As String = "Blanks from other sample series"

	Friend Const EXCLUDED_INCREASE_FACTOR As Integer = 220

#End Region

#Region "Exception messages"

	' Expression evaluation messages
	Friend Const EM_VARIABLE As String = "<VAR>"
	''' <summary>
	''' Two numbered tokens besides &lt;VAR&gt; let one message carry two independent values, as the
	''' invalid affinity window message does with its lower and upper limit.
	''' </summary>
	Friend Const EM_VARIABLE_1 As String = "<VAR1>"
	Friend Const EM_VARIABLE_2 As String = "<VAR2>"

	' Generic errors.
	Friend Const EM_NO_SAMPLE_CYCLES_FOUND As String = "No sample cycles found."
	Friend Const EM_NO_SAMPLE_NAMES_FOUND As String = "No sample names found."

	' Errors set by 'Curve'.
	Friend Const NO_CURVES_IN_SUBSET As String = "Subset " & EM_VARIABLE & " does not contain any curves."

	''' <summary>
	''' The one-subset and many-subsets wordings of the same problem are separate constants, so the
	''' caller picks the wording.
	''' </summary>
	Friend Const EM_NO_CURVES_ONE_SUBSET As String = "The data set does not contain any curves with non-zero sample concentration."

	Friend Const EM_NO_CURVES_MANY_SUBSETS As String = "One or more data sets do not contain any curves with non-zero sample concentration."

	''' <summary>
	''' Chr(13) &amp; Chr(10) inserts a carriage return and line feed, splitting this prompt over
	''' three lines.
	''' </summary>
	Friend Const EM_FITS_WILL_DISAPPEAR As String = "If you make any changes to the data set or switch between" & Chr(13) & Chr(10) & "kinetics and affinity evaluation, your current fits will be deleted." & Chr(13) & Chr(10) & "Go back?"

	''' <summary>
	''' The token follows the text with no space, so whatever replaces it must bring its own leading
	''' separator.
	''' </summary>
	Friend Const EM_NO_RPTS_EXIST As String = "No valid report points exist" & EM_VARIABLE

	Friend Const EM_FIT_FPE As String = "Calculating fit failed due to a math error." & Chr(13) & Chr(10) & "Please check initial values for parameters."

	Friend Const EM_INVALID_NUMERICAL_VAL As String = "Please enter a numerical value."

	''' <summary>
	''' The token sits right after a blank line and directly before the next sentence, so the
	''' substituted curve list must end with its own line break to keep that sentence on a separate
	''' line.
	''' </summary>
	Friend Const EM_BLANK_SUBTRACTION As String = "Blank subtraction was not performed for the follwing curves:" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & EM_VARIABLE & "No matching blanks were found." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Proceed anyway?"

	Friend Const EM_2MANYPRMS As String = "There are too many parameters for kinetics evaluation."
	Friend Const EM_2MANYCRVS As String = "The maximum number of curves for kinetics evaluation is " & EM_VARIABLE & "."

	Friend Const MSG_DELETE_FIT As String = "Are you sure you want to delete this fit?"

	' Invalid curve messages.
	Friend Const CRV_MISSING_CONC As String = "No concentration exists."
	Friend Const CRV_INVALID_CONC As String = "The concentration keyword could not be interpreted as a numerical value."
	Friend Const CRV_CONC_MOLAR As String = "The concentration could not be converted to Molar."
	Friend Const CRV_INVALID_INJECTION As String = "The sample injection does not contain a complete dissociation."

	' Errors set by the Affinity Report Points dialogue
	Friend Const EM_AFFINITY_RPT_INVALID_WINDOW As String = "Enter an integer window value between " & EM_VARIABLE_1 & " and " & EM_VARIABLE_2 & "."
	Friend Const EM_AFFINITY_RPT_INVALID_TIME As String = "The time must be a positive integer."

	' ModelEditor.
	Friend Const EM_PRM_NAME_MUST_BEGIN_WITH_A_LETTER As String = "The name must begin with a letter."
	''' <summary>
	''' The single quotes around the token are part of the constant, so the substituted character or
	''' curve name appears quoted.
	''' </summary>
	Friend Const EM_PRM_NAME_MUST_NOT_CONTAIN As String = "The name must not contain the character '" & EM_VARIABLE & "'."
	Friend Const EM_NO_DATA_POINTS As String = "The curve '" & EM_VARIABLE & "' does not contain enough data points."
	Friend Const EM_INVALID_INIT_VAL As String = "Invalid initial value"

#End Region

#Region "Other constants"

	Friend Const MAX_SUBSETS As Integer = 5

	Friend Const MAX_DIFF_START As Single = 0.75
	Friend Const MAX_DIFF_STOP As Single = 0.75
	Friend Const MAX_DIFF_DISSEND As Single = 2.0

	Friend Const PARAMETER_NA As String = "N/A"

	''' <summary>
	''' The property separator is a Char while the key separator is a one-character String; the key
	''' separator has the same colon as CUT_SEPARATOR, but changing one leaves the other unchanged.
	''' </summary>
	Public Const PARAMETER_PROPERTY_SEPARATOR As Char = "|"c
	Public Const PARAMETER_KEY_SEPARATOR As String = ":"

	Friend Const FIT_ACCEPT As Double = 0.005
	Friend Const FIT_STEP_LENGTH As Integer = 1
	Friend Const FIT_MAX_TIME As Integer = -1

	''' <summary>
	''' The default window of 5 lies inside the range 1 to 35 set by the minimum and maximum window
	''' constants below.
	''' </summary>
	Friend Const AFFINITY_RPT_WINDOW As Integer = 5
	Friend Const AFFINITY_RPT_POSITION As Integer = 4
	''' <summary>
	''' An enum-typed Const is allowed because enum members are compile-time constants; the default
	''' places the report point before injection stop.
	''' </summary>
	Friend Const AFFINITY_RPT_RELATIVE As EnumsAndHelp.RelativeToInjection = EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
	''' <summary>
	''' These three labels describe positions relative to the injection; AFFINITY_RPT_BEFORE_STOP is
	''' the one worded like the default above.
	''' </summary>
	Friend Const AFFINITY_RPT_AFTER_START As String = "after injection start"
	Friend Const AFFINITY_RPT_BEFORE_STOP As String = "before injection stop"
	Friend Const AFFINITY_RPT_AFTER_STOP As String = "after injection stop"
	Friend Const AFFINITY_RPT_MIN_WINDOW As Integer = 1
	Friend Const AFFINITY_RPT_MAX_WINDOW As Integer = 35

	'parameter names
	Public Const STRING_RU As String = "RU"
	Public Const STRING_MOLAR As String = "M"
	Public Const STRING_RESPONSE As String = "Response"
	Public Const STRING_CONC As String = "Conc"
	Public Const STRING_DONE As String = "Done"


	' Mapping strings
	Friend Const MAPTO_NADA As String = ""
	''' <summary>
	''' Each mapping label carries its unit in parentheses, such as (s), (M), (Da) and (µl/min).
	''' </summary>
	Friend Const MAPTO_INJECTION_START_TIME As String = "Injection start time (s)"
	Friend Const MAPTO_INJECTION_STOP_TIME As String = "Injection stop time (s)"
	Friend Const MAPTO_MOLAR_CONCENTRATION As String = "Concentration (M)"
	Friend Const MAPTO_MOLAR_CONCENTRATION2 As String = "Concentration 2 (M)"
	Friend Const MAPTO_MW As String = "Molecular weight (Da)"
	Friend Const MAPTO_MW2 As String = "Molecular weight 2 (Da)"
	Friend Const MAPTO_FLOW As String = "Flow (µl/min)"
	Friend Const MAPTO_KEYWORD As String = "Keyword"

	'Report parameters
	Public Const REPORT_PARAMETER_RMAX As String = "Rmax (RU)"

	' Used by KinEval when getting qc info information.
	Friend Const _CHI2_DIGITS As Integer = 3

#End Region

#Region "Constants used for user defined models"

	''' <summary>
	''' NODE_VERSION and SECTION_VERSION hold the same text, as do ATTRIBUTE_TYPE and
	''' ATTRIBUTE_REACTANT_TYPE and the From/To pairs of reactants and artefacts; each is still its
	''' own constant.
	''' </summary>
	Friend Const NODE_VERSION As String = "Version"
	Friend Const USER_DEFINED_MODELS_FILE As String = "User.model"
	Friend Const SECTION_USER_DEFINED_MODELS As String = "UserDefinedModels"
	Friend Const SECTION_MODEL As String = "Model"
	Friend Const NODE_ONLY_IN_PLUS_PACKAGE As String = "OnlyInPlusPackage"
	Friend Const NODE_EXPRESSION As String = "Expression"
	Friend Const NODE_EXPRESSION_TYPE As String = "ExpressionType"
	Friend Const NODE_VARIABLE As String = "Variable"
	Friend Const NODE_COMPONENTS As String = "Components"
	Friend Const NODE_COMPONENT As String = "Component"

	Friend Const ATTRIBUTE_NAME As String = "Name"
	Friend Const ATTRIBUTE_TYPE As String = "Type"
	Friend Const ATTRIBUTE_DEFINITION As String = "Definition"
	Friend Const ATTRIBUTE_EDIT_MODE As String = "EditMode"

	Friend Const SECTION_VERSION As String = "Version"
	Friend Const NODE_DESCRIPTION As String = "Description"

	Friend Const CONST_USER_DEFINED As String = "UserDefined"
	Friend Const CONST_PRE_DEFINED As String = "PreDefined"

	Friend Const SECTION_INTERACTIONS As String = "Interactions"
	Friend Const SECTION_INTERACTION As String = "Interaction"
	Friend Const SECTION_INTERACTION_R1 As String = "R1"
	Friend Const SECTION_INTERACTION_R2 As String = "R2"
	Friend Const SECTION_INTERACTION_R3 As String = "R3"
	Friend Const SECTION_INTERACTION_KA As String = "ka"
	Friend Const SECTION_INTERACTION_KD As String = "kd"

	Friend Const SECTION_REACTANTS As String = "Reactants"
	Friend Const SECTION_REACTANT As String = "Reactant"
	Friend Const ATTRIBUTE_REACTANT_TYPE As String = "Type"
	Friend Const SECTION_REACTANT_NAME As String = "Name"
	Friend Const SECTION_REACTANT_MW As String = "MW"
	Friend Const SECTION_REACTANT_CONC As String = "Conc"
	Friend Const SECTION_REACTANT_FROM As String = "From"
	Friend Const SECTION_REACTANT_TO As String = "To"
	Friend Const SECTION_REACTANT_MASS_TRANSFER As String = "MassTransfer"
	Friend Const SECTION_REACTANT_NUMBER_OF_BLOCKED_SITES As String = "NumberOfBlockedSites"
	Friend Const SECTION_REACTANT_RMAX As String = "Rmax"
	Friend Const SECTION_REACTANT_GENERATES_RESPONSE As String = "GeneratesResponse"

	Friend Const SECTION_ARTEFACTS As String = "Artefacts"
	Friend Const SECTION_ARTEFACTS_BULK1 As String = "Bulk1"
	Friend Const SECTION_ARTEFACTS_BULK2 As String = "Bulk2"
	Friend Const SECTION_ARTEFACTS_DRIFT As String = "Drift"
	Friend Const SECTION_ARTEFACT_ARTEFACT As String = "Artefact"
	Friend Const SECTION_ARTEFACT_FROM As String = "From"
	Friend Const SECTION_ARTEFACT_TO As String = "To"

	''' <summary>
	''' AFFINITY_VARIABLE has the same text as STRING_CONC and SECTION_REACTANT_CONC, while the
	''' kinetics counterpart is the single letter t.
	''' </summary>
	Friend Const AFFINITY_VARIABLE As String = "Conc"
	Friend Const KINETICS_VARIABLE As String = "t"

#End Region

End Module
