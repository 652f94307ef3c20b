' Lets the user edit an existing Plot's settings in a modal dialog: the plot name, the plot type
' (report point against a variable, or report point against report point), and the report points,
' response types and x-axis variable for each axis. DoModal keeps the plot and owner form, fills
' the controls through InitializePlotSettingsForm, and shows the dialog only when that returns
' True. The Finish button runs UpdatePlotSettings, which validates the input, writes it back into
' the plot's PlotSettings and re-queries the curves, report points and variables. OK is set only
' when that succeeds. The two radio buttons switch which x-axis panel is visible.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.Shared

Partial Friend Class PlotSettingsForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm
#Region "Fields, Properties, Constants, and Events"
    ''' <summary>
    ''' The plot being edited. DoModal sets it, and the other methods and handlers read it, so
    ''' DoModal must run before the form is used.
    ''' </summary>
    Private WithEvents _plotInstance As Plot
    ''' <summary>
    ''' Owner form passed to DoModal. It is the owner of the dialog and of exception dialogs raised
    ''' during initialization, and it carries the wait cursor in UpdatePlotSettings.
    ''' </summary>
    Private _parent As System.Windows.Forms.Form
    Private Const Y_AXIS_LABEL As String = "Y-Axis"
    Private Const LEFT_Y_AXIS_LABEL As String = "Left Y-Axis"
    ''' <summary>
    ''' Set when InitializePlotSettingsForm caught an exception, so DoModal can tell that failure
    ''' apart from a plot without report point data.
    ''' </summary>
    Private _initializationFailed As Boolean
    Friend Event ClosePlotSettings()
#End Region

#Region "Constructor / Private Methods"

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns Cancel without showing the form when initialization fails. Otherwise it returns
    ''' whatever result the modal dialog closes with, which is OK only after a successful Finish.
    ''' </summary>
    Public Overloads Function DoModal(ByVal parent As System.Windows.Forms.Form, ByVal plotInstance As Plot) As DialogResult
        Me._plotInstance = plotInstance
        Me._parent = parent

        Me.Text = plotInstance.Name
        'get the evaluation icon to the form
        Me.Icon = Me._plotInstance.Icon

        ' A False result means either no report point data or an exception already shown
        ' inside InitializePlotSettingsForm, since falling off its end returns False; only
        ' the first case gets this message, and the dialog is never shown.
        If InitializePlotSettingsForm() = False Then
            If Not Me._initializationFailed Then
                Util.EvalMessageBox("File does not contain any report points.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return System.Windows.Forms.DialogResult.Cancel
        End If
        Me.StartPosition = FormStartPosition.CenterParent

        ' The help topic is shown before the dialog opens, passing False here and True from the
        ' Help button.
        Me._plotInstance.ShowHelpTopic(Me, HelpTopic.Settings, False)

        Me.DialogResult = MyBase.ShowDialog(parent)

        Return Me.DialogResult
    End Function

    ''' <summary>
    ''' Fills every control from the plot's current settings and returns whether
    ''' FillReportPointCombos found report point data. The Try returns early on success, so an
    ''' exception runs past End Try to the end of the function, which returns the default False with
    ''' _initializationFailed set.
    ''' </summary>
    Friend Function InitializePlotSettingsForm() As Boolean
        Dim responseName As String
        Dim hasReportPointData As Boolean
        'A list of variable names used to hold the variable display names
        Dim avaliableVariableDisplayNames As List(Of String) = New List(Of String)
        'A variable full name (BaseName + Unit) for a variable name
        Dim fullName As String
        ' Reset on each call so that a failure from an earlier call does not linger.
        Me._initializationFailed = False
        Try
            'Disable all the control to prevent any editing since its created 
            'using template or default
            Me._finishButton.Enabled = Not (Me._plotInstance.CreatedByPublishedMethod Or Me._plotInstance.CreatedByDefaultMethod)
            ' The group box follows the Finish button, so a plot created by a published or default
            ' method can be viewed but not edited or saved.
            Me.GroupBox1.Enabled = _finishButton.Enabled

            'Initialize name
            With Me._plotNameTextBox
                .Text = Me._plotInstance.Name
                .SelectAll()
                .Focus()
            End With

            'Initialize plot type
            Select Case Me._plotInstance.PlotSettings.PlotType
                Case PlotType.ReportPointVsVariable
                    ' Setting Checked raises the CheckedChanged handlers below, which change panel
                    ' visibility. The panel setup further down overrides whatever they did.
                    Me._rpVsVariableRadioButton.Checked = True
                Case PlotType.ReportPointVsReportPoint
                    Me._rpVsRpRadioButton.Checked = True
            End Select

            ' populate combo boxes
            hasReportPointData = Me._plotInstance.FillReportPointCombos()

            ' Both response combos get the same list. They are cleared first so a repeated call
            ' does not append duplicates.
            Me._leftYAxisResponseComboBox.Items.Clear()
            Me._xAxisRespTypeComboBox.Items.Clear()
            For Each responseName In Me._plotInstance.PlotSettings.GetResponseTypes(Me._plotInstance)
                Me._leftYAxisResponseComboBox.Items.Add(responseName)
                Me._xAxisRespTypeComboBox.Items.Add(responseName)
            Next responseName

            ' The extra MW Adjusted Response choice is offered only when at least one cycle has a
            ' molecular weight keyword with a numeric value.
            If Me.DoesKeywordExist(KeywordType.MolecularWeight) = True Then
                Me._leftYAxisResponseComboBox.Items.Add("MW Adjusted Response")
                Me._xAxisRespTypeComboBox.Items.Add("MW Adjusted Response")
            End If

            'Set selections on combos
            Me._plotInstance.SetDefaultComboSelection(Me._leftYAxisResponseComboBox, Me._plotInstance.PlotSettings.YAxisResponseType)
            Me._plotInstance.SetDefaultComboSelection(Me._xAxisRespTypeComboBox, Me._plotInstance.PlotSettings.XAxisResponseType)

            'Variables
            Me._xAxisVariableComboBox.Items.Clear()

            'Remove any previous list
            Me._plotInstance.PlotSettings.Variables.Clear()
            'Populate Variables for selected Curves
            Me._plotInstance.PlotSettings.Variables.PopulateVariablesForSelectedCurves(Me._plotInstance.CurveNames(), Me._plotInstance.DataReader)
            ' Cycle Number is always offered. File and File & Cycle Number are added only when
            ' more than one file is joined: two joined files give three fixed entries before the
            ' variables, while one file gives just Cycle Number.
            Me._xAxisVariableComboBox.Items.Add("Cycle Number")
            If Me._plotInstance.NumberOfJoinedFiles > 1 Then
                Me._xAxisVariableComboBox.Items.Add("File")
                Me._xAxisVariableComboBox.Items.Add("File & Cycle Number")
            End If

            ' Keywords that PlotConfigSettings marks as hidden are left out, and the rest are
            ' listed under their display names.
            For Each fullName In Me._plotInstance.PlotSettings.Variables.GetDisplayNames().ToArray()
                If PlotConfigSettings.HideKeyword(fullName) = False Then
                    avaliableVariableDisplayNames.Add(PlotConfigSettings.GetDisplayName(fullName))
                End If
            Next

            ' for some reason AddRange needed an object array
            Me._xAxisVariableComboBox.Items.AddRange(avaliableVariableDisplayNames.ToArray())

            ' The stored x-axis variable is converted to its display name so that it matches the
            ' combo items added above before the selection is made.
            Me._plotInstance.PlotSettings.XAxisVariableName = PlotConfigSettings.GetDisplayName(Me._plotInstance.PlotSettings.XAxisVariableName)
            'Select the xAxis variable
            Me._plotInstance.SetDefaultComboSelection(Me._xAxisVariableComboBox, Me._plotInstance.PlotSettings.XAxisVariableName)

            'Make the panels invisible initially
            Me._leftYAxisPanel.Visible = False
            Me._xAxisRpPanel.Visible = False
            Me._xAxisVariablePanel.Visible = False

            'Initialize the visible panels accordingly
            Select Case Me._plotInstance.PlotSettings.PlotType
                ' A PlotType other than these two leaves all three panels hidden.
                Case PlotType.ReportPointVsVariable
                    Me._leftYAxisPanel.Visible = True
                    Me._xAxisVariablePanel.Visible = True
                Case PlotType.ReportPointVsReportPoint
                    Me._leftYAxisPanel.Visible = True
                    Me._xAxisRpPanel.Visible = True
            End Select

            Return hasReportPointData
        Catch exc As Exception
            Me._initializationFailed = True
            ExceptionManager.Instance.ShowDialog(_parent, exc)
        End Try
        ' Since exception occurred and hence false should be returned
        _plotNameTextBox.SelectAll()
        _plotNameTextBox.Focus()
    End Function


    ''' <summary>
    ''' Validates the dialog input and copies it into the plot's PlotSettings, returning True only
    ''' when every check passes and the re-query succeeds. Each Exit Function returns the function's
    ''' default False and leaves the dialog open. The Finally block still restores the parent's
    ''' cursor on every path.
    ''' </summary>
    Public Function UpdatePlotSettings() As Boolean
        Dim result As Boolean
        Dim dataSelection As DataSelection = New DataSelection
        Dim errorMessageList As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection
        Try
            _parent.Cursor = Cursors.WaitCursor
            result = False
            With Me._plotInstance.PlotSettings
                ' PlotName is written into the settings before it is validated, so a rejected name
                ' stays in PlotSettings. The plot's own Name changes only after both the validity
                ' check and the existing-name check pass.
                .PlotName = Trim(Me._plotNameTextBox.Text)

                'Name Validation
                If Util.IsNameValid("Plot name", .PlotName, 30) = False Then
                    With Me._plotNameTextBox
                        .SelectAll()
                        .Focus()
                    End With
                    Exit Function
                End If

                'Check for existing plot / template name
                If Me._plotInstance.VerifyEvaluationItemName(.PlotName, False) = False Then
                    With Me._plotNameTextBox
                        .SelectAll()
                        .Focus()
                    End With
                    Exit Function
                End If

                Me._plotInstance.Name = .PlotName

                ' Assign property based on selection
                If Me._rpVsRpRadioButton.Checked Then
                    ' If neither radio button is checked, the previous PlotType is kept.
                    .PlotType = PlotType.ReportPointVsReportPoint
                ElseIf Me._rpVsVariableRadioButton.Checked Then
                    .PlotType = PlotType.ReportPointVsVariable
                End If

                ' All three axis names are cleared first so that only those belonging to the
                ' chosen plot type end up set. For example, a report point vs variable plot keeps
                ' an empty XAxisReportPointName.
                .XAxisVariableName = ""
                .XAxisReportPointName = ""
                .YAxisReportPointName = ""

                ' Assign axis setting values based on plot type
                Select Case Me._plotInstance.PlotSettings.PlotType
                    Case PlotType.ReportPointVsVariable
                        ' y left axis selected index must be > 0 i.e., a report point must be selected
                        If Me._leftYAxisRpComboBox.SelectedItem Is Nothing Then
                            Util.EvalMessageBox("A report point must be selected.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me._leftYAxisRpComboBox.SelectAll()
                            Me._leftYAxisRpComboBox.Focus()
                            Exit Function
                        End If
                        .YAxisReportPointName = CType(Me._leftYAxisRpComboBox.SelectedItem, String)
                        ' An empty response combo stores Nothing here, because CType of a null
                        ' SelectedItem to String is Nothing.
                        .YAxisResponseType = CType(Me._leftYAxisResponseComboBox.SelectedItem, String)
                        .XAxisVariableName = CType(Me._xAxisVariableComboBox.SelectedItem, String)
                        'data selection check                            
                        dataSelection.AddReportPoint(.YAxisReportPointName)
                    Case PlotType.ReportPointVsReportPoint

                        ' y left axis selected index must be > 0 i.e., a report point must be selected
                        If Me._leftYAxisRpComboBox.SelectedItem Is Nothing Then
                            Util.EvalMessageBox("A report point must be selected.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me._leftYAxisRpComboBox.SelectAll()
                            Me._leftYAxisRpComboBox.Focus()
                            Exit Function
                        End If
                        ' x axis selected index must be > 0 i.e., a report point must be selected
                        If Me._xAxisRptComboBox.SelectedItem Is Nothing Then
                            Util.EvalMessageBox("A report point must be selected.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me._xAxisRptComboBox.SelectAll()
                            Me._xAxisRptComboBox.Focus()
                            Exit Function
                        End If
                        .YAxisReportPointName = CType(Me._leftYAxisRpComboBox.SelectedItem, String)
                        .YAxisResponseType = CType(Me._leftYAxisResponseComboBox.SelectedItem, String)
                        .XAxisReportPointName = CType(Me._xAxisRptComboBox.SelectedItem, String)
                        .XAxisResponseType = CType(Me._xAxisRespTypeComboBox.SelectedItem, String)
                        'data selection check
                        dataSelection.AddReportPoint(.YAxisReportPointName)
                        ' The x report point is added only when it differs from the y one, so
                        ' choosing report point A for both axes puts A in the selection once.
                        If .YAxisReportPointName <> .XAxisReportPointName Then
                            dataSelection.AddReportPoint(.XAxisReportPointName)
                        End If

                End Select

                ' For a report point vs report point plot, the variable name was cleared above, so
                ' the label format is derived from an empty name.
                .XAxisLabelFormat = Me._plotInstance.SetXAxisLabelFormat(.XAxisVariableName)

                'Populate all avaliable curves (and reportpoints and variables) by doing query
                .PopulateAvaliableCurvesAndReportPointsAndVariables(Me._plotInstance, dataSelection, False)
            End With
        Catch exc As System.Exception
            ExceptionManager.Instance.ShowDialog(Me, exc)
            Return False
        Finally
            _parent.Cursor = Cursors.Default
        End Try
        ' Reached only when validation passed and the query returned without an exception.
        Return True
    End Function

    ''' <summary>
    ''' Walks the cycles of the plot's data reader and returns True at the first cycle whose curve
    ''' carries a molecular weight keyword that parses as a number under the invariant culture. For
    ''' example, 12.5 passes but 12,5 fails, because NumberStyles.Float does not allow group
    ''' separators. With no such cycle, or no cycles at all, the False set on entry is returned.
    ''' </summary>
    Private Function DoesKeywordExist(ByVal keyword As KeywordType) As Boolean
        Dim keywordItem As KeywordItem
        Dim keywordValue As Double
        DoesKeywordExist = False
        For Each cycle As CycleItem In Me._plotInstance.DataReader.Cycles
            keywordItem = cycle.Curves.AnyCurve.GetKeyword(KeywordType.MolecularWeight)
            ' Check if the molecular weight of the cycle item is available.
            If keywordItem IsNot Nothing AndAlso _
            Double.TryParse(keywordItem.Value, Globalization.NumberStyles.Float, _
                            Globalization.NumberFormatInfo.InvariantInfo, keywordValue) Then
                ' In the case when thereatleast one cycle whose molecular weight is available
                ' return true
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Runs whenever this button's Checked state changes, both when it is set and when it is
    ''' cleared, since the body does not test Checked. It shows the variable panel for the x axis
    ''' and hides the report point panel.
    ''' </summary>
    Private Sub _rpVsVariableRadioButton_CheckedChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles _rpVsVariableRadioButton.CheckedChanged
        Try
            _leftYAxisLabel.Text = Y_AXIS_LABEL
            _xAxisVariablePanel.Visible = True
            _xAxisRpPanel.Visible = False
        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for report point vs report point: the x axis takes a report point instead of a
    ''' variable, and the left y-axis panel is also made visible.
    ''' </summary>
    Private Sub _rpVsRpRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _rpVsRpRadioButton.CheckedChanged
        Try
            _leftYAxisPanel.Visible = True
            _leftYAxisLabel.Text = Y_AXIS_LABEL
            _xAxisVariablePanel.Visible = False
            _xAxisRpPanel.Visible = True
        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            ' Setting DialogResult on a modal form closes it, and DoModal then returns Cancel.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _finishButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _finishButton.Click
        Try
            ' OK, and with it the closing of the dialog, happens only when UpdatePlotSettings
            ' succeeds. On failure the dialog stays open so the user can correct the input.
            If (Me.UpdatePlotSettings() = True) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Passes True here, whereas DoModal passes False when it shows the same topic before
            ' opening the dialog.
            Me._plotInstance.ShowHelpTopic(Me, HelpTopic.Settings, True)
        Catch exc As Exception
            ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub
#End Region
End Class
