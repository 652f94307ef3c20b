''' <summary>
''' Gathers the fixed values shared by the solvent correction code. These are the column positions
''' and check-cell values of the result grid, the context menu item numbers, the user messages, and
''' the section, node and attribute names used in the result file. EM_VAR marks the place in a
''' message where a variable part goes, as in EM_AT_LEAST_ONE_CURVE. All members are Friend, so they
''' are visible only inside this assembly.
''' </summary>
Friend Module Constants

    '********
    '  Control contents
    '********

    ' Solvent correction result datatable
    Friend Const COL_SORT_TAG As Integer = 0 ' Used for sorting
    Friend Const COL_CURVE_TAG As Integer = 1 ' Used to identify curve for dblclick on cell
    ''' <summary>
    ''' The visible columns run from COL_CHECK through COL_Y0 as indices 1 to 6, so adding a column
    ''' means shifting each later index by one.
    ''' </summary>
    Friend Const COL_CHECK As Integer = 1
    Friend Const COL_FILE As Integer = 2
    Friend Const COL_CYCLE As Integer = 3
    Friend Const COL_CURVE As Integer = 4
    Friend Const COL_CHI2 As Integer = 5
    Friend Const COL_Y0 As Integer = 6

    ''' <summary>
    ''' The check state is stored in the grid as the text "1" or "0" rather than as a Boolean, so
    ''' comparisons must use these strings.
    ''' </summary>
    Friend Const GRID_CHECKED As String = "1"
    Friend Const GRID_NOT_CHECKED As String = "0"

    ''' <summary>
    ''' Menu item numbers 1 to 6 are distinct, including the separator, so each item can be told
    ''' apart by its number alone.
    ''' </summary>
    Friend Const INCLUDE_POINT_MENU_ITEM As Integer = 1
    Friend Const EXCLUDE_POINT_MENU_ITEM As Integer = 2
    Friend Const INCLUDE_CURVE_MENU_ITEM As Integer = 3
    Friend Const EXCLUDE_CURVE_MENU_ITEM As Integer = 4
    Friend Const SEPARATOR_MENU_ITEM As Integer = 5
    Friend Const SHOW_SENSORGRAMS_MENU_ITEM As Integer = 6


    '********
    ' Error messages
    '********
    ' Variable expression
    Friend Const EM_VAR As String = "<VAR>"

    ' Y0, extrapolation range and handling of sensorgrams outside range
    Friend Const EM_EXTRAPOLATION_RANGE As String = "Invalid extrapolation range. Expecting integer value in range 0-100000."

    ' Solvent correction cycles
    Friend Const EM_NO_SOLVENT_CORRECTION_CYCLES As String = "The result file does not contain any solvent correction cycles. Data cannot be corrected."
    ''' <summary>
    ''' Differs from the message above: solvent correction cycles exist, but none of them is
    ''' included.
    ''' </summary>
    Friend Const EM_NO_INCLUDED_SOLVENT_CORRECTION_CYCLES As String = "The result file does not contain any included solvent correction cycles. Data cannot be corrected."

    ' References
    Friend Const EM_NO_REFERENCE_SUBTRACTED_CURVES As String = "The result file does not contain any reference-subtracted sensorgrams. Data cannot be corrected."

    ' Report point range on sample and carry-over cycles
    Friend Const EM_AT_LEAST_ONE_CURVE As String = "At least one solvent correction curve must be included for <VAR>."
    ''' <summary>
    ''' Chr(13) and Chr(10) form a carriage return and line feed, which puts the second sentence on
    ''' its own line.
    ''' </summary>
    Friend Const EM_CANNOT_DISPLAY_REPORT_POINT_RANGE As String = "No report points with valid relative response were found during sample and carry-over injections." & _
        Chr(13) & Chr(10) & "Report point range cannot be displayed"

    ' Solvent correction results
    Friend Const EM_NO_CURVES_CREATED As String = "No solvent correction curves could be created. Data cannot be corrected."
    ''' <summary>
    ''' This text fixes the minimum at four included points per curve; keep it in step with the
    ''' limit used when a point is excluded.
    ''' </summary>
    Friend Const EM_NOT_POSSIBLE_TO_EXCLUDE As String = "Not possible to exclude this point - a solvent correction curve must have at least four included points."

    ' Removal of solvent correction
    Friend Const EM_REMOVE_SOLVENT_CORRECTION As String = "Removing the solvent correction will remove all corrected sensorgrams."

    '********
    ' Result file definitions
    '********
    ' Sections and nodes
    Friend Const SECTION_SOLVENT_CORRECTION As String = "SolventCorrection"
    ''' <summary>
    ''' These strings are the names looked up in the result file, so changing a value means that
    ''' files holding the old name no longer match.
    ''' </summary>
    Friend Const NODE_INCLUDED_CYCLES As String = "IncludedCycles"
    Friend Const NODE_EXTRAPOLATION_RANGE As String = "ExtrapolationRange"
    Friend Const SECTION_REFERENCES As String = "References"
    Friend Const SECTION_REFERENCE As String = "Reference"
    Friend Const ATTRIBUTE_CURVE_NAME As String = "CurveName"
    Friend Const NODE_REPORT_POINT_RANGE_VALID As String = "ReportPointRangeValid"
    Friend Const NODE_REPORT_POINT_RANGE_MIN As String = "ReportPointRangeMin"
    Friend Const NODE_REPORT_POINT_RANGE_MAX As String = "ReportPointRangeMax"
    Friend Const SECTION_CYCLES As String = "Cycles"
    Friend Const SECTION_CYCLE As String = "Cycle"
    Friend Const ATTRIBUTE_CYCLE_NAME As String = "CycleName"
    Friend Const SECTION_CURVES As String = "Curves"
    Friend Const SECTION_CURVE As String = "Curve"
    Friend Const NODE_INCLUDED As String = "Included"
    Friend Const NODE_SENSORGRAMS_OUTSIDE_RANGE As String = "SensorgramsOutsideRange"

    ' Separators
    Friend Const CYCLE_SEPARATOR As String = ";"
    ''' <summary>
    ''' Both separators are ";", so a list of cycles and a list of curve names are split in the same
    ''' way.
    ''' </summary>
    Friend Const CURVE_SEPARATOR As String = ";"

End Module
