' Turns kinetics and affinity evaluation results into report sections and fills those sections
' when the report engine prepares them. One group of methods registers sections through
' caller-supplied clear and add delegates, and another answers each PrepareReportSection event by
' dispatching on the section name. PrintScreeningDetails runs the whole flow itself: it shows a
' settings dialog, builds a ReportConfiguration, fills lists of fits and models whose positions
' match the trailing "Index" number in each page section's display name, and routes every event
' through PrintDetails. Charts, grids and QC icons are rendered to metafiles and stored in report
' variables or table rows. PrintGlobal must be assigned before PrintScreeningDetails prints,
' because its event handler invokes it for every section.
Imports System.IO
Imports System.Drawing.Imaging
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.Data.DataManagementBase.BChart5
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.Windows.Forms.ReportControl
Imports log4net

Friend Module PrintHandler
    ''' <summary>
    ''' Backing field for the module-wide callback; whoever assigns it last decides what
    ''' PrintScreeningDetails invokes.
    ''' </summary>
    Private _PrintGlobal As PrintGlobalVariables
    ''' <summary>
    ''' Invoked by PrintScreeningDetails with the event args, a section name and the shared print
    ''' time, just after EvaluationManager has prepared the section.
    ''' </summary>
    Public Property PrintGlobal() As PrintGlobalVariables
        Get
            Return _PrintGlobal
        End Get
        Set(ByVal value As PrintGlobalVariables)
            _PrintGlobal = value
        End Set
    End Property

#Region "Constants"
    ''' <summary>
    ''' The affinity and kinetic section names hold identical strings, so each Select Case arm below
    ''' matches both. The shared plot section is told apart only by the prefix of its display name.
    ''' </summary>
    Private Const _AFFINITY_DATA_TABLE As String = "KineticSummary-DataTable" 'Also used for kinetics
    Private Const _AFFINITY_THUMBNAILS As String = "KineticSummary-Thumbnails" 'Also used for kinetics
    Private Const _AFFINITY_RANKING_PLOT As String = "KineticSummary-kakdPlot" 'Also used for kinetics
    Private Const _AFFINITY_RANKING_TABLE As String = "KineticSummary-kakdPlot-Table"
    Private Const _KINETIC_DATA_TABLE As String = "KineticSummary-DataTable"
    Private Const _KINETIC_THUMBNAILS As String = "KineticSummary-Thumbnails"
    Private Const _KINETIC_ONOFF_PLOT As String = "KineticSummary-kakdPlot"
    Private Const _KINETIC_ONOFF_TABLE As String = "KineticSummary-kakdPlot-Table"
    ''' <summary>
    ''' Per-fit detail page section names. Affinity details also use Page3 for their second page.
    ''' </summary>
    Private Const _PRINT_KINETICS_PAGE_1 As String = "Kinetics-Page1"
    Private Const _PRINT_KINETICS_PAGE_2 As String = "Kinetics-Page2"
    Private Const _PRINT_KINETICS_PAGE_3 As String = "Kinetics-Page3"
    Private Const _PRINT_AFFINITY As String = "Affinity"
    Private Const PAGE_HEADER_TITLE As String = "PageHeader.Title"
    ''' <summary>
    ''' Names of layout variables and column variables that the rendered metafiles are written into.
    ''' </summary>
    Private Const VARIABLE_DATA_TABLE As String = "Tables.WMF"
    Private Const VARIABLE_THUMBNAILS As String = "OneRowWithFourThumbnails"
    Private Const VARIABLE_KAKDPLOT As String = "kakdPlot"
#End Region

    ''' <summary>
    ''' Clears the current section list first, then registers three sections for a screening mode.
    ''' Any other mode leaves the list empty. For example, classDisplayName "E" and name "R" give
    ''' display names such as "E: R Data table".
    ''' </summary>
    Public Sub UpdatePrintSections(ByVal clear As ClearAllPrintSections, _
                                   ByVal [add] As AddPrintSection, _
                                   ByVal classDisplayName As String, _
                                   ByVal name As String, _
                                   ByVal mode As EnumsAndHelp.KineticsAffinityMode)
        clear.Invoke()

        Dim prefix As String = classDisplayName + ": " + name + " "
        Select Case mode
            Case EnumsAndHelp.KineticsAffinityMode.KineticScreen
                add.Invoke(_KINETIC_DATA_TABLE, prefix & "Data table", PrintInclusionStatus.InclusiveNoSelect)
                add.Invoke(_KINETIC_THUMBNAILS, prefix & "Thumbnails", PrintInclusionStatus.InclusiveNoSelect)
                add.Invoke(_KINETIC_ONOFF_PLOT, prefix & "On-off rate map", PrintInclusionStatus.InclusiveNoSelect)
            Case EnumsAndHelp.KineticsAffinityMode.AffinityScreen
                add.Invoke(_AFFINITY_DATA_TABLE, prefix & "Data table", PrintInclusionStatus.InclusiveNoSelect)
                add.Invoke(_AFFINITY_THUMBNAILS, prefix & "Thumbnails", PrintInclusionStatus.InclusiveNoSelect)
                add.Invoke(_AFFINITY_RANKING_PLOT, prefix & "KD plot", PrintInclusionStatus.InclusiveNoSelect)
        End Select
    End Sub

    ''' <summary>
    ''' Fills one screening section. The section name selects the content, and mode only sets the
    ''' Type variable and, for the plot, nothing at all.
    ''' </summary>
    Public Sub Print(ByVal e As PrepareReportSectionEventArgs, ByVal name As String, ByVal settings As ScreeningSettings, ByVal mode As EnumsAndHelp.KineticsAffinityMode)
        Select Case e.ReportSection.ReportSectionName
            Case _AFFINITY_DATA_TABLE, _KINETIC_DATA_TABLE
                Using exportControl As New ScreeningExportControl
                    exportControl.Settings = settings
                    ' Only AffinityScreen yields "Affinity" here; every other mode, Affinity
                    ' included, yields "Kinetics".
                    e.Variables.SetVariable("Type", If(mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen, _PRINT_AFFINITY, "Kinetics"))
                    e.Variables.SetVariable("Description", "Data table")
                    exportControl.PrintTable(e, VARIABLE_DATA_TABLE)
                End Using

            Case _AFFINITY_THUMBNAILS, _KINETIC_THUMBNAILS
                e.Variables.SetVariable("Type", If(mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen, _PRINT_AFFINITY, "Kinetics"))
                e.Variables.SetVariable("Description", "Thumbnails")
                Using thumbnails As New ThumbnailViewUserControl
                    thumbnails.Settings = settings.ThumbnailSettings
                    thumbnails.KinData = settings.ModelFits

                    thumbnails.PrintThumbnails(e, VARIABLE_THUMBNAILS)
                End Using

            Case _AFFINITY_RANKING_PLOT, _KINETIC_ONOFF_PLOT
                ' Both plots share one section name, so the display name chooses the chart.
                ' Because UpdatePrintSections starts display names with classDisplayName, a chart
                ' prints only when that name begins with "Kinetics" or "Affinity". If neither
                ' prefix matches, nothing is drawn.
                If e.ReportSection.DisplayName.StartsWith("Kinetics") Then
                    e.Variables.SetVariable("Type", "Kinetics")
                    e.Variables.SetVariable("Description", "On-off rate map")

                    'ka/kd plot
                    Using chart As New KaKdChartUserControl
                        chart.KinData = settings.ModelFits
                        chart.DisplayDataLabels = settings.ColumnDefinitions.DisplayDataPointLabels
                        ' The model fits are handed over and the chart is refreshed before
                        ' PrintChart renders it into the section.
                        chart.KineticDataUpdated(True)
                        chart.UpdateChart()

                        chart.PrintChart(e, VARIABLE_KAKDPLOT)
                    End Using
                End If
                If e.ReportSection.DisplayName.StartsWith(_PRINT_AFFINITY) Then
                    e.Variables.SetVariable("Type", _PRINT_AFFINITY)
                    e.Variables.SetVariable("Description", "KD plot")
                    'KD plot
                    Using chart As New KDRankingPlotControl
                        chart.KinData = settings.ModelFits
                        chart.DisplayDataLabels = settings.ColumnDefinitions.DisplayDataPointLabels
                        ' The KD plot receives the model fits both through KinData and as the
                        ' argument that draws them.
                        chart.PlotKineticData(settings.ModelFits)

                        chart.PrintChart(e, VARIABLE_KAKDPLOT)
                    End Using
                End If
        End Select
    End Sub

#Region "Detailed reports"
    ''' <summary>
    ''' Registers detail pages for each fit. Each display name ends in "Index&lt;n&gt;", where n is
    ''' the fit's position in fits, and PrintDetails parses that number back. For example, two
    ''' kinetic fits without QC give Page1 Index0, Page3 Index0, Page1 Index1 and Page3 Index1.
    ''' </summary>
    Public Sub UpdatePrintSectionsDetails(ByVal clear As ClearAllPrintSections, _
                                   ByVal [add] As AddPrintSection, _
                                   ByVal classDisplayName As String, _
                                   ByVal name As String, _
                                   ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal fits As IEnumerable(Of ModelBase))
        clear.Invoke()

        Dim fitindex As Integer = 0

        Select Case mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                ' The loop variable is typed, so in Kinetics mode every element of fits must be a
                ' ModelKinetics or the loop throws an InvalidCastException.
                For Each fit As ModelKinetics In fits
                    add.Invoke(_PRINT_KINETICS_PAGE_1, classDisplayName + ": " + name + " Page1 Index" + fitindex.ToString(), PrintInclusionStatus.InclusiveNoSelect)
                    ' The QC page needs all three conditions: the fit has QC data, it is not a
                    ' Statistics model, and quality control display is switched on.
                    If fit.HasQC AndAlso fit.SolratoMathModelType <> Solrato.Math.MathModelType.Statistics AndAlso EvaluationManager.ShowQualityControl Then
                        add.Invoke(_PRINT_KINETICS_PAGE_2, classDisplayName + ": " + name + " Page2 Index" + fitindex.ToString(), PrintInclusionStatus.InclusiveNoSelect)
                    End If

                    add.Invoke(_PRINT_KINETICS_PAGE_3, classDisplayName + ": " + name + " Page3 Index" + fitindex.ToString(), PrintInclusionStatus.InclusiveNoSelect)
                    fitindex = fitindex + 1
                Next
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                For Each fit As ModelAffinity In fits
                    add.Invoke(_PRINT_KINETICS_PAGE_1, classDisplayName + ": " + name + " Page1 Index" + fitindex.ToString(), PrintInclusionStatus.InclusiveNoSelect)
                    ' The affinity second page is served by the Page3 section, which prints the
                    ' result and parameter tables, although its display name says Page2.
                    add.Invoke(_PRINT_KINETICS_PAGE_3, classDisplayName + ": " + name + " Page2 Index" + fitindex.ToString(), PrintInclusionStatus.InclusiveNoSelect)
                    fitindex = fitindex + 1
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Fills one section for a fit view. For page sections, the trailing Index in the display name
    ''' picks the model from fits and, when modelFits is given, the owning fit at the same position.
    ''' That model is drawn into fitCtrl, and then the page-specific routine reads the charts and
    ''' grids back out. The data table, thumbnail and plot arms dereference settings, so callers
    ''' must pass it for those sections.
    ''' </summary>
    Public Sub PrintDetails(ByVal fitCtrl As IKineticAndAffinityFitView, _
                            ByVal e As PrepareReportSectionEventArgs, _
                            ByVal mode As EnumsAndHelp.KineticsAffinityMode, _
                 ByVal fits As IEnumerable(Of ModelBase), Optional ByVal settings As ScreeningSettings = Nothing, Optional ByVal detailsSettings As PrintDetailsSettings = Nothing, Optional ByVal modelFits As IEnumerable(Of ModelFit) = Nothing)
        ' Without explicit settings the defaults are used, and plain Kinetics or Affinity runs
        ' never print the included-curves table.
        If detailsSettings Is Nothing Then
            detailsSettings = PrintDetailsSettings.PrintDetailsDefault
            If mode = EnumsAndHelp.KineticsAffinityMode.Affinity OrElse mode = EnumsAndHelp.KineticsAffinityMode.Kinetics Then
                detailsSettings.IncludeIncludedCurves = False
            End If
        End If

        Dim sp As ModelBase = Nothing
        Dim displayName As String = e.ReportSection.DisplayName
        Dim discarded As Boolean = False
        Dim endPoint As Boolean = False
        Dim fitname As String

        'If PrintScreening is selected the displayname contains the index of the fit "Affinity Index2" then we can
        'identify which fit we are printing.
        If displayName.LastIndexOf("Index") > 0 Then
            Dim fitindex As Integer = CInt(displayName.Substring(displayName.LastIndexOf("Index") + 5)) ' 5 because "Index" has five characters
            sp = fits(fitindex)

            'Singlepoint
            Dim fit As ModelFit = Nothing
            ' With modelFits, modelindex is sp's position inside its own fit, and endPoint marks
            ' the fit's final model. That is true for an accepted fit, or for the last of several
            ' models. If sp is not found, FindIndex returns -1 and the label becomes "0.". Without
            ' modelFits, endPoint stays False, so page 4 never prints.
            Dim modelindex As Integer = fitindex
            If modelFits IsNot Nothing Then
                fit = modelFits(fitindex)
                modelindex = Array.FindIndex(fit.AllModelBase.ToArray(), Function(m As ModelBase) m Is sp)
                endPoint = fit.FitStatus = FitStatus.Accepted OrElse modelindex = fit.AllModelBase.Count - 1
            End If

            ' Empties all three charts so that curves from the previously printed fit cannot leak
            ' into this section.
            fitCtrl.Chart.BeginUpdate()
            fitCtrl.ResidualsChart.BeginUpdate()
            fitCtrl.Sensogram.BeginUpdate()
            fitCtrl.Chart.Clear()
            fitCtrl.ResidualsChart.Clear()
            fitCtrl.Sensogram.Clear()
            fitCtrl.Chart.EndUpdate()
            fitCtrl.ResidualsChart.EndUpdate()
            fitCtrl.Sensogram.EndUpdate()

            ' A FitControl, or any call without modelFits, is filled by the model drawing its
            ' results and its curve set. A DetailsControl instead receives the owning ModelFit and
            ' draws itself.
            If modelFits Is Nothing Or TypeOf fitCtrl IsNot DetailsControl Then
                fitCtrl.Chart.BeginUpdate()
                fitCtrl.ResidualsChart.BeginUpdate()
                fitCtrl.Sensogram.BeginUpdate()
                fitCtrl.Chart.Clear()
                fitCtrl.ResidualsChart.Clear()
                fitCtrl.Sensogram.Clear()
                sp.DisplayResults(fitCtrl)
                sp.CurveSet.DisplayInChart(fitCtrl.Sensogram, mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen, False, True)
                fitCtrl.Chart.EndUpdate()
                fitCtrl.ResidualsChart.EndUpdate()
                fitCtrl.Sensogram.EndUpdate()
            ElseIf modelFits IsNot Nothing And TypeOf fitCtrl Is DetailsControl Then
                CType(fitCtrl, DetailsControl).Model = fit
            End If

            ' Builds a label of the form "<position>. <model name>[ - <description>]". For
            ' example, modelindex 0 with description D gives "1. <model name> - D".
            fitname = ""
            fitname &= (modelindex + 1).ToString & ". " & sp.ModelName
            If sp.FitDescription <> "" Then
                fitname &= " - " & sp.FitDescription
            End If
            e.Variables.SetVariable("Evaluation.FitName", fitname)
        End If

        ' Page routines read what was just drawn into fitCtrl, so the drawing above must come
        ' first.
        Select Case e.ReportSection.ReportSectionName
            Case _PRINT_KINETICS_PAGE_1
                PrintPage1(sp, fitCtrl, mode, e)

            Case _PRINT_KINETICS_PAGE_2
                PrintPage2(fitCtrl, mode, e)

            Case _PRINT_KINETICS_PAGE_3
                If Not discarded Then
                    If detailsSettings.IncludeResultAndParameters Then
                        PrintPage3(fitCtrl, mode, sp.CustomizeDataForExportProvider.IsDataForExportGridAvailable, e)
                    End If
                End If

                ' The included and excluded curves table goes only with a fit's end point, so a
                ' non-accepted fit with three models prints it once, after its third model.
                If detailsSettings.IncludeIncludedCurves AndAlso endPoint Then
                    PrintPage4(sp, e)
                End If

            Case _AFFINITY_DATA_TABLE, _KINETIC_DATA_TABLE
                Using exportControl As New ScreeningExportControl
                    exportControl.Settings = settings
                    e.Variables.SetVariable("Type", If(mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen, _PRINT_AFFINITY, "Kinetics"))
                    exportControl.PrintTable(e, VARIABLE_DATA_TABLE)
                End Using

            Case _AFFINITY_THUMBNAILS, _KINETIC_THUMBNAILS
                Using thumbnails As New ThumbnailViewUserControl
                    thumbnails.Settings = settings.ThumbnailSettings
                    thumbnails.KinData = settings.ModelFits
                    e.Variables.SetVariable("Type", If(mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen, _PRINT_AFFINITY, "Kinetics"))
                    thumbnails.PrintThumbnails(e, VARIABLE_THUMBNAILS)
                End Using

            Case _AFFINITY_RANKING_PLOT, _KINETIC_ONOFF_PLOT
                ' As in Print, the display name prefix chooses between the ka/kd chart and the KD
                ' plot.
                If e.ReportSection.DisplayName.StartsWith("Kinetics") Then
                    'ka/kd plot
                    e.Variables.SetVariable("Type", If(mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen, _PRINT_AFFINITY, "Kinetics"))
                    Using chart As New KaKdChartUserControl
                        chart.KinData = settings.ModelFits
                        chart.DisplayDataLabels = settings.ColumnDefinitions.DisplayDataPointLabels
                        chart.KineticDataUpdated(True)
                        chart.UpdateChart()

                        chart.PrintChart(e, VARIABLE_KAKDPLOT)
                    End Using
                End If

                If e.ReportSection.DisplayName.StartsWith(_PRINT_AFFINITY) Then
                    'KD plot
                    Using chart As New KDRankingPlotControl
                        chart.KinData = settings.ModelFits
                        chart.DisplayDataLabels = settings.ColumnDefinitions.DisplayDataPointLabels
                        chart.PlotKineticData(settings.ModelFits)

                        chart.PrintChart(e, VARIABLE_KAKDPLOT)
                    End Using

                    e.Variables.SetVariable("Type", If(mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen, _PRINT_AFFINITY, "Kinetics"))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Interactive screening print. The dialog's choices filter the fits, and if nothing matches
    ''' the user is told and nothing prints. Otherwise a report configuration is built from default
    ''' sections plus summary and per-model page sections. One view control is created and reused
    ''' for every page, and the report is printed with a handler that routes each section to
    ''' PrintDetails. That control is disposed afterwards.
    ''' </summary>
    Public Sub PrintScreeningDetails(ByVal parentForm As Form, _
            ByVal mode As EnumsAndHelp.KineticsAffinityMode, _
            ByVal classDisplayName As String, _
            ByVal name As String, _
            ByVal settings As ScreeningSettings, ByVal evaluationManager As EvaluationManager)
        Dim screeningPrintingsettingModel As New ScreeningPrintingSettingsModel
        Using scdialog As New ScreeningPrintingDialog
        scdialog.Icon = parentForm.Icon
        ' The presenter ties the dialog to the settings model. After OK, every choice is read from
        ' screeningPrintingsettingModel, and the constructor flag marks affinity screening.
        Dim printing As New ScreeningPrintingSettingsPresenter(mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen) With {.Model = screeningPrintingsettingModel, _
                                                 .View = scdialog}
        If scdialog.ShowDialog(parentForm) = DialogResult.OK Then

            Dim filteredFits As IEnumerable(Of ModelFit) = printing.FilteredFitSet(settings.ModelFits)

            ' An empty filter result ends the method before any report or view control is created.
            If filteredFits.Count = 0 Then
                Util.EvalMessageBox("No print created." + vbCrLf + "No curves match the selected status.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim rc As New ReportConfiguration
            ' Adds the evaluation's standard sections, with file information and keyword table
            ' included as chosen in the dialog.
            evaluationManager.DefineDefaultPrintSections(rc, screeningPrintingsettingModel.IncludeFileInformation, False, screeningPrintingsettingModel.IncludeKeywordTable)

            'Create a list with the included/finalFit and a list with every modelbase in the fits.
            Dim curves As New List(Of ModelFit)
            ' curves and bases grow in lockstep, so index n in a display name addresses the same
            ' model in bases and its owning fit in curves.
            Dim bases As New List(Of ModelBase)

            If mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
                Dim prefix As String = classDisplayName + ": " + name + " "
                ' The data table option also brings in the KD plot section.
                If screeningPrintingsettingModel.IncludeDataTable Then
                    rc.AddReportSection(_AFFINITY_DATA_TABLE, _
                                        prefix & "Data table", _
                                        PrintInclusionStatus.InclusiveNoSelect, True)
                    rc.AddReportSection(_AFFINITY_RANKING_PLOT, _
                                        prefix & "KD plot", _
                                        PrintInclusionStatus.InclusiveNoSelect, True)
                End If
                If screeningPrintingsettingModel.IncludeThumbnails Then
                    rc.AddReportSection(_AFFINITY_THUMBNAILS, _
                                        prefix & "Thumbnails", _
                                        PrintInclusionStatus.InclusiveNoSelect, True)
                End If
                Dim fitindex As Integer = 0
                For Each fit As ModelFit In filteredFits
                    ' An accepted fit contributes only its final ModelBase, while any other fit
                    ' contributes every model. For example, accepted fit A and unaccepted fit B
                    ' with three models get indices 0, then 1 to 3, and curves becomes A, B, B, B.
                    For Each sp As ModelBase In If(fit.FitStatus = FitStatus.Accepted, {fit.ModelBase}, fit.AllModelBase.ToArray())
                        Dim indexHeader As String = " Index" & fitindex.ToString()

                        ' Only the trailing Index number matters to PrintDetails, so the differing
                        ' wording of these display names, such as the "page3" prefix, has no
                        ' effect on which model prints.
                        rc.AddReportSection(_PRINT_KINETICS_PAGE_1, classDisplayName + ": " & name & indexHeader, Nothing, True)
                        ' Result pages are added only for fits that have results. Page 1 is always
                        ' added.
                        If fit.HasResults Then
                            rc.AddReportSection(_PRINT_KINETICS_PAGE_3, "page3" + classDisplayName + ": " & name & indexHeader, Nothing, True)
                        End If

                        'Add the fit to the filteredlist
                        curves.Add(fit)
                        bases.Add(sp)

                        fitindex = fitindex + 1
                    Next
                Next
            Else
                Dim prefix As String = classDisplayName + ": " + name + " "
                If screeningPrintingsettingModel.IncludeDataTable Then
                    rc.AddReportSection(_KINETIC_DATA_TABLE, _
                                        prefix & "Data table", _
                                        PrintInclusionStatus.InclusiveNoSelect, True)
                    rc.AddReportSection(_KINETIC_ONOFF_PLOT, _
                                        prefix & "On-Off plot", _
                                        PrintInclusionStatus.InclusiveNoSelect, True)
                End If
                If screeningPrintingsettingModel.IncludeThumbnails Then
                    rc.AddReportSection(_KINETIC_THUMBNAILS, _
                                        prefix & "Thumbnails", _
                                        PrintInclusionStatus.InclusiveNoSelect, True)
                End If

                Dim fitindex As Integer = 0
                For Each fit As ModelFit In filteredFits
                    For Each sp As ModelBase In If(fit.FitStatus = FitStatus.Accepted, {fit.ModelBase}, fit.AllModelBase.ToArray())
                        ' This mode requires kinetics models; any other model type makes
                        ' DirectCast throw an InvalidCastException.
                        Dim kineticsModel As ModelKinetics = DirectCast(sp, ModelKinetics)

                        Dim indexHeader As String = " Page1 Index" & fitindex.ToString()

                        rc.AddReportSection(_PRINT_KINETICS_PAGE_1, classDisplayName + ": " + name & indexHeader, Nothing, True)
                        If fit.HasResults() Then
                            ' Here the QC page depends only on QC data and the global QC switch.
                            If kineticsModel.HasQC AndAlso Solrato.S200.Evaluation.EvaluationManagement.EvaluationManager.ShowQualityControl Then
                                rc.AddReportSection(_PRINT_KINETICS_PAGE_2, classDisplayName + ": " + name & " Page2 Index" & fitindex.ToString, Nothing, True)
                            End If

                            rc.AddReportSection(_PRINT_KINETICS_PAGE_3, classDisplayName + ": " + name & " Page3 Index" & fitindex.ToString, Nothing, True)

                        End If
                        'Add the fit to the filteredlist
                        curves.Add(fit)
                        bases.Add(sp)

                        fitindex = fitindex + 1
                    Next
                Next
            End If
            rc.ReportLayoutName = "Default"
            ' Captured once, so every section of this report carries the same print time.
            Dim printDate As DateTime = Now()
            Dim fitCtrl As IKineticAndAffinityFitView = Nothing
            ' Plain modes use a FitControl initialised with the unit "RU", and screening modes use
            ' a DetailsControl. Either way, one control is redrawn for every section. Any other
            ' mode leaves fitCtrl as Nothing.
            If mode = EnumsAndHelp.KineticsAffinityMode.Kinetics OrElse mode = EnumsAndHelp.KineticsAffinityMode.Affinity Then
                Dim fitCtrl1 As New FitControl
                fitCtrl1.Init("RU")
                fitCtrl = fitCtrl1
            End If
            If mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen OrElse mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
                Dim detailsCtrl As New DetailsControl
                detailsCtrl.Mode = mode
                fitCtrl = detailsCtrl
            End If
            ' For each section, the three standard sections keep their own display name as the
            ' section name, and all others use the evaluation name. Common variables are prepared
            ' first, then PrintGlobal runs, and then PrintDetails draws the model chosen by the
            ' section's Index. Dialog choices are mapped into a fresh PrintDetailsSettings on
            ' every call.
            Dim prepareHandler As ReportManager.PrepareReportSectionEventHandler = _
                Sub(sender As Object, e As PrepareReportSectionEventArgs)
                    Dim reportSectionName As String = name
                    If e.ReportSection.DisplayName = "File Properties" OrElse _
                       e.ReportSection.DisplayName = "Keyword Table" OrElse _
                       e.ReportSection.DisplayName = "Immobilized Ligand Table" Then
                        reportSectionName = e.ReportSection.DisplayName
                    End If

                    evaluationManager.PrepareReportSection(e, printDate, True)

                    PrintHandler.PrintGlobal.Invoke(e, reportSectionName, printDate)

                    PrintDetails(fitCtrl, _
                      e, mode, bases, settings, _
                      New PrintDetailsSettings With {.IncludeIncludedCurves = screeningPrintingsettingModel.IncludeTableWithIncludedCurves, _
                                                     .IncludeResponseConcentrationPlot = screeningPrintingsettingModel.IncludeResponceContentationPlot, _
                                                     .IncludeResultAndParameters = screeningPrintingsettingModel.IncludeResultAndParameters, _
                                                     .IncludeSensorgram = screeningPrintingsettingModel.IncludeSensorgram}, curves)
                End Sub
            ' The handler is attached only while PrintReport runs, so the lambda does not stay
            ' subscribed to the report manager.
            Using print As New ReportManager(Solrato.S200.Evaluation.EvaluationManagement.EvaluationManager.GetSpecialFolder(Solrato.S200.Evaluation.EvaluationManagement.EvaluationManager.SpecialFolder.PrintSection), False)
                AddHandler print.PrepareReportSection, prepareHandler
                print.PrintReport(parentForm, screeningPrintingsettingModel.SelectedPrinter, rc)
                RemoveHandler print.PrepareReportSection, prepareHandler
            End Using
            ' fitCtrl was created in this method, so it is released here once printing has
            ' finished.
            Dim disposableCtrl As IDisposable = TryCast(fitCtrl, IDisposable)
            If disposableCtrl IsNot Nothing Then
                disposableCtrl.Dispose()
            End If
        End If
        End Using

    End Sub

    ''' <summary>
    ''' Renders the main chart into an enhanced metafile using a reference DC and the layout's
    ''' metafile size for the variable. The handle is wrapped with deleteEmf True, so the Metafile
    ''' owns and frees it. The second chart slot holds residuals for kinetics modes or the
    ''' sensorgram for affinity modes.
    ''' </summary>
    Private Sub PrintPage1(ByVal fit As ModelBase, ByVal fitCtrl As IKineticAndAffinityFitView, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal e As PrepareReportSectionEventArgs)
        Dim curveSet As CurveSetItem = fit.CurveSet
        e.Variables.SetVariable("Type", EvaluationType(mode))

        Dim dc As ReferenceDC = e.GetReferenceDC()
        Dim hemf As Integer = cChartCreateMemEMF(fitCtrl.Chart.ChartId, dc.DC, _
                                 e.GetVariableProperty("Evaluation.Chart", VariableProperties.MetafileWidth), _
                                 e.GetVariableProperty("Evaluation.Chart", VariableProperties.MetafileHeight))
        ' The reference DC is released as soon as the metafile exists, and a fresh one is fetched
        ' for each further chart.
        dc.Dispose()
        e.Variables.SetVariable("Evaluation.Chart", _
               New Metafile(New IntPtr(hemf), True))

        ' A missing or empty ligand name prints as "N/A".
        If Not String.IsNullOrEmpty(curveSet.LigandName) Then
            e.Variables.SetVariable("Evaluation.LigandName", curveSet.LigandName)
        Else
            e.Variables.SetVariable("Evaluation.LigandName", "N/A")
        End If

        e.Variables.SetVariable("Evaluation.SampleName", curveSet.SampleName)
        e.Variables.SetVariable("Evaluation.Curve", curveSet.CurveNameForUI())

        Dim chartHeader As String = String.Empty

        If mode = EnumsAndHelp.KineticsAffinityMode.Kinetics OrElse mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen Then
            'Residual plot
            dc = e.GetReferenceDC()
            hemf = cChartCreateMemEMF(fitCtrl.ResidualsChart.ChartId, dc.DC, _
                                  e.GetVariableProperty("Evaluation.ChartResiduals", VariableProperties.MetafileWidth), _
                     e.GetVariableProperty("Evaluation.ChartResiduals", VariableProperties.MetafileHeight))
            dc.Dispose()
            e.Variables.SetVariable("Evaluation.ChartResiduals", _
                 New Metafile(New IntPtr(hemf), True))
            chartHeader = "Residuals"

        End If
        ' The affinity sensorgram reuses the residuals variable and its size. ChartHeader tells
        ' the layout which chart that slot holds, and it stays empty for any other mode.
        If mode = EnumsAndHelp.KineticsAffinityMode.Affinity OrElse mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            'sensogram
            dc = e.GetReferenceDC()
            hemf = cChartCreateMemEMF(fitCtrl.Sensogram.ChartId, dc.DC, _
                                  e.GetVariableProperty("Evaluation.ChartResiduals", VariableProperties.MetafileWidth), _
                     e.GetVariableProperty("Evaluation.ChartResiduals", VariableProperties.MetafileHeight))
            dc.Dispose()
            e.Variables.SetVariable("Evaluation.ChartResiduals", _
                 New Metafile(New IntPtr(hemf), True))
            chartHeader = "Sensorgram"

        End If

        e.Variables.SetVariable("ChartHeader", chartHeader)
        e.Variables.SetVariable("Evaluation.Temperature", curveSet.Temperature.ToString())

    End Sub
    ''' <summary>
    ''' Adds five rows, one per QC check at indices 0 to 4 of the view. Each icon is drawn into a
    ''' metafile 2 pixels larger than the icon at offset 1,1, leaving a one-pixel margin. The
    ''' control's DC serves only as the reference device and is released before drawing.
    ''' </summary>
    Private Sub PrintPage2(ByVal fitCtrl As IKineticAndAffinityFitView, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal e As PrepareReportSectionEventArgs)
        e.Variables.SetVariable("Type", EvaluationType(mode))

        For pageIndex As Integer = 0 To 4
            Dim row As TableRowItem = e.TableRows.AddTableRow()
            Dim icon As System.Drawing.Icon = fitCtrl(pageIndex).QCImage
            Dim g As Graphics = fitCtrl.CreateGraphics()
            Dim hdc As IntPtr = g.GetHdc()
            Dim mf As New Metafile(hdc, New Drawing.Rectangle(0, 0, icon.Width + 2, icon.Height + 2), Imaging.MetafileFrameUnit.Pixel)
            g.ReleaseHdc(hdc)
            g.Dispose()
            Dim g2 As Graphics = Graphics.FromImage(mf)
            g2.PageUnit = GraphicsUnit.Pixel
            g2.DrawIcon(icon, 1, 1)
            g2.Dispose()
            row.SetColumnVariable("Tables.Image", mf)
            row.SetColumnVariable("Tables.Description", fitCtrl(pageIndex).QCText)
        Next
    End Sub

    ''' <summary>
    ''' Prints the export grid alone when export data is available. Otherwise it prints the report
    ''' and parameters grids, each as its own set of rows.
    ''' </summary>
    Private Sub PrintPage3(ByVal fitCtrl As IKineticAndAffinityFitView, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal printDataForExport As Boolean, ByVal e As PrepareReportSectionEventArgs)
        e.Variables.SetVariable("Type", EvaluationType(mode))
        If printDataForExport Then
            FillReportWithGrid(VARIABLE_DATA_TABLE, "Export Data table", fitCtrl.ExportDataGrid, e)
        Else
            FillReportWithGrid(VARIABLE_DATA_TABLE, "Report table", fitCtrl.ReportGrid, e)

            FillReportWithGrid(VARIABLE_DATA_TABLE, "Parameters table", fitCtrl.ParametersGrid, e)
        End If


    End Sub

    ''' <summary>
    ''' Maps both affinity modes to "Affinity" and both kinetic modes to "Kinetics". Any other value
    ''' gives an empty string.
    ''' </summary>
    Private Function EvaluationType(ByVal mode As EnumsAndHelp.KineticsAffinityMode) As String
        Dim sType As String = String.Empty

        Select Case mode
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                sType = _PRINT_AFFINITY
            Case EnumsAndHelp.KineticsAffinityMode.AffinityScreen
                sType = _PRINT_AFFINITY
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                sType = "Kinetics"
            Case EnumsAndHelp.KineticsAffinityMode.KineticScreen
                sType = "Kinetics"
        End Select
        Return sType

    End Function

    ''' <summary>
    ''' A temporary curve-selection control is loaded with the fit's curve set and refreshed, so
    ''' that its grid can be rendered and then disposed.
    ''' </summary>
    Private Sub PrintPage4(ByVal fit As ModelBase, ByVal e As PrepareReportSectionEventArgs)
        Using diaIRC As New IncludeExcludeCurvesMultipleRmaxControl
            diaIRC.Init(EnumsAndHelp.WizardGridMode.SelectCurves)
            diaIRC.CurveSet = fit.CurveSet
            diaIRC.UpdateGrid(True, True)
            FillReportWithGrid(VARIABLE_DATA_TABLE, "Included and Excluded Curves", diaIRC._gridExcludeIncludeCurves.Grid, e)
        End Using
    End Sub
    ''' <summary>
    ''' Renders a grid as one or more metafiles of the column variable's size and adds one table row
    ''' per metafile. While rendering, frozen columns are removed and frozen rows are capped at one,
    ''' and both are restored afterwards.
    ''' </summary>
    Private Sub FillReportWithGrid(ByVal variableName As String, ByVal tableHeader As String, ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl, ByRef e As PrepareReportSectionEventArgs)
        'Freeze
        Dim oldFrozenCount As Int32
        If grid.Model.Cols.FrozenCount > 0 Then
            oldFrozenCount = grid.Model.Cols.FrozenCount
            grid.Model.Cols.FrozenCount = 0
        End If

        Dim oldRowFrozenCount As Int32
        ' Zero or one frozen row is left as it is; only larger counts are reduced to one.
        If grid.Model.Rows.FrozenCount > 1 Then
            oldRowFrozenCount = grid.Model.Rows.FrozenCount
            grid.Model.Rows.FrozenCount = 1
        End If


        Dim metafileWidth As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.MetafileWidth)
        Dim metafileHeight As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.MetafileHeight)
        Dim mfl As ArrayList = New GridWrapper(grid).CreateMetafiles(metafileWidth, metafileHeight)
        Dim metafileIndex As Integer = 0
        For Each m As Metafile In mfl
            Dim currentRow As TableRowItem = e.TableRows.AddTableRow()
            currentRow.SetColumnVariable(variableName, m)
            metafileIndex = metafileIndex + 1
            ' Split output is numbered. For example, three metafiles under "Report table" become
            ' "Report table, part 1" to "part 3", while a single metafile keeps the bare header.
            If mfl.Count > 1 Then
                currentRow.SetColumnVariable("Tables.PartHeader", tableHeader + ", part " + metafileIndex.ToString())
            Else
                currentRow.SetColumnVariable("Tables.PartHeader", tableHeader)
            End If

        Next
        'Restore frozen columns
        If oldFrozenCount > 0 Then
            grid.Model.Cols.FrozenCount = oldFrozenCount
        End If
        ' Rows are restored only when more than one was frozen, which matches the cap applied
        ' above.
        If oldRowFrozenCount > 1 Then
            grid.Model.Rows.FrozenCount = oldRowFrozenCount
        End If
    End Sub

#End Region

End Module
