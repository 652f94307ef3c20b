Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.EvaluationManagement

' The Affinity in Solution item of part 029 as the S200 program runs it: Evaluation > Add Affinity in Solution on a
' result file with a calibration series of B and samples of B at a fixed concentration mixed with A.
Public Class AffinityInSolutionTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' Calibration cycles: response 3 RU/nM * B + 10 RU (plus offset(i) on the i-th; B NaN: a buffer cycle with neither
    ' AssayStep nor ConcB-calibration keyword). Sample cycles: B fixed at bFix nM with A at each concentration, the
    ' response given by the free B at equilibrium with the dissociation constant kd (nM).
    Private Function MakeResultFile(kd As Double, bFix As Double, calibration As Double(), concA As Double(), Optional offset As Double() = Nothing) As String
        Dim inv = CultureInfo.InvariantCulture
        Dim text As New Text.StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf & "env ProcessingUnit=SolratoS200" & vbLf & "env ResulfFileTime=46005.25" & vbLf & "filetag ConcUnit=nM" & vbLf)
        Dim cycle As Integer = 0
        Dim addCycle = Sub(response As Double, keywords As String)
                           cycle += 1
                           text.Append(String.Format("cycle {0}" & vbLf & "event 60 33 iSample 1;F30" & vbLf & "event 120 34 F30" & vbLf & "run 1 Cycle: {0}" & vbLf & "curve Fc=2-1" & vbLf & "sampled" & vbLf &
                                                     "keyword Fc = 2-1" & vbLf & "{1}rpoint 55 5 1 Baseline" & vbLf & "rpoint 110 5 0 Stability" & vbLf & "data" & vbLf, cycle, keywords))
                           For t As Integer = 0 To 180
                               text.Append(t & " " & (100 + If(t > 60 AndAlso t <= 125, response, 0)).ToString("R", inv) & vbLf)
                           Next
                           text.Append("end" & vbLf)
                       End Sub
        For i As Integer = 0 To calibration.Length - 1
            addCycle(If(Double.IsNaN(calibration(i)), 0, 3 * calibration(i)) + 10 + If(offset Is Nothing, 0, offset(i)), "keyword AssayStepPurpose = Calibration" & vbLf & "keyword Sample_1_Sample = B" & vbLf &
                     If(Double.IsNaN(calibration(i)), "", "keyword AssayStep = Calibration" & vbLf & "keyword Sample_1_ConcB-calibration = " & calibration(i).ToString("R", inv) & vbLf))
        Next
        For Each a In concA
            Dim free = 0.5 * (bFix - a - kd) + System.Math.Sqrt(0.25 * (a + bFix + kd) ^ 2 - a * bFix)
            addCycle(3 * free + 10, "keyword AssayStepPurpose = Sample" & vbLf & "keyword AssayStep = Sample" & vbLf & "keyword Sample_1_Sample = S1" & vbLf &
                     "keyword Sample_1_ConcA-variable = " & a.ToString("R", inv) & vbLf & "keyword Sample_1_ConcB-fix = " & bFix.ToString("R", inv) & vbLf)
        Next
        Return S200ItemTestRunner.MakeResultFile(_folder, text.ToString())
    End Function

    ' Creates the item as Evaluation > Add Affinity in Solution does: in the wizard's calibration step the linear fit
    ' is chosen and atCalibration runs, then Next and Finish (calculated affinity step). Returns the KD (M) the result
    ' window shows; messages shown on the way are noted in shown.
    Private Function KDOfCreatedItem(blr As String, shown As List(Of String), Optional atCalibration As Action(Of Form) = Nothing, Optional inResult As Action(Of EvaluationManager, MdiParentBaseForm) = Nothing) As Double
        Dim text As String = Nothing, closed As New HashSet(Of Form)
        S200ItemTestRunner.Run(blr, Sub(manager, main)
                                        If manager.CreateEvaluationItem(main, "AffinityInSolution") Is Nothing Then Return
                                        If inResult IsNot Nothing Then inResult(manager, main)
                                        Dim window As Form = Assert.Single(main.MdiChildren)
                                        text = AllControls(AllControls(window).Single(Function(c) c.GetType().Name = "AffinityStepUserControl")).OfType(Of RichTextBox)().Single().Text
                                    End Sub,
                               Function(dialog)
                                   If dialog.GetType().Name <> "AffinityInSolutionForm" Then ' a message: noted, then Yes (cancel the wizard) or closed
                                       shown.Add(String.Join(" ", AllControls(dialog).Select(Function(c) c.Text)))
                                       Dim yes = AllControls(dialog).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                       If yes IsNot Nothing Then yes.PerformClick()
                                       Return yes IsNot Nothing
                                   End If
                                   Dim nextButton = AllControls(dialog).OfType(Of Button)().Single(Function(b) b.Name = "_nextButton")
                                   Dim fitting = AllControls(dialog).OfType(Of ComboBox)().Single(Function(c) c.Name = "_fittingFunctionComboBox")
                                   If fitting.Visible AndAlso CStr(fitting.SelectedItem) <> "Linear" Then
                                       fitting.SelectedItem = "Linear"
                                       If atCalibration IsNot Nothing Then dialog.BeginInvoke(atCalibration, dialog) ' after this answer, so its messages are answered too
                                       Return True
                                   End If
                                   If nextButton.Enabled Then nextButton.PerformClick() Else If closed.Add(dialog) Then dialog.BeginInvoke(New Action(AddressOf dialog.Close)) ' once, after this answer: its question is answered above
                                   Return True
                               End Function)
        Assert.True(text IsNot Nothing, String.Join(" | ", shown))
        Return Double.Parse(text.Split({"KD = "}, StringSplitOptions.None)(1).Split(" "c)(0), CultureInfo.CurrentCulture)
    End Function

    ' The calculated concentrations of B free at equilibrium, fitted over A, give back the KD the data were made with.
    <Fact>
    Public Sub AffinityInSolutionGivesKDFromCalculatedConcentrations()
        Dim shown As New List(Of String)
        Dim kd = KDOfCreatedItem(MakeResultFile(10, 20, {1, 2, 4, 8, 16, 32}, {2.5, 5, 10, 20, 40, 80}), shown)
        Assert.InRange(kd, 0.0000000099, 0.0000000101)
        Assert.Empty(shown)
    End Sub

    ' Ctrl+E in the calibration table excludes the point of the current row from the calibration fit: with the one
    ' outlying calibration point excluded the KD comes back.
    <Fact>
    Public Sub CtrlEExcludesTheCalibrationPointOfTheCurrentRow()
        Dim shown As New List(Of String)
        Dim kd = KDOfCreatedItem(MakeResultFile(10, 20, {1, 2, 4, 8, 16, 32}, {2.5, 5, 10, 20, 40, 80}, {0, 0, 0, 0, 12, 0}), shown,
                                 Sub(wizard)
                                     Dim grid = AllControls(wizard).OfType(Of Syncfusion.Windows.Forms.Grid.GridControl)().Single(Function(g) g.Name = "_calibrationGrid")
                                     Dim row = Enumerable.Range(1, grid.RowCount).Single(Function(r) grid(r, 2).Text = "5") ' cycle 5: 16 nM
                                     grid.CurrentCell.MoveTo(row, 3)
                                     GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New KeyEventArgs(Keys.Control Or Keys.E)})
                                 End Sub)
        Assert.InRange(kd, 0.0000000099, 0.0000000101)
        Assert.Empty(shown)
    End Sub

    ' The result window only shows the item: Ctrl+E on the outlying calibration point and on the first sample point
    ' excludes neither, and the item saved and opened again gives the KD it was made with.
    <Fact>
    Public Sub CtrlEInTheResultWindowExcludesNothing()
        Dim shown As New List(Of String)
        Dim blr = MakeResultFile(10, 20, {1, 2, 4, 8, 16, 32}, {2.5, 5, 10, 20, 40, 80}, {0, 0, 0, 0, 12, 0})
        Dim made = KDOfCreatedItem(blr, shown)
        Dim kd = KDOfCreatedItem(blr, shown, inResult:=Sub(manager, main)
                                                           For Each grid In AllControls(Assert.Single(main.MdiChildren)).OfType(Of Syncfusion.Windows.Forms.Grid.GridControl)()
                                                               Dim row = If(grid.Name = "_calibrationGrid", Enumerable.Range(1, grid.RowCount).Single(Function(r) grid(r, 2).Text = "5"), 1)
                                                               grid.CurrentCell.MoveTo(row, 3)
                                                               grid.Selections.Add(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Row(row))
                                                               GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New KeyEventArgs(Keys.Control Or Keys.E)})
                                                           Next
                                                           Dim bme = Path.Combine(_folder, "run.bme")
                                                           Assert.True(manager.SaveFileAs(bme))
                                                           manager.CloseFile()
                                                           manager.OpenFile(main, bme)
                                                           manager.ShowEvaluationItem(main, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single().Name)
                                                       End Sub)
        Assert.Equal(made, kd)
        Assert.Empty(shown)
    End Sub

    ' Calibration mostly of blanks (B at 0 nM): the 4-parameter fit the item starts with fails, the item is made all the
    ' same and with the linear fit gives the KD.
    <Fact>
    Public Sub ItemIsMadeWhenTheFirstFitFails()
        Dim shown As New List(Of String)
        Dim kd = KDOfCreatedItem(MakeResultFile(10, 4, {0, 0, 0, 0, 0, 1, 2, 4, 8}, {2.5, 5, 10, 20, 40, 80}), shown)
        Assert.InRange(kd, 0.0000000099, 0.0000000101)
        Assert.Empty(shown)
    End Sub

    ' Edit of the item (the file unchanged) keeps the calibration curve and sample chosen, goes through the wizard again
    ' and gives the same KD: next to a calibration cycle of buffer that has no AssayStep keyword, and with a calibration
    ' series run from the highest concentration down.
    <Fact>
    Public Sub EditOfAnUnchangedFileGivesTheSameKD()
        For Each calibration In {New Double() {Double.NaN, 1, 2, 4, 8, 16, 32}, New Double() {32, 16, 8, 4, 2, 1}}
            Dim shown As New List(Of String)
            Dim blr = MakeResultFile(10, 20, calibration, {2.5, 5, 10, 20, 40, 80})
            Dim edited As Boolean
            Dim kd = KDOfCreatedItem(blr, shown, inResult:=Sub(manager, main) edited = manager.EditEvaluationItem(main, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single().Name))
            Assert.True(edited, String.Join(" | ", shown))
            Assert.InRange(kd, 0.0000000099, 0.0000000101)
            Assert.Empty(shown)
        Next
    End Sub

End Class
