' Collects check curve items so they can be found by subset index and cycle name, and so they can
' be linked to a chart or disposed together.
Option Strict On

Friend Class CheckKineticDataCurveList
    Inherits List(Of CheckKineticDataCurveItem)

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Function Item(ByVal subsetIndex As Integer, ByVal cycleName As String) As CheckKineticDataCurveItem
        For Each i As CheckKineticDataCurveItem In Me
            ' Returns the first match in list order, or Nothing if there is none.
            If i.SubsetIndex = subsetIndex And i.CycleName = cycleName Then Return i
        Next
        Return Nothing
    End Function

    Friend Sub LinkToChart(ByVal chart As KinChartControl, ByVal color As Color)
        For Each curveItem As CheckKineticDataCurveItem In Me
            curveItem.LinkToChart(chart, color)
        Next
    End Sub

    Friend Sub Dispose()
        ' Disposes each item but leaves it in the list.
        For Each curveItem As CheckKineticDataCurveItem In Me
            curveItem.Dispose()
        Next
    End Sub

End Class
