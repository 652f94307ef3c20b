Imports BchartLib
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Framework
Imports Solrato.XmlManagement
Imports Solrato.SettingsManagement
Imports Solrato.ConfigurationManagement
Imports Solrato.X100.SharedModules
Imports Solrato.Data
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Math
Imports Solrato.X100.SharedModules.ExportToExcel

Partial Public Class ConcentrationAnalysis
    Inherits EvaluationItemBase

#Region "Code Region: Private fields"

    'Member to record where is a right click initiated from...

    'map a bchart curve number to a group number


    'Multi-window editing variable

#End Region

#Region "Code Region: Create, Open, Save, Close"

    Friend Event OnShow As OnShowEventHandler
    Friend Event OnCloseWindow As OnCloseWindowEventHandler


    '
    ' Method that tracks which cells are selected.
    '
    Protected Sub TrackSelectedRowAllGrids(ByVal begin As Boolean)
        ' These Static locals keep their values between calls on the same instance, so a call
        ' with begin True must come before the matching call with False. Otherwise the False
        ' call reuses whatever rows were last recorded, which is 0 before any recording. Only
        ' the top row of the first selected range is kept, so a multi-row selection comes back
        ' as one row.
        Static originalSelectRowCal As Integer
        Static originalSelectRowControlSample As Integer
        Static originalSelectRowSample As Integer
        Dim OriginalGridSelection As GridRangeInfoList
        'Attempt to track selected row in calibration grid.

        If begin Then
            Try
                OriginalGridSelection = CType(Me._concAnalysisUserContol.CalibrationGrid, GridControlBase).Selections.GetSelectedRows(True, False)
                ' Indexing an empty selection list throws, so a grid with no selection is
                ' recorded as -1.
                originalSelectRowCal = OriginalGridSelection(0).Top
            Catch ex As Exception
                originalSelectRowCal = -1
            End Try


            'attempt to track the selected row in control sample grid

            Try
                OriginalGridSelection = CType(Me._concAnalysisUserContol.ControlSampleGrid, GridControlBase).Selections.GetSelectedRows(True, False)
                originalSelectRowControlSample = OriginalGridSelection(0).Top
            Catch ex As Exception
                originalSelectRowControlSample = -1
            End Try

            'attempt to track the selected row in sample grid
            Try
                OriginalGridSelection = CType(Me._concAnalysisUserContol.SampleGrid, GridControlBase).Selections.GetSelectedRows(True, False)
                originalSelectRowSample = OriginalGridSelection(0).Top
            Catch ex As Exception
                originalSelectRowSample = -1
            End Try

        Else

            'attempt to select the row again.
            CType(Me._concAnalysisUserContol.CalibrationGrid, GridControlBase).Selections.Clear(False)
            ' Each grid is cleared first and then reselected. Any exception from SelectRow is
            ' swallowed, which leaves that grid with nothing selected.
            Try
                Me._concAnalysisUserContol.CalibrationGridWrapper.SelectRow(originalSelectRowCal)
            Catch ex As Exception

            End Try

            CType(Me._concAnalysisUserContol.ControlSampleGrid, GridControlBase).Selections.Clear(False)
            Try
                Me._concAnalysisUserContol.ControlSampleGridWrapper.SelectRow(originalSelectRowControlSample)
            Catch ex As Exception
            End Try

            CType(Me._concAnalysisUserContol.SampleGrid, GridControlBase).Selections.Clear(False)
            Try
                Me._concAnalysisUserContol.SampleGridWrapper.SelectRow(originalSelectRowSample)
            Catch ex As Exception
            End Try


        End If

    End Sub


    Private Sub ShowSensorgram(ByVal cycleNumber As Integer, ByVal fileNumber As Integer, ByVal theCalibrationData As CalibrationData)
        Dim cycleItem = _dataReader.GetCycle(fileNumber, cycleNumber)
        ' The curve is picked by the flow cell of the given calibration data.
        Dim curveItem = cycleItem.Curves.Item(theCalibrationData.FlowCell)

        Dim sensorgramWindow As New ShowSensorgramForm(_dataReader)
        Dim title As String
        ' This keeps the text after the last "-", so "A-B-3" becomes "3". A name without "-"
        ' is kept whole, because LastIndexOf returns -1 and Substring then starts at 0.
        Dim revisedcyclename = cycleItem.Name.Substring(cycleItem.Name.LastIndexOf("-") + 1)
        ' Sensorgram menu name is wrong for a multi-file data set   
        ' the source of the problem is when user have mutiple result file, cycle name TTC-1 might be TTC-2 in the sencond result file
        ' therefore, if have only one result file, we will not going to show file name in the menu, because user does not see the confusion
        ' anymore if it have multiple file, we will always showing the file name in the menu, so no more confusion
        If _dataReader.NumberOfResultFiles > 1 Then
            ' With several result files the full cycle name is shown, since the short part
            ' alone can repeat across files.
            title = "Cycle:" & cycleItem.Name & "      Report Point:" & theCalibrationData.ReportPoint & "      Flow cell:" & theCalibrationData.FlowCell
        Else
            title = "Cycle:" & revisedcyclename & "      Report Point:" & theCalibrationData.ReportPoint & "      Flow cell:" & theCalibrationData.FlowCell
        End If

        sensorgramWindow.AddSensorgram(fileNumber, cycleNumber, curveItem.Name, title)

        'created a private resource for Help key (index)
        sensorgramWindow.DoModal(Me._concAnalysisUserContol.ParentForm, title, "Concentration_" & HelpTopic.ShowSensorgram.ToString, 800, 600)
        ' This runs only after the modal sensorgram window has closed.
        Me._concAnalysisUserContol.ShowHelpTopic(False)
    End Sub

    Protected Overrides Sub OnClose()
        ' Releases.
        _calibrationChartCurveMap = Nothing
        _sampleChartCurveMap = Nothing
        _currentCalibrationData = Nothing
        _tempCalibrationData = Nothing
        _concentrationAnalysisWindow = Nothing

        _concentrationResultForm = Nothing
        _showSensorgramWindow = Nothing
        _concAnalysisUserContol = Nothing
        _calibCurveSelectBox = Nothing
        _reportComboBoxMembers = Nothing
        _gridContextMenu = Nothing

        ' Member 
        _currentCycleType = Nothing
        _currentGroupNumber = 0
        _currentFileNumber = 0
        _injectionName = Nothing
        _reportComboBoxMembers = Nothing
        _selectedPoint = Nothing
        _selectedCurve = 0

        ' The event is raised after the fields are cleared, so handlers in this class see them
        ' as Nothing.
        RaiseEvent OnCloseWindow()
        ' set the _concentrationAnalysisWindow will release the window and all the resource in it, no need to call the _concentrationAnalysisWindow.dispose().
        ' because if it happen before the window is closed, the form.dispose will close the window, but it can't handle the releasing of all the resources in it.
        _concentrationAnalysisWindow = Nothing
    End Sub

    Protected Overrides Sub OnCreate(ByVal parent As Form, ByRef cancel As Boolean)
        'Error message
        Dim message As String = ""

        ' Control the warning message if the curve fitting function fail	 
        Dim ControlTheWarningCurveFitting As Boolean = True

        ' Get a unique default name.
        _name = "Concentration Analysis"
        Dim num As Integer = 2 'used in generating default names
        ' This tries "Concentration Analysis", then "Concentration Analysis 2", "Concentration
        ' Analysis 3" and so on until the manager accepts the name. Because num starts at 2, a
        ' "1" suffix is never used.
        Do Until _evaluationManager.VerifyEvaluationItemName(Me, _name, "", True)
            'need to look for non-duplicate name.
            _name = "Concentration Analysis " & num.ToString()
            num += 1
        Loop

        ' Check calibration order and set config settings
        _X100ConfigSettings = New ConcentrationConfigSettings()
        ' These settings must be read before DoModal below, which takes UseControlSamples.
        Dim controlConfig As XmlSection = CType(ConfigurationManager.Instance.GetSection("ControlSamples"), XmlSection)
        _X100ConfigSettings.UseControlSamples = controlConfig.GetBoolean("ControlSamples")
        _X100ConfigSettings.AssayStepValid = controlConfig.GetBoolean("AssayStepValid")

        ' Method Series Editing
        Dim analysisForm As New ConcentrationAnalysisForm()
        analysisForm.init(_evaluationManager.PublishedMode, _X100ConfigSettings.UseControlSamples)
        _concentrationAnalysisWindow = analysisForm

        ' Get a reference to the user control.
        ' This must be done after the _concentrationAnalysisWindow has been instantiated.
        _concAnalysisUserContol = _concentrationAnalysisWindow._concentrationAnalysisUserControl1

        ' Populate and initialize controls by calling the Init method.
        ' Init method has a bunch of methods to initailize different controls.
        ' The Init method also sets the delegates for events.
        Init()

        ' Disable all event handling
        _concAnalysisUserContol.IgnoreEvents = True

        ' Set fitting function combo selector to the first item
        _concAnalysisUserContol.FittingFunctionComboBox.SelectedItem = _concAnalysisUserContol.FittingFunctionComboBox.Items(0)

        ' Set default values for report points and flowcells 
        ' The report point combo values are populated based on the report point selected in SampleGrid
        ' and it needs to be set since the first set calibration command.
        ' Since the RP combo values are populated based on the RP in sample grid we need to call the 
        ' SetDefaultReportPoint method in order to select the calibration injection in order to populate
        ' existing calibration injection values in calibration and sample chart.

        If _concAnalysisUserContol.ReportPointComboBox.Items.Count > 0 And _
                _concAnalysisUserContol.FlowCellComboBox.Items.Count > 0 Then
            ' set default values for report point and flow cell
            _concAnalysisUserContol.ReportPointComboBox.SelectedItem = SetDefaultReportPoint()
            _concAnalysisUserContol.FlowCellComboBox.SelectedItem = _concAnalysisUserContol.FlowCellComboBox.Items(0)
        Else
            ' All data is not available to build a calibration curve.
            [Shared].Util.EvalMessageBox("The file does not contain required number of calibration" + ControlChars.CrLf + " samples to make a Concentration Analysis", MessageBoxButtons.OK, MessageBoxIcon.Information)
            cancel = True
            ' Events were switched off above, so every exit after that point must switch them
            ' back on, as this early exit does.
            _concAnalysisUserContol.IgnoreEvents = False
            Exit Sub
        End If

        _concAnalysisUserContol.ResponseTypeComboBox.SelectedItem = _concAnalysisUserContol.ResponseTypeComboBox.Items(0)


        'Enable event handling
        _concAnalysisUserContol.IgnoreEvents = False

        'Update the Calibration data based on the selections default selections and check
        ' if the fitting function fialed and if do no display the warning message immediately
        Dim updated As Boolean = UpdateCalibrationData(Nothing, message, ControlTheWarningCurveFitting, False, Nothing, True, False)

        ' The warning is shown whether or not the update succeeded, so the user sees it even
        ' when creation is cancelled next.
        If message <> "" Then
            ' If warning message is created
            [Shared].Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If Not updated Then
            cancel = True
            Return
        End If

        ' Now the error is detected if present, so displays it.
        PopulateGridsandCharts(_currentCalibrationData)

        ' Model window display
        ' Method Series Editing
        If _concentrationAnalysisWindow.DoModal(parent, Me, MyBase._evaluationManager.PublishedMode, _CREATE_MODE, _
                                     Me._X100ConfigSettings.UseControlSamples) <> DialogResult.OK Then
            ' Any result other than OK cancels creation, and UpdateResultForm runs only after
            ' OK.
            cancel = True
            Return
        End If

        UpdateResultForm()

        Exit Sub
    End Sub

    Protected Overrides Sub Initialize()
        'do nothing
    End Sub

#End Region

#Region "Code Region: Evaluation Item metods"

    Protected Overrides Sub updateName()
        If _concentrationResultForm IsNot Nothing Then
            ' Name and caption follow the item name, and the save methods use this Name as the
            ' settings name.
            _concentrationResultForm.Name = MyBase.Name
            _concentrationResultForm.Text = MyBase.Name
        End If
    End Sub

    Protected Overrides Function OnEdit(ByVal parent As Form) As Boolean
        'the context menu, to hold the target event handler
        Dim menu As New ContextMenu()

        _concentrationAnalysisWindow = New ConcentrationAnalysisForm()

        ' Method Series Editing
        'this form is to display the windows of Orgianl and Result after roll back.
        _tempCalibrationData = CType(_currentCalibrationData.Clone(), CalibrationData)

        _resultMode = False
        _onEdit = True

        _concAnalysisUserContol = Nothing

        _concAnalysisUserContol = _concentrationAnalysisWindow._concentrationAnalysisUserControl1
        _concAnalysisUserContol.init(_resultMode, MyBase._evaluationManager.PublishedMode, Me._X100ConfigSettings.UseControlSamples)
        ' this is the source of the bug, so don't comment it out
        _reportPointNames = Nothing

        ' Populate and initialize controls by calling the Init method.
        ' Init method has a bunch of methods to initialize different controls.
        ' The Init method also sets the delegates for events.
        Init()

        ' Fill Published Data
        If (MyBase._evaluationManager.PublishedMode) Then
            FillEditModeData(_currentCalibrationData)
        End If

        ' set Report Point ComboBox,
        ' this is harmful in invoking combo box select change and causing data loss
        Dim RPfound As Boolean = False

        ' The report point is matched by exact string. When it is not among the items, the
        ' selection is cleared to index -1 rather than left on another point.
        For Each m In _concAnalysisUserContol.ReportPointComboBox.Items

            If CType(m, String) = _currentCalibrationData.ReportPoint Then
                _concAnalysisUserContol.ReportPointComboBox.SelectedItem = _currentCalibrationData.ReportPoint
                RPfound = True
                Exit For
            End If


        Next

        'don't change the selection if user selected a report point in grid
        If Not RPfound Then
            _concAnalysisUserContol.ReportPointComboBox.SelectedIndex = -1
        End If

        ' this is hamful in invoking comb box select change and causing data lose
        ' set Flow cell combox 
        _concAnalysisUserContol.FlowCellComboBox.SelectedItem = _currentCalibrationData.FlowCell

        ' setting the combo box cause the update calibration data, it cause the temp buffer lose
        ' set Resone ComboBox
        _concAnalysisUserContol.ResponseTypeComboBox.SelectedItem = _currentCalibrationData.CalibResponseType

        'Fit Curve Calculation
        _concAnalysisUserContol.FittingFunctionComboBox.SelectedItem = _currentCalibrationData.FittingFunction


        ' Multi-window editing
        If (_concentrationAnalysisWindow.DoModal(parent, Me, MyBase._evaluationManager.PublishedMode, _EDIT_MODE, Me._X100ConfigSettings.UseControlSamples) <> DialogResult.OK) Then
            ' un selecting the calibration folder, clear the setting
            _currentCalibrationData = _tempCalibrationData
            ' On cancel the user control reference returns to the result form's control. This
            ' means _concentrationResultForm must already exist when editing starts.
            _resultMode = True
            _onEdit = False
            _concAnalysisUserContol = Nothing

            _concAnalysisUserContol = _concentrationResultForm.ConcentrationAnalysisUserControl1

            Return False
        End If

        ' OnShow and the result form update happen only after OK.
        RaiseEvent OnShow(parent)

        UpdateResultForm()

        Return True
    End Function

    Protected Overrides Sub OnShowResults(ByVal MDIParent As Form)
        RaiseEvent OnShow(MDIParent)
    End Sub

    Protected Overrides Sub OpenItemSpecific(ByVal section As Solrato.XmlManagement.XmlSection)
        ' Create a new calibration data object
        Dim NewCalibrationData As New CalibrationData()
        Dim message As String = ""

        _currentCalibrationData = NewCalibrationData

        ' Init the config settings if they are null. For example, for migration cases
        If Me._X100ConfigSettings Is Nothing Then
            Me._X100ConfigSettings = New ConcentrationConfigSettings()
            Dim controlConfig As XmlSection = CType(ConfigurationManager.Instance.GetSection("ControlSamples"), XmlSection)
            _X100ConfigSettings.UseControlSamples = controlConfig.GetBoolean("ControlSamples")
            _X100ConfigSettings.AssayStepValid = controlConfig.GetBoolean("AssayStepValid")
        End If

        ' LoadSettings is called with False here and with True when opening from a method.
        _currentCalibrationData.LoadSettings(section, message, Me, False)

        ' Load errors are shown but do not stop the open.
        If message.Trim() <> "" Then
            Me.DisplayErrorMessage(message, False)
        End If

        ' Crashed while processing different ctm file 
        ' sometime the controls are null when user tries to display
        ' the result this is a fix for this issue.

        _resultMode = True
        ' Get calibration data
        UpdateResultForm()
    End Sub

    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, ByRef cancel As Boolean, ByRef message As String)
        ' Create a new calibration data object
        _currentCalibrationData = New CalibrationData()
        ' The config settings are read here as OnCreate reads them: an item made from a method has none yet.
        _X100ConfigSettings = New ConcentrationConfigSettings()
        Dim controlConfig As XmlSection = CType(ConfigurationManager.Instance.GetSection("ControlSamples"), XmlSection)
        _X100ConfigSettings.UseControlSamples = controlConfig.GetBoolean("ControlSamples")
        _X100ConfigSettings.AssayStepValid = controlConfig.GetBoolean("AssayStepValid")
        _currentCalibrationData.LoadSettings(section, message, Me, True)

        ' VerifySettings returning True means failure and becomes cancel. Both failure paths
        ' prefix the message with "Failed to create item '<name>'." and a line break.
        cancel = _currentCalibrationData.VerifySettings(CreatedByDefaultMethod, MyBase.Name, Me, message)

        If Not cancel Then
            ' Get calibration data
            If Not UpdateCalibrationData(_currentCalibrationData, message, True, True, Nothing, True, False) Then
                ' This failure ist most likely due to presence of NaN or Inf in data.
                message = "Failed to create item '" & MyBase.Name & "'." & ControlChars.CrLf & message
                cancel = True
                Exit Sub
            End If
            UpdateResultForm()
        Else
            message = "Failed to create item '" & MyBase.Name & "'." & ControlChars.CrLf & message
            Exit Sub
        End If

    End Sub

    Protected Overrides Sub SaveItemSpecific(ByRef section As Solrato.XmlManagement.XmlSection)
        ' Add to section
        Dim theSettingsName As String = _concentrationResultForm.Name
        _currentCalibrationData.SaveSettings(section, theSettingsName, _dataReader, False)

    End Sub

    Protected Overrides Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)
        Dim theSettingsName As String = _concentrationResultForm.Name
        ' Same settings name as the ordinary save, with the method flag set to True.
        _currentCalibrationData.SaveSettings(section, theSettingsName, _dataReader, True)
    End Sub

    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
        Dim generator As New EvalItemPreviewGenerator

        'Add the lines one by one
        generator.AddUnderlinedRow("Concentration analysis")
        generator.AddRow("Name:", _name)
        generator.AddRow("Flow cell:", _dataReader.GetDescriptiveCurveName(_currentCalibrationData.FlowCell))
        generator.AddRow("Report point:", _currentCalibrationData.ReportPoint)
        generator.AddRow("Response type:", _currentCalibrationData.ResponseType)
        generator.AddRow("Fitting function:", _currentCalibrationData.FittingFunction)

        evalItemPreview = generator.ToString()
        Return True
    End Function

    Protected Overrides Function IncludeInExportToExcel() As Boolean
        Return True
    End Function

    Protected Overrides Sub ExportToExcelItem(ByVal workSheet As ExcelWorkSheet)

        workSheet.InsertTextRow("Calibration")
        workSheet.GotoNextRow()

        workSheet.InsertTextRow("Calibration curve number", "Analyte")

        Dim replicates As ArrayList
        Dim numCalibrationCurves As Integer = _currentCalibrationData.CalibrationGroupCollection.Count
        Dim curveNumber As Integer
        ' Curves are read by number from 1 to Count, so the collection must hold its curves
        ' under exactly those numbers. With no curves, only the header row is written.
        For curveNumber = 1 To numCalibrationCurves
            replicates = DirectCast(_currentCalibrationData.CalibrationGroupCollection(curveNumber), CalibrationCurveItem).CalibrationItemSet.Items
            workSheet.InsertTextRow(curveNumber.ToString(), GetChartTitle(_currentCalibrationData.CalibrationGroupCollection, replicates, 1))
        Next curveNumber
        workSheet.GotoNextRow()

        ' Calibration data
        Dim calibGrid As GridControl = New GridControl()
        FillCalibrationGridForExport(calibGrid)
        ' An empty grid gets a placeholder in column 2 instead. Both branches leave two blank
        ' rows before the next section.
        If calibGrid.RowCount > 0 Then
            workSheet.InsertGrid(calibGrid, False, False)
            workSheet.InsertEmptyRows(2)
        Else
            workSheet.InsertText("(No Calibration)", New ExcelCell(workSheet.CurrentRowNumber, 2))
            workSheet.InsertEmptyRows(2)
        End If

        ' Sample Data
        workSheet.InsertTextRow("Samples")
        Dim sampleGrid As GridControl = New GridControl()
        FillSampleGridForExport(sampleGrid, CycleASP.SampleCycle)
        ' Same layout as the calibration block, filled with sample cycles only.
        If sampleGrid.RowCount > 0 Then
            workSheet.InsertGrid(sampleGrid, False, False)
            workSheet.InsertEmptyRows(2)
        Else
            workSheet.InsertText("(No Samples)", New ExcelCell(workSheet.CurrentRowNumber, 2))
            workSheet.InsertEmptyRows(2)
        End If

    End Sub

#End Region

#Region "Code Region: Public methods"

    Private Sub SetSpinSelectCaptions(ByVal curveNames As ArrayList, ByVal spinSelector As ItemPreviousNext)
        Dim maxNum As Integer = curveNames.Count

        Dim caption As String = ""
        ' One curve shows its own name. Any other count, including zero, shows "<Overlay>".
        If maxNum = 1 Then
            caption = "Curve: " & CType(curveNames(0), String)
        Else
            caption = "Curve: " + "<Overlay>"
        End If

        spinSelector.Text = caption
    End Sub

#Region "Code Region: CalibrationWindow"

    Private Sub _concAnalysisUserContol_UpdateCalibration() Handles _concAnalysisUserContol.UpdateCalibration
        Dim message As String = ""

        ' This recalculates from the current data, while the new-calibration handler passes
        ' Nothing instead. Grids and charts are refilled even when a message was shown.
        UpdateCalibrationData(_currentCalibrationData, message, False, False, Nothing, False, False)

        If message.Trim() <> "" Then
            Me.DisplayErrorMessage(message, False)
        End If

        PopulateGridsandCharts(_currentCalibrationData)
    End Sub

    Private Sub _concAnalysisUserContol_NewCalibration() Handles _concAnalysisUserContol.NewCalibration
        Dim message As String = ""

        ' Passing Nothing builds the calibration afresh from the current selections rather
        ' than from the existing data.
        UpdateCalibrationData(Nothing, message, False, False, Nothing, True, False)

        If message.Trim() <> "" Then
            Me.DisplayErrorMessage(message, False)
        End If

        PopulateGridsandCharts(_currentCalibrationData)
    End Sub
#End Region

#Region "Code Region: Chart event handlers"

    Private Sub _concAnalysisUserContol_sampleSpinSelectorNextClick() Handles _concAnalysisUserContol.SampleSpinSelectorNextClick
        _sampleSelectBox.SetSelection(ItemPreviousNextSelectType.SelectNext)
        ' The chart is replotted after every selection change so it shows the newly selected
        ' curves.
        PlotCurvesInSampleChart(_currentCalibrationData)
    End Sub

    Private Sub _concAnalysisUserContol_SampleSpinSelectorPreviousClick() Handles _concAnalysisUserContol.SampleSpinSelectorPreviousClick
        _sampleSelectBox.SetSelection(ItemPreviousNextSelectType.SelectPrevious)
        PlotCurvesInSampleChart(_currentCalibrationData)
    End Sub

    Private Sub _concAnalysisUserContol_SampleSpinSelectorDropDown(ByVal alignmentControl As Control, ByVal minWidth As Integer) Handles _concAnalysisUserContol.SampleSpinSelectorDropDown
        Dim cycleNames As New ArrayList

        _sampleSelectBox.DoModeless(alignmentControl, cycleNames, minWidth)
        PlotCurvesInSampleChart(_currentCalibrationData)
    End Sub

    '
    ' When spinner next is clicked.
    '
    Private Sub _concAnalysisUserContol_CalibSpinSelectorNextClick() Handles _concAnalysisUserContol.CalibSpinSelectorNextClick
        _calibCurveSelectBox.SetSelection(ItemPreviousNextSelectType.SelectNext)
        PlotCurvesInCalibrationChart(_currentCalibrationData)
        ' Grid selections are recorded before the chart cursors are removed and restored
        ' afterwards, so the highlighted rows stay as they were. The chart is replotted first
        ' for the new curve selection.
        TrackSelectedRowAllGrids(True)
        'Clear all red squares in calib chart.
        BChart5.cCursorDeleteAll(_concAnalysisUserContol.CalibrationChart.lChart)
        TrackSelectedRowAllGrids(False)
    End Sub

    '
    ' When spinner previous is clicked.
    '
    Private Sub _concAnalysisUserContol_CalibSpinSelectorPreviousClick() Handles _concAnalysisUserContol.CalibSpinSelectorPreviousClick
        _calibCurveSelectBox.SetSelection(ItemPreviousNextSelectType.SelectPrevious)
        PlotCurvesInCalibrationChart(_currentCalibrationData)
        ' Same record, delete and restore order as for the next click.
        TrackSelectedRowAllGrids(True)
        'Clear all red squares in calib chart.
        BChart5.cCursorDeleteAll(_concAnalysisUserContol.CalibrationChart.lChart)
        TrackSelectedRowAllGrids(False)
    End Sub

    '
    ' When spinner drop down is clicked.
    '
    Private Sub _concAnalysisUserContol_CalibSpinSelectorDropDown(ByVal alignmentControl As Control, ByVal minWidth As Integer) Handles _concAnalysisUserContol.CalibSpinSelectorDropDown
        Dim cycleNames As New ArrayList
        _calibCurveSelectBox.DoModeless(alignmentControl, cycleNames, minWidth)
        PlotCurvesInCalibrationChart(_currentCalibrationData)
        ' Same record, delete and restore order as for the spinner buttons.
        TrackSelectedRowAllGrids(True)
        'Clear all red squares in calib chart.
        BChart5.cCursorDeleteAll(_concAnalysisUserContol.CalibrationChart.lChart)
        TrackSelectedRowAllGrids(False)
    End Sub

    'For Chart set up
    ' _concAnalysisUserContol . MouseDown 
    Private Sub _concAnalysisUserContol_ChartMouseDown(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent, ByVal theCycleType As CycleASP) Handles _concAnalysisUserContol.ChartMouseDown
        Try
            ' Initialize variables.
            Dim ok_to_include_curve As Boolean = True
            Dim ok_to_include_cycle As Boolean = True

            Dim pointIndex As Integer
            Dim curveIndex As Integer
            Dim curvePointIndex As Integer
            Dim pointItem As IbcPointItem = Nothing
            Dim myChart As AxBchartLib.AxBchart

            myChart = CType(sender, AxBchartLib.AxBchart)

            If e.button = 1 Then

                pointIndex = BChart5.cPt2Point(myChart.lChart, e.x, e.y, pointItem)
                ' Only a return of 300 goes on to select a grid row. Any other value ends the
                ' left-click handling here and leaves the grids unchanged.
                If (pointIndex <> 300) Then
                    Exit Sub
                End If

                Dim tagItems() As String
                Dim concentration As String
                Dim replicate As String
                Dim theGrid As GridControl
                Dim selectedRow As Integer
                Dim row_col As Integer
                Dim conc_col As Integer
                Dim row As Integer
                Dim maxRow As Integer

                ' The tag must split into exactly three colon-separated parts. Part 1 is the
                ' concentration and part 2 the replicate, and both are matched against grid
                ' text below. A tag with any other number of parts, such as "3:10" or one
                ' whose concentration holds its own colon, ends the handler.
                tagItems = pointItem.Data.Tag.Split(":"c)
                ' has three items in it
                If tagItems.Length <> 3 Then
                    Exit Sub
                Else
                    concentration = tagItems(1)
                    replicate = tagItems(2)
                End If

                If sender Is _concAnalysisUserContol.CalibrationChart Then
                    theGrid = _concAnalysisUserContol.CalibrationGrid

                    ' The concentration is in column 3 of the calibration grid and column 2 of
                    ' the control sample and sample grids. Column 1 holds the replicate in all
                    ' three.
                    conc_col = 3
                ElseIf sender Is _concAnalysisUserContol.ControlSampleChart Then
                    theGrid = _concAnalysisUserContol.ControlSampleGrid

                    conc_col = 2
                ElseIf sender Is _concAnalysisUserContol.SampleChart Then
                    theGrid = _concAnalysisUserContol.SampleGrid

                    conc_col = 2
                Else
                    Exit Sub
                End If

                row_col = 1

                maxRow = theGrid.RowCount
                ' Rows are searched from 1, and both cells must equal the tag text exactly.
                ' When nothing matches, the For loop leaves row at maxRow + 1, which the
                ' RowCount check below treats as not found.
                For row = 1 To maxRow
                    If theGrid(row, conc_col).Text = concentration And theGrid(row, row_col).Text = replicate Then
                        Exit For
                    End If
                Next row
                selectedRow = row

                If selectedRow > theGrid.RowCount Then
                    ' Row not found
                    Exit Sub
                End If

                'Highlite proper grid row
                theGrid.Selections.Clear()
                ' Selections are cleared before the row is added, so only the clicked row
                ' stays selected. The current cell moves without being activated, and
                ' HandleSelectionChanged runs last so it sees the new selection.
                theGrid.Selections.Add(GridRangeInfo.Row(selectedRow))
                theGrid.CurrentCell.SetCurrentCellNoActivate(selectedRow, 1)
                theGrid.ScrollCellInView(GridRangeInfo.Row(selectedRow))

                HandleSelectionChanged(theGrid)

            ElseIf e.button = 2 Then

                pointIndex = BChart5.cPt2Point(myChart.lChart, e.x, e.y, pointItem)
                ' Both lookups use the same click position. A click can hit a curve, a point,
                ' both or neither, and each result drives its own menu items below.
                curveIndex = BChart5.cPt2Crv(myChart.lChart, e.x, e.y, curvePointIndex)

                Dim calibGroupItem As CalibrationCurveItem = Nothing
                If curveIndex > 0 Then
                    If sender Is _concAnalysisUserContol.CalibrationChart Then
                        ' The chart curve number is mapped back to a group number. A curve
                        ' number missing from the map gives CInt(Nothing), which is 0.
                        _selectedCurve = CInt(_calibrationChartCurveMap(curveIndex))
                    ElseIf sender Is _concAnalysisUserContol.SampleChart Then
                        _selectedCurve = CInt(_sampleChartCurveMap(curveIndex))
                    End If

                    If _currentCalibrationData.CalibrationGroupCollection.Contains(_selectedCurve) Then
                        calibGroupItem = CType(_currentCalibrationData.CalibrationGroupCollection(_selectedCurve), CalibrationCurveItem)

                        ok_to_include_curve = calibGroupItem.Included
                    End If
                Else
                    _selectedCurve = 0
                End If

                If pointIndex > 0 Then
                    _selectedPoint = pointItem

                    Dim tagInfo As ArrayList = GetPointInformation(_selectedPoint.Data.Tag)
                    Dim groupNumber As Integer = CInt(tagInfo(0))
                    Dim curve As String = (CType(tagInfo(1), String))
                    Dim replicate As String = (CType(tagInfo(2), String))

                    Select Case theCycleType
                        Case CycleASP.ControlSampleCycle

                            If _currentCalibrationData.ControlSampleGroupCollection.Contains(groupNumber) Then

                                calibGroupItem = CType(_currentCalibrationData.ControlSampleGroupCollection(groupNumber), CalibrationCurveItem)

                                ' Cycle items are keyed as replicate & ":" & curve, so
                                ' replicate "2" on curve "1" is looked up as "2:1". The tag
                                ' parts arrive in the order group, curve, replicate.
                                ok_to_include_cycle = (CType(calibGroupItem.CalibrationItemSet.Item(replicate + ":" + curve), CalibrationItem)).Included
                            End If


                        Case CycleASP.SampleCycle
                            If _currentCalibrationData.SampleGroupCollection.Contains(groupNumber) Then

                                calibGroupItem = CType(_currentCalibrationData.SampleGroupCollection(groupNumber), CalibrationCurveItem)

                                ok_to_include_cycle = (CType(calibGroupItem.CalibrationItemSet.Item(replicate + ":" + curve), CalibrationItem)).Included

                            End If


                        Case CycleASP.CalibrationCycle
                            If _currentCalibrationData.CalibrationGroupCollection.Contains(groupNumber) Then
                                calibGroupItem = CType(_currentCalibrationData.CalibrationGroupCollection(groupNumber), CalibrationCurveItem)

                                ok_to_include_cycle = (CType(calibGroupItem.CalibrationItemSet.Item(replicate + ":" + curve), CalibrationItem)).Included
                            End If
                    End Select

                Else
                    ' don't want to keep showing sensorgram for the last point that was chosen with right mouse key
                    _selectedPoint = Nothing
                End If

                ' Curve include and exclude items are never shown on the sample chart or in
                ' result mode. At most one of the pair is visible, chosen by the curve's
                ' Included flag. ok_to_include_curve stays True when no curve was hit, but
                ' curveIndex > 0 is then False anyway.
                myChart.CustomMenuVisible(MENU_EXCLUDECURVE_INDEX) = (curveIndex > 0) And ok_to_include_curve And Not _resultMode And Not (sender Is _concAnalysisUserContol.SampleChart)
                myChart.CustomMenuVisible(MENU_INCLUDECURVE_INDEX) = (curveIndex > 0) And Not ok_to_include_curve And Not _resultMode And Not (sender Is _concAnalysisUserContol.SampleChart)
                ' Sample chart does not allow context menu on right click.
                myChart.CustomMenuVisible(MENU_SEPARATOR1_INDEX) = (curveIndex > 0) And Not _resultMode And Not (sender Is _concAnalysisUserContol.SampleChart)


                ' The cycle items follow the same pattern for the clicked point. The separator
                ' below them is shown for any hit point outside result mode.
                myChart.CustomMenuVisible(MENU_EXCLUDECYCLE_INDEX) = (pointIndex > 0) And ok_to_include_cycle And Not _resultMode
                myChart.CustomMenuVisible(MENU_INCLUDECYCLE_INDEX) = (pointIndex > 0) And Not ok_to_include_cycle And Not _resultMode
                myChart.CustomMenuVisible(MENU_SEPARATOR2_INDEX) = (pointIndex > 0) And Not _resultMode
                ' These two do not depend on _resultMode, so a sensorgram can also be opened
                ' from the result form.
                myChart.CustomMenuVisible(MENU_SHOWSENSORGRAM_INDEX) = (pointIndex > 0)
                myChart.CustomMenuVisible(MENU_SEPARATOR3_INDEX) = (pointIndex > 0)

            End If

        Catch exception As Exception
            ' Any failure in the handler is shown as a warning, and the click otherwise has no
            ' effect.
            [Shared].Util.EvalMessageBox("ConcentrationAnalysis:_concAnalysisUserContol_CalibChartUpDown " & exception.Message, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region

#End Region
End Class
