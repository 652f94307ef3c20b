Imports System.Reflection
Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.KineticsAffinity

' The screen jobs of part 031 as the S200 program runs them: a screen made with the Create wizard in the manager,
' its fits, and the steps the menu commands take on them.
Public Class KineticsAffinityScreenTests
    Implements IDisposable

    Private ReadOnly _kinetics As New KineticsAffinityTests()
    Private ReadOnly _shown As New List(Of String)

    Public Sub Dispose() Implements IDisposable.Dispose
        _kinetics.Dispose()
    End Sub

    ' Opens a made result file in a manager whose item creators come from bin/, creates the screen className as
    ' Evaluation > Create does (wizard: Create, then Finish), fits all its curve sets as the Fit command does and runs
    ' action; inEditForm runs in the wizard's screening form before Finish. Any other dialog is noted and closed.
    Private Sub WithScreen(className As String, action As Action(Of EvaluationManager, MdiParentBaseForm, ScreeningItemBase), Optional inEditForm As Action(Of Form) = Nothing)
        Dim blr = If(className = "KineticScreen", _kinetics.MakeResultFile(100000.0, 0.001, {25, 100}, 180),
                                                  _kinetics.MakeResultFile(1000000.0, 0.01, {2.5, 5, 10, 20, 40, 80}, 360))
        S200ItemTestRunner.Run(blr, Sub(manager, main)
                                        Dim item = DirectCast(manager.CreateEvaluationItem(main, className), ScreeningItemBase)
                                        Assert.True(item IsNot Nothing, String.Join(" | ", _shown))
                                        FitAll(item.ModelFits)
                                        action(manager, main, item)
                                    End Sub,
                               Function(dialog)
                                   If TypeOf dialog Is MainScreeningForm AndAlso inEditForm IsNot Nothing Then
                                       inEditForm(dialog)
                                       inEditForm = Nothing
                                   End If
                                   If TypeOf dialog Is ScreeningMethodForm Then ' Save Method: a click on the first settings row
                                       Dim grid = AllControls(dialog).OfType(Of Syncfusion.Windows.Forms.Grid.GridControl)().Single(), cell = grid.RangeInfoToRectangle(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cell(1, 2))
                                       GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New MouseEventArgs(MouseButtons.Left, 1, cell.X + 2, cell.Y + 2, 0)})
                                   End If
                                   Dim answer = dialog.Controls.Find("_createButton", True).Concat(dialog.Controls.Find("_finishButton", True)).Concat(dialog.Controls.Find("_okButton", True)).OfType(Of Button)().FirstOrDefault()
                                   If answer IsNot Nothing Then
                                       answer.PerformClick()
                                   Else
                                       _shown.Add(dialog.Text & ": " & String.Join(" ", AllControls(dialog).Select(Function(c) c.Text)))
                                   End If
                                   Return answer IsNot Nothing
                               End Function)
        Assert.DoesNotContain(_shown, Function(text) text.StartsWith("Error"))
    End Sub

    ' Runs the handler the screen's form runs when its menu command's dialog closes with OK (MainScreeningControl).
    Private Shared Sub Raise(main As MdiParentBaseForm, handler As String, e As EventArgs)
        Dim control = AllControls(Assert.Single(main.MdiChildren)).OfType(Of MainScreeningControl)().Single()
        GetType(MainScreeningControl).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {control, e})
    End Sub

    ' Clicks a command of the screen's tool strip (MasterControl) in form.
    Private Shared Sub Click(form As Form, name As String)
        Dim items = AllControls(form).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).ToList()
        items.AddRange(items.OfType(Of ToolStripDropDownItem)().SelectMany(Function(d) d.DropDownItems.Cast(Of ToolStripItem)()).ToList())
        items.Single(Function(i) i.Name = name).PerformClick()
    End Sub

    ' Fit: each curve set with a parallel fit, as the Fit dialog runs it.
    Private Shared Sub FitAll(fits As IEnumerable(Of ModelFit))
        Dim parallelFit As New ParallelFit(fits.Select(Function(f) New ParallelFitModel(f)).ToArray(), New ParallelFitProgress(Sub(m)
                                                                                                                                  End Sub), New ParallelFitCancellation())
        parallelFit.Run()
        Assert.All(fits, Sub(f) Assert.True(f.HasResults, f.Message))
    End Sub

    ' File > Save As .bme and File > Open: the screen, its fit results and its hidden-rejected filter come back.
    <Fact>
    Public Sub ScreenOutlastsSaveAndOpenOfTheEvaluationFile()
        WithScreen("KineticScreen", Sub(manager, main, item)
                                        Dim bme = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bme")
                                        Try
                                            item.ModelFits.Filter.RejectedVisible = False
                                            Assert.True(manager.SaveFileAs(bme))
                                            manager.CloseFile()
                                            manager.OpenFile(main, bme)
                                            Dim reopened = DirectCast(manager.EvaluationItems(item.Name), ScreeningItemBase)
                                            reopened.TriggerOpenItemSpecific()
                                            Dim fit As ModelFit = Assert.Single(reopened.Fits)
                                            Assert.True(fit.HasResults)
                                            Assert.InRange(fit.ParameterValue(ParamName.KA).Value, 98000.0, 102000.0)
                                            Assert.False(reopened.ModelFits.Filter.RejectedVisible)
                                        Finally
                                            File.Delete(bme)
                                        End Try
                                    End Sub)
    End Sub

    ' File > Save Method and Apply Method: the screen goes into the method with its remove-ranges settings and its model's
    ' parameter settings (Rmax constant at 40 RU) and comes back from it on the same result file, fitting with them.
    <Fact>
    Public Sub ScreenOutlastsSaveAndApplyOfTheMethod()
        WithScreen("KineticScreen", Sub(manager, main, item)
                                        Dim method = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".evalmethod")
                                        Try
                                            item.ModelFits.CutSettings.StartEnd = 2
                                            Dim rmax = item.Fits.Single().ModelBase.ParametersTemplate.Cast(Of TemplateParameterItem)().Single(Function(p) p.Name = "Rmax")
                                            rmax.Fit = Solrato.Math.ParameterFit.Constant
                                            rmax.StartValueExpression = "40"
                                            manager.SaveMethod(method)
                                            manager.OpenMethod(main, method, False)
                                            Dim applied As ScreeningItemBase = Assert.Single(manager.EvaluationItems.OfType(Of ScreeningItemBase)())
                                            Assert.NotSame(item, applied)
                                            Assert.Equal(2.0F, applied.ModelFits.CutSettings.StartEnd)
                                            Dim fit As ModelFit = Assert.Single(applied.Fits)
                                            Assert.Equal("1:1 Binding", fit.ModelBase.ModelName)
                                            FitAll(applied.Fits)
                                            Assert.Equal(40.0, fit.ReportParameterValue("Rmax (RU)").Value, 6)
                                        Finally
                                            File.Delete(method)
                                        End Try
                                    End Sub)
    End Sub

    ' Apply Method with a method whose screen names a model this computer lacks: that screen is not made and its
    ' failure is listed, while the result file stays open.
    <Fact>
    Public Sub MethodWithAnUnknownModelFailsOnlyItsScreen()
        WithScreen("KineticScreen", Sub(manager, main, item)
                                        Dim method = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".evalmethod")
                                        Try
                                            manager.SaveMethod(method)
                                            File.WriteAllText(method, File.ReadAllText(method).Replace("Name=""1:1 Binding""", "Name=""No Such Model"""))
                                            manager.OpenMethod(main, method, False)
                                            Assert.True(manager.IsFileOpen)
                                            Assert.Empty(manager.EvaluationItems.OfType(Of ScreeningItemBase)())
                                        Finally
                                            File.Delete(method)
                                        End Try
                                    End Sub)
        Assert.Contains(_shown, Function(text) text.Contains("Model 'No Such Model' not found"))
    End Sub

    ' Fit Settings > Parameters: Rmax made constant at 40 RU (half the true Rmax) is applied to the curve set, and the
    ' next fit keeps Rmax at 40 and moves ka away from the true value.
    <Fact>
    Public Sub FitSettingsConstantRmaxChangesTheFit()
        WithScreen("KineticScreen", Sub(manager, main, item)
                                        Dim fit = item.ModelFits.Current
                                        Dim template = fit.ModelBase.Clone()
                                        template.ResetParameters()
                                        template.AddCurveSet(fit.CurveSet, String.Empty)
                                        Dim rmax = template.ParametersTemplate.Cast(Of TemplateParameterItem)().Single(Function(p) p.Name = "Rmax")
                                        rmax.Fit = Solrato.Math.ParameterFit.Constant
                                        rmax.StartValueExpression = "40"
                                        Raise(main, "_masterControl_PropertiesChanged", New PropertiesChangedEventArgs(ApplyTo.Cleared, template, False, False, Nothing))
                                        Assert.False(fit.HasResults)
                                        FitAll(item.Fits)
                                        Assert.Equal(40.0, fit.ReportParameterValue("Rmax (RU)").Value, 6)
                                        Assert.NotInRange(fit.ParameterValue(ParamName.KA).Value, 90000.0, 110000.0)
                                    End Sub)
    End Sub

    ' Report Point Settings: a report point 10 s after injection start (far from steady state) replaces the default
    ' one 4 s before injection stop; the fit's results are dropped and the responses it fits fall.
    <Fact>
    Public Sub ReportPointSettingsMoveTheAffinityResponses()
        WithScreen("AffinityScreen", Sub(manager, main, item)
                                         Dim fit = item.ModelFits.Current
                                         Dim before As Double() = Nothing, after As Double() = Nothing, concentrations As Double() = Nothing
                                         fit.CurveSet.GetSubset(0).GetResponseVsMolarConcentration(before, concentrations)
                                         Dim settings = fit.ReportPointSettings.Clone()
                                         settings.Position = 10
                                         settings.Relative = EnumsAndHelp.RelativeToInjection.AfterInjectionStart
                                         Raise(main, "_masterControl_ReportPointChanged", New ReportPointChangedEventArgs(ApplyTo.Cleared, settings))
                                         Assert.False(fit.HasResults)
                                         fit.CurveSet.GetSubset(0).GetResponseVsMolarConcentration(after, concentrations)
                                         Assert.InRange(after.Last() / before.Last(), 0.3, 0.8)
                                     End Sub)
    End Sub

    ' Customize Export: of the fit's export columns only kd is chosen (Export Data Columns dialog); once the details
    ' pane shows the fit again, Export to XML writes the fit's export table with that column alone.
    <Fact>
    Public Sub CustomizedExportColumnsAreExported()
        WithScreen("KineticScreen", Sub(manager, main, item)
                                        Dim xml = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
                                        Try
                                            Dim fit = item.ModelFits.Current, model = fit.ModelBase
                                            Using dialog As New ExportDataColumnDialog(model.CustomizeDataForExportProvider.GetColumnsDefinition(model.ModelType, model), ExportDataColumnDefinitionList.CreateFactoryColumns(model.ModelType, model),
                                                                                       ExportDataColumnDefinitionList.CreateTemplateColumns(model.ModelType, model), True, model.ModelName)
                                                dialog.Columns.HideAll()
                                                dialog.Columns.GetColumn("kd (1/s)").Visible = True
                                                For Each m In fit.GetModelsWithFits(model.ModelName)
                                                    dialog.Columns.CopyAllTo(m.CustomizeDataForExportProvider.GetColumnsDefinition(m.ModelType, m))
                                                Next
                                            End Using
                                            Raise(main, "_masterControl_CustomizeExportChanged", EventArgs.Empty)
                                            manager.ExportToXML(xml)
                                            Dim document As New Xml.XmlDocument()
                                            document.Load(xml)
                                            Dim table = document.SelectSingleNode("//Table[@Name='Export Data']")
                                            Assert.Equal({"kd (1/s)"}, table.SelectNodes("*[starts-with(name(), 'Column')]").Cast(Of Xml.XmlNode)().Select(Function(n) n.InnerText.Trim()).Where(Function(t) t <> "").ToArray())
                                        Finally
                                            File.Delete(xml)
                                        End Try
                                    End Sub)
    End Sub

    ' Export to Excel: the screen's sheet holds its results table with the fitted KD under its column.
    <Fact>
    Public Sub ExcelExportHoldsTheScreenResults()
        WithScreen("KineticScreen", Sub(manager, main, item)
                                        Dim xls = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xls")
                                        Try
                                            manager.ExportToExcel(xls)
                                            Using stream As FileStream = File.OpenRead(xls)
                                                Dim sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(stream).GetSheet(item.Name)
                                                Dim rows = Enumerable.Range(0, sheet.LastRowNum + 1).Select(Function(r) If(sheet.GetRow(r) Is Nothing, New String() {}, sheet.GetRow(r).Cells.Select(Function(c) c.ToString()).ToArray())).ToList()
                                                Dim header = rows.FindIndex(Function(r) r.Contains("KD (M)"))
                                                Assert.True(header >= 0, String.Join(vbLf, rows.Select(Function(r) String.Join(vbTab, r))))
                                                Dim kd = Double.Parse(rows(header + 1)(Array.IndexOf(rows(header), "KD (M)")), Globalization.CultureInfo.CurrentCulture)
                                                Assert.InRange(kd, 0.0000000096, 0.0000000104)
                                            End Using
                                        Finally
                                            File.Delete(xls)
                                        End Try
                                    End Sub)
    End Sub

    ' Annotations: an annotation with a comment given to the fit becomes a column of the results table that shows the comment.
    <Fact>
    Public Sub AnnotationBecomesAResultsColumn()
        WithScreen("KineticScreen", Sub(manager, main, item)
                                        Dim annotation As New Solrato.S200.Evaluation.Shared.Annotation(Guid.NewGuid(), "Purity"), comment As New Solrato.S200.Evaluation.Shared.Comment(Guid.NewGuid(), "low")
                                        annotation.Comments.Add(comment)
                                        item.ModelFits.Annotations.Add(annotation)
                                        item.ModelFits.Current.AnnotationMapping(annotation) = comment
                                        Dim columns = DirectCast(Assert.Single(main.MdiChildren), ScreeningResultsForm).Columns
                                        Assert.True(columns.UpdateAnnotationColumns(item.MarkerNames))
                                        Raise(main, "_masterControl_AnnotationsChanged", New ItemsChangedEventArgs(item.Fits))
                                        Dim column = columns.Cast(Of ColumnDefinition)().Single(Function(c) c.Name = "Annot:Purity")
                                        Assert.Equal("low", column.GetValue(item.ModelFits.Current).Text)
                                    End Sub)
    End Sub

    ' Tools > Hide Rejected hides the rejected fit; Clear Flags clears the flagged one (both in the screen's edit form).
    <Fact>
    Public Sub HideRejectedAndClearFlags()
        Dim visibleAfterHide As Integer = -1, statusAfterClear As FitStatus
        WithScreen("KineticScreen", Sub(manager, main, item)
                                        Assert.Equal(0, visibleAfterHide)
                                        Assert.Equal(FitStatus.Cleared, statusAfterClear)
                                        Assert.False(item.ModelFits.Filter.RejectedVisible)
                                    End Sub,
                    Sub(form)
                        Dim fits = DirectCast(form, MainScreeningForm).KinData, fit = fits.ModelFits.Single()
                        fit.ChangeFitStatus(FitStatus.Rejected)
                        Click(form, "_hideRejectedMenuItem")
                        visibleAfterHide = fits.Filter.BuildQuery(fits.ModelFits).Count()
                        fit.ChangeFitStatus(FitStatus.Flagged)
                        Click(form, "_clearFlagsButton")
                        statusAfterClear = fit.FitStatus
                    End Sub)
    End Sub

End Class
