' Validates a parameter name, returning False with a message in errorMessage at the first rule
' broken.
Option Strict On

Imports System.Reflection


Public Module Util
    
    
    ''' <summary>
    ''' Rules in order: not empty, at most PRM_NAME_MAX_LENGTH characters, a leading letter, then
    ''' only letters, digits or '_'. "k_1" passes and "1k" fails. The length limit or the offending
    ''' character replaces EM_VARIABLE in the message.
    ''' </summary>
    Public Function VerifyParameterName(ByVal parameterName As String, ByRef errorMessage As String) As Boolean
        If ((String.IsNullOrEmpty(parameterName)) _
                    OrElse (parameterName.Length = 0)) Then
            errorMessage = EM_PRM_NAME_MISSING
            Return False
        ElseIf (parameterName.Length > PRM_NAME_MAX_LENGTH) Then
            errorMessage = EM_PRM_NAME_TOO_LONG.Replace(EM_VARIABLE, PRM_NAME_MAX_LENGTH.ToString)
            Return False
        ElseIf (Not(Char.IsLetter(parameterName.Chars(0)))) Then
            errorMessage = EM_PRM_NAME_MUST_BEGIN_WITH_A_LETTER
            Return False
        Else
            Dim c As Char
            For Each c In parameterName.ToCharArray
                If (Not (Char.IsLetterOrDigit(c) Or (c = "_"c))) Then
                    errorMessage = EM_PRM_NAME_MUST_NOT_CONTAIN.Replace(EM_VARIABLE, c)
                    Return False
                End If
            Next c
            Return True
        End If
    End Function
End Module
