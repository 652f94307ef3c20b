' A modal dialog that edits the settings of a clean screen plot: a baseline difference plotted
' against a chosen x-axis variable for a chosen set of curves. DoModal stores the plot and the
' parent form, fills the controls through InitializePlotSettingsForm and then shows the dialog.
' When the footer reports OK, UpdatePlotSettings validates the input and writes it back into the
' plot's PlotSettings. The dialog closes only if that succeeds. Both methods read _plotInstance,
' so DoModal must assign it before either runs.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared

Partial Public Class CleanScreenSettingsForm
    Inherits System.Windows.Forms.Form
    Implements IPlotSettingsForm

#Region " Private Members "
    ''' <summary>
    ''' Set by DoModal; InitializePlotSettingsForm and UpdatePlotSettings use it without a null
    ''' check.
    ''' </summary>
    Private _plotInstance As Plot
    ''' <summary>
    ''' Kept so that UpdatePlotSettings can show the wait cursor on the owning form.
    ''' </summary>
    Private _parent As Form

#End Region


#Region " New "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region


#Region " Public Methods "

    ''' <summary>
    ''' Shadows the base Close so that the form can satisfy the interface member.
    ''' </summary>
    Public Shadows Sub Close() Implements IPlotSettingsForm.Close
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' The title and icon come from the plot, and the controls are filled before ShowDialog blocks.
    ''' The result of ShowDialog is both stored on the form and returned.
    ''' </summary>
    Public Function DoModal(ByVal parent As Form, ByVal plotInstance As Plot) As DialogResult Implements IPlotSettingsForm.DoModal
        _plotInstance = plotInstance
        _parent = parent
        Me.Text = plotInstance.Name
        Me.Icon = _plotInstance.Icon
        InitializePlotSettingsForm()
        Me.DialogResult = Me.ShowDialog(parent)
        Return Me.DialogResult
    End Function

#End Region


#Region " Friend Methods "

    Friend Sub InitializePlotSettingsForm()
        Dim additionalVariables As New List(Of String)
        _xAxisVariableComboBox.Items.Clear()
        ' Clears the variables and rebuilds them from the plot's current curves and data reader,
        ' so the combo box lists only variables found in that data.
        _plotInstance.PlotSettings.Variables.Clear()
        _plotInstance.PlotSettings.Variables.PopulateVariablesForSelectedCurves(_plotInstance.CurveNames, _plotInstance.DataReader)

        _xAxisVariableComboBox.Items.Add("Cycle")
        ' File-based x-axis choices are offered only when more than one file is joined.
        If (_plotInstance.NumberOfJoinedFiles > 1) Then
            _xAxisVariableComboBox.Items.Add("File")
            _xAxisVariableComboBox.Items.Add("File & Cycle")
        End If

        Dim xAxisSelection As String
        For Each var As String In _plotInstance.PlotSettings.Variables.GetDisplayNames.ToArray
            ' Of all the variables, only Conc and MW are added, and each is added under its
            ' display name.
            Select Case var
                Case "Conc", "MW"
                    additionalVariables.Add(PlotConfigSettings.GetDisplayName(var))
            End Select
        Next

        _xAxisVariableComboBox.Items.AddRange(additionalVariables.ToArray)

        ' Converts the stored name to its display form so that it matches the combo box items,
        ' which are display names.
        _plotInstance.PlotSettings.XAxisVariableName = PlotConfigSettings.GetDisplayName(_plotInstance.PlotSettings.XAxisVariableName)
        xAxisSelection = _plotInstance.PlotSettings.XAxisVariableName
        ' For example, with two joined files and no saved x-axis variable, the combo box
        ' preselects "File & Cycle".
        If String.IsNullOrEmpty(xAxisSelection) AndAlso (_plotInstance.NumberOfJoinedFiles > 1) Then
            xAxisSelection = "File & Cycle"
        End If

        _plotInstance.SetDefaultComboSelection(_xAxisVariableComboBox, xAxisSelection)

        _curvesListBox.BeginUpdate()
        _curvesListBox.Items.Clear()

        _plotInstance.PlotSettings.FilteredCurveTypes.Clear()
        _plotInstance.PlotSettings.FilteredCurveTypes.Add(CurveType.Active.ToString, CurveType.Active.ToString)
        _plotInstance.PlotSettings.FilteredCurveTypes.Add(CurveType.ReferenceSubtracted.ToString, CurveType.ReferenceSubtracted.ToString)
        _plotInstance.PlotSettings.FilteredCurveTypes.Add(CurveType.Corrected.ToString, CurveType.Corrected.ToString)

        Dim tmpDataSelection As New DataSelection
        tmpDataSelection.AddReportPoint("baseline")

        ' The temporary selection holds only the "baseline" report point, so the available curves
        ' are limited to the ones relevant to it.
        _plotInstance.PlotSettings.PopulateAvaliableCurvesAndReportPointsAndVariables(_plotInstance, tmpDataSelection, False)
        Dim avaliableCurves As List(Of String) = _plotInstance.PlotSettings.AvailableCurveNames.OfType(Of String).ToList

        For Each curveName As String In avaliableCurves
            _curvesListBox.Items.Add(curveName)
        Next

        Dim selectedCurveNames As List(Of String) = _plotInstance.PlotSettings.SelectedCurveNamesList

        ' With no saved selection, every available curve is checked and also recorded in the
        ' settings.
        If selectedCurveNames.Count = 0 Then
            selectedCurveNames = avaliableCurves
            _plotInstance.PlotSettings.SelectedCurveNames.AddRange(selectedCurveNames)
        End If

        For counter As Integer = 0 To avaliableCurves.Count - 1
            ' Index counter lines up with the list box items because they were added in the same
            ' order right after the list was cleared.
            _curvesListBox.SetItemCheckState(counter, If(selectedCurveNames.Contains(avaliableCurves(counter)), CheckState.Checked, CheckState.Unchecked))
        Next

        _curvesListBox.EndUpdate()

        'Populate name
        _nameTextBox.Text = _plotInstance.Name
        _nameTextBox.SelectAll()
        _nameTextBox.Focus()
        _modalFormFooter.OkButtonText = "Next >"
        _modalFormFooter.HelpTopic = HelpTopic.CleanScreenSettings
    End Sub

    Public Function UpdatePlotSettings() As Boolean
        Try
            ' Every return path, including the early False returns, passes through Finally, so the
            ' cursor is always restored.
            _parent.Cursor = System.Windows.Forms.Cursors.WaitCursor

            With _plotInstance.PlotSettings
                'Graph Name
                .PlotName = Trim(_nameTextBox.Text)
                If Not Util.IsNameValid("Clean screen name", .PlotName, 30) Then
                    _nameTextBox.SelectAll()
                    _nameTextBox.Focus()
                    Return False
                End If

                If Not _plotInstance.VerifyItemName(.PlotName, False) Then
                    _nameTextBox.SelectAll()
                    _nameTextBox.Focus()
                    Return False
                End If

                Dim curvesList As New List(Of String)
                For counter As Integer = 0 To _curvesListBox.Items.Count - 1
                    If _curvesListBox.GetItemChecked(counter) Then
                        curvesList.Add(_curvesListBox.Items.Item(counter).ToString)
                    End If
                Next
                ' An empty check list is rejected with a message, and the dialog stays open.
                If curvesList.Count = 0 Then
                    Util.EvalMessageBox("No curves selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                _plotInstance.PlotSettings.SelectedCurveNames.Clear()
                _plotInstance.PlotSettings.SelectedCurveNames.AddRange(curvesList)

                _plotInstance.Name = .PlotName
                .PlotType = PlotType.ReportPointVsVariable
                .XAxisVariableName = ""
                .XAxisReportPointName = ""
                .YAxisReportPointName = "baseline"
                ' The plot type is fixed here, so the Select Case below always takes its
                ' ReportPointVsVariable branch.
                .YAxisResponseType = "Baseline Difference (Cycle n+1 - Cycle n)"
                'Populate X-Axis Variable
                Select Case _plotInstance.PlotSettings.PlotType
                    Case PlotType.ReportPointVsVariable
                        .XAxisVariableName = CType(_xAxisVariableComboBox.SelectedItem, String)
                End Select
                ' The label format is derived from the x-axis variable that was just chosen.
                .XAxisLabelFormat = _plotInstance.SetXAxisLabelFormat(.XAxisVariableName)
            End With

        Finally
            _parent.Cursor = System.Windows.Forms.Cursors.Default
        End Try
        Return True
    End Function
#End Region


#Region " Private Methods "

    Private Sub _curvesListBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _curvesListBox.LostFocus
        Try
            ' Clears only the highlighted rows. The checked states that UpdatePlotSettings reads
            ' are not changed.
            Me._curvesListBox.SelectedIndices.Clear()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _modalFormFooter_CloseForm(ByVal sender As System.Object, ByVal e As CloseFormEventArgs) Handles _modalFormFooter.CloseForm
        Try
            If e.DialogResult = System.Windows.Forms.DialogResult.OK Then
                ' If validation fails, DialogResult is left unset, so the modal form stays open
                ' for corrections.
                If UpdatePlotSettings() Then
                    Me.DialogResult = DialogResult.OK
                End If
            Else
                ' Any non-OK footer result closes the dialog as Cancel without writing any
                ' settings.
                Me.DialogResult = DialogResult.Cancel
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
