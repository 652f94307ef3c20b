#Region " Imports "

Imports Solrato.ApplicationFramework.UserControls
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataContainerManagement
Imports Solrato.EvaluationFramework
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Chart
Imports System.Windows.Forms
Imports Solrato.Data.Controls
Imports Solrato.X100.ApplicationFramework.UserControls
Imports Solrato.X100.SharedModules
Imports Syncfusion.Drawing
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.Data.Utilities

#End Region

Partial Public Class ConcentrationAnalysisResultForm
    Inherits MDIChildBaseForm

#Region " Constructor "

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="publishedMode"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal publishedMode As Boolean, ByVal useControlSamples As Boolean)
        MyBase.New()

        InitializeComponent()

        ' True selects the result display. The setup dialog passes False.
        _ConcentrationAnalysisUserControl1.init(True, publishedMode, useControlSamples)

    End Sub

#End Region ' Constructor

#Region " Member declarations "

    Private WithEvents _concentrationAnalysisInstance As ConcentrationAnalysis

#End Region ' Member declarations

    Friend Sub Initialize(ByVal concentrationAnalysisInstance As ConcentrationAnalysis, ByVal name As String)
        ' All three charts share one GotFocus handler. The cast to Control is needed to reach
        ' the GotFocus event.
        AddHandler (CType(ConcAnalUserControl.CalibrationChart, Control)).GotFocus, AddressOf _bChart_GotFocus
        AddHandler (CType(ConcAnalUserControl.SampleChart, Control)).GotFocus, AddressOf _bChart_GotFocus
        AddHandler (CType(ConcAnalUserControl.ControlSampleChart, Control)).GotFocus, AddressOf _bChart_GotFocus

        ' Assigning the instance hooks its OnShow and OnCloseWindow events. Its Icon is read
        ' at once, so it must not be Nothing. EvaluationItemName and
        ' EvaluationItemClassDisplayName also read it, so Initialize must run before they are
        ' used.
        Me._concentrationAnalysisInstance = concentrationAnalysisInstance
        Me.Icon = _concentrationAnalysisInstance.Icon
        Me.Name = name
        Me.Text = name
        Me.Size = New System.Drawing.Size(818, 600)
    End Sub

    Private Sub _concentrationAnalysisInstance_OnShow(ByVal parentForm As Form) Handles _concentrationAnalysisInstance.OnShow
        Try
            ' Vertical scrolling is turned off on all three grids before the window is shown.
            ConcAnalUserControl.CalibrationGrid.VScroll = False
            ConcAnalUserControl.SampleGrid.VScroll = False
            ConcAnalUserControl.ControlSampleGrid.VScroll = False

            ' The MDI parent is set before Show so the window opens as a child of the given
            ' form.
            Me.MdiParent = parentForm

            EvaluationItemBase.ShowHelpNavigator(Me, "Concentration_" & _
                                                Global.Solrato.X100.Evaluation.ConcentrationAnalysis.HelpTopic.Results.ToString, "", False)
            Me.Show()
            Me.Focus()

        Catch ex As Exception
            ' If an exception occurs, display it
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a pointer to the user control
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ConcAnalUserControl() As ConcentrationAnalysisUserControl
        Get

            Return _ConcentrationAnalysisUserControl1

        End Get
    End Property

    ''' <summary>
    ''' Only close this MDI Child from the Form, do not remove from the Document
    ''' </summary>
    Private Sub _concentrationAnalysisInstance_OnCloseWindow() Handles _concentrationAnalysisInstance.OnCloseWindow
        Try
            'This flag will be set to false, closing the window from the document
            '  1. The ConcentrationAnalysis changes the instance OnUpdate
            '  2. The Document checks the dontClose
            _dontCloseMdiChild = False
            Me.Close()
        Catch ex As Exception
            ' If an exception occurs, display it
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

#Region " Properties "

    ''' <summary>
    ''' Reads the name of the evaluation item instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _concentrationAnalysisInstance.Name
        End Get
    End Property

    ''' <summary>
    ''' Reads the class display name of the evaluation item instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _concentrationAnalysisInstance.ClassDisplayName
        End Get
    End Property

    ''' <summary>
    ''' Reads the help topic
    ''' </summary>
    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            ' The help topic is the name of the class of the EvaluationItem
            ' with the active viewtype

            Dim topic As String
            ' Recomputed on every read from the control's current help topic, so it follows
            ' the view the user has active.
            topic = "Concentration_" & ConcAnalUserControl.GetHelpTopic.ToString

            Return topic

        End Get
    End Property


    ''' <summary>
    '''   Reads the tutorial help topic
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TutorialHelpTopic() As String
        Get
            ' Uses the same topic string as HelpTopic.
            Return "Concentration_" & ConcAnalUserControl.GetHelpTopic.ToString
        End Get
    End Property

#End Region ' Properties

End Class
