''' <summary>
''' Shows the results of one Thermodynamics instance as an MDI child window. Initialize must run
''' after construction and before any property is read, because every property and handler uses the
''' stored instance. After that the instance drives the window: its OnShow event puts the form
''' inside a parent and shows it, and its OnCloseWindow event clears _dontCloseMdiChild and closes
''' the form. RemoveHandlers undoes both subscriptions and then asks the instance to close its view.
''' </summary>
Friend Class ThermodynamicsResultForm
    Inherits EvaluationManagement.MDIChildBaseForm

    Private _thermodynamicInstance As Thermodynamics

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Friend Sub Initialize(ByVal thermodynamicInstance As Thermodynamics, ByVal name As String)
        _thermodynamicInstance = thermodynamicInstance
        AddHandler _thermodynamicInstance.OnCloseWindow, _
            AddressOf _thermodynamicsInstance_OnCloseWindow

        AddHandler _thermodynamicInstance.OnShow, _
            AddressOf _thermodynamicsInstance_OnShow

        Me.Icon = _thermodynamicInstance.Icon
        Me.Name = _THERMO_DIALOG_TITLE + " - " + name
        Me.Text = _THERMO_DIALOG_TITLE + " - " + name

        ' TabPages is zero-based, so this selects the second tab and needs at least two pages.
        Me._resultTabControl.SelectedTab = _resultTabControl.TabPages(1)
    End Sub

    Private Sub _thermodynamicsInstance_OnShow(ByVal parentForm As System.Windows.Forms.Form)
        ' Setting MdiParent before Show makes the form open inside the parent.
        Me.MdiParent = parentForm
        Show()
        Focus()
    End Sub

    Private Sub _thermodynamicsInstance_OnCloseWindow()
        _dontCloseMdiChild = False
        Close()
    End Sub

    ' This dialog title
    Private Const _THERMO_DIALOG_TITLE As String = "Thermodynamics"

#Region "HelpTopic implementation"

    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _thermodynamicInstance.Name
        End Get
    End Property

    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _thermodynamicInstance.ClassDisplayName
        End Get
    End Property


    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            ' Yields "Thermodynamics_" followed by the text of HelpTopic.Results.
            Return _THERMO_DIALOG_TITLE + "_" + Solrato.S200.Evaluation.Thermodynamics.HelpTopic.Results.ToString
        End Get
    End Property

#End Region

    Protected Overrides Sub RemoveHandlers()
        RemoveHandler _thermodynamicInstance.OnCloseWindow, _
            AddressOf _thermodynamicsInstance_OnCloseWindow

        RemoveHandler _thermodynamicInstance.OnShow, _
            AddressOf _thermodynamicsInstance_OnShow

        ' The handlers are removed first, so any event CloseView raises no longer reaches this
        ' form.
        Me._thermodynamicInstance.CloseView()
    End Sub
End Class
