' Represents one chart window of a cycle and owns its four axes and its curve collection. It loads
' both from a result block or an evaluation storage and saves them to an evaluation storage.
Imports Solrato.Data.DataManagementBase

Public Class WindowItem
    Inherits WindowItemBase

#Region "Constructor"
    Friend Sub New(ByVal cycle As CycleItem, _
                   ByVal windowNumber As Integer)

        Me.New(cycle, windowNumber, "", "")
    End Sub

    Friend Sub New(ByVal cycle As CycleItem, _
                   ByVal windowNumber As Integer, _
                   ByVal sensorgramCaption As String, _
                   ByVal windowTitle As String)
        MyBase.New(cycle, windowNumber, sensorgramCaption, windowTitle)

        _curveItems = New CurveItemCollection
        ' Axes are created in the fixed order xaxis, xaxis2, yaxis, yaxis2, and OpenResultFile
        ' loads them in that array order before the curves.
        MyBase._axisArray = New AxisItem() {New AxisItem(Me, AxisItem.ChartAxisId.xaxis), _
                                            New AxisItem(Me, AxisItem.ChartAxisId.xaxis2), _
                                            New AxisItem(Me, AxisItem.ChartAxisId.yaxis), _
                                            New AxisItem(Me, AxisItem.ChartAxisId.yaxis2)}
    End Sub
#End Region

    Friend Sub OpenResultFile(ByVal resultBlockHandle As Integer, _
                              ByVal runIndex As Integer)
        Dim axis As AxisItem

        For Each axis In _axisArray
            axis.LoadFromResultFile(resultBlockHandle, runIndex)
        Next

        Me.Curves.OpenResultFile(Me, resultBlockHandle, runIndex)
    End Sub

    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        Me.Curves.SaveEvaluationFile(storageHandle)
        ' Writes the curves into the window's storage first, then the window's own Properties
        ' stream; the open methods read Properties first and then the curves.
        Util.SaveStream(storageHandle, "Properties", GetSaveStream)
    End Sub

    Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer)
        Dim stream As String

        stream = ""
        ' The LoadStream result is ignored, so when Properties is missing stream stays empty and
        ' ParseSaveStream receives an empty string.
        Util.LoadStream(storageHandle, "Properties", stream)
        ParseSaveStream(stream)

        Me.Curves.OpenEvaluationFile(Me, storageHandle)
    End Sub


    Friend Sub OpenEvaluationOldT100File(ByVal storageHandle As Integer)
        Dim stream As String

        stream = ""
        Util.LoadStream(storageHandle, "Properties", stream)
        ParseSaveStream(stream)

        ' Same as OpenEvaluationFile except that the curves are read with the old T100 loader.
        Me.Curves.OpenEvaluationOldT100File(Me, storageHandle)
    End Sub


#Region "Properties"
    Public ReadOnly Property Curves() As CurveItemCollection
        Get
            Return _curveItems
        End Get
    End Property
#End Region
End Class
