' Changes evaluation data for a keyword table: concentration unit, curve keywords, cycle ASP and
' numerical keyword names. Each completed change marks the shared EvaluationDataManager dirty.
Imports Solrato.Data.DataManagementBase

Public Class KeywordTableDataModifier
    Inherits DataModifier

#Region "Constructors"

    Friend Sub New(ByVal data As EvaluationDataManager)
        MyBase.New(data)
    End Sub

#End Region

#Region "Methods"

    Public Sub SetConcentrationUnit(ByVal fileNumber As Integer, ByVal newConcUnit As String)
        ' Returns quietly, without marking dirty, when the file number is out of range or the file
        ' has no concentration unit tag.
        Dim dm As DataManagerItem = _data.DataManagers.Item(fileNumber)
        If dm Is Nothing Then Exit Sub
        Dim fileTag As FileTagItem = dm.FileTags.Item(FileTagType.ConcUnit)
        If fileTag Is Nothing Then Exit Sub

        fileTag.SetValue(newConcUnit)

        _data.MakeDirty()
    End Sub

    Public Sub AddKeyword(ByVal curve As CurveItem, _
                          ByVal key As String, _
                          ByVal value As String, _
                          ByVal type As KeywordType)
        Dim kw As New KeywordItem(curve, key, value, type)
        curve.KeyWords.Add(kw)
        _data.MakeDirty()
    End Sub

    Public Sub RemoveKeyword(ByVal curve As CurveItem, ByVal key As String)
        curve.KeyWords.Remove(key)
        _data.MakeDirty()
    End Sub

    Public Sub SetCycleASP(ByVal cycle As CycleItem, ByVal newCycleASP As CycleASP)
        cycle.SetCycleASP(newCycleASP)
        _data.MakeDirty()
    End Sub

    Public Sub SetNumericalKeywordNames(ByVal newNumericalKeywordNames As List(Of String))
        ' The names are handed to the data manager as a whole, not to a single file or curve.
        _data.SetNumericalKeywordNames(newNumericalKeywordNames)
        _data.MakeDirty()
    End Sub

#End Region

End Class
