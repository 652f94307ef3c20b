Imports System.Windows.Forms
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Syncfusion.Windows.Forms.Grid

' The X100 Kinetics/Affinity item (021, models 005) found among bin/'s X100 items: its wizard is driven as a user
' would (select curves, select data, fit with a model, Finish) and the results window is read.
Public Class X100KineticsAffinityTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' One X100 sample cycle per concentration (nM) of analyte "A" on Fc=2-1, injected from 60 s for contact seconds:
    ' 1:1 binding with ka, kd and Rmax 100 RU plus a drift (RU/s) in every cycle, a point every 0.5 s; binding starts delay s after the injection event.
    Private Function MakeResultFile(ka As Double, kd As Double, concentrations As Double(), contact As Integer, Optional drift As Double = 0, Optional delay As Double = 0) As String
        Dim text As New Text.StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoX100" & vbLf & "env ProcessingUnit=SolratoX100" & vbLf & "env ResulfFileTime=46005.25" & vbLf & "filetag ConcUnit=nM" & vbLf)
        Dim stopTime As Integer = 60 + contact
        For c As Integer = 0 To concentrations.Length - 1
            Dim conc As Double = concentrations(c) * 0.000000001, kobs As Double = ka * conc + kd, req As Double = ka * conc * 100 / kobs
            text.Append(String.Format("cycle {0}" & vbLf & "event 60 33 iSample 1;F30" & vbLf & "event {1} 34 F30" & vbLf & "event {2} 37 F30" & vbLf &
                                      "run 1 Cycle: {0}" & vbLf & "curve Fc=2-1" & vbLf & "sampled" & vbLf & "keyword Fc = 2-1" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
                                      "keyword Sample_1_Sample = A" & vbLf & "keyword Sample_1_Conc# = {3}" & vbLf & "data" & vbLf,
                                      c + 1, stopTime, stopTime + 200, concentrations(c).ToString(Globalization.CultureInfo.InvariantCulture)))
            For t As Double = 0 To stopTime + 200 Step 0.5
                Dim y As Double = If(t <= 60 + delay, 0, req * (1 - System.Math.Exp(-kobs * (System.Math.Min(t, stopTime) - 60 - delay))) * System.Math.Exp(-kd * System.Math.Max(0, t - stopTime))) + drift * t
                text.Append(t.ToString(Globalization.CultureInfo.InvariantCulture) & " " & y.ToString("R", Globalization.CultureInfo.InvariantCulture) & vbLf)
            Next
            text.Append("end" & vbLf)
        Next
        Return X100ItemTestRunner.MakeResultFile(_folder, text.ToString())
    End Function

    ' Answers the item's wizard: Next on the curve and affinity data steps, Kinetics or Affinity on the data step,
    ' then one fit with the named model and Finish.
    Private Shared Function Wizard(model As String, affinity As Boolean) As Func(Of Form, Boolean)
        Dim busy As Boolean = False, fitted As Boolean = False
        Return Function(dialog)
                   If Not dialog.Text.StartsWith("Kinetics / Affinity") Then Return False
                   If busy Then Return True
                   busy = True
                   Try
                       Dim find = Function(name As String) dialog.Controls.Find(name, True).Single()
                       If dialog.Text.Contains("- Select Curves") OrElse dialog.Text.Contains("- Select Affinity Data") Then
                           DirectCast(find("_nextButton"), Button).PerformClick()
                       ElseIf dialog.Text.Contains("- Select Data") Then
                           DirectCast(find(If(affinity, "_affinityButton", "_kineticsButton")), Button).PerformClick()
                       ElseIf Not fitted Then
                           fitted = True
                           Dim models = DirectCast(find("_newFitCb"), ComboBox)
                           models.SelectedIndex = models.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = model)
                           DirectCast(find("_fitButton"), Button).PerformClick()
                       Else
                           DirectCast(find(If(DirectCast(find("_currentFitsListBox"), ListBox).Items.Count > 0, "_finishButton", "_cancelButton")), Button).PerformClick()
                       End If
                   Finally
                       busy = False
                   End Try
                   Return True
               End Function
    End Function

    ' Moves the Adjust Injection Start dialog's cursor to 5 s and presses OK.
    Private Shared Function AdjustInjectionStart(dialog As Form) As Boolean
        If dialog.Text <> "Adjust Injection Start" Then Return False
        Dim charts = dialog.Controls.Find("_chart", True)
        Dim control = charts.First(Function(c) c.GetType().Name = "KinChartControl")
        Dim cursor = control.GetType().GetField("_verticalCursorId", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(control)
        Solrato.Data.DataManagementBase.BChart5.cCursorMove(charts.OfType(Of AxBchartLib.AxBchart)().Single().lChart, CInt(cursor), 5.0, 0.0)
        DirectCast(dialog.Controls.Find("_okButton", True).Single(), Button).PerformClick()
        Return True
    End Function

    ' The value of the results window's grid in the row of the global values under the column header.
    Private Shared Function Result(window As Form, grid As String, header As String) As Double
        Dim table = DirectCast(window.Controls.Find(grid, True).Single(), GridControl)
        Dim column = Enumerable.Range(0, table.ColCount + 1).Single(Function(c) table(0, c).Text = header)
        Return If(TypeOf table(1, column).Tag Is Double, CDbl(table(1, column).Tag), Double.Parse(table(1, column).Text, Globalization.CultureInfo.InvariantCulture))
    End Function

    ' A 1:1 Binding fit of the kinetic cycles recovers the rate constants, KD and Rmax the data were made with.
    <Fact>
    Public Sub OneToOneFitRecoversKaKdKDAndRmax()
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(100000.0, 0.001, {6.25, 12.5, 25, 50, 100}, 90),
            Sub(manager, main)
                Dim item = manager.CreateEvaluationItem(main, "KineticsAffinity")
                Assert.NotNull(item)
                Dim window As Form = Assert.Single(main.MdiChildren)
                Assert.Equal(100000.0, Result(window, "_parametersGrid", "ka (1/Ms)"), 100000.0 * 0.005)
                Assert.Equal(0.001, Result(window, "_parametersGrid", "kd (1/s)"), 0.001 * 0.005)
                Assert.Equal(100.0, Result(window, "_parametersGrid", "Rmax (RU)"), 0.5)
                Assert.Equal(0.00000001, Result(window, "_reportGrid", "KD (M)"), 0.00000001 * 0.005)
                Assert.Equal(100.0, Result(window, "_reportGrid", "Rmax (RU)"), 0.5)
            End Sub, Wizard("1:1 Binding", False))
        Assert.Empty(dialogs)
    End Sub

    ' A Steady State Affinity fit of the responses at the end of long injections gives the KD of the binding.
    <Fact>
    Public Sub SteadyStateAffinityGivesKD()
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(100000.0, 0.01, {25, 50, 100, 200, 400, 800}, 600),
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "KineticsAffinity")
                Dim window As Form = Assert.Single(main.MdiChildren)
                Assert.Equal(0.0000001, Result(window, "_reportGrid", "KD (M)"), 0.0000001 * 0.01)
            End Sub, Wizard("Steady State Affinity", True))
        Assert.Empty(dialogs)
    End Sub

    ' The blank cycles (zero concentration) are averaged and subtracted from the sample curves before the fit, so a drift
    ' they share leaves the rate constants as they were made.
    <Fact>
    Public Sub BlankCyclesAreSubtractedBeforeTheFit()
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(100000.0, 0.001, {0, 6.25, 12.5, 25, 50, 100, 0}, 90, 0.05),
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "KineticsAffinity")
                Dim window As Form = Assert.Single(main.MdiChildren)
                Assert.Equal(100000.0, Result(window, "_parametersGrid", "ka (1/Ms)"), 100000.0 * 0.005)
                Assert.Equal(0.001, Result(window, "_parametersGrid", "kd (1/s)"), 0.001 * 0.005)
            End Sub, Wizard("1:1 Binding", False))
        Assert.Empty(dialogs)
    End Sub

    ' Adjust Injection Start moves the curves so that a binding recorded 5 s after the injection event starts at 0 (the curves
    ' keep their own time and baseline offsets): the 1:1 fit then recovers the rate constants.
    <Fact>
    Public Sub AdjustedInjectionStartFitsDelayedBinding()
        Dim wizard = X100KineticsAffinityTests.Wizard("1:1 Binding", False), adjusted = False
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(100000.0, 0.001, {6.25, 12.5, 25, 50, 100}, 90, 0, 5),
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "KineticsAffinity")
                Dim window As Form = Assert.Single(main.MdiChildren)
                Assert.Equal(100000.0, Result(window, "_parametersGrid", "ka (1/Ms)"), 100000.0 * 0.005)
                Assert.Equal(0.001, Result(window, "_parametersGrid", "kd (1/s)"), 0.001 * 0.005)
            End Sub,
            Function(dialog)
                If AdjustInjectionStart(dialog) Then Return True
                If Not adjusted AndAlso dialog.Text.Contains("- Select Curves") Then
                    adjusted = True
                    dialog.BeginInvoke(New MethodInvoker(Sub() DirectCast(dialog.Controls.Find("_modifyInjectionStartButton", True).Single(), Button).PerformClick()))
                    Return True
                End If
                Return wizard(dialog)
            End Function)
        Assert.Empty(dialogs)
    End Sub

    ' A method saved with the fitted item and applied to the result file again creates the item and fits it anew.
    <Fact>
    Public Sub MethodFitsTheResultFileAgain()
        Dim blr = MakeResultFile(100000.0, 0.001, {6.25, 12.5, 25, 50, 100}, 90), method = Path.Combine(_folder, "kinetics.evalmethod")
        Dim dialogs = X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "KineticsAffinity")
                manager.SaveMethod(method)
                manager.CloseFile()
                manager.OpenFile(main, blr)
                manager.OpenMethod(main, method, True)
                manager.ShowEvaluationItem(main, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single(Function(i) i.ClassName = "KineticsAffinity").Name)
                Assert.Equal(0.00000001, Result(main.ActiveMdiChild, "_reportGrid", "KD (M)"), 0.00000001 * 0.005)
            End Sub, Wizard("1:1 Binding", False))
        Assert.Empty(dialogs)
    End Sub

    ' A saved evaluation whose item was made by a method with a model this computer lacks: editing it with a changed
    ' injection start, so that the fit step refits the method's model, says the model is not found and offers the
    ' default model.
    <Fact>
    Public Sub EditRefitWithUnknownModelSaysNotFound()
        Dim blr = MakeResultFile(100000.0, 0.001, {6.25, 12.5, 25, 50, 100}, 90), method = Path.Combine(_folder, "kinetics.evalmethod"), evaluation = Path.Combine(_folder, "kinetics.x100eval")
        Dim wizard = X100KineticsAffinityTests.Wizard("1:1 Binding", False), editing = False, adjusted = False, chosen = False, messages As New List(Of String), offered As String = Nothing
        Using New DatabaseServerFixture()
            Solrato.X100.SecurityManagement.SecurityManager.Instance.CheckUserAndSetCurrentUser(Solrato.X100.SecurityManagement.SecurityManager.ApplicationType.Evaluation)
            Dim dialogs = X100ItemTestRunner.Run(blr,
                Sub(manager, main)
                    manager.CreateEvaluationItem(main, "KineticsAffinity")
                    manager.SaveMethod(method)
                    manager.OpenMethod(main, method, True)
                    Assert.True(manager.SaveFileAs(Nothing, evaluation))
                    manager.CloseFile()
                    Dim latin1 = Text.Encoding.GetEncoding(28591)
                    File.WriteAllBytes(evaluation, latin1.GetBytes(latin1.GetString(File.ReadAllBytes(evaluation)).Replace("<Model Name=""1:1 Binding""", "<Model Name=""1:1 Bindinx""")))
                    manager.OpenFile(main, evaluation)
                    editing = True
                    manager.EditEvaluationItem(main, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single().Name)
                End Sub,
                Function(dialog)
                    Dim text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    If text IsNot Nothing Then messages.Add(CStr(text.GetValue(dialog)))
                    Dim yes = dialog.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                    If yes IsNot Nothing Then yes.PerformClick() ' the cancel question
                    If Not editing OrElse text IsNot Nothing Then Return wizard(dialog)
                    If AdjustInjectionStart(dialog) Then Return True
                    If Not dialog.Text.StartsWith("Kinetics / Affinity") Then Return False
                    If Not adjusted AndAlso dialog.Text.Contains("- Select Curves") Then
                        adjusted = True
                        dialog.BeginInvoke(New MethodInvoker(Sub() DirectCast(dialog.Controls.Find("_modifyInjectionStartButton", True).Single(), Button).PerformClick()))
                        Return True
                    End If
                    Dim models = dialog.Controls.Find("_newFitCb", True)
                    If models.Length = 0 AndAlso dialog.Text.Contains("- Select Data") Then
                        If Not chosen Then dialog.BeginInvoke(New MethodInvoker(Sub() DirectCast(dialog.Controls.Find("_kineticsButton", True).Single(), Button).PerformClick()))
                        chosen = True
                        Return True
                    End If
                    If models.Length = 0 Then Return wizard(dialog)
                    If offered Is Nothing Then dialog.BeginInvoke(New MethodInvoker(Sub() DirectCast(dialog.Controls.Find("_cancelButton", True).Single(), Button).PerformClick()))
                    offered = models(0).Text
                    Return True
                End Function)
            Assert.DoesNotContain("Error", dialogs)
        End Using
        Assert.Contains("Model '1:1 Bindinx' not found", messages)
        Assert.Equal("1:1 Binding", offered)
    End Sub

    ' Models > Kinetics (Model Administration, called directly as the menu does: the menu stays behind the Plus Package
    ' check): New with the predefined 1:1 Binding as template, named in the equation editor and saved to User.model;
    ' opened again, the list shows the user model read back, which is removed.
    <Fact>
    Public Sub UserModelMadeFromTemplateIsListedAgainAndRemoved()
        ' User.model is kept in AppData beside the program (010 GetSpecialFolder), a folder the installation holds
        ' (build.sh makes bin/AppData); beside the test runner it is made here.
        Dim appData = Path.Combine(Application.StartupPath, "AppData"), made = Not Directory.Exists(appData)
        Directory.CreateDirectory(appData)
        Dim listed As New List(Of String()), answered As New List(Of Form)
        Try
            Dim dialogs = X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
                Sub(manager, main)
                    Dim create As New Solrato.X100.Evaluation.KineticsAffinity.ModelAdministration(main, "Kinetics")
                    Dim remove As New Solrato.X100.Evaluation.KineticsAffinity.ModelAdministration(main, "Kinetics")
                End Sub,
                Function(dialog)
                    If answered.Contains(dialog) Then Return True
                    Dim click = Sub(name As String) DirectCast(dialog.Controls.Find(name, True).Single(), Button).PerformClick()
                    Select Case dialog.Text
                        Case "Kinetics Models"
                            answered.Add(dialog)
                            Dim grid = DirectCast(dialog.Controls.Find("_grid", True).Single(), GridControl)
                            Dim names = Function() Enumerable.Range(1, grid.RowCount).Select(Function(r) grid(r, 3).Text).ToArray()
                            Dim selectRow = Sub(name As String)
                                                grid.Selections.Clear()
                                                grid.Selections.SelectRange(GridRangeInfo.Row(Array.IndexOf(names(), name) + 1), True)
                                            End Sub
                            dialog.BeginInvoke(New MethodInvoker(Sub()
                                                                     listed.Add(names())
                                                                     If listed.Count = 1 Then
                                                                         selectRow("1:1 Binding")
                                                                         click("_newButton")
                                                                     ElseIf names().Contains("My 1:1") Then
                                                                         selectRow("My 1:1")
                                                                         click("_removeButton")
                                                                         listed.Add(names())
                                                                     End If
                                                                     click("_closeButton")
                                                                 End Sub))
                        Case "Edit Model"
                            answered.Add(dialog)
                            dialog.Controls.Find("_modelNameTextBox", True).Single().Text = "My 1:1"
                            dialog.BeginInvoke(New MethodInvoker(Sub() click("_okButton")))
                        Case Else ' the template and removal questions: Yes
                            Dim yes = dialog.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                            If yes Is Nothing Then Return False
                            yes.PerformClick()
                    End Select
                    Return True
                End Function)
            Assert.Empty(dialogs)
            Assert.Contains("1:1 Binding", listed(0))
            Assert.DoesNotContain("My 1:1", listed(0))
            Assert.Contains("My 1:1", listed(1))
            Assert.DoesNotContain("My 1:1", listed(2))
            Assert.DoesNotContain("My 1:1", File.ReadAllText(Path.Combine(appData, "User.model")))
        Finally
            If made Then Directory.Delete(appData, True)
        End Try
    End Sub

End Class
