Imports System.Reflection
Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.EvaluationManagement

' Runs S200 evaluation items as the program does: the manager finds them by globbing the program folder, here bin/.
Friend Module S200ItemTestRunner

    ' Two sample cycles of flow cell 1 with a report point "Binding" in cycle 1.
    Friend Const Description As String =
        "desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf & "env ProcessingUnit=SolratoS200" & vbLf & "env ResulfFileTime=46005.25" & vbLf &
        "cycle 1" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 1" & vbLf &
        "curve Sensorgram Fc=1" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
        "rpoint 25 2 0 Binding" & vbLf & "data" & vbLf & "0 100" & vbLf & "10 100" & vbLf & "20 160" & vbLf & "24 149" & vbLf & "24.5 150" & vbLf & "25 151" & vbLf & "25.5 152" & vbLf & "26 153" & vbLf & "30 150" & vbLf & "end" & vbLf &
        "cycle 2" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "run 1 Cycle: 2" & vbLf &
        "curve Sensorgram Fc=1" & vbLf & "sampled" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf & "data" & vbLf & "0 100" & vbLf & "30 190" & vbLf & "end" & vbLf

    ' Writes the description as a .blr in folder with the BData2 stand-in's tool (bin/native/mkblr).
    Friend Function MakeResultFile(folder As String, Optional description As String = S200ItemTestRunner.Description) As String
        Directory.CreateDirectory(folder)
        Dim text = Path.Combine(folder, "run.txt"), blr = Path.Combine(folder, "run.blr")
        File.WriteAllText(text, description)
        Dim tool = Process.Start(New ProcessStartInfo(Path.Combine(BinFolder, "native", "mkblr"), """" & text & """ """ & blr & """") With {.UseShellExecute = False})
        tool.WaitForExit()
        Assert.Equal(0, tool.ExitCode)
        Return blr
    End Function

    ' A control and every control inside it.
    Friend Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private ReadOnly Property BinFolder As String
        Get
            Return Path.GetDirectoryName(GetType(S200ItemTestRunner).Assembly.Location)
        End Get
    End Property

    ' Opens blr in a manager whose item creators come from bin/ (the runner's own folder is the startup path here),
    ' runs action and answers every dialog by closing it, unless answer (when given) answers it and returns True;
    ' returns the closed dialogs' titles.
    Friend Function Run(blr As String, action As Action(Of EvaluationManager, MdiParentBaseForm), Optional answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        Using main As New MdiParentBaseForm(), timer As New Timer With {.Interval = 100}
            main.IsMdiContainer = True
            main.Show()
            AddHandler timer.Tick, Sub()
                                       For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToList()
                                           If answer IsNot Nothing AndAlso answer(dialog) Then Continue For
                                           shown.Add(dialog.Text)
                                           dialog.Close()
                                       Next
                                   End Sub
            timer.Start()
            Dim manager As New EvaluationManager(main, "S200Eval", "1.0", 1, 0, False, FitStatistics.StandardError, True)
            GetType(EvaluationManager).GetField("_evaluationItemCreators", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(manager,
                Activator.CreateInstance(GetType(EvaluationItemCreatorCollection), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {BinFolder}, Nothing))
            manager.OpenFile(main, blr)
            action(manager, main)
            manager.CloseFile()
        End Using
        Return shown
    End Function

End Module

Public Class S200SensorgramTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    <Fact>
    Public Sub ShowsSensorgramOfOpenedResultFile()
        Dim dialogs = Run(MakeResultFile(_folder), Sub(manager, main)
                                                       Dim item = manager.CreateEvaluationItem(main, "Sensorgram")
                                                       Assert.NotNull(item)
                                                       Assert.Equal("Sensorgram", item.Name)
                                                       Dim window As Form = Assert.Single(main.MdiChildren)
                                                       Assert.True(window.Visible)
                                                       Dim chart = DirectCast(window.Controls.Find("_bChart", True).Single(), AxBchartLib.AxBchart)
                                                       ' The chart's first curves are the two cycles' sensorgrams, with all their points.
                                                       Assert.Equal({9, 2}, {Solrato.Data.DataManagementBase.BChart5.cCrvGetNoPts(chart.lChart, 1), Solrato.Data.DataManagementBase.BChart5.cCrvGetNoPts(chart.lChart, 2)})
                                                   End Sub)
        Assert.Empty(dialogs)
    End Sub

    <Fact>
    Public Sub CancelledAdjustmentDialogKeepsTheCurvesShown()
        Dim dialogs = Run(MakeResultFile(_folder), Sub(manager, main)
                                                       manager.CreateEvaluationItem(main, "Sensorgram")
                                                       Dim window As Form = main.MdiChildren.Single()
                                                       ' Tools > Sensorgram Adjustment..., which the runner closes (Cancel); then the chart is drawn again.
                                                       DirectCast(window.GetType().GetField("_adjustSensorgramToolsMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window), MenuItem).PerformClick()
                                                       window.GetType().GetMethod("UpdateChart", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, Nothing)
                                                       Dim chart = DirectCast(window.Controls.Find("_bChart", True).Single(), AxBchartLib.AxBchart)
                                                       ' Both cycles' sensorgrams are drawn again, under new curve ids.
                                                       Assert.Equal({9, 2}, Enumerable.Range(1, 10).Select(Function(id) Solrato.Data.DataManagementBase.BChart5.cCrvGetNoPts(chart.lChart, id)).Where(Function(n) n > 0))
                                                   End Sub)
        Assert.Single(dialogs)
    End Sub

    ' Tools > Sensorgram Adjustment, response 0 at the injection start and (normalize) 100 at the report point Binding,
    ' which cycle 2 lacks: the program asks whether to go on, and after No (adjustment off) asks no more.
    <Fact>
    Public Sub DecliningANormalizingAdjustmentThatFitsNotAllSensorgramsIsAskedOnce()
        Dim answered As New HashSet(Of Form), questions = 0
        Dim click = Sub(dialog As Form, name As String) dialog.BeginInvoke(New Action(AddressOf AllControls(dialog).OfType(Of Button)().First(Function(b) b.Name = name OrElse b.Text.Replace("&", "") = name).PerformClick))
        Dim dialogs = Run(MakeResultFile(_folder), Sub(manager, main)
                                                       manager.CreateEvaluationItem(main, "Sensorgram")
                                                       Dim window As Form = Assert.Single(main.MdiChildren)
                                                       DirectCast(window.GetType().GetField("_adjustSensorgramToolsMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window), MenuItem).PerformClick()
                                                   End Sub,
                          Function(dialog)
                              If Not answered.Add(dialog) Then Return True
                              If dialog.Name = "AdjustSensorgramDialog" Then
                                  DirectCast(dialog.Controls.Find("_yAdjustInjectionEventRadioButton", True).Single(), RadioButton).Checked = True
                                  DirectCast(dialog.Controls.Find("_yAdjustInjectionEventComboBox", True).Single(), ComboBox).SelectedIndex = 0
                                  DirectCast(dialog.Controls.Find("_enableNormalizeCheckBox", True).Single(), CheckBox).Checked = True
                                  DirectCast(dialog.Controls.Find("_y2AdjustReportPointRadioButton", True).Single(), RadioButton).Checked = True
                                  DirectCast(dialog.Controls.Find("_y2AdjustReportPointComboBox", True).Single(), ComboBox).SelectedItem = "Binding"
                                  click(dialog, "OK")
                              ElseIf AllControls(dialog).Any(Function(c) c.Text.Replace("&", "") = "No") Then
                                  ' The same question a second time is answered Yes, which leaves the loop.
                                  questions += 1
                                  click(dialog, If(questions = 1, "No", "Yes"))
                              Else
                                  Return False
                              End If
                              Return True
                          End Function)
        Assert.Empty(dialogs)
        Assert.Equal(1, questions)
    End Sub

End Class
