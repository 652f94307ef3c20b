#Region " Imports "

Imports Solrato.ApplicationFramework.UserControls
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.EvaluationFramework
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Chart
Imports System.Windows.Forms
Imports Solrato.Data.Controls
Imports Solrato.X100.ApplicationFramework.UserControls
Imports Solrato.X100.SharedModules
Imports Solrato.ExceptionManagement
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Windows.Forms
Imports Solrato.ApplicationFramework.Controls

#End Region

''' <summary>
''' Provides a dialog box to create an ConcentrationAnalysis, which could be added to the
''' evaluation document. The relevant properties for this Item are set, depending from the 
''' user's input.
''' </summary>
Partial Public Class ConcentrationAnalysisForm
    Inherits CloseableBaseForm

#Region " Member declarations "

    ''' <summary>
    ''' Set in DoModal. OnClosing reads its EditMode, so it must be assigned before the dialog
    ''' can close.
    ''' </summary>
    Private WithEvents _concentrationAnalysisInstance As ConcentrationAnalysis
    Private _publishedMode As Boolean
    Private _useControlSamples As Boolean

#End Region ' Member declarations

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' constructor only for testing
    ''' </summary>
    ''' <param name="control"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal control As ConcentrationAnalysisUserControl)
        MyBase.New()

        InitializeComponent()

        ' _publishedMode and _useControlSamples are still at their default of False here,
        ' because DoModal has not run.
        control.init(False, _publishedMode, _useControlSamples)  ' might not want to init and just set a few things

    End Sub

    ''' <summary>
    ''' Initialize properties from instance in setup window display mode
    ''' </summary>
    ''' <remarks>
    ''' Only used when running test as program, not under test control
    ''' </remarks>
    Public Sub init(ByVal publishedMode As Boolean, ByVal useControlSamples As Boolean)
        Size = New System.Drawing.Size(824, 600)
        _useControlSamples = useControlSamples

        ' init call to user control
        ConcAnalUserControl.init(False, publishedMode, _useControlSamples)
    End Sub

#End Region ' Constructor

#Region " Public methods "

    ''' <summary>
    ''' Showing the Form in dialog mode, provide a pointer to the instance,
    ''' then create an item through the setup dialog.
    ''' </summary>
    Public Function DoModal(ByVal parent As Form, ByVal concentrationAnalysisInstance As ConcentrationAnalysis, _
                            ByVal publishedMode As Boolean, ByVal subText As String, _
                            ByVal useControlSamples As Boolean) As DialogResult

        ' The instance and flags are stored before ShowDialog because OnClosing depends on the
        ' instance.
        Me._concentrationAnalysisInstance = concentrationAnalysisInstance
        _publishedMode = publishedMode
        _useControlSamples = useControlSamples
        Me.Icon = concentrationAnalysisInstance.Icon
        Me.Name = concentrationAnalysisInstance.Name
        Me.Text = concentrationAnalysisInstance.Name & "  " & subText
        Me.StartPosition = FormStartPosition.CenterParent

        'Show the form as Dialog with the given parent
        Try
            ' Blocks until the dialog closes. An exception is shown, and the current
            ' DialogResult is still returned.
            MyBase.ShowDialog(parent)                         'Show the form as Dialog

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

        Return Me.DialogResult

    End Function

    ' ********** SD_CONC *********

    ''' <summary>
    ''' Function returns a pointer to the user control
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ConcAnalUserControl() As ConcentrationAnalysisUserControl
        Get
            Return _concentrationAnalysisUserControl1
        End Get
        Set(ByVal Value As ConcentrationAnalysisUserControl)
            _concentrationAnalysisUserControl1 = Value
        End Set
    End Property

    ' ********** SD_CONC *********

    ' ********** Concentration Analysis does not get removed if cancel had been used ***********************
    ''' <summary>
    ''' Shows an AskUser (your changes will be lost message) when closing the window
    ''' by cancel button or X (red) button.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>Current solution</remarks>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Only OK closes without asking. The Cancel button and the window's close button both
        ' go through the confirmation.
        If Me.DialogResult = DialogResult.OK Then
            ' leave it to the default
            e.Cancel = False
        Else
            Dim theText As String

            If _concentrationAnalysisInstance.EditMode Then
                theText = "Do you really want to cancel? Any changes you have made will be lost."
            Else
                theText = "Do you really want to cancel? The evaluation item will not be created."

            End If

            If Util.EvalMessageBox(theText, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' Makes DoModal report Cancel once the user has confirmed.
                DialogResult = DialogResult.Cancel
                e.Cancel = False ' Proceed to cancel the window
            Else
                ' Keeps the dialog open with the user's edits intact.
                e.Cancel = True ' Do not close
            End If
        End If

        ' The base is called in both cases, so it sees the final e.Cancel.
        MyBase.OnClosing(e)

    End Sub
    ' ********** SD_CONC *********

#End Region ' Public methods



#Region " Event handlers "


    ' Windows keeps a dialog centred on a narrower owner on the screen; Mono puts its left part off the screen.
    Private Sub ConcentrationAnalysisForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Location = New Point(System.Math.Max(Left, Screen.FromControl(Me).WorkingArea.Left), System.Math.Max(Top, Screen.FromControl(Me).WorkingArea.Top))
    End Sub

    Private Sub ConcentrationAnalysisForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ' The setup dialog always shows the Calibration help topic, refreshed on each
            ' activation.
            EvaluationItemBase.ShowHelpNavigator(Me, "Concentration_" & HelpTopic.Calibration.ToString, "", False)
        Catch ex As Exception
            ' If an exception occurs, display it
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region ' Event handlers

End Class
