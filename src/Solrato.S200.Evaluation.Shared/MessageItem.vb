''' <summary>
''' Accumulates distinct message lines separated by carriage return and line feed.
''' </summary>
Public Class MessageItem

    Private _message As String = ""

    Friend ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property

    Friend Sub AppendMessage(ByVal appendedMessage As String)
        If appendedMessage = "" Then
            Exit Sub
        End If
        If _message = "" Then
            _message = appendedMessage
        Else
            ' A substring check, so text already contained anywhere in the message is not appended
            ' again.
            If Not _message.Contains(appendedMessage) Then
                _message = _message & Chr(13) & Chr(10) & appendedMessage
            End If
        End If
    End Sub

    Friend Sub InsertMessage(ByVal insertedMessage As String)
        _message = insertedMessage + _message
    End Sub

End Class
