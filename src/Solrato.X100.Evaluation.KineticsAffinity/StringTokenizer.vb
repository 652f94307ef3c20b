''' <summary>
''' Hands out the parts of a text between delimiter characters one at a time. Empty parts are
''' skipped; with returnDelimiters each delimiter is handed out as a token of its own.
''' </summary>
Friend Class StringTokenizer

    Private _tokens As New List(Of String)
    Private _index As Integer = 0

    Friend Sub New(ByVal text As String, ByVal delimiters As Char(), ByVal returnDelimiters As Boolean)
        Dim start As Integer = 0
        If text Is Nothing Then text = ""
        For i As Integer = 0 To text.Length
            If i = text.Length OrElse Array.IndexOf(delimiters, text(i)) >= 0 Then
                If i > start Then _tokens.Add(text.Substring(start, i - start))
                If i < text.Length AndAlso returnDelimiters Then _tokens.Add(text(i).ToString)
                start = i + 1
            End If
        Next
    End Sub

    Friend Function HasMoreTokens() As Boolean
        Return _index < _tokens.Count
    End Function

    Friend Function GetNextToken() As String
        _index += 1
        Return _tokens(_index - 1)
    End Function

End Class
