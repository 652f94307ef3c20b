' Small helpers for the main program: the export-format enum used by the settings, a help-topic
' launcher, an external-program starter, and a backup routine. The backup routine copies an
' evaluation file, and optionally its export file, into a backup directory under a free name. The
' help and backup helpers report failures with message boxes or the shared exception dialog
' instead of throwing, while StartExecutable has no handler and lets errors reach its caller.
Imports System.Diagnostics.Process
Imports System.IO
Imports Solrato.Help
Imports Solrato.S200.SharedModules

Friend Module Util

    ''' <summary>
    ''' The settings module persists these members by name, so renaming a member breaks existing
    ''' preference files.
    ''' </summary>
    Friend Enum Export
        Excel = 0
        XML = 1
        RptTable = 2
    End Enum

    ' The shared module's message box, which this module's name hides from the callers here.
    Friend Function EvalMessageBox(ByVal prompt As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return Solrato.S200.Evaluation.Shared.Util.EvalMessageBox(prompt, buttons, icon)
    End Function

#Region "Help"

    ''' <summary>
    ''' Member names become help keys, so renaming a member changes which topic opens.
    ''' </summary>
    Friend Enum HelpTopic
        FileProperties
        Preferences
        [Print]
        ApplyEvalMethod
    End Enum

    Friend Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic)
        Try
            ' The topic key is the prefix plus the member name; for example, HelpTopic.Print opens
            ' "Main_Print".
            HelpManager.Instance.ShowHelp(owner, HelpNavigator.Topic, "Main_" & topic.ToString)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, ex)
        End Try
    End Sub

#End Region

#Region "Start external program"

    ''' <summary>
    ''' Starts the program through the shell, with the program's own folder as the working
    ''' directory. Waiting blocks the calling thread until the program exits, and any exception from
    ''' Start goes to the caller.
    ''' </summary>
    Friend Sub StartExecutable(ByVal executable As String, ByVal commandLineArguments As String, ByVal waitForExit As Boolean)
        Dim process As Process = New Diagnostics.Process()
        ' StartInfo returns the process's own start-info object, so the settings below take effect
        ' in the Start call.
        Dim processInfo As ProcessStartInfo = process.StartInfo()

        processInfo.UseShellExecute = True
        processInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(executable)
        processInfo.FileName = executable
        processInfo.Arguments = commandLineArguments
        processInfo.WindowStyle = ProcessWindowStyle.Normal
        process.Start()

        If waitForExit Then
            process.WaitForExit()
        End If
    End Sub

#End Region

#Region "Backup procedure"

    ' Creates file copy in backup directory
    Friend Sub Backup(ByVal backupDirectory As String, ByVal evaluationFileName As String, Optional ByVal exportFileName As String = Nothing)
        Dim ef As String = ""
        Dim exf As String = ""

        Try
            Dim baseName As String
            Dim backupPathLength As Integer
            Dim exportBackup As Boolean = False
            If (exportFileName Is Nothing) Then
                exportBackup = False
            Else
                exportBackup = True
            End If

            ' check if directory exist
            If Not Directory.Exists(backupDirectory) Then
                Solrato.S200.Evaluation.Shared.Util.EvalMessageBox("Backup directory '" & backupDirectory & "' was not found.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            ' set the name for the file backup copy 
            ' reduse the length of the file name for backup if it is longer than 255
            baseName = Path.GetFileNameWithoutExtension(evaluationFileName)
            ' Space is reserved for a "_b" suffix of up to four digits plus a four-character
            ' extension. Example: a 200-character directory and a 60-character base name give
            ' 200+1+60+10 = 271, which is 16 too long, so the base name is cut to 44 characters.
            backupPathLength = Path.Combine(backupDirectory, baseName & "_b1234.blr").Length
            If backupPathLength > 255 Then
                baseName = baseName.Substring(0, baseName.Length - (backupPathLength - 255))
            End If

            ' The first candidate has no suffix, and the export copy uses the same base name so
            ' that the pair stays matched.
            ef = Path.Combine(backupDirectory, baseName & Path.GetExtension(evaluationFileName))
            If exportBackup Then
                exf = Path.Combine(backupDirectory, baseName & Path.GetExtension(exportFileName))
            End If

            ' Find a unique name by adding _b x to file names 
            ' if evaluation file (of export file is exported) already exists in target directory
            Dim count As Integer = 2 ' 1 is default (when no _b 1 is needed)
            ' With an export backup both names must be free, so the pair always shares one suffix.
            ' Example: if "X.ext" already exists, the loop tries X_b2, then X_b3, and so on until
            ' a free name is found.
            Do While (exportBackup AndAlso (File.Exists(ef) OrElse File.Exists(exf))) OrElse (Not exportBackup AndAlso File.Exists(ef))
                ef = Path.Combine(backupDirectory, baseName & "_b" & count.ToString() & Path.GetExtension(evaluationFileName))
                exf = Path.Combine(backupDirectory, baseName & "_b" & count.ToString() & Path.GetExtension(exportFileName))
                count += 1
            Loop

            ' Save evaluation file backup copy
            Try
                ' If the evaluation copy fails, the routine returns before the export file is
                ' copied.
                ProtectedFolder.FileCopy(evaluationFileName, ef, False)
            Catch

                Solrato.S200.Evaluation.Shared.Util.EvalMessageBox("Failed to copy file '" & evaluationFileName & "' to '" & ef, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End Try

            ' Save export file backup copy
            Try
                If exportBackup Then
                    ProtectedFolder.FileCopy(exportFileName, exf, False)
                End If
            Catch
                Solrato.S200.Evaluation.Shared.Util.EvalMessageBox("Failed to copy file '" & exportFileName & "' to '" & exf, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End Try

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(S200EvalGlobal.MainForm, ex)
        End Try

        Return
    End Sub
#End Region
End Module
