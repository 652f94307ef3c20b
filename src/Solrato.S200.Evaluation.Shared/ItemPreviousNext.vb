''' <summary>
''' The S200 names of the item previous/next control and its select box, which 015 (X100 Evaluation.Shared) holds.
''' </summary>
Public Class ItemPreviousNext
    Inherits Solrato.X100.Evaluation.Shared.ItemPreviousNext
End Class

Public Class ItemPreviousNextSelectBox
    Inherits Solrato.X100.Evaluation.Shared.ItemPreviousNextSelectBox

    Public Sub New(ByVal uniqueColumn As Integer, Optional ByVal additionalUniqueColumn As Integer = 0)
        MyBase.New(uniqueColumn, additionalUniqueColumn)
    End Sub
End Class
