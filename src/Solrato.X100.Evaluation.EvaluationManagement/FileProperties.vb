' Renders the properties of an evaluation file and its result files in two parallel forms: RTF
' text built with RTFGenerator, and rows written to an ExcelWorkSheet. Entry methods store the
' DataReader and a project-mode flag in fields. They then loop over result numbers from 1 to
' NumberOfResultFiles and call a per-result method that reads from that reader the name, size, run
' environment values, chip and spot data and notebook. Evaluation-file details instead come from a
' FileItem and an EnvironmentVariableCollection passed in directly. Because the per-result methods
' read the fields rather than parameters, an entry method must set them first.
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.XmlManagement
Imports Solrato.X100.ProjectManagement
Imports Solrato.X100.SharedModules.ExportToExcel



''' <summary>
''' Returns file properties, i.e. what files are used and by whom, to create the
''' result files required to perform the calculations that are made, in an easy to
''' read format
''' </summary>
Public Class FileProperties

    ''' <summary>
    ''' Reader that every per-result method queries by 1-based result number. Each entry method
    ''' replaces it before use, so it holds whichever reader the most recent call supplied.
    ''' </summary>
    Private _dataReader As Solrato.Data.EvaluationDataManagement.DataReader
    ''' <summary>
    ''' Chooses between project naming (project file name and folder) and file-system naming (file
    ''' name and path). It is set by the entry methods and by EvaluationFileProperties, and read by
    ''' GetResultFileProperties and the per-result Excel method.
    ''' </summary>
    Private _openedFromProject As Boolean

    ''' <summary>Create a StringCollection containing RTF-strings with formatted info
    ''' about the Results.</summary>
    ''' <param name="dataReader">the DataReader</param>
    ''' <param name="openFromProject">Open from project</param>
    ''' <returns>StringCollection containing Results properties in RTF-format</returns>
    Friend Function ResultFileProperties(ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader, ByVal openFromProject As Boolean) As System.Collections.Specialized.StringCollection
        ' Builds one independent RTF document per result file, so index 0 describes result 1,
        ' index 1 describes result 2, and so on. With zero result files the loop runs no times and
        ' an empty collection is returned.
        Dim collection As New System.Collections.Specialized.StringCollection()

        ' Both fields must be set before the loop because GetResultFileProperties reads them
        ' instead of taking them as parameters.
        Me._dataReader = dataReader
        Me._openedFromProject = openFromProject
        Dim rtfGen As RTFGenerator
        For resultFileNumber As Integer = 1 To Me._dataReader.NumberOfResultFiles
            ' A fresh generator per result keeps each string limited to one result; reusing one
            ' generator would make each later string also contain all earlier results.
            rtfGen = New RTFGenerator
            GetResultFileProperties(resultFileNumber, rtfGen)
            collection.Add(rtfGen.GetRTF())
        Next

        Return collection
    End Function
    ''' <summary>
    ''' Add the File Properties to the RTFGenerator
    ''' Including Result Properties
    ''' </summary>
    Public Sub ResultFileProperties(ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader, ByVal rtfGen As RTFGenerator, ByVal openFromProject As Boolean)

        ' Unlike the function overload, this appends every result to one caller-owned generator,
        ' after whatever the caller has already added to it.
        Me._dataReader = dataReader
        Me._openedFromProject = openFromProject
        ' A single result gets an unnumbered "Result" header, while several get "Result 1",
        ' "Result 2" and so on. With zero results the Else loop runs no times and nothing is
        ' added. GetResultFileProperties also adds its own "Result" or "Result File" header under
        ' this one.
        If Me._dataReader.NumberOfResultFiles = 1 Then
            rtfGen.AddItemHeader("Result")
            GetResultFileProperties(1, rtfGen)
        Else
            For resultFileNumber As Integer = 1 To Me._dataReader.NumberOfResultFiles
                rtfGen.AddItemHeader("Result " & resultFileNumber)
                GetResultFileProperties(resultFileNumber, rtfGen)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Add the Result File Properties to the RTFGenerator
    ''' </summary>
    ''' <param name="resultFileNumber">the resultFileNumber to add to the RTFGenerator</param>
    ''' <param name="rtfGen">the RTFGenerator</param>
    ''' <remarks>Call must check that resultFileNumber is a valid result file number</remarks>
    Private Sub GetResultFileProperties(ByVal resultFileNumber As Integer, ByVal rtfGen As RTFGenerator)

        ' Appends one result's sections in a fixed order: identity, run, instrument, user,
        ' software, chip and notebook. resultFileNumber is passed unchanged to every reader call.
        ' Project mode shows the project file name and folder; otherwise the file name and path
        ' are shown.
        If Me._openedFromProject Then
            rtfGen.AddItemHeader("Result")
            rtfGen.AddItem("Name", Me._dataReader.ResultFileProjectFileName(resultFileNumber))
            rtfGen.AddItem("Folder", Me._dataReader.ResultFileProjectFileFolder(resultFileNumber))
            ' The custom format groups digits in threes from the right, separated by literal
            ' spaces. Unused leading placeholders leave only spaces, which Trim removes, so
            ' 1048576 becomes "1 048 576".
            rtfGen.AddItem("Size", Me._dataReader.ResultFileSize(resultFileNumber).ToString("### ### ### ###").Trim & " bytes") ''**** Floppy => 202 163 bytes
        Else
            rtfGen.AddItemHeader("Result File")
            rtfGen.AddItem("Name", Me._dataReader.ResultFileName(resultFileNumber))
            rtfGen.AddItem("Path", Me._dataReader.ResultFilePath(resultFileNumber))
            rtfGen.AddItem("Size", Me._dataReader.ResultFileSize(resultFileNumber).ToString("### ### ### ###").Trim & " bytes") ''**** Floppy => 202 163 bytes
        End If

        rtfGen.AddItemHeader("Run Information")
        ' A Nothing from the reader means the value was not recorded, and that row is left out;
        ' the same pattern repeats for each optional environment value below.
        Dim strTmp As String = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunType)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("Type", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.MethodFileName)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("Method", strTmp)
        End If
        ' The cycle count is always written, even when it is zero.
        rtfGen.AddItem("Cycles", Me._dataReader.NumberOfCyclesInResultFile(resultFileNumber).ToString())

        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunStart)
        If Not strTmp Is Nothing Then
            ' The start time is stored as the text of an OLE Automation date number and parsed
            ' with invariant culture, so a "." decimal point works under any locale. The whole
            ' part counts days and the fraction gives the time of day, so a fraction of .5 yields
            ' noon. Text that is not a number makes Double.Parse throw, and that exception is not
            ' caught here. The resulting date is shown in the current culture's format.
            rtfGen.AddItem("Start", Date.FromOADate(Double.Parse(strTmp, System.Globalization.NumberFormatInfo.InvariantInfo)).ToString())
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunEnd)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("End", Date.FromOADate(Double.Parse(strTmp, System.Globalization.NumberFormatInfo.InvariantInfo)).ToString())
        Else
            ' A missing end time is shown as "N/A" rather than omitted, unlike the start time.
            rtfGen.AddItem("End", "N/A")
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunStopReason)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("Reason for unexpected end of run", strTmp)
        End If


        rtfGen.AddItemHeader("Instrument")
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentType)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("Instrument Type", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentId)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("Instrument Id", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.IFC)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("IFC", strTmp)
        End If

        rtfGen.AddItemHeader("User Information")
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UserName)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("Run Performed By", strTmp)
        End If

        rtfGen.AddItemHeader("Created With Software")
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.BiaApplication)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("Name", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.BiaVersion)
        If Not strTmp Is Nothing Then
            rtfGen.AddItem("Version", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleCnt)
        If Not strTmp Is Nothing Then
            ' The module count is stored as text and parsed with the current culture. Each
            ' module's text is then fetched by the extra index argument, from 1 through the count,
            ' and added without a label. A count of 0 adds nothing.
            Dim moduleCount As Integer = Integer.Parse(strTmp)
            For moduleInx As Integer = 1 To moduleCount
                rtfGen.AddItem(Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleInx, moduleInx))
            Next
        End If

        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateCnt)
        If Not strTmp Is Nothing Then
            Dim updateCount As Integer = Integer.Parse(strTmp)
            For updateInx As Integer = 1 To updateCount
                ' Only the first update carries the "Updates" label, and later ones are unlabelled
                ' continuation lines. A count of 3 therefore gives "Updates" with the first value,
                ' then the second and third values on their own lines.
                If updateInx = 1 Then
                    rtfGen.AddItem("Updates", Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateInx, updateInx))
                Else
                    rtfGen.AddItem(Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateInx, updateInx))
                End If
            Next
        End If

        ' The whole chip section, including every spot, is skipped when the reader reports the
        ' chip information as Empty.
        Dim chipInfo As ChipInformation = Me._dataReader.GetChipInformation(resultFileNumber)

        If Not chipInfo.Empty Then
            rtfGen.AddItemHeader("Chip Information")
            rtfGen.AddItem("Chip Id", chipInfo.ChipId)
            rtfGen.AddItem("Chip Lot No", chipInfo.ChipLotNumber)
            rtfGen.AddItem("Chip", chipInfo.ChipName)
            rtfGen.AddItem("First Dock Date", chipInfo.FirstDockDate.ToShortDateString)
            rtfGen.AddItem("Last Modification Date", chipInfo.LastModificationDate.ToShortDateString)
            rtfGen.AddItem("Last Use Date", chipInfo.LastUseDate.ToShortDateString)

            ' Each spot gets its own header named after the spot, followed by that spot's
            ' immobilization details.
            For Each spotInfo As SpotInformationItem In chipInfo.SpotInformations
                rtfGen.AddItemHeader("Immobilization in " & spotInfo.Name)
                rtfGen.AddItem("Immobilization Date", spotInfo.ImmobilizationDate)
                rtfGen.AddItem("Immobilization Result", spotInfo.ImmobilizationResultFile)
                rtfGen.AddItem("Capturing Molecule/Ligand", spotInfo.LigandName)
                ' The ligand level is formatted with the current culture, so its decimal separator
                ' follows the user's locale, unlike the invariant parsing of run times above.
                rtfGen.AddItem("Final Response [RU]", spotInfo.LigandLevel(System.Globalization.NumberFormatInfo.CurrentInfo))
                ' The comment row appears only when the comment contains non-whitespace text.
                If spotInfo.ImmobilizationComment.Trim.Length > 0 Then
                    rtfGen.AddItem("Comment", spotInfo.ImmobilizationComment)
                End If
            Next spotInfo
        End If

        ' The notebook is always added as a text block, even when the reader returns an empty
        ' string.
        rtfGen.AddText("Notebook", Me._dataReader.ResultFileNotebook(resultFileNumber))

    End Sub

    ''' <summary>
    ''' Excel export entry: writes a "File Properties" title row, then the evaluation block, then
    ''' one block per result. evalProjectExist, not openFromProject, decides whether the evaluation
    ''' block uses project or file-system naming; openFromProject governs only the result blocks.
    ''' </summary>
    Friend Sub FilePropertiesToExcel(ByVal dataReader As DataReader, ByVal evalFile As FileItem, _
                                     ByVal environmentVariables As EnvironmentVariableCollection, _
                                     ByVal noteBook As String, _
                                     ByVal workSheet As ExcelWorkSheet, _
                                     ByVal openFromProject As Boolean, _
                                     ByVal evalProjectExist As Boolean, _
                                     Optional ByVal projectItem As ProjectItem = Nothing, _
                                     Optional ByVal evalProjectitem As ProjectItem = Nothing)

        ' The passed reader replaces any earlier one. An existing reader is kept only when no
        ' reader is passed.
        If dataReader IsNot Nothing Then
            Me._dataReader = dataReader
        End If

        workSheet.InsertTextRow("File Properties")
        workSheet.GotoNextRow()

        ' The evaluation rows are written first so the result rows follow them on the sheet. The
        ' result pass then uses the reader stored just above.
        EvaluationFilePropertiesToExcel(evalFile, environmentVariables, noteBook, workSheet, evalProjectExist, evalProjectitem)
        ResultPropertiesToExcel(workSheet, openFromProject)

    End Sub

    ''' <summary>
    ''' Excel counterpart of the RTF ResultFileProperties. It stores the project flag for the
    ''' per-result method, then labels each block "Result" for a single result or "Result n" when
    ''' there are several. Zero results write nothing.
    ''' </summary>
    Private Sub ResultPropertiesToExcel(ByRef workSheet As ExcelWorkSheet, _
                                        ByVal openFromProject As Boolean)

        Dim resultInfo As New XmlSection("<ResultFiles></ResultFiles>")

        Me._openedFromProject = openFromProject
        If Me._dataReader.NumberOfResultFiles = 1 Then

            ' The label is written with InsertText and the cursor is then moved with GotoNextRow,
            ' so the per-result rows begin on the following row.
            workSheet.InsertText("Result")
            workSheet.GotoNextRow()
            FilePropertiesToExcel(1, workSheet)

        Else
            For resultFileNumber As Integer = 1 To Me._dataReader.NumberOfResultFiles
                workSheet.InsertText("Result " & resultFileNumber)
                workSheet.GotoNextRow()
                FilePropertiesToExcel(resultFileNumber, workSheet)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes one result's rows in the same section order as GetResultFileProperties, but with
    ''' colon-ended labels and a GotoNextRow between sections. It reads both fields, so any caller
    ''' must have set them first, for example through ResultPropertiesToExcel.
    ''' </summary>
    Friend Sub FilePropertiesToExcel(ByVal resultFileNumber As Integer, ByRef workSheet As ExcelWorkSheet)

        Dim strTmp As String
        Dim intTmp As Integer

        If Me._openedFromProject Then
            workSheet.InsertTextRow("Name:", Me._dataReader.ResultFileProjectFileName(resultFileNumber))
            workSheet.InsertTextRow("Folder:", Me._dataReader.ResultFileProjectFileFolder(resultFileNumber))
            workSheet.InsertTextRow("Size:", Me._dataReader.ResultFileSize(resultFileNumber).ToString("### ### ### ###").Trim & " bytes") ''**** Floppy => 202 163 bytes
        Else
            workSheet.InsertTextRow("Name:", Me._dataReader.ResultFileName(resultFileNumber))
            workSheet.InsertTextRow("Path:", Me._dataReader.ResultFilePath(resultFileNumber))
            ' Outside project mode the label already says "(bytes)", and the value still ends in "
            ' bytes"; the digits use the same space grouping, e.g. "1 048 576".
            workSheet.InsertTextRow("Size: (bytes)", Me._dataReader.ResultFileSize(resultFileNumber).ToString("### ### ### ###").Trim & " bytes") ''**** Floppy => 202 163 bytes
        End If
        workSheet.GotoNextRow()

        workSheet.InsertTextRow("Run Information")

        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunType)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("Type:", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.MethodFileName)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("Method:", strTmp)
        End If
        workSheet.InsertTextRow("Cycles:", Me._dataReader.NumberOfCyclesInResultFile(resultFileNumber).ToString())

        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunStart)
        If Not strTmp Is Nothing Then
            ' Uses the same invariant OLE Automation parsing as the RTF path, so malformed text
            ' throws here too.
            workSheet.InsertTextRow("Start:", Date.FromOADate(Double.Parse(strTmp, System.Globalization.NumberFormatInfo.InvariantInfo)).ToString())
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunEnd)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("End:", Date.FromOADate(Double.Parse(strTmp, System.Globalization.NumberFormatInfo.InvariantInfo)).ToString())
        Else
            workSheet.InsertTextRow("End:", "N/A")
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunStopReason)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("Reason for unexpected end of run:", strTmp)
        End If

        workSheet.GotoNextRow()
        workSheet.InsertTextRow("Instrument")

        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentType)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("Instrument Type:", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentId)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("Instrument Id:", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.IFC)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("IFC:", strTmp)
        End If

        workSheet.GotoNextRow()

        workSheet.InsertTextRow("User Information")

        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UserName)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("Run Performed By", strTmp)
        End If

        workSheet.GotoNextRow()
        workSheet.InsertTextRow("Created With Software")
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.BiaApplication)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("Name:", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.BiaVersion)
        If Not strTmp Is Nothing Then
            workSheet.InsertTextRow("Version:", strTmp)
        End If
        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleCnt)
        If Not strTmp Is Nothing Then
            intTmp = Integer.Parse(strTmp)
            ' Unlike the RTF path, every module row carries the "Module:" label, giving one row
            ' per index from 1 to the parsed count.
            For moduleInx As Integer = 1 To intTmp
                workSheet.InsertTextRow("Module:", Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleInx, moduleInx))
            Next
        End If

        strTmp = Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateCnt)
        If Not strTmp Is Nothing Then
            intTmp = Integer.Parse(strTmp)
            ' Every update row is labelled "Updates:", unlike the RTF output, where only the first
            ' update carries a label.
            If intTmp >= 1 Then
                For updateInx As Integer = 1 To intTmp
                    workSheet.InsertTextRow("Updates:", Me._dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateInx, updateInx))
                Next
            End If
        End If

        Dim chipInfo As ChipInformation = Me._dataReader.GetChipInformation(resultFileNumber)

        If Not chipInfo.Empty Then
            workSheet.GotoNextRow()
            workSheet.InsertTextRow("Chip Information")
            workSheet.InsertTextRow("Chip Id:", chipInfo.ChipId)
            workSheet.InsertTextRow("Chip Lot No:", chipInfo.ChipLotNumber)
            workSheet.InsertTextRow("Chip:", chipInfo.ChipName)
            workSheet.InsertTextRow("First Dock Date:", chipInfo.FirstDockDate.ToShortDateString)
            workSheet.InsertTextRow("Last Modification Date:", chipInfo.LastModificationDate.ToShortDateString)
            workSheet.InsertTextRow("Last Use Date:", chipInfo.LastUseDate.ToShortDateString)

            ' Each spot block is preceded by GotoNextRow, which separates it from the block before
            ' it.
            For Each spotInfo As SpotInformationItem In chipInfo.SpotInformations
                workSheet.GotoNextRow()
                workSheet.InsertTextRow("Immobilization in " & spotInfo.Name)
                workSheet.InsertTextRow("Immobilization Date:", spotInfo.ImmobilizationDate)
                workSheet.InsertTextRow("Immobilization Result:", spotInfo.ImmobilizationResultFile)
                workSheet.InsertTextRow("Capturing Molecule/Ligand:", spotInfo.LigandName)
                workSheet.InsertTextRow("Final Response [RU]:", spotInfo.LigandLevel(System.Globalization.NumberFormatInfo.CurrentInfo))
                If spotInfo.ImmobilizationComment.Trim.Length > 0 Then
                    workSheet.InsertTextRow("Comment:", spotInfo.ImmobilizationComment)
                End If
            Next spotInfo
        End If

        workSheet.GotoNextRow()
        workSheet.InsertTextRow("Notebook")

        strTmp = Me._dataReader.ResultFileNotebook(resultFileNumber)
        ' The "Notebook" heading is always written, but the text row only when the notebook is
        ' non-empty.
        If strTmp.Length > 0 Then
            workSheet.InsertTextRow(strTmp)
        End If

        ' One empty row ends the result block, so the next block's "Result n" label does not sit
        ' directly under this block's notebook.
        workSheet.InsertEmptyRows(1)

    End Sub


    ''' <summary>
    ''' Wraps the Sub overload below around a fresh generator and returns the finished RTF text;
    ''' projectItem is passed through unchanged.
    ''' </summary>
    Friend Function EvaluationFileProperties(ByVal evalFile As FileItem, ByVal environmentVariables As EnvironmentVariableCollection, ByVal opendFromProject As Boolean, Optional ByVal projectItem As ProjectItem = Nothing) As String
        Dim rtfGen As New RTFGenerator()

        EvaluationFileProperties(evalFile, environmentVariables, rtfGen, opendFromProject, projectItem)
        Return rtfGen.GetRTF()
    End Function

    ''' <summary>
    ''' Add the Evaluation File Properties to the RTFGenerator
    ''' </summary>
    ''' <param name="rtfGen">the RTFGenerator</param>
    Friend Sub EvaluationFileProperties(ByVal evalFile As FileItem, ByVal environmentVariables As EnvironmentVariableCollection, ByRef rtfGen As RTFGenerator, ByVal openFromProject As Boolean, Optional ByVal projectItem As ProjectItem = Nothing)
        ' Stores the flag in the shared field, replacing any value set by an earlier call.
        Me._openedFromProject = openFromProject
        rtfGen.AddItemHeader("Evaluation")
        ' A FileItem that is not an evaluation file gets only "Name: N/A", with no folder, path or
        ' size, but the user and software sections still follow.
        If Not evalFile.IsEvaluationFile Then
            rtfGen.AddItem("Name", "N/A")
        Else
            ' FileInfo.Length reads the size from disk when accessed and throws if the file does
            ' not exist. The evaluation file must therefore be present even in project mode, where
            ' only the size comes from it.
            Dim fileInfo As New System.IO.FileInfo(evalFile.EvaluationFileName)
            If Me._openedFromProject Then
                rtfGen.AddItem("Name", evalFile.EvaluationProjectName)
                rtfGen.AddItem("Folder", evalFile.EvaluationProjectFolder)
            Else
                rtfGen.AddItem("Name", fileInfo.Name)
                rtfGen.AddItem("Path", fileInfo.DirectoryName)
            End If
            ' Uses the same space-grouped format as the result sizes, but without a " bytes"
            ' suffix here.
            rtfGen.AddItem("Size", fileInfo.Length.ToString("### ### ### ###").Trim) ''**** Floppy => 202 163 bytes
        End If
        rtfGen.AddItemHeader("User Information")
        ' Missing values in this section are shown as "N/A", whereas the result-file sections omit
        ' them.
        If environmentVariables.Contains(EnvironmentVariableKey.UserName) Then
            rtfGen.AddItem("Performed By", environmentVariables.GetValue(EnvironmentVariableKey.UserName))
        Else
            rtfGen.AddItem("Performed By", "N/A")
        End If
        ' The current user comes from the security manager's singleton, so it names whoever is
        ' viewing now. That can differ from "Performed By", which is read from the file's stored
        ' environment.
        rtfGen.AddItem("Current User", SecurityManagement.SecurityManager.Instance.CurrentUser.FullName)
        rtfGen.AddItemHeader("Created With Software")

        If environmentVariables.Contains(EnvironmentVariableKey.Application) Then
            rtfGen.AddItem("Name", environmentVariables.GetValue(EnvironmentVariableKey.Application))
        Else
            rtfGen.AddItem("Name", "N/A")
        End If

        If environmentVariables.Contains(EnvironmentVariableKey.Version) Then
            rtfGen.AddItem("Version", environmentVariables.GetValue(EnvironmentVariableKey.Version))
        Else
            rtfGen.AddItem("Version", "N/A")
        End If

        If environmentVariables.Contains(EnvironmentVariableKey.ModuleCnt) Then
            ' The stored count is converted to Integer by the assignment. Modules are then looked
            ' up by index from 1 through that count and added without labels.
            Dim moduleCount As Integer = environmentVariables.GetValue(EnvironmentVariableKey.ModuleCnt)
            For moduleNumber As Integer = 1 To moduleCount
                rtfGen.AddItem(environmentVariables.GetValue(EnvironmentVariableKey.ModuleInx, moduleNumber))
            Next
        End If
        If environmentVariables.Contains(EnvironmentVariableKey.UpdateCnt) Then
            Dim updateCount As Integer = environmentVariables.GetValue(EnvironmentVariableKey.UpdateCnt)
            ' A flag marks the first update so only that one gets the "Updates" label; the result
            ' path gets the same effect by testing the index.
            Dim isFirstUpdate As Boolean = True
            For updateNumber As Integer = 1 To updateCount
                If isFirstUpdate Then
                    rtfGen.AddItem("Updates", environmentVariables.GetValue(EnvironmentVariableKey.UpdateInx, updateNumber))
                    isFirstUpdate = False
                Else
                    rtfGen.AddItem(environmentVariables.GetValue(EnvironmentVariableKey.UpdateInx, updateNumber))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Excel counterpart of EvaluationFileProperties. Its openFromProject parameter, which
    ''' FilePropertiesToExcel fills from evalProjectExist, chooses project or file-system naming. It
    ''' does not read or change the shared fields.
    ''' </summary>
    Friend Sub EvaluationFilePropertiesToExcel(ByVal evalFile As FileItem, _
                                               ByVal environmentVariables As EnvironmentVariableCollection, _
                                               ByVal noteBook As String, _
                                               ByVal worksheet As ExcelWorkSheet, _
                                               ByVal openFromProject As Boolean, _
                                               Optional ByVal projectItem As ProjectItem = Nothing)

        Dim evalInfo As New XmlSection("<EvalFileProperties></EvalFileProperties>")

        ' When the item is not an evaluation file, one note row is written and the method returns
        ' at once. No user, software or notebook rows then appear for the evaluation.
        If Not evalFile.IsEvaluationFile Then
            worksheet.InsertTextRow("(Not saved as an evaluation.)")
            Return
        End If

        worksheet.InsertText("Evaluation")
        worksheet.GotoNextRow()

        ' As in the RTF path, FileInfo.Length below needs the file to exist on disk.
        Dim fileInfo As New System.IO.FileInfo(evalFile.EvaluationFileName)

        If openFromProject Then
            worksheet.InsertTextRow("Name:", evalFile.EvaluationProjectName)
            worksheet.InsertTextRow("Folder:", evalFile.EvaluationProjectFolder)
        Else
            worksheet.InsertTextRow("Name:", fileInfo.Name)
            worksheet.InsertTextRow("Path:", fileInfo.DirectoryName)
        End If

        worksheet.InsertTextRow("Size: (bytes)", fileInfo.Length.ToString("### ### ### ###").Trim & " bytes") ''**** Floppy => 202 163 bytes
        worksheet.GotoNextRow()

        worksheet.InsertTextRow("User Information")

        ' Missing values are omitted here rather than shown as "N/A" as in the RTF output.
        If environmentVariables.Contains(EnvironmentVariableKey.UserName) Then
            worksheet.InsertTextRow("Performed By:", environmentVariables.GetValue(EnvironmentVariableKey.UserName))
        End If

        worksheet.InsertTextRow("Current User:", SecurityManagement.SecurityManager.Instance.CurrentUser.FullName)
        worksheet.GotoNextRow()

        worksheet.InsertTextRow("Created With Software")
        If environmentVariables.Contains(EnvironmentVariableKey.Application) Then
            worksheet.InsertTextRow("Name:", environmentVariables.GetValue(EnvironmentVariableKey.Application))
        End If

        If environmentVariables.Contains(EnvironmentVariableKey.Version) Then
            worksheet.InsertTextRow("Version:", environmentVariables.GetValue(EnvironmentVariableKey.Version))
        End If

        If environmentVariables.Contains(EnvironmentVariableKey.ModuleCnt) Then
            Dim moduleCount As Integer = environmentVariables.GetValue(EnvironmentVariableKey.ModuleCnt)
            For moduleNumber As Integer = 1 To moduleCount
                worksheet.InsertTextRow("Module:", environmentVariables.GetValue(EnvironmentVariableKey.ModuleInx, moduleNumber))
            Next
        End If

        If environmentVariables.Contains(EnvironmentVariableKey.UpdateCnt) Then
            Dim updateCount As Integer = environmentVariables.GetValue(EnvironmentVariableKey.UpdateCnt)

            ' Each update gets its own "Update:" label; a count of 0 writes no update rows.
            For updateNumber As Integer = 1 To updateCount
                worksheet.InsertTextRow("Update:", environmentVariables.GetValue(EnvironmentVariableKey.UpdateInx, updateNumber))
            Next
        End If

        worksheet.GotoNextRow()

        worksheet.InsertTextRow("Notebook")

        ' The heading stays even when the notebook text is empty; only the text row is skipped.
        If noteBook.Length > 0 Then
            worksheet.InsertTextRow(noteBook)
        End If

        ' One empty row separates the evaluation block from the result blocks that
        ' FilePropertiesToExcel writes next.
        worksheet.InsertEmptyRows(1)

    End Sub


End Class
