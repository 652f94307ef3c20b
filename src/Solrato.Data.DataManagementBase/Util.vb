''' <summary>
''' Truncates a string at its first null character: empty if the string starts with one, the text
''' before it otherwise, or unchanged when none occurs.
''' </summary>
Public Module Util
    Public Function Convert2BasicString(ByVal CString As String) As String
        Dim pntr As Integer

        pntr = InStr(CString, Chr(0))

        If pntr = 1 Then
            Convert2BasicString = ""
        ElseIf pntr > 1 Then
            Convert2BasicString = Left(CString, pntr - 1)
        Else
            Convert2BasicString = CString
        End If
    End Function
End Module
