' Shows a dialog for picking the fitting model of a kinetics or affinity screen, editing its
' parameters and a constant Rmax expression, and opening the adjustment-for-controls settings.
' OnLoad fills the model combo box with events suppressed, selects the current model when one is
' available, and locks the inputs in results view. Picking another entry builds a new model from
' its display name, attaches the curve set and refreshes the Rmax panel. The Rmax text is checked
' with invariant culture and written to the model before the parameters dialog opens and again on
' OK.
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared
Imports System.Drawing
Imports System.Globalization

Friend Class FitMethodSelectionForm
    Inherits Form

#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

    Public Property Mode As EnumsAndHelp.KineticsAffinityMode
    Public Property ModelAvailable As Boolean
    Public Property Model As ModelBase
    ''' <summary>
    ''' True selects adding the model as a new one; when the add radio button is unchecked this is
    ''' False.
    ''' </summary>
    Public ReadOnly Property AddNewModel As Boolean
        Get
            Return _addRadioButton.Checked
        End Get
    End Property
    Public Property CurveSet As CurveSetItem
    ''' <summary>
    ''' Reads and writes the embedded apply-to control, so the value only exists once that control
    ''' is created.
    ''' </summary>
    Public Property ApplyTo() As ApplyTo
        Get
            Return _applyToControl.ApplyTo
        End Get
        Set(ByVal value As ApplyTo)
            _applyToControl.ApplyTo = value
        End Set
    End Property
    Public Property AdjustmentSettings() As IAdjustmentSettings
    Public Property ViewMode() As ScreeningViewMode = ScreeningViewMode.Edit
    Public Property AdjustmentsModified() As Boolean = False
    Public Property ConfirmAdjustmentDelegate() As Func(Of Boolean) = Nothing
    Public Property SupportConstRmax As Boolean

    ''' <summary>
    ''' Compares the display name captured on load with the name of the last model whose curve set
    ''' was added, using ordinal comparison.
    ''' </summary>
    Public ReadOnly Property IsModelChanged As Boolean
        Get
            Return Not String.Equals(InitialModel, CurrentModel, StringComparison.Ordinal)
        End Get
    End Property
    Public ReadOnly Property IsParametersChanged As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Set during OnLoad so that filling and preselecting the combo box does not run the selection
    ''' handler and rebuild the model.
    ''' </summary>
    Private Property IgnoreEvents As Boolean = False
    Private Property InitialModel As String = String.Empty
    ''' <summary>
    ''' Changes only when a new model accepts the curve set, so a failed switch leaves it on the
    ''' previous name.
    ''' </summary>
    Private Property CurrentModel As String = String.Empty
    Private Property ParametersChanged As Boolean
    ''' <summary>
    ''' Holds the label's designer text as a format template that receives "on" or "off".
    ''' </summary>
    Private Property AdjustmentMessageFormat As String

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        IgnoreEvents = True
        If Model IsNot Nothing Then
            InitialModel = Model.ModelName
            CurrentModel = Model.ModelName
        End If
        ParameterDialogPresenter.LoadPicturesUsedToMarkModels(Me._newFitCb, Me.GetType())
        ParameterDialogPresenter.FillComboboxWithAvailableModels(Me._newFitCb, Me.Mode, SupportConstRmax)
        If (ModelAvailable) Then
            ParameterDialogPresenter.SelectModel(Me._newFitCb, CurrentModel)
        End If
        If (ViewMode = ScreeningViewMode.Results) Then
            _newFitCb.Enabled = False
            _rmaxTextBox.ReadOnly = True
            _replaceAddGroupBox.Visible = False
            _applyToControl.Visible = False
            _okButton.Visible = False
            _cancelButton.Text = "Close"
        End If
        ' Captured before ShowRmax overwrites the label, so later ShowRmax calls format from the
        ' template rather than from already formatted text.
        AdjustmentMessageFormat = _afcLabel.Text
        ShowRmax()
        IgnoreEvents = False
    End Sub
    Private Sub CreateNewModel()
        Dim errorMessage As String = ""
        Dim newModelDisplayName = Me._newFitCb.SelectedItem.ToString
        ' The model is replaced before the curve set is checked, and its adjustment settings are
        ' attached before the curve set is added.
        Me.Model = KineticsAffinity.CreateModelFromDisplayName(Mode, newModelDisplayName)
        Dim modelAffinity = TryCast(Me.Model, ModelAffinity)
        If (modelAffinity IsNot Nothing) Then
            modelAffinity.AdjustmentSettings = Me.AdjustmentSettings
        End If
        ' On failure the error is shown and the combo box falls back to the default model;
        ' CurrentModel keeps its old value.
        If Not Me.Model.AddCurveSet(Me.CurveSet, errorMessage) Then
            Util.EvalMessageBox(errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ParameterDialogPresenter.SelectDefaultModel(Me._newFitCb)
        Else
            CurrentModel = newModelDisplayName
        End If
    End Sub

    ''' <summary>
    ''' Shows the Rmax panel only for models with a constant Rmax, keeping any text already typed
    ''' when the model has no expression yet.
    ''' </summary>
    Private Sub ShowRmax()
        If Model IsNot Nothing AndAlso Model.HasConstRmax Then
            _rmaxPanel.Visible = True
            If Not String.IsNullOrEmpty(Model.ConstRmaxExpression) Then
                Me._rmaxTextBox.Text = Model.ConstRmaxExpression
            End If
            ' For example, AdjustmentEnabled True fills the template with "on".
            _afcLabel.Text = String.Format(NumberFormatInfo.CurrentInfo, AdjustmentMessageFormat, If(Me.AdjustmentSettings.AdjustmentEnabled, "on", "off"))
            ' The adjustment button needs at least one curve name to work on.
            _afcButton.Enabled = Me.AdjustmentSettings.CurveNames.Length > 0
        Else
            _rmaxPanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' A hidden panel always passes. Otherwise the text must parse as a float in invariant culture:
    ''' "1.5e3" passes, while "1,5" fails because thousands separators are not allowed by
    ''' NumberStyles.Float.
    ''' </summary>
    Private Function VerifyRmax() As Boolean
        If Not _rmaxPanel.Visible Then
            Return True
        End If

        Dim expression = _rmaxTextBox.Text
        Dim value As Double = 0
        If Double.TryParse(expression, NumberStyles.Float, NumberFormatInfo.InvariantInfo, value) Then
            Return True
        End If

        Util.EvalMessageBox("Invalid Rmax value", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        _rmaxTextBox.SelectAll()
        _rmaxTextBox.Focus()
        Return False
    End Function

    Private Sub ApplyRmax()
        If Model IsNot Nothing AndAlso Model.HasConstRmax Then
            ' Trimmed here, matching the parse in VerifyRmax, which tolerates surrounding white
            ' space.
            Model.ConstRmaxExpression = _rmaxTextBox.Text.Trim()
        End If
    End Sub

    Private Sub _parametersButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _parametersButton.Click
        Try
            If IgnoreEvents Then Exit Sub
            ' Validates and stores the Rmax text first, so the parameters dialog works with the
            ' value currently typed.
            If Not VerifyRmax() Then Exit Sub
            ApplyRmax()

            Dim parameterDialog = New ParameterDialogPresenter(Mode, ParameterDialogMode.Simple, ParameterDialogMode.Simple)
            parameterDialog.ShowParametersDialog(Me, Model, Me.ViewMode = ScreeningViewMode.Results)
            ' Parameters are reset after the dialog closes, then the panel is refreshed from the
            ' model.
            Model.ResetParameters()
            ShowRmax()
            ParametersChanged = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _newFitCb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _newFitCb.SelectedIndexChanged
        Try
            If IgnoreEvents Then Exit Sub

            ' Choosing the name already in use keeps the existing model and its parameters.
            If Not String.Equals(Me._newFitCb.SelectedItem.ToString, CurrentModel) Then
                CreateNewModel()
                Me.Model.Prepare(False, Me, String.Empty)
                ShowRmax()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Affinity screens get the affinity help topic; every other mode gets the kinetic one.
            If Me.Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ScreeningSelectModelAffinity)
            Else
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ScreeningSelectModelKinetic)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _afcButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _afcButton.Click
        ' Stays Nothing if reading the cursor fails, so the Finally block only restores a cursor
        ' that was actually captured.
        Dim oldCursor As Cursor = Nothing

        Try
            oldCursor = Me.FindForm().Cursor
            Me.FindForm().Cursor = Cursors.WaitCursor

            With Me.AdjustmentSettings
                ' More than one result file labels the X axis by file and cycle. For example,
                ' 2 files gives FileAndCycle and 1 file gives Cycle.
                Dim result = .AdjustmentForControls.OpenSettingsForm( _
                    Me.FindForm(), _
                    Me.FindForm().Icon, _
                    New ArrayList(.CurveNames), _
                    .XAxisName, _
                    If(.NumberOfResultFiles > 1, XAxisLabel.FileAndCycle, XAxisLabel.Cycle), _
                    .YAxisName, _
                    .YAxisFormat, _
                    .AdjustmentEnabled, _
                    Nothing, _
                    .PositiveControlName, _
                    String.Empty, _
                    .Model, _
                    Me.ViewMode = ScreeningViewMode.Results, _
                    Nothing, _
                    AdjustmentForControlsMode.RmaxAdjustment, _
                    Nothing, _
                    Me.ConfirmAdjustmentDelegate)

                ' In results view the settings form is read-only, so its OK result changes nothing
                ' here.
                If Me.ViewMode <> ScreeningViewMode.Results AndAlso result = System.Windows.Forms.DialogResult.OK Then
                    Me.AdjustmentsModified = True
                    Me.AdjustmentSettings.ApplyAdjustment()
                    ShowRmax()
                End If
            End With
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        Finally
            If oldCursor IsNot Nothing Then
                Me.FindForm().Cursor = oldCursor
            End If
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' With nothing to apply to, the dialog closes as Cancel without checking Rmax.
            If Me.ApplyTo = ApplyTo.None Then
                DialogResult = DialogResult.Cancel
            Else
                ' An invalid Rmax leaves DialogResult unset, so the dialog stays open with the
                ' text selected for correction.
                If Not VerifyRmax() Then Exit Sub
                ApplyRmax()
                DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
