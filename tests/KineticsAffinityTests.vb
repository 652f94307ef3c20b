Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.KineticsAffinity

Public Class KineticsAffinityTests
    Implements IDisposable

    Private Const Rmax As Double = 80.0

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' One cycle per concentration (nM) of analyte "A" over ligand "L" on Fc=2-1, injected from 60 s to stopTime:
    ' 1:1 binding with ka, kd and Rmax, a point every 0.5 s, written with the BData2 stand-in's tool (bin/native/mkblr).
    Friend Function MakeResultFile(ka As Double, kd As Double, concentrations As Double(), stopTime As Integer) As String
        Dim text As New Text.StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf & "env ProcessingUnit=SolratoS200" & vbLf & "env ResulfFileTime=46005.25" & vbLf & "filetag ConcUnit=nM" & vbLf)
        For c As Integer = 0 To concentrations.Length - 1
            Dim conc As Double = concentrations(c) * 0.000000001, kobs As Double = ka * conc + kd, req As Double = ka * conc * Rmax / kobs
            text.Append(String.Format("cycle {0}" & vbLf & "event 60 33 iSample 1;F30" & vbLf & "event {1} 34 F30" & vbLf & "event {2} 37 F30" & vbLf &
                                      "run 1 Cycle: {0}" & vbLf & "curve Fc=2-1" & vbLf & "sampled" & vbLf & "keyword Fc = 2-1" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
                                      "keyword Sample_1_Sample = A" & vbLf & "keyword Sample_1_Conc# = {3}" & vbLf & "keyword Sample_1_Ligand = L" & vbLf & "data" & vbLf,
                                      c + 1, stopTime, stopTime + 220, concentrations(c).ToString(Globalization.CultureInfo.InvariantCulture)))
            For t As Double = 0 To stopTime + 220 Step 0.5
                Dim y As Double = If(t <= 60, 0, req * (1 - System.Math.Exp(-kobs * (System.Math.Min(t, stopTime) - 60))) * System.Math.Exp(-kd * System.Math.Max(0, t - stopTime)))
                text.Append(t.ToString(Globalization.CultureInfo.InvariantCulture) & " " & y.ToString("R", Globalization.CultureInfo.InvariantCulture) & vbLf)
            Next
            text.Append("end" & vbLf)
        Next
        Directory.CreateDirectory(_folder)
        Dim description = Path.Combine(_folder, "screen.txt"), blr = Path.Combine(_folder, "screen.blr")
        File.WriteAllText(description, text.ToString())
        Dim tool = Process.Start(New ProcessStartInfo(Path.Combine(Path.GetDirectoryName(GetType(KineticsAffinityTests).Assembly.Location), "native", "mkblr"),
                                                      """" & description & """ """ & blr & """") With {.UseShellExecute = False})
        tool.WaitForExit()
        Assert.Equal(0, tool.ExitCode)
        Return blr
    End Function

    ' Opens the result file (sample cycles, each curve with the sample name, concentration and ligand of its injection),
    ' reads the part's settings as a screen item does, makes the screen's curve set of sample A over ligand L and fits it
    ' as the Fit command does (parallel fit).
    Friend Function Screen(mode As EnumsAndHelp.KineticsAffinityMode, ka As Double, kd As Double, concentrations As Double(), stopTime As Integer) As ModelFit
        Dim data As New EvaluationDataManager()
        data.OpenResultFile(MakeResultFile(ka, kd, concentrations, stopTime))
        KinAffSettings.Initialize(data.GetDataReader(), False, False)
        Dim key As New SampleMultipleRmaxKey(1, "A", 0, "L", New CurveNameCombination({"Fc=2-1"}))
        Dim fits As New ModelFitCollection(data.GetDataReader(), mode, New ItemAndEvaluationName(Function() "Screen", Function() "screen"), Nothing,
                                           ThumbnailPlotType.Sensorgram, {key})
        Assert.True(String.IsNullOrEmpty(fits.AllMessages), fits.AllMessages)
        Dim fit As ModelFit = Assert.Single(fits)
        ' The fit threads report through a plain context: one taken from xunit would make the test wait for their thread-pool posts.
        Threading.SynchronizationContext.SetSynchronizationContext(New Threading.SynchronizationContext())
        Dim parallelFit As New ParallelFit({New ParallelFitModel(fit)}, New ParallelFitProgress(Sub(m)
                                                                                                 End Sub), New ParallelFitCancellation())
        parallelFit.Run()
        Assert.True(fit.HasResults, fit.Message)
        Return fit
    End Function

    ' The Create Screen wizard's data: the sample cycles' reference subtracted curves as sample A over ligand L.
    <Fact>
    Public Sub ResultFileGivesTheWizardItsSamples()
        Dim data As New EvaluationDataManager()
        data.OpenResultFile(MakeResultFile(100000.0, 0.001, {0, 25, 100}, 180))
        Dim info As New SampleDictionaryInfo(data.GetDataReader())
        Assert.Equal(CurveType.ConcentrationSeries, Assert.Single(info.GetCurveTypes()))
        Dim sample As SampleItem = Assert.Single(info.GetSampleNames(curveType:=CurveType.ConcentrationSeries))
        Assert.Equal({"A", "L", "Fc=2-1"}, {sample.SampleName, sample.LigandName, sample.CurveNameCombination.ToString()})
    End Sub

    <Fact>
    Public Sub KineticScreenFitRecoversRateConstants()
        Dim fit = Screen(EnumsAndHelp.KineticsAffinityMode.KineticScreen, 100000.0, 0.001, {12.5, 25, 50, 100, 200}, 180)
        Assert.InRange(fit.ParameterValue(ParamName.KA).Value, 98000.0, 102000.0)
        Assert.InRange(fit.ParameterValue(ParamName.KD).Value, 0.00098, 0.00102)
        Assert.InRange(fit.ParameterValue(ParamName.KD_AFFINITY).Value, 0.0000000096, 0.0000000104)
    End Sub

    ' Remove Ranges: 0 to +2 s from injection start is cut out of every curve; the rest of each curve stays.
    <Fact>
    Public Sub RemoveRangesCutsOnlyTheRangeFromEachCurve()
        For Each curve As KinCurveItem In CutSubset()
            Dim minX, maxX As Double
            curve.GetXMinMax(minX, maxX)
            Assert.InRange(maxX - minX, 399.0, 400.0)
        Next
    End Sub

    ' A screen's subset with a master cut (0 to +2 s from injection start) on each of its two curves, cycle 1's first.
    Private Function CutSubset() As SampleSubSetItem
        Dim data As New EvaluationDataManager()
        data.OpenResultFile(MakeResultFile(100000.0, 0.001, {25, 100}, 180))
        KinAffSettings.Initialize(data.GetDataReader(), False, False)
        Dim fits As New ModelFitCollection(data.GetDataReader(), EnumsAndHelp.KineticsAffinityMode.KineticScreen, New ItemAndEvaluationName(Function() "Screen", Function() "screen"), Nothing,
                                           ThumbnailPlotType.Sensorgram, {New SampleMultipleRmaxKey(1, "A", 0, "L", New CurveNameCombination({"Fc=2-1"}))})
        Dim subset As SampleSubSetItem = Assert.Single(Assert.Single(fits).CurveSet)
        MasterCutSettings.CutMasterAndDetail(subset, New MasterCutSettings() With {.StartEnd = 2}, Nothing)
        Return subset
    End Function

    ' Details > Select Data works on a copy of the curve set: the copy keeps the cuts oldest first.
    <Fact>
    Public Sub CopyOfASubsetKeepsTheOrderOfItsCuts()
        Dim subset = CutSubset()
        Assert.Equal({"1-1:0.00:2.00", "1-2:0.00:2.00"}, subset.Copy(False).GetCutHandler(EnumsAndHelp.CutType.Master).GetCutsAsArray())
    End Sub

    ' Details > Select Data with cycle 1 excluded: the copy without excluded curves replays the cuts again and again.
    <Fact>
    Public Sub CopyWithoutAnExcludedCurveReplaysItsCuts()
        Dim subset = CutSubset()
        subset.Cast(Of KinCurveItem)().First(Function(c) c.CycleName = "1-1").Included = False
        Dim cuts As CutHandler = subset.Copy(True).GetCutHandler(EnumsAndHelp.CutType.Master)
        cuts.Cut()
        cuts.Cut()
        Assert.Equal({"1-2:0.00:2.00"}, cuts.GetCutsAsArray())
    End Sub

    <Fact>
    Public Sub AffinityScreenGivesKDFromSteadyStateResponses()
        Dim fit = Screen(EnumsAndHelp.KineticsAffinityMode.AffinityScreen, 1000000.0, 0.01, {2.5, 5, 10, 20, 40, 80}, 360)
        Assert.InRange(fit.ParameterValue(ParamName.KD_AFFINITY).Value, 0.0000000095, 0.0000000105)
    End Sub

    ' Fit Settings > Steady State Affinity Constant Rmax (Rmax fixed at 80 RU): the screen's KD (thumbnails, summary, KD plot).
    <Fact>
    Public Sub AffinityScreenWithConstantRmaxGivesKD()
        Dim fit = Screen(EnumsAndHelp.KineticsAffinityMode.AffinityScreen, 1000000.0, 0.01, {2.5, 5, 10, 20, 40, 80}, 360)
        Dim model = KineticsAffinity.CreateModelFromDisplayName(EnumsAndHelp.KineticsAffinityMode.AffinityScreen, "Steady State Affinity Constant Rmax")
        model.GetTemplateParameter("Rmax", False).StartValueExpression = "80"
        fit.UpdateModel(model, Nothing)
        ' The fit threads report through a plain context: one taken from xunit would make the test wait for their thread-pool posts.
        Threading.SynchronizationContext.SetSynchronizationContext(New Threading.SynchronizationContext())
        Call New ParallelFit({New ParallelFitModel(fit)}, New ParallelFitProgress(Sub(m)
                                                                                End Sub), New ParallelFitCancellation()).Run()
        Assert.InRange(fit.ParameterValue(ParamName.KD_AFFINITY).Value, 0.0000000095, 0.0000000105)
    End Sub

    ' Results to XML: each fitted curve set writes its report table with named columns (Table2XML in 004).
    <Fact>
    Public Sub XmlExportOfAScreenFitNamesTheReportColumns()
        Dim fit = Screen(EnumsAndHelp.KineticsAffinityMode.AffinityScreen, 1000000.0, 0.01, {2.5, 5, 10, 20, 40, 80}, 360)
        Dim section As New Solrato.XmlManagement.XmlSection("<curveSet></curveSet>")
        fit.ExportToXML(section)
        Assert.Contains("<Column1>KD (M)</Column1>", section.ToXml())
    End Sub

    ' Details > Components: the fitted model's components (AB) are drawn over a curve from the model's RIODE text.
    <Fact>
    Public Sub ComponentsOfAKineticFitAreDrawn()
        Dim fit = Screen(EnumsAndHelp.KineticsAffinityMode.KineticScreen, 100000.0, 0.001, {25, 100}, 120)
        Using chart As New KinChartControl()
            chart.Init("Time", "s", "Response", "RU", False)
            Dim curve As KinCurveItem = fit.CurveSet.GetSubset(0).Cast(Of KinCurveItem)().Last()
            DirectCast(fit.ModelBase, ModelKinetics).DisplayComponents(chart, 0, curve.FileNumber, curve.CycleNumber)
            ' Curves 1 to 3: Total, AB and Bulk+Drift; AB ends (220 s after the injection) at the 100 nM response, the rest near 0.
            Dim x, y As Double
            Assert.Equal(0, Solrato.Data.DataManagementBase.BChart5.cCrvGetXY(chart.ChartId, 2, 199, x, y))
            Assert.InRange(y, 27.9, 28.5)
            Assert.Equal(0, Solrato.Data.DataManagementBase.BChart5.cCrvGetXY(chart.ChartId, 3, 199, x, y))
            Assert.InRange(y, -0.3, 0.3)
        End Using
    End Sub

    ' Adjust Rmax for controls: the control trend scaling Rmax (50 RU at cycle 1, 45 at cycle 2: 90%) outlasts the settings' save/open.
    <Fact>
    Public Sub ControlTrendOutlastsSaveAndOpenOfAdjustmentSettings()
        Dim data As New EvaluationDataManager()
        data.OpenResultFile(MakeResultFile(100000.0, 0.001, {0, 25}, 180))
        Dim settings As New AdjustmentSettings() With {.AdjustmentEnabled = True}
        settings.InitializeAdjustmentForControls(data.GetDataReader(), {"Fc=2-1"})
        Dim trend As New Solrato.Math.Expression.LinearRegressionExpression()
        trend.Fit({1, 2, 3}, {50, 45, 40})
        settings.PositiveControlExpressions = New Dictionary(Of String, Solrato.Math.Expression.ExpressionBase) From {{"1-Fc=2-1", trend}}
        Dim copy = DirectCast(settings.Clone(), AdjustmentSettings)
        Assert.Equal(90.0, copy.CalculateAdjustedRmax(100, 1, "Fc=2-1", 150000, 2).AdjustedRmax, 6)
    End Sub

End Class
