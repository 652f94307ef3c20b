' Runs a modal dialog that edits one plot's settings (name, plot type, axis report points,
' response types, X-axis variable and, for fragment screens, the checked curves) and writes them
' back into the plot's PlotSettings. DoModal lays the controls out for the plot type, fills the
' combos from the plot and its settings, caches the settings once through UpdatePlotSettings,
' initialises the data selection control and only then shows the dialog. While the dialog is open,
' combo and radio changes go through TriggerPlotDataSelectionControlUpdate, which rewrites the
' settings and re-initialises the data selection control. The OK path of the footer saves the
' settings again and closes the dialog only when that save succeeds.
Imports System.Windows.Forms
Imports Solrato.ExceptionManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.Windows.Forms


Partial Friend Class PlotSettingsForm
    Inherits CloseableBaseForm
    Implements IPlotSettingsForm

#Region "member variables"
    ''' <summary>
    ''' Plot being edited; set by DoModal and read by every other method, so none of them can run
    ''' before DoModal.
    ''' </summary>
    Private WithEvents _plotInstance As Plot
    ''' <summary>
    ''' Owner form passed to DoModal; UpdatePlotSettings sets its cursor, and
    ''' InitializePlotSettingsForm uses it as the owner of the error dialog.
    ''' </summary>
    Private _parent As Form
    Private Const Y_AXIS_LABEL As String = "Y-Axis"
    Private Const LEFT_Y_AXIS_LABEL As String = "Left Y-Axis"
    ''' <summary>
    ''' Starts True so that selection-change events raised while DoModal fills the controls do not
    ''' rewrite the settings; DoModal clears it just before ShowDialog.
    ''' </summary>
    Private _IsInitializing As Boolean = True
    ''' <summary>
    ''' Set when the data selection control reports a user change; a later axis change then warns
    ''' that those selections will be reset.
    ''' </summary>
    Private _PlotDataSelectionControlHasBeenUpdated As Boolean = False
    Private _IsReadOnly As Boolean = False
    ''' <summary>
    ''' Set when InitializePlotSettingsForm catches an exception, so DoModal skips the "no report
    ''' points" message after the error dialog has already been shown.
    ''' </summary>
    Private _initializationFailed As Boolean = False

#End Region

#Region "properties"
    Private Property IsInitializing() As Boolean
        Get
            Return _IsInitializing
        End Get
        Set(ByVal value As Boolean)
            _IsInitializing = value
        End Set
    End Property

    ''' <summary>
    ''' True once the data selection control has raised ControlUpdateTriggered since the last
    ''' axis-driven refresh.
    ''' </summary>
    Private Property PlotDataSelectionControlHasBeenUpdated() As Boolean
        Get
            Return _PlotDataSelectionControlHasBeenUpdated
        End Get
        Set(ByVal value As Boolean)
            _PlotDataSelectionControlHasBeenUpdated = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only applies only to QC plots made by a published or default method; it disables the
    ''' settings group box and the OK button.
    ''' </summary>
    Private Property IsReadOnly() As Boolean
        Get
            Return _IsReadOnly
        End Get
        Set(ByVal value As Boolean)
            _IsReadOnly = value
        End Set
    End Property
#End Region

#Region " Windows Form Designer generated code "

    Friend Event ClosePlotSettings()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region "public Methods "

    ''' <summary>
    ''' Closes the form through the base class, for callers holding the IPlotSettingsForm interface.
    ''' </summary>
    Public Sub Close() Implements IPlotSettingsForm.Close
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' Returns Cancel without showing the dialog when initialisation finds no report points or
    ''' fails; otherwise returns whatever ShowDialog produced.
    ''' </summary>
    Public Function DoModal(ByVal parent As Form, ByVal plotInstance As Plot) As DialogResult Implements IPlotSettingsForm.DoModal
        _plotInstance = plotInstance
        _parent = parent

        Me.Text = plotInstance.Name
        ' The icon comes from the plot itself, so each plot's dialog shows that plot's icon.
        Me.Icon = _plotInstance.Icon

        'because there are totally different controls for different plot type,
        'so we have to lay out the controls position first, then we can
        'make the dialog scale to different screen resolutions.
        ConfigureAccordingToPlotType()

        ' A False result here means either no report points or a caught exception, because
        ' InitializePlotSettingsForm falls through to the default False after its Catch.
        Dim validReportPointExist As Boolean = InitializePlotSettingsForm()

        ' Its Boolean result is ignored here, since this call only caches the current control
        ' values into PlotSettings.
        UpdatePlotSettings() 'call this to cache plot settings at runtime. it must be called before plotdataselection control init

        ' Fragment screens use the curves list box rather than the data selection control, so that
        ' control is never initialised for them.
        If Not _plotInstance.PlotSettings.IsFragmentScreen Then

            _plotDataSelectionControl.Init(_plotInstance)
        End If

        If Not validReportPointExist Then
            If Not _initializationFailed Then
                Util.EvalMessageBox("File does not contain any report points.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return DialogResult.Cancel
        End If

        ' IsInitializing is cleared only after all filling is done, so from here on user changes
        ' in the combos and radio buttons go through TriggerPlotDataSelectionControlUpdate.
        Me.StartPosition = FormStartPosition.CenterParent
        IsInitializing = False
        Me.DialogResult = ShowDialog(parent)
        Return Me.DialogResult
    End Function

#End Region

#Region "Plot Settings Form Control Values"
    ''' <summary>
    ''' Fills every control from the plot and its PlotSettings and returns True when at least one
    ''' report point is available; it also changes PlotSettings, resetting the Variables list,
    ''' normalising XAxisVariableName and, for fragment screens, the curve filters and selected
    ''' curves.
    ''' </summary>
    Friend Function InitializePlotSettingsForm() As Boolean
        Try
            Dim validReportPointExist As Boolean

            If _plotInstance.EvaluationPlotType = EvaluationPlotType.QCPlot Then
                IsReadOnly = _plotInstance.CreatedByPublishedMethod OrElse _plotInstance.CreatedByDefaultMethod
            End If

            'now we directly set the GroupBox's Enabled property value, 
            'because it's sure that all the controls in it will
            'be disabled. That means there is no chance that the property value change 
            'get diluted.  
            GroupBox1.Enabled = Not IsReadOnly
            ' The OK button follows read-only mode as well, so a read-only QC plot can only be
            ' cancelled.
            _modalFormFooter.OkIsEnabled = Not IsReadOnly

            _plotNameTextBox.Text = _plotInstance.Name
            _plotNameTextBox.SelectAll()
            ' Focus is set here and again near the end, after other controls have been filled.
            _plotNameTextBox.Focus()

            ' Checking a radio button raises its CheckedChanged handler, which shows the matching
            ' axis panels; the update it triggers is skipped because IsInitializing is still True.
            Select Case _plotInstance.PlotSettings.PlotType
                Case PlotType.ReportPointVsVariable
                    _rpVsVariableRadioButton.Checked = True
                Case PlotType.ReportPointVsReportPoint
                    _rpVsRpRadioButton.Checked = True
            End Select

            ' Report point combos are filled before the response-type and variable combos, and
            ' their result becomes this method's return value.
            validReportPointExist = FillReportPointCombos()
            _leftYAxisResponseComboBox.Items.Clear()

            _xAxisRespTypeComboBox.Items.Clear()
            ' Binding level screens offer only "Relative Response" for the Y axis and leave the X
            ' response combo empty; other plot types fill both combos from the same response type
            ' list.
            If _plotInstance.PlotSettings.EvaluationPlotType <> EvaluationPlotType.BindingLevelScreen Then
                For Each rt As String In _plotInstance.PlotSettings.GetResponseTypes(_plotInstance)
                    _leftYAxisResponseComboBox.Items.Add(rt)
                    _xAxisRespTypeComboBox.Items.Add(rt)
                Next
            Else
                _leftYAxisResponseComboBox.Items.Add("Relative Response")
            End If

            _plotInstance.SetDefaultComboSelection(_leftYAxisResponseComboBox, _plotInstance.PlotSettings.YAxisResponseType)
            _plotInstance.SetDefaultComboSelection(_xAxisRespTypeComboBox, _plotInstance.PlotSettings.XAxisResponseType)

            'Populate available variables
            _xAxisVariableComboBox.Items.Clear()
            ' Variables are rebuilt from the plot's current curves and data reader, so values from
            ' an earlier session do not remain in the list.
            _plotInstance.PlotSettings.Variables.Clear()
            _plotInstance.PlotSettings.Variables.PopulateVariablesForSelectedCurves(_plotInstance.CurveNames(), _plotInstance.DataReader)

            ' "Cycle" is always the first X-axis choice; "File" and "File & Cycle" are added only
            ' when more than one file is joined, for example two joined files give Cycle, File,
            ' File & Cycle, then the variables.
            _xAxisVariableComboBox.Items.Add("Cycle")

            If _plotInstance.NumberOfJoinedFiles > 1 Then
                _xAxisVariableComboBox.Items.Add("File")
                _xAxisVariableComboBox.Items.Add("File & Cycle")
            End If
            Dim variables As New List(Of String)
            Dim defaultVariable As String

            ' A keyword is listed when PlotConfigSettings does not hide it; on fragment screens
            ' "Conc" and "MW" are listed even if hidden. The display name, not the keyword, is
            ' added to the combo.
            For Each keyword As String In _plotInstance.PlotSettings.Variables.GetDisplayNames.ToArray()
                If (_plotInstance.PlotSettings.IsFragmentScreen AndAlso (keyword = "Conc" OrElse keyword = "MW")) OrElse Not _
                    PlotConfigSettings.HideKeyword(keyword) Then
                    variables.Add(PlotConfigSettings.GetDisplayName(keyword))
                End If

            Next
            _xAxisVariableComboBox.Items.AddRange(variables.ToArray())
            ' The stored X-axis name is converted to its display name so it matches the combo
            ' items added above before it is used as the default selection.
            _plotInstance.PlotSettings.XAxisVariableName = PlotConfigSettings.GetDisplayName(_plotInstance.PlotSettings.XAxisVariableName)
            defaultVariable = _plotInstance.PlotSettings.XAxisVariableName
            ' With several joined files and no stored variable, the default is "File & Cycle";
            ' with one file and no stored variable the empty name is passed on unchanged.
            If String.IsNullOrEmpty(defaultVariable) AndAlso _plotInstance.NumberOfJoinedFiles > 1 Then
                defaultVariable = "File & Cycle"
            End If

            _plotInstance.SetDefaultComboSelection(_xAxisVariableComboBox, defaultVariable)
            ' All three panels are hidden first, then only the ones for the current plot type are
            ' shown, so a panel from another plot type does not stay visible.
            _leftYAxisPanel.Visible = False
            _xAxisRpPanel.Visible = False
            _xAxisVariablePanel.Visible = False

            Select Case _plotInstance.PlotSettings.PlotType
                Case PlotType.ReportPointVsVariable
                    _leftYAxisPanel.Visible = True
                    _xAxisVariablePanel.Visible = True

                Case PlotType.ReportPointVsReportPoint
                    _leftYAxisPanel.Visible = True
                    _xAxisRpPanel.Visible = True
            End Select
            If _plotInstance.PlotSettings.IsFragmentScreen Then
                ' BeginUpdate and EndUpdate around the refill avoid repainting the list box once
                ' per added item.
                _curvesListBox.BeginUpdate()
                _curvesListBox.Items.Clear()
                ' The curve filter is reset to the corrected curve type alone before the available
                ' curves are worked out, so the list shows only corrected curves.
                _plotInstance.PlotSettings.FilteredCurveTypes.Clear()

                _plotInstance.PlotSettings.FilteredCurveTypes.Add(CType(CurveType.Corrected, CurveType).ToString, CType(CurveType.Corrected, CurveType).ToString)
                Dim selections = New DataSelection()
                _plotInstance.PlotSettings.PopulateAvaliableCurvesAndReportPointsAndVariables(_plotInstance, selections, False)
                Dim avaliableCurveNames As List(Of String) = _plotInstance.PlotSettings.AvailableCurveNames.OfType(Of String).ToList
                For Each curveName In avaliableCurveNames
                    _curvesListBox.Items.Add(curveName)
                Next
                Dim selectedCurveNames As List(Of String) = _plotInstance.PlotSettings.SelectedCurveNamesList
                ' When no curves were selected before, every available curve is selected and also
                ' stored in the settings, so a new fragment screen starts with all curves checked.
                If selectedCurveNames.Count = 0 Then
                    selectedCurveNames = avaliableCurveNames
                    _plotInstance.PlotSettings.SelectedCurveNames.AddRange(selectedCurveNames)
                End If
                For i As Integer = 0 To avaliableCurveNames.Count - 1
                    ' Check states are set by index, which works because the list box items were
                    ' added in the same order as avaliableCurveNames; 1 and 0 are the CheckState
                    ' values Checked and Unchecked.
                    _curvesListBox.SetItemCheckState(i, If(selectedCurveNames.Contains(avaliableCurveNames(i)), 1, 0))
                Next

                _curvesListBox.EndUpdate()

            End If

            _plotNameTextBox.SelectAll()
            _plotNameTextBox.Focus()

            ' The help topic follows the plot type, and QC plots in read-only mode get their own
            ' topic.
            Select Case _plotInstance.PlotSettings.EvaluationPlotType
                Case EvaluationPlotType.QCPlot
                    If IsReadOnly Then
                        _modalFormFooter.HelpTopic = HelpTopic.QCPlotSettingsReadOnly
                    Else
                        _modalFormFooter.HelpTopic = HelpTopic.QCPlotSettings
                    End If
                Case EvaluationPlotType.BindingLevelScreen
                    _modalFormFooter.HelpTopic = HelpTopic.BindingLevelScreenSettings
                Case EvaluationPlotType.ResultPlot
                    _modalFormFooter.HelpTopic = HelpTopic.ResultPlotSettings
            End Select

            Return validReportPointExist
        Catch ex As Exception
            ' After the error dialog, the method ends without a Return, so the caller gets the
            ' default False.
            _initializationFailed = True
            ExceptionManager.Instance.ShowDialog(_parent, ex)
        End Try


    End Function
    ' conventions of plot setting UI, some evaluation plots just has minimal items to show
    ' so we must have different layout for some plots. in order to scale the GUI to different
    ' screen resolutions, so we must line up all the controls first then we can use DPI scale.
    ' that's what this function intented to do

    Friend Sub ConfigureAccordingToPlotType()
        ' Result plots and binding level screens drop the plot-type row, so the controls below it
        ' are moved up by deltaTranslate; for example a radio bottom of 80 and a text box bottom
        ' of 40 gives 80 - 40 - 5 = 35 pixels.
        Select Case _plotInstance.EvaluationPlotType

            Case EvaluationPlotType.ResultPlot, EvaluationPlotType.BindingLevelScreen

                _plotTypeLabel.Visible = False
                _rpVsRpRadioButton.Visible = False
                ' These plot types are always report point versus report point, so that choice is
                ' forced even though the radio buttons are hidden.
                _rpVsRpRadioButton.Checked = True
                _rpVsVariableRadioButton.Visible = False
                _modalFormFooter.OkButtonText = "Next >"

                Dim deltaTranslate As Integer = _rpVsRpRadioButton.Bottom - _plotNameTextBox.Bottom - 5
                Dim originalHeight As Integer = _axisSettingGroupBox.Height

                _axisSettingGroupBox.Top = _axisSettingGroupBox.Top - deltaTranslate
                _axisSettingGroupBox.Height = originalHeight

                If Not _plotInstance.PlotSettings.IsFragmentScreen Then
                    _plotDataSelectionControl.Top = _plotDataSelectionControl.Top - deltaTranslate
                End If

                _curveLbl.Top = _curveLbl.Top - deltaTranslate
                If _plotInstance.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then
                    _plotDataSelectionControl.Visible = False
                    _curvesListBox.Visible = True
                    _curvesListBox.Top = _curveLbl.Top
                    ' The curves list replaces the data selection control, so the shrink is
                    ' reduced by their height difference; with the 35 above, a 120-pixel list and
                    ' a 100-pixel control, the form shrinks by 35 - 20 = 15.
                    deltaTranslate = deltaTranslate - (_curvesListBox.Height - _plotDataSelectionControl.Height)
                End If
                GroupBox1.Height = GroupBox1.Height - deltaTranslate

                originalHeight = _modalFormFooter.Height
                _modalFormFooter.Top = _modalFormFooter.Height - deltaTranslate

                Me.Height = Me.Height - deltaTranslate
        End Select

        ' Manual plots have no data selection area, so the group box and form shrink by the gap
        ' between the bottom of that control and the bottom of the axis settings box.
        If _plotInstance.EvaluationPlotType = EvaluationPlotType.ManualPlot Then
            _plotDataSelectionControl.Visible = False
            _curveLbl.Visible = False
            _modalFormFooter.OkButtonText = "Finish"

            Dim deltaTranslate As Integer = _plotDataSelectionControl.Bottom - _axisSettingGroupBox.Bottom

            GroupBox1.Height = GroupBox1.Height - deltaTranslate

            _modalFormFooter.Top = _modalFormFooter.Height - deltaTranslate

            Me.Height = Me.Height - deltaTranslate
        End If

        ' The data selection control is used here only for curve and cycle selection, so its
        ' previous/next buttons, curve names, cycle type and variable value parts are hidden.
        If Not _plotInstance.PlotSettings.IsFragmentScreen Then
            _plotDataSelectionControl.HidePreviousNextButtonsCurveNames = True
            _plotDataSelectionControl.HideCycleTypeAndVariableValue = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True if report point exists.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function FillReportPointCombos() As Boolean
        ' Both combos receive the same names, so either axis can use any report point.
        _leftYAxisRpComboBox.Items.Clear()
        _xAxisRptComboBox.Items.Clear()
        Dim rp As String
        Dim validReportPoint As Boolean = False

        Dim reportPointNames As List(Of String)
        ' Fragment screens list the sample report points and keep their original order; other
        ' plots use all report points and sort both combos alphabetically.
        If _plotInstance.PlotSettings.IsFragmentScreen Then
            reportPointNames = _plotInstance.SampleReportPointNames
        Else
            reportPointNames = _plotInstance.ReportPointNames
        End If

        For Each rp In reportPointNames
            _leftYAxisRpComboBox.Items.Add(rp)
            _xAxisRptComboBox.Items.Add(rp)
            validReportPoint = True
        Next
        If Not _plotInstance.PlotSettings.IsFragmentScreen Then
            _leftYAxisRpComboBox.Sorted = True
            _xAxisRptComboBox.Sorted = True
        End If
        If validReportPoint Then
            ' A fragment screen with no stored Y report point defaults to "binding_early", and the
            ' user is told when that name is missing, which SelectedIndex below 0 shows.
            If _plotInstance.PlotSettings.IsFragmentScreen AndAlso String.IsNullOrEmpty(_plotInstance.PlotSettings.YAxisReportPointName) Then
                _plotInstance.SetDefaultComboSelection(_leftYAxisRpComboBox, "binding_early")
                If _leftYAxisRpComboBox.SelectedIndex < 0 Then
                    Util.EvalMessageBox("The recommended report point 'binding_early' does not exist in the current evaluation.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                _plotInstance.SetDefaultComboSelection(_leftYAxisRpComboBox, _plotInstance.PlotSettings.YAxisReportPointName)
            End If

            _plotInstance.SetDefaultComboSelection(_xAxisRptComboBox, _plotInstance.PlotSettings.XAxisReportPointName)
        End If
        Return validReportPoint
    End Function

    ''' <summary>
    ''' Copies the control values into PlotSettings and rebuilds the available curves for the chosen
    ''' report points; returns True on success and False when a check fails or an exception is
    ''' caught. Exit Function returns the default False, and the Finally block still restores the
    ''' parent's cursor.
    ''' </summary>
    Public Function UpdatePlotSettings() As Boolean
        Dim result As Boolean
        Dim selection As New DataSelection()
        Try
            _parent.Cursor = Cursors.WaitCursor
            result = False
            With _plotInstance.PlotSettings
                'plotType
                .PlotName = Trim(_plotNameTextBox.Text)
                ' The name is checked first for format, with 30 passed as the limit, and then by
                ' the plot with VerifyItemName; on either failure the text is selected so the user
                ' can retype it.
                If Not Util.IsNameValid("Plot name", .PlotName, 30) Then
                    _plotNameTextBox.SelectAll()
                    _plotNameTextBox.Focus()

                    Exit Function
                ElseIf Not _plotInstance.VerifyItemName(.PlotName, False) Then
                    _plotNameTextBox.SelectAll()
                    _plotNameTextBox.Focus()

                    Exit Function
                End If

                ' A fragment screen needs at least one available and one checked curve; the
                ' checked curves replace the stored selection in list order.
                If _plotInstance.PlotSettings.IsFragmentScreen Then
                    If _curvesListBox.Items.Count = 0 Then
                        Util.EvalMessageBox("No solvent corrected curves available", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                    Dim selectedCurveNames As New List(Of String)
                    For i As Integer = 0 To _curvesListBox.Items.Count - 1
                        If (_curvesListBox.GetItemChecked(i)) Then
                            selectedCurveNames.Add(_curvesListBox.Items(i).ToString())
                        End If
                    Next
                    If selectedCurveNames.Count = 0 Then
                        Util.EvalMessageBox("No solvent corrected curves selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                    _plotInstance.PlotSettings.SelectedCurveNames.Clear()
                    _plotInstance.PlotSettings.SelectedCurveNames.AddRange(selectedCurveNames)
                End If
                _plotInstance.Name = .PlotName
                If (_rpVsRpRadioButton.Checked) Then
                    .PlotType = PlotType.ReportPointVsReportPoint
                Else
                    If _rpVsVariableRadioButton.Checked Then
                        .PlotType = PlotType.ReportPointVsVariable
                    End If
                End If

                'axisConfig
                .XAxisVariableName = ""
                .XAxisReportPointName = ""
                .YAxisReportPointName = ""
                Select Case _plotInstance.PlotSettings.PlotType
                    Case PlotType.ReportPointVsVariable

                        ' Without a Y report point nothing can be plotted, so the save stops here
                        ' with focus on that combo.
                        If _leftYAxisRpComboBox.SelectedItem Is Nothing Then
                            Util.EvalMessageBox("A report point must be selected.", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            _leftYAxisRpComboBox.SelectAll()
                            _leftYAxisRpComboBox.Focus()
                            Exit Function
                        End If
                        .YAxisReportPointName = CType(_leftYAxisRpComboBox.SelectedItem, String)
                        .YAxisResponseType = CType(_leftYAxisResponseComboBox.SelectedItem, String)
                        .XAxisVariableName = CType(_xAxisVariableComboBox.SelectedItem, String)
                        selection.AddReportPoint(.YAxisReportPointName)

                    Case PlotType.ReportPointVsReportPoint
                        If _leftYAxisRpComboBox.SelectedItem Is Nothing Then
                            Util.EvalMessageBox("A report point must be selected.", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            _leftYAxisRpComboBox.SelectAll()
                            _leftYAxisRpComboBox.Focus()
                            Exit Function
                        ElseIf _xAxisRptComboBox.SelectedItem Is Nothing Then
                            Util.EvalMessageBox("A report point must be selected.", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            _xAxisRptComboBox.SelectAll()
                            _xAxisRptComboBox.Focus()
                            Exit Function
                        End If
                        .YAxisReportPointName = CType(_leftYAxisRpComboBox.SelectedItem, String)
                        .YAxisResponseType = CType(_leftYAxisResponseComboBox.SelectedItem, String)
                        .XAxisReportPointName = CType(_xAxisRptComboBox.SelectedItem, String)
                        .XAxisResponseType = CType(_xAxisRespTypeComboBox.SelectedItem, String)
                        selection.AddReportPoint(.YAxisReportPointName)
                        ' The X report point is added to the selection only when it differs from
                        ' Y, so plotting a report point against itself adds it once.
                        If .YAxisReportPointName <> .XAxisReportPointName Then
                            selection.AddReportPoint(.XAxisReportPointName)
                        End If
                End Select

                ' The label format is derived from the X-axis variable name, which is empty for
                ' report point versus report point plots.
                .XAxisLabelFormat = _plotInstance.SetXAxisLabelFormat(.XAxisVariableName)
                ' The curves and variables available to the data selection control are recomputed
                ' from the report points collected in the selection.
                .PopulateAvaliableCurvesAndReportPointsAndVariables(_plotInstance, selection, False)
            End With
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
            Return False
        Finally
            _parent.Cursor = Cursors.Default
        End Try
        Return True
    End Function
#End Region

#Region "private event handler"
    'event handlers
    Private Sub _rpVsVariableRadioButton_CheckedChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles _rpVsVariableRadioButton.CheckedChanged
        ' CheckedChanged also fires when this button is unchecked, so switching plot types runs
        ' both radio handlers and can trigger two updates.
        Try
            _leftYAxisLabel.Text = Y_AXIS_LABEL
            _xAxisVariablePanel.Visible = True
            _xAxisRpPanel.Visible = False

            ' Passes the change on so that the settings and the data selection control follow the
            ' new plot type.
            TriggerPlotDataSelectionControlUpdate(sender, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _rpVsRpRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _rpVsRpRadioButton.CheckedChanged
        Try
            ' Report point versus report point uses the Y-axis panel together with the X report
            ' point panel instead of the X variable panel.
            _leftYAxisPanel.Visible = True
            _leftYAxisLabel.Text = Y_AXIS_LABEL
            _xAxisVariablePanel.Visible = False
            _xAxisRpPanel.Visible = True

            TriggerPlotDataSelectionControlUpdate(sender, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Setting DialogResult on a modal form closes it with that result.
    ''' </summary>
    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
    Private Sub _finishButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The dialog closes with OK only when the settings were saved; otherwise it stays open
            ' so the user can correct the input.
            If UpdatePlotSettings() Then
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both footer buttons: OK saves first and leaves the dialog open if the save fails,
    ''' while any other result closes it with Cancel.
    ''' </summary>
    Private Sub footer_closeForm(ByVal sender As Object, ByVal e As CloseFormEventArgs) Handles _modalFormFooter.CloseForm
        Try
            If e.DialogResult = DialogResult.OK Then
                If UpdatePlotSettings() Then
                    Me.DialogResult = DialogResult.OK
                End If
            Else
                Me.DialogResult = DialogResult.Cancel
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' We need neither a SelectedCurveTypesChanged nor a SelectedCycleTypesChanged method 
    ''' here. When the cycle type or the curve type was changed in the plotDataselectionControl
    ''' object, it already called UpdatePlotSettings();
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TriggerPlotDataSelectionControlUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles _leftYAxisResponseComboBox.SelectedIndexChanged, _leftYAxisRpComboBox.SelectedValueChanged, _xAxisRptComboBox.SelectedValueChanged, _xAxisVariableComboBox.SelectedIndexChanged, _xAxisRespTypeComboBox.SelectedIndexChanged
        Try
            ' Skipped while DoModal is filling the controls and always for manual plots, which
            ' have no data selection control.
            If Not (IsInitializing OrElse _plotInstance.EvaluationPlotType = EvaluationPlotType.ManualPlot) Then
                ' The warning appears only when some curve, cycle type or variable selection
                ' exists and the user changed it in the data selection control; the selection is
                ' then reset to no curves, all cycle types and no variable values before the
                ' settings are rewritten.
                If _plotInstance.PlotSettings.SelectedCurveNames.Count > 0 OrElse _plotInstance.PlotSettings.SelectedCycleTypes <> CycleASP.All OrElse _plotInstance.PlotSettings.SelectedVariableValues.Count > 0 Then
                    If PlotDataSelectionControlHasBeenUpdated Then
                        MessageBox.Show("The selection of cycles, cycle types or variables will be reverted to default.", "Plot Settings")

                        'keep plotsettings in sync with plotSelectionControl values
                        _plotInstance.PlotSettings.SelectedCurveNames.Clear()
                        _plotInstance.PlotSettings.SelectedCycleTypes = CycleASP.All
                        _plotInstance.PlotSettings.SelectedVariableValues.Clear()
                    End If
                End If
                ' Its result is ignored; when validation fails, the data selection control is
                ' still re-initialised from whatever the settings hold.
                UpdatePlotSettings()
                If Not _plotInstance.PlotSettings.IsFragmentScreen Then

                    _plotDataSelectionControl.Init(_plotInstance)
                End If

                ' The flag is cleared after each refresh, so the warning only concerns changes
                ' made in the data selection control since the last axis change.
                PlotDataSelectionControlHasBeenUpdated = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _plotDataSelectionControl_ControlUpdateTriggered(ByVal sender As Object, ByVal e As System.EventArgs) Handles _plotDataSelectionControl.ControlUpdateTriggered
        Try
            ' Only records the change; the warning and reset happen on the next axis change in
            ' TriggerPlotDataSelectionControlUpdate.
            PlotDataSelectionControlHasBeenUpdated = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The selection list should be cleared when it loses its focus.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _curvesListBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _curvesListBox.LostFocus
        Try
            ' Clears only the highlighted rows; the check states, which UpdatePlotSettings reads,
            ' stay as they are.
            _curvesListBox.SelectedIndices.Clear()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

End Class
