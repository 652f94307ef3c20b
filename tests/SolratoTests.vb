Imports System.Windows.Forms
Imports Solrato.ConfigurationManagement
Imports Solrato.ConfigurationManagement.Configuration
Imports Solrato.ExceptionManagement
Imports Solrato.IO
Imports Solrato.Windows.Forms
Imports Solrato.XmlManagement

''' <summary>
''' The dialogs these tests show block the calling code, so they are worked from timer ticks that
''' run while the dialog is up.
''' </summary>
Public Class SolratoTests

    ' Hands the first visible form other than owner to handle, from a timer on the dialog's thread.
    Private Shared Function WhenShown(owner As Form, handle As Action(Of Form)) As System.Windows.Forms.Timer
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' The owner is excluded because it is itself a visible open
                                   ' form and would otherwise be picked before the dialog appears.
                                   Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot owner AndAlso f.Visible)
                                   If dialog Is Nothing Then Return
                                   ' Stopping the timer first means handle runs once, even though
                                   ' handle closes the dialog.
                                   timer.Stop()
                                   handle(dialog)
                               End Sub
        timer.Start()
        ' The timer is returned already running, and the caller must dispose it. Here each caller
        ' does so through Using around the blocking dialog call.
        Return timer
    End Function

    Private Shared Function ButtonTexts(dialog As Form) As String
        ' Sorting by Left gives the buttons in their on-screen order, whatever their order in the
        ' Controls collection.
        Return String.Join("|", dialog.Controls.OfType(Of Button)().OrderBy(Function(b) b.Left).Select(Function(b) b.Text))
    End Function

    <Fact>
    Public Sub ExceptionDialogShowsMessageWithDetails()
        Dim shown As String = Nothing, details As String = Nothing
        Using owner As New Form()
            owner.Show()
            Using WhenShown(owner, Sub(dialog)
                                       shown = dialog.GetType().Name & ": " & dialog.Text & ": " & ButtonTexts(dialog)
                                       Dim buttons = dialog.Controls.OfType(Of Button)().ToList()
                                       ' The details box is read only after Show Details has been
                                       ' clicked. Single expects exactly one TextBox on the
                                       ' dialog.
                                       buttons.First(Function(b) b.Text = "Show Details").PerformClick()
                                       details = dialog.Controls.OfType(Of TextBox)().Single().Text
                                       buttons.First(Function(b) b.Text = "Close").PerformClick()
                                   End Sub)
                ' ShowDialog does not return until the timer's handler clicks Close.
                ExceptionManager.Instance.ShowDialog(owner, New SolratoException("Disk is full", New IOException("write failed")))
            End Using
        End Using
        ' "Show Details" is there because Solrato.dll.config sets showDetailedMessage to yes.
        Assert.Equal("ExceptionDialogBox: Error: Show Details|Save Details|Close", shown)
        Assert.StartsWith("Disk is full", details)
        ' The details carry the inner IOException's message as well as the outer one.
        Assert.Contains("write failed", details)
    End Sub

    <Fact>
    Public Sub MessageDialogBoxReturnsTheClickedButton()
        Dim shown As String = Nothing
        Dim result As DialogResult
        Using owner As New Form()
            owner.Show()
            Using WhenShown(owner, Sub(dialog)
                                       shown = dialog.Text & ": " & ButtonTexts(dialog)
                                       dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "No").PerformClick()
                                   End Sub)
                ' Without an owner the dialog goes over DialogBoxManager's main form.
                result = MessageDialogBox.ShowDialog("Curves", "Delete the selected curves?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            End Using
        End Using
        ' YesNo gives exactly two buttons, ordered Yes then No from left to right.
        Assert.Equal("Curves: Yes|No", shown)
        Assert.Equal(DialogResult.No, result)
    End Sub

    ' The section comes from Solrato.Tests.dll.config beside this test assembly.
    <Fact>
    Public Sub GetSectionReadsTheCallersDllConfig()
        ' The section is looked up by a "Solrato.Tests/plot" path and cast to XmlSection before
        ' its value is read.
        Dim section = CType(ConfigurationManager.Instance.GetSection("Solrato.Tests/plot"), XmlSection)
        Assert.Equal("Response (RU)", section.GetString("axisTitle"))
    End Sub

    <Fact>
    Public Sub TransactedFileWriterCommitsAndRollsBack()
        Dim fileName = Path.Combine(Path.GetTempPath(), "transacted-" & Guid.NewGuid().ToString("N") & ".txt")
        Dim writer As New TransactedFileWriter(fileName, TransactedFileWriterModes.CreateNew)
        Try
            ' BeginTransaction hands back a file path that the test writes to directly. Commit
            ' keeps what was written.
            File.WriteAllText(writer.BeginTransaction(), "committed")
            writer.EndTransaction(TransactionEndTypes.Commit)
            File.WriteAllText(writer.BeginTransaction(), "discarded")
            ' Rollback throws away the second write, so the temp file still holds the committed
            ' text.
            writer.EndTransaction(TransactionEndTypes.Rollback)
            Assert.Equal("committed", File.ReadAllText(writer.TempFileName))

            ' A separate reader over the target file sees the committed text, which shows that the
            ' commit reached the file itself.
            Dim reader As New TransactedFileReader(fileName)
            Assert.Equal("committed", File.ReadAllText(reader.TempFileName))
            reader.Close()
        Finally
            writer.Close()
            File.Delete(fileName)
        End Try
    End Sub

    <Fact>
    Public Sub IniConfigurationSavesAndReadsSettings()
        Dim fileName = Path.Combine(Path.GetTempPath(), "ini-" & Guid.NewGuid().ToString("N") & ".ini")
        File.WriteAllText(fileName, "[Plot]" & vbCrLf & "Color=Red" & vbCrLf)
        Try
            Dim config As New IniConfiguration("test.ini", fileName, False)
            ' "plot/color" finds the key Color in section [Plot], so the lookup is section/key and
            ' ignores case.
            Assert.Equal("Red", config.GetSetting("plot/color"))
            config.UpdateSetting("Plot/Color", "Blue")
            config.AddSetting("Plot/Width", "2")
            config.SaveConfiguration()

            ' A new configuration over the same file shows that both the updated and the added
            ' setting were written to disk.
            Dim reread As New IniConfiguration("test.ini", fileName, True)
            Assert.Equal("Blue", reread.GetSetting("Plot/Color"))
            Assert.Equal("2", reread.GetSetting("Plot/Width"))
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    ' A save that cannot write the file (its folder is gone) tells the caller so.
    <Fact>
    Public Sub IniConfigurationSaveFailureIsReported()
        Dim folder = Path.Combine(Path.GetTempPath(), "ini-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "test.ini"), "[Plot]" & vbCrLf & "Color=Red" & vbCrLf)
        Dim config As New IniConfiguration("test.ini", Path.Combine(folder, "test.ini"), False)
        ' The folder is deleted after the configuration has loaded, so only the later save meets
        ' the missing path.
        Directory.Delete(folder, True)
        config.UpdateSetting("Plot/Color", "Blue")
        Assert.Equal(ConfigurationExceptionType.ConfigurationCouldNotBeSaved, Assert.Throws(Of ConfigurationException)(Sub() config.SaveConfiguration()).Type)
    End Sub

    ' A setting written to a file whose folder is gone is reported, not taken as saved.
    <Fact>
    Public Sub IniFileWriteFailureIsReported()
        ' The folder is never created. Constructing the IniFile succeeds, and only the first write
        ' fails, with FailedToOpenFile.
        Dim fileName = Path.Combine(Path.GetTempPath(), "ini-" & Guid.NewGuid().ToString("N"), "test.ini")
        Dim ini As New IniFile(fileName, True)
        Assert.Equal(IniFileExceptionTypes.FailedToOpenFile, Assert.Throws(Of IniFileException)(Sub() ini.SetString("Plot", "Color", "Blue")).Type)
    End Sub

    ' The integer, boolean and double setters report a failed write as SetString does.
    <Fact>
    Public Sub IniFileTypedWriteFailureIsReported()
        Dim fileName = Path.Combine(Path.GetTempPath(), "ini-" & Guid.NewGuid().ToString("N"), "test.ini")
        Dim ini As New IniFile(fileName, True)
        Assert.Throws(Of IniFileException)(Sub() ini.SetInteger("Plot", "Width", 2))
        Assert.Throws(Of IniFileException)(Sub() ini.SetBoolean("Plot", "Grid", True))
        ' SetBoolean is tried with both values, so a failure is reported whichever text either
        ' value is written as.
        Assert.Throws(Of IniFileException)(Sub() ini.SetBoolean("Plot", "Grid", False))
        Assert.Throws(Of IniFileException)(Sub() ini.SetDouble("Plot", "Limit", 1.5))
    End Sub

    ' A file that opens but cannot take the text (a full disk, here /dev/full) is reported too.
    <Fact>
    Public Sub IniFileWriteToFullDiskIsReported()
        ' /dev/full exists on Linux. It opens normally, but every write to it fails for lack of
        ' space.
        Dim ini As New IniFile("/dev/full", True)
        Assert.Throws(Of IniFileException)(Sub() ini.SetString("Plot", "Color", "Blue"))
    End Sub

    ' A message already handed out keeps its own text and arguments when the same message is formatted again, through
    ' each overload that substitutes (by type name or Type, from the caller's or the framework's config).
    <Fact>
    Public Sub ExceptionMessageKeepsItsTextAfterTheNextOne()
        Dim location = GetType(SolratoException).Assembly.Location
        Dim configName = Path.GetFileName(location) & ".config"
        Dim typeName = GetType(SolratoException).FullName
        ' The config name is the assembly's file name plus ".config", and location is cut down to
        ' the folder that holds both.
        location = Path.GetDirectoryName(location)
        Dim manager = ExceptionMessageManager.Instance
        Dim byName = manager.GetMessage(configName, location, typeName, "default", New SolratoException("Disk is full"))
        Dim withArguments = manager.GetMessage(configName, location, typeName, "default", New SolratoException("Curve {0} failed"), New String() {"A"})
        Dim byType = manager.GetMessage(configName, location, GetType(SolratoException), "default", New SolratoException("by type"))
        Dim byFramework = manager.GetMessage(typeName, "default", New SolratoException("by framework"))
        Dim frameworkWithArguments = manager.GetMessage(typeName, "default", New SolratoException("Curve {0} failed"), New String() {"C"})
        ' These two calls format the same message with new arguments. Their results are not kept,
        ' and they exist only to check that the earlier results do not change.
        manager.GetMessage(configName, location, typeName, "default", New SolratoException("Curve {0} failed"), New String() {"B"})
        manager.GetMessage(typeName, "default", New SolratoException("Curve {0} failed"), New String() {"D"})
        Assert.Equal("Disk is full", byName.Message)
        Assert.Equal("Curve A failed", withArguments.Message)
        Assert.Equal("by type", byType.Message)
        Assert.Equal("by framework", byFramework.Message)
        Assert.Equal("Curve C failed", frameworkWithArguments.Message)
    End Sub

    ' Refresh reloads every cached configuration; its sections are built again on the next read.
    <Fact>
    Public Sub RefreshRereadsTheCachedConfigurations()
        Assert.Equal("Response (RU)", CType(ConfigurationManager.Instance.GetSection("Solrato.Tests/plot"), XmlSection).GetString("axisTitle"))
        ' The first read has cached the section. After Refresh the second read must build it again
        ' from the file.
        ConfigurationManager.Instance.Refresh()
        Assert.Equal("Response (RU)", CType(ConfigurationManager.Instance.GetSection("Solrato.Tests/plot"), XmlSection).GetString("axisTitle"))
    End Sub

    ' A setting holding quotes and markup is written as XML that reads back the same.
    <Fact>
    Public Sub XmlHashTableWritesQuotesAndMarkup()
        Dim table As New XmlHashTable("appSettings")
        ' The key and value hold quotes, <, > and &. ToXml has to escape them, or LoadXml would
        ' reject the text.
        table.Add("Title ""A""", "Response ""RU"" <a&b>")
        Dim doc As New System.Xml.XmlDocument()
        doc.LoadXml(table.ToXml())
        ' A table built from the parsed element gives back the original, unescaped value.
        Assert.Equal("Response ""RU"" <a&b>", New XmlHashTable(doc.DocumentElement).Item("Title ""A"""))
    End Sub

    ' A writable configuration refreshed from its file keeps its sections when it is saved again.
    <Fact>
    Public Sub RefreshedWritableConfigurationSavesItsSections()
        Dim fileName = Path.Combine(Path.GetTempPath(), "config-" & Guid.NewGuid().ToString("N") & ".config")
        ' The file declares its plot section through XmlSectionHandler, so the configuration can
        ' build that section from the file.
        File.WriteAllText(fileName, "<configuration><configSections><section name=""plot"" type=""Solrato.XmlManagement.SectionHandlers.XmlSectionHandler, Solrato"" /></configSections>" &
                                    "<plot><axisTitle>Response (RU)</axisTitle></plot></configuration>")
        Try
            Dim config As New XmlConfiguration("test", fileName, False)
            config.Refresh()
            ' Saving after Refresh still writes the section's content back, and the file keeps
            ' axisTitle.
            config.SaveConfiguration()
            Assert.Contains("<axisTitle>Response (RU)</axisTitle>", File.ReadAllText(fileName))
        Finally
            File.Delete(fileName)
        End Try
    End Sub

End Class
