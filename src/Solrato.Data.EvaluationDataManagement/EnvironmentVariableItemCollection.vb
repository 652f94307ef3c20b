' Fills the environment variable set from a raw result file or from evaluation storage, and saves
' it back. One text form serves both: one item per line, separated by line feeds. Every load goes
' through ParseStream, and the key lookups report whether an entry exists.
Imports Solrato.Data.DataManagementBase
Imports Solrato.ApplicationFramework

Public Class EnvironmentVariableItemCollection
    Inherits EnvironmentVariableItemCollectionBase

#Region "Constructors"

    Friend Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Methods"

    Friend Sub OpenResultFile(ByVal resultBlockHandle As Integer)
        Dim ret As Integer
        Dim s As String = New String(Chr(0), 10240)
        ' Reads into a 10240-character buffer. The return is the text length or a negative error;
        ' -74 leaves the collection empty instead of failing.
        ret = bdata2.dRFGetDesc(resultBlockHandle, 9, s, s.Length)

        If ret < 0 Then
            If ret = -74 Then
                Exit Sub
            Else
                Throw New BDataException(ret, "dRFGetDesc")
            End If
        End If
        s = s.Substring(0, ret)
        ParseStream(s)
    End Sub

    Friend Sub SaveResultFile(ByVal storageHandle As Integer)
        Dim sBuilder As New System.Text.StringBuilder
        For Each item As EnvironmentVariableItem In _environmentVariables.Values
            ' A line feed goes only between items, so three items produce two separators, which
            ' ParseStream splits apart again.
            If sBuilder.Length > 0 Then sBuilder.Append(Chr(10))
            sBuilder.Append(item.GetSaveStream)
        Next
        Util.SaveStream(storageHandle, "Environment", sBuilder.ToString)
    End Sub

    Friend Sub OpenEvaluationOldT100File(ByVal storageHandle As Integer, ByVal fileStorageHandle As Integer)
        Dim stream As String = ""
        ' Reads from the file storage handle, not the evaluation storage handle; when LoadStream
        ' returns False nothing is parsed.
        If Util.LoadStream(fileStorageHandle, "Environment", stream) Then
            ParseStream(stream)
        End If
    End Sub

    Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer)
        Dim stream As String = ""
        If Util.LoadStream(storageHandle, "Environment", stream) Then
            ParseStream(stream)
        End If
    End Sub

    Private Sub ParseStream(ByVal stream As String)
        Dim il As EnvironmentVariableItem
        For Each item As String In stream.Split(Chr(10))
            ' Blank or whitespace-only lines are skipped, so an empty stream adds nothing.
            If item.Trim.Length > 0 Then
                il = New EnvironmentVariableItem
                il.ParseSaveStream(item)
                Add(il)
            End If
        Next
    End Sub

    Friend Function GetValue(ByVal key As EnvironmentVariableKeys, ByRef value As String) As Boolean
        Dim item As EnvironmentVariableItemBase = Me.ItemNoException(key)
        If item Is Nothing Then
            value = ""
            Return False
        Else
            value = item.Value
            Return True
        End If
    End Function

    Friend Function GetValue(ByVal key As EnvironmentVariableKeys, ByVal index As Integer, ByRef value As String) As Boolean
        ' The key's enum name is joined with the index, so index 2 looks up that name followed by
        ' "2".
        Dim curveKey As String = key.ToString & index.ToString
        Dim item As EnvironmentVariableItemBase = Me.ItemNoException(curveKey)
        If item Is Nothing Then
            value = ""
            Return False
        Else
            value = item.Value
            Return True
        End If
    End Function

#End Region

End Class
