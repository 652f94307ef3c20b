''' <summary>
''' Holds a chart control that one fit's thumbnail is drawn on.
''' </summary>
Friend Class EmptyChart

    Friend ReadOnly Property Chart() As AxBchartLib.AxBchart
        Get
            Return Me._chart
        End Get
    End Property

End Class
