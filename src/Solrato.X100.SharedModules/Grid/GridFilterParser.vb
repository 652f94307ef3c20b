Namespace Grid

    ''' <summary>
    ''' How much of a saved row filter GridDataBoundWrapper.ApplyFilter could apply.
    ''' </summary>
    Public Enum FilterStatus
        APPLIED
        PARTIALLY_APPLIED
    End Enum

    ''' <summary>
    ''' Reads the row filter of a filter bar: terms "[Column] = 'value'" joined by " and ".
    ''' </summary>
    Public NotInheritable Class GridFilterParser

        ''' <summary>
        ''' The terms of the filter, outside quotes and brackets split at " and ".
        ''' </summary>
        Public Shared Function SplitRowFilter(ByVal rowFilter As String) As String()
            Dim terms As New List(Of String)
            Dim inQuote As Boolean = False
            Dim inBracket As Boolean = False
            Dim start As Integer = 0
            Dim i As Integer = 0
            Do While i < rowFilter.Length
                Dim c As Char = rowFilter(i)
                If c = "'"c AndAlso Not inBracket Then
                    inQuote = Not inQuote
                ElseIf c = "["c AndAlso Not inQuote Then
                    inBracket = True
                ElseIf c = "]"c AndAlso Not inQuote Then
                    inBracket = False
                ElseIf Not inQuote AndAlso Not inBracket AndAlso String.Compare(rowFilter, i, " and ", 0, 5, True) = 0 Then
                    terms.Add(rowFilter.Substring(start, i - start).Trim)
                    i += 5
                    start = i
                    Continue Do
                End If
                i += 1
            Loop
            If rowFilter.Substring(start).Trim.Length > 0 Then terms.Add(rowFilter.Substring(start).Trim)
            Return terms.ToArray
        End Function

        ''' <summary>
        ''' Column and value of each term: "[Cycle] = '3'" gives ("Cycle", "3"); a term with
        ''' another operator keeps it, "[Time] &gt; 5" gives ("Time", "&gt; 5").
        ''' </summary>
        Public Shared Function ParseRowFilter(ByVal rowFilter As String) As KeyValuePair(Of String, String)()
            Dim result As New List(Of KeyValuePair(Of String, String))
            For Each term As String In SplitRowFilter(rowFilter)
                Dim column As String = term
                Dim condition As String = ""
                If term.StartsWith("[") AndAlso term.IndexOf("]"c) > 0 Then
                    column = term.Substring(1, term.IndexOf("]"c) - 1)
                    condition = term.Substring(term.IndexOf("]"c) + 1).Trim
                End If
                If condition.StartsWith("=") Then
                    condition = condition.Substring(1).Trim
                    If condition.Length >= 2 AndAlso condition.StartsWith("'") AndAlso condition.EndsWith("'") Then
                        condition = condition.Substring(1, condition.Length - 2).Replace("''", "'")
                    End If
                End If
                result.Add(New KeyValuePair(Of String, String)(column, condition))
            Next
            Return result.ToArray
        End Function

    End Class

End Namespace
