Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Plot
Imports Syncfusion.Windows.Forms.Grid

' The plot items of part 033 as the S200 program runs them: QC Plot, Clean Screen and Binding Level Screen made with
' Evaluation > Add on a result file with report points across sample and control sample cycles; the classification
' is read from the plot window's value grid.
Public Class S200PlotTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Private ReadOnly _shown As New List(Of String)
    Private _withReference As Boolean
    Private _answer As Func(Of Form, Boolean)

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' Twelve cycles of the solvent corrected curve Fc=2-1 corr: control samples Pos (50, 54, 46 RU) and Neg (5, 7, 3 RU),
    ' samples S1 to S6. A square curve binds its level from 61 s to 120 s; S2 rises linearly to its level at 115 s
    ' (binding slope 80/55 RU/s); S3 dissociates slowly (90% left at 130 s), the others at once. Cycles 9 to 12 start
    ' 10 RU higher, so cycle 8 leaves residual binding behind. Report points: baseline (55 s), binding_early (70 s),
    ' binding_late (115 s), stability_early (130 s).
    Private Shared ReadOnly Cycles As (Purpose As String, Sample As String, Level As Double, Ramp As Boolean, SlowDiss As Boolean, Base As Double)() = {
        ("Control sample", "Pos", 50, False, False, 1000), ("Sample", "S1", 12, False, False, 1000), ("Sample", "S2", 80, True, False, 1000),
        ("Control sample", "Neg", 5, False, False, 1000), ("Control sample", "Pos", 54, False, False, 1000), ("Sample", "S3", 30, False, True, 1000),
        ("Control sample", "Neg", 7, False, False, 1000), ("Sample", "S4", 120, False, False, 1000), ("Control sample", "Pos", 46, False, False, 1010),
        ("Sample", "S5", 4, False, False, 1010), ("Control sample", "Neg", 3, False, False, 1010), ("Sample", "S6", 65, False, False, 1010)}

    Private Function MakeResultFile() As String
        Dim text As New Text.StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf &
                                           "env ProcessingUnit=SolratoS200" & vbLf & "env ResulfFileTime=46005.25" & vbLf & "filetag ConcUnit=nM" & vbLf)
        For c As Integer = 0 To Cycles.Length - 1
            Dim cycle = Cycles(c)
            text.Append(String.Format("cycle {0}" & vbLf & "event 60 33 iSample 1;F30" & vbLf & "event 120 34 F30" & vbLf & "run 1 Cycle: {0}" & vbLf &
                                      "curve Fc=2-1 corr" & vbLf & "sampled" & vbLf & "keyword Fc = 2-1" & vbLf & "keyword AssayStepPurpose = {1}" & vbLf &
                                      "keyword Sample_1_Sample = {2}" & vbLf & "rpoint 55 5 1 baseline" & vbLf & "rpoint 70 5 0 binding_early" & vbLf &
                                      "rpoint 115 5 0 binding_late" & vbLf & "rpoint 130 5 0 stability_early" & vbLf & "data" & vbLf, c + 1, cycle.Purpose, cycle.Sample))
            For t As Integer = 0 To 200
                Dim y As Double = If(t <= 60, 0, If(t <= 120, If(cycle.Ramp, cycle.Level * System.Math.Min(1, (t - 60) / 55), cycle.Level),
                                                     cycle.Level * System.Math.Exp(If(cycle.SlowDiss, -0.01, -0.5) * (t - 120))))
                text.Append(t & " " & (cycle.Base + y).ToString("R", Globalization.CultureInfo.InvariantCulture) & vbLf)
            Next
            text.Append("end" & vbLf)
            If _withReference Then text.Append("curve Fc=1" & vbLf & "sampled" & vbLf & "keyword Fc = 1" & vbLf & "keyword AssayStepPurpose = " & cycle.Purpose & vbLf & "rpoint 55 5 1 baseline" & vbLf & "data" & vbLf & String.Concat(Enumerable.Range(0, 201).Select(Function(t) t & " " & cycle.Base & vbLf)) & "end" & vbLf)
        Next
        Return S200ItemTestRunner.MakeResultFile(_folder, text.ToString())
    End Function

    ' Creates className as Evaluation > Add does: its settings dialog and the result plot's window are answered with
    ' OK (Next, Finish) on their defaults; any other dialog is noted and closed. Runs action on the plot's window.
    Private Sub WithPlot(className As String, action As Action(Of Plot, Form))
        S200ItemTestRunner.Run(MakeResultFile(), Sub(manager, main)
                                                     Dim item = DirectCast(manager.CreateEvaluationItem(main, className), Plot)
                                                     Assert.True(item IsNot Nothing, String.Join(" | ", _shown))
                                                     action(item, Assert.Single(main.MdiChildren))
                                                     main.MdiChildren.Single().Dispose()
                                                 End Sub,
                               Function(dialog)
                                   If _answer IsNot Nothing AndAlso _answer(dialog) Then Return True
                                   If TypeOf dialog Is IPlotSettingsForm OrElse dialog.Name = "PlotWindow" Then
                                       Dim ok = dialog.Controls.Find("_okButton", True).OfType(Of Button)().First()
                                       dialog.BeginInvoke(New Action(AddressOf ok.PerformClick))
                                       Return True
                                   End If
                                   _shown.Add(dialog.Text & ": " & String.Join(" ", AllControls(dialog).Select(Function(c) c.Text)))
                                   Return False
                               End Function)
        Assert.Empty(_shown)
    End Sub

    ' The value grid's column as sample (or control sample) name#cycle and cell text, row by row.
    Private Shared Function Column(window As Form, header As String) As Dictionary(Of String, String)
        Dim grid = DirectCast(window.Controls.Find("_valueGridControl", True).Single(), GridControl)
        Dim headers = Enumerable.Range(1, grid.ColCount).ToDictionary(Function(c) grid(0, c).Text, Function(c) c)
        Assert.True(headers.ContainsKey(header), String.Join("|", headers.Keys))
        ' The cycle is the QC plot's x value, or a column of its own in the result plots.
        Dim cycle = If(headers.ContainsKey("Cycle"), headers("Cycle"), headers("X-Value"))
        Return Enumerable.Range(1, grid.RowCount).ToDictionary(Function(r) Cycles(CInt(grid(r, cycle).Text) - 1).Sample & "#" & grid(r, cycle).Text,
                                                              Function(r) grid(r, headers(header)).Text)
    End Function

    Private Shared Sub Check(window As Form, name As String)
        DirectCast(window.Controls.Find(name, True).Single(), RadioButton).Checked = True
    End Sub

    ' Ranking/Cut-off > Cut-off: the automatic cut-off is 3 SD above the first control sample (Neg: 5 +/- 2 RU), 11 RU.
    <Fact>
    Public Sub QCPlotCutOffFromControlSampleClassifiesThePoints()
        WithPlot("Plot", Sub(item, window)
                             Check(window, "_cutOffRadioButton")
                             Assert.Equal(11.0, item.GetCutOff(String.Empty).Level, 3)
                             Dim cutOff = Column(window, "Cut-off")
                             Assert.Equal(Cycles.Length, cutOff.Count)
                             Assert.Equal({"Neg#11", "Neg#4", "Neg#7", "S5#10"}, cutOff.Where(Function(p) p.Value = "Below Cut-off").Select(Function(p) p.Key).OrderBy(Function(k) k))
                             Assert.All(cutOff.Where(Function(p) Not p.Key.StartsWith("Neg") AndAlso Not p.Key.StartsWith("S5")), Sub(p) Assert.Equal("Above Cut-off", p.Value))
                             Assert.All(Column(window, "Sample"), Sub(p) Assert.StartsWith(p.Value & "#", p.Key))
                         End Sub)
    End Sub

    ' Ranking/Cut-off > Ranking, Add Default: one ranking per control sample at its average response (Low: Neg at 5 RU,
    ' Medium: Pos at 50 RU); each point is ranked by the highest ranking level it reaches.
    <Fact>
    Public Sub QCPlotDefaultRankingFromControlSamplesRanksThePoints()
        WithPlot("Plot", Sub(item, window)
                             Check(window, "_rankingRadioButton")
                             window.Controls.Find("_createDefaultRankingButton", True).OfType(Of Button)().Single().PerformClick()
                             Dim ranking = Column(window, "Ranking")
                             Assert.Equal("Lowest Points", ranking("S5#10"))
                             Assert.Equal({"Low", "Low", "Low", "Medium", "Medium"}, {"S1#2", "S2#3", "S3#6", "S4#8", "S6#12"}.Select(Function(k) ranking(k)))
                         End Sub)
    End Sub

    ' Ranking > Edit on the Medium ranking with the level "high": OK is refused with a message, and Cancel then leaves
    ' the ranking's name and level as they were.
    <Fact>
    Public Sub QCPlotRankingEditCancelledAfterARefusedLevelKeepsTheRanking()
        Dim [step] As Integer = 0
        _answer = Function(dialog)
                      If [step] = 1 AndAlso dialog.Text = "Solrato S200 Evaluation" Then
                          [step] = 2
                          dialog.Close()
                      ElseIf TypeOf dialog Is RankingSettingsDialog AndAlso [step] <> 1 Then
                          Dim button = If([step] = 0, "_okButton", "_cancelButton")
                          If [step] = 0 Then dialog.Controls.Find("_nameTextBox", True).Single().Text = "Changed"
                          If [step] = 0 Then dialog.Controls.Find("_levelTextBox", True).Single().Text = "high"
                          [step] += 1
                          dialog.BeginInvoke(New Action(AddressOf dialog.Controls.Find(button, True).OfType(Of Button)().Single().PerformClick))
                      End If
                      Return TypeOf dialog Is RankingSettingsDialog OrElse dialog.Text = "Solrato S200 Evaluation"
                  End Function
        WithPlot("Plot", Sub(item, window)
                             Dim tabs = DirectCast(window.Controls.Find("_settingsTabControl", True).Single(), TabControl)
                             tabs.SelectedTab = DirectCast(window.Controls.Find("_rankingCutOffTabPage", True).Single(), TabPage)
                             Check(window, "_rankingRadioButton")
                             window.Controls.Find("_createDefaultRankingButton", True).OfType(Of Button)().Single().PerformClick()
                             DirectCast(window.Controls.Find("_rankingGridControl", True).Single(), GridControl).Selections.SelectRange(GridRangeInfo.Row(1), True)
                             window.Controls.Find("_editRankingButton", True).OfType(Of Button)().Single().PerformClick()
                             Assert.Equal(3, [step])
                             Dim medium = item.PlotSettings.RankingCutOff.RankingList.Single(Function(r) r.Name = "Medium")
                             Assert.Equal(50.0, medium.Level, 3)
                         End Sub)
    End Sub

    ' A right click on a value grid row opens the window's own menu (show sensorgram, include/exclude cycle, copy), not
    ' the grid wrapper's copy entries alone; a QC plot, which keeps no annotations, gets no annotation menu.
    <Fact>
    Public Sub QCPlotValueGridRightClickOpensTheCycleMenu()
        WithPlot("Plot", Sub(item, window)
                             Dim grid = DirectCast(window.Controls.Find("_valueGridControl", True).Single(), GridControl)
                             Dim cell = grid.RangeInfoToRectangle(GridRangeInfo.Cell(1, 1))
                             GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New MouseEventArgs(MouseButtons.Right, 1, cell.X + 2, cell.Y + 2, 0)})
                             Dim menu = grid.ContextMenuStrip
                             Assert.True(menu.Visible)
                             Assert.Subset(menu.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToHashSet(), New HashSet(Of String)({"Show Sensorgram(s)", "Exclude Cycle(s)", "Copy Table"}))
                             menu.Close()
                         End Sub)
    End Sub

    ' Clean Screen: the baseline difference to the next cycle at or above the 5 RU cut-off marks residual binding; only
    ' cycle 8 (S4) leaves the next baseline 10 RU higher.
    <Fact>
    Public Sub CleanScreenFlagsResidualBindingOfTheCycleBeforeARaisedBaseline()
        WithPlot("CleanScreen", Sub(item, window)
                                    Dim residual = Column(window, "Residual Binding")
                                    Assert.Equal({"S1#2", "S2#3", "S3#6", "S4#8", "S5#10", "S6#12"}, residual.Keys.OrderBy(Function(k) k))
                                    Assert.Equal("General", residual("S4#8"))
                                    Assert.All(residual.Where(Function(p) p.Key <> "S4#8"), Sub(p) Assert.Equal("None", p.Value))
                                End Sub)
    End Sub

    ' Clean Screen on cycles that also hold the curve Fc=1 with its own baseline report point: the two curves' points of the
    ' six sample cycles are listed (the cycle's second report point threw KeyAlreadyExist when the x values were collected).
    <Fact>
    Public Sub CleanScreenOnCyclesWithAReferenceCurve()
        _withReference = True
        WithPlot("CleanScreen", Sub(item, window) Assert.Equal(2 * 6, DirectCast(window.Controls.Find("_valueGridControl", True).Single(), GridControl).RowCount))
    End Sub

    ' Binding Level Screen: the binding behaviour markers at their default sensitivity (slope 0.3 RU/s from
    ' binding_early to binding_late, 15 RU left at stability_early) mark S2 (slope) and S3 (slow dissociation).
    <Fact>
    Public Sub BindingLevelScreenMarksSlopeAndSlowDissociation()
        WithPlot("BindingLevelScreen", Sub(item, window)
                                           Dim samples = {"S1#2", "S2#3", "S3#6", "S4#8", "S5#10", "S6#12"}
                                           Dim slope = Column(window, "Slope"), slowDiss = Column(window, "Slow Diss")
                                           Assert.Equal({"No", "Yes", "No", "No", "No", "No"}, samples.Select(Function(k) slope(k)))
                                           Assert.Equal({"No", "No", "Yes", "No", "No", "No"}, samples.Select(Function(k) slowDiss(k)))
                                       End Sub)
    End Sub

End Class
