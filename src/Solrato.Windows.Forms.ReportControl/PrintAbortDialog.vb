' Runs a modal progress dialog that renders every report section to preview files through the
' ListLabel engine, then either hands the merged preview to the caller or prints it. StartPrinting
' stores its inputs, starts a short timer and shows the dialog. The timer's tick does the work in
' two passes over all sections: the first raises PrepareReportSection and measures the page count,
' and the second renders again with that count as the total. The cancel button sets the abort
' flag, which each stage checks, and the engine is disposed when StartPrinting ends, so an
' instance serves one run.
Imports System.IO
Imports System.Windows.Forms
Imports System.Text

Partial Friend Class PrintAbortDialog
#Region "PrintAbortDialog vars"
  Private _printerName As String
  Private _reportConfiguration As ReportConfiguration
  Private _printToPreview As Boolean
  Private _previewFile As PreviewFile
  Private _reportSections As ReportSectionItemCollection
  ''' <summary>
  ''' WithEvents lets _ll_DefinePrintOptions handle the engine's event; the engine is created in the
  ''' constructor and set to Nothing in StartPrinting's Finally.
  ''' </summary>
  Private WithEvents _ll As combit.ListLabel14.ListLabel
#End Region

#Region "PrintAbortDialog Events"
  ''' <summary>
  ''' Raised only during the first pass for each section, after the printer is stored in the layout
  ''' and before any variables are defined.
  ''' </summary>
  Friend Event PrepareReportSection(ByVal sender As Object, ByVal e As PrepareReportSectionEventArgs)
#End Region

#Region "PrintAbortDialog Init"
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    Try
      _ll = New combit.ListLabel14.ListLabel(combit.ListLabel14.LlLanguage.ll_Language_English, True)
      _ll.LicensingInfo = "YOUR_LICENSING_INFO"
    Catch ex As Exception
      ' Wraps any engine creation failure as FailedToLoadLL so callers get a report management
      ' error.
      Throw New ReportManagementException(ReportManagementExceptionType.FailedToLoadLL, ex)
    End Try
  End Sub
#End Region

#Region "PrintAbortDialog Sync Dialog, Events and control"
  ''' <summary>
  ''' Returns Abort on cancel or failure. On OK with printToPreview, previewFile receives the
  ''' finished preview, and disposing it deletes its files; otherwise the preview has been printed
  ''' and is deleted here.
  ''' </summary>
  Friend Function StartPrinting(ByVal parent As Form, _
    ByVal printerName As String, _
    ByVal report As ReportConfiguration, _
    ByVal printToPreview As Boolean, _
    ByRef previewFile As PreviewFile) As DialogResult

    Try
      _printerName = printerName
      _reportConfiguration = report
      _reportSections = report.ReportSections
      _printToPreview = printToPreview

      _progressBar.Minimum = 0
      _progressBar.Maximum = 100
      SetPrintingProgress("Initializing...", 0)

      ' A cancel raised before the dialog opens skips the whole run.
      If abort Then
        Return DialogResult.Abort
      End If
      Me.StartPosition = FormStartPosition.CenterScreen
      ' The timer defers rendering until ShowDialog has shown the dialog.
      _startPrintingTimer.Interval = 50
      _startPrintingTimer.Start()

      ' Blocks until the tick handler sets DialogResult, which closes the modal dialog.
      ShowDialog(parent)

      ' OK is set only at the end of a complete tick run, so any other result means a cancel or a
      ' failure.
      If abort OrElse Me.DialogResult <> DialogResult.OK Then
        Return DialogResult.Abort
      End If

      If _printToPreview Then
        previewFile = _previewFile
        ' Closes the engine's preview before handing it over; clearing the field leaves it owned
        ' by the caller.
        previewFile.ReadyGenerating()
        _previewFile = Nothing
      Else
        ' If the printout to the printer was succesfull, dispose 
        ' of the preview file as it is no longer needed
        _previewFile.Dispose()
        _previewFile = Nothing
      End If
    Finally
      _ll.Dispose()
      _ll = Nothing
    End Try

    Return Me.DialogResult
  End Function

  Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
    Try
      ' Only raises the flag; running stages stop at their next check, and the tick handler's
      ' Finally turns the result into Abort.
      abort = True
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

  Private Sub SetPrintingProgress(ByVal message As String, ByVal percentage As Integer)
    Try
      ' Clamping keeps ProgressBar.Value inside 0 to 100, which it requires, so any computed value
      ' is accepted; 140 becomes 100.
      percentage = Math.Min(100, percentage)
      percentage = Math.Max(0, percentage)

      _progressBar.Value = percentage
      _messageLabel.Text = message
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.LogException(ex)
    End Try
  End Sub

  Private Sub _startPrintingTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _startPrintingTimer.Tick
    ' Stopping first makes the tick fire once per dialog.
    _startPrintingTimer.Stop()

    Dim startPage As Integer = 0
    Dim renderedSections As Integer = 1
    ' The first pass renders with this total; the second pass replaces it with the page count the
    ' first pass produced.
    Dim totalNumberOfPages As Integer = 100

    Try
      For repeat As Integer = 1 To 2
        If repeat = 2 Then
          ' No preview after the first pass, as with an empty section list, ends the run; the
          ' Finally then sets Abort.
          If _previewFile Is Nothing Then
            Return
          End If
          totalNumberOfPages = _previewFile.PageCount
          ' The first pass's preview is deleted and all sections are rendered again, so page
          ' numbering restarts at 1.
          _previewFile.Dispose()
          _previewFile = Nothing
        End If

        For Each reportSection As ReportSectionItem In _reportSections
          If _previewFile Is Nothing Then
            startPage = 1
          Else
            startPage = _previewFile.PageCount + 1 ' 1 indexed PageCount but 0 indexed start
          End If

          ' renderedSections keeps counting across both passes. With 4 sections, the first pass
          ' shows 18, 35, 52 and 70, and the second pass shows 88 and then 105, clamped to 100.
          SetPrintingProgress("Preparing sections...", CType(70 * renderedSections / _reportSections.Count, Integer))
          ' Since we're not printing all the data
          ' in an autoreling we need to feed back page numbers ourself.

          If abort Then
            Return
          End If

          ' repeat = 1 makes PrintReportSection raise PrepareReportSection only during the first
          ' pass.
          PrintReportSection(reportSection, _reportConfiguration.ReportLayoutName, repeat = 1, startPage, totalNumberOfPages)

          If abort Then
            Return
          End If

          renderedSections += 1
        Next
      Next

      If abort Then
        Return
      End If

      If Not _printToPreview Then
        SetPrintingProgress("Printing...", 75)
        Dim previewPrinter As New PreviewPrinter(_previewFile)
        ' Prints the pages of the merged preview to the chosen printer; StartPrinting deletes the
        ' preview afterwards.
        previewPrinter.Print()
      End If

      Me.DialogResult = DialogResult.OK
    Catch ex As Exception
      ' Catch all, which is ok, but log the 
      ' unexpected exception by sending it to the 
      ' application via the exception manager
      ' (i.e.it gets logged where ever the 
      ' application wants it logged.
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
      Me.DialogResult = DialogResult.Abort
    Finally
      ' An early Return leaves DialogResult at None, which would keep the dialog open; forcing
      ' Abort closes it.
      If Me.DialogResult = DialogResult.None Then
        Me.DialogResult = DialogResult.Abort
      End If
    End Try
  End Sub

  ''' <summary>
  ''' pageNumberOffset and totalNumberOfPages reach the layout as the variables PageNumberOffset and
  ''' TotalNumberOfPages.
  ''' </summary>
  Friend Sub PrintReportSection( _
    ByVal reportSection As ReportSectionItem, _
    ByVal reportLayoutName As String, _
    ByVal prepareReportSection As Boolean, _
    ByVal pageNumberOffset As Integer, _
    ByVal totalNumberOfPages As Integer)

    ' Spit out section layout file
    reportSection.ReportSectionLayout = Global.Solrato.Windows.Forms.ReportControl.ReportData.DataManager.Instance.GetReportSectionLayout(reportSection.ReportSectionName, reportLayoutName)

    ' A big fat hack until combit fixes the relative path issue
    Dim tempLstFileName As String
    Dim tempLlFileName As String

    Do
      tempLstFileName = GetTempFileName("lst")
      ' The section's output is read from the .ll file with the .lst file's base name, for example
      ' 1A3F.lst and 1A3F.ll. When that .ll file already exists, the new .lst is deleted and
      ' another name is tried.
      tempLlFileName = tempLstFileName.Substring(0, tempLstFileName.LastIndexOf(".lst")) & ".ll"
      If File.Exists(tempLlFileName) Then
        File.Delete(tempLstFileName)
      End If
    Loop While File.Exists(tempLlFileName)

    ' The layout must be on disk before its orientation is read and the printer is stored in it.
    reportSection.ReportSectionLayout.WriteLayoutToFile(tempLstFileName)
    Dim printStarted As Boolean = False

    Try
      _ll.MultipleTableLines = True
      _ll.NoNoTableCheck = True

      _ll.Core.LlSetOption(combit.ListLabel14.LlOption.ll_Option_OnlyOneTable, 0)
      _ll.NoParameterCheck = False

      ' Set printer
      Dim printerSettings As New Printing.PrinterSettings()
      printerSettings.PrinterName = Me._printerName

      ' An unknown printer name fails here with a typed exception before any engine work starts.
      If Not printerSettings.IsValid Then
        Throw New PrepareReportException(PrepareReportExceptionType.InvalidPrinterSelection)
      End If

      ' Find the first A4 paper size
      Dim pageSettings As Printing.PageSettings = printerSettings.DefaultPageSettings
      ' If the printer lists no A4 size, its default paper size stays in use.
      For Each paperSize As Printing.PaperSize In printerSettings.PaperSizes
        If paperSize.Kind = Printing.PaperKind.A4 Then
          pageSettings.PaperSize = paperSize
          Exit For
        End If
      Next

      ' Get page settings from LL project file so we can have the correct 
      ' page to print out, this to set the correct size of the ReportSection
      pageSettings.Landscape = [Global].GetPageOrientationFromLstFile(tempLstFileName) = combit.ListLabel14.LlOrientation.ll_Orientation_Landscape
      ' Mono has no GetHdevmode, but there DefaultPageSettings is one object that already holds
      ' the settings above.
      Try
        ' GetHdevmode builds a device mode block from pageSettings and SetHdevmode copies it into
        ' printerSettings, after which the block is freed.
        Dim hDevMode As IntPtr = printerSettings.GetHdevmode(pageSettings)
        printerSettings.SetHdevmode(hDevMode)
        Runtime.InteropServices.Marshal.FreeHGlobal(hDevMode)
      Catch ex As NotImplementedException
      End Try

      ' Stores the adjusted printer and paper in the .lst file, so the preview is laid out for
      ' them.
      _ll.Core.LlSetPrinterInPrinterFile(combit.ListLabel14.LlProject.ll_Project_List, tempLstFileName, printerSettings)

      If prepareReportSection Then
        Dim args As PrepareReportSectionEventArgs = New PrepareReportSectionEventArgs(reportSection, _ll, _printerName)

        RaiseEvent PrepareReportSection(Me, args)
        ' The event args are disposed right after the event, so handlers must not keep them.
        args.Dispose()
        args = Nothing
      End If

      If abort Then
        Return
      End If

      ' Variables and fields are defined with True before LlPrintStart and again with False after
      ' it; both rounds add the two page variables.
      reportSection.DefineVariables(_ll, True)
      _ll.Variables.Add("PageNumberOffset", pageNumberOffset.ToString())
      _ll.Variables.Add("TotalNumberOfPages", totalNumberOfPages.ToString())

      [Global].log.Debug("    - Define fields")
      For Each t As VariableItem In reportSection.ReportSectionParameters.ColumnVariables
        t.DefineField(_ll, True)
      Next

      If abort Then
        Return
      End If

      _ll.Core.LlPrintStart(combit.ListLabel14.LlProject.ll_Project_List, tempLstFileName, combit.ListLabel14.LlPrintMode.ll_Mode_Preview)
      printStarted = True
      _ll.IncrementalPreview = False

      reportSection.DefineVariables(_ll, False)
      _ll.Variables.Add("PageNumberOffset", pageNumberOffset.ToString())
      _ll.Variables.Add("TotalNumberOfPages", totalNumberOfPages.ToString())

      While _ll.Core.LlPrint = -998
      End While

      ' See if we got a reportSection, to avoid empty sections...
      If reportSection.TableRows.Count > 0 Then
        For Each row As TableRowItem In reportSection.TableRows
          For Each t As VariableItem In row
            t.DefineField(_ll, False)

            If abort Then
              Return
            End If
          Next

          While _ll.Core.LlPrintFields() = -998
            _ll.Core.LlPrint()
          End While
        Next

        [Global].log.Debug("    - Define fields end")
        While _ll.Core.LlPrintFieldsEnd() = -998
        End While
      End If

      _ll.Core.LlPrintEnd(0)
      ' Cleared so the Finally does not end the job a second time.
      printStarted = False

      ' Merge preview file
      If _previewFile Is Nothing Then
        ' Move file to temp file (to avoid file locking) to be able to overwrite the file when we append to preview
        Dim tempPreviewFileName As String = GetTempFileName("ll")
        File.Copy(tempLlFileName, tempPreviewFileName, True)
        File.Delete(tempLlFileName)
        _previewFile = New PreviewFile(New combit.ListLabel14.PreviewFile(tempPreviewFileName, False), Me._printerName)
      Else
        ' AppendPreviewFile also deletes this section's preview files, so only the merged preview
        ' remains.
        _previewFile.AppendPreviewFile(tempLlFileName)
      End If

      [Global].DeleteLLFiles(tempLstFileName)
    Catch ex As Exception
      ' Unexpected catch all, log the problem and set abort=true to we can cleanup
      ' in a nice way
      abort = True
      ' Setting abort stops the remaining sections and makes the Finally delete the temporary
      ' files; the rethrow reaches the tick handler, which shows the error and sets Abort.
      Throw
    Finally
      ' Ends a started job when an abort Return or an exception leaves between LlPrintStart and
      ' LlPrintEnd.
      If printStarted Then
        _ll.Core.LlPrintEnd(0)
      End If
      If abort Then
        [Global].DeleteLLFiles(tempLstFileName)
        File.Delete(tempLlFileName)
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Tries up to 101 random names in the temp folder, each a hex number from 0 to 65534 plus the
  ''' suffix; for example, 4660 with "lst" gives 1234.lst. Creating the empty file reserves the
  ''' name. If every attempt fails, Path.GetTempFileName is used, and it does not apply the suffix.
  ''' </summary>
  Public Shared Function GetTempFileName(ByVal fileNameSuffix As String) As String
    Dim r As New Random()
    Dim i As Integer = 0
    Dim fileInfo As FileInfo
    Dim fileStream As FileStream
    Dim sb As StringBuilder

    Do
      sb = New StringBuilder(20)
      sb.Append(r.Next(0, UShort.MaxValue).ToString("X"))
      sb.Append(".")
      sb.Append(fileNameSuffix)

      ' Create the file
      fileInfo = New FileInfo(Path.Combine(Path.GetTempPath(), sb.ToString()))
      If Not (fileInfo.Exists) Then
        Try
          ' CreateNew fails if the file appeared after the Exists check; the exception is
          ' swallowed and another name is tried.
          fileStream = fileInfo.Open(FileMode.CreateNew)
          fileStream.Close()

          Return fileInfo.FullName
        Catch ex As Exception
        End Try
      End If

      i = i + 1
    Loop While (i <= 100)

    ' Give up, use the standard technique
    Return Path.GetTempFileName()
  End Function

  ''' <summary>
  ''' Turns off the engine's automatic print options prompt and automatic multipage handling, and
  ''' sets UseHostprinter to False, whenever the engine asks for print options.
  ''' </summary>
  Private Sub _ll_DefinePrintOptions(ByVal sender As Object, ByVal e As EventArgs) Handles _ll.DefinePrintOptions
    Try
      _ll.AutoShowPrintOptions = False
      _ll.AutoMultipage = False
      _ll.UseHostprinter = False
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub
#End Region
End Class
