' Builds the spot items of a chip as a flow-cell by spot grid, either filled from a result block
' or created empty and then filled from a saved stream by the base class.
Imports Solrato.Data.DataManagementBase

Public Class SpotInformationItemCollection
    Inherits SpotInformationItemCollectionBase

#Region "Constructor"
    Friend Sub New(ByVal chipInfo As Data.DataManagementBase.ChipInformationBase)
        MyBase.New(chipInfo)
    End Sub
#End Region

    Friend Sub ResultFileOpen(ByVal resultBlockHandle As Integer, _
                              ByVal numberOfFlowCells As Integer, _
                              ByVal numberOfSpotsPerFlowCell As Integer)
        Dim s As SpotInformationItem
        Dim flowCell As Integer
        Dim spotNumber As Integer

        ' Items are added in flow-cell-major order: with 2 flow cells of 3 spots they come as
        ' (1,1), (1,2), (1,3), (2,1), (2,2), (2,3). The flag is True only with 2 or more spots per
        ' flow cell, and a count of zero adds nothing.
        For flowCell = 1 To numberOfFlowCells
            For spotNumber = 1 To numberOfSpotsPerFlowCell
                s = New SpotInformationItem(Me.ChipInformation, flowCell, spotNumber, (numberOfSpotsPerFlowCell > 1))
                s.ResultFileOpen(resultBlockHandle)
                MyBase.Add(s)
            Next
        Next
    End Sub

    Friend Function GetSaveStream() As String
        Return MyBase.GetSaveStream(False)
    End Function

    Friend Sub ParseSaveStream(ByVal stream As String, _
                               ByVal numberOfFlowCells As Integer, _
                               ByVal numberOfSpotsPerFlowCell As Integer)

        Dim flowCell As Integer
        Dim spotNumber As Integer

        ' Creates the same grid, in the same order ResultFileOpen uses, before
        ' MyBase.ParseSaveStream runs on the stream.
        For flowCell = 1 To numberOfFlowCells
            For spotNumber = 1 To numberOfSpotsPerFlowCell
                Add(New SpotInformationItem(Me.ChipInformation, flowCell, spotNumber, (numberOfSpotsPerFlowCell > 1)))
            Next
        Next
        MyBase.ParseSaveStream(stream)
    End Sub

    Public Function ChipInformation() As ChipInformation
        Return _chipInformation
    End Function
End Class
