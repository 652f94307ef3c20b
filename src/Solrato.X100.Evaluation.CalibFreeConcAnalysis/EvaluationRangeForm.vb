' Shows a modal dialog that lets the user adjust the evaluation range of a CalibrationFreeConc
' instance through an embedded range control. The constructor binds the control to the instance.
' Domodal loads wizard settings into the control, blocks while the dialog is open, then saves the
' settings and recalculates the curve set's QC ratio. Curve updates reported by the control are
' passed on through this form's own CurvesUpdated event.
Option Strict On
Option Explicit On 

Imports System.Windows.Forms.DataGridTableStyle
Imports Solrato.Platform
Imports Solrato.XmlManagement
Imports Solrato.Math


Friend Class EvaluationRangeForm

    Private _parent As Form
    Private _calibrationFreeConcInstance As CalibrationFreeConc

    Public Sub New(ByVal parent As Form, ByVal calibrationFreeConcInstance As CalibrationFreeConc)
        MyBase.New()

        'This call is required by the Win Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _parent = parent
        _calibrationFreeConcInstance = calibrationFreeConcInstance
        _evaluationRangeControl.Init(calibrationFreeConcInstance)
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the form is dismissed, so the save and QC-ratio recalculation run
    ''' only afterwards, and they run however the dialog was closed because DialogResult is not
    ''' checked.
    ''' </summary>
    Friend Sub Domodal(ByVal wizardSettings As WizardSettingsItem)
        Icon = _parent.Icon
        _evaluationRangeControl.LoadSettings(wizardSettings)
        ShowDialog(_parent)
        _evaluationRangeControl.SaveSettings()
        _calibrationFreeConcInstance.CurveSet.CalculateQCRatio()
        Close()
    End Sub

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Assigning DialogResult on a modal form ends ShowDialog and returns control to
            ' Domodal.
            DialogResult = DialogResult.OK

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
    Private Sub _parametersButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _parametersButton.Click
        Try
            ' The help topic is switched to Parameters while the parameter dialog is open, and the
            ' Finally block switches it back to Advanced even when the dialog throws.
            CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.Parameters, False)

            Dim parameterFitDialog As New ParameterFitDialog

            parameterFitDialog.DoModal(ParentForm, _calibrationFreeConcInstance.Model.ModelName, _
                _calibrationFreeConcInstance.Model.ParametersTemplate, _calibrationFreeConcInstance.Model.ParametersTemplateDefault)

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        Finally
            CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.Advanced, False)
        End Try
    End Sub

    Friend Event CurvesUpdated()

    ''' <summary>
    ''' Re-raises the control's notification so owners of this form can react to changed curves
    ''' without referencing the inner control.
    ''' </summary>
    Private Sub _evaluationRangeControl_CurvesUpdated() Handles _evaluationRangeControl.CurvesUpdated
        Try
            RaiseEvent CurvesUpdated()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click

        Try
            CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.Advanced, True)

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub
End Class
