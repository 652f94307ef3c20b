Imports System.Runtime.InteropServices
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.IO

''' <summary>
''' Each test builds its data, writes it through the BData2 storage calls, reopens it and checks
''' what comes back, so a failure points at either the write path or the read path.
''' </summary>
Public Class BData2Tests

    ' The storage file calls the evaluation programs make around 020's curves (010/030 FileItem).
    Private Declare Function dStgFileCreate Lib "BData2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszFName As String, ByVal bBIAFile As Integer) As Integer
    ''' <summary>
    ''' Opens an existing storage file and returns its handle. Every read-back in this class passes
    ''' 0 as the mode and -1 as the second argument, the same value used when creating.
    ''' </summary>
    Private Declare Function dStgFileOpen Lib "BData2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszFName As String, ByVal bBIAFile As Integer, ByVal uiMode As Integer) As Integer
    ''' <summary>
    ''' Writes a storage's contents to disk. The tests pass 0 and no save-as name, and treat a
    ''' return of 0 as success, so any other value fails the assertion.
    ''' </summary>
    Private Declare Function dStgFileSave Lib "BData2.DLL" (ByVal hStg As Integer, ByVal bSaveAs As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszSaveAsFName As String) As Integer
    ''' <summary>
    ''' Releases a storage handle. Each handle here is saved before it is closed, and the file is
    ''' reopened only after the close.
    ''' </summary>
    Private Declare Function dStgFileClose Lib "BData2.DLL" (ByVal hStg As Integer) As Integer

    <Fact>
    Public Sub CurveSavedInTransactedStorageFileReadsBack()
        Dim file As String = Path.Combine(Path.GetTempPath(), "BData2Tests.x100Eval")
        Dim writer As New TransactedFileWriter(file, TransactedFileWriterModes.CreateNew)
        Dim storage As Integer = dStgFileCreate(writer.BeginTransaction(), -1)
        Using curve As New BDataCurve(BDataCurveType.XY, BDataCurveClass.Sensorgram, BDataCurveDataType.Doubles)
            ' Four points with y = 10x. They are passed as Single arrays although the curve was
            ' created with Doubles as its data type.
            curve.SetArrays(New Single() {0, 1, 2, 3}, New Single() {0, 10, 20, 30})
            curve.Name = "Fc=2-1"
            curve.YUnit = "RU"
            Dim y As Double
            ' x = 1.5 lies between the points (1, 10) and (2, 20). Drawing a straight line between
            ' them gives 10 + 0.5 × 10 = 15, and a return value of 0 marks success.
            Assert.Equal(0, curve.InterpolateY(1.5, y))
            Assert.Equal(15.0, y)
            curve.Save(storage)
        End Using
        ' The order matters: save the storage, close its handle, then commit the transaction and
        ' close the writer. The commit must only happen once the native side has finished with the
        ' file.
        Assert.Equal(0, dStgFileSave(storage, 0, ""))
        dStgFileClose(storage)
        writer.EndTransaction(TransactionEndTypes.Commit)
        writer.Close()

        Dim reader As New TransactedFileReader(file)
        ' The storage is reopened from the reader's TempFileName rather than from the committed
        ' path.
        storage = dStgFileOpen(reader.TempFileName, -1, 0)
        Try
            Using loaded As New BDataCurve()
                loaded.Open(storage)
                Assert.Equal("Fc=2-1", loaded.Name)
                Assert.Equal("RU", loaded.YUnit)
                Assert.Equal(4, loaded.NumberOfPoints)
                ' 30 is the largest of the y values {0, 10, 20, 30}.
                Assert.Equal(30.0, loaded.YMax)
            End Using
        Finally
            ' The Finally block releases the storage and the reader and deletes the file even when
            ' an assertion above fails.
            dStgFileClose(storage)
            reader.Close()
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ExampleResultFileKeepsItsDataInAnEvaluationFile()
        Dim bin As String = Path.GetDirectoryName(GetType(BData2Tests).Assembly.Location)
        Dim example As String = Path.Combine(bin, "..", "stubs", "native", "bdata2", "examples", "kinetics.txt")
        Dim blr As String = Path.Combine(Path.GetTempPath(), "BData2Tests.blr")
        ' mkblr turns the example text file into a .blr result file. Both paths are quoted so that
        ' spaces in the temp or bin folders survive as single arguments.
        Using tool As Process = Process.Start(New ProcessStartInfo(Path.Combine(bin, "native", "mkblr"), """" & example & """ """ & blr & """") With {.UseShellExecute = False})
            tool.WaitForExit()
            ' A nonzero exit code means no usable .blr was written, so the test stops here.
            Assert.Equal(0, tool.ExitCode)
        End Using
        Dim data As New DataManagerItem(1)
        data.OpenResultFile(blr, "", "")
        ' The .blr is deleted right after it is opened. Everything checked below therefore reaches
        ' the evaluation file from the item itself, not from the result file.
        System.IO.File.Delete(blr)

        Dim file As String = Path.Combine(Path.GetTempPath(), "BData2Tests.bme")
        ' Unlike the first test, this storage is created directly on its final path, with no
        ' transaction around it.
        Dim storage As Integer = dStgFileCreate(file, -1)
        data.SaveEvaluationFile(storage)
        Assert.Equal(0, dStgFileSave(storage, 0, ""))
        dStgFileClose(storage)
        Dim reopened As New DataManagerItem(1)
        storage = dStgFileOpen(file, -1, 0)
        Try
            ' The second item is filled only from the evaluation file, through the same
            ' handle-based open used for curves.
            reopened.OpenEvaluationFile(storage)
        Finally
            dStgFileClose(storage)
            System.IO.File.Delete(file)
        End Try

        Dim cycle As CycleItem = reopened.Cycles.Item(2)
        Dim curve As CurveItem = cycle.Curves.AnyCurve
        Assert.Equal(3, reopened.NumberOfCycles)
        Assert.Equal("Fc=2-1", curve.Name)
        Assert.Equal("25", curve.KeyWords.Item("Sample_1_Conc#").Value)
        Assert.Equal(3, curve.ReportPoints.Count)
        Assert.Equal(60.0F, cycle.Injections.Item("Sample 1").StartTime)
        Assert.Equal(181, curve.BDataCurve.NumberOfPoints)
    End Sub

    <Fact>
    Public Sub SubStorageKeepsItsOwnCompatibilityAndSaves()
        ' As 039 saves a .bks: the file's class on the root, each evaluation file's in a sub-storage.
        Dim file As String = Path.Combine(Path.GetTempPath(), "BData2Tests.bks")
        ' These calls go through the Bdata2 declarations rather than this class's private ones,
        ' including the sub-storage calls dStgOpen and dStgClose.
        Dim storage As Integer = Bdata2.dStgFileCreate(file, -1)
        Bdata2.dStgFileSetCompability(storage, "KinSummary", 2)
        Dim evalStorage As Integer = Bdata2.dStgOpen(storage, "Eval0", 3)
        Bdata2.dStgFileSetCompability(evalStorage, "S200Eval", 5)
        ' The sub-storage is saved and closed before the root is saved. Each level gets its own
        ' dStgFileSave call, and each must return 0.
        Assert.Equal(0, Bdata2.dStgFileSave(evalStorage, 0, ""))
        Bdata2.dStgClose(evalStorage)
        Assert.Equal(0, Bdata2.dStgFileSave(storage, 0, ""))
        Bdata2.dStgFileClose(storage)

        storage = Bdata2.dStgFileOpen(file, -1, 0)
        evalStorage = Bdata2.dStgOpen(storage, "Eval0", 0)
        ' Each buffer is 64 spaces, and Len passes that 64 as its capacity.
        Dim compClass As String = Space(64), evalClass As String = Space(64)
        Dim version, evalVersion As Integer
        Try
            ' The return value is the length of the stored class name: 10 for "KinSummary" and 8
            ' for "S200Eval". Left cuts each buffer to that length, removing the leftover space
            ' padding.
            Assert.Equal(10, Bdata2.dStgFileGetCompability(storage, compClass, Len(compClass), version))
            Assert.Equal(8, Bdata2.dStgFileGetCompability(evalStorage, evalClass, Len(evalClass), evalVersion))
            Assert.Equal("KinSummary", Left(compClass, 10))
            Assert.Equal(2, version)
            Assert.Equal("S200Eval", Left(evalClass, 8))
            Assert.Equal(5, evalVersion)
        Finally
            Bdata2.dStgFileClose(storage)
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub InterpolationOutsideTheCurveIsReportedNotThrown()
        Using curve As New BDataCurve(BDataCurveType.XY, BDataCurveClass.Sensorgram, BDataCurveDataType.Doubles)
            curve.SetArrays(New Single() {0, 1}, New Single() {5, 6})
            Dim y As Double
            ' x = 2 lies past the last point at x = 1. The call returns -37 instead of throwing,
            ' and y is not checked afterwards.
            Assert.Equal(-37, curve.InterpolateY(2, y))
        End Using
    End Sub

End Class
