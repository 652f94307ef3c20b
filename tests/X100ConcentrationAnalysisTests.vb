Imports System.Text
Imports System.Windows.Forms
Imports Solrato.X100.Evaluation.EvaluationManagement

' The X100 Concentration Analysis item (022), run through 010's manager by X100ItemTestRunner.
Public Class X100ConcentrationAnalysisTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' The known 4-parameter calibration: Rhi=200, Rlo=5, A1=10, A2=1.2 (RU against nM).
    Private Shared Function Response(concentration As Double) As Double
        Return 200 - 195 / (1 + (concentration / 10) ^ 1.2)
    End Function

    ' One cycle of flow cell 2 whose report point Binding reads response over the Baseline, with the sample
    ' keywords of the X100 control software (purpose, assay step, name, concentration, dilution).
    Private Shared Function Cycle(number As Integer, purpose As String, name As String, concentration As Double, dilution As Double, response As Double) As String
        Dim invariant = Globalization.CultureInfo.InvariantCulture
        Return String.Join(vbLf, "cycle " & number, "event 10 33 iSample 1;F30", "event 20 34 F30", "run 1 Cycle: " & number,
            "curve Sensorgram Fc=2", "keyword AssayStepPurpose = " & purpose, "keyword AssayStep = " & purpose,
            "keyword Sample_1_Sample = " & name, "keyword Sample_1_Conc# = " & concentration.ToString(invariant),
            "keyword Sample_1_Dilution# = " & dilution.ToString(invariant), "rpoint 5 2 1 Baseline", "rpoint 25 2 0 Binding",
            "data", "0 100", "5 100", "25 " & (100 + response).ToString(invariant), "30 100", "end") & vbLf
    End Function

    ' Calibration cycles 1-8 at 0.5 to 100 nM, then sample S1 measured at 4 nM after a 5-fold dilution and
    ' sample S2 at 30 nM undiluted, then the cycles in more.
    Private Function MakeResultFile(Optional more As String = "") As String
        Dim text As New StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoX100" & vbLf & "env ProcessingUnit=SolratoX100" & vbLf & "filetag ConcUnit=nM" & vbLf)
        Dim calibration = {0.5, 1, 2, 5, 10, 20, 50, 100}
        For i = 0 To calibration.Length - 1
            text.Append(Cycle(i + 1, "Calibration", "Cal", calibration(i), 1, Response(calibration(i))))
        Next
        text.Append(Cycle(9, "Sample", "S1", 0, 5, Response(4)))
        text.Append(Cycle(10, "Sample", "S2", 0, 1, Response(30)))
        text.Append(more)
        Return X100ItemTestRunner.MakeResultFile(_folder, text.ToString())
    End Function

    ' Concentration Analysis, created with its dialog's defaults (Binding on Fc=2, relative response, 4-parameter
    ' fit) and finished, fits the calibration cycles and back-calculates the samples: S1 reads 4 nM and,
    ' diluted 5-fold, is 20 nM; S2 is 30 nM.
    <Fact>
    Public Sub SampleConcentrationsFromFourParameterCalibrationWithDilution()
        Dim finish = Function(dialog As Form)
                         If dialog.GetType().Name <> "ConcentrationAnalysisForm" Then Return False
                         DirectCast(dialog.Controls.Find("_finishButton", True).Single(), Button).PerformClick()
                         Return True
                     End Function
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(),
            Sub(manager, main)
                Assert.NotNull(manager.CreateEvaluationItem(main, "ConcentrationAnalysis"))
                Dim window As Form = Assert.Single(main.MdiChildren)
                Dim grid = DirectCast(window.Controls.Find("_sampleGrid", True).Single(), Syncfusion.Windows.Forms.Grid.GridControl)
                ' Per sample: its cycle row (sample id, dilution factor, calculated concentration), then its average.
                Dim rows = Enumerable.Range(1, grid.RowCount).Select(Function(r) Enumerable.Range(3, 4).Select(Function(c) grid(r, c).Text).ToArray()).Where(Function(r) r(0) <> "").ToArray()
                Assert.Equal({"S1", "S2"}, rows.Select(Function(r) r(0)).ToArray())
                Assert.Equal({"5", "1"}, rows.Select(Function(r) r(1)).ToArray())
                Assert.Equal(20.0, CDbl(rows(0)(3)), 2)
                Assert.Equal(30.0, CDbl(rows(1)(3)), 2)
            End Sub, finish)
        Assert.Empty(dialogs)
    End Sub

    ' A sample with no response (a blank) is evaluated at its own response of 0 RU, below the calibration's lowest
    ' response of 5 RU, so it has no calculated concentration; it does not take the 30 nM of the sample before it.
    <Fact>
    Public Sub SampleWithNoResponseHasNoCalculatedConcentration()
        Dim finish = Function(dialog As Form)
                         If dialog.GetType().Name <> "ConcentrationAnalysisForm" Then Return False
                         DirectCast(dialog.Controls.Find("_finishButton", True).Single(), Button).PerformClick()
                         Return True
                     End Function
        Dim calculated As String() = Nothing
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(Cycle(11, "Sample", "S3", 0, 1, 0)),
            Sub(manager, main)
                Assert.NotNull(manager.CreateEvaluationItem(main, "ConcentrationAnalysis"))
                Dim grid = DirectCast(Assert.Single(main.MdiChildren).Controls.Find("_sampleGrid", True).Single(), Syncfusion.Windows.Forms.Grid.GridControl)
                calculated = Enumerable.Range(1, grid.RowCount).Where(Function(r) grid(r, 3).Text = "S3").Select(Function(r) grid(r, 6).Text).ToArray()
            End Sub, finish)
        Assert.Empty(dialogs)
        Assert.Equal({"N/A"}, calculated)
    End Sub

    ' Edit opens the setup dialog on the item's calibration: its table lists the eight calibration cycles again
    ' (the dialog's settings boxes, set to the item's settings, recalculate it).
    <Fact>
    Public Sub EditDialogShowsTheItemsCalibration()
        Dim cycles As String() = Nothing
        Dim finish = Function(dialog As Form)
                         If dialog.GetType().Name <> "ConcentrationAnalysisForm" Then Return False
                         Dim grid = DirectCast(dialog.Controls.Find("_calibrationGrid", True).Single(), Syncfusion.Windows.Forms.Grid.GridControl)
                         cycles = Enumerable.Range(1, grid.RowCount).Select(Function(r) grid(r, 3).Text).Where(Function(t) t <> "" AndAlso t <> "Avg.").ToArray()
                         DirectCast(dialog.Controls.Find("_finishButton", True).Single(), Button).PerformClick()
                         Return True
                     End Function
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(),
            Sub(manager, main)
                Dim item = manager.CreateEvaluationItem(main, "ConcentrationAnalysis")
                cycles = Nothing
                Assert.True(manager.EditEvaluationItem(main, item.Name))
            End Sub, finish)
        Assert.Equal({"1", "2", "3", "4", "5", "6", "7", "8"}, cycles)
        Assert.Empty(dialogs)
    End Sub

    ' A method saved with the item makes it again on a result file (its settings read as on create): the samples
    ' read 20 and 30 nM as before.
    <Fact>
    Public Sub SavedMethodMakesTheItemAgain()
        Dim method = Path.Combine(_folder, "conc.evalmethod")
        Dim finish = Function(dialog As Form)
                         If dialog.GetType().Name <> "ConcentrationAnalysisForm" Then Return False
                         DirectCast(dialog.Controls.Find("_finishButton", True).Single(), Button).PerformClick()
                         Return True
                     End Function
        Dim concentrations As Double() = Nothing
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(),
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "ConcentrationAnalysis")
                manager.SaveMethod(method)
                manager.OpenMethod(main, method, True)
                manager.ShowEvaluationItem(main, "Concentration Analysis")
                Dim grid = DirectCast(Assert.Single(main.MdiChildren).Controls.Find("_sampleGrid", True).Single(), Syncfusion.Windows.Forms.Grid.GridControl)
                concentrations = Enumerable.Range(1, grid.RowCount).Where(Function(r) grid(r, 3).Text <> "").Select(Function(r) CDbl(grid(r, 6).Text)).ToArray()
            End Sub, finish)
        Assert.Empty(dialogs)
        Assert.Equal({20.0, 30.0}, concentrations.Select(Function(c) System.Math.Round(c, 2)).ToArray())
    End Sub

    ' The default report point is a Stability or Stability_1 with a valid relative response. A file whose calibration
    ' cycles carry a Stability with one makes the analysis with it, read as on any other report point (S1 20 nM, S2
    ' 30 nM). A Stability before the baseline (no relative response) is passed over for a valid Stability_1, not taken
    ' (and then swapped for the first valid point by name, Binding).
    <Fact>
    Public Sub DefaultReportPointIsAStabilityWithRelativeResponse()
        MakeResultFile()
        Dim description = File.ReadAllText(Path.Combine(_folder, "x100.txt"))
        Dim selected As Object = Nothing
        Dim finish = Function(dialog As Form)
                         If dialog.GetType().Name <> "ConcentrationAnalysisForm" Then Return False
                         selected = DirectCast(dialog.Controls.Find("_reportPointComboBox", True).Single(), ComboBox).SelectedItem
                         DirectCast(dialog.Controls.Find("_finishButton", True).Single(), Button).PerformClick()
                         Return True
                     End Function
        Dim concentrations As Double() = Nothing
        Dim dialogs = X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder, description.Replace("rpoint 25 2 0 Binding", "rpoint 25 2 0 Stability")),
            Sub(manager, main)
                Assert.NotNull(manager.CreateEvaluationItem(main, "ConcentrationAnalysis"))
                Dim grid = DirectCast(Assert.Single(main.MdiChildren).Controls.Find("_sampleGrid", True).Single(), Syncfusion.Windows.Forms.Grid.GridControl)
                concentrations = Enumerable.Range(1, grid.RowCount).Where(Function(r) grid(r, 3).Text <> "").Select(Function(r) CDbl(grid(r, 6).Text)).ToArray()
            End Sub, finish)
        Assert.Empty(dialogs)
        Assert.Equal("Stability", selected)
        Assert.Equal({20.0, 30.0}, concentrations.Select(Function(c) System.Math.Round(c, 2)).ToArray())

        dialogs = X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder, description.Replace(
            "rpoint 25 2 0 Binding", "rpoint 2 0 0 Stability" & vbLf & "rpoint 25 2 0 Binding" & vbLf & "rpoint 25 2 0 Stability_1")),
            Sub(manager, main) manager.CreateEvaluationItem(main, "ConcentrationAnalysis"), finish)
        Assert.Empty(dialogs)
        Assert.Equal("Stability_1", selected)
    End Sub

    ' A saved evaluation whose analysis lacks an entry (here its excluded points) still opens with the item, and
    ' says that the analysis could not be read completely instead of showing it half read as if nothing were wrong.
    <Fact>
    Public Sub SavedAnalysisMissingAnEntryIsReportedOnOpen()
        Dim evaluation = Path.Combine(_folder, "conc.x100eval")
        Dim finish = Function(dialog As Form)
                         If dialog.GetType().Name <> "ConcentrationAnalysisForm" Then Return False
                         DirectCast(dialog.Controls.Find("_finishButton", True).Single(), Button).PerformClick()
                         Return True
                     End Function
        Using New DatabaseServerFixture()
            Solrato.X100.SecurityManagement.SecurityManager.Instance.CheckUserAndSetCurrentUser(Solrato.X100.SecurityManagement.SecurityManager.ApplicationType.Evaluation)
            ' (A saved evaluation opens again only on a result file with its time.)
            Dim dialogs = X100ItemTestRunner.Run(MakeResultFile("env ResulfFileTime=46005.25" & vbLf),
                Sub(manager, main)
                    manager.CreateEvaluationItem(main, "ConcentrationAnalysis")
                    Assert.True(manager.SaveFileAs(Nothing, evaluation))
                    manager.CloseFile()
                    ' The tag renamed in place (same length), so the storage file stays whole.
                    Dim saved = Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(evaluation))
                    Assert.Equal(1, saved.Split({"<ExcludedPoints"}, StringSplitOptions.None).Length - 1)
                    File.WriteAllBytes(evaluation, Encoding.GetEncoding(28591).GetBytes(saved.Replace("ExcludedPoints", "ExcludedPointX")))
                    manager.OpenFile(main, evaluation)
                    Assert.True(manager.IsFileOpen)
                    Assert.Equal({"Concentration Analysis"}, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Select(Function(i) i.Name).ToArray())
                End Sub, finish)
            Assert.Equal({"Solrato X100 Evaluation"}, dialogs)
        End Using
    End Sub

End Class
