Imports System.Xml

''' <summary>
''' Each test gets its own temporary folder, made unique by a new GUID, and Dispose deletes it
''' afterwards.
''' </summary>
Public Class S200ReportPointTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' Export Results to XML writes the table as its columns and one tab-separated line per report point.
    <Fact>
    Public Sub ExportsReportPointTableOfOpenedResultFile()
        Dim xml = Path.Combine(_folder, "results.xml")
        ' Run opens the default two-cycle result file and creates the report point table before
        ' exporting; the titles of any dialogs it had to close come back, so an empty list means
        ' none appeared.
        Dim dialogs = S200ItemTestRunner.Run(S200ItemTestRunner.MakeResultFile(_folder),
                                             Sub(manager, main)
                                                 Assert.NotNull(manager.CreateEvaluationItem(main, "ReportPointTable"))
                                                 manager.ExportToXML(xml)
                                             End Sub)
        Assert.Empty(dialogs)
        Dim document As New XmlDocument()
        document.Load(xml)
        Dim table = document.SelectSingleNode("//Table[@Name='ReportTable']")
        Assert.Equal({"", "Cycle", "Fc", "Report Point", "Time [s]", "Window [s]", "AbsResp [RU]", "SD", "Slope [RU/s]", "LRSD", "RelResp [RU]", "Baseline", "AssayStepPurpose"},
                     table.SelectNodes("*[starts-with(name(), 'Column')]").Cast(Of XmlNode)().Select(Function(n) n.InnerText.Trim()).ToArray())
        ' Only cycle 1 has the report point Binding (25 s, 2 s window), so there is one line:
        ' AbsResp 151 is the value at 25 s, Slope 2 matches 149 to 153 RU over 24 to 26 s, and
        ' RelResp stays empty.
        Assert.Equal(vbCrLf & vbTab & "1" & vbTab & "1" & vbTab & "Binding" & vbTab & "25" & vbTab & "2" & vbTab & "151" & vbTab & "1" & vbTab & "2" & vbTab & "0" & vbTab & vbTab & "No" & vbTab & "Sample" & vbCrLf,
                     table.SelectSingleNode("Data").InnerText)
    End Sub

End Class
