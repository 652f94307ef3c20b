Imports Solrato.IO

Public Class IniFileTests

    ' Settings go through the kernel32 profile functions; GetSection reads the written file directly.
    <Fact>
    Public Sub WritesAndReadsSettings()
        ' Each run gets a fresh file under a new GUID name, so earlier runs leave nothing behind
        ' to be read.
        Dim fileName = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".ini")
        Try
            Dim writer As New IniFile(fileName, True)
            writer.SetString("Main", "Name", "old")
            writer.SetDouble("Main", "Limit", 1.5)
            ' Name is written again after Limit, yet GetSection below expects Name first:
            ' rewriting a key keeps its place.
            writer.SetString("Main", "Name", "Preferences")
            Dim reader As New IniFile(fileName, False)
            ' The lowercase section and uppercase key still find "Name", so the lookup ignores
            ' case.
            Assert.Equal("Preferences", reader.GetString("main", "NAME", "none"))
            Assert.Equal(1.5, reader.GetDouble("Main", "Limit", 0))
            Assert.Equal("none", reader.GetString("Main", "Missing", "none"))
            ' The section comes back as key=value lines, each ended by a line feed, in file order.
            Assert.Equal("Name=Preferences" & vbLf & "Limit=1.5" & vbLf, reader.GetSection("Main"))
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    ' SoftwareUpdates reads Application.StartupPath & "\SYSTEM\Version.log".
    <Fact>
    Public Sub ReadsThroughWindowsStylePath()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(Path.Combine(folder, "SYSTEM"))
        ' The doubled quotes put the value in quotation marks. The test expects the quotes gone
        ' and the inner leading space kept.
        File.WriteAllText(Path.Combine(folder, "SYSTEM", "Version.log"), "[Version]" & vbCrLf & "Edition = "" PR"" " & vbCrLf)
        Try
            Assert.Equal(" PR", New IniFile(folder & "\SYSTEM\Version.log", False).GetString("Version", "Edition", ""))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    ' A key written with no value, or with digits beyond Integer, reads as the default.
    <Fact>
    Public Sub EmptyAndOversizedValuesGiveTheDefault()
        Dim fileName = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".ini")
        ' 99999999999 is above Integer.MaxValue (2147483647).
        File.WriteAllText(fileName, "[Main]" & vbCrLf & "Show=" & vbCrLf & "Count=99999999999" & vbCrLf)
        Try
            Dim reader As New IniFile(fileName, False)
            ' An empty value gives the default True, not False.
            Assert.True(reader.GetBoolean("Main", "Show", True))
            Assert.Equal(7, reader.GetInteger("Main", "Count", 7))
        Finally
            File.Delete(fileName)
        End Try
    End Sub

End Class
