' Holds a curve's keywords in the base class's _keywords store. Keywords come in from a result
' file, read one by one through Bdata2, and are written to and read from an evaluation storage
' stream. That stream is a "Version=1" line followed by one KeywordItem line per keyword. Clone,
' SetCurve and UpdateKeys work directly on the stored items to re-attach them or rebuild the
' store.
Imports System.IO

Imports Solrato.Data.DataManagementBase


''' <summary>
''' Represents a collection of keywords
''' </summary>
Public Class KeywordItemCollection
    Inherits KeywordItemCollectionBase

#Region "friend"

    ''' <summary>
    ''' Reads keyword indices 0, 1, 2 and so on until the call returns -66, which ends the loop
    ''' normally; any other negative result throws BDataException. Each call fills 128-character
    ''' buffers that start as null characters and go through Convert2BasicString, and each keyword
    ''' read this way gets type Undefined.
    ''' </summary>
    Friend Sub OpenResultFile(ByVal curve As CurveItem, ByVal resultBlockHandle As Integer, ByVal curveIndex As Integer)
        Dim keywordIndex As Integer = 0

        Do
            Dim key As String = New String(ControlChars.NullChar, 128)
            Dim value As String = New String(ControlChars.NullChar, 128)

            Dim moreKeywords As Integer
            moreKeywords = Bdata2.dRFLoadKeyword(resultBlockHandle, curveIndex, keywordIndex, key, key.Length, value, value.Length)

            If (moreKeywords < 0) Then
                If (moreKeywords = -66) Then Exit Do
                Throw New BDataException(moreKeywords, "dRFLoadKeyword")
            End If

            key = DataManagementBase.Util.Convert2BasicString(key)
            value = DataManagementBase.Util.Convert2BasicString(value)

            MyBase.Add(New KeywordItem(curve, key, value, KeywordType.Undefined))

            keywordIndex += 1
        Loop

    End Sub

    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        Dim str As New Text.StringBuilder
        For Each keyword As KeywordItem In Me
            If (str.Length > 0) Then str.Append(ControlChars.Lf)
            str.Append(keyword.GetSaveStream)
        Next

        ' The header is inserted after the loop so the separator test only sees keyword lines; the
        ' loader drops the first line whatever it contains.
        str.Insert(0, "Version=1" & ControlChars.Lf)

        'Save keywords in the stream
        Util.SaveStream(storageHandle, FileHandlingsConstants.STREAM_KEYWORDS, str.ToString)
    End Sub

    Friend Sub OpenEvaluationFile(ByVal curve As CurveItem, ByVal storageHandle As Integer)
        Dim stream As String = ""

        Util.LoadStream(storageHandle, FileHandlingsConstants.STREAM_KEYWORDS, stream)
        stream = stream.Substring(stream.IndexOf(ControlChars.Lf) + 1)

        For Each entry As String In stream.Split(ControlChars.Lf)
            ' Empty entries, such as the one left when only the header was saved, are skipped.
            If (entry.Length > 0) Then
                Dim keyword As New KeywordItem(curve)
                keyword.ParseSaveStream(entry)
                Me.Add(keyword)
            End If
        Next
    End Sub

    Friend Overloads Sub Remove(ByVal key As String)
        MyBase.Remove(key)
    End Sub

    Friend Overloads Sub Add(ByVal keyword As KeywordItem)
        MyBase.Add(keyword)
    End Sub

#End Region

#Region "Public"

    Default Public Overloads ReadOnly Property Item(ByVal keywordKey As String) As KeywordItem
        Get
            Return DirectCast(ItemNoException(keywordKey), KeywordItem)
        End Get
    End Property

#End Region

    Friend Sub SetCurve(ByVal curve As CurveItemBase)
        For Each keyword As KeywordItem In Me._keywords.Values
            keyword.SetCurve(curve)
        Next
    End Sub

    Public Function Clone(ByVal curve As CurveItemBase) As KeywordItemCollection
        Dim collection As New KeywordItemCollection

        ' Each item is cloned onto the given curve, so the new collection holds none of this
        ' collection's KeywordItem objects.
        For Each keyword As KeywordItem In Me._keywords.Values
            collection.Add(keyword.Clone(curve))
        Next

        Return collection
    End Function

    Friend ReadOnly Property Keys() As List(Of String)
        Get
            ' A new list on each call, so changing it leaves the collection untouched.
            Dim list As New List(Of String)

            For Each keyword As KeywordItem In Me._keywords.Values
                list.Add(keyword.Key)
            Next

            Return list
        End Get
    End Property

    Friend Sub UpdateKeys()
        ' Items are copied out before Clear empties the store, then re-added through Add so each
        ' is stored again in its current state, for example after SetKey changed its key.
        Dim items As New List(Of KeywordItem)

        For Each keyword As KeywordItem In Me._keywords.Values
            items.Add(keyword)
        Next

        Me._keywords.Clear()

        For Each item As KeywordItem In items
            Add(item)
        Next
    End Sub

End Class
