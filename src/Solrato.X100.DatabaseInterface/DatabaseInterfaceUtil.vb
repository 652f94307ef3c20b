Module DatabaseInterfaceUtil

    ''' <summary>
    ''' True gives 1 and False gives 0.
    ''' </summary>
    Friend Function BoolToLong(ByVal bool As Boolean) As Long
        Dim result As Long = 0

        If Not bool = False Then
            result = 1
        End If

        Return result
    End Function

    ''' <summary>
    ''' Only the last match is removed, and an absent match leaves the builder unchanged. For
    ''' example, "a, b, " with ", " becomes "a, b".
    ''' </summary>
    Friend Sub RemoveLastOccurensInstringbuilder(ByRef myStringBuilder As System.Text.StringBuilder, ByVal stringToRemove As String)
        Dim startIndexLastOccurens As Integer = -1
        startIndexLastOccurens = myStringBuilder.ToString.LastIndexOf(stringToRemove)

        If (startIndexLastOccurens <> -1) Then
            myStringBuilder.Remove(startIndexLastOccurens, stringToRemove.Length)
        End If
    End Sub

    ''' <summary>
    ''' Returns a date set to the end of the day given.
    ''' </summary>
    ''' <param name="inDate">The date to be adjusted.</param>
    ''' <returns>Returns a Date representing the same date as the input but with 23:59:59</returns>
    Public Function EndOFDay(ByVal inDate As Date) As Date
        ' The offsets are added to the time already present, so the input is expected at
        ' midnight: 00:00 becomes 23:59:59 of the same day.
        Try
            inDate = inDate.AddHours(23)
            inDate = inDate.AddMinutes(59)
            inDate = inDate.AddSeconds(59)
        Catch ex As Exception
            ' Near Date.MaxValue an Add call throws. The date is then returned with only the
            ' steps that succeeded.
            Return inDate
        End Try

        Return inDate
    End Function

End Module
