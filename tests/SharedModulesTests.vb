Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.ExportToExcel
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.X100.Evaluation.Shared

''' <summary>
''' The dialog tests below are answered from a WinForms timer because the calls that show the
''' dialogs do not return until the dialogs close, and the timer's ticks arrive through the message
''' loop that runs while they are shown.
''' </summary>
Public Class SharedModulesTests

    ' Shows the EULA dialog for version 2.1 with settings in a new Eula.ini and lets answer work the
    ' dialog from a timer once it is up; returns the dialog's result and the ini file name.
    Private Shared Function ShowEula(answer As Action(Of Form), ByRef iniFileName As String) As DialogResult
        iniFileName = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & "-Eula.ini")
        ' Polling every 100 ms is needed because the dialog exists only after ShowModalDialog has
        ' started, and that call blocks this method until the dialog is closed.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' Only a visible EulaDialog counts. Ticks that come before the
                                   ' form is up find nothing and simply wait for the next tick.
                                   Dim dialog = Application.OpenForms.OfType(Of EulaDialog)().FirstOrDefault(Function(f) f.Visible)
                                   If dialog Is Nothing Then Return
                                   ' The timer is stopped before answer runs, so answer is called
                                   ' once. A later tick cannot act on the dialog again while
                                   ' answer closes it.
                                   timer.Stop()
                                   answer(dialog)
                               End Sub
        ' The timer must be running before the modal call, since no code after that call runs
        ' until the dialog has closed.
        timer.Start()
        ' Using disposes the timer once ShowModalDialog returns, whether the dialog was accepted,
        ' cancelled or threw.
        Using timer
            Return EulaDialog.ShowModalDialog(System.Drawing.SystemIcons.Application, "Evaluation", "2.1", New EulaSettings(New IniFile(iniFileName, True)), True)
        End Using
    End Function

    ''' <summary>
    ''' Controls.Find searches nested controls too. Single throws when no control has the name or
    ''' when several do, and CType throws when the control is not of type T.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(dialog As Form, name As String) As T
        Return CType(dialog.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub AcceptedEulaIsRecordedInEulaIni()
        ' Both variables are set inside the tick handler while the dialog is up. They are read
        ' only after ShowEula has returned.
        Dim text As String = Nothing, iniFileName As String = Nothing
        Dim result = ShowEula(Sub(dialog)
                                  text = Find(Of RichTextBox)(dialog, "_licenseTextbox").Text
                                  ' Both boxes are ticked before the accept button is clicked. The
                                  ' asserts below expect OK and a recorded acceptance.
                                  Find(Of CheckBox)(dialog, "_acceptCheckBox").Checked = True
                                  Find(Of CheckBox)(dialog, "_dontShowAtStartupCheckBox").Checked = True
                                  Find(Of Button)(dialog, "_acceptButton").PerformClick()
                              End Sub, iniFileName)
        Try
            Assert.Equal(DialogResult.OK, result)
            Assert.Contains("END USER LICENSE AGREEMENT", text)
            ' A new IniFile over the same file reads back what the dialog wrote, rather than any
            ' state kept in the dialog's own settings object.
            Dim settings As New EulaSettings(New IniFile(iniFileName, False))
            Assert.True(settings.EulaAccepted)
            Assert.Equal("2.1", settings.AcceptedInAppVersion)
            ' Acceptance is tied to the version it was given in: 2.1 needs no new acceptance,
            ' while 2.2 asks again.
            Assert.False(settings.MustEulaBeAccepted("2.1"))
            Assert.True(settings.MustEulaBeAccepted("2.2"))
        Finally
            File.Delete(iniFileName)
        End Try
    End Sub

    <Fact>
    Public Sub ClosedEulaDialogRecordsNoAcceptance()
        Dim iniFileName As String = Nothing
        ' Clicking "Button2" closes the dialog without accepting it. The result is Cancel and
        ' nothing is recorded as accepted.
        Dim result = ShowEula(Sub(dialog) Find(Of Button)(dialog, "Button2").PerformClick(), iniFileName)
        Try
            Assert.Equal(DialogResult.Cancel, result)
            Dim settings As New EulaSettings(New IniFile(iniFileName, False))
            Assert.False(settings.EulaAccepted)
            Assert.True(settings.MustEulaBeAccepted("2.1"))
        Finally
            File.Delete(iniFileName)
        End Try
    End Sub

    <Fact>
    Public Sub RegionalSettingsWithCollidingSeparatorsAreRejected()
        ' CurrentCulture belongs to the thread, so the saved culture is put back in Finally.
        ' Otherwise later tests on this thread would run with the altered separators.
        Dim saved As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            ' Unchanged en-US separators pass, which serves as the baseline for the two rejected
            ' cases.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            Assert.True(NumberConverter.VerifyRegionalSettings())
            Dim culture As New CultureInfo("en-US")
            ' en-US uses "." as its decimal separator, so a number group separator of "." collides
            ' with it.
            culture.NumberFormat.NumberGroupSeparator = "."
            culture.NumberFormat.CurrencyGroupSeparator = " "
            Thread.CurrentThread.CurrentCulture = culture
            Dim ex = Assert.Throws(Of NumberConversionException)(Function() NumberConverter.VerifyRegionalSettings())
            Assert.Equal(NumberConversionExceptionType.InvalidNumericDigitGroupingCharacter, ex.Type)
            ' The start-up message asks for the same decimal symbol in numbers and currency.
            culture = New CultureInfo("en-US")
            ' The currency decimal becomes "," while the number decimal stays ".". Both group
            ' separators are moved to a space so that they do not equal the new ",", which leaves
            ' the decimal mismatch as the only conflict.
            culture.NumberFormat.CurrencyDecimalSeparator = ","
            culture.NumberFormat.NumberGroupSeparator = " "
            culture.NumberFormat.CurrencyGroupSeparator = " "
            Thread.CurrentThread.CurrentCulture = culture
            ex = Assert.Throws(Of NumberConversionException)(Function() NumberConverter.VerifyRegionalSettings())
            Assert.Equal(NumberConversionExceptionType.DecimalSeparatorCharacterConflict, ex.Type)
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub ConcentrationsConvertBetweenMolarAndMassUnits()
        Dim value As Double
        ' 2 mM is 2 mmol/L. At a molecular weight of 50 g/mol that gives 100 mg/L, which is 0.1
        ' mg/ml.
        Assert.True(RecalcConc(2, "mM", value, "mg/ml", 50))
        Assert.Equal(0.1, value, 12)
        ' 250 µg/ml is 0.25 g/L. Divided by 50000 g/mol it gives 5e-6 mol/L, which is 5000 nM.
        Assert.True(RecalcConc(250, "µg/ml", value, "nM", 50000))
        Assert.Equal(5000, value, 9)
        ' A zero molecular weight cannot turn a mass into a molar concentration.
        Assert.False(RecalcConc(1, "mg/ml", value, "µM", 0))
        ' On failure the output is set to NaN instead of keeping the 5000 from the previous call.
        Assert.True(Double.IsNaN(value))
    End Sub

    <Fact>
    Public Sub RecentFilesAreKeptMostRecentFirstAcrossSessions()
        ' A unique product name gives the test its own registry key, which Finally deletes under
        ' HKCU\Software\Solrato.
        Dim product As String = "SolratoTests " & Guid.NewGuid().ToString()
        Try
            Dim list As New RecentFileList(product, "Connection1", 4)
            list.AddFileInEval("/data/a.x100Eval", 7)
            list.AddFileInEval("/data/b.x100Eval", 8)
            ' Adding a again moves it back to the front instead of listing it twice, so b with its
            ' 8 ends up second.
            list.AddFileInEval("/data/a.x100Eval", 7)
            Dim menuItem As New ToolStripMenuItem()
            ' A fresh instance with the same product and connection sees the entries, which shows
            ' they were stored in the registry and not only in memory.
            Dim reopened As New RecentFileList(product, "Connection1", 4)
            reopened.AddMenuItem(menuItem)
            Assert.Equal("/data/a.x100Eval", reopened.FileName(0))
            Assert.Equal(8L, reopened(1))
            ' The menu text is numbered from 1, and the & makes that digit the item's keyboard
            ' mnemonic.
            Assert.Equal("&1. /data/a.x100Eval", menuItem.Text)
            ' The list for another connection name is empty, so asking for its first file throws.
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() New RecentFileList(product, "Connection2", 4).FileName(0))
        Finally
            ' Passing False makes DeleteSubKeyTree quiet when the key was never created.
            Registry.CurrentUser.DeleteSubKeyTree("Software\Solrato\" & product, False)
        End Try
    End Sub

    <Fact>
    Public Sub WorkBookSheetIsWrittenToAnXlsFile()
        Dim fileName As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xls")
        Try
            Dim book As New ExcelWorkBook()
            Dim sheet As ExcelWorkSheet = book.CreateWorkSheet("Report points")
            sheet.InsertTextRow("Cycle", "Response")
            ' The objects fill the row after the text row from left to right, so 3 goes under
            ' Cycle and 12.5 under Response.
            sheet.InsertObject(3)
            sheet.InsertObject(12.5)
            book.Save(fileName)
            book.Close()
            Using stream As FileStream = File.OpenRead(fileName)
                ' The file is read back with NPOI's HSSFWorkbook, independently of the
                ' ExcelWorkBook that wrote it.
                Dim saved As New NPOI.HSSF.UserModel.HSSFWorkbook(stream)
                Assert.Equal(1, saved.NumberOfSheets)
                Dim savedSheet = saved.GetSheetAt(0)
                Assert.Equal("Report points", savedSheet.SheetName)
                Assert.Equal("Response", savedSheet.GetRow(0).GetCell(1).StringCellValue)
                Assert.Equal(12.5, savedSheet.GetRow(1).GetCell(1).NumericCellValue)
            End Using
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    <Fact>
    Public Sub GridWrapperSortsRowsAndCopiesTheSelectionAsText()
        Using form As New Form(), grid As New GridControl()
            form.Controls.Add(grid)
            form.Show()
            grid.RowCount = 3
            grid.ColCount = 2
            ' Row 0 holds the headers and rows 1 to 3 the data. Grid columns 1 and 2 take the
            ' array's elements 0 and 1.
            Dim rows = {New Object() {"Sample", "Response"}, New Object() {"A1", 12.5}, New Object() {"B2", 7.25}, New Object() {"C3", 9.0}}
            For row As Integer = 0 To 3
                For col As Integer = 1 To 2
                    grid(row, col).CellValue = rows(row)(col - 1)
                Next
            Next
            Dim wrapper As New GridWrapper(grid)
            wrapper.SetMultiColumnSortEnabled(True)
            ' Sorting on column 2 orders the responses 7.25, 9.0 and 12.5, which gives B2, C3, A1.
            ' The header row is not moved.
            wrapper.MultiColumnSort(col:=2)
            Assert.Equal({"B2", "C3", "A1"}, {grid(1, 1).Text, grid(2, 1).Text, grid(3, 1).Text})
            ' After the sort, rows 2 and 3 are C3/9 and A1/12.5.
            grid.Selections.Add(GridRangeInfo.Cells(2, 1, 3, 2))
            wrapper.ClipboardCopy(False)
            ' Cells are separated by a tab and each row ends with a newline. 9.0 is copied as "9".
            Assert.Equal("C3" & vbTab & "9" & Environment.NewLine & "A1" & vbTab & "12.5" & Environment.NewLine, Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub GridWrapperFillsOneCopiedCellDownTheSelection()
        Using form As New Form(), grid As New GridControl()
            form.Controls.Add(grid)
            form.Show()
            grid.RowCount = 3
            grid.ColCount = 2
            Dim wrapper As New GridWrapper(grid)
            ' With fill-down on, pasting a single copied value over a taller selection repeats it
            ' in every selected cell.
            wrapper.CutPasteEnableFillDown = True
            Clipboard.SetText("7.5" & Environment.NewLine)
            grid.Selections.Add(GridRangeInfo.Cells(1, 2, 3, 2))
            ' Paste goes through the grid model's own CutPaste, so the wrapper's setting is what
            ' changes the paste.
            grid.Model.CutPaste.Paste()
            Assert.Equal({"7.5", "7.5", "7.5"}, {grid(1, 2).Text, grid(2, 2).Text, grid(3, 2).Text})
        End Using
    End Sub

    <Fact>
    Public Sub CycleEventShowsItsInjectId()
        ' Settings is shared, so its value is saved and restored, keeping it from leaking into
        ' other tests.
        Dim saved As Boolean = CycleEventFormatter.Settings.EvaluationSoftware
        Try
            CycleEventFormatter.Settings.EvaluationSoftware = True
            ' Only the "i" segment of the event text appears, as "inject id ID42". The "xRack1"
            ' segment does not show in the result.
            Assert.Equal("Fractionation mode (inject id ID42)", CycleEventFormatter.FormatEvent(CycleEventIds.FractionationMode, "xRack1;iID42"))
        Finally
            CycleEventFormatter.Settings.EvaluationSoftware = saved
        End Try
    End Sub

    ' A progress bar whose maximum is set to zero still paints (as no progress).
    <Fact>
    Public Sub ProgressBarWithZeroMaximumPaints()
        Using bar As New GradientProgressbar() With {.Maximum = 0}, bitmap As New System.Drawing.Bitmap(150, 215)
            Dim panel As Control = bar.Controls(0)
            ' There is no assert. The test passes as long as the inner panel draws without
            ' throwing.
            panel.DrawToBitmap(bitmap, panel.ClientRectangle)
        End Using
    End Sub

End Class
