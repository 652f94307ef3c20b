Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.X100.Evaluation.EvaluationManagement

' The X100 Plot item (012), run through 010's manager by X100ItemTestRunner.
Public Class X100PlotTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Private _cancelSettings As Boolean

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' One sample cycle of Fc=2 for each concentration; its report point Binding lies 10 + 2.5 * Conc RU above Baseline.
    Private Shared Function Description(ParamArray concentrations As Integer()) As String
        Dim text As New StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoX100" & vbLf & "env ProcessingUnit=SolratoX100" & vbLf)
        For c = 1 To concentrations.Length
            Dim binding = (110 + 2.5 * concentrations(c - 1)).ToString(Globalization.CultureInfo.InvariantCulture)
            text.Append("cycle " & c & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: " & c & vbLf &
                        "curve Sensorgram Fc=2" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf & "keyword Sample_1_Conc# = " & concentrations(c - 1) & vbLf &
                        "rpoint 5 2 1 Baseline" & vbLf & "rpoint 25 2 0 Binding" & vbLf &
                        "data" & vbLf & "0 100" & vbLf & "5 100" & vbLf & "25 " & binding & vbLf & "30 " & binding & vbLf & "end" & vbLf)
        Next
        Return text.ToString()
    End Function

    ' Adds a plot of Binding's relative response against Conc (chosen in the settings dialog) and fits it by Tools >
    ' Curve Fitting > Linear; then runs action on the manager and main form. Returns the dialogs closed meanwhile.
    Private Function RunLinearPlot(action As Action(Of EvaluationManager, Form)) As List(Of String)
        Return X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder, Description(0, 10, 20, 40, 80)),
            Sub(manager, main)
                Assert.NotNull(manager.CreateEvaluationItem(main, "Plot"))
                Dim window = Assert.Single(main.MdiChildren.Where(Function(f) f.Text = "Plot"))
                DirectCast(window.GetType().GetField("_linearMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window), MenuItem).PerformClick()
                action(manager, main)
            End Sub,
            Function(dialog)
                ' The ranking dialog gets None chosen and is then closed as by Esc.
                If dialog.GetType().Name = "RankingSettingsForm" Then DirectCast(dialog.Controls.Find("_noneRadioButton", True).Single(), RadioButton).Checked = True
                If dialog.GetType().Name <> "PlotSettingsForm" OrElse _cancelSettings Then Return False
                DirectCast(dialog.Controls.Find("_xAxisVariableComboBox", True).Single(), ComboBox).SelectedItem = "Conc"
                DirectCast(dialog.Controls.Find("_finishButton", True).Single(), Button).PerformClick()
                Return True
            End Function)
    End Function

    ' The rows of the parameter grid of the plot window named "Plot".
    Private Shared Function FitRows(main As Form) As String()()
        Dim window = Assert.Single(main.MdiChildren.Where(Function(f) f.Text = "Plot" AndAlso Not f.IsDisposed))
        Dim grid = DirectCast(window.Controls.Find("_parameterGridControl", True).Single(), GridControl)
        Return Enumerable.Range(1, grid.RowCount).Select(Function(r) Enumerable.Range(1, 4).Select(Function(c) CStr(grid(r, c).CellValue)).ToArray()).ToArray()
    End Function

    ' The linear fit shows the known slope and intercept of the report points in the plot's parameter grid.
    <Fact>
    Public Sub LinearFitRecoversSlopeAndInterceptOfReportPoints()
        Dim rows As String()() = Nothing
        Dim dialogs = RunLinearPlot(Sub(manager, main) rows = FitRows(main))
        Assert.Empty(dialogs)
        Assert.Equal({"Fc=2", "Linear", "2.5", "10"}, Assert.Single(rows))
    End Sub

    ' A method saved with the plot applies it again: the same variable, report point and fit.
    <Fact>
    Public Sub PlotSavedInMethodOpensWithItsFit()
        Dim method = Path.Combine(_folder, "plot.evalmethod")
        Dim rows As String()() = Nothing
        Dim dialogs = RunLinearPlot(
            Sub(manager, main)
                manager.SaveMethod(method)
                manager.OpenMethod(main, method, True)
                Assert.Equal({"Plot"}, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Select(Function(i) i.Name).ToArray())
                manager.ShowEvaluationItem(main, "Plot")
                rows = FitRows(main)
            End Sub)
        Assert.Empty(dialogs)
        Assert.Equal({"Fc=2", "Linear", "2.5", "10"}, Assert.Single(rows))
    End Sub

    ' Cancelling an edit of the plot's settings keeps its ranking boundary and its fit.
    <Fact>
    Public Sub CancelledSettingsEditKeepsRankingAndFit()
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim ranking As Double
        Dim rows As String()() = Nothing
        Dim dialogs = RunLinearPlot(
            Sub(manager, main)
                Dim plot = manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single()
                Dim settings = Function() plot.GetType().GetProperty("PlotSettings", flags).GetValue(plot)
                settings().GetType().GetProperty("FirstRankingValue", flags).SetValue(settings(), 50.0)
                _cancelSettings = True
                Assert.False(manager.EditEvaluationItem(main, "Plot"))
                ranking = CDbl(settings().GetType().GetProperty("FirstRankingValue", flags).GetValue(settings()))
                Dim window = main.MdiChildren.Single(Function(f) f.Text = "Plot")
                window.GetType().GetMethod("UpdateGridsAndChart", flags).Invoke(window, Nothing)
                rows = FitRows(main)
            End Sub)
        Assert.Equal({"Plot"}, dialogs)
        Assert.Equal(50.0, ranking)
        Assert.Equal({"Fc=2", "Linear", "2.5", "10"}, Assert.Single(rows))
    End Sub

    ' Choosing None in the ranking dialog and then cancelling it keeps the plot's ranking.
    <Fact>
    Public Sub RankingDialogCancelledAfterChoosingNoneKeepsRanking()
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim ranking As String = Nothing, high As Double
        Dim dialogs = RunLinearPlot(
            Sub(manager, main)
                Dim plot = manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single()
                Dim settings = plot.GetType().GetProperty("PlotSettings", flags).GetValue(plot)
                Dim rankingType = settings.GetType().GetProperty("RankingType", flags), highValue = settings.GetType().GetProperty("HighRankingValue", flags)
                rankingType.SetValue(settings, [Enum].Parse(rankingType.PropertyType, "One"))
                highValue.SetValue(settings, 50.0)
                Dim window = main.MdiChildren.Single(Function(f) f.Text = "Plot")
                window.GetType().GetMethod("RankingMenuItem_Click", flags).Invoke(window, {Nothing, EventArgs.Empty})
                ranking = rankingType.GetValue(settings).ToString()
                high = CDbl(highValue.GetValue(settings))
            End Sub)
        Assert.Equal({"New Ranking"}, dialogs)
        Assert.Equal("One", ranking)
        Assert.Equal(50.0, high)
    End Sub

End Class
