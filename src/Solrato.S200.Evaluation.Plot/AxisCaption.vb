''' <summary>
''' Label and unit of a plot axis, as PlotWindow sets them on the chart's axis titles.
''' </summary>
Friend Class AxisCaption
    Public Property Label As String
    Public Property Unit As String
End Class
