' Shows the results of one kinetics/affinity evaluation item in an MDI child window: sample name,
' temperature and curve labels at the top, plus a combo box of the item's fits. Choosing a fit has
' that fit draw its results into the shared fit control, and shows the components panel only for
' kinetic models. Callers construct the form with an item, call Show with the MDI parent, then
' call UpdateResults.
Option Strict On

Imports Solrato.X100.Evaluation.EvaluationManagement

Public Class KineticsAffinityResultsForm
    Inherits MDIChildBaseForm

    ''' <summary>
    ''' Holds the evaluation item being shown. Only the item constructor sets it and Close clears
    ''' it, yet the properties and UpdateResults all read it.
    ''' </summary>
    Private _kineticsAffinityInstance As KineticsAffinity

    ''' <summary>
    ''' Leaves the item unset, so members that read it need the other constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Takes its icon from the item and prepares the fit control before any fit is displayed.
    ''' </summary>
    Public Sub New(ByVal kineticsAffinityInstance As KineticsAffinity)
        InitializeComponent()
        _kineticsAffinityInstance = kineticsAffinityInstance
        MyBase.Icon = _kineticsAffinityInstance.Icon
        _fitControl.Init()
    End Sub

    Friend Overloads Sub Show(ByVal parentForm As Form)
        Try
            ' The MDI parent is set first, so a failure in showing or focusing is reported with
            ' that parent as owner.
            MyBase.MdiParent = parentForm
            MyBase.Show()
            MyBase.Focus()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.MdiParent, ex)
        End Try
    End Sub

    Friend Overloads Sub Close()
        ' Drops the item reference and the fit objects held by the combo box before the base close
        ' runs.
        _kineticsAffinityInstance = Nothing
        _fitCb.Items.Clear()
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' When dataChanged is true, the labels and fit list are rebuilt, and the item needs at least
    ''' one fit for index 0. Otherwise only the current fit is redrawn.
    ''' </summary>
    Friend Sub UpdateResults(ByVal dataChanged As Boolean)
        Text = _kineticsAffinityInstance.Name

        If dataChanged Then
            _topPanel.SuspendLayout()
            _sampleLabel.Text = _kineticsAffinityInstance.CurveSet.SampleName
            Dim g As Graphics = _sampleLabel.CreateGraphics
            ' The extra "W" widens the measured size by one character so the label text is not
            ' clipped.
            _sampleLabel.Size = g.MeasureString(_sampleLabel.Text + "W", _sampleLabel.Font).ToSize
            g.Dispose()
            _temperatureLabel.Text = _kineticsAffinityInstance.CurveSet.Temperature & "°C"
            g = _temperatureLabel.CreateGraphics
            _temperatureLabel.Size = g.MeasureString(_temperatureLabel.Text + "W", _temperatureLabel.Font).ToSize
            g.Dispose()
            _curveLabel.Text = _kineticsAffinityInstance.CurveSet.CurveNameForUI()
            _topPanel.ResumeLayout()
            _componentsPanel.Visible = False
            _fitCb.Items.Clear()
            _fitCb.Items.AddRange(_kineticsAffinityInstance.Fits.ToArray)
            ' Setting the index raises SelectedIndexChanged, which draws the first fit and sets
            ' the components panel visibility.
            _fitCb.SelectedIndex = 0
        Else
            _fitCb_SelectedIndexChanged(_fitCb, New System.EventArgs)
        End If
    End Sub


    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _kineticsAffinityInstance.Name
        End Get
    End Property


    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _kineticsAffinityInstance.ClassDisplayName
        End Get
    End Property


    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            Return "KineticsAffinity_Results"
        End Get
    End Property

    Public Overrides ReadOnly Property TutorialHelpTopic() As String
        Get
            Return "KineticsAffinity_Results"
        End Get
    End Property

    Private Sub _fitCb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _fitCb.SelectedIndexChanged
        Try
            Dim selectedFit As ModelBase = CType(_fitCb.SelectedItem, ModelBase)
            ' Only ModelKinetics fits have components, so the button that casts to ModelKinetics
            ' is reachable only for them.
            _componentsPanel.Visible = TypeOf selectedFit Is ModelKinetics
            selectedFit.DisplayResults(_fitControl)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.MdiParent, ex)
        End Try
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        Try
            _fitControl.ParentFormVisibleChanged()
        Catch ex As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.MdiParent, ex)
        Finally
            ' The base call sits in Finally, so the VisibleChanged event is still raised even if
            ' the fit control throws.
            MyBase.OnVisibleChanged(e)
        End Try
    End Sub

    Private Sub _componentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _componentsButton.Click
        Try
            Dim componentsDialog As New ComponentsDialog()
            Dim selectedFit As ModelBase = CType(_fitCb.SelectedItem, ModelBase)
            componentsDialog.DoModal(MyBase.MdiParent, CType(selectedFit, ModelKinetics))
        Catch ex As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.MdiParent, ex)
        Finally
            ' The Results help topic is shown after the components dialog, whether it succeeded or
            ' threw.
            KineticsAffinity.ShowHelpTopic(MyBase.MdiParent, EnumsAndHelp.HelpTopic.Results, False)
        End Try
    End Sub
End Class
