Public Module Constants
    ''' <summary>
    ''' Same character as BM_PARAM_SEPARATOR, code 59.
    ''' </summary>
    Public Const PARAMETER_SEPARATOR As Char = ";"c
    Public Const MAX_NO_CURVES_IN_FIT As Integer = 64 ' Maximum number of curves used in global fit 
    ' Note: due to limitation in SIC program, this value cannot be changed

#Region "Constants]"
    ''' <summary>
    ''' Filling the placeholder with this value makes the message read "1-6 characters".
    ''' </summary>
    Friend Const PRM_NAME_MAX_LENGTH As Integer = 6

    ''' <summary>
    ''' This placeholder appears in the name messages below and has to be replaced before they are
    ''' shown.
    ''' </summary>
    Friend Const EM_VARIABLE As String = "<VARIABLE>"

    Friend Const EM_PRM_NAME_MISSING As String = "Parameter name missing."
    Friend Const EM_PRM_NAME_TOO_LONG As String = "Parameter name too long. Enter a name using 1-<VARIABLE> characters."
    Friend Const EM_PRM_NAME_MUST_BEGIN_WITH_A_LETTER As String = "The name must begin with a letter."
    Friend Const EM_PRM_NAME_MUST_NOT_CONTAIN As String = "The name must not contain the character '<VARIABLE>'."
#End Region
End Module
