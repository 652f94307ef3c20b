' Shows a stored affinity-in-solution result as a window inside an MDI parent, reusing the
' calibration and affinity user controls in Result mode with grid vertical scrolling turned off.
' Initialize must be called first: it stores the item, subscribes to its OnShow and OnCloseWindow
' events and sets icon, name and title. The item then drives the window through those events, and
' RemoveHandlers detaches them and calls the item's CloseView.
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Syncfusion.Windows.Forms.Grid

Partial Public Class AffinityInSolutionResultForm

    Private _affinityInSolutionInstance As AffinityInSolution
    Private Const AFFINITY_DIALOG_TITLE As String = "Affinity in Solution"

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'Initialize the user controls
        _concentrationStepUserControl.Init(EvaluationMode.Result, False)
        _affinityStepUserControl.Init(EvaluationMode.Result)

        ' Vertical scrolling of both grids is turned off here and again on each OnShow.
        _concentrationStepUserControl.Grid.VScroll = False
        _affinityStepUserControl.Grid.VScroll = False
    End Sub

    Friend Sub Initialize(ByVal affinityInSolutionInstance As AffinityInSolution, ByVal name As String)

        _affinityInSolutionInstance = affinityInSolutionInstance

        AddHandler _affinityInSolutionInstance.OnShow, AddressOf _affinityInSolutionInstance_OnShow
        AddHandler _affinityInSolutionInstance.OnCloseWindow, AddressOf _affinityInSolutionInstance_OnCloseWindow

        Me.Icon = _affinityInSolutionInstance.Icon
        Me.Name = name
        Me.Text = "Affinity in Solution - " & name

        ' Opens on the second tab; TabPages(1) is zero-based, so the tab control needs at least
        ' two pages.
        _affinityInSolutionResultTabControl.SelectedTab = _affinityInSolutionResultTabControl.TabPages(1)

    End Sub

    Public Sub UpdateWindowName(ByVal windowName As String)
        Me.Text = "Affinity in Solution - " & windowName

    End Sub

    ''' <summary>
    ''' Raised by the item to display this window as a child of parentForm and bring it to the
    ''' front.
    ''' </summary>
    Private Sub _affinityInSolutionInstance_OnShow(ByVal parentForm As Form)
        _concentrationStepUserControl.Grid.VScroll = False
        _affinityStepUserControl.Grid.VScroll = False
        Me.MdiParent = parentForm
        Me.Show()
        Me.Focus()
    End Sub

    Private Sub _affinityInSolutionInstance_OnCloseWindow()
        _dontCloseMdiChild = False
        Me.Close()
    End Sub

    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            ' Reads from the item, so these properties require Initialize to have run.
            Return _affinityInSolutionInstance.Name
        End Get
    End Property

    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _affinityInSolutionInstance.ClassDisplayName
        End Get
    End Property

    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            ' Yields "AffinityInSolution_Results", since ToString on the enum member gives its
            ' name.
            Return "AffinityInSolution_" & Solrato.S200.Evaluation.AffinityInSolution.HelpTopic.Results.ToString
        End Get
    End Property

    Protected Overrides Sub RemoveHandlers()
        ' Detaches the same two handlers Initialize attached, then tells the item its view is
        ' closing.
        RemoveHandler _affinityInSolutionInstance.OnShow, AddressOf _affinityInSolutionInstance_OnShow
        RemoveHandler _affinityInSolutionInstance.OnCloseWindow, AddressOf _affinityInSolutionInstance_OnCloseWindow

        _affinityInSolutionInstance.CloseView()
    End Sub

End Class
