' Shows an evaluation item's fit results in an MDI child window and lets the user switch between
' the item's fitted models. The parameterized constructor stores the IKineticsAffinityResults
' instance, initializes _fitControl and builds the Tools context menu. UpdateResults fills _fitCb
' from the instance's fits, and each selection change asks the chosen model to draw itself into
' _fitControl and adjusts the menu items. UpdateResultsForDialog works from a single ModelFit
' instead, handing chart-drawing actions to the display panel. Close and RemoveHandlers release
' the instance.
Option Strict On
Option Explicit On 

Imports Solrato.Math
Imports Solrato.Framework.Commands.SharedModules
Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.ExceptionManagement

Public Class KineticsAffinityResultsForm
    Inherits MDIChildBaseForm

#Region "Member Variables"
    ''' <summary>
    ''' Source of names, curve set and fits for almost every member; Close sets it to Nothing, and
    ''' RemoveHandlers checks for that.
    ''' </summary>
    Private _kineticsAffinityInstance As IKineticsAffinityResults

    ''' <summary>
    ''' This menu and its three items are created only by the parameterized constructor and stay
    ''' Nothing after the parameterless one.
    ''' </summary>
    Private WithEvents _toolsContextMenu As ContextMenu

    Private WithEvents _componentsMenuItem As MenuItem

    Private WithEvents _checkKineticDataMenuItem As MenuItem

    Private WithEvents _customizeExportDataMenuItem As MenuItem

#End Region

#Region "Constants"
    Private Const _COMPONENTS_TEXT As String = "Components..."
    Private Const _CHECK_KINETIC_DATA_TEXT As String = "Check Kinetic Data..."
    Private Const _CUSTOMIZE_EXPORT_DATA_TEXT As String = "Customize Export..."
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves _kineticsAffinityInstance Nothing, so members that read it need the other constructor
    ''' to have run.
    ''' </summary>
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ButtonsVisible = False
    End Sub
#End Region

#Region "Public Constructors"
    Public Sub New(ByVal kineticsAffinityInstance As IKineticsAffinityResults, _
        ByVal names As ItemAndEvaluationName)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _kineticsAffinityInstance = kineticsAffinityInstance

        ' If reading the icon fails, the form keeps its current icon and construction continues.
        Try
            Icon = _kineticsAffinityInstance.Icon
        Catch ex As Exception
            'no icon  - not critical - continue
        End Try

        ' The fit control gets the response unit before any model is displayed into it.
        _fitControl.Init(_kineticsAffinityInstance.ResponseUnit)

        'Add Tools menu items
        ButtonsVisible = False
        _toolsMenuButton.Visible = True
        _toolsContextMenu = New ContextMenu

        ' Adding the menu to the components container ties its lifetime to that container; the
        ' container is created here when the designer made none.
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        components.Add(_toolsContextMenu)

        With _toolsContextMenu
            _componentsMenuItem = New MenuItem
            _componentsMenuItem.Text = _COMPONENTS_TEXT
            .MenuItems.Add(_componentsMenuItem)

            _checkKineticDataMenuItem = New MenuItem
            _checkKineticDataMenuItem.Text = _CHECK_KINETIC_DATA_TEXT
            .MenuItems.Add(_checkKineticDataMenuItem)

            _customizeExportDataMenuItem = New MenuItem
            _customizeExportDataMenuItem.Text = _CUSTOMIZE_EXPORT_DATA_TEXT
            ' The export item starts disabled, and no code here enables it.
            _customizeExportDataMenuItem.Enabled = False
            .MenuItems.Add(_customizeExportDataMenuItem)
        End With

        _toolsMenuButton.Menu = _toolsContextMenu
        _toolsMenuButton.ContextMenu = _toolsContextMenu
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns Nothing when there is no fit control; note that height comes before width in both
    ''' signatures.
    ''' </summary>
    Public Function GetChartAsMetaFile(ByVal imageHeight As Integer, ByVal imageWidth As Integer) _
        As System.Drawing.Imaging.Metafile

        Dim metaFile As System.Drawing.Imaging.Metafile = Nothing
        If _fitControl IsNot Nothing Then
            metaFile = _fitControl.GetChartAsMetaFile(imageHeight, imageWidth, False)
        End If

        Return metaFile
    End Function

    ''' <summary>
    ''' With dataChanged the fit list is rebuilt and setting SelectedIndex raises
    ''' SelectedIndexChanged, which displays the fit; e.g. fitId -1 after the list is cleared
    ''' selects index 0. Without dataChanged the handler is called directly, so the display
    ''' refreshes even when the index does not change. The list must not be empty, and fitId must be
    ''' below the number of fits, or the combo box throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub UpdateResults(ByVal dataChanged As Boolean, Optional ByVal fitId As Integer = -1)
        Text = _kineticsAffinityInstance.Names.ItemName

        If dataChanged Then

            UpdateTopPanel()

            _fitCb.Items.Clear()
            _fitCb.Items.AddRange(_kineticsAffinityInstance.Fits.ToArray())

            If fitId >= 0 Then
                _fitCb.SelectedIndex = fitId
            Else
                _fitCb.SelectedIndex = 0
            End If

        Else
            If fitId >= 0 Then
                _fitCb.SelectedIndex = fitId
            End If

            _fitCb_SelectedIndexChanged(_fitCb, New EventArgs)

        End If
    End Sub

    ''' <summary>
    ''' Both chart actions start by drawing the raw curve set. When the fit has results, the combo
    ''' holds only that model, and the action matching the model type is replaced by one that shows
    ''' the fitted model through the combo. That is response versus concentration for affinity
    ''' models and viewSensorActvtyAction otherwise.
    ''' </summary>
    Public Sub UpdateResultsForDialog(ByVal modelFit As ModelFit)
        Me.Text = _kineticsAffinityInstance.Names.ItemName

        UpdateTopPanel()

        Dim modelAff As ModelAffinity = TryCast(modelFit.ModelBase, ModelAffinity)
        Dim bIsAffinity As Boolean = (modelAff IsNot Nothing)

        _fitsPanel.Visible = modelFit.HasResults
        _fitControl.TabControlVisible = modelFit.HasResults

        Dim viewResponseVsConcAction As Action(Of KinChartControl) = _
            Sub(c As KinChartControl)
                modelFit.CurveSet.DisplayRptResponseVsMolarConcentration(c)
            End Sub

        Dim viewSensorActvtyAction As Action(Of KinChartControl) = _
            Sub(c As KinChartControl)
                modelFit.CurveSet.DisplayInChart(c, bIsAffinity, False, True)
            End Sub

        ' Setting index 0 raises SelectedIndexChanged only if the index changes, so the handler is
        ' called directly when 0 is already selected.
        Dim viewDataVsFittedCurveAction As Action(Of KinChartControl) = _
            Sub(c As KinChartControl)
                If _fitCb.SelectedIndex <> 0 Then
                    _fitCb.SelectedIndex = 0
                Else
                    _fitCb_SelectedIndexChanged(_fitCb, EventArgs.Empty)
                End If
            End Sub

        If modelFit.HasResults Then
            _fitCb.Items.Clear()
            _fitCb.Items.Add(modelFit.ModelBase)

            If bIsAffinity Then
                viewResponseVsConcAction = viewDataVsFittedCurveAction
            Else
                viewSensorActvtyAction = viewDataVsFittedCurveAction
            End If
        End If

        ' False when the curve set has no items or none of them has XY data.
        Dim hasCurve As Boolean = modelFit.CurveSet.CreateCurveHashSet().Any( _
                                        Function(c As KinCurveItem) c.HasXYData)

        ' For non-affinity models the indicator flag stays False and ShowDisplayPanel receives a
        ' Nothing action.
        Dim displayIndicators As Boolean = False
        Dim displayIndicatorsAction As Action(Of Boolean) = Nothing
        If bIsAffinity Then
            displayIndicators = modelAff.DisplayResultIndicators
            displayIndicatorsAction = _
                Sub(b As Boolean)
                    modelAff.DisplayResultIndicators = b
                End Sub
        End If

        _fitControl.ShowDisplayPanel(viewResponseVsConcAction, viewSensorActvtyAction, displayIndicatorsAction, _
                        hasCurve, bIsAffinity, displayIndicators)
    End Sub

    ''' <summary>
    ''' Shadows rather than overrides, so a call through a base-type reference runs the base Show
    ''' without setting MdiParent. Failures are shown in a dialog instead of propagating.
    ''' </summary>
    Friend Shadows Sub Show(ByVal mdiParentForm As Form)
        Try
            Me.MdiParent = mdiParentForm
            MyBase.Show()
            Focus()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.MdiParent, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the instance first means a later RemoveHandlers call skips CloseView; members that
    ''' read the instance must not run after this.
    ''' </summary>
    Friend Shadows Sub Close()
        _kineticsAffinityInstance = Nothing
        _fitCb.Items.Clear()

        MyBase.Close()
    End Sub
#End Region

#Region "Helper Methods"
    ''' <summary>
    ''' Layout is suspended so the four label updates lay out once; an empty ligand shows as "N/A",
    ''' and a temperature of 25 shows as "25 (°C)".
    ''' </summary>
    Private Sub UpdateTopPanel()
        _topPanel.SuspendLayout()
        With _labelControl
            .Curve = _kineticsAffinityInstance.CurveSet.CurveNameForUI()
            .Ligand = _kineticsAffinityInstance.CurveSet.LigandName
            If .Ligand.Length = 0 Then .Ligand = "N/A"
            .Sample = _kineticsAffinityInstance.CurveSet.SampleName
            .Temperature = _kineticsAffinityInstance.CurveSet.Temperature.ToString + " (°C)"
        End With
        _topPanel.ResumeLayout()
    End Sub

#End Region

#Region "Properties"
    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _kineticsAffinityInstance.Names.ItemName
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

    Public ReadOnly Property CurrentTemperature() As Integer
        Get
            Return _kineticsAffinityInstance.CurveSet.Temperature
        End Get
    End Property

    Public ReadOnly Property CurrentSampleName() As String
        Get
            Return _kineticsAffinityInstance.CurveSet.SampleName
        End Get
    End Property

    Public ReadOnly Property CurrentCurveName() As String
        Get
            Return _kineticsAffinityInstance.CurveSet.CurveNameForUI()
        End Get
    End Property

    ''' <summary>
    ''' The combo box's displayed text for the selected fit, not a value read from the model.
    ''' </summary>
    Public ReadOnly Property CurrentFitName() As String
        Get
            Return _fitCb.Text
        End Get
    End Property

    ''' <summary>
    ''' Set to false to hide the buttons at the bottom of the Result screen.  Bottom panel with buttons will be made visible if not already.
    ''' </summary>
    Public Property ButtonsVisible() As Boolean
        Get
            Return _buttonPanel.Visible
        End Get
        Set(ByVal value As Boolean)
            If value Then
                _buttonPanel.Show()
            Else
                _buttonPanel.Hide()
            End If
        End Set
    End Property

#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Runs both from user selection and from direct calls in UpdateResults and the dialog action.
    ''' Kinetics models show both menu items: Components is enabled only for the kinetics math model
    ''' type, and Check is enabled only when the model has QC data. Affinity models hide both items,
    ''' and models of neither type leave them as they were.
    ''' </summary>
    Private Sub _fitCb_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles _fitCb.SelectedIndexChanged
        Try
            Dim model As ModelBase = DirectCast(_fitCb.SelectedItem, ModelBase)
            model.DisplayResults(_fitControl)

            'Remove some functionality from Results form
            If TypeOf model Is ModelKinetics Then
                _componentsMenuItem.Enabled = (model.SolratoMathModelType = MathModelType.kinetics)
                _checkKineticDataMenuItem.Enabled = DirectCast(model, ModelKinetics).HasQC()
                _componentsMenuItem.Visible = True
                _checkKineticDataMenuItem.Visible = True
            End If
            If TypeOf model Is ModelAffinity Then
                ' These items are shown again when a kinetics fit is selected later.
                _componentsMenuItem.Visible = False
                _checkKineticDataMenuItem.Visible = False
            End If

            _toolsMenuButton.Visible = True

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.MdiParent, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog is created before the selection check; an empty selection returns without showing
    ''' it, and a cast failure is reported through the exception dialog.
    ''' </summary>
    Private Sub _componentsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _componentsMenuItem.Click
        Try
            Dim componentsDialog As New ComponentsDialog
            Dim model As ModelBase = DirectCast(_fitCb.SelectedItem, ModelBase)
            If model Is Nothing Then Return
            componentsDialog.DoModal(FindForm, CType(model, ModelKinetics))

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the instance's curve set along with the selected kinetics model.
    ''' </summary>
    Private Sub _checkKineticDataButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _checkKineticDataMenuItem.Click
        Try
            Dim qcDialog As New CheckKineticDataDialog
            Dim model As ModelBase = DirectCast(_fitCb.SelectedItem, ModelBase)
            If model Is Nothing Then Return
            qcDialog.DoModal(FindForm, CType(model, ModelKinetics), _kineticsAffinityInstance.CurveSet)

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The base call sits in Finally so VisibleChanged is still raised when the fit control throws.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        Try
            _fitControl.ParentFormVisibleChanged()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(MdiParent, ex)
        Finally
            MyBase.OnVisibleChanged(e)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the EvaluationDetails topic, not the string returned by the HelpTopic property.
    ''' </summary>
    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.EvaluationDetails)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The model is told to close its View instance so that Fit and Results sub forms can kill themselves off
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RemoveHandlers()
        ' Does nothing once Close has cleared the instance.
        If Not _kineticsAffinityInstance Is Nothing Then
            _kineticsAffinityInstance.CloseView()
        End If
    End Sub

End Class ' KineticsAffinityResultsForm
