Imports Solrato.Data.DataManagementBase

'-----------------------------------------------------------------------
Public Class FileTagItem : Inherits FileTagItemBase
    Friend Sub New(ByVal fileTag As String)
        MyBase.New(fileTag)
    End Sub

    '-----------------------------------------------------------------------
    Friend ReadOnly Property Key() As String
        Get
            ' Key is the text before the first "=", so "Mode=Fast" gives "Mode"; a row with no "="
            ' has an empty key and can never be found by Item.
            If _value.IndexOf("=") >= 0 Then
                Return _value.Substring(0, _value.IndexOf("="))
            End If
            Return ""
        End Get
    End Property

    '-----------------------------------------------------------------------
    Friend ReadOnly Property Value() As String
        Get
            ' Value is everything after the first "=", so "A=b=c" gives "b=c"; a row with no "="
            ' returns the whole row.
            If _value.IndexOf("=") >= 0 Then
                Return _value.Substring(_value.IndexOf("=") + 1)
            End If
            Return _value
        End Get
    End Property

    '-----------------------------------------------------------------------
    Friend Function GetSaveStream() As String
        ' The raw row is written back unchanged, so saving reproduces what was parsed plus any
        ' SetValue edits.
        Return _value
    End Function

    '-----------------------------------------------------------------------
    Friend Sub SetValue(ByVal newValue As String)
        ' Keeps the key and its "=" and replaces the rest; the row must contain "=", since IndexOf
        ' returning -1 makes Substring throw ArgumentOutOfRangeException.
        _value = _value.Substring(0, _value.IndexOf("=")) & "=" & newValue
    End Sub
End Class

'-----------------------------------------------------------------------
Public Class FileTagItemCollection : Inherits FileTagItemCollectionBase
    Public Sub New()
    End Sub

    '-----------------------------------------------------------------------
    Public Function Item(ByVal type As FileTagType) As FileTagItem
        Dim tag As FileTagItem
        ' Linear, case-insensitive match of each Key against the enum member's name; with
        ' duplicate keys the first row wins, and Nothing is returned when none match.
        For Each tag In _fileTags
            If String.Compare(tag.Key, type.ToString, True) = 0 Then
                Return tag
            End If
        Next
        Return Nothing
    End Function

    '-----------------------------------------------------------------------
    Friend Sub OpenResultFile(ByVal resultBlockHandle As Integer)
        Dim ret As Integer
        Dim buffer As String
        ' A 10000-character buffer of null characters is handed over together with its length as
        ' the capacity.
        buffer = New String(Chr(0), 10000)
        ret = Bdata2.dRFGetDesc(resultBlockHandle, 8, buffer, buffer.Length)
        If ret < 0 Then
            ' Return code -74 ends the load quietly and leaves the tags as they are; any other
            ' negative code throws.
            If ret = -74 Then
                Exit Sub
            End If
            Throw New BDataException(ret, "dRFGetDesc")
        End If
        ' A non-negative return is used as the character count, trimming the unused padding.
        buffer = buffer.Substring(0, ret)
        ParseStream(buffer)
    End Sub

    '-----------------------------------------------------------------------
    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        Dim eventLogText As New Text.StringBuilder
        Dim eventLogItem As FileTagItem
        For Each eventLogItem In _FileTags
            ' Rows are joined with Chr(10) and no trailing separator, matching the split in
            ' ParseStream.
            If eventLogText.Length > 0 Then
                eventLogText.Append(Chr(10))
            End If
            eventLogText.Append(eventLogItem.GetSaveStream())
        Next

        Util.SaveStream(storageHandle, FileHandlingsConstants.STREAM_FILETAG, eventLogText.ToString)
    End Sub

    '-----------------------------------------------------------------------
    Friend Sub OpenEvaluationOldT100File(ByVal storageHandle As Integer, ByVal fileStorageHandle As Integer)
        Dim buffer As String = ""
        ' Only the stream under fileStorageHandle is read, and parsing happens only when
        ' LoadStream reports success.
        If Util.LoadStream(fileStorageHandle, FileHandlingsConstants.STREAM_FILETAG, buffer) Then
            ParseStream(buffer)
        End If
    End Sub

    '-----------------------------------------------------------------------
    Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer)
        Dim buffer As String = ""
        ' When LoadStream fails, nothing is parsed and the existing tags stay untouched.
        If Util.LoadStream(storageHandle, FileHandlingsConstants.STREAM_FILETAG, buffer) Then
            ParseStream(buffer)
        End If
    End Sub

    ''' <summary>
    ''' Appends to the existing tags without clearing them. Empty rows are skipped, so blank
    ''' lines create no tags.
    ''' </summary>
    Private Sub ParseStream(ByVal stream As String)
        Dim streamRow As String
        ' Splitting "A" & Chr(10) & Chr(10) & "B" yields three rows, but the empty middle row is
        ' dropped, leaving two tags.
        For Each streamRow In stream.Split(Chr(10))
            If streamRow.Length > 0 Then
                _fileTags.Add(New FileTagItem(streamRow))
            End If
        Next
    End Sub

End Class
