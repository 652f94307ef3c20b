' Maps ParameterFit values to display strings and back: Fixed, FitLocal and FitGlobal become
' "Constant", "Fit local" and "Fit global". Any other enum value, or any string other than those
' three, throws ArgumentException, so the two functions invert each other.
Imports Solrato.Math.Expression
Imports Solrato.Math.ModelFit
Imports Solrato.XmlManagement

Public Module ParameterFitTranslation

    Private Const _FIT_CONSTANT As String = "Constant"
    Private Const _FIT_LOCAL As String = "Fit local"
    Private Const _FIT_GLOBAL As String = "Fit global"

    Public Function FitToString(ByVal fit As ParameterFit) As String
        Select Case fit
            Case ParameterFit.Fixed
                Return _FIT_CONSTANT

            Case ParameterFit.FitLocal
                Return _FIT_LOCAL

            Case ParameterFit.FitGlobal
                Return _FIT_GLOBAL

            Case Else
                Throw New ArgumentException
        End Select
    End Function

    ''' <summary>
    ''' The whole string must match one of the constants; nothing is trimmed, so " Constant" throws.
    ''' </summary>
    Public Function StringToFit(ByVal fit As String) As ParameterFit
        Select Case fit
            Case _FIT_CONSTANT
                Return ParameterFit.Fixed

            Case _FIT_LOCAL
                Return ParameterFit.FitLocal

            Case _FIT_GLOBAL
                Return ParameterFit.FitGlobal

            Case Else
                Throw New ArgumentException
        End Select
    End Function
End Module
