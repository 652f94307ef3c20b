' Runs a solvent correction on reference-subtracted sensorgrams as an evaluation item. Initialize
' turns two configuration sections into bit masks of cycle types and injection types to correct.
' InitSolventCorrectionCurves groups solvent-correction reference curves into CommonReferenceItem
' objects keyed by reference curve name. CalculateCorrection cuts each reference curve and its
' reference-subtracted curves at the injections to correct, subtracts correction responses from
' the during-injection segments, and writes new curves with a " corr" suffix. The included cycles,
' extrapolation range, per-reference settings and flagged sensorgrams are saved to and restored
' from XML. LoadFromXML must rebuild the reference items before it restores their sections,
' because it finds them by curve name.
Imports System.Collections.Specialized
Imports System.ComponentModel

Imports System.Xml


Imports Solrato.ConfigurationManagement
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.XmlManagement
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
' Util of the X100 evaluation (the data management base has a module of the same name)
Imports Util = Solrato.X100.Evaluation.[Shared].Util

Public Class SolventCorrection
  Inherits EvaluationItemBase

#Region "Class variables"

  ''' <summary>
  ''' Maps a reference curve name to its CommonReferenceItem. It is filled by
  ''' InitSolventCorrectionCurves and read by every accessor, the chart and the correction.
  ''' </summary>
  Private _commonReferenceCollections As Hashtable
  ''' <summary>
  ''' Cycle keys, each made of the file number, a hyphen and the cycle name. When the list is empty,
  ''' InitSolventCorrectionCurves selects every solvent correction cycle instead.
  ''' </summary>
  Private _includedCycles As StringCollection
  ''' <summary>
  ''' Snapshot of the settings that were last accepted or opened. OnEdit reloads it when the dialog
  ''' is cancelled.
  ''' </summary>
  Private _settings As XmlSection
  ''' <summary>
  ''' Maps a reference-subtracted curve name to the even index of its start marker in _markerStyles,
  ''' so every cycle of that curve gets the same marker pair.
  ''' </summary>
  Private _curveNameToMarkerStyleIndex As Hashtable

  ''' <summary>
  ''' Used in pairs: a start marker at an even index and an end marker at the next index. With eight
  ''' entries, the pairs are (0,1), (2,3), (4,5) and (6,7).
  ''' </summary>
  Private _markerStyles As BchartLib.psMarkerStyle() = {BchartLib.psMarkerStyle.psStyleCircle, BchartLib.psMarkerStyle.psStylePlus, BchartLib.psMarkerStyle.psStyleSquareFilled, BchartLib.psMarkerStyle.psStyleTriangleFilled, BchartLib.psMarkerStyle.psStyleTriangleInverted, BchartLib.psMarkerStyle.psStyleTriangleInvertedFilled, BchartLib.psMarkerStyle.psStyleDiamondFilled, BchartLib.psMarkerStyle.psStyleDiamond}
  Private _markerStyleIndex As Integer
  ''' <summary>
  ''' Picked in rotation through _colorIndex Mod 20, so the 21st color request wraps back to
  ''' DarkRed.
  ''' </summary>
  Private _colors As Color() = {Color.DarkRed, Color.DarkBlue, Color.DarkGreen, _
    Color.DarkCyan, Color.DarkMagenta, Color.DarkGray, _
    Color.DarkGoldenrod, Color.Aquamarine, Color.Chocolate, _
    Color.DarkGray, Color.Crimson, Color.BlueViolet, _
    Color.Brown, Color.Red, Color.DeepPink, Color.DarkTurquoise, _
    Color.ForestGreen, Color.Firebrick, Color.Green, Color.Black}
  Private _colorIndex As Integer

  ''' <summary>
  ''' Shared fields, so every instance of this class reads and writes the same values. Initialize
  ''' resets the range and recomputes the file flag.
  ''' </summary>
  Private Shared _extrapolationRange As Integer
  Private Shared _multipleFiles As Boolean

  Private _resultsWindow As ResultsWindow
  ''' <summary>
  ''' SensorgramOutsideRangeItem entries for corrected curves that had points marked outside the
  ''' correction curve. CalculateCorrection rebuilds the list, and it is saved as a
  ''' semicolon-separated string.
  ''' </summary>
  Private _sensorgramsOutsideRange As ArrayList

#End Region

#Region " Name "

  ''' <summary>
  ''' Appended to a reference-subtracted curve's name to name its corrected copy.
  ''' </summary>
  Private Const CORRECTED_SUFFIX As String = " corr"

#End Region

#Region "Assembly specific constants"

  ''' <summary>
  ''' Bit masks built by OR-ing the parsed enum values from configuration.
  ''' GetCyclesToCorrectSelection and GetInjectionsToCorrect test against them.
  ''' </summary>
  Private _cycleASPsToCorrect As Integer
  Private _injectionTypesToCorrect As Integer

  Private Const _CYCLE_ASPS_TO_CORRECT As String = "CycleASPsToCorrect"
  Private Const _INJECTION_TYPES_TO_CORRECT As String = "InjectionTypesToCorrect"

#End Region

#Region "EvaluationItemBase Overrides"

  ''' <summary>
  ''' Resets all per-item state and builds the two correction masks. This must happen before any
  ''' other member runs.
  ''' </summary>
  Protected Overrides Sub Initialize()
    _name = "Solvent Correction"

    _commonReferenceCollections = New Hashtable
    _includedCycles = New StringCollection
    _curveNameToMarkerStyleIndex = New Hashtable
    _sensorgramsOutsideRange = New ArrayList
    _markerStyleIndex = 0
    _colorIndex = 0
    _extrapolationRange = 0
    ' Set from the data reader's result file count. It decides whether the File columns are shown
    ' and whether the grid sorts by file.
    _multipleFiles = _dataReader.NumberOfResultFiles > 1

#Region "Assembly specific function"

    _cycleASPsToCorrect = 0
    Dim section As XmlSection
    Dim aspType As CycleASP
    Dim injType As InjectionType

    ' Each child node's text must be a CycleASP member name, otherwise Enum.Parse throws. For
    ' example, names whose values are 1 and 4 give a mask of 5.
    section = CType(ConfigurationManager.Instance.GetSection(_CYCLE_ASPS_TO_CORRECT), XmlSection)
    For Each cycleNode As XmlNode In section.GetChildNodes
      aspType = CType([Enum].Parse(GetType(CycleASP), cycleNode.InnerText), CycleASP)
      _cycleASPsToCorrect = _cycleASPsToCorrect Or aspType
    Next

    _injectionTypesToCorrect = 0
    ' The same folding is applied to injection types. An empty section leaves the mask at 0, and
    ' then no injection passes the test in GetInjectionsToCorrect.
    section = CType(ConfigurationManager.Instance.GetSection(_INJECTION_TYPES_TO_CORRECT), XmlSection)
    For Each injectionNode As XmlNode In section.GetChildNodes
      injType = CType([Enum].Parse(GetType(InjectionType), injectionNode.InnerText), InjectionType)
      _injectionTypesToCorrect = _injectionTypesToCorrect Or injType
    Next

#End Region

  End Sub

  ''' <summary>
  ''' Creation path: check the data, build the curves from the included solvent correction cycles,
  ''' then let the user confirm in the dialog.
  ''' </summary>
  Protected Overrides Sub OnCreate(ByVal parent As Form, ByRef cancel As Boolean)
    Dim errorMessage As String = ""

    ' Set to True first so that each early exit and a dialog cancel both abort the creation. Only
    ' an OK result clears it.
    cancel = True
    If Not IsSolventCorrectionPossible(errorMessage) Then
      Util.EvalMessageBox(errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Exit Sub
    End If
    If Not InitSolventCorrectionCurves(False, errorMessage) Then
      Util.EvalMessageBox(errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Exit Sub
    End If

    Dim dialog As SolventCorrectionDialog
    dialog = New SolventCorrectionDialog
    If dialog.DoModal(parent, Me) = DialogResult.OK Then
      ' A fresh section is written on each OK, so _settings always mirrors the state the user just
      ' accepted.
      _settings = New XmlSection("<SolventCorrection></SolventCorrection>")
      SaveAsXML(_settings)
      _resultsWindow = New ResultsWindow(Me)
      _resultsWindow.UpdateResults()
      _evaluationManager.Update(UpdateType.GuiUpdate)
      cancel = False
    End If
  End Sub

  ''' <summary>
  ''' Returns True only when the user confirms. Before the dialog opens, the saved settings are
  ''' reapplied so that it starts from the last accepted state.
  ''' </summary>
  Protected Overrides Function OnEdit(ByVal parent As Form) As Boolean
    Dim errorMessage As String = ""
    If Not IsSolventCorrectionPossible(errorMessage) Then
      Util.EvalMessageBox(errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Return False
    End If

    LoadFromXML(_settings, RestoreSettings.Edit)
    Dim dialog As SolventCorrectionDialog

    dialog = New SolventCorrectionDialog
    If dialog.DoModal(parent, Me) = DialogResult.OK Then
      _settings = New XmlSection("<SolventCorrection></SolventCorrection>")
      SaveAsXML(_settings)
      _resultsWindow.UpdateResults()
      _evaluationManager.Update(UpdateType.GuiUpdate)
      Return True
    Else
      InitSolventCorrectionCurves(False, Nothing)
      LoadFromXML(_settings, RestoreSettings.Edit)
      Return False
    End If
  End Function

  ''' <summary>
  ''' Closes the results window and drops the collections it displayed. The included cycles and
  ''' settings are kept.
  ''' </summary>
  Protected Overrides Sub OnClose()
    _resultsWindow.Close()

    _commonReferenceCollections = Nothing
    _curveNameToMarkerStyleIndex = Nothing
    _resultsWindow = Nothing
    _sensorgramsOutsideRange = Nothing
  End Sub

  ''' <summary>
  ''' A silent removal skips both the confirmation prompt and the GUI refresh. In both cases every
  ''' corrected sensorgram is deleted.
  ''' </summary>
  Protected Overrides Function OnRemove(ByVal silent As Boolean) As Boolean
    If Not silent Then
      If Util.EvalMessageBox("Removing the solvent correction will remove all corrected sensorgrams.", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
        Return False
      End If
    End If

    RemoveAllCorrectedCurves()

    If Not silent Then
      _evaluationManager.Update(UpdateType.GuiUpdate)
    End If
    Return True
  End Function

  Protected Overrides Sub OnShowResults(ByVal MDIParent As Form)
    _resultsWindow.Show(MDIParent)
  End Sub

  Protected Overrides Sub SaveItemSpecific(ByRef section As XmlSection)
    SaveAsXML(section)
  End Sub

  ''' <summary>
  ''' Opening from a saved evaluation uses Open mode, which also includes curves from excluded
  ''' cycles. The section is kept as the snapshot for later edits.
  ''' </summary>
  Protected Overrides Sub OpenItemSpecific(ByVal section As XmlSection)
    LoadFromXML(section, RestoreSettings.Open)
    _settings = section
    _name = "Solvent Correction"
    _resultsWindow = New ResultsWindow(Me)
    _resultsWindow.UpdateResults()
  End Sub

  ''' <summary>
  ''' A method stores only an empty SolventCorrection element. When the method is opened,
  ''' OpenFromMethodItemSpecific recomputes everything from the data.
  ''' </summary>
  Protected Overrides Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)
    section.AddChildSection(New XmlSection("<SolventCorrection></SolventCorrection>"))
  End Sub

  Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
    Dim previewGenerator As New EvalItemPreviewGenerator
    previewGenerator.AddUnderlinedRow("Solvent correction")
    evalItemPreview = previewGenerator.ToString()
    Return True
  End Function

  ''' <summary>
  ''' Runs the same checks as OnCreate but with no dialog. The correction is calculated right away,
  ''' and any problem is reported through message instead of a message box.
  ''' </summary>
  Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As XmlSection,
                                                     ByRef cancel As Boolean,
                                                     ByRef message As String)

    Dim errorMessage As String = ""
    ' Any exception leaves cancel True, and message is set to the exception text.
    Try
      cancel = True

      If Not IsSolventCorrectionPossible(errorMessage) Then
        message = errorMessage
        Exit Sub
      End If

      If Not InitSolventCorrectionCurves(False, errorMessage) Then
        message = errorMessage
        Exit Sub
      End If
      CalculateCorrection()

      _settings = New XmlSection("<SolventCorrection></SolventCorrection>")
      SaveAsXML(_settings)
      _resultsWindow = New ResultsWindow(Me)
      _resultsWindow.UpdateResults()

      cancel = False
    Catch ex As Exception
      cancel = True
      message = ex.Message
    End Try
  End Sub

  ''' <summary>
  ''' Left empty on purpose, so the fixed name set in Initialize and OpenItemSpecific stays.
  ''' </summary>
  Protected Overrides Sub updateName()
    'No need to update the name when using markreference items for solvent correction.
  End Sub

  Protected Overrides Sub Print(ByVal e As PrepareReportSectionEventArgs)
    _resultsWindow.Print(e)
  End Sub

  Public Overrides Sub UpdatePrintSections()
    ClearAllPrintSections()
    AddPrintSection("Solvent Correction", _classDisplayName, PrintInclusionStatus.UseOnlyResultsPictures)
  End Sub

#End Region

#Region " Methods for GUI"

  ''' <summary>
  ''' Opens a modal chart with the curve and its reference curve from the same file and cycle. After
  ''' it closes, the help navigator is pointed back at the Settings topic without being opened if it
  ''' was closed.
  ''' </summary>
  Friend Sub ShowSensorgram(ByVal parent As Form, ByVal solventCorrectionCurve As SolventCorrectionCurveItem)
    Dim sensorgramForm As New ShowSensorgramForm(_dataReader)
    sensorgramForm.DisplayReportPointIDs = True
    sensorgramForm.AddSensorgram(solventCorrectionCurve.FileIndex, solventCorrectionCurve.CycleNumber, solventCorrectionCurve.CurveName, "Sensorgrams")
    sensorgramForm.AddSensorgram(solventCorrectionCurve.FileIndex, solventCorrectionCurve.CycleNumber, solventCorrectionCurve.ReferenceCurveName, "Sensorgrams")
    sensorgramForm.DoModal(parent, "Sensorgrams", "SolventCorrection_" & HelpTopic.ShowSensorgrams.ToString, 800, 600)

    ShowHelpTopic(_resultsWindow, HelpTopic.Settings, False)
  End Sub

  ''' <summary>
  ''' Rebuilds the grid from scratch. Grid rows start at 1 because row 0 holds the headers. After
  ''' the rows are filled, they are sorted by curve, then cycle, then file when several files are
  ''' loaded.
  ''' </summary>
  Friend Sub FillGrid(ByVal gridWrapper As GridWrapper)
    Dim syncGrid As Syncfusion.Windows.Forms.Grid.GridControl = gridWrapper.Grid
    gridWrapper.BeginUpdate()
    syncGrid.RowCount = TotalNumberOfCurves() ' Remove all rows and add one for each curve. 
    Dim row As Integer = 1
    For Each curve As SolventCorrectionCurveItem In SolventCorrectionCurves()
      curve.DisplayInGrid(gridWrapper.Grid, row)
      row = row + 1
    Next
    gridWrapper.MultiColumnSort(False, COL_CURVE, ListSortDirection.Ascending)
    gridWrapper.MultiColumnSort(False, COL_CYCLE, ListSortDirection.Ascending)
    If MultipleFiles Then gridWrapper.MultiColumnSort(False, COL_FILE, ListSortDirection.Ascending)
    gridWrapper.EndUpdate(True)
  End Sub

  ''' <summary>
  ''' Refreshes the rows already in the grid without changing their order. Each row must carry its
  ''' SolventCorrectionCurveItem in the Tag of the COL_CURVE_TAG cell.
  ''' </summary>
  Friend Sub UpdateGrid(ByVal gridWrapper As GridWrapper)
    Dim syncGrid As Syncfusion.Windows.Forms.Grid.GridControl = gridWrapper.Grid
    gridWrapper.BeginUpdate()
    Dim rpRangeCurveItem As SolventCorrectionCurveItem
    For row As Integer = 1 To syncGrid.RowCount
      rpRangeCurveItem = CType(syncGrid(row, COL_CURVE_TAG).Tag, SolventCorrectionCurveItem)
      rpRangeCurveItem.DisplayInGrid(syncGrid, row)
    Next
    gridWrapper.EndUpdate(True)
  End Sub

  ''' <summary>
  ''' Clears all curves, points and cursors, and both mapping tables, before redrawing. This keeps
  ''' the tables from pointing at chart objects that no longer exist. Report point ranges are drawn
  ''' for every reference item, not only for the selected curves.
  ''' </summary>
  Friend Sub UpdateChart(ByVal chart As AxBchartLib.AxBchart, _
                         ByVal selectedCurves As ArrayList, _
                         ByVal showRptRange As Boolean, _
                         ByRef chartCurveMapping As Hashtable, _
                         ByRef chartCursorMapping As Hashtable, _
                         ByVal zoomLock As Boolean)
    BChart5.cCrvDeleteAll(chart.lChart)
    BChart5.cPointRemoveAll(chart.lChart)
    BChart5.cCursorDeleteAll(chart.lChart)
    chartCurveMapping.Clear()
    chartCursorMapping.Clear()
    For Each curve As SolventCorrectionCurveItem In selectedCurves
      curve.DrawCurve(chart, chartCurveMapping)
    Next
    If showRptRange Then
      For Each commonRef As CommonReferenceItem In _commonReferenceCollections.Values
        commonRef.DrawReportPointRange(chart, chartCursorMapping)
      Next
    End If
    BChart5Util.BChartRescale(chart, zoomLock, 80, 16)
  End Sub

  ''' <summary>
  ''' Each LabelText applies to the label chosen by the LabelId set just before it, so each pair
  ''' must stay in that order.
  ''' </summary>
  Friend Sub InitChart(ByVal chart As AxBchartLib.AxBchart, ByVal mode As WindowMode)
    With chart
      .LabelId = 0
      .LabelText = "RU"
      .LabelId = 3
      .LabelOrientation = 3
      .LabelText = "Response (Act-Ref)"
      .LabelId = 6
      .LabelText = "Response (Ref)"
      .LabelId = 7
      .LabelText = "RU"
      ' active popup menu
      .AllowPopupMenu = True
      ' The context menu with include/exclude and Show Sensorgrams entries is added only in
      ' Settings mode. The Results window gets no custom menu items.
      If mode = WindowMode.Settings Then
          .CustomMenuClear()
          .CustomMenuAdd("Exclude point", 2, True)
          .CustomMenuAdd("Include point", 1, True)
          .CustomMenuAdd("Exclude curve", 4, True)
          .CustomMenuAdd("Include curve", 3, True)
          .CustomMenuAdd("-", 5, True)
          .CustomMenuAdd("Show Sensorgrams", 6, True)
      End If
      BChart5Util.BChartRescaleInitialize(chart)
    End With
  End Sub

  ''' <summary>
  ''' Sets up the six-column curve grid. Column 0 is hidden, and the Included checkbox column can be
  ''' edited only in Settings mode. Every other column is read-only.
  ''' </summary>
  Friend Sub InitGrid(ByVal gridWrapper As GridWrapper, ByVal mode As WindowMode)
    Dim syncGrid As Syncfusion.Windows.Forms.Grid.GridControl = gridWrapper.Grid

    gridWrapper.BeginUpdate()

    'Look and feel
    syncGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    syncGrid.TableStyle.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
    syncGrid.Cols.Hidden(0) = True
    syncGrid.Model.Properties.BackgroundColor = Color.White ' Render background after last column and row
    syncGrid.HorizontalThumbTrack = True
    syncGrid.VerticalThumbTrack = True
    syncGrid.ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None
    syncGrid.SelectCellsMouseButtonsMask = MouseButtons.Left
    syncGrid.ControllerOptions = syncGrid.ControllerOptions And Not Syncfusion.Windows.Forms.Grid.GridControllerOptions.SelectCells
    syncGrid.WantTabKey = True
    syncGrid.CommandStack.Enabled = False
    syncGrid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GotFocus
    gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True

    gridWrapper.SetMultiColumnSortEnabled(True)
    syncGrid.CellModels.Add("ColumnHeaderCell", New Syncfusion.Windows.Forms.Grid.GridSortColumnHeaderCellModel(syncGrid.Model))
    Dim formats As Syncfusion.Windows.Forms.Grid.GridDragDropFlags = Syncfusion.Windows.Forms.Grid.GridDragDropFlags.Text
    syncGrid.Model.CutPaste.ClipboardFlags = syncGrid.Model.CutPaste.ClipboardFlags Or formats

    'Settings
    Select Case mode
      Case WindowMode.Settings
        syncGrid.ListBoxSelectionMode = SelectionMode.MultiExtended
      Case WindowMode.Results
        ' nop
    End Select

    syncGrid.ColCount = 6

    syncGrid(0, COL_CHECK).Text = "Included"
    syncGrid.ColWidths(COL_CHECK) = 70
    syncGrid.ColStyles(COL_CHECK).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
    syncGrid.ColStyles(COL_CHECK).CellType = "CheckBox"
    syncGrid.ColStyles(COL_CHECK).CheckBoxOptions = New Syncfusion.Windows.Forms.Grid.GridCheckBoxCellInfo(GRID_CHECKED, GRID_NOT_CHECKED, "", True)
    Select Case mode
      Case WindowMode.Settings
        syncGrid.ColStyles(COL_CHECK).Enabled = True
      Case WindowMode.Results
        syncGrid.ColStyles(COL_CHECK).Enabled = False
    End Select

    syncGrid(0, COL_FILE).Text = "File"
    syncGrid.ColWidths(COL_FILE) = 50
    syncGrid.ColStyles(COL_FILE).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
    ' The File column is shown only when more than one result file is loaded.
    syncGrid.HideCols(COL_FILE) = Not MultipleFiles ' Hide column only for single file case.
    syncGrid.ColStyles(COL_FILE).Enabled = False

    syncGrid(0, COL_CYCLE).Text = "Cycle"
    syncGrid.ColWidths(COL_CYCLE) = 60
    syncGrid.ColStyles(COL_CYCLE).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
    syncGrid.ColStyles(COL_CYCLE).Enabled = False

    syncGrid(0, COL_CURVE).Text = "Curve"
    syncGrid.ColWidths(COL_CURVE) = 60
    syncGrid.ColStyles(COL_CURVE).Enabled = False

    syncGrid(0, COL_CHI2).Text = "Chi² (RU²)"
    syncGrid.ColWidths(COL_CHI2) = 80
    syncGrid.ColStyles(COL_CHI2).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
    syncGrid.ColStyles(COL_CHI2).Format = "G4"
    syncGrid.ColStyles(COL_CHI2).Enabled = False

    syncGrid(0, COL_Y0).Text = "Y0 (RU)"
    syncGrid.ColWidths(COL_Y0) = 70
    syncGrid.ColStyles(COL_Y0).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
    syncGrid.ColStyles(COL_Y0).Format = "F1"
    syncGrid.ColStyles(COL_Y0).Enabled = False


    gridWrapper.EndUpdate(True)
  End Sub

  ''' <summary>
  ''' Sets up the grid of flagged sensorgrams: a hidden first column, then File (hidden for a single
  ''' file), Cycle and Curve.
  ''' </summary>
  Friend Sub InitSensorgramsOutsideRangeGrid(ByVal gridWrapper As GridWrapper)
    Dim syncGrid As Syncfusion.Windows.Forms.Grid.GridControl = gridWrapper.Grid

    gridWrapper.BeginUpdate()

    'Look and feel
    syncGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    syncGrid.TableStyle.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
    syncGrid.Cols.Hidden(0) = True
    syncGrid.Model.Properties.BackgroundColor = Color.White ' Render background after last column and row
    syncGrid.HorizontalThumbTrack = True
    syncGrid.VerticalThumbTrack = True
    syncGrid.ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None
    syncGrid.SelectCellsMouseButtonsMask = MouseButtons.Left
    syncGrid.ControllerOptions = syncGrid.ControllerOptions And Not Syncfusion.Windows.Forms.Grid.GridControllerOptions.SelectCells
    syncGrid.WantTabKey = True
    syncGrid.CommandStack.Enabled = False
    syncGrid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GotFocus
    gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True

    syncGrid.ColCount = 4

    syncGrid(0, 1).Text = ""
    syncGrid.HideCols(1) = True

    syncGrid(0, 2).Text = "File"
    syncGrid.ColWidths(2) = 50
    syncGrid.ColStyles(2).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
    syncGrid.HideCols(2) = Not MultipleFiles ' Hide column only for single file case.

    syncGrid(0, 3).Text = "Cycle"
    syncGrid.ColWidths(3) = 60
    syncGrid.ColStyles(3).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right

    syncGrid(0, 4).Text = "Curve"
    syncGrid.ColWidths(4) = 60

    gridWrapper.EndUpdate(False)
  End Sub

  ''' <summary>
  ''' Sets one row per flagged sensorgram, starting at row 1, in the list's current order.
  ''' CalculateCorrection sorts that list after filling it.
  ''' </summary>
  Friend Sub UpdateSensorgramsOutsideRangeGrid(ByVal gridWrapper As GridWrapper)
    Dim syncGrid As Syncfusion.Windows.Forms.Grid.GridControl = gridWrapper.Grid
    With syncGrid
      gridWrapper.BeginUpdate()
      .RowCount = _sensorgramsOutsideRange.Count
      Dim row As Integer = 1
      For Each sroi As SensorgramOutsideRangeItem In _sensorgramsOutsideRange
        sroi.DisplayInGrid(syncGrid, row)
        row = row + 1
      Next
      gridWrapper.EndUpdate(True)
    End With
  End Sub

#End Region

#Region " Initialization "

  ''' <summary>
  ''' Returns False with a message in three cases: no solvent correction cycles, none of them
  ''' included, or no reference-subtracted curves in the data at all.
  ''' </summary>
  Private Function IsSolventCorrectionPossible(ByRef errorMessage As String) As Boolean
    Dim cycleCounter As Integer = 0
    Dim cycleIncludedCounter As Integer = 0
    Dim selection As New DataSelection
    Dim cycle As CycleItem

    selection.AddCycleASP(CycleASP.SolventCorrection)
    For Each cycle In _dataReader.GetCycles(selection)
      cycleCounter = cycleCounter + 1
      If cycle.IsIncluded Then
        cycleIncludedCounter += 1
      End If
    Next

    If cycleCounter = 0 Then
      errorMessage = _
          "The result file does not contain any solvent correction cycles." _
          & " Data cannot be corrected."
      Return False
    ElseIf cycleIncludedCounter = 0 Then
      errorMessage = _
          "The result file does not contain any included solvent correction cycles." _
          & " Data cannot be corrected."
      Return False
    End If

    ' The same selection object is cleared and reused, so the curve check is not limited to the
    ' solvent correction cycles.
    selection.Clear()
    selection.AddCurveType(CurveType.ReferenceSubtracted)
    If _dataReader.GetCurves(selection).Count = 0 Then
      errorMessage = _
          "The result file does not contain any reference-subtracted sensorgrams." _
          & " Data cannot be corrected."
      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' Rebuilds every CommonReferenceItem, and the color and marker counters, from the reference and
  ''' reference-subtracted curves of the selected cycles. With allCycles False, only included cycles
  ''' contribute curves and _includedCycles is replaced by the cycles found. With allCycles True,
  ''' the list is kept and excluded cycles contribute as well. Returns False when some
  ''' reference-subtracted curve name gets no included correction curve.
  ''' </summary>
  Private Function InitSolventCorrectionCurves(ByVal allCycles As Boolean, ByRef errorMessage As String) As Boolean

    'Will initialize the class member _commonReferenceCollections with CommonReferenceLists
    _commonReferenceCollections.Clear()
    _curveNameToMarkerStyleIndex.Clear()
    _markerStyleIndex = 0
    _colorIndex = 0

    _extrapolationRange = 0

    Dim referenceDataSelection As New DataSelection
    referenceDataSelection.AddCurveType(CurveType.Reference)

    Dim referenceSubtractedDataSelection As DataSelection
    Dim commonReference As CommonReferenceItem
    Dim curveColor As Color
    Dim solventStartMarker, solventEndMarker As BchartLib.psMarkerStyle
    ' Both selections are built from _includedCycles before the list is rebuilt below, so an
    ' earlier cycle list, such as one read by LoadFromXML, limits which cycles are read.
    If _includedCycles.Count = 0 Then
      referenceDataSelection.AddCycleASP(CycleASP.SolventCorrection)
    Else
      For Each cycle As String In _includedCycles
        referenceDataSelection.AddCycle(Util.GetFileNumber(cycle), Util.GetCycleNumber(cycle))
      Next
    End If

    referenceSubtractedDataSelection = New DataSelection
    referenceSubtractedDataSelection.AddCurveType(CurveType.ReferenceSubtracted)
    If _includedCycles.Count = 0 Then
      referenceSubtractedDataSelection.AddCycleASP(CycleASP.SolventCorrection)
    Else
      For Each cycle As String In _includedCycles
        referenceSubtractedDataSelection.AddCycle(Util.GetFileNumber(cycle), Util.GetCycleNumber(cycle))
      Next
    End If

    ' The list is rebuilt from the cycles that the reference selection returns, so keys that match
    ' no cycle are dropped.
    If Not allCycles Then
      _includedCycles.Clear()
      For Each cycle As CycleItem In _dataReader.GetCycles(referenceDataSelection)
        _includedCycles.Add(cycle.FileNumber.ToString + "-" + cycle.Name)
      Next
    End If

    'Look for all reference curve names and associate a markreference for each name
    For Each referenceCurve As CurveItem In _dataReader.GetCurves(referenceDataSelection)
      If _commonReferenceCollections.ContainsKey(referenceCurve.Name) Then
        commonReference = CType(_commonReferenceCollections(referenceCurve.Name), CommonReferenceItem)
      Else
        ' One color goes to the CommonReferenceItem when its name first appears, and then one to
        ' each included reference curve. With one reference name in three cycles, the colors used
        ' are indices 0, 1, 2 and 3.
        curveColor = _colors(_colorIndex Mod _colors.Length) ' Take a color for the common report point
        _colorIndex += 1
        commonReference = New CommonReferenceItem(referenceCurve.Name, Me, curveColor)
        _commonReferenceCollections.Add(referenceCurve.Name, commonReference)
      End If

      If referenceCurve.Cycle.IsIncluded Or allCycles Then
        curveColor = _colors(_colorIndex Mod _colors.Length) 'Take a color for the markreference
        commonReference.AddReferenceCurve(referenceCurve, curveColor)
        _colorIndex += 1
      End If
    Next

    For Each referenceSubtractedCurve As CurveItem In _dataReader.GetCurves(referenceSubtractedDataSelection)
      ' A new curve name takes the next even marker index mod 8, and the counter moves by 2. The
      ' fifth distinct name therefore reuses pair (0,1).
      If referenceSubtractedCurve.Cycle.IsIncluded Or allCycles Then

        'Look if a markerStyle has already been attributed to the curve
        If _curveNameToMarkerStyleIndex.ContainsKey(referenceSubtractedCurve.Name) Then
          Dim markerStyleIndex As Integer
          markerStyleIndex = CInt(_curveNameToMarkerStyleIndex(referenceSubtractedCurve.Name))
          solventStartMarker = _markerStyles(markerStyleIndex)
          solventEndMarker = _markerStyles(markerStyleIndex + 1)
        Else
          Dim markerStyleIndex As Integer
          markerStyleIndex = _markerStyleIndex Mod _markerStyles.Length 'Take a style for the first report Point
          solventStartMarker = _markerStyles(markerStyleIndex)
          solventEndMarker = _markerStyles(markerStyleIndex + 1)
          _curveNameToMarkerStyleIndex.Add(referenceSubtractedCurve.Name, markerStyleIndex)
          _markerStyleIndex += 2
        End If

        ' This lookup by reference curve name relies on the first loop having registered an item
        ' for that name.
        commonReference = CType(_commonReferenceCollections(referenceSubtractedCurve.ReferenceCurveName), _
                                CommonReferenceItem)
        commonReference.AddReferenceSubtractedCurve(referenceSubtractedCurve, solventStartMarker, solventEndMarker)
      End If
    Next

    'Check that at least one curve could be built
    Dim totalNumberOfIncludedCurves As Integer
    ' Each reference-subtracted curve name must have at least one included correction curve,
    ' summed over all reference items. The first name with none stops the check.
    For Each curveName As String In _curveNameToMarkerStyleIndex.Keys
      totalNumberOfIncludedCurves = 0
      For Each commonRef As CommonReferenceItem In _commonReferenceCollections.Values
        totalNumberOfIncludedCurves += commonRef.TotalNumberOfIncludedCurves(curveName)
      Next
      If totalNumberOfIncludedCurves = 0 Then
        errorMessage = "No solvent correction curves could be created for curve " & curveName & " . Correction cannot be performed."
        Return False
      End If
    Next

    Return True
  End Function

#End Region

#Region " Accessors "

  ''' <summary>
  ''' Searches the reference items one after another and returns the first match for the id, or
  ''' Nothing if no item has it.
  ''' </summary>
  Friend Function GetSolventCorrectionCurve(ByVal curveId As Integer) As SolventCorrectionCurveItem
    For Each curveName As String In _commonReferenceCollections.Keys
      Dim solCorrcurve As SolventCorrectionCurveItem = CType(_commonReferenceCollections(curveName), CommonReferenceItem).GetSolventCorrectionCurve(curveId)
      If solCorrcurve IsNot Nothing Then Return solCorrcurve
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Concatenates the curves of all reference items in the Hashtable's enumeration order. FillGrid
  ''' sorts the rows afterwards.
  ''' </summary>
  Friend Function SolventCorrectionCurves() As ArrayList
    Dim curves As New ArrayList ' of type SolventCorrectionCurveItem
    For Each cri As CommonReferenceItem In _commonReferenceCollections.Values
      curves.AddRange(cri.SolventCorrectionCurves())
    Next
    Return curves
  End Function

  Private Function TotalNumberOfCurves() As Integer
    Return SolventCorrectionCurves.Count
  End Function

  ''' <summary>
  ''' Returns Nothing when the reference name is unknown. CalculateCorrection then skips that
  ''' reference-subtracted curve.
  ''' </summary>
  Private Function GetClosestSolventCorrectionCurve(ByVal fileIndex As Integer, _
                                                    ByVal cycleNumber As Integer, _
                                                    ByVal curveName As String, _
                                                    ByVal referenceCurveName As String) As SolventCorrectionCurveItem
    Dim cri As CommonReferenceItem = CType(_commonReferenceCollections(referenceCurveName), CommonReferenceItem)
    If cri Is Nothing Then Return Nothing
    Return cri.GetClosestSolventCorrectionCurve(fileIndex, cycleNumber, curveName)
  End Function

#End Region

#Region " Save/Open "

  ''' <summary>
  ''' Writes the included cycles and the flagged sensorgrams as semicolon-joined strings with the
  ''' trailing separator cut off, and writes each reference item as a child section under
  ''' References.
  ''' </summary>
  Private Sub SaveAsXML(ByVal section As XmlSection)
    Dim includedCyclesString As String = ""
    For Each cycle As String In _includedCycles
      includedCyclesString = includedCyclesString & cycle & ";"
    Next
    includedCyclesString = includedCyclesString.Substring(0, includedCyclesString.Length - 1)
    section.AddChildNode("IncludedCycles", includedCyclesString, XmlSectionValueNodeType.TextNode)

    section.AddChildNode("ExtrapolationRange", _extrapolationRange)

    Dim referencesSection As XmlSection = New XmlSection("<References></References>")
    Dim sectionCommonReference As XmlSection
    For Each commonReference As CommonReferenceItem In _commonReferenceCollections.Values
      sectionCommonReference = commonReference.SaveAsXML()
      referencesSection.AddChildSection(sectionCommonReference)
    Next
    section.AddChildSection(referencesSection)

    Dim sensorgramsOutsideRangeString As String = ""
    For Each sroi As SensorgramOutsideRangeItem In _sensorgramsOutsideRange
      sensorgramsOutsideRangeString += sroi.Save() + ";"
    Next
    ' The cut is made only when the string has content, so no flagged sensorgrams are saved as an
    ' empty string. LoadFromXML tests for that empty string.
    If sensorgramsOutsideRangeString.Length > 1 Then sensorgramsOutsideRangeString = sensorgramsOutsideRangeString.Substring(0, (sensorgramsOutsideRangeString.Length - 1))
    section.AddChildNode("SensorgramsOutsideRange", sensorgramsOutsideRangeString, XmlSectionValueNodeType.TextNode)
  End Sub

  ''' <summary>
  ''' Restores the settings in a set order: cycle keys first, then the rebuilt reference items, then
  ''' the extrapolation range, then each item's own section, then the flagged sensorgrams.
  ''' </summary>
  Private Sub LoadFromXML(ByVal section As XmlSection, ByVal mode As RestoreSettings)
    'Cycles included in solvent correction
    Dim includedCyclesString As String() = section.GetString("IncludedCycles").Split(";".ToCharArray())
    ' Keys are appended to whatever _includedCycles already holds. In Edit mode, the
    ' InitSolventCorrectionCurves(False) call below rebuilds the list from the cycles those keys
    ' select.
    For Each cycle As String In includedCyclesString
      _includedCycles.Add(cycle)
    Next

    'Reference curves linked to reference subtracted curves
    Select Case mode
      Case RestoreSettings.Edit
        InitSolventCorrectionCurves(False, Nothing)
      Case RestoreSettings.Open
        InitSolventCorrectionCurves(True, Nothing)
    End Select

    'Extrapolation range and Report point ranges can be restored
    _extrapolationRange = section.GetInteger("ExtrapolationRange")

    'Restore report point ranges.
    Dim referencesSection As XmlSection
    referencesSection = section.GetSection("References")
    Dim curveName As String
    For Each referenceNode As XmlNode In referencesSection.GetChildNodes
      ' Each saved reference node is matched to its rebuilt item through its CurveName attribute,
      ' so the reference items must exist before this loop runs.
      curveName = referenceNode.Attributes("CurveName").Value
      CType(_commonReferenceCollections(curveName), CommonReferenceItem).LoadFromXML(New XmlSection(referenceNode), mode)
    Next

    'Restore sensorgrams outside report point range indicators
    _sensorgramsOutsideRange.Clear()
    Dim serializedSensorgramsOutsideRangeString As String = section.GetString("SensorgramsOutsideRange")
    If serializedSensorgramsOutsideRangeString <> "" Then
      Dim serializedSensorgramsOutsideRange As String() = serializedSensorgramsOutsideRangeString.Split(";".ToCharArray)
      For Each serializedSensorgramOutsideRange As String In serializedSensorgramsOutsideRange
        _sensorgramsOutsideRange.Add(New SensorgramOutsideRangeItem(serializedSensorgramOutsideRange))
      Next
    End If
  End Sub

#End Region

#Region "Solvent Correction"

#Region "Initialisation"

  ''' <summary>
  ''' Deletes every curve of type CorrectedSensorgram. CalculateCorrection calls this first so that
  ''' recalculating does not leave earlier corrected curves behind.
  ''' </summary>
  Friend Sub RemoveAllCorrectedCurves()
    Dim curveDataSelection As New DataSelection
    curveDataSelection.AddCurveType(CurveType.CorrectedSensorgram)
    For Each curveToDelete As CurveItem In _dataReader.GetCurves(curveDataSelection)
      _dataModifier.DeleteCurve(curveToDelete)
    Next
  End Sub

  ''' <summary>
  ''' For each reference curve in the cycles to correct, the curve is split at the qualifying
  ''' injections. The during-injection parts are offset by the last baseline report point before
  ''' each injection. Each matching reference-subtracted curve is then split at the same injections,
  ''' and its during-injection parts are corrected with the closest solvent correction curve.
  ''' Finally, a corrected curve is created from the pieces.
  ''' </summary>
  Friend Sub CalculateCorrection()
    Dim curveDataSelection As DataSelection
    Dim injectionsWithValidSyringeStart As ArrayList
    Dim injectionsWithValidSyringeStop As New ArrayList
    Dim injectionWithValidSyringeStop As InjectionItem
    Dim rpBL As ReportPointItem = Nothing
    Dim rptTime As Double
    ' One segment manager is reused for all curves. The reference segments it holds for the
    ' current reference curve are read again for each reference-subtracted curve in that cycle.
    Dim cs As New CurveSegmentManager ' NOTE cs doesn't need storing in the domain - but it does need to be passed by reference

    RemoveAllCorrectedCurves()
    _sensorgramsOutsideRange.Clear()

    'Apply a blank Injection to any appropriate reference curves
    curveDataSelection = GetCyclesToCorrectSelection()
    curveDataSelection.AddCurveType(CurveType.Reference)
    Dim solvCorrCurve As SolventCorrectionCurveItem
    Dim curveIsOutsideRanges As Integer
    Dim refCurveSubtractedInCycles As ArrayList
    For Each curve As CurveItem In _dataReader.GetCurves(curveDataSelection)

      injectionsWithValidSyringeStart = GetInjectionsToCorrect(curve) 'all valid injections only
      injectionsWithValidSyringeStop.Clear()
      ' The list is padded to one slot per injection so that index i below matches injection i.
      For tl As Integer = 0 To injectionsWithValidSyringeStart.Count - 1
        injectionsWithValidSyringeStop.Add(Nothing)
      Next

      ' For each injection, this keeps the baseline report point with the latest time strictly
      ' before the injection's StartTime. For baselines at 10 s and 40 s and an injection starting
      ' at 60 s, the 40 s point is chosen.
      For i As Integer = 0 To injectionsWithValidSyringeStart.Count - 1
        injectionWithValidSyringeStop = CType(injectionsWithValidSyringeStart(i), InjectionItem)
        rptTime = Double.MinValue
        rpBL = Nothing
        For Each rp As ReportPointItem In curve.ReportPoints
          If rp.IsBaseline Then
            If rp.Time < injectionWithValidSyringeStop.StartTime And rp.Time > rptTime Then
              rpBL = rp
              rptTime = rpBL.Time
            End If
          End If
        Next
        injectionsWithValidSyringeStop(i) = rpBL
      Next


      cs.clear()
      SplitCurve(curve, injectionsWithValidSyringeStart, _
                 CurveSegmentType.referenceXValues, CurveSegmentType.referenceYValues, _
                 CurveSegmentType.referenceCorrectedXValues, CurveSegmentType.referenceCorrectedYValues, cs)
      For i As Integer = 0 To injectionsWithValidSyringeStop.Count - 1
        rpBL = CType(injectionsWithValidSyringeStop(i), ReportPointItem)
        ' With no baseline before the injection, nothing is subtracted from that segment.
        If rpBL Is Nothing Then
          ArraySubtraction(cs.segment(CurveSegmentType.referenceCorrectedYValues, i), 0)
        Else
          ArraySubtraction(cs.segment(CurveSegmentType.referenceCorrectedYValues, i), CSng(rpBL.AbsoluteResponse))
        End If
      Next
      'if reference subtracted curves exist, it's in these curves that they will be searched
      refCurveSubtractedInCycles = New ArrayList
      ' Only reference-subtracted curves of the same cycle whose reference name is this reference
      ' curve are corrected against it.
      For Each refCurve As CurveItem In curve.Cycle.Curves
        If refCurve.Type = CurveType.ReferenceSubtracted Then refCurveSubtractedInCycles.Add(refCurve)
      Next

      'Apply correction on the X-Y part of these curves
      For Each refSubtractedCurve As CurveItem In refCurveSubtractedInCycles
        If Util.GetReferenceCurveName(refSubtractedCurve.Name) = curve.Name Then
          solvCorrCurve = GetClosestSolventCorrectionCurve(curve.Cycle.FileNumber, curve.Cycle.CycleNumber, refSubtractedCurve.Name, curve.Name)
          If solvCorrCurve IsNot Nothing Then
            SplitCurve(refSubtractedCurve, injectionsWithValidSyringeStart, _
                       CurveSegmentType.referenceSubtractedXValues, CurveSegmentType.referenceSubtractedYValues, _
                       CurveSegmentType.referenceSubtractedCorrectedXValues, CurveSegmentType.referenceSubtractedCorrectedYValues, cs)

            curveIsOutsideRanges = 0
            ' The loop runs once for each during-injection segment of the reference curve, and
            ' each segment's count of marked points is summed. A sum above zero flags the
            ' sensorgram as outside range.
            For i As Integer = 0 To cs(CurveSegmentType.referenceCorrectedXValues) - 1
              curveIsOutsideRanges += CorrectSegment(cs, i, solvCorrCurve)
            Next


            If curveIsOutsideRanges > 0 Then _sensorgramsOutsideRange.Add(New SensorgramOutsideRangeItem(refSubtractedCurve.Cycle.FileNumber, refSubtractedCurve.Cycle.CycleNumber, refSubtractedCurve.Name))

            BuildNewCurve(refSubtractedCurve, cs)
          End If
        End If
      Next refSubtractedCurve
    Next curve

    ' The curve name list is refreshed after all new curves are created. The flagged list is then
    ' sorted for display.
    _dataModifier.UpdateListOfCurveNames()
    _sensorgramsOutsideRange.Sort()
  End Sub

  ''' <summary>
  ''' Walks the injections in order and cuts the remaining arrays twice for each one. The part
  ''' before StartTime goes to the plain type, and the part from StartTime through StopTime goes to
  ''' the corrected type. What is left after the last injection goes to the plain type. For times
  ''' 0..10 and one injection from 3 to 6, the plain parts are [0..3] and [7..10], and the corrected
  ''' part is [4..6].
  ''' </summary>
  Private Sub SplitCurve(ByVal curve As CurveItem, _
                         ByVal injections As ArrayList, _
                         ByVal xType As CurveSegmentType, _
                         ByVal yType As CurveSegmentType, _
                         ByVal xCorrectedType As CurveSegmentType, _
                         ByVal yCorrectedType As CurveSegmentType, _
                         ByVal segments As CurveSegmentManager)

    Dim curveX As Single() = Nothing, curveY As Single() = Nothing, curvePart As Single() = Nothing
    Dim injection As InjectionItem

    segments.clear(xType)
    segments.clear(yType)
    segments.clear(xCorrectedType)
    segments.clear(yCorrectedType)

    curve.GetArrays(curveX, curveY)
    ' The cuts are taken from what remains after earlier injections, so the injections must be in
    ' time order. GetInjectionsToCorrect sorts them.
    For injectionCounter As Integer = 0 To injections.Count - 1
      injection = CType(injections(injectionCounter), InjectionItem)

      'Find the first array element higher than the syringeStart of the injection.
      For i As Integer = 0 To curveX.Length - 1
        If curveX(i) > injection.StartTime Then
          SplitArray(curveX, i, curvePart)
          segments.Add(curvePart, xType)
          SplitArray(curveY, i, curvePart)
          segments.Add(curvePart, yType)
          Exit For
        End If
      Next

      'Find the first array element higher than the syringeStop of the injection.
      For i As Integer = 0 To curveX.Length - 1
        If curveX(i) > injection.StopTime Then
          SplitArray(curveX, i, curvePart)
          segments.Add(curvePart, xCorrectedType)
          SplitArray(curveY, i, curvePart)
          segments.Add(curvePart, yCorrectedType)
          Exit For
        End If
      Next

    Next

    segments.Add(curveX, xType)
    segments.Add(curveY, yType)
  End Sub

  ''' <summary>
  ''' Moves the first index elements of source into firstPart and replaces source with the rest. For
  ''' index 0, firstPart is empty and source keeps every element.
  ''' </summary>
  Private Sub SplitArray(ByRef source As Single(), ByVal index As Integer, ByRef firstPart As Single())
    ReDim firstPart(index - 1)
    Array.Copy(source, firstPart, index)
    Dim secondArray(source.Length - index - 1) As Single
    Array.Copy(source, index, secondArray, 0, source.Length - index)
    source = secondArray
  End Sub

  ''' <summary>
  ''' Interleaves plain segment i with corrected segment i, and the last plain segment has no
  ''' corrected part after it. The total length is the sum of all segment lengths. The result is
  ''' created as a CorrectedSensorgram named after the source curve plus the suffix.
  ''' </summary>
  Private Sub BuildNewCurve(ByVal curve As CurveItem, ByVal segments As CurveSegmentManager)
    Dim fullLength As Integer = 0
    For i As Integer = 0 To segments(CurveSegmentType.referenceSubtractedYValues) - 1
      fullLength = fullLength + segments.segmentLength(CurveSegmentType.referenceSubtractedYValues, i)
    Next
    For i As Integer = 0 To segments(CurveSegmentType.referenceSubtractedCorrectedYValues) - 1
      fullLength = fullLength + segments.segmentLength(CurveSegmentType.referenceSubtractedCorrectedYValues, i)
    Next

    Dim curveX(fullLength - 1), curveY(fullLength - 1) As Single
    Dim segment As Single()
    Dim position As Integer = 0

    For i As Integer = 0 To segments(CurveSegmentType.referenceSubtractedYValues) - 1
      segment = segments.segment(CurveSegmentType.referenceSubtractedYValues, i)

      System.Array.Copy(segment, 0, curveY, position, segment.Length)
      segment = segments.segment(CurveSegmentType.referenceSubtractedXValues, i)
      System.Array.Copy(segment, 0, curveX, position, segment.Length)
      position = position + segment.Length

      If i < segments(CurveSegmentType.referenceSubtractedYValues) - 1 Then
        segment = segments.segment(CurveSegmentType.referenceSubtractedCorrectedYValues, i)
        System.Array.Copy(segment, 0, curveY, position, segment.Length)
        segment = segments.segment(CurveSegmentType.referenceSubtractedCorrectedXValues, i)
        System.Array.Copy(segment, 0, curveX, position, segment.Length)
        position = position + segment.Length
      End If
    Next
    _dataModifier.CreateCurve(curve, curve.Name & CORRECTED_SUFFIX, CurveType.CorrectedSensorgram, curveX, curveY)
  End Sub

  ''' <summary>
  ''' Subtracts, point by point, the correction computed from the reference curve's during-injection
  ''' response from the reference-subtracted curve's during-injection values. Returns the count that
  ''' MarkPointsOutsideCurve reports for this segment.
  ''' </summary>
  Private Function CorrectSegment(ByVal segments As CurveSegmentManager, ByVal segmentNumber As Integer, ByVal solventCurve As SolventCorrectionCurveItem) As Integer
    Dim referenceCorrectedX() As Single
    Dim referenceCorrectedY() As Single
    Dim referenceSubtractedCorrectedX() As Single
    Dim referenceSubtractedCorrectedY() As Single


    Dim solventCorrectionResponses() As Single = Nothing
    Dim numberOfPointsDeletedByDomain As Integer


    referenceCorrectedX = segments.segment(CurveSegmentType.referenceCorrectedXValues, segmentNumber)
    referenceCorrectedY = segments.segment(CurveSegmentType.referenceCorrectedYValues, segmentNumber)
    referenceSubtractedCorrectedX = segments.segment(CurveSegmentType.referenceSubtractedCorrectedXValues, segmentNumber)
    referenceSubtractedCorrectedY = segments.segment(CurveSegmentType.referenceSubtractedCorrectedYValues, segmentNumber)

    'If a curve has been shrunk/expanded as a consequence of the CollapsedTeffects, it needs to be interpolated
    If (referenceCorrectedX.Length <> referenceSubtractedCorrectedX.Length) Or _
        (referenceCorrectedX(0) <> referenceSubtractedCorrectedX(0)) Or _
        (referenceCorrectedX(referenceCorrectedX.Length - 1) <> referenceSubtractedCorrectedX(referenceSubtractedCorrectedX.Length - 1)) _
        Then
      ' Differing lengths or end times mean the two X grids do not line up. The reference values
      ' are then resampled onto the reference-subtracted X values so that the subtraction pairs
      ' points at the same times.
      referenceCorrectedY = Interpolate(referenceCorrectedX, referenceCorrectedY, referenceSubtractedCorrectedX)
    End If

    solventCurve.CalculateCorrectionFactors(referenceCorrectedY, solventCorrectionResponses)
    ' The subtraction happens in the array obtained from the segment manager, and BuildNewCurve
    ' reads the corrected segments from that same manager.
    ArraySubtraction(referenceSubtractedCorrectedY, solventCorrectionResponses)
    numberOfPointsDeletedByDomain = solventCurve.MarkPointsOutsideCurve(referenceCorrectedY, referenceSubtractedCorrectedY)

    Return numberOfPointsDeletedByDomain
  End Function

  ''' <summary>
  ''' Linear interpolation onto the template X values, holding the first or last Y value outside the
  ''' source range. The search index only moves forward, so the template must be ascending. For X
  ''' [0,2,4], Y [10,20,40] and a template value of 3, the result is 20 + (1/2)*20 = 30.
  ''' </summary>
  Private Function Interpolate(ByVal curveXArray As Single(), ByVal curveYArray As Single(), ByVal curveXTemplate As Single()) As Single()
    Dim result(curveXTemplate.Length - 1) As Single
    Dim curveXValue, result1, result2, curveXValue1, curveXValue2, curveYValue1, curveYValue2 As Single
    Dim lowerPoint, upperPoint As Single
    lowerPoint = curveXArray(0)
    result1 = curveYArray(0)
    upperPoint = curveXArray(curveXArray.Length - 1)
    result2 = curveYArray(curveYArray.Length - 1)
    Dim firstIndexCurveXValueGreater As Integer = 0

    For index As Integer = 0 To curveXTemplate.Length - 1
      curveXValue = curveXTemplate(index)
      If curveXValue <= lowerPoint Then
        'lower than the lowerPoint of the curve => use the first value of the curve data.
        result(index) = result1
      ElseIf curveXValue >= upperPoint Then
        'higher than the upperPoint of the curve => use the last value of the curve data.
        result(index) = result2
      Else
        'find the first index of the curveArray where curveXArray is larger than curveXValue
        Do While Not (curveXArray(firstIndexCurveXValueGreater) <= curveXValue And _
                      curveXArray(firstIndexCurveXValueGreater + 1) > curveXValue)
          firstIndexCurveXValueGreater = firstIndexCurveXValueGreater + 1
        Loop
        'The first point immediatly around 
        curveXValue1 = curveXArray(firstIndexCurveXValueGreater)
        curveXValue2 = curveXArray(firstIndexCurveXValueGreater + 1)
        curveYValue1 = curveYArray(firstIndexCurveXValueGreater)
        curveYValue2 = curveYArray(firstIndexCurveXValueGreater + 1)
        result(index) = curveYValue1 + (curveXValue - curveXValue1) / (curveXValue2 - curveXValue1) * (curveYValue2 - curveYValue1)
      End If
    Next
    Return result
  End Function

  ''' <summary>
  ''' Subtracts one constant from every element in place.
  ''' </summary>
  Private Sub ArraySubtraction(ByRef subtracted As Single(), ByVal subtract As Single)
    For i As Integer = 0 To subtracted.Length - 1
      subtracted(i) = subtracted(i) - subtract
    Next
  End Sub

  ''' <summary>
  ''' Subtracts element-wise in place. subtract must have at least as many elements as subtracted.
  ''' </summary>
  Private Sub ArraySubtraction(ByRef subtracted As Single(), ByVal subtract As Single())
    For i As Integer = 0 To subtracted.Length - 1
      subtracted(i) = subtracted(i) - subtract(i)
    Next
  End Sub

#Region "Assembly specific function"

  ''' <summary>
  ''' Keeps the injections of the curve's cycle whose type shares a bit with the configured mask and
  ''' whose stop time is valid. They are sorted because SplitCurve needs them in time order.
  ''' </summary>
  Friend Function GetInjectionsToCorrect(ByVal curve As CurveItem) As ArrayList
    Dim injectionsToCorrect As New ArrayList

    For Each injection As InjectionItem In curve.Cycle.Injections
      If (injection.Type And _injectionTypesToCorrect) > 0 And injection.IsStopTimeValid Then
        injectionsToCorrect.Add(injection)
      End If
    Next
    injectionsToCorrect.Sort()
    Return injectionsToCorrect
  End Function

  ''' <summary>
  ''' Adds each CycleASP value that shares a bit with the configured mask. An enum value of 0 never
  ''' passes the test.
  ''' </summary>
  Friend Function GetCyclesToCorrectSelection() As DataSelection
    Dim selection As New DataSelection
    For Each value As CycleASP In [Enum].GetValues(GetType(CycleASP))
      If (value And _cycleASPsToCorrect) > 0 Then
        selection.AddCycleASP(value)
      End If
    Next
    Return selection
  End Function

#End Region

#End Region

#End Region

#Region "Restore Point range"
#Region "Properties"

  ' Check is the restore point ranges are defined for the common reference selected
  Friend ReadOnly Property ReportPointRangeValid() As Boolean
    Get
      ' True only when every reference item reports a valid range. With no items, it is True.
      For Each commonRefCurveName As String In _commonReferenceCollections.Keys
        'For all common reference curves
        If Not (CType(_commonReferenceCollections(commonRefCurveName), CommonReferenceItem).ReportPointRangeValid) Then Return False
      Next
      Return True
    End Get
  End Property


  ''' <summary>
  ''' Writes the shared range field, so the value is visible through ExtrapolationRange to every
  ''' instance.
  ''' </summary>
  Friend WriteOnly Property SetExtrapolationRange() As Integer
    Set(ByVal Value As Integer)
      _extrapolationRange = Value
    End Set
  End Property

  Friend Shadows ReadOnly Property DataReader() As DataReader
    Get
      Return _dataReader
    End Get
  End Property

  Friend ReadOnly Property PublishedMode() As Boolean
    Get
      Return CreatedByPublishedMethod
    End Get
  End Property

  Friend ReadOnly Property SensorgramsOutsideRange() As Boolean
    Get
      Return _sensorgramsOutsideRange.Count > 0
    End Get
  End Property

  Friend Shared ReadOnly Property MultipleFiles() As Boolean
    Get
      Return _multipleFiles
    End Get
  End Property

  Friend Shared ReadOnly Property ExtrapolationRange() As Integer
    Get
      Return _extrapolationRange
    End Get
  End Property

#End Region


#End Region

#Region " Help Navigator "

  ''' <summary>
  ''' Any exception from the help navigator is shown in an exception dialog owned by the given form
  ''' rather than passed on.
  ''' </summary>
  Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic, ByVal openIfClosed As Boolean)
    Try
      ShowHelpNavigator(owner, HelpTopicToString(topic), HelpTopicToString(topic), openIfClosed)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(owner, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Topic names get the same "SolventCorrection_" prefix that ShowSensorgram builds by hand for
  ''' its dialog.
  ''' </summary>
  Friend Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
    Return "SolventCorrection_" & topic.ToString()
  End Function

#End Region
End Class
