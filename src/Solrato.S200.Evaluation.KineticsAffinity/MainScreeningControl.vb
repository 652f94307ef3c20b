' Ties a master thumbnail control to a details control so both show the same kinetic data.
' Property setters pass values to both child controls, and getters read from one of them. Picking
' an item in the master loads that model fit into the details, and edits in the details refresh
' that fit's thumbnail. The master's change handlers update fits in KinData, refresh the affected
' thumbnails and reset the details model to KinData.Current. Each handler catches exceptions and
' shows them in the exception manager's dialog on the owning form.
Imports Solrato.S200.Evaluation.EvaluationManagement
Partial Class MainScreeningControl

    Public Event ShowResultsDialog As EventHandler(Of ModelFitEventArgs)
    Public Event PrintRequested As EventHandler

#Region "----- Constructor/Properties etc. -------"

    Public Sub New()
        Me.IgnoreEvents = False
        InitializeComponent()
    End Sub

    Public Property MainScreeningFormSettings As MainScreeningFormSettings

    Public Property ViewMode() As ScreeningViewMode
        Get
            ' The getter reads only from the details control, and the setter writes to both
            ' controls so they show the same view mode.
            Return _detailsControl.ViewMode
        End Get
        Set(ByVal value As ScreeningViewMode)
            _detailsControl.ViewMode = value
            _masterControl.ViewMode = value
        End Set
    End Property

    Public Property Settings() As ThumbnailSettings
        Get
            Return _masterControl.Settings
        End Get
        Set(ByVal value As ThumbnailSettings)
            _masterControl.Settings = value
        End Set
    End Property

    Public Property KinData() As IKineticData
        Get
            Return _masterControl.KinData
        End Get
        Set(ByVal value As IKineticData)
            _masterControl.KinData = value
            ' The details model is only replaced when data with at least one model fit is
            ' assigned. On Nothing or zero fits, the details control keeps whatever model it had.
            If value IsNot Nothing AndAlso value.ModelFitCount > 0 Then
                _detailsControl.Model = value.Current
                ' Reads MainScreeningFormSettings, so assign that property before KinData or the
                ' area state is loaded from whatever settings are set at that moment.
                _detailsControl.LoadAreaStateFromSettings(MainScreeningFormSettings)
            End If
        End Set
    End Property

    Public Property Columns() As ColumnDefinitionList
        Get
            Return _masterControl.Columns
        End Get
        Set(ByVal value As ColumnDefinitionList)
            _masterControl.Columns = value
        End Set
    End Property

    Public Property AdjustmentSettings() As IAdjustmentSettings
        Get
            Return _masterControl.AdjustmentSettings
        End Get
        Set(ByVal value As IAdjustmentSettings)
            _masterControl.AdjustmentSettings = value
            _detailsControl.AdjustmentSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Only CurrentChangedHandler sets this. The KinData setter does not update it.
    ''' </summary>
    Public Property CurrentItem() As ModelFit

    Public Property Mode() As EnumsAndHelp.KineticsAffinityMode
        Get
            Return _masterControl.Mode
        End Get
        Set(ByVal value As EnumsAndHelp.KineticsAffinityMode)
            _masterControl.Mode = value
            _detailsControl.Mode = value
        End Set
    End Property

    Public Property CreatedByPublishedMethod() As Boolean
        Get
            Return _masterControl.CreatedByPublishedMethod
        End Get
        Set(ByVal value As Boolean)
            _masterControl.CreatedByPublishedMethod = value
        End Set
    End Property


#End Region

    Public Sub UpdateItem(ByVal type As Solrato.S200.Evaluation.EvaluationManagement.UpdateType)
        _masterControl.UpdateItem(type)
        _detailsControl.UpdateItem(type)
    End Sub


    Private Property IgnoreEvents As Boolean


    Public Sub SetSplitter()

        Dim splitpos As Integer


        Dim totaldistance As Integer = Me.Width
        Dim distancefromright As Integer = 60
        Dim detailspanelwidth As Integer = 750
        ' Width of one compact thumbnail column. For example, ThumbNailWidth 200 and factor 0.5
        ' give 100 + 3 = 103.
        Dim masterthumbnailwidth As Integer = Convert.ToInt32(Me.Settings.ThumbNailWidth * Me.Settings.CompactThumbNailFactor) + 3


        ' Integer division gives how many whole columns fit beside the details panel. With Width
        ' 1200 and 103 px columns, (1200 - 750 - 60) \ 103 = 3, so splitpos = 3 * 103 + 60 = 369.
        Dim numberofcolumns As Integer = (totaldistance - detailspanelwidth - distancefromright) \ masterthumbnailwidth
        ' The Max keeps room for at least one column. With Width 800, (800 - 810) \ 103 truncates
        ' to 0, so 60 loses to 103 + 60 = 163.
        splitpos = System.Math.Max(masterthumbnailwidth * numberofcolumns + distancefromright, masterthumbnailwidth + distancefromright)

        _splitter.SplitPosition = splitpos

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' Double buffering with user painting is turned on after the base load has run.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)

    End Sub

#Region "----- _masterControl Event Handlers -------"


    Private Sub CurrentChangedHandler(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _masterControl.CurrentChanged
        Try
            ' Keeps CurrentItem on the selected fit, then loads its saved area layout into the
            ' details view.
            CurrentItem = e.Model
            _detailsControl.Model = e.Model
            _detailsControl.LoadAreaStateFromSettings(MainScreeningFormSettings)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Public Sub ShowResultsDialogHandler(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _masterControl.ShowResultsDialog
        Try
            ' The event is raised again with this control as sender, so listeners never see the
            ' master control.
            RaiseEvent ShowResultsDialog(Me, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Public Sub _detailsControl_CurrentItemChanged(ByVal sender As Object, ByVal args As CurrentItemChangedEventArgs) Handles _detailsControl.CurrentItemFitRemoved, _detailsControl.CurrentItemStatusChanged, _detailsControl.CutChanged, _detailsControl.ModelBaseChanged, _detailsControl.InjectionEventsChanged
        Try
            ' A details edit only concerns one fit, so only that fit's thumbnail is redrawn after
            ' the master scrolls to its visible position.
            _masterControl.MoveToVisible()
            _masterControl.UpdateView(New ModelFit() {args.Model})
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try

    End Sub

    Private Sub _masterControl_PropertiesChanged(ByVal sender As Object, ByVal e As PropertiesChangedEventArgs) Handles _masterControl.PropertiesChanged
        Try
            ' The ApplyTo target is turned into a list once. Contains below checks this list for
            ' every fit.
            Dim applylist As List(Of ModelFit) = Me.KinData.FitsQuery(e.ApplyTo, Nothing).ToList
            If e.AdjustmentsModified Then
                ' Values are copied into the existing settings object before the loop, so the
                ' affinity models and UpdateModel calls below see the new adjustments.
                e.AdjustmentSettings.CopyTo(Me.AdjustmentSettings)
            End If
            ' A HashSet means a fit touched by both branches is refreshed only once.
            Dim masterviewmodelfits As New HashSet(Of ModelFit)
            For Each f As ModelFit In KinData.ModelFits

                ' When adjustments change, every fit with results and constant Rmax loses those
                ' results, even fits outside the apply list. Accepted ones drop back to Cleared.
                If e.AdjustmentsModified AndAlso f.HasAnyResultsAndConstRmax Then
                    If f.IsAccepted Then
                        f.ChangeFitStatus(FitStatus.Cleared)
                    End If
                    f.ClearResultsForAllModelsWithConstRmax()
                    masterviewmodelfits.Add(f)
                End If

                If applylist.Contains(f) Then
                    ' Each fit gets its own clone of the template model with reset parameters,
                    ' bound to that fit's curve set. Only affinity models take the adjustment
                    ' settings.
                    Dim newmodelbase As ModelBase = e.Model.Clone()
                    newmodelbase.ResetParameters()
                    newmodelbase.AddCurveSet(f.CurveSet, String.Empty)
                    Dim affinitymodel As ModelAffinity = TryCast(newmodelbase, ModelAffinity)
                    If affinitymodel IsNot Nothing Then
                        affinitymodel.AdjustmentSettings = Me.AdjustmentSettings
                    End If

                    ' When requested, the fit adds a new model before UpdateModel is called with
                    ' the new model base.
                    If e.AddNewModel Then
                        f.AddNewModel()
                    End If
                    f.UpdateModel(newmodelbase, Me.AdjustmentSettings)
                    masterviewmodelfits.Add(f)
                End If
            Next

            _masterControl.UpdateView(masterviewmodelfits)
            ' Details reload from KinData.Current because that fit's model may have been replaced
            ' above.
            _detailsControl.Model = KinData.Current

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try

    End Sub

    Private Sub _masterControl_ReportPointChanged(ByVal sender As Object, ByVal e As ReportPointChangedEventArgs) Handles _masterControl.ReportPointChanged
        Try
            Dim fits As IEnumerable(Of ModelFit) = KinData.FitsQuery(e.ApplyTo, Nothing)
            For Each f As ModelFit In fits
                ' Old results are cleared before the new report-point settings are copied in and
                ' the report points are recomputed.
                f.ClearResultsForAllModels()
                e.Settings.CopyTo(f.ReportPointSettings)
                f.UpdateReportPoint()
            Next
            ' The same fit query is passed on, so only fits matching ApplyTo are redrawn.
            _masterControl.UpdateView(fits)
            _detailsControl.Model = KinData.Current
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _masterControl_CutChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _masterControl.CutChanged
        Try

            For Each fit As ModelFit In Me.KinData.ModelFits
                ' Runs once per subset index, and not at all when NoSubsets is 0. Cuts are
                ' recomputed from the shared KinData.CutSettings, then the subset's master cuts
                ' are stored under the same index in the fit's master cut settings.
                For subset As Integer = 0 To fit.CurveSet.NoSubsets - 1
                    Dim subsetitem As SampleSubSetItem = fit.CurveSet.GetSubset(subset)
                    MasterCutSettings.CutMasterAndDetail(subsetitem, KinData.CutSettings, Nothing)
                    fit.GetCutSettings(EnumsAndHelp.CutType.Master).SetCuts(subset, subsetitem.GetCutHandler(EnumsAndHelp.CutType.Master).GetCutsAsArray())
                Next
                ' Results are about to be discarded, so an accepted fit cannot stay accepted.
                If fit.IsAccepted Then
                    'clear the results
                    fit.ChangeFitStatus(FitStatus.Cleared)
                End If
                fit.ClearResultsForAllModels()
                fit.UpdateReportPoint()
            Next

            ' A cut change affects every fit, so all thumbnails are redrawn, not just a subset.
            _masterControl.UpdateView(KinData.ModelFits)
            _detailsControl.Model = KinData.Current
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _masterControl_AnnotationsChanged(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _masterControl.AnnotationsChanged
        Try
            ' Annotation and status changes leave the data alone. Only the listed models are
            ' redrawn before the details reload.
            _masterControl.UpdateView(e.Models)
            _detailsControl.Model = KinData.Current
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _masterControl_StatusChanged(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _masterControl.StatusChanged
        Try
            _masterControl.UpdateView(e.Models)
            _detailsControl.Model = KinData.Current
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _masterControl_FilterChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _masterControl.FilterChanged
        Try
            ' The filter can change which fits are shown, so all fits are passed for redrawing.
            _masterControl.UpdateView(KinData.ModelFits)
            _detailsControl.Model = KinData.Current
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _masterControl_CustomizeExportChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _masterControl.CustomizeExportChanged
        Try
            ' Only the details view depends on export customization, so the master is not redrawn.
            _detailsControl.Model = KinData.Current
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _masterControl_PrintRequested(ByVal sender As Object, ByVal e As EventArgs) Handles _masterControl.PrintRequested
        Try
            ' Raised again with this control as sender for the container to handle printing.
            RaiseEvent PrintRequested(Me, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub


#End Region
End Class
