Imports System.Runtime.InteropServices
Imports Solrato.Windows.Forms.ReportControl

Public Class ReportTests

    ' The printer of the libcups stand-in; its jobs land in $SOLRATO_PRINT_DIR.
    Private Const PRINTER As String = "Print to File"

    Private Declare Function dStgFileCreate Lib "BData2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef name As String, ByVal bia As Integer) As Integer
    Private Declare Function dStgOpen Lib "BData2.DLL" (ByVal stg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef name As String, ByVal mode As Integer) As Integer
    Private Declare Function dStmSave Lib "BData2.DLL" (ByVal stg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef name As String, <MarshalAs(UnmanagedType.LPStr)> ByRef data As String, ByVal length As Integer) As Integer
    Private Declare Function dStgFileSave Lib "BData2.DLL" (ByVal stg As Integer, ByVal saveAs As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef name As String) As Integer
    Private Declare Function dStgFileClose Lib "BData2.DLL" (ByVal stg As Integer) As Integer

    ' The report data is loaded once per process, so every test uses this one store: section
    ' "Results" (variables Title and Chart, columns Sample and Response), section "Unlaid"
    ' without layout text and section "Summary" (column Mean), all in the layout "Default".
    Private Shared ReadOnly StoreFolder As String = MakeStore()

    ''' <summary>
    ''' MakeStore runs once, when the shared StoreFolder field is first initialized. It writes
    ''' Tests.brp with two parallel trees: Parameters/SectN holds each section's name and variables,
    ''' and Templates/Tmpl1/SectN holds that section's layout. The loop uses the same index i for
    ''' both trees, which ties Sect1 to Results, Sect2 to Unlaid and Sect3 to Summary.
    ''' </summary>
    Private Shared Function MakeStore() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SolratoReportTests")
        Directory.CreateDirectory(folder)
        Dim root As Integer = dStgFileCreate(Path.Combine(folder, "Tests.brp"), 0)
        Save(root, "AppsInfo", "1" & vbLf & "SOLRATO_Report_File")
        Dim parameters As Integer = dStgOpen(root, "Parameters", 3)
        ' The inner dStgOpen opens Templates and the outer one opens Tmpl1 inside it; only the
        ' Tmpl1 handle is kept.
        Dim templates As Integer = dStgOpen(dStgOpen(root, "Templates", 3), "Tmpl1", 3)
        Save(templates, "LayoutInformation", "Name=Default")
        ' The entries are indexed by i - 1. Results gets ChartLegend before Chart, each with its
        ' own sizes. Unlaid gets empty text, and Summary gets only a [Layout] header with no
        ' objects.
        Dim layouts As String() = {"[Layout]" & vbCrLf & "PaperFormat.Orientation=1" & vbCrLf & "[Object]" & vbCrLf & "Variablename=ChartLegend" & vbCrLf & "Position/Width=500" & vbCrLf & "Position/Height=300" & vbCrLf & "[Object]" & vbCrLf & "Variablename=Chart" & vbCrLf & "Position/Width=12345" & vbCrLf & "Position/Height=6789" & vbCrLf, "", "[Layout]" & vbCrLf}
        For i As Integer = 1 To 3
            Dim section As Integer = dStgOpen(parameters, "Sect" & i, 3)
            Save(section, "ParamSectInfo", {"Results", "Unlaid", "Summary"}(i - 1))
            ' Every section, Summary included, gets the same Variables stream with Title and
            ' Chart.
            Save(section, "Variables", "1" & vbLf & "Title" & vbTab & "Text" & vbLf & "Chart" & vbTab & "Drawing_hMeta" & vbLf)
            ' Only section 3 (Summary) gets the single column Mean; sections 1 and 2 get Sample
            ' and Response.
            Save(section, "ColumnVariables", "1" & vbLf & If(i = 3, "Mean" & vbTab & "Text" & vbLf, "Sample" & vbTab & "Text" & vbLf & "Response" & vbTab & "Text" & vbLf))
            Dim layout As Integer = dStgOpen(templates, "Sect" & i, 3)
            Save(layout, "LLFile", layouts(i - 1))
            Save(layout, "TmplSectInfo", "Enabled" & vbLf & "Compulsory")
        Next
        ' The root is saved and closed before the folder is returned, so the streams are committed
        ' before any ReportManager reads the store.
        dStgFileSave(root, 0, "")
        dStgFileClose(root)
        ' The caller receives the folder, not the .brp path, because ReportManager is constructed
        ' from the folder.
        Return folder
    End Function

    ''' <summary>
    ''' A nonzero dStmSave result fails the assertion inside the type initializer, so every test
    ''' that touches StoreFolder fails with it.
    ''' </summary>
    Private Shared Sub Save(ByVal storage As Integer, ByVal name As String, ByVal data As String)
        Assert.Equal(0, dStmSave(storage, name, data, data.Length))
    End Sub

    ''' <summary>
    ''' The section name is passed as both arguments, and the layout name "Default" matches the
    ''' Name=Default written to LayoutInformation.
    ''' </summary>
    Private Shared Function Report(ByVal section As String) As ReportConfiguration
        Dim configuration As New ReportConfiguration()
        configuration.AddReportSection(section, section)
        configuration.ReportLayoutName = "Default"
        Return configuration
    End Function

    ''' <summary>
    ''' FillResults sets Title and adds two rows, A1/12.5 and B2/7.25; the assertions below look for
    ''' exactly these strings.
    ''' </summary>
    Private Shared Sub FillResults(ByVal sender As Object, ByVal e As PrepareReportSectionEventArgs)
        e.Variables.SetVariable("Title", "Run 7")
        For Each values As String() In {New String() {"A1", "12.5"}, New String() {"B2", "7.25"}}
            Dim row As TableRowItem = e.TableRows.AddTableRow()
            row.SetColumnVariable("Sample", values(0))
            row.SetColumnVariable("Response", values(1))
        Next
    End Sub

    <Fact>
    Public Sub PreviewFileHoldsTheSectionVariablesAndTableRows()
        Using manager As New ReportManager(StoreFolder, False)
            AddHandler manager.PrepareReportSection, AddressOf FillResults
            Dim preview As PreviewFile = manager.PrintReportToPreviewFile(Nothing, PRINTER, Report("Results"))
            Dim pdf As String = Path.Combine(StoreFolder, "Results.pdf")
            preview.SaveAs(pdf, PreviewSaveAsFormats.PDF)
            ' PageCount is read before Dispose, because the preview is not used after it is
            ' disposed.
            Assert.Equal(1, preview.PageCount)
            preview.Dispose()
            ' One text line per variable and one per table row (columns in any order).
            Dim lines As String() = File.ReadAllLines(pdf)
            ' On a String() array, Assert.Contains needs one whole line equal to this text. The
            ' row checks use Single instead, so each sample must appear on exactly one line.
            Assert.Contains("(Title=Run 7) '", lines)
            Assert.Contains("Response=12.5", lines.Single(Function(l) l.Contains("Sample=A1")))
            Assert.Contains("Response=7.25", lines.Single(Function(l) l.Contains("Sample=B2")))
        End Using
    End Sub

    ' A later section's table rows hold its own columns only, not those of the section printed before.
    <Fact>
    Public Sub EachSectionsTableHoldsOnlyItsOwnColumns()
        Using manager As New ReportManager(StoreFolder, False)
            AddHandler manager.PrepareReportSection,
                Sub(sender, e)
                    ' The handler runs once per section and chooses what to fill by section name;
                    ' Summary gets one row with Mean=9.9.
                    If e.ReportSection.ReportSectionName = "Results" Then FillResults(sender, e) Else e.TableRows.AddTableRow().SetColumnVariable("Mean", "9.9")
                End Sub
            Dim configuration As ReportConfiguration = Report("Results")
            ' Summary is added after Results, so it is prepared after the Results rows exist.
            configuration.AddReportSection("Summary", "Summary")
            Dim preview As PreviewFile = manager.PrintReportToPreviewFile(Nothing, PRINTER, configuration)
            Dim pdf As String = Path.Combine(StoreFolder, "Summary.pdf")
            preview.SaveAs(pdf, PreviewSaveAsFormats.PDF)
            preview.Dispose()
            ' Single requires exactly one line with Mean=9.9, and that line must not carry any
            ' Sample= column.
            Assert.DoesNotContain("Sample=", File.ReadAllLines(pdf).Single(Function(l) l.Contains("Mean=9.9")))
        End Using
    End Sub

    <Fact>
    Public Sub PrintReportSendsThePageToThePrinter()
        Dim spool As String = Path.Combine(StoreFolder, "spool")
        ' Emptying the spool folder first means the single *.ps file found afterwards can only
        ' come from this PrintReport call.
        If Directory.Exists(spool) Then Directory.Delete(spool, True)
        Directory.CreateDirectory(spool)
        ' The variable is set before the manager prints, so the job lands in the fresh spool
        ' folder.
        Environment.SetEnvironmentVariable("SOLRATO_PRINT_DIR", spool)
        Using manager As New ReportManager(StoreFolder, False)
            AddHandler manager.PrepareReportSection, AddressOf FillResults
            manager.PrintReport(Nothing, PRINTER, Report("Results"))
        End Using
        Dim jobs As String() = Directory.GetFiles(spool, "*.ps")
        Assert.Single(jobs)
        Dim ps As String = File.ReadAllText(jobs(0))
        Assert.StartsWith("%!PS", ps)
        ' The page fills the outlines of the report's text (eofill "f*"), so it does not print blank.
        Assert.Contains(" f*", ps.Substring(ps.IndexOf("%%EndPageSetup")))
    End Sub

    ' Callers ask for Height/Width; the layout keeps hundredths, so 6789 reads as 68 and 12345 as 123.
    ' The object ChartLegend, listed before Chart, is another object.
    <Fact>
    Public Sub VariablePropertyReadsTheObjectSizeFromTheLayout()
        Dim sizes As New List(Of Integer)
        Using manager As New ReportManager(StoreFolder, False)
            AddHandler manager.PrepareReportSection,
                Sub(sender, e) sizes.AddRange({e.GetVariableProperty("Chart", VariableProperties.Height), e.GetVariableProperty("Chart", VariableProperties.Width)})
            ' The preview is disposed unsaved; the test only needs the handler's side effect.
            manager.PrintReportToPreviewFile(Nothing, PRINTER, Report("Results")).Dispose()
        End Using
        Assert.Equal({68, 123}, sizes.ToArray())
    End Sub

    <Fact>
    Public Sub SectionWithoutLayoutIsRefused()
        Using manager As New ReportManager(StoreFolder, False)
            ' Unlaid's LLFile stream holds empty text, and printing it must raise
            ' ReportSectionNotFound rather than print.
            Dim ex = Assert.Throws(Of ReportConfigurationException)(Sub() manager.PrintReport(Nothing, PRINTER, Report("Unlaid")))
            Assert.Equal(ReportConfigurationExceptionType.ReportSectionNotFound, ex.Type)
        End Using
    End Sub

End Class
