Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Chart

' The X100 Binding Analysis item (008), run through 010's manager by X100ItemTestRunner.
Public Class X100BindingAnalysisTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' One cycle for each (purpose, sample name, binding): a sample injection from 10 s to 20 s on Fc=2, baseline 100 RU
    ' read at 5 s, the report point Binding at 15 s reading the binding above it.
    Private Function MakeResultFile(ParamArray cycles As (Purpose As String, Sample As String, Binding As Double)()) As String
        Dim text As New StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoX100" & vbLf & "env ProcessingUnit=SolratoX100" & vbLf & "filetag ConcUnit=nM" & vbLf)
        For c = 1 To cycles.Length
            text.Append("cycle " & c & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: " & c & vbLf &
                        "curve Sensorgram Fc=2" & vbLf & "keyword AssayStepPurpose = " & cycles(c - 1).Purpose & vbLf)
            If cycles(c - 1).Sample IsNot Nothing Then text.Append("keyword Sample_1_Sample = " & cycles(c - 1).Sample & vbLf & "keyword Sample_1_Conc# = 10" & vbLf)
            text.Append("rpoint 5 2 1 Baseline" & vbLf & "rpoint 15 2 0 Binding" & vbLf & "data" & vbLf)
            For t = 0 To 30
                text.Append(t & " " & (100 + If(t > 10, cycles(c - 1).Binding, 0)) & vbLf)
            Next
            text.Append("end" & vbLf)
        Next
        Return X100ItemTestRunner.MakeResultFile(_folder, text.ToString())
    End Function

    ' Clicks the entry of the bar chart's Tools submenu (its field name) as the user does: the menu's pop-up builds the
    ' entries first.
    Private Shared Sub ClickTool(window As Form, submenu As String, entry As String)
        Dim field = Function(name As String) window.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window)
        Dim tools = DirectCast(field("_toolsMenu"), ContextMenu)
        GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tools, {EventArgs.Empty})
        DirectCast(field(submenu), MenuItem).MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = entry).PerformClick()
    End Sub

    ' Grouped by sample name, the chart has one group for each sample (sorted, "NA" for a cycle without one) holding
    ' the relative responses of Binding in cycle order: series N holds the N-th bar of each group. Coloring by
    ' sample name (which reads the cycles' sample names) shows no error.
    <Fact>
    Public Sub GroupBySampleNameGivesKnownBars()
        Dim blr = MakeResultFile(("Sample", "Analyte A", 20), ("Sample", "Analyte B", 12), ("Sample", "Analyte A", 45),
                                 ("Sample", "Analyte B", 30), ("Control sample", "Control", 33), ("Startup", Nothing, 5))
        Dim groups As String() = Nothing, series As (X As Double, Y As Double)()() = Nothing
        Dim dialogs = X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                Assert.Equal("Bar Chart", manager.CreateEvaluationItem(main, "BindingAnalysis").Name)
                Dim window = Assert.Single(main.MdiChildren)
                ClickTool(window, "_groupByMenuItem", "Sample Name")
                ClickTool(window, "_colorByMenuItem", "Sample Name")
                Dim chart = DirectCast(window.Controls.Find("_barChart", True).Single(), ChartControl)
                groups = chart.PrimaryXAxis.Labels.Select(Function(l) l.Text).ToArray()
                series = chart.Series.Cast(Of ChartSeries)().Select(Function(s) Enumerable.Range(0, s.Points.Count).Select(Function(i) (s.Points(i).X, System.Math.Round(s.Points(i).YValues(0), 3))).ToArray()).ToArray()
            End Sub)
        Assert.Empty(dialogs)
        Assert.Equal({"Analyte A", "Analyte B", "Control", "NA"}, groups)
        Assert.Equal(2, series.Length)
        Assert.Equal({(1.0, 20.0), (2.0, 12.0), (3.0, 33.0), (4.0, 5.0)}, series(0))
        Assert.Equal({(1.0, 45.0), (2.0, 30.0)}, series(1))
    End Sub

    ' A method saved from a bar chart grouped by sample name holds its settings, and applying it makes the same chart.
    <Fact>
    Public Sub SavedMethodMakesTheSameBarChart()
        Dim blr = MakeResultFile(("Sample", "Analyte B", 12), ("Sample", "Analyte A", 20))
        Dim method = Path.Combine(_folder, "bar.evalmethod")
        Dim groups As String() = Nothing
        Dim dialogs = X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "BindingAnalysis")
                ClickTool(Assert.Single(main.MdiChildren), "_groupByMenuItem", "Sample Name")
                manager.SaveMethod(method)
                manager.OpenMethod(main, method, True)
                manager.ShowEvaluationItem(main, "Bar Chart")
                Dim chart = DirectCast(Assert.Single(main.MdiChildren).Controls.Find("_barChart", True).Single(), ChartControl)
                groups = chart.PrimaryXAxis.Labels.Select(Function(l) l.Text).ToArray()
            End Sub)
        Assert.Empty(dialogs)
        Assert.Equal({"Analyte A", "Analyte B"}, groups)
    End Sub

    ' Column labels switched on stay on in a method saved and applied again; the menu entry shows them checked.
    <Fact>
    Public Sub SavedMethodKeepsColumnLabels()
        Dim blr = MakeResultFile(("Sample", "Analyte B", 12), ("Sample", "Analyte A", 20))
        Dim method = Path.Combine(_folder, "labels.evalmethod")
        Dim shown As Boolean, checkedAgain As Boolean
        Dim dialogs = X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "BindingAnalysis")
                Dim field = Function(f As Form, name As String) f.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                DirectCast(field(Assert.Single(main.MdiChildren), "_showColumnLabelsMenuItem"), MenuItem).PerformClick()
                manager.SaveMethod(method)
                manager.OpenMethod(main, method, True)
                manager.ShowEvaluationItem(main, "Bar Chart")
                Dim window = Assert.Single(main.MdiChildren)
                shown = DirectCast(window.Controls.Find("_barChart", True).Single(), ChartControl).Series(0).Style.DisplayText
                GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(field(window, "_toolsMenu"), {EventArgs.Empty})
                checkedAgain = DirectCast(field(window, "_showColumnLabelsMenuItem"), MenuItem).Checked
            End Sub)
        Assert.Empty(dialogs)
        Assert.True(shown)
        Assert.True(checkedAgain)
    End Sub

    ' The y axis is labelled up to its maximum, one label per major unit from the minimum.
    <Fact>
    Public Sub YAxisIsLabelledUpToItsMaximum()
        Dim blr = MakeResultFile(("Sample", "Analyte A", 20), ("Sample", "Analyte B", 37))
        Dim axis As ChartAxis = Nothing
        X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "BindingAnalysis")
                axis = DirectCast(Assert.Single(main.MdiChildren).Controls.Find("_barChart", True).Single(), ChartControl).PrimaryYAxis
            End Sub)
        Dim values = axis.Labels.Select(Function(l) l.DoubleValue).ToArray()
        Assert.Equal(axis.Range.Min, values.First())
        Assert.Equal(axis.Range.Max, values.Last())
        Assert.Equal(CInt((axis.Range.Max - axis.Range.Min) / axis.Range.Interval) + 1, values.Length)
    End Sub

End Class
