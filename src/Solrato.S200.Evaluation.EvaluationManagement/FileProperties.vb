' Builds property reports for the result files read through a DataReader and for an evaluation
' file, in three forms: RTF text through RTFGenerator, rows on an ExcelWorkSheet, and XmlSection
' trees. Each form has a loop over result file numbers 1 to NumberOfResultFiles that calls a
' per-file worker, so all three show the same groups in the same order. Evaluation-file properties
' come from a FileInfo on disk and an EnvironmentVariableCollection rather than from the reader.
' The field _dataReader is the state shared by all the result-file writers. The Print entry points
' replace it on every call, while the Publish entry points set it only when it is still Nothing.
Imports System.Collections.Specialized
Imports System.Globalization
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.Data.DataManagementBase
Imports Solrato.S200.SharedModules.ExportToExcel
Imports Solrato.XmlManagement

Public Class FileProperties

#Region "Private fields"
    ''' <summary>
    ''' Reader that every result-file writer in this class queries. ResultPropertiesAsXML and the
    ''' per-file workers read it without a null check, so one of the entry points that assigns it
    ''' must run first. After a Publish entry point has stored a reader, later Publish calls keep
    ''' that first reader and ignore the one they are passed. The Print entry points always
    ''' overwrite it.
    ''' </summary>
    Private _dataReader As DataReader
#End Region

#Region "Print"

    ''' <summary>
    ''' Returns one RTF document per result file, in file-number order, so index 0 of the collection
    ''' holds file 1. No "Result" header is written here, unlike the overload that takes a shared
    ''' generator. With zero result files the loop does not run and the collection comes back empty.
    ''' </summary>
    Friend Function ResultFileProperties(ByVal dataReader As DataReader) As StringCollection
        Dim rtfFileProperties As New StringCollection
        Dim rtfGen As RTFGenerator
        _dataReader = dataReader
        ' Result file numbers are 1-based throughout the reader calls in this class, so the loop
        ' runs from 1 to the count inclusive.
        For resultFileNumber As Integer = 1 To _dataReader.NumberOfResultFiles
            ' A fresh generator for each file keeps the documents separate. Reusing one generator
            ' would make each entry also contain the text of the earlier files.
            rtfGen = New RTFGenerator
            Me.ResultFileProperties(resultFileNumber, rtfGen)
            ' GetRTF is read only after the worker has written every section, so the stored string
            ' holds the complete document for that file.
            rtfFileProperties.Add(rtfGen.GetRTF)
        Next resultFileNumber
        Return rtfFileProperties
    End Function

    ''' <summary>
    ''' Appends every result file into one generator that the caller owns and may already have
    ''' filled. Nothing here finishes or extracts the RTF, so the caller calls GetRTF afterwards.
    ''' </summary>
    Public Sub ResultFileProperties(ByVal dataReader As DataReader, ByVal rtfGen As RTFGenerator)
        _dataReader = dataReader
        ' A single file gets the plain header "Result". With several files, each block is numbered
        ' ("Result 1", "Result 2", ...) so the blocks can be told apart. With zero files the Else
        ' loop runs no times and nothing is added.
        If _dataReader.NumberOfResultFiles = 1 Then
            rtfGen.AddItemHeader("Result")
            Me.ResultFileProperties(1, rtfGen)
        Else
            For resultFileNumber As Integer = 1 To _dataReader.NumberOfResultFiles
                rtfGen.AddItemHeader("Result " & resultFileNumber)
                Me.ResultFileProperties(resultFileNumber, rtfGen)
            Next resultFileNumber
        End If
    End Sub

    ''' <summary>
    ''' Per-file worker behind both Print overloads. It writes the groups Result File, Run
    ''' Information, Instrument, User Information, Created With Software, then the chip and spot
    ''' data and the notebook. Each optional environment value that comes back Nothing is simply
    ''' left out, except End, which prints "N/A". _dataReader must already be set by the caller.
    ''' </summary>
    Private Sub ResultFileProperties(ByVal resultFileNumber As Integer, ByVal rtfGen As RTFGenerator)

        rtfGen.AddItemHeader("Result File")
        rtfGen.AddItem("Name", _dataReader.ResultFileName(resultFileNumber))
        rtfGen.AddItem("Path", _dataReader.ResultFilePath(resultFileNumber))
        ' The custom format groups digits in threes with literal spaces and Trim drops the unused
        ' leading separators. For example, 1234567 formats to "1 234 567", and a size of 0 formats
        ' to an empty number before " bytes".
        rtfGen.AddItem("Size", _dataReader.ResultFileSize(resultFileNumber).ToString("### ### ### ###").Trim & " bytes")

        rtfGen.AddItemHeader("Run Information")
        Dim environmentVariableValue As String
        ' Every optional value follows the same pattern: read it by key and add a row only if the
        ' reader returned something other than Nothing.
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunTypeName)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("Type", environmentVariableValue)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.SchedulerMethod)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("Method", environmentVariableValue)
        ' The cycle count is always written, even for a run with no optional environment values.
        rtfGen.AddItem("Cycles", _dataReader.NumberOfCyclesInResultFile(resultFileNumber).ToString)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunStart)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("Start", DateTime.FromOADate(Double.Parse(environmentVariableValue, NumberFormatInfo.InvariantInfo)).ToString)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunEnd)
        ' Unlike Start, End always gets a row, so a run with no recorded end still shows "End"
        ' with "N/A".
        If Not environmentVariableValue Is Nothing Then
            rtfGen.AddItem("End", DateTime.FromOADate(Double.Parse(environmentVariableValue, NumberFormatInfo.InvariantInfo)).ToString)
        Else
            rtfGen.AddItem("End", "N/A")
        End If
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ReasonForUnexpectedEndOfRun)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("Reason for unexpected end of run", environmentVariableValue)

        rtfGen.AddItemHeader("Instrument")
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentName)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("Instrument Type", environmentVariableValue)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentNumber)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("Instrument Id", environmentVariableValue)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.IFC)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("IFC", environmentVariableValue)

        rtfGen.AddItemHeader("User Information")
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UserName)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("Run Performed By", environmentVariableValue)

        rtfGen.AddItemHeader("Created With Software")
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.Application)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("Name", environmentVariableValue)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.Version)
        If Not environmentVariableValue Is Nothing Then _
           rtfGen.AddItem("Version", environmentVariableValue)

        ' ModuleCnt holds the module count as text. CInt turns it into the loop bound and throws
        ' if it is not numeric. Entries are then read under ModuleInx with indexes 1 to count. A
        ' count of 0 adds nothing.
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleCnt)
        If Not environmentVariableValue Is Nothing Then
            Dim variableCount As Integer = CInt(environmentVariableValue)
            For variableIndex As Integer = 1 To variableCount
                ' The single-argument AddItem is used, so module rows carry no label.
                rtfGen.AddItem(_dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleInx, variableIndex))
            Next
        End If

        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateCnt)
        If Not environmentVariableValue Is Nothing Then
            Dim variableCount As Integer = CInt(environmentVariableValue)
            If variableCount >= 1 Then
                For variableIndex As Integer = 1 To variableCount
                    ' Every update row repeats the label "Updates", unlike the evaluation-file
                    ' RTF, where only the first update is labelled.
                    rtfGen.AddItem("Updates", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateInx, variableIndex))
                Next
            End If
        End If

        Dim chipInformation As ChipInformation = _dataReader.GetChipInformation(resultFileNumber)
        ' The whole chip block, including its header, is skipped when the reader reports the chip
        ' information as Empty.
        If Not chipInformation.Empty Then
            rtfGen.AddItemHeader("Chip Information")
            rtfGen.AddItem("Chip Id", chipInformation.ChipId)
            rtfGen.AddItem("Chip Lot No", chipInformation.ChipLotNumber)
            rtfGen.AddItem("Chip Name", chipInformation.ChipName)
            rtfGen.AddItem("First Dock Date", chipInformation.FirstDockDate.ToString)
            rtfGen.AddItem("Last Modification Date", chipInformation.LastModificationDate.ToString)
            rtfGen.AddItem("Last Use Date", chipInformation.LastUseDate.ToString)

            ' Each spot gets its own group headed "Immobilization in " plus the spot name, written
            ' in the order SpotInformations returns them.
            For Each spot As SpotInformationItem In chipInformation.SpotInformations
                rtfGen.AddItemHeader("Immobilization in " & spot.Name)
                rtfGen.AddItem("Immobilization Date", spot.ImmobilizationDate)
                rtfGen.AddItem("Immobilization Result", spot.ImmobilizationResultFile)
                rtfGen.AddItem("Ligand", spot.LigandName)
                If spot.LigandMolecularWeightIsDefined Then
                    ' Molecular weight is shown only when the spot says it is defined, and it is
                    ' formatted in the user's current culture, as on screen.
                    rtfGen.AddItem("Ligand MW [Da]", spot.LigandMolecularWeight.ToString(Globalization.CultureInfo.CurrentCulture))
                End If
                ' The final response is formatted with the current culture for display. The XML
                ' writer passes InvariantInfo instead.
                rtfGen.AddItem("Final Response [RU]", spot.LigandLevel(NumberFormatInfo.CurrentInfo))
                ' Trim makes a comment made only of spaces count as empty. For example, "   "
                ' gives length 0 and no Comment row.
                If spot.ImmobilizationComment.Trim.Length > 0 Then
                    rtfGen.AddItem("Comment", spot.ImmobilizationComment)
                End If
            Next
        End If

        ' The notebook is written last and always, through AddText rather than the label/value
        ' AddItem.
        rtfGen.AddText("Notebook", _dataReader.ResultFileNotebook(resultFileNumber))
    End Sub
#End Region

#Region "Publish"

    ''' <summary>
    ''' Save as Excel
    ''' </summary>
    ''' <remarks>
    ''' File properties are saved as two separate sections in Excel
    ''' Result File(s) Properties, Evaluation File Properties
    ''' </remarks>
    Friend Sub FilePropertiesToExcel(ByVal dataReader As DataReader, ByVal evalFile As FileItem, ByVal environmentVariables As EnvironmentVariableCollection, ByVal noteBook As String, ByVal workSheet As ExcelWorkSheet, ByVal publishedMode As Boolean)

        ' Only fills _dataReader when nothing is stored yet. A reader from an earlier call
        ' therefore takes precedence over this argument.
        If _dataReader Is Nothing Then _dataReader = dataReader
        workSheet.InsertTextRow("File Properties")
        workSheet.GotoNextRow()
        ' Evaluation-file rows are written before the result-file rows. Both share the worksheet's
        ' current position, so this order is the order on the sheet.
        Me.EvaluationFilePropertiesToExcel(evalFile, environmentVariables, noteBook, workSheet)
        Me.ResultPropertiesAsExcel(workSheet, publishedMode)
    End Sub

    ''' <summary>
    ''' Excel counterpart of the shared-generator RTF overload: "Result" for a single file, "Result
    ''' 1", "Result 2" and so on for several. Each header is followed by that file's rows.
    ''' </summary>
    Private Sub ResultPropertiesAsExcel(ByRef workSheet As ExcelWorkSheet, ByVal publishedMode As Boolean)

        '<File properties>
        Dim xmlSectionResultFiles As New XmlSection("<ResultFiles></ResultFiles>")
        ' For each result file
        If _dataReader.NumberOfResultFiles = 1 Then
            workSheet.InsertText("Result")
            workSheet.GotoNextRow()
            Me.FilePropertiesToExcel(1, workSheet, publishedMode)
        Else
            For resultFileNumber As Integer = 1 To _dataReader.NumberOfResultFiles
                workSheet.InsertText("Result " & resultFileNumber)
                workSheet.GotoNextRow()
                Me.FilePropertiesToExcel(resultFileNumber, workSheet, publishedMode)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Wraps each file's sections in an element whose name carries the file number. For example,
    ''' file 2 becomes &lt;ResultFile2&gt;, so the elements are siblings with distinct names under
    ''' &lt;ResultFiles&gt;. With zero files an empty &lt;ResultFiles&gt; is returned. This method
    ''' reads _dataReader without setting it, so a caller must have set it earlier.
    ''' </summary>
    Public Function ResultPropertiesAsXML(ByVal publishedMode As Boolean) As XmlSection
        Dim xmlSectionResultFiles As New XmlSection("<ResultFiles></ResultFiles>")
        For resultFileNumber As Integer = 1 To _dataReader.NumberOfResultFiles
            Dim xmlSectionResultFile As New XmlSection("<ResultFile" & resultFileNumber & "></ResultFile" & resultFileNumber & ">")
            Me.FilePropertiesToXML(resultFileNumber, publishedMode, xmlSectionResultFile)
            xmlSectionResultFiles.AddChildSection(xmlSectionResultFile)
        Next
        ResultPropertiesAsXML = xmlSectionResultFiles
    End Function

    ''' <summary>
    ''' Excel per-file worker. It writes the same groups as the RTF worker plus a "Template:" row
    ''' from BatchScheduler. In published mode it also writes three procedure rows. A GotoNextRow
    ''' after each group leaves a gap between groups.
    ''' </summary>
    Friend Sub FilePropertiesToExcel(ByVal resultFileNumber As Integer, ByRef workSheet As ExcelWorkSheet, ByVal publishedMode As Boolean)

        Dim environmentVariableValue As String

        With workSheet
            .InsertTextRow("Name:", _dataReader.ResultFileName(resultFileNumber))
            .InsertTextRow("Path:", _dataReader.ResultFilePath(resultFileNumber))
            ' The label already says bytes and the value also ends in " bytes". The number is
            ' formatted as in the RTF worker, for example "1 234 567 bytes".
            .InsertTextRow("Size: (bytes)", _dataReader.ResultFileSize(resultFileNumber).ToString("### ### ### ###").Trim & " bytes")
            .GotoNextRow()
            ' Run info Start, End, Method, Type
            .InsertTextRow("Run Information")

            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunTypeName)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("Type:", environmentVariableValue)
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.SchedulerMethod)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("Method:", environmentVariableValue)
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.BatchScheduler)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("Template:", environmentVariableValue)
            ' The three procedure rows are written whether or not the reader returns a value for
            ' each key. There is no Nothing check here, unlike the other optional rows.
            If publishedMode Then
                .InsertTextRow("Published Procedure:", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ProcedureName))
                .InsertTextRow("Published Procedure Version:", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ProcedureVersion))
                .InsertTextRow("Published Procedure File:", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ProcedureFile))
            End If
            .InsertTextRow("Cycles:", _dataReader.NumberOfCyclesInResultFile(resultFileNumber).ToString)
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunStart)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("Start:", DateTime.FromOADate(Double.Parse(environmentVariableValue, NumberFormatInfo.InvariantInfo)).ToString)
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunEnd)
            ' As in the RTF worker, End always gets a row and shows "N/A" when the run has no
            ' recorded end.
            If Not environmentVariableValue Is Nothing Then
                .InsertTextRow("End:", DateTime.FromOADate(Double.Parse(environmentVariableValue, NumberFormatInfo.InvariantInfo)).ToString)
            Else
                .InsertTextRow("End:", "N/A")
            End If
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ReasonForUnexpectedEndOfRun)
            If Not environmentVariableValue Is Nothing Then
                .InsertTextRow("Reason for unexpected end of run:", environmentVariableValue)
            End If
            .GotoNextRow()

            ' Instrument
            .InsertTextRow("Instrument")
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentName)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("Instrument Type:", environmentVariableValue)
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentNumber)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("Instrument Id:", environmentVariableValue)
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.IFC)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("IFC:", environmentVariableValue)
            .GotoNextRow()

            ' User information
            .InsertTextRow("User Information")
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UserName)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("Run Performed By", environmentVariableValue)
            .GotoNextRow()

            ' Created with software
            .InsertTextRow("Created With Software")
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.Application)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("Name:", environmentVariableValue)
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.Version)
            If Not environmentVariableValue Is Nothing Then _
               .InsertTextRow("Version:", environmentVariableValue)

            ' Each module gets its own "Module:" row, read by 1-based index up to the count parsed
            ' from ModuleCnt.
            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleCnt)
            If Not environmentVariableValue Is Nothing Then
                Dim variableCount As Integer = CInt(environmentVariableValue)
                For variableIndex As Integer = 1 To variableCount
                    .InsertTextRow("Module:", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleInx, variableIndex))
                Next
            End If

            environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateCnt)
            If Not environmentVariableValue Is Nothing Then
                Dim variableCount As Integer = CInt(environmentVariableValue)
                If variableCount >= 1 Then
                    For variableIndex As Integer = 1 To variableCount
                        ' Each update row is labelled "Updates:", mirroring the RTF worker's
                        ' repeated label.
                        .InsertTextRow("Updates:", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateInx, variableIndex))
                    Next
                End If
            End If

            Dim chipInformation As ChipInformation = _dataReader.GetChipInformation(resultFileNumber)
            If Not chipInformation.Empty Then
                ' The spacing row is written inside the chip check, so a file without chip data
                ' gets no extra blank gap before Notebook.
                .GotoNextRow()
                .InsertTextRow("Chip Information")
                .InsertTextRow("Chip Id:", chipInformation.ChipId)
                .InsertTextRow("Chip Lot No:", chipInformation.ChipLotNumber)
                .InsertTextRow("Chip Name:", chipInformation.ChipName)
                .InsertTextRow("First Dock Date:", chipInformation.FirstDockDate.ToString)
                .InsertTextRow("Last Modification Date:", chipInformation.LastModificationDate.ToString)
                .InsertTextRow("Last Use Date:", chipInformation.LastUseDate.ToString)

                For Each spot As SpotInformationItem In chipInformation.SpotInformations
                    ' A spacing row before each spot separates the spot groups from each other and
                    ' from the chip rows.
                    .GotoNextRow()
                    .InsertTextRow("Immobilization in " & spot.Name)
                    .InsertTextRow("Immobilization Date:", spot.ImmobilizationDate)
                    .InsertTextRow("Immobilization Result:", spot.ImmobilizationResultFile)
                    .InsertTextRow("Ligand:", spot.LigandName)
                    If spot.LigandMolecularWeightIsDefined Then
                        ' CurrentInfo formats with the same current culture that the RTF worker
                        ' takes from CultureInfo.CurrentCulture.
                        .InsertTextRow("Ligand MW [Da]", spot.LigandMolecularWeight.ToString(NumberFormatInfo.CurrentInfo))
                    End If
                    .InsertTextRow("Final Response [RU]:", spot.LigandLevel(NumberFormatInfo.CurrentInfo))
                    If spot.ImmobilizationComment.Trim.Length > 0 Then
                        .InsertTextRow("Comment:", spot.ImmobilizationComment)
                    End If
                Next
            End If

            '<Notebook>
            .GotoNextRow()
            ' The Notebook header is always written. The text row follows only when the notebook
            ' is not empty.
            .InsertTextRow("Notebook")
            Dim noteBook As String = _dataReader.ResultFileNotebook(resultFileNumber)
            ' .Length is read directly, so ResultFileNotebook must return a string, not Nothing.
            If noteBook.Length > 0 Then
                .InsertTextRow(noteBook)
            End If
            ' One empty row closes the file's block before the next "Result N" header.
            .InsertEmptyRows(1)
        End With

    End Sub

    ''' <summary>
    ''' XML per-file worker. It appends sibling sections to the caller's section in this order:
    ''' ResultFile, RunInformation, Instrument, UserInformation, CreatedWithSoftware, an optional
    ''' ChipInformation, one Immobilization per spot, and an optional Notebook node. Unlike the RTF
    ''' and Excel writers, it leaves out the reason for an unexpected end and drops End entirely
    ''' when the run has no end value.
    ''' </summary>
    Friend Sub FilePropertiesToXML(ByVal resultFileNumber As Integer, ByVal publishedMode As Boolean, ByRef section As XmlSection)

        Dim environmentVariableValue As String
        Dim variableCount As Integer

        ' This inner element is named plain ResultFile. The numbered wrapper such as <ResultFile2>
        ' is the section passed in by ResultPropertiesAsXML.
        Dim xmlSectionFileProperties As New XmlSection("<ResultFile></ResultFile>")
        xmlSectionFileProperties.AddChildNode("Name", _dataReader.ResultFileName(resultFileNumber), XmlSectionValueNodeType.Text)
        xmlSectionFileProperties.AddChildNode("Path", _dataReader.ResultFilePath(resultFileNumber), XmlSectionValueNodeType.Text)
        xmlSectionFileProperties.AddChildNode("Size", _dataReader.ResultFileSize(resultFileNumber).ToString("### ### ### ###").Trim & " bytes", XmlSectionValueNodeType.Text)
        section.AddChildSection(xmlSectionFileProperties)

        Dim xmlSectionRunInfo As New XmlSection("<RunInformation></RunInformation>")
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunTypeName)
        If Not environmentVariableValue Is Nothing Then _
           xmlSectionRunInfo.AddChildNode("Type", environmentVariableValue, XmlSectionValueNodeType.Text)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.SchedulerMethod)
        If Not environmentVariableValue Is Nothing Then _
           xmlSectionRunInfo.AddChildNode("Method", environmentVariableValue, XmlSectionValueNodeType.Text)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.BatchScheduler)
        If Not environmentVariableValue Is Nothing Then _
           xmlSectionRunInfo.AddChildNode("Template", environmentVariableValue, XmlSectionValueNodeType.Text)
        ' In published mode the procedure values are added with no Nothing check, matching the
        ' Excel worker.
        If publishedMode Then
            xmlSectionRunInfo.AddChildNode("PublishedProcedure", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ProcedureName), XmlSectionValueNodeType.Text)
            xmlSectionRunInfo.AddChildNode("PublishedProcedureVersion", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ProcedureVersion), XmlSectionValueNodeType.Text)
            xmlSectionRunInfo.AddChildNode("PublishedProcedureFile", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ProcedureFile), XmlSectionValueNodeType.Text)
        End If
        xmlSectionRunInfo.AddChildNode("Cycles", _dataReader.NumberOfCyclesInResultFile(resultFileNumber).ToString, XmlSectionValueNodeType.Text)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunStart)
        If Not environmentVariableValue Is Nothing Then _
           xmlSectionRunInfo.AddChildNode("Start", DateTime.FromOADate(Double.Parse(environmentVariableValue, NumberFormatInfo.InvariantInfo)).ToString, XmlSectionValueNodeType.Text)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.RunEnd)
        ' With no recorded end, no End node is written at all; there is no "N/A" placeholder in
        ' XML.
        If Not environmentVariableValue Is Nothing Then _
           xmlSectionRunInfo.AddChildNode("End", DateTime.FromOADate(Double.Parse(environmentVariableValue, NumberFormatInfo.InvariantInfo)).ToString, XmlSectionValueNodeType.Text)
        section.AddChildSection(xmlSectionRunInfo)

        ' Instrument
        Dim xmlSectionInstrument As New XmlSection("<Instrument></Instrument>")
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentName)
        If Not environmentVariableValue Is Nothing Then _
            xmlSectionInstrument.AddChildNode("InstrumentType", environmentVariableValue, XmlSectionValueNodeType.Text)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.InstrumentNumber)
        If Not environmentVariableValue Is Nothing Then _
            xmlSectionInstrument.AddChildNode("InstrumentId", environmentVariableValue, XmlSectionValueNodeType.Text)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.IFC)
        If Not environmentVariableValue Is Nothing Then _
            xmlSectionInstrument.AddChildNode("IFC", environmentVariableValue, XmlSectionValueNodeType.Text)
        section.AddChildSection(xmlSectionInstrument)

        ' User information
        Dim xmlSectionUser As New XmlSection("<UserInformation></UserInformation>")
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UserName)
        If Not environmentVariableValue Is Nothing Then _
           xmlSectionUser.AddChildNode("RunPerformedBy", environmentVariableValue, XmlSectionValueNodeType.Text)
        section.AddChildSection(xmlSectionUser)

        ' Created with software
        Dim xmlSectionCreatedWith As New XmlSection("<CreatedWithSoftware></CreatedWithSoftware>")
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.Application)
        If Not environmentVariableValue Is Nothing Then _
            xmlSectionCreatedWith.AddChildNode("Name", environmentVariableValue, XmlSectionValueNodeType.Text)
        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.Version)
        If Not environmentVariableValue Is Nothing Then _
            xmlSectionCreatedWith.AddChildNode("Version", environmentVariableValue, XmlSectionValueNodeType.Text)

        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleCnt)
        If Not environmentVariableValue Is Nothing Then
            ' A <Modules> section is built only when the count key exists. A count of 0 still adds
            ' an empty <Modules> to CreatedWithSoftware.
            Dim xmlSectionModules As New XmlSection("<Modules></Modules>")
            variableCount = CInt(environmentVariableValue)
            For variableIndex As Integer = 1 To variableCount
                xmlSectionModules.AddChildNode("Module", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.ModuleInx, variableIndex), XmlSectionValueNodeType.Text)
            Next
            xmlSectionCreatedWith.AddChildSection(xmlSectionModules)
        End If

        environmentVariableValue = _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateCnt)
        If Not environmentVariableValue Is Nothing Then
            ' <Updates> is attached whenever the UpdateCnt key exists, even when the count is 0 or
            ' less and no <Update> children are added.
            Dim xmlSectionUpdates As New XmlSection("<Updates></Updates>")
            variableCount = CInt(environmentVariableValue)
            If variableCount >= 1 Then
                For variableIndex As Integer = 1 To variableCount
                    xmlSectionUpdates.AddChildNode("Update", _dataReader.GetEnvironmentVariableValue(resultFileNumber, EnvironmentVariableKeys.UpdateInx, variableIndex), XmlSectionValueNodeType.Text)
                Next
            End If
            xmlSectionCreatedWith.AddChildSection(xmlSectionUpdates)
        End If
        section.AddChildSection(xmlSectionCreatedWith)

        Dim chipInformation As ChipInformation = _dataReader.GetChipInformation(resultFileNumber)
        If Not chipInformation.Empty Then
            ' Chip fields are written in the same order as in the other two forms, with the dates
            ' as the default DateTime text.
            Dim xmlSectionChipInformation As New XmlSection("<ChipInformation></ChipInformation>")
            xmlSectionChipInformation.AddChildNode("ChipId", chipInformation.ChipId, XmlSectionValueNodeType.Text)
            xmlSectionChipInformation.AddChildNode("ChipLotNo", chipInformation.ChipLotNumber, XmlSectionValueNodeType.Text)
            xmlSectionChipInformation.AddChildNode("ChipName", chipInformation.ChipName, XmlSectionValueNodeType.Text)
            xmlSectionChipInformation.AddChildNode("FirstDockDate", chipInformation.FirstDockDate.ToString, XmlSectionValueNodeType.Text)
            xmlSectionChipInformation.AddChildNode("LastModificationDate", chipInformation.LastModificationDate.ToString, XmlSectionValueNodeType.Text)
            xmlSectionChipInformation.AddChildNode("LastUseDate", chipInformation.LastUseDate.ToString, XmlSectionValueNodeType.Text)
            section.AddChildSection(xmlSectionChipInformation)

            ' Each spot becomes its own <Immobilization> section beside ChipInformation, not
            ' inside it. The spot name is stored under FlowCell.
            For Each spot As SpotInformationItem In chipInformation.SpotInformations
                Dim xmlSectionImmobilizationInformation As New XmlSection("<Immobilization></Immobilization>")
                xmlSectionImmobilizationInformation.AddChildNode("FlowCell", spot.Name, XmlSectionValueNodeType.Text)
                xmlSectionImmobilizationInformation.AddChildNode("ImmobilizationDate", spot.ImmobilizationDate, XmlSectionValueNodeType.Text)
                xmlSectionImmobilizationInformation.AddChildNode("ImmobilizationResultFile", spot.ImmobilizationResultFile, XmlSectionValueNodeType.Text)
                xmlSectionImmobilizationInformation.AddChildNode("Ligand", spot.LigandName, XmlSectionValueNodeType.Text)
                If spot.LigandMolecularWeightIsDefined Then
                    ' Molecular weight uses the two-argument AddChildNode overload, with no node
                    ' type, unlike the other nodes here.
                    xmlSectionImmobilizationInformation.AddChildNode("LigandMolecularWeight", spot.LigandMolecularWeight)
                End If
                ' InvariantInfo keeps the number in XML independent of the user's culture, while
                ' the RTF and Excel forms use the current culture.
                xmlSectionImmobilizationInformation.AddChildNode("FinalResponse", spot.LigandLevel(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Text)
                section.AddChildSection(xmlSectionImmobilizationInformation)
            Next
        End If

        '<Notebook>
        environmentVariableValue = _dataReader.ResultFileNotebook(resultFileNumber)
        ' An empty notebook adds no node. The text is stored as PlainText rather than Text, the
        ' type used by every other node in this worker.
        If environmentVariableValue.Length > 0 Then
            section.AddChildNode("Notebook", environmentVariableValue, XmlSectionValueNodeType.PlainText)
        End If
    End Sub

    ''' <summary>
    ''' Builds &lt;FileProperties&gt; with &lt;EvalFileProperties&gt; first and &lt;ResultFiles&gt;
    ''' second. _dataReader must be set before ResultPropertiesAsXML runs, so the fallback
    ''' assignment comes first, under the same only-if-Nothing rule as the Excel entry point.
    ''' </summary>
    Friend Function FilePropertiesToXML(ByVal dataReader As DataReader, ByVal publishedMode As Boolean, ByVal evalFile As FileItem, ByVal environmentVariables As EnvironmentVariableCollection, ByVal noteBook As String) As XmlSection

        If _dataReader Is Nothing Then _dataReader = dataReader
        Dim xmlSectionFileProperties As New XmlSection("<FileProperties></FileProperties>")
        xmlSectionFileProperties.AddChildSection(Me.EvaluationFilePropertiesToXML(evalFile, environmentVariables, noteBook))
        xmlSectionFileProperties.AddChildSection(Me.ResultPropertiesAsXML(publishedMode))
        FilePropertiesToXML = xmlSectionFileProperties
    End Function
#End Region

#Region "Evaluation Properties"

    ''' <summary>
    ''' Creates a system property area for an evaluation file
    ''' </summary>
    ''' <returns>The system properties for the evaluation file</returns>
    Friend Function EvaluationFileProperties(ByVal evalFile As FileItem, ByVal environmentVariables As EnvironmentVariableCollection) As String
        ' A private generator gives a self-contained RTF string for the evaluation file alone.
        Dim rtfGen As New RTFGenerator
        Me.EvaluationFileProperties(evalFile, environmentVariables, rtfGen)
        Return rtfGen.GetRTF
    End Function

    ''' <summary>
    ''' RTF evaluation-file writer. Every missing value is shown as "N/A" rather than left out, so
    ''' the labelled rows stay in place from one file to the next. It only adds to rtfGen and does
    ''' not finish it.
    ''' </summary>
    Friend Sub EvaluationFileProperties(ByVal evalFile As FileItem, ByVal environmentVariables As EnvironmentVariableCollection, ByRef rtfGen As RTFGenerator)
        rtfGen.AddItemHeader("Evaluation File")
        ' When the item is not an evaluation file, only a "Name: N/A" row is written, and Path and
        ' Size are omitted.
        If Not evalFile.IsEvaluationFile Then
            rtfGen.AddItem("Name", "N/A")
        Else
            ' Add Name, Path and Size
            Dim fileInfo As New System.IO.FileInfo(evalFile.EvaluationFileName)
            rtfGen.AddItem("Name", fileInfo.Name)
            rtfGen.AddItem("Path", fileInfo.DirectoryName)
            ' This is the only size value in the class written without " bytes". For example, 2048
            ' becomes "2 048".
            rtfGen.AddItem("Size", fileInfo.Length.ToString("### ### ### ###").Trim)
        End If

        ' Add User information
        rtfGen.AddItemHeader("User Information")
        If environmentVariables.Contains(EnvironmentVariableKey.UserName) Then
            rtfGen.AddItem("Performed By", environmentVariables.GetValue(EnvironmentVariableKey.UserName))
        Else
            rtfGen.AddItem("Performed By", "N/A")
        End If
        ' Environment.UserName is the account running this process at report time. It can differ
        ' from "Performed By", which comes from the stored variables.
        rtfGen.AddItem("Current User", Environment.UserName)

        ' Add Created with software, Name and Version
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

        ' Module rows are unlabelled, as in the result-file RTF. The count is parsed with CInt and
        ' the modules are read by 1-based index.
        If environmentVariables.Contains(EnvironmentVariableKey.ModuleCnt) Then
            Dim variableCount As Integer = CInt(environmentVariables.GetValue(EnvironmentVariableKey.ModuleCnt))
            For variableIndex As Integer = 1 To variableCount
                rtfGen.AddItem(environmentVariables.GetValue(EnvironmentVariableKey.ModuleInx, variableIndex))
            Next
        End If

        If environmentVariables.Contains(EnvironmentVariableKey.UpdateCnt) Then
            Dim variableCount As Integer = CInt(environmentVariables.GetValue(EnvironmentVariableKey.UpdateCnt))
            ' Only the first update carries the "Updates" label, so the list reads as one labelled
            ' group. For example, with a count of 3 the first row is labelled and the next two are
            ' not.
            Dim firstUpdate As Boolean = True
            For variableIndex As Integer = 1 To variableCount
                If firstUpdate Then
                    rtfGen.AddItem("Updates", environmentVariables.GetValue(EnvironmentVariableKey.UpdateInx, variableIndex))
                    firstUpdate = False
                Else
                    rtfGen.AddItem(environmentVariables.GetValue(EnvironmentVariableKey.UpdateInx, variableIndex))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Excel evaluation-file writer. Unlike the RTF form, it skips missing values instead of
    ''' writing "N/A". It finishes with a notebook block and one empty row.
    ''' </summary>
    Friend Sub EvaluationFilePropertiesToExcel(ByVal evalFile As FileItem, ByVal environmentVariables As EnvironmentVariableCollection, ByVal noteBook As String, ByVal worksheet As ExcelWorkSheet)

        ' For each eval file
        Dim xmlSectionEvaluationFileProperties As New XmlSection("<EvalFileProperties></EvalFileProperties>")

        ' <Evaluation file>
        If Not evalFile.IsEvaluationFile Then
            worksheet.InsertTextRow("(Not saved as an evaluation.)")
            Exit Sub
        End If

        worksheet.InsertText("Evaluation File")
        worksheet.GotoNextRow()

        ' Name and Path
        Dim info As New System.IO.FileInfo(evalFile.EvaluationFileName)
        worksheet.InsertTextRow("Name:", info.Name)
        worksheet.InsertTextRow("Path:", info.DirectoryName)
        ' Same grouped format as for result files: a 1234567-byte file shows "1 234 567 bytes".
        worksheet.InsertTextRow("Size: (bytes)", info.Length.ToString("### ### ### ###").Trim & " bytes")
        worksheet.GotoNextRow()

        ' <User information>
        worksheet.InsertTextRow("User Information")
        If environmentVariables.Contains(EnvironmentVariableKey.UserName) Then
            worksheet.InsertTextRow("Performed By:", environmentVariables.GetValue(EnvironmentVariableKey.UserName))
        End If
        ' The current user row is written always, even when no "Performed By" value is stored.
        worksheet.InsertTextRow("Current User:", Environment.UserName)
        worksheet.GotoNextRow()

        ' <Created with software>
        worksheet.InsertTextRow("Created With Software")
        If environmentVariables.Contains(EnvironmentVariableKey.Application) Then
            worksheet.InsertTextRow("Name:", environmentVariables.GetValue(EnvironmentVariableKey.Application))
        End If
        If environmentVariables.Contains(EnvironmentVariableKey.Version) Then
            worksheet.InsertTextRow("Version:", environmentVariables.GetValue(EnvironmentVariableKey.Version))
        End If

        ' Now add all the ModuleInx's we find in the Evaluation file for the application working with.
        If environmentVariables.Contains(EnvironmentVariableKey.ModuleCnt) Then
            Dim variableCount As Integer = CInt(environmentVariables.GetValue(EnvironmentVariableKey.ModuleCnt))
            For variableIndex As Integer = 1 To variableCount
                worksheet.InsertTextRow("Module:", environmentVariables.GetValue(EnvironmentVariableKey.ModuleInx, variableIndex))
            Next
        End If


        ' Each update gets its own row labelled "Update:", singular, whereas the result-file rows
        ' say "Updates:".
        If environmentVariables.Contains(EnvironmentVariableKey.UpdateCnt) Then
            Dim variableCount As Integer = CInt(environmentVariables.GetValue(EnvironmentVariableKey.UpdateCnt))
            For variableIndex As Integer = 1 To variableCount
                worksheet.InsertTextRow("Update:", environmentVariables.GetValue(EnvironmentVariableKey.UpdateInx, variableIndex))
            Next
        End If

        '<Notebook>
        worksheet.GotoNextRow()
        worksheet.InsertTextRow("Notebook")
        ' .Length is read directly, so the caller must pass a string, not Nothing.
        If noteBook.Length > 0 Then
            worksheet.InsertTextRow(noteBook)
        End If
        worksheet.InsertEmptyRows(1)

    End Sub

    ''' <summary>
    ''' XML evaluation-file writer. It always returns &lt;EvalFileProperties&gt; holding
    ''' EvaluationFile, UserInformation, CreatedWithSoftware and a Notebook node, in that order.
    ''' </summary>
    Friend Function EvaluationFilePropertiesToXML(ByVal evalFile As FileItem, ByVal environmentVariables As EnvironmentVariableCollection, ByVal noteBook As String) As XmlSection

        Dim info As System.IO.FileInfo
        Dim xmlSectionEvaluationFileProperties As New XmlSection("<EvalFileProperties></EvalFileProperties>")

        ' <Evaluation file>
        Dim xmlSectionEvaluationFile As New XmlSection("<EvaluationFile></EvaluationFile>")
        ' When the item is not an evaluation file, <EvaluationFile> is still added, but empty.
        If evalFile.IsEvaluationFile Then
            info = New System.IO.FileInfo(evalFile.EvaluationFileName)
            xmlSectionEvaluationFile.AddChildNode("Name", info.Name, XmlSectionValueNodeType.Text)
            xmlSectionEvaluationFile.AddChildNode("Path", info.DirectoryName, XmlSectionValueNodeType.Text)
            ' The size is the raw byte count, with no grouping and no unit. For example, 1234567
            ' becomes "1234567", unlike the spaced text in the other forms.
            xmlSectionEvaluationFile.AddChildNode("Size", info.Length.ToString, XmlSectionValueNodeType.Text)
        End If
        xmlSectionEvaluationFileProperties.AddChildSection(xmlSectionEvaluationFile)

        ' <User information>
        Dim xmlSectionUserInformation As New XmlSection("<UserInformation></UserInformation>")
        If environmentVariables.Contains(EnvironmentVariableKey.UserName) Then
            xmlSectionUserInformation.AddChildNode("PerformedBy", environmentVariables.GetValue(EnvironmentVariableKey.UserName), XmlSectionValueNodeType.Text)
        End If
        ' CurrentUser is always written. PerformedBy is written only when the variable exists.
        xmlSectionUserInformation.AddChildNode("CurrentUser", Environment.UserName, XmlSectionValueNodeType.Text)
        xmlSectionEvaluationFileProperties.AddChildSection(xmlSectionUserInformation)

        ' <Created with software>
        Dim xmlSectionCreatedWithSoftware As New XmlSection("<CreatedWithSoftware></CreatedWithSoftware>")
        If environmentVariables.Contains(EnvironmentVariableKey.Application) Then
            xmlSectionCreatedWithSoftware.AddChildNode("Name", environmentVariables.GetValue(EnvironmentVariableKey.Application), XmlSectionValueNodeType.Text)
        End If
        If environmentVariables.Contains(EnvironmentVariableKey.Version) Then
            xmlSectionCreatedWithSoftware.AddChildNode("Version", environmentVariables.GetValue(EnvironmentVariableKey.Version), XmlSectionValueNodeType.Text)
        End If

        ' <Modules> is built only when the count key exists. Entries are read by 1-based index up
        ' to the parsed count.
        If environmentVariables.Contains(EnvironmentVariableKey.ModuleCnt) Then
            Dim xmlSectionModules As New XmlSection("<Modules></Modules>")
            Dim variableCount As Integer = CInt(environmentVariables.GetValue(EnvironmentVariableKey.ModuleCnt))
            For variableIndex As Integer = 1 To variableCount
                xmlSectionModules.AddChildNode("Module", environmentVariables.GetValue(EnvironmentVariableKey.ModuleInx, variableIndex), XmlSectionValueNodeType.Text)
            Next
            xmlSectionCreatedWithSoftware.AddChildSection(xmlSectionModules)
        End If

        If environmentVariables.Contains(EnvironmentVariableKey.UpdateCnt) Then
            Dim variableCount As Integer = CInt(environmentVariables.GetValue(EnvironmentVariableKey.UpdateCnt))
            ' <Updates> is attached whenever the count key exists, so a count of 0 yields an empty
            ' element.
            Dim xmlSectionUpdates As New XmlSection("<Updates></Updates>")
            For variableIndex As Integer = 1 To variableCount
                xmlSectionUpdates.AddChildNode("Update", environmentVariables.GetValue(EnvironmentVariableKey.UpdateInx, variableIndex), XmlSectionValueNodeType.Text)
            Next
            xmlSectionCreatedWithSoftware.AddChildSection(xmlSectionUpdates)
        End If
        xmlSectionEvaluationFileProperties.AddChildSection(xmlSectionCreatedWithSoftware)

        '<Notebook>
        xmlSectionEvaluationFileProperties.AddChildNode("Notebook", noteBook, XmlSectionValueNodeType.PlainText)

        Return xmlSectionEvaluationFileProperties
    End Function
#End Region


End Class
