''' <summary>
''' A ResultPlot marked as the CleanScreen plot type whose settings form is a
''' CleanScreenSettingsForm.
''' </summary>
Public Class CleanScreen
    Inherits ResultPlot

    Public Sub New()
        Me.EvaluationPlotType = EvaluationPlotType.CleanScreen
    End Sub

#Region " private methods "

    Protected Overrides Function CreatePlotSettingsForm() As IPlotSettingsForm
        Return New CleanScreenSettingsForm()
    End Function

#End Region

End Class
