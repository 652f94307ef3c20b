Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement

''' <summary>
''' These tests build small result files from the description text and check what the reader, the
''' modifiers and the evaluation-file round trip give back.
''' </summary>
Public Class EvaluationDataTests

    ' Two sample cycles, each with a sample injection, the curves of flow cells 1 and 2 and a report point.
    Private Const Description As String =
        "desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf &
        "cycle 1" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 1" & vbLf &
        "curve Sensorgram Fc=1" & vbLf & "sampled" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
        "keyword Sample_1_Sample = Analyte B" & vbLf & "keyword Sample_1_Conc# = 25" & vbLf &
        "rpoint 25 2 0 Binding" & vbLf & "data" & vbLf & "0 100" & vbLf & "10 100" & vbLf & "20 160" & vbLf & "30 150" & vbLf & "end" & vbLf &
        "curve Sensorgram Fc=2" & vbLf & "sampled" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
        "data" & vbLf & "0 200" & vbLf & "10 200" & vbLf & "20 240" & vbLf & "30 230" & vbLf & "end" & vbLf &
        "cycle 2" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 2" & vbLf &
        "curve Sensorgram Fc=1" & vbLf & "sampled" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
        "keyword Sample_1_Sample = Analyte C" & vbLf & "keyword Sample_1_Conc# = 50" & vbLf &
        "data" & vbLf & "0 100" & vbLf & "30 190" & vbLf & "end" & vbLf

    ' Makes the .blr with the BData2 stand-in's tool (bin/native/mkblr) and opens it.
    Friend Shared Function OpenMadeResultFile(Optional description As String = EvaluationDataTests.Description) As EvaluationDataManager
        ' A new Guid folder per call keeps tests that run in parallel from overwriting each
        ' other's run.txt and run.blr.
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "run.txt"), description)
        Dim tool = Process.Start(New ProcessStartInfo(Path.Combine(Path.GetDirectoryName(GetType(EvaluationDataTests).Assembly.Location), "native", "mkblr"),
                                                      """" & Path.Combine(folder, "run.txt") & """ """ & Path.Combine(folder, "run.blr") & """") With {.UseShellExecute = False})
        tool.WaitForExit()
        Assert.Equal(0, tool.ExitCode)
        Dim data As New EvaluationDataManager()
        data.OpenResultFile(Path.Combine(folder, "run.blr"))
        ' The folder, including the .blr, is removed once the file is open. The tests then keep
        ' using the returned manager, so its data stays readable without the file.
        Directory.Delete(folder, True)
        Return data
    End Function

    <Fact>
    Public Sub OpensResultFileAndReadsItsData()
        Dim reader As DataReader = OpenMadeResultFile().GetDataReader()
        Assert.Equal(1, reader.NumberOfResultFiles)
        ' The description holds two cycle sections, so result file 1 has 2 cycles.
        Assert.Equal(2, reader.NumberOfCyclesInResultFile(1))
        Dim cycle As CycleItem = reader.GetCycle(1, 1)
        Assert.Equal(CycleASP.Sample, cycle.CycleASP)
        Assert.Equal(1, cycle.Windows.Count)
        ' Curve names are listed once each across all cycles: cycle 2's "Fc=1" does not add a
        ' second entry.
        Assert.Equal(New String() {"Fc=1", "Fc=2"}, reader.CurveNames().ToArray())
        ' Cycle 2's Fc=1 curve carries Sample_1_Sample = Analyte C, so the sample-name keyword for
        ' "Sample 1" resolves to that value.
        Dim curve As CurveItem = reader.GetCurve(1, 2, "Fc=1")
        Assert.Equal("Analyte C", curve.GetKeyword(KeywordType.SampleName, "Sample 1").Value)
        ' The keyword Sample_1_Conc# is listed as numerical under the name "Sample_1_Conc",
        ' without the trailing #.
        Assert.Equal(New String() {"Sample_1_Conc"}, reader.NumericalKeywordNames().ToArray())
        Assert.Equal(New String() {"Sample 1"}, reader.InjectionNames().ToArray())
        ' The only rpoint line in the description is "Binding" on cycle 1's Fc=1 curve, so Single
        ' finds exactly that point.
        Dim point As ReportPointItem = reader.GetReportPoints(New DataSelection()).Single()
        Assert.Equal("Binding", point.Name)
        Assert.Equal("Sample 1", reader.GetSampleInjection(point))
    End Sub

    ' The sample keywords of a titration's tenth and later injections ("Sample 1 #12") are those of Sample 1.
    <Fact>
    Public Sub TitrationInjectionFromTenOnFindsItsSampleKeywords()
        Dim curve As CurveItem = OpenMadeResultFile().GetDataReader().GetCurve(1, 2, "Fc=1")
        ' "Sample 1 #12" resolves to the keywords of "Sample 1", giving cycle 2's Analyte C.
        Assert.Equal("Analyte C", curve.GetKeyword(KeywordType.SampleName, "Sample 1 #12").Value)
    End Sub

    <Fact>
    Public Sub ExcludedCycleIsReportedAndMakesDataDirty()
        Dim data = OpenMadeResultFile()
        Dim changed As String = ""
        ' The handler records file number, cycle number and new state joined by "/", so excluding
        ' file 1, cycle 2 gives "1/2/False".
        AddHandler data.CycleIncludeStateChanged, Sub(f, c, included) changed = f & "/" & c & "/" & included
        data.GetDataModifier().SetCycleIncludeState(1, 2, False)
        Assert.False(data.GetDataReader().GetCycle(1, 2).IsIncluded)
        ' Only the named cycle changes, and cycle 1 stays included.
        Assert.True(data.GetDataReader().GetCycle(1, 1).IsIncluded)
        Assert.Equal("1/2/False", changed)
        Assert.True(data.Dirty)
    End Sub

    <Fact>
    Public Sub CreatedCurveJoinsItsCycleAndDeletedCurveLeavesIt()
        Dim data = OpenMadeResultFile()
        Dim modifier As DataModifier = data.GetDataModifier()
        Dim template As CurveItem = data.GetDataReader().GetCurve(1, 1, "Fc=2")
        ' The new curve is built from the Fc=2 template of file 1, cycle 1 and gets its own name,
        ' type and three points.
        modifier.CreateCurve(template, "Fc=2-1", CurveType.ReferenceSubtracted, New Single() {0, 10, 20}, New Single() {100, 100, 80})
        Dim created As CurveItem = data.GetDataReader().GetCurve(1, 1, "Fc=2-1")
        Assert.Equal(CurveType.ReferenceSubtracted, created.Type)
        ' The created curve carries as many keywords as its template.
        Assert.Equal(template.KeyWords.Count, created.KeyWords.Count)
        ' Creating the same name a second time in that cycle throws instead of replacing the
        ' curve.
        Dim ex = Assert.Throws(Of DataManagementException)(Sub() modifier.CreateCurve(template, "Fc=2-1", CurveType.Active, New Single() {0}, New Single() {0}))
        Assert.Equal(DataManagementExceptionType.CurveNameAlreadyExistsInCollection, ex.Type)
        modifier.DeleteCurve(created)
        ' GetCurve returns Nothing for a name that is no longer in the cycle, while the template
        ' curve is still there.
        Assert.Null(data.GetDataReader().GetCurve(1, 1, "Fc=2-1"))
        Assert.NotNull(data.GetDataReader().GetCurve(1, 1, "Fc=2"))
    End Sub

    ' The run time that the result file information of an evaluation file needs.
    Private Shared ReadOnly Timed As String = Description.Replace("env EnvironmentType=SolratoS200", "env EnvironmentType=SolratoS200" & vbLf & "env ResulfFileTime=46005.25")

    ' Saves the data in an evaluation file and opens that in a new manager, as Save and Open of the programs do.
    Private Shared Function SaveAndReopen(data As EvaluationDataManager) As EvaluationDataManager
        Dim evaluation = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".x100Eval")
        ' The evaluation file is created, saved and closed before it is reopened, so the reopened
        ' manager reads only what reached the file.
        Dim storage = Bdata2.dStgFileCreate(evaluation, -1)
        data.SaveEvaluationFile(storage)
        Assert.Equal(0, Bdata2.dStgFileSave(storage, 0, ""))
        Bdata2.dStgFileClose(storage)
        Dim reopened As New EvaluationDataManager()
        storage = Bdata2.dStgFileOpen(evaluation, -1, 0)
        Try
            ' The Finally block closes the handle and deletes the file even when the open throws.
            reopened.OpenEvaluationFile(storage)
        Finally
            Bdata2.dStgFileClose(storage)
            File.Delete(evaluation)
        End Try
        Return reopened
    End Function

    ' A cycle without events (no injection) is saved with an empty event log and injection list, and opens again.
    <Fact>
    Public Sub CycleWithoutEventsOpensAgainFromTheEvaluationFile()
        ' The Replace removes cycle 2's two event lines, leaving only its run line. Cycle 2
        ' therefore has no events and no injection before it is saved.
        Dim cycle = SaveAndReopen(OpenMadeResultFile(Timed.Replace("event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 2", "run 1 Cycle: 2"))).GetDataReader().GetCycle(1, 2)
        Assert.Equal(0, cycle.CycleEvents.Count)
        Assert.Empty(cycle.Injections.Cast(Of InjectionItem)())
    End Sub

    ' A custom report point whose relative response is taken from another report point keeps that link in the file.
    <Fact>
    Public Sub CustomReportPointKeepsItsReferencePointInTheEvaluationFile()
        Dim data = OpenMadeResultFile(X100ItemTestRunner.Description)
        ' Adds the custom point "Late" on Fc=2 of file 1, cycle 1, naming "Binding" as its
        ' reference point.
        data.GetCustomRptDataModifier().AddReportPoint(data.GetDataReader().GetCurve(1, 1, "Fc=2"), "Late", 0, 20, "Binding")
        Dim curve As CurveItem = SaveAndReopen(data).GetDataReader().GetCurve(1, 1, "Fc=2")
        Dim late As ReportPointItem = curve.ReportPoints("Late")
        Assert.True(late.IsRelativeResponseValid)
        ' After the reload, Late's relative response must still equal its absolute response minus
        ' Binding's absolute response.
        Assert.Equal(late.AbsoluteResponse - curve.ReportPoints("Binding").AbsoluteResponse, late.RelativeResponse, 6)
    End Sub

    <Fact>
    Public Sub MissingResultFileIsReportedAndNotAdded()
        Dim data As New EvaluationDataManager()
        ' The Guid-based name guarantees that no such file exists.
        Dim ex = Assert.Throws(Of DataManagementException)(Sub() data.OpenResultFile(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".blr")))
        Assert.Equal(DataManagementExceptionType.ResultFileNotFound, ex.Type)
        ' The failed open leaves the manager with no result files.
        Assert.Equal(0, data.NumberOfResultFiles)
    End Sub

End Class
