' Shows screening model fits in a grid-based table view and exports that grid to XML, Excel,
' printed reports and folders of PNG thumbnails. Assigning Settings passes model fits and column
' definitions to the table view, and the grid is rebuilt only once both are present. Every export
' then reads cell text or Double tags from the grid, so it reflects the most recent rebuild.
' Thumbnail export picks a folder, creates a subfolder named after the serial range, draws and
' saves one chart per selected fit, then writes a tab-separated table and stores the next serial
' number back into the thumbnail settings.
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Solrato.BchartLib
Imports Solrato.Data
Imports Solrato.S200.Evaluation.Shared
Imports System.Collections.Specialized
Imports System.Xml
Imports Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp
Imports BchartLib
Imports Solrato.S200.SharedModules
Imports System.Windows.Forms

Public Class ScreeningExportControl

    ''' <summary>
    ''' Name of the child XML section that receives the screening settings after the table.
    ''' </summary>
    Private Const _CURVE_SETS_SECTION As String = "curveSets"

    ''' <summary>
    ''' Used both as the XML table element name and as the Excel heading placed above the grid rows.
    ''' </summary>
    Private Const _TABLE_NAME As String = "Table"
    Private Const _DETAILS_NAME As String = "Details"

    Private _settings As ScreeningSettings

    ''' <summary>
    ''' Together with the user's access level and a preference, this decides whether thumbnail
    ''' export skips the folder dialog.
    ''' </summary>
    Private _CreatedByPublishedMethod As Boolean

#Region "Properties"

    ''' <summary>
    ''' Gets/Sets the Screening Settings used to determine if the user is allowed to
    ''' alter the Screening 'table' (KinData).  The user is allowed to alter the table
    ''' until the Individual report has been generated.  
    ''' </summary>
    ''' <remarks>Sets the Screening table (KinData) upon receiving a valid Screening Settings</remarks>
    Friend Property Settings() As ScreeningSettings
        Get
            Return _settings
        End Get
        Set(ByVal value As ScreeningSettings)
            ' A Nothing value is ignored, so the previous settings and grid remain. KinData is
            ' assigned before Columns, so the grid is rebuilt by whichever setter runs once both
            ' values are non-Nothing.
            If Not value Is Nothing Then
                _settings = value
                KinData = _settings.ModelFits
                Columns = _settings.ColumnDefinitions
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Grid's datasource
    ''' </summary>
    ''' <remarks>Upon setting, Update the Grid's columns and fill with the associated data</remarks>
    Public Property KinData As IKineticData
        Get
            Return _tableView.KinData
        End Get
        Set(ByVal value As IKineticData)
            _tableView.KinData = value
            ' The grid is rebuilt only when data and column definitions are both present, so
            ' setting just one leaves the grid unchanged.
            If Not KinData Is Nothing AndAlso Not Columns Is Nothing Then
                _tableView.UpdateColumnsAndData()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the columns that are to be displayed in the grid
    ''' </summary>
    ''' <remarks>Upon setting, Update the Grid's columns and fill with the associated data</remarks>
    Public Property Columns As ColumnDefinitionList
        Get
            Return _tableView.Columns
        End Get
        Set(ByVal value As ColumnDefinitionList)
            _tableView.Columns = value
            If Not KinData Is Nothing AndAlso Not Columns Is Nothing Then
                _tableView.UpdateColumnsAndData()
            End If
        End Set

    End Property

    ''' <summary>
    ''' Gets/Sets whether or not the Screening was created with a Published Method (even if the user currently does not have
    ''' an associated Method known to the Instrument
    ''' </summary>
    Public Property CreatedByPublishedMethod As Boolean
        Get
            Return _CreatedByPublishedMethod
        End Get
        Set(ByVal value As Boolean)
            _CreatedByPublishedMethod = value
        End Set
    End Property

    Private ReadOnly Property Grid As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return _tableView.Grid
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Expects Settings to have been assigned, because _settings is used without a check. The table
    ''' section is added first and the curveSets section follows it.
    ''' </summary>
    Public Sub ExportToXML(ByRef section As Solrato.XmlManagement.XmlSection)
        ' Export the grid data to xml.
        Dim doc As XmlDocument = section.Document
        ExportTableToXML(section)

        Dim curveSetsSection As XmlManagement.XmlSection = Util.CreateSection(_CURVE_SETS_SECTION, doc)
        _settings.ExportToXML(curveSetsSection)
        section.AddChildSection(curveSetsSection)
    End Sub

    ''' <summary>
    ''' Worksheet layout: the "Table" heading with the grid rows, one empty row, the "Details"
    ''' heading, then whatever the settings write.
    ''' </summary>
    Public Sub ExportToExcel(ByVal workSheet As Solrato.X100.SharedModules.ExportToExcel.ExcelWorkSheet)
        ' Export the grid data to excel.
        ExportTableToExcel(workSheet)
        workSheet.InsertEmptyRows(1)

        workSheet.InsertTextRow(_DETAILS_NAME)
        _settings.ExportToExcel(workSheet)
    End Sub

    Public Sub PrintTable(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs, _
                           ByVal variableName As String)
        _tableView.PrintTable(e, variableName)
    End Sub


    ''' <summary>
    ''' The data file name comes from the first model fit, so there must be at least one fit, or
    ''' First throws. The mode only affects the graph-type suffix in the folder name.
    ''' </summary>
    Public Function ExportThumbnails(ByVal owner As System.Windows.Forms.Form, _
                                     ByVal mode As KineticsAffinityMode, _
                                     ByVal folderDialog As System.Windows.Forms.FolderBrowserDialog, _
                                     ByVal thumbnailSettings As ThumbnailSettings) As Boolean
        Return ExportThumbnails(owner, "Export can only be performed with a saved evaluation file (*.bme). Save the file before exporting.", _
                                KinData.ModelFits.First().FileName, GetGraphTypeText(thumbnailSettings, mode = KineticsAffinityMode.AffinityScreen, KinData.ModelFits), folderDialog, thumbnailSettings)
    End Function

    ''' <summary>
    ''' The caller supplies the file name. The suffix is built from each fit's own plot type instead
    ''' of from a mode.
    ''' </summary>
    Public Function ExportThumbnailsSummary(ByVal owner As System.Windows.Forms.Form, _
                                            ByVal dataFileName As String, _
                                     ByVal folderDialog As System.Windows.Forms.FolderBrowserDialog, _
                                     ByVal thumbnailSettings As ThumbnailSettings) As Boolean
        Return ExportThumbnails(owner, "Export can only be performed with a saved Kinetics Summary file (*.bks). Save the file before exporting.", _
                                        dataFileName, GetGraphTypeTextSummary(thumbnailSettings, KinData.ModelFits), folderDialog, thumbnailSettings)
    End Function

    ''' <summary>
    ''' Returns False when the file is unsaved, the dialog is cancelled or the folder cannot be
    ''' created. Returns True otherwise, including an early stop when no unique file name can be
    ''' made; in that case earlier images may already be written and the serial number is not saved.
    ''' </summary>
    Private Function ExportThumbnails(ByVal owner As System.Windows.Forms.Form, _
                                      ByVal messageUnsaved As String, _
                                      ByVal dataFileName As String, _
                                      ByVal graphTypeText As String, _
                                      ByVal folderDialog As System.Windows.Forms.FolderBrowserDialog, _
                                      ByVal thumbnailSettings As ThumbnailSettings) As Boolean
        ' Only the rows selected in the table are exported; their count also sets the serial range
        ' in the folder name.
        Dim fitsToExport As IEnumerable(Of ModelFit) = KinData.FitsQuery(TableMode.Selection)

        'get the Filename 
        If String.IsNullOrEmpty(dataFileName) Then
            Solrato.S200.Evaluation.Shared.Util.EvalMessageBox(owner, _
                                messageUnsaved, _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        'Prompt the user for the starting serial number and the export folder
        Dim exportFolder As String = String.Empty
        ' Numbering resumes from the serial stored after the previous successful export.
        Dim serial As Integer = thumbnailSettings.NextExportSerialNumber

        ' An Operator working on a screening from a published method, with the forced-directory
        ' preference set, gets the configured directory without a dialog. If that directory is
        ' empty, the dialog below is shown instead.
        If Me.CreatedByPublishedMethod _
                AndAlso CurrentUserAccessLevel.CurrentUserLevel = SolratoUserAccessLevels.Operator _
                AndAlso thumbnailSettings.Preferences.IsForceEvaluationFilesDirectory Then
            exportFolder = thumbnailSettings.Preferences.EvaluationFilesDirectory
        End If

        If exportFolder = String.Empty Then
            folderDialog.Description = "Graphs for all curve sets will be exported to a folder under the selected folder."
            If Not folderDialog.ShowDialog(owner) = System.Windows.Forms.DialogResult.OK Then
                Return False
            Else
                exportFolder = folderDialog.SelectedPath
            End If
        End If

        'Create the folder in which the thumbnails are created
        Dim baseFileName As String = String.Format(NumberFormatInfo.InvariantInfo, _
                                        "{0}_{1}-{2}_{3}", _
                                        dataFileName, _
                                        serial, _
                                        serial + fitsToExport.Count - 1, _
                                        graphTypeText)
        ' The folder name joins the data file name, the serial range and the graph type. For
        ' example, "run", serial 5, three fits and "PWF" give "run_5-7_PWF"; with no selected fits
        ' the range reads 5-4.
        Dim exportDirectory As DirectoryInfo = CreateExportDirectory(owner, Path.Combine(exportFolder, baseFileName))
        If exportDirectory Is Nothing Then
            Return False
        End If

        ' Export thumbnails.
        Dim emptyChart As New EmptyChart()
        ' A single chart is reused for every fit and cleared after each image is saved.
        Dim modelFitChart As AxBchartLib.AxBchart = emptyChart.Chart
        For Each modelFit As ModelFit In fitsToExport
            modelFit.DisplayInGraph(modelFitChart, thumbnailSettings)
            Util.SetChartScales(thumbnailSettings, modelFit, modelFitChart)

            ' Get filename. 
            SetAxisLabels(modelFitChart, modelFit)
            ' The image name is Sample_BlrName_serial. Only Sample has invalid file-name
            ' characters replaced; BlrName only loses its extension. If "S1_c3_5.png" exists,
            ' CreateFileName returns "S1_c3_5 (1).png".
            Dim baseImageFileName As String = String.Format(NumberFormatInfo.InvariantInfo, _
                                                            "{0}_{1}_{2}", _
                                                            RemoveInvalidCharacters(modelFit.Sample), _
                                                            Path.GetFileNameWithoutExtension(modelFit.BlrName), _
                                                            serial)
            Dim imageFileName As String = CreateFileName(owner, exportDirectory.FullName, baseImageFileName, ".png")
            'check the output of CreateFileName, if empty then exit the function
            If String.IsNullOrEmpty(imageFileName) Then
                Return True
            End If

            ' Create and save image.
            Using metaFile As Bitmap = Util.CreateBitmap(modelFitChart, 150 + thumbnailSettings.ThumbNailHeight * 3, 150 + thumbnailSettings.ThumbNailWidth * 3)
                ' The bitmap above is requested at 150 plus three times the thumbnail height, then
                ' width; a height of 100 and a width of 200 pass 450 and 750.
                metaFile.Save(imageFileName, ImageFormat.Png)
            End Using
            ' The serial wraps from Integer.MaxValue back to 1 instead of overflowing on the
            ' increment.
            Util.ChartClear(modelFitChart)

            'incremented the serial number 
            If serial < Integer.MaxValue Then
                serial += 1
            Else
                serial = 1
            End If
            ' Only the file name is stored. The "Image File" column shows it after the rebuild
            ' below.
            modelFit.ImageFile = Path.GetFileName(imageFileName)
        Next

        ' Export statistical data.
        Dim statisticalDataFileName As String = CreateFileName(owner, exportDirectory.FullName, dataFileName, ".txt")
        'check the output of CreateFileName, if empty then exit the function
        If String.IsNullOrEmpty(statisticalDataFileName) Then
            Return True
        End If

        ' The text file is named after the data file. Single throws unless exactly one column is
        ' named "Image File"; that column is made visible so the exported table always includes
        ' it.
        Dim imageFileColumn = Me.Columns.Single(Function(c) String.Equals(c.Name, "Image File", StringComparison.Ordinal))
        If imageFileColumn.Visible = False Then
            imageFileColumn.Visible = True
        End If
        ' The rebuild pulls in the new ImageFile values and the column visibility before the grid
        ' is read as text.
        Me._tableView.UpdateColumnsAndData()
        Dim sb As StringBuilder = ExportTableToStringBuilder(True)
        Using file As New StreamWriter(statisticalDataFileName, False, System.Text.Encoding.UTF8)
            file.Write(sb.ToString())
        End Using
        ' Persisted only after the images and the text file are all written.
        thumbnailSettings.NextExportSerialNumber = serial

        Return True
    End Function

    ''' <summary>
    ''' Column names come from header row 0. The data rows are passed as tab-separated text without
    ''' headers, with numbers formatted invariantly.
    ''' </summary>
    Private Sub ExportTableToXML(ByVal section As Solrato.XmlManagement.XmlSection)
        Dim colNames As New StringCollection
        For col As Integer = 1 To Me.Grid.ColCount
            colNames.Add(Me.Grid.Item(0, col).Text)
        Next

        Dim sb As StringBuilder = ExportTableToStringBuilder(False)

        Dim tableNode As XmlElement = Solrato.X100.SharedModules.Table2ExportXML.Table2XML(_TABLE_NAME, colNames, Nothing, sb.ToString)
        section.AddChildSection(Util.CreateSection(tableNode))
    End Sub

    Private Sub ExportTableToExcel(ByVal workSheet As Solrato.X100.SharedModules.ExportToExcel.ExcelWorkSheet)
        workSheet.InsertTextRow(_TABLE_NAME)

        ' Starting at row 0 copies the header row too. Double tags use the current culture here,
        ' unlike the invariant format used for the text and XML exports.
        For row As Integer = 0 To Me.Grid.RowCount
            For col As Integer = 1 To Me.Grid.ColCount
                ' Add Text or value. 
                Dim gridStyleInfo As Syncfusion.Windows.Forms.Grid.GridStyleInfo = Me.Grid(row, col)
                Dim tagValue As Object = gridStyleInfo.Tag
                If TypeOf tagValue Is Double Then
                    workSheet.InsertText(CDbl(tagValue).ToString(NumberFormatInfo.CurrentInfo))
                Else
                    ' Checkbox columns in data rows become "Yes" for cell text "1" and "No" for
                    ' anything else. Header cells keep their text.
                    If row > 0 Then
                        If String.Equals(Me.Grid.ColStyles(col).CellType, ColumnCellType.CheckBox.ToString, StringComparison.Ordinal) Then
                            workSheet.InsertText(If(String.Equals(gridStyleInfo.Text, "1", StringComparison.Ordinal), "Yes", "No"))
                            Continue For
                        End If
                    End If
                    workSheet.InsertText(gridStyleInfo.Text)
                End If
            Next
            workSheet.GotoNextRow()
        Next
    End Sub

    ''' <summary>
    ''' Columns are separated by tabs and rows by newlines. The newline is added only once the
    ''' builder holds text, so without headers the first data row has no blank line before it. For
    ''' example, headers A and B with a single row holding 1.5 and a checked box give "A\tB", a
    ''' newline, then "1.5\tYes".
    ''' </summary>
    Private Function ExportTableToStringBuilder(ByVal includeColumnHeaders As Boolean) As StringBuilder
        ' Fill file with grid data.
        Dim sb As StringBuilder = New StringBuilder

        If includeColumnHeaders Then
            For col As Integer = 1 To Me.Grid.ColCount
                If col > 1 Then
                    sb.Append(ControlChars.Tab)
                End If
                sb.Append(Me.Grid.Item(0, col).Text)
            Next
        End If
        For row As Integer = 1 To Me.Grid.RowCount
            If sb.Length > 0 Then
                sb.AppendLine()
            End If
            For col As Integer = 1 To Me.Grid.ColCount
                If col > 1 Then
                    sb.Append(ControlChars.Tab)
                End If

                ' Add Text or value. 
                Dim gridStyleInfo As Syncfusion.Windows.Forms.Grid.GridStyleInfo = Me.Grid(row, col)
                Dim tagValue As Object = gridStyleInfo.Tag
                If TypeOf tagValue Is Double Then
                    sb.Append(CDbl(tagValue).ToString(NumberFormatInfo.InvariantInfo))
                ElseIf String.Equals(Me.Grid.ColStyles(col).CellType, ColumnCellType.CheckBox.ToString, StringComparison.Ordinal) Then
                    sb.Append(If(String.Equals(gridStyleInfo.Text, "1", StringComparison.Ordinal), "Yes", "No"))
                Else
                    sb.Append(gridStyleInfo.Text)
                End If
            Next
        Next
        Return sb
    End Function

    ''' <summary>
    ''' RespVsConc gives "PWF" only when fits are shown, the mode is affinity and some fit has
    ''' results; otherwise it gives "PPF". Sensorgram gives "SWF" only when fits are shown, the mode
    ''' is not affinity and some fit has results; otherwise it gives "SPF". Any other plot type
    ''' throws.
    ''' </summary>
    Private Shared Function GetGraphTypeText(ByVal thumbnailSettings As ThumbnailSettings, _
                                             ByVal isAffinity As Boolean, _
                                              ByVal modelFits As IEnumerable(Of ModelFit)) As String
        Dim thumbnailPlottype As String = Nothing
        Select Case thumbnailSettings.ThumbnailPlotType
            Case Global.Solrato.S200.Evaluation.KineticsAffinity.ThumbnailPlotType.RespVsConc
                If thumbnailSettings.RespVsConcScale.ShowFits AndAlso _
                        (isAffinity AndAlso modelFits.Any(Function(m) m.HasResults)) Then
                    thumbnailPlottype = "PWF"
                Else
                    thumbnailPlottype = "PPF"
                End If
            Case Global.Solrato.S200.Evaluation.KineticsAffinity.ThumbnailPlotType.Sensorgram
                If thumbnailSettings.SensorgramScale.ShowFits AndAlso _
                        (isAffinity = False AndAlso modelFits.Any(Function(m) m.HasResults)) Then
                    thumbnailPlottype = "SWF"
                Else
                    thumbnailPlottype = "SPF"
                End If
            Case Else
                Throw New InvalidOperationException("Plot type not supported.")
        End Select
        Return thumbnailPlottype
    End Function

    ''' <summary>
    ''' Each plot type that occurs among the fits adds its own code, joined by "_". For example,
    ''' results on a RespVsConc fit with fits shown, plus a Sensorgram fit without results, give
    ''' "PWF_SPF". The result is empty when neither type occurs.
    ''' </summary>
    Private Shared Function GetGraphTypeTextSummary(ByVal thumbnailSettings As ThumbnailSettings, _
                                              ByVal modelFits As IEnumerable(Of ModelFit)) As String

        Dim triColorString As New StringBuilder

        Dim respVsConc As IEnumerable(Of ModelFit) = modelFits.Where(Function(m) m.ThumbnailPlotType = ThumbnailPlotType.RespVsConc)
        If respVsConc.Any Then
            If thumbnailSettings.RespVsConcScale.ShowFits AndAlso respVsConc.Any(Function(m) m.HasResults) Then
                triColorString.Append("PWF")
            Else
                triColorString.Append("PPF")
            End If
        End If

        Dim sensorgram As IEnumerable(Of ModelFit) = modelFits.Where(Function(m) m.ThumbnailPlotType = ThumbnailPlotType.Sensorgram)
        If sensorgram.Any Then
            If triColorString.Length > 0 Then
                triColorString.Append("_")
            End If

            If thumbnailSettings.SensorgramScale.ShowFits AndAlso sensorgram.Any(Function(m) m.HasResults) Then
                triColorString.Append("SWF")
            Else
                triColorString.Append("SPF")
            End If
        End If

        Return triColorString.ToString()
    End Function

    ''' <summary>
    ''' On this chart, LabelId selects a label and the following LabelText applies to it, so each
    ''' pair must stay in this order.
    ''' </summary>
    Private Shared Sub SetAxisLabels(ByVal chart As AxBchartLib.AxBchart, ByVal fit As ModelFit)
        Dim is_prel_plot As Boolean = fit.ThumbnailPlotType = ThumbnailPlotType.RespVsConc

        With chart
            .LabelId = XLAT.BChartAxisLabel.BChartAxisLabelBottom
            .LabelText = If(is_prel_plot, "Conc", "Time")
            .LabelId = XLAT.BChartAxisLabel.BChartAxisLabelBottomUnit
            .LabelText = If(is_prel_plot, "M", "s")
            .LabelId = XLAT.BChartAxisLabel.BChartAxisLabelLeft
            .LabelText = "RU"
            .LabelId = XLAT.BChartAxisLabel.BChartAxisLabelTop
            .LabelText = "Response"
        End With

        ' Get full name.
        Dim fullName As String = fit.Sample
        ' The title is the sample alone, or "Sample/Ligand" (for example "S1/L2") when the ligand
        ' is neither empty nor "N/A".
        If Not String.IsNullOrEmpty(fit.Ligand) AndAlso Not String.Equals(fit.Ligand, "N/A") Then
            fullName = fullName + "/" + fit.Ligand
        End If

        ' The font is read while the top label is still selected, so the title is given that same
        ' font.
        Dim modelFitFont As Drawing.Font = chart.LabelFont
        chart.LabelId = XLAT.BChartAxisLabel.BChartAxisLabelTitle
        chart.LabelFont = modelFitFont
        chart.LabelText = fullName
    End Sub

    ''' <summary>
    ''' Shows a message and returns Nothing on any failure. Directory.CreateDirectory returns the
    ''' existing directory when the folder is already there, so a repeated export with the same
    ''' range reuses it.
    ''' </summary>
    Private Shared Function CreateExportDirectory(ByVal owner As System.Windows.Forms.Form, _
                                                  ByVal path As String) As DirectoryInfo
        Try
            Return System.IO.Directory.CreateDirectory(path)
        Catch uae As UnauthorizedAccessException
            Solrato.S200.Evaluation.Shared.Util.EvalMessageBox(owner, "Cannot create the export folder. You may not have the privileges to create a new folder in this location.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        Catch pe As PathTooLongException
            Solrato.S200.Evaluation.Shared.Util.EvalMessageBox(owner, "The path to the export folder is too long. Specify a different folder.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        Catch
            Solrato.S200.Evaluation.Shared.Util.EvalMessageBox(owner, "Cannot create the export folder. Make sure that the disk is not full or write protected.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Tries base+extension, then "base (1)", "base (2)" and so on, and returns the first path that
    ''' does not exist. It shows a message and returns Nothing once the counter reaches
    ''' Integer.MaxValue.
    ''' </summary>
    Private Shared Function CreateFileName(ByVal owner As System.Windows.Forms.Form, _
                                           ByVal path As String, _
                                           ByVal baseFileName As String, _
                                           ByVal extension As String) As String
        Dim currentBaseFileName As String = baseFileName
        Dim filename As String = Nothing
        Dim serial As Integer = 0
        Do
            filename = System.IO.Path.Combine(path, currentBaseFileName + extension)
            If Not System.IO.File.Exists(filename) Then
                Exit Do
            End If
            If serial = Integer.MaxValue Then
                Solrato.S200.Evaluation.Shared.Util.EvalMessageBox(owner, "Cannot create a unique file name. Specify a different folder.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return Nothing
            End If
            serial += 1
            currentBaseFileName = String.Format("{0} ({1})", baseFileName, serial)
        Loop
        Return filename
    End Function

    ''' <summary>
    ''' Each character that is invalid in a file name becomes "_", so every input character yields
    ''' exactly one output character.
    ''' </summary>
    Private Shared Function RemoveInvalidCharacters(ByVal input As String) As String
        Dim output As StringBuilder = New StringBuilder
        For Each c As Char In input
            If Not System.IO.Path.GetInvalidFileNameChars.Contains(c) Then
                output.Append(c)
            Else
                output.Append("_")
            End If
        Next
        Return output.ToString()
    End Function

End Class
