Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.Plot

' A cycle purpose is shown by its own name, not by another name the code gives the same value (Sample cycles are
' also SampleCycle, MultipleRmax, ...): the QC plot made with Evaluation > Add on two sample cycles.
Public Class CyclePurposeNameTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    <Fact>
    Public Sub QCPlotLabelsTheCyclePurposeSample()
        Dim label As String = Nothing
        S200ItemTestRunner.Run(S200ItemTestRunner.MakeResultFile(_folder),
                               Sub(manager, main)
                                   manager.CreateEvaluationItem(main, "Plot")
                                   Dim window = main.MdiChildren.Single()
                                   label = DirectCast(window.Controls.Find("_cycleTypesItemPreviousNext", True).Single(), Solrato.S200.Evaluation.Shared.ItemPreviousNext).Text
                                   window.Dispose()
                               End Sub,
                               Function(dialog)
                                   If TypeOf dialog Is IPlotSettingsForm OrElse dialog.Name = "PlotWindow" Then
                                       Dim ok = dialog.Controls.Find("_okButton", True).OfType(Of Button)().First()
                                       dialog.BeginInvoke(New Action(AddressOf ok.PerformClick))
                                       Return True
                                   End If
                                   Return False
                               End Function)
        Assert.EndsWith(": Sample", label)
    End Sub

End Class
