Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.KineticsAffinity

' The S200 kinetic screen's results: Results Summary table, thumbnails, Evaluation Details and the details pane's Check Kinetic Data,
' on result files made and fitted with KineticsAffinityTests' helpers.
Public Class KineticsAffinityResultsTests
    Implements IDisposable

    Private ReadOnly _files As New KineticsAffinityTests()

    Public Sub Dispose() Implements IDisposable.Dispose
        _files.Dispose()
    End Sub

    ' Sample A over ligand L in two result files, KD 10 nM in file 1 and 1 nM in file 2, made into one kinetic screen and fitted
    ' as the Fit command does (parallel fit).
    Private Function FittedScreens() As ModelFitCollection
        Dim data As New EvaluationDataManager(), first As String = _files.MakeResultFile(100000.0, 0.001, {25, 100}, 120)
        File.Move(first, first & ".1")
        data.OpenResultFile(first & ".1")
        data.OpenResultFile(_files.MakeResultFile(100000.0, 0.0001, {25, 100}, 120))
        KinAffSettings.Initialize(data.GetDataReader(), False, False)
        Dim fits As New ModelFitCollection(data.GetDataReader(), EnumsAndHelp.KineticsAffinityMode.KineticScreen, New ItemAndEvaluationName(Function() "Screen", Function() "screen"), Nothing,
                                           ThumbnailPlotType.Sensorgram, {1, 2}.Select(Function(f) New SampleMultipleRmaxKey(f, "A", 0, "L", New CurveNameCombination({"Fc=2-1"}))).ToArray())
        ' The fit threads report through a plain context: one taken from xunit would make the test wait for their thread-pool posts.
        Threading.SynchronizationContext.SetSynchronizationContext(New Threading.SynchronizationContext())
        Call New ParallelFit(fits.Select(Function(f) New ParallelFitModel(f)).ToArray(), New ParallelFitProgress(Sub(m)
                                                                                                               End Sub), New ParallelFitCancellation()).Run()
        Return fits
    End Function

    ' Results Summary: the table holds a row per fitted screen; a click on the KD header arranges them, lowest KD first.
    <Fact>
    Public Sub ResultsTableRanksTheScreensByKD()
        Using fits = FittedScreens(), table As New SelectionViewUserControl() With {.KinData = fits}
            table.Columns = ColumnDefinitionList.CreateForMode(EnumsAndHelp.KineticsAffinityMode.KineticScreen, fits.ModelFits, fits.MarkerNames)
            table.UpdateColumnsAndData()
            fits.Arrange(table.Columns.First(Function(c) c.NameAndUnit = "KD (M)"))
            table.KineticDataUpdated(False)
            table.UpdateView()
            Dim kd As Integer = Enumerable.Range(1, table.Grid.ColCount).First(Function(c) table.Grid(0, c).Text = "KD (M)")
            Assert.Equal({"1.00e-09", "1.00e-08"}, {table.Grid(1, kd).Text, table.Grid(2, kd).Text})
        End Using
    End Sub

    ' Thumbnails > Set Selection To Flagged: the selected screen is flagged, the other keeps its status.
    <Fact>
    Public Sub ThumbnailMenuFlagsTheSelectedScreen()
        Using fits = FittedScreens(), view As New ThumbnailViewUserControl() With {.KinData = fits, .ViewMode = ScreeningViewMode.Edit,
                                                                                   .Settings = New ThumbnailSettings() With {.ThumbnailPlotType = ThumbnailPlotType.Sensorgram}}
            view.UpdateView(Nothing, True)
            fits.Selection = {fits(1)}
            view.FlagSelectionToolStripMenuItem.PerformClick()
            Assert.Equal({FitStatus.Cleared, FitStatus.Flagged}, fits.Select(Function(f) f.FitStatus).ToArray())
        End Using
    End Sub

    ' Evaluation Details (thumbnail menu or table row): the dialog shows the fit's sample and curve and its fitted model.
    <Fact>
    Public Sub EvaluationDetailsShowTheFittedScreen()
        Dim fit = _files.Screen(EnumsAndHelp.KineticsAffinityMode.KineticScreen, 100000.0, 0.001, {25, 100}, 120)
        Dim item As New KineticScreen()
        Using dialog As New KineticsAffinityResultsForm(New ScreeningResultsAdapter(item, fit), item.Names)
            dialog.UpdateResultsForDialog(fit)
            Assert.Equal({"A", "Fc=2-1", fit.ModelBase.ToString()}, {dialog.CurrentSampleName, dialog.CurrentCurveName, dialog.CurrentFitName})
        End Using
    End Sub

    ' Details pane of the Results view: the status menu ticks the fit's status (Cleared) only, although the view disables all four items.
    <Fact>
    Public Sub ResultsViewDetailsTickOnlyTheFitsStatus()
        Dim fit = _files.Screen(EnumsAndHelp.KineticsAffinityMode.KineticScreen, 100000.0, 0.001, {25, 100}, 120)
        Using details As New DetailsControl() With {.Mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen, .ViewMode = ScreeningViewMode.Results}
            details.Model = fit
            Assert.Equal({False, True, False, False}, {details.ExcludedToolStripMenuItem.Checked, details.ClearedToolStripMenuItem.Checked,
                                                       details.FlaggedToolStripMenuItem.Checked, details.AcceptedToolStripMenuItem.Checked})
        End Using
    End Sub

    ' Thumbnails of a screen not yet fitted: the thumbnail's status menu ticks Cleared, not Accepted (disabled, as there is nothing to accept).
    <Fact>
    Public Sub UnfittedThumbnailTicksCleared()
        Dim data As New EvaluationDataManager()
        data.OpenResultFile(_files.MakeResultFile(100000.0, 0.001, {25, 100}, 120))
        KinAffSettings.Initialize(data.GetDataReader(), False, False)
        Using fits As New ModelFitCollection(data.GetDataReader(), EnumsAndHelp.KineticsAffinityMode.KineticScreen, New ItemAndEvaluationName(Function() "Screen", Function() "screen"), Nothing,
                                             ThumbnailPlotType.Sensorgram, {New SampleMultipleRmaxKey(1, "A", 0, "L", New CurveNameCombination({"Fc=2-1"}))}),
              view As New ThumbnailViewUserControl() With {.KinData = fits, .ViewMode = ScreeningViewMode.Edit,
                                                           .Settings = New ThumbnailSettings() With {.ThumbnailPlotType = ThumbnailPlotType.Sensorgram}}
            view.UpdateView(Nothing, True)
            Dim thumbnail = AllControls(view).OfType(Of ThumbnailStandard)().Single()
            Assert.Equal({True, False}, {thumbnail.ClearedToolStripMenuItem.Checked, thumbnail.AcceptedToolStripMenuItem.Checked})
        End Using
    End Sub

    ' Details > Tools > Check Kinetic Data: at M = 5 the curves with ka and kd times 5 reach 70 RU by the end of the 100 nM
    ' injection (the fit itself gives 35 RU there).
    <Fact>
    Public Sub CheckKineticDataDrawsTheCurvesOfTheModificationFactor()
        Dim fit = _files.Screen(EnumsAndHelp.KineticsAffinityMode.KineticScreen, 100000.0, 0.001, {25, 100}, 120)
        Dim curves As String = Path.GetTempFileName()
        Using owner As New Form(), dialog As New CheckKineticDataDialog(), timer As New Timer With {.Interval = 100, .Enabled = True}
            AddHandler timer.Tick, Sub()
                                         If Not dialog.Visible Then Return
                                         timer.Stop()
                                         Dim slider = DirectCast(dialog.Controls.Find("_trackBar", True).Single(), TrackBar)
                                         slider.Value = 50
                                         GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(slider, {EventArgs.Empty})
                                         Solrato.Data.DataManagementBase.BChart5.cChartSaveCrvs(dialog.Controls.Find("_chart", True).OfType(Of KinChartControl)().Single().ChartId, curves)
                                         dialog.Close()
                                     End Sub
            dialog.DoModal(owner, DirectCast(fit.ModelBase, ModelKinetics), fit.CurveSet)
        End Using
        Dim y = From line In File.ReadAllLines(curves) Where line.Contains(vbTab) Select Double.Parse(line.Split(vbTab(0))(1), Globalization.CultureInfo.InvariantCulture)
        File.Delete(curves)
        Assert.InRange(y.Max(), 68.0, 71.0)
    End Sub

    ' Details > Tools > Adjust Injection Events: a start 2 s later moves a curve 2 s left of where it was (-60 s from its injection).
    <Fact>
    Public Sub AdjustInjectionStartMovesTheCurvesFromWhereTheyAre()
        Dim subset = _files.Screen(EnumsAndHelp.KineticsAffinityMode.KineticScreen, 100000.0, 0.001, {25, 100}, 120).CurveSet.GetSubset(0)
        Dim before, after, maxX As Double
        subset.Cast(Of KinCurveItem)().First().GetXMinMax(before, maxX)
        subset.UpdateInjectionStartAndStopAdjustment(2, 0)
        subset.Cast(Of KinCurveItem)().First().GetXMinMax(after, maxX)
        Assert.Equal({-60.0, -62.0}, {System.Math.Round(before, 3), System.Math.Round(after, 3)})
    End Sub

End Class
