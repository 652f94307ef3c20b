' Holds the fixed values shared across the kinetics and affinity evaluation code. These cover
' default model names, cut-string separators, column numbers of an overview table, user-facing
' message texts, numeric limits and defaults, and the element and attribute names used for XML
' sections. Every value is a compile-time constant in one module, so it is copied into each place
' that uses it, and a change reaches callers only when they are recompiled. Messages use two
' placeholder styles: literal tokens such as <VAR>, and composite-format slots such as {0}. Each
' message must be filled using the style it contains.
Imports System.IO
Imports Solrato.XmlManagement
Imports Solrato.S200.Evaluation.Shared

Public Module Constants

#Region " Default Model "
    Friend Const DEFAULT_KINETICS_MODEL As String = "1:1 Binding"
    Friend Const DEFAULT_AFFINITY_MODEL As String = "Steady State Affinity"
    ''' <summary>
    ''' The screening defaults are aliases of the ordinary defaults, so renaming the kinetics or
    ''' affinity default also renames the matching screening default.
    ''' </summary>
    Friend Const DEFAULT_KINETIC_SCREEN_MODEL As String = DEFAULT_KINETICS_MODEL
    Friend Const DEFAULT_AFFINITY_SCREEN_MODEL As String = DEFAULT_AFFINITY_MODEL
#End Region

#Region "Kin Screening Protocol Constants"
    Friend Const CONC_SUFFIX As String = "CONC"
    Friend Const MW_SUFFIX As String = "MW"

    Friend Const CONC1_SUFFIX As String = "CONC1"
    Friend Const MW1_SUFFIX As String = "MW1"
    Friend Const CONC2_SUFFIX As String = "CONC2"
    Friend Const MW2_SUFFIX As String = "MW2"

#End Region

#Region " Cuts Constants "
    Friend Const TIME_BEFORE_INJECTION_START As Integer = 60
    Friend Const TIME_AFTER_DISSOCIATION_END As Integer = 0
#End Region

#Region " Cut Strings Constants "
    ''' <summary>
    ''' The three separators are distinct characters (';', tab and ':'), so a cut string can be
    ''' split on each one without the others interfering.
    ''' </summary>
    Friend Const CYCLE_SEPARATOR As Char = ";"c
    ''' <summary>
    ''' Keys.Tab is the Windows Forms key code 9, which ChrW turns into the tab character; this is
    ''' allowed in a Const because the argument is itself a constant.
    ''' </summary>
    Friend Const CUTSTRING_SEPARATOR As Char = Microsoft.VisualBasic.ChrW(Keys.Tab)
    Friend Const CUT_SEPARATOR As Char = ":"c
    ''' <summary>
    ''' Both bounds are negative and START is the lower one, so the pair spans the ten units from
    ''' -15 up to -5.
    ''' </summary>
    Friend Const Y_TRANSFORM_AVERAGING_START As Integer = -15
    Friend Const Y_TRANSFORM_AVERAGING_END As Integer = -5
#End Region

#Region " Colum Numbers in KaKdOverview Table Constants "
    ''' <summary>
    ''' Column numbers start at 1 and run 1 to 10 with no gaps or repeats; inserting a column means
    ''' renumbering every constant after it.
    ''' </summary>
    Friend Const COL_CHECK As Integer = 1
    Friend Const COL_SUBSET As Integer = 2
    Friend Const COL_FILE As Integer = 3
    Friend Const COL_CYCLE As Integer = 4
    Friend Const COL_CURVE As Integer = 5
    Friend Const COL_CONC As Integer = 6
    Friend Const COL_ASSAY_STEP As Integer = 7
    Friend Const COL_FLOW As Integer = 8
    Friend Const COL_ASS As Integer = 9
    Friend Const COL_DISS As Integer = 10
#End Region

#Region "Messages "
    ''' <summary>
    ''' Composite-format string filled with String.Format: String.Format(FITTING_SAMPLE_FORMAT, 3,
    ''' 12) gives "Fitting sample 3 of 12...".
    ''' </summary>
    Friend Const FITTING_SAMPLE_FORMAT As String = "Fitting sample {0} of {1}..."
    Friend Const ATTRIBUTE_MODEL_NAME As String = "ModelName"
    Friend Const ATTRIBUTE_MODEL_CLASS_NAME As String = "ClassName"

    Friend Const OTHER_BLANKS As String = "Blanks from other sample series"
    Friend Const EXCLUDED_INCREASE_FACTOR As Integer = 220
    Friend Const FILE_NUMBER_NOT_SUPPORTED As Integer = -1
    Friend Const IMAGE_FILE_COLUMN_NAME As String = "Image File"
#End Region

#Region " Error Messages "
    ''' <summary>
    ''' These are literal tokens embedded in messages, but the messages spell the token text out
    ''' instead of referring to these constants. Changing a token therefore means editing every
    ''' message that contains it, such as NO_CURVES_IN_SUBSET, EM_NO_RPTS_EXIST and
    ''' EM_AFFINITY_RPT_INVALID_WINDOW.
    ''' </summary>
    Friend Const EM_VARIABLE As String = "<VAR>"
    Friend Const EM_VARIABLE_1 As String = "<VAR1>"
    Friend Const EM_VARIABLE_2 As String = "<VAR2>"

    Friend Const EM_NO_SAMPLE_CYCLES_FOUND As String = "No sample cycles found."
    Friend Const EM_NO_SAMPLE_NAMES_FOUND As String = "No sample names found."
    Friend Const NO_CURVES_IN_SUBSET As String = "Subset <VAR> does not contain any curves."

    Friend Const EM_NO_CURVES_ONE_SUBSET As String = "The data set does not contain any curves with non-zero sample concentration."
    Friend Const EM_NO_CURVES_MANY_SUBSETS As String = "One or more data sets do not contain any curves with non-zero sample concentration."
    ''' <summary>
    ''' Starts with a space and carries a second sentence, so it completes both long messages below.
    ''' The one-subset form reads "The curve set does not contain any curves with non-zero sample
    ''' concentration. Any curves with zero sample concentration will be ...". It is Private and
    ''' used only by those two constants.
    ''' </summary>
    Private Const _EM_NO_CURVES_PART As String = " not contain any curves with non-zero sample concentration. " & _
                                                "Any curves with zero sample concentration will be available for blank subtraction of other curve sets."
    Friend Const EM_NO_CURVES_ONE_SUBSET_LONG As String = "The curve set does" & _EM_NO_CURVES_PART
    Friend Const EM_NO_CURVES_MANY_SUBSETS_LONG As String = "One or more subsets do" & _EM_NO_CURVES_PART

    Friend Const EM_FITS_WILL_DISAPPEAR As String = "If you make any changes to the data set or switch between" & vbCrLf & _
                                                    "kinetics and affinity evaluation, your current fits will be deleted." & vbCrLf & _
                                                    "Go back?"
    ''' <summary>
    ''' &lt;VAR&gt; follows "exist" directly with no space or period, so the inserted text must
    ''' supply its own spacing and ending punctuation.
    ''' </summary>
    Friend Const EM_NO_RPTS_EXIST As String = "No valid report points exist<VAR>"
    Friend Const EM_FIT_FPE As String = "Calculating fit failed due to a math error." & vbCrLf & _
                                        "Please check initial values for parameters."

    Friend Const EM_INVALID_NUMERICAL_VAL As String = "Please enter a numerical value."
    ''' <summary>
    ''' The inserted &lt;VAR&gt; text sits between a blank line and "No matching blanks were found."
    ''' with no break after it. The inserted list must therefore end with its own line break to keep
    ''' that sentence on a separate line.
    ''' </summary>
    Friend Const EM_BLANK_SUBTRACTION As String = "Blank subtraction was not performed for the follwing curves:" & _
                                                ControlChars.CrLf & ControlChars.CrLf & _
                                                "<VAR>" & _
                                                "No matching blanks were found." & _
                                                ControlChars.CrLf & ControlChars.CrLf & _
                                                "Proceed anyway?"
    Friend Const EM_2MANYPRMS As String = "There are too many parameters for kinetics evaluation."
    Friend Const EM_2MANYINJS As String = "The model does not support single-cycle kinetics."
    Friend Const EM_NO_PARAMETERS As String = "The model contains no parameters."
    Friend Const EM_ONLY_CONSTANT_PARAMETERS As String = "The model contains only constant parameters."
    ''' <summary>
    ''' &lt;VAR&gt; takes the maximum curve count, as the message text says.
    ''' </summary>
    Friend Const EM_2MANYCRVS As String = "The maximum number of curves for kinetics evaluation is <VAR>."
    Friend Const MSG_DELETE_FITTING As String = "Are you sure you want to delete this fitting?"
    Friend Const MSG_ABORT_REMAINING As String = "Do you want to abort remaining fits?"
    Friend Const CRV_MISSING_CONC As String = "No concentration exists."
    Friend Const CRV_INVALID_CONC As String = "The concentration keyword could not be interpreted as a numerical value."
    Friend Const CRV_CONC_MOLAR As String = "The concentration could not be converted to Molar."
    Friend Const CRV_INVALID_INJECTION As String = "The sample injection does not contain a complete dissociation."

    ''' <summary>
    ''' The two tokens mark the lower and upper ends of the allowed window range, in that order.
    ''' </summary>
    Friend Const EM_AFFINITY_RPT_INVALID_WINDOW As String = "Enter an integer window value between <VAR1> and <VAR2>."
    Friend Const EM_AFFINITY_RPT_INVALID_TIME As String = "The time must be a positive integer."
    Friend Const EM_PRM_NAME_MUST_BEGIN_WITH_A_LETTER As String = "The name must begin with a letter."
    Friend Const EM_PRM_NAME_MUST_NOT_CONTAIN As String = "The name must not contain the character '<VAR>'."
    Friend Const EM_NO_DATA_POINTS As String = "The curve '<VAR>' does not contain enough data points."
    Friend Const EM_NO_SAMPLES As String = "No samples are selected."
    Friend Const EM_FIT_ABORTED As String = "Fit aborted."
    Friend Const EM_METHOD_ABORT_REMAINING As String = "Remaining fits aborted."

    Friend Const EM_METHOD_NO_SAMPLES As String = "Failed to create Kinetics / Affinity evaluations." & vbCrLf & _
                                                   "No samples found."

    ''' <summary>
    ''' Unlike the general message above, the screening variant uses a {0} slot for the kind of
    ''' evaluation, so it is filled by composite formatting, not token replacement.
    ''' </summary>
    Friend Const EM_METHOD_NO_SAMPLES_SCREENING As String = "Failed to create {0} evaluation." & vbCrLf & _
                                                   "No samples found."

    Friend Const EM_INJECTION_STOP_ADJUSTMENT_REMOVED As String = "The previous adjustment of the injection end has been removed."
    Friend Const EM_INJECTION_STOP_ADJUSTMENT_INVALID As String = "The adjustment of the injection end cannot be applied " & _
                                                                  "since the injection length differs between different " & _
                                                                  "curves in the data set." & vbCrLf & vbCrLf & _
                                                                  "The adjustment of the injection end has been removed."

    ''' <summary>
    ''' {0} takes a count through composite formatting; the message ends in a yes/no question.
    ''' </summary>
    Friend Const EM_SCREENING_TOO_MANY_DATA_SETS As String = "The number of curve sets may exceed {0}." & vbCrLf & vbCrLf & _
                                                              "Evaluation of a large number of curve sets can cause performance deterioration " & _
                                                              "and out-of-memory error messages." & vbCrLf & vbCrLf & _
                                                              "Do you want to continue anyway?"

    Friend Const EM_SCREENING_NO_DATA_SETS As String = "There are no data sets available for the selected settings."

    Friend Const EM_SCREENING_EDIT_NO_DATA_SETS As String = "The evaluation cannot be edited since all curves used in the evaluation " & _
                                                            "have been excluded or removed."

    Friend Const EM_CONTROL_RMAX_MISSING As String = "Use the Fit Settings dialog to enter Control Rmax values for the " & _
                                                     "curve sets before performing a fit."


    ''' <summary>
    ''' {0} takes the evaluation name, which the text wraps in single quotes.
    ''' </summary>
    Friend Const EM_MODEL_NOT_AVAILABLE As String = "The '{0}' evaluation was created but the fitting model included " & _
                                                    "in the method is not available on this computer. Parameter settings " & _
                                                    "cannot be displayed or modified for the model."

#End Region

#Region " Adjustment Dialog Messages "

    ''' <summary>
    ''' Ends with a line break, so any text appended after it starts on a new line.
    ''' </summary>
    Friend Const BLANK_SUBTRACTION_FAILED As String = "Blank subtraction failed for the following curves:" & vbCrLf
    Friend Const NO_VALID_REPORT_POINTS As String = "No valid report points could be found."
    Friend Const NO_CURVES_INCLUDED As String = "No curves with non-zero conc are included."
    Friend Const REMOVE_SELECTED_DATA As String = "Remove selected data from the curves before closing?"
    Friend Const ADJUSTMENT_QUESTION As String = "Adjustments will apply to all series that use Control Rmax. " & vbCrLf & _
                                                 "Existing fits that use Control Rmax will be removed." & vbCrLf & _
                                                 "Do you want to continue?"
    Friend Const MODEL_NOT_AVAILABLE_RESULTS_MODE As String = "The user-defined fitting model assigned to the current curve set is not available on this computer."
    Friend Const MODEL_NOT_AVAILABLE_EDIT_MODE As String = "The user-defined fitting model assigned to the current curve set is not available on this computer. The default fitting model will be selected in the Fit Settings dialog."

#End Region

#Region " Limits "
    Friend Const EM_INVALID_INIT_VAL As String = "Invalid initial value"
    Friend Const MAX_SUBSETS As Integer = 5
    Friend Const MAX_CURVE_SETS As Integer = 1000
    Friend Const MAX_DIFF_START As Single = 0.75
    Friend Const MAX_DIFF_STOP As Single = 0.75
    Friend Const MAX_DIFF_DISSEND As Single = 2
#End Region

#Region " Parameter and Report Point Result Constants"
    Friend Const PARAMETER_NA As String = "N/A"
    ''' <summary>
    ''' The two parameter separators are Public and differ in type: the property separator is a
    ''' Char, the key separator a one-character String. This decides which String.Split overload
    ''' each one fits.
    ''' </summary>
    Public Const PARAMETER_PROPERTY_SEPARATOR As Char = "|"c
    ''' <summary>
    ''' Has the same text as CUT_SEPARATOR but is a separate constant, so changing one leaves the
    ''' other untouched.
    ''' </summary>
    Public Const PARAMETER_KEY_SEPARATOR As String = ":"
#End Region

#Region " Fit Constants "
    Friend Const FIT_ACCEPT As Double = 0.005
    Friend Const FIT_STEP_LENGTH As Integer = 1
    Friend Const FIT_MAX_TIME As Integer = -1
#End Region



#Region " KD Affinity report points constants "
    ''' <summary>
    ''' The default window of 5 lies inside the allowed range of 1 to 35 set by
    ''' AFFINITY_RPT_MIN_WINDOW and AFFINITY_RPT_MAX_WINDOW below.
    ''' </summary>
    Friend Const AFFINITY_RPT_WINDOW As Integer = 5
    Friend Const AFFINITY_RPT_POSITION As Integer = 4
    ''' <summary>
    ''' An enum member can be a Const because enum values are compile-time constants; the default
    ''' placement, before injection stop, matches the text in AFFINITY_RPT_BEFORE_STOP.
    ''' </summary>
    Friend Const AFFINITY_RPT_RELATIVE As EnumsAndHelp.RelativeToInjection = EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
    Friend Const AFFINITY_RPT_AFTER_START As String = "after injection start"
    Friend Const AFFINITY_RPT_BEFORE_STOP As String = "before injection stop"
    Friend Const AFFINITY_RPT_AFTER_STOP As String = "after injection stop"
    Friend Const AFFINITY_RPT_MIN_WINDOW As Integer = 1
    Friend Const AFFINITY_RPT_MAX_WINDOW As Integer = 35
#End Region

#Region " Strings "
    ''' <summary>
    ''' STRING_CONC has the same text as AFFINITY_VARIABLE and SECTION_REACTANT_CONC, but each is
    ''' its own constant and can change independently.
    ''' </summary>
    Public Const STRING_RU As String = "RU"
    Public Const STRING_MOLAR As String = "M"
    Public Const STRING_RESPONSE As String = "Response"
    Public Const STRING_CONC As String = "Conc"
    Public Const STRING_TIME As String = "Time"
    Public Const STRING_SECONDS As String = "s"
    Public Const STRING_DONE As String = "Done"
#End Region

#Region " MAPPING Strings "
    Friend Const MAPTO_NADA As String = ""
    ''' <summary>
    ''' The units in parentheses are part of each mapping text, so any string comparison against
    ''' these values must include them.
    ''' </summary>
    Friend Const MAPTO_INJECTION_START_TIME As String = "Injection start time (s)"
    Friend Const MAPTO_INJECTION_STOP_TIME As String = "Injection stop time (s)"
    Friend Const MAPTO_MOLAR_CONCENTRATION As String = "Concentration (M)"
    Friend Const MAPTO_MOLAR_CONCENTRATION2 As String = "Concentration 2 (M)"
    Friend Const MAPTO_MW As String = "Molecular weight (Da)"
    Friend Const MAPTO_MW2 As String = "Molecular weight 2 (Da)"
    Friend Const MAPTO_FLOW As String = "Flow (µl/min)"
    Friend Const MAPTO_KEYWORD As String = "Keyword"
#End Region
    ''' <summary>
    ''' Includes its unit suffix, so its text is "Rmax (RU)" and differs from SECTION_REACTANT_RMAX,
    ''' which is plain "Rmax".
    ''' </summary>
    Public Const REPORT_PARAMETER_RMAX As String = "Rmax (RU)"
    ''' <summary>
    ''' Friend despite the leading underscore, so it is visible throughout the assembly.
    ''' </summary>
    Friend Const _CHI2_DIGITS As Integer = 3

#Region "Kin/Aff Results XML node names"
    ''' <summary>
    ''' NODE_VERSION here and SECTION_VERSION further down share the text "Version" under different
    ''' names.
    ''' </summary>
    Friend Const NODE_VERSION As String = "Version"
    Friend Const NODE_LIGAND_NAME As String = "LigandName"
    Friend Const NODE_SAMPLE_NAME As String = "SampleName"
    Friend Const NODE_TEMPERATURE As String = "Temperature"
    Friend Const NODE_CURVE_NAME As String = "CurveName"
    Friend Const SECTION_FITS As String = "Fits"
    Friend Const CUT_SETTINGS_SECTION As String = "cutSettings"
#End Region

#Region " UserModels XML nodes "
    ''' <summary>
    ''' The names from here on are literal element and attribute texts, so editing a value changes
    ''' the text carried by any XML built or matched with it.
    ''' </summary>
    Friend Const USER_DEFINED_MODELS_FILE As String = "User.model"
    Friend Const SECTION_USER_DEFINED_MODELS As String = "UserDefinedModels"
    Friend Const SECTION_MODEL As String = "Model"

    Friend Const NODE_ONLY_IN_PLUS_PACKAGE As String = "OnlyInPlusPackage"
    Friend Const NODE_EXPRESSION As String = "Expression"
    Friend Const NODE_EXPRESSION_TYPE As String = "ExpressionType"
    Friend Const NODE_FORMULA As String = "Formula"
    Friend Const NODE_FORMULA_TYPE As String = "FormulaType"
    Friend Const NODE_VARIABLE As String = "Variable"
    Friend Const NODE_COMPONENTS As String = "Components"
    Friend Const NODE_COMPONENT As String = "Component"
    ''' <summary>
    ''' Several names share text: ATTRIBUTE_TYPE and ATTRIBUTE_REACTANT_TYPE both hold "Type", and
    ''' the reactant and artefact From/To constants hold the same "From" and "To". They can diverge
    ''' only because each is a separate constant.
    ''' </summary>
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
    ''' Independent-variable names: affinity formulas use "Conc" and kinetics formulas use "t".
    ''' </summary>
    Friend Const AFFINITY_VARIABLE As String = "Conc"
    Friend Const KINETICS_VARIABLE As String = "t"
#End Region

End Module
