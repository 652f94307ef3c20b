Imports System.Windows.Forms
Imports System.Xml
Imports Solrato.Data.DataManagementBase
Imports Solrato.S200.Evaluation.EvaluationManagement

Public Class S200EvaluationManagementTests
    Implements IDisposable

    ' Two sample cycles of flow cells 1 and 2 from an S200 instrument.
    Private Const Description As String =
        "desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf & "env ProcessingUnit=SolratoS200" & vbLf & "env ResulfFileTime=46005.25" & vbLf &
        "cycle 1" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 1" & vbLf &
        "curve Sensorgram Fc=1" & vbLf & "sampled" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
        "rpoint 25 2 0 Binding" & vbLf & "data" & vbLf & "0 100" & vbLf & "10 100" & vbLf & "20 160" & vbLf & "30 150" & vbLf & "end" & vbLf &
        "curve Sensorgram Fc=2" & vbLf & "sampled" & vbLf & "data" & vbLf & "0 200" & vbLf & "30 230" & vbLf & "end" & vbLf &
        "cycle 2" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "run 1 Cycle: 2" & vbLf &
        "curve Sensorgram Fc=1" & vbLf & "sampled" & vbLf & "data" & vbLf & "0 100" & vbLf & "30 190" & vbLf & "end" & vbLf

    ''' <summary>
    ''' xUnit builds a new instance for each test and calls Dispose after it, so each test gets its
    ''' own GUID-named folder that is deleted afterwards.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The Exists check covers tests that never call MakeResultFile and so never create the
        ' folder.
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' Writes name.blr with the BData2 stand-in's tool (bin/native/mkblr).
    Private Function MakeResultFile(name As String) As String
        ' The folder is created on demand; calling this again for a second file leaves it
        ' unchanged.
        Directory.CreateDirectory(_folder)
        Dim text = Path.Combine(_folder, name & ".txt"), blr = Path.Combine(_folder, name & ".blr")
        File.WriteAllText(text, Description)
        ' The tool is found beside the test assembly under native/mkblr. Both paths are quoted so
        ' that paths with spaces still arrive as two arguments. With UseShellExecute False, the
        ' executable is started directly.
        Dim tool = Process.Start(New ProcessStartInfo(Path.Combine(Path.GetDirectoryName(GetType(S200EvaluationManagementTests).Assembly.Location), "native", "mkblr"),
                                                      """" & text & """ """ & blr & """") With {.UseShellExecute = False})
        tool.WaitForExit()
        ' A nonzero exit code fails the test here instead of later in OpenFile.
        Assert.Equal(0, tool.ExitCode)
        Return blr
    End Function

    ' Runs action with a main window; every dialog it shows is noted and answered with the button named answer (else closed).
    Private Shared Function Run(action As Action(Of EvaluationManager, MdiParentBaseForm), Optional answer As String = "") As List(Of String)
        ' The list collects dialog titles in the order the timer finds them; an empty result means
        ' no dialog was shown.
        Dim shown As New List(Of String)
        ' This is the Windows Forms Timer, which ticks on the UI thread's message loop. It
        ' therefore also fires while action is blocked inside a modal dialog's own loop, and that
        ' is how the dialog gets answered.
        Using main As New MdiParentBaseForm(), timer As New Timer With {.Interval = 100}
            main.Show()
            AddHandler timer.Tick, Sub()
                                       ' ToList takes a snapshot because clicking or closing a
                                       ' dialog changes Application.OpenForms during the loop.
                                       For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToList()
                                           shown.Add(dialog.Text)
                                           ' Find searches the dialog's controls recursively.
                                           ' Single throws unless exactly one Button has the given
                                           ' name. With the default empty answer, the dialog is
                                           ' closed instead.
                                           If answer <> "" Then dialog.Controls.Find(answer, True).OfType(Of Button)().Single().PerformClick() Else dialog.Close()
                                       Next
                                   End Sub
            timer.Start()
            Dim manager As New EvaluationManager(main, "S200Eval", "1.0", 1, 0, False, FitStatistics.StandardError, True)
            action(manager, main)
            ' CloseFile runs after action even if action already closed and reopened a file. If
            ' action throws, it is skipped, but the Using block still disposes main and the timer.
            manager.CloseFile()
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub OpensResultFile()
        Dim blr = MakeResultFile("run")
        Dim dialogs = Run(Sub(manager, main)
                              manager.OpenFile(main, blr)
                              Assert.True(manager.IsFileOpen)
                              Assert.Equal("run.blr", manager.OpenFileName)
                              ' A plain .blr has no evaluation file behind it, so the name is
                              ' empty until one is saved or opened.
                              Assert.Equal("", manager.OpenEvaluationFileName)
                              Assert.True(manager.KeywordTableAvailable)
                              Assert.False(manager.IsDirty)
                          End Sub)
        Assert.Empty(dialogs)
    End Sub

    <Fact>
    Public Sub AppendsResultFileAfterAsking()
        Dim first = MakeResultFile("first"), second = MakeResultFile("second")
        Dim dialogs = Run(Sub(manager, main)
                              manager.OpenFile(main, first)
                              ' Appending to an already open file asks first; the "_okButton"
                              ' answer passed to Run confirms it.
                              manager.OpenOrAppendFiles(main, {second})
                              Assert.Equal("Multiple result files", manager.OpenFileName)
                          End Sub, "_okButton")
        ' Exactly one dialog must appear: the append question, titled with the application name.
        Assert.Equal(New String() {"Solrato S200 Evaluation"}, dialogs.ToArray())
    End Sub

    <Fact>
    Public Sub SavesEvaluationFileAndReopensIt()
        Dim blr = MakeResultFile("run"), bme = Path.Combine(_folder, "run.bme")
        Dim dialogs = Run(Sub(manager, main)
                              manager.OpenFile(main, blr)
                              ' Setting the notebook marks the file dirty, and the successful
                              ' SaveFileAs must clear that.
                              manager.EvaluationFileNotebook = "Checked by A."
                              Assert.True(manager.SaveFileAs(bme))
                              Assert.False(manager.IsDirty)
                              manager.CloseFile()

                              manager.OpenFile(main, bme)
                              ' After reopening, OpenFileName is the full .bme path, while for a
                              ' .blr it is only the file name "run.blr".
                              Assert.Equal(bme, manager.OpenFileName)
                              Assert.Equal(bme, manager.OpenEvaluationFileName)
                              Assert.Equal("Checked by A.", manager.EvaluationFileNotebook)
                              ' The reopened evaluation still lists its source result file among
                              ' its properties.
                              Assert.Contains(manager.GetResultFileProperties().Cast(Of String)(), Function(line) line.Contains("run.blr"))
                          End Sub)
        Assert.Empty(dialogs)
    End Sub

    <Fact>
    Public Sub SavesEvaluationMethodAndAppliesIt()
        Dim blr = MakeResultFile("run"), method = Path.Combine(_folder, "run.evalmethod")
        Dim dialogs = Run(Sub(manager, main)
                              manager.OpenFile(main, blr)
                              manager.SaveMethod(method)
                              Dim document As New XmlDocument()
                              document.Load(method)
                              Assert.Equal("Evaluation Method", document.SelectSingleNode("EvaluationMethod/Properties/TypeName").InnerText)
                              Assert.NotNull(document.SelectSingleNode("EvaluationMethod/EvaluationItems"))
                              ' The method was just saved from the same open file, so the
                              ' compatibility check must pass.
                              Assert.True(manager.CheckEvaluationMethodCompatibility(method))

                              manager.OpenMethod(main, method, False)
                              Assert.True(manager.IsFileOpen)
                              ' A method saved before any evaluation was added carries no items,
                              ' so applying it leaves zero items while the file stays open.
                              Assert.Equal(0, manager.EvaluationItems.Count)
                          End Sub)
        Assert.Empty(dialogs)
    End Sub

    <Fact>
    Public Sub OpensSeveralResultFilesWithoutAsking()
        Dim first = MakeResultFile("first"), second = MakeResultFile("second")
        Dim dialogs = Run(Sub(manager, main)
                              ' With no file open, opening two at once shows no question, unlike
                              ' appending, yet gives the same combined name.
                              manager.OpenOrAppendFiles(main, {first, second})
                              Assert.Equal("Multiple result files", manager.OpenFileName)
                              Assert.False(manager.IsDirty)
                          End Sub)
        Assert.Empty(dialogs)
    End Sub

    ' The save question on close rests on IsDirty: an edited notebook asks, an unchanged one does not.
    <Fact>
    Public Sub NotebookEditMakesFileDirty()
        Dim blr = MakeResultFile("run")
        Run(Sub(manager, main)
                manager.OpenFile(main, blr)
                ' Assigning the unchanged value must not set IsDirty; only the real change
                ' afterwards does.
                manager.EvaluationFileNotebook = manager.EvaluationFileNotebook
                Assert.False(manager.IsDirty)
                manager.EvaluationFileNotebook = "Checked"
                Assert.True(manager.IsDirty)
            End Sub)
    End Sub

    ' A reopened evaluation file exports its stored properties without the line ends they were saved with.
    <Fact>
    Public Sub ExportsReopenedEvaluationToXml()
        Dim blr = MakeResultFile("run"), bme = Path.Combine(_folder, "run.bme"), xml = Path.Combine(_folder, "run.xml")
        Dim dialogs = Run(Sub(manager, main)
                              manager.OpenFile(main, blr)
                              manager.SaveFileAs(bme)
                              manager.CloseFile()
                              manager.OpenFile(main, bme)
                              manager.ExportToXML(xml)
                          End Sub)
        Assert.Empty(dialogs)
        ' The XML is read after Run returns, when the manager and its file are closed.
        Dim document As New XmlDocument()
        document.Load(xml)
        ' PerformedBy must equal the current user's name, as recorded when the .bme was saved.
        Assert.Equal(Environment.UserName, document.SelectSingleNode("EvaluationFile/FileProperties/EvalFileProperties/UserInformation/PerformedBy").InnerText)
        Assert.Equal("run.blr", document.SelectSingleNode("EvaluationFile/FileProperties/ResultFiles/ResultFile1/ResultFile/Name").InnerText)
    End Sub

    <Fact>
    Public Sub ExportsResultsToExcelAndReportPointTable()
        Dim blr = MakeResultFile("run"), xls = Path.Combine(_folder, "run.xls"), rpt = Path.Combine(_folder, "run.rpt")
        Dim dialogs = Run(Sub(manager, main)
                              manager.OpenFile(main, blr)
                              manager.ExportToExcel(xls)
                              manager.ExportReportTable(rpt)
                          End Sub)
        Assert.Empty(dialogs)
        Assert.True(New FileInfo(xls).Length > 0)
        ' Only cycle 1's Fc=1 curve defines the report point "Binding" and the keyword
        ' AssayStepPurpose = Sample. A matching row starts with two tab-separated 1 fields and
        ' ends with those two values.
        Assert.Contains(File.ReadAllLines(rpt), Function(line) line.StartsWith("1" & vbTab & "1" & vbTab) AndAlso line.EndsWith("Binding" & vbTab & "Sample"))
    End Sub

    ' An evaluation opened from a storage inside another file (as Kinetics Summary reads a .bks) leaves no file
    ' status in the status bar.
    <Fact>
    Public Sub OpeningFromStorageRemovesFileStatus()
        Dim blr = MakeResultFile("run"), bks = Path.Combine(_folder, "run.bks")
        Run(Sub(manager, main)
                manager.OpenFile(main, blr)
                Dim storage = Bdata2.dStgFileCreate(bks, -1)
                Dim evalStorage = Bdata2.dStgOpen(storage, "Eval0", 3)
                ' The evaluation is written into the Eval0 storage of a new .bks. Eval0 is closed
                ' before the .bks is saved, and that save must return 0.
                Assert.True(manager.SaveFileInStorage(evalStorage))
                Bdata2.dStgClose(evalStorage)
                Assert.Equal(0, Bdata2.dStgFileSave(storage, 0, ""))
                Bdata2.dStgFileClose(storage)
                ' The manager is closed before the evaluation is opened again from the storage.
                manager.CloseFile()

                storage = Bdata2.dStgFileOpen(bks, -1, 0)
                manager.OpenEvaluationFileFromStorage(Bdata2.dStgOpen(storage, "Eval0", 0))
                ' The .bks is closed right after OpenEvaluationFileFromStorage, so the assertions
                ' check that the evaluation stays open without the storage.
                Bdata2.dStgFileClose(storage)
                Assert.True(manager.IsFileOpen)
                Assert.Empty(manager.StatusIndicators.Cast(Of StatusIndicatorItem)())
            End Sub)
    End Sub

    ' Appending files or applying a method closes the item windows while the main UI has disabled them.
    <Fact>
    Public Sub DisabledItemWindowCloses()
        ' This test does not use EvaluationManager. It checks only that an MDI child disabled by
        ' its parent is still disposed by Close, with no Using block around the child.
        Using main As New MdiParentBaseForm With {.IsMdiContainer = True}
            main.Show()
            Dim window As New MDIChildBaseForm With {.MdiParent = main}
            window.Show()
            window.Enabled = False
            window.Close()
            Assert.True(window.IsDisposed)
        End Using
    End Sub

End Class
