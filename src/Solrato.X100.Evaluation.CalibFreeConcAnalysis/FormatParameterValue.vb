' Provides an extension on Double that turns a parameter value into display text according to its
' PrmFormat, using a fixed precision per format.
Imports Solrato.X100.SharedModules
Imports Solrato.ExceptionManagement

Module FormatParameterValue

#Region "Constants"

    Private Const _FORMAT_SIGNIFICANT_USER As String = "G4"

#End Region

#Region "Friend Methods"

    'Format prm value according parameter format type
    <System.Runtime.CompilerServices.Extension()> _
    Friend Function FormatParameterValue(ByVal value As Double, ByVal format As EnumsAndHelp.PrmFormat) As String
        Select Case format
            Case EnumsAndHelp.PrmFormat.Fitted
                Return NumberFormatter.FormatToSignificantDigits(value, 4, Nothing)
            Case EnumsAndHelp.PrmFormat.Response
                Return NumberFormatter.FormatDecimals(value, 1, Nothing)
            Case EnumsAndHelp.PrmFormat.StdErr
                Return NumberFormatter.FormatToSignificantDigits(value, 2, Nothing)
            Case EnumsAndHelp.PrmFormat.Time
                Return NumberFormatter.FormatDecimals(value, 1, Nothing)
            Case EnumsAndHelp.PrmFormat.User
                ' Standard "G4" format uses the current culture and switches to scientific
                ' notation for large exponents; for example, 12345.6 becomes "1.235E+04".
                Return value.ToString(_FORMAT_SIGNIFICANT_USER)
            Case EnumsAndHelp.PrmFormat.Unknown
                Return NumberFormatter.FormatToSignificantDigits(value, 4, Nothing)
            Case Else
                ' EnumsAndHelp.PrmFormat.Plain, up to now
                Return Nothing
        End Select
    End Function

#End Region


End Module
