' Hosts two views of the same kinetic data, a thumbnail view and a ranking view on separate tabs,
' and keeps them in step. Setters for settings, data, columns and view mode push the same value to
' both child views. A change coming from one child (current fit, selection, status, order) is
' written to the shared KinData, forwarded to the other child but not back to the sender, and
' re-raised as this control's own event for the host. Redraws are deferred: fits needing a refresh
' collect in two sets and are flushed only to the child whose view type is active, so switching
' tabs later flushes what is pending. Toolbar and menu handlers open dialogs and mostly report
' their outcome through events instead of applying it; each event handler catches exceptions and
' shows them through the exception manager.
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.KineticsAffinity.ModelDataAdjuster
Imports System.Linq
Imports System.Text

Friend Class MasterControl
  Inherits UserControl
#Region "events"
  Public Event CurrentChanged As EventHandler(Of ModelFitEventArgs)
  Public Event SelectionChanged As EventHandler(Of ItemsChangedEventArgs)
  Public Event ShowResultsDialog As EventHandler(Of ModelFitEventArgs)
  Public Event PropertiesChanged As EventHandler(Of PropertiesChangedEventArgs)
  Public Event ReportPointChanged As EventHandler(Of ReportPointChangedEventArgs)
  Public Event CutChanged As EventHandler
  Public Event AnnotationsChanged As EventHandler(Of ItemsChangedEventArgs)
  Public Event StatusChanged As EventHandler(Of ItemsChangedEventArgs)
  Public Event FilterChanged As EventHandler
  Public Event PrintRequested As EventHandler
  Public Event CustomizeExportChanged As EventHandler
#End Region
#Region "private members"
  ''' <summary>
  ''' Fits waiting for a thumbnail redraw. They stay queued while a thumbnail view type isn't active
  ''' and are flushed once it is; as a set, repeated requests for the same fit collapse into one
  ''' entry.
  ''' </summary>
  Private _thumbsToUpdate As New HashSet(Of ModelFit)
  ''' <summary>
  ''' Fits waiting for a ranking redraw; since the ranking view refreshes as a whole, this set only
  ''' decides whether a refresh is due.
  ''' </summary>
  Private _rankingsToUpdate As New HashSet(Of ModelFit)
  Private _ignoreEvents As Boolean = False
  Private _adjustmentSettings As IAdjustmentSettings
#End Region
#Region "properties"
  ''' <summary>
  ''' Read from the thumbnail child, but the setter hands the same instance to both children so they
  ''' share one settings object.
  ''' </summary>
  Public Property Settings() As ThumbnailSettings
    Get
      Return _thumbnailScreening.Settings
    End Get
    Set(ByVal value As ThumbnailSettings)
      _rankingScreening.Settings = value
      _thumbnailScreening.Settings = value
    End Set
  End Property
  ''' <summary>
  ''' Edit enables the fit, clear-flags and customize-export commands and Results disables them; any
  ''' other value leaves their states as they were.
  ''' </summary>
  Public Property ViewMode() As ScreeningViewMode
    Get
      Return _rankingScreening.ViewMode
    End Get
    Set(ByVal value As ScreeningViewMode)
      _thumbnailScreening.ViewMode = value
      _rankingScreening.ViewMode = value
      Select Case value
        Case ScreeningViewMode.Edit
          _fitButton.Enabled = True
          _clearFlagsButton.Enabled = True
          _customizeExportMenuItem.Enabled = True
        Case ScreeningViewMode.Results
          _fitButton.Enabled = False
          _clearFlagsButton.Enabled = False
          _customizeExportMenuItem.Enabled = False
      End Select
    End Set
  End Property
  ''' <summary>
  ''' A full refresh runs only once both KinData and Columns are set, so they may be assigned in
  ''' either order; the later assignment does the refresh.
  ''' </summary>
  Public Property KinData() As IKineticData
    Get
      Return _thumbnailScreening.KinData
    End Get
    Set(ByVal value As IKineticData)
      _rankingScreening.KinData = value
      _thumbnailScreening.KinData = value
      If Not KinData Is Nothing AndAlso Not Columns Is Nothing Then
        UpdateView(KinData.ModelFits)
      End If
    End Set
  End Property
  Public Property Columns() As ColumnDefinitionList
    Get
      Return _rankingScreening.Columns
    End Get
    Set(ByVal value As ColumnDefinitionList)
      _rankingScreening.Columns = value
      _thumbnailScreening.Columns = value
      If Not KinData Is Nothing AndAlso Not Columns Is Nothing Then
        UpdateView(KinData.ModelFits)
      End If
    End Set
  End Property
  Public Property AdjustmentSettings() As IAdjustmentSettings
    Get
      Return _adjustmentSettings
    End Get
    Set(ByVal value As IAdjustmentSettings)
      _adjustmentSettings = value
    End Set
  End Property
  ''' <summary>
  ''' The mode reaches only the ranking child, and the report point menu item is shown only in
  ''' affinity screen mode.
  ''' </summary>
  Public Property Mode() As EnumsAndHelp.KineticsAffinityMode
    Get
      Return _rankingScreening.Mode
    End Get
    Set(ByVal value As EnumsAndHelp.KineticsAffinityMode)
      _rankingScreening.Mode = value
      Dim isAffinityVisible As Boolean = (value = EnumsAndHelp.KineticsAffinityMode.AffinityScreen)
      Util.SetVisibility(_reportPointSettingsMenuItem, isAffinityVisible)
    End Set
  End Property

  Public Property CreatedByPublishedMethod() As Boolean
#End Region
#Region "private properies"
  ''' <summary>
  ''' The current fit of the shared data; it needs KinData to be set.
  ''' </summary>
  Private ReadOnly Property Model() As ModelFit
    Get
      Return KinData.Current
    End Get
  End Property
#End Region
#Region "construction"
  Public Sub New()
    InitializeComponent()
  End Sub
#End Region
#Region "public operations"
  ''' <summary>
  ''' Passing Nothing as sender matches neither child, so both views get the fits queued and
  ''' flushed.
  ''' </summary>
  Public Sub UpdateView(ByVal modelFits As IEnumerable(Of ModelFit))
    UpdateView(Nothing, modelFits)
  End Sub
  ''' <summary>
  ''' UpdateType is used as bit flags: each flag that is set queues every fit for that view, so
  ''' RankingView Or Thumbnail refreshes both.
  ''' </summary>
  Public Sub UpdateItem(ByVal type As UpdateType)
    If (type And UpdateType.RankingView) = UpdateType.RankingView Then
      HandleRankingViewUpdating(KinData.ModelFits)
    End If
    If (type And UpdateType.Thumbnail) = UpdateType.Thumbnail Then
      HandleThumbsUpdating(KinData.ModelFits)
    End If
  End Sub
  ''' <summary>
  ''' When KinData.MoveToVisible reports True, the current fit and selection it then holds are
  ''' pushed to both children (sender Nothing) and re-raised to the host; the return value tells
  ''' callers whether that happened.
  ''' </summary>
  Public Function MoveToVisible() As Boolean
    If KinData.MoveToVisible() Then
      UpdateCurrent(Nothing, New ModelFitEventArgs(KinData.Current))
      UpdateSelection(Nothing, New ItemsChangedEventArgs(KinData.Selection))
      Return True
    End If
    Return False
  End Function
#End Region
#Region "overrides"
  ''' <summary>
  ''' Setup runs only once Settings is assigned, and KinData must be set by then too, since the
  ''' hide-rejected check mark is read from its filter.
  ''' </summary>
  Protected Overrides Sub OnLoad(ByVal e As EventArgs)
    MyBase.OnLoad(e)

    If Not Settings Is Nothing Then
      _toolStrip.Renderer = New ScreeningToolStripRenderer()
      _hideRejectedMenuItem.Checked = Not KinData.Filter.RejectedVisible
      ShowView()
    End If
  End Sub
#End Region
#Region "private operations"
  ''' <summary>
  ''' sender is the child the change came from; it already shows the change, so only the other child
  ''' is refreshed. Customize export stays enabled only in Edit mode with a current fit that has
  ''' results.
  ''' </summary>
  Private Sub UpdateView(ByVal sender As Object, ByVal modelFits As IEnumerable(Of ModelFit))
    If Not sender Is _thumbnailScreening Then
      HandleThumbsUpdating(modelFits)
    End If
    If Not sender Is _rankingScreening Then
      HandleRankingViewUpdating(modelFits)
    End If
    _customizeExportMenuItem.Enabled = ViewMode = ScreeningViewMode.Edit AndAlso Not Model Is Nothing AndAlso Model.HasResults
  End Sub
  ''' <summary>
  ''' Choosing a tab raises the tab control's SelectedIndexChanged when the index changes, which
  ''' calls ChangeViewType and flushes pending updates. List throws, and unknown types leave the tab
  ''' as it is.
  ''' </summary>
  Private Sub ShowView()
    Select Case Settings.ThumbnailViewType
      Case ViewType.List
        Throw New System.NotSupportedException("The List View type isn't supported in kinetic/affinity screen")
      Case ViewType.ThumbSmall, ViewType.ThumbStandard, ViewType.ThumbExtended
        _tabControl.SelectedTab = _thumbnailsTabPage
      Case ViewType.kakd
        _tabControl.SelectedTab = _rankingTabPage
      Case Else
        Exit Sub
    End Select
  End Sub
  ''' <summary>
  ''' Fits are queued first and drawn only when a thumbnail view type is active. If, say, 3 of 10
  ''' fits are pending, the view gets an argument listing those 3; if all 10 are pending, the count
  ''' is not less than ModelFitCount and Nothing is passed instead of the list. Calling with Nothing
  ''' or an empty sequence just flushes what is already queued.
  ''' </summary>
  Private Sub HandleThumbsUpdating(ByVal modelFits As IEnumerable(Of ModelFit))
    If Not modelFits Is Nothing Then _thumbsToUpdate.UnionWith(modelFits)
    If Not Settings Is Nothing Then
      If Settings.ThumbnailViewType = ViewType.ThumbSmall OrElse _
        Settings.ThumbnailViewType = ViewType.ThumbStandard OrElse _
        Settings.ThumbnailViewType = ViewType.ThumbExtended Then
        If _thumbsToUpdate.Count > 0 Then
          Dim e As ItemsChangedEventArgs = Nothing
          If _thumbsToUpdate.Count < KinData.ModelFitCount Then
            e = New ItemsChangedEventArgs(_thumbsToUpdate)
          End If
          _thumbnailScreening.UpdateView(e)
          _thumbsToUpdate.Clear()
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Same deferral as for thumbnails, but the ranking view redraws without a list; it happens only
  ''' in the kakd view type and only if something is queued.
  ''' </summary>
  Private Sub HandleRankingViewUpdating(ByVal modelFits As IEnumerable(Of ModelFit))
    If Not modelFits Is Nothing Then _rankingsToUpdate.UnionWith(modelFits)
    If Not Settings Is Nothing Then
      If Settings.ThumbnailViewType = ViewType.kakd Then
        If _rankingsToUpdate.Count > 0 Then
          _rankingScreening.UpdateView()
          _rankingsToUpdate.Clear()
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' A request for the type already active does nothing. For thumbnail sizes the view is told the
  ''' new size. If it differs from the last thumbnail size, every fit is queued because all
  ''' thumbnails must be redrawn; otherwise only pending fits are flushed. Example: ThumbStandard to
  ''' kakd and back to ThumbStandard flushes only what is queued, while ThumbStandard to ThumbSmall
  ''' redraws all.
  ''' </summary>
  Private Sub ChangeViewType(ByVal newType As ViewType)
    If newType = Settings.ThumbnailViewType Then
      Exit Sub
    End If
    Settings.ThumbnailViewType = newType
    Select Case newType
      Case ViewType.List
        Throw New System.NotSupportedException("The List View type isn't supported in kinetic/affinity screening.")
      Case ViewType.ThumbSmall, ViewType.ThumbStandard, ViewType.ThumbExtended
        _thumbnailScreening.CurrentViewType = newType
        If newType <> Settings.LatestThumbnailSize Then
          HandleThumbsUpdating(KinData.ModelFits)
        Else
          HandleThumbsUpdating(Enumerable.Empty(Of ModelFit))
        End If
        ' Remembered so that switching back to the thumbnails tab restores this size.
        Settings.LatestThumbnailSize = newType
      Case ViewType.kakd
        HandleRankingViewUpdating(Enumerable.Empty(Of ModelFit))
      Case Else
        Throw New System.NotSupportedException("other View types aren't supported in kinetic/affinity screening.")
    End Select
  End Sub
  ''' <summary>
  ''' Each fit is wrapped for the parallel fit dialog, which writes its messages into the shared
  ''' StringBuilder; those are shown in a text dialog after the fit, and only if any were written.
  ''' Both views then refresh the fitted items, and CurrentChanged is raised even when the current
  ''' fit was not among them.
  ''' </summary>
  Private Sub DoAFit(ByVal modelFits As List(Of ModelFit))
    Dim fitModels As List(Of ParallelFitModel) = modelFits.Select(Function(m As ModelFit) New ParallelFitModel(m)).ToList()
    Dim msg As New StringBuilder()
    Using dlg As New ParallelFitDialog(fitModels, msg)
      dlg.Icon = FindForm.Icon
      dlg.ShowDialog(ParentForm)

      Dim messages As String = msg.ToString()
      If Not String.IsNullOrEmpty(messages) Then
        Using infoDlg As New TextBoxDialog()
          infoDlg.DoModal(FindForm, "Fit Messages", messages)
        End Using
      End If
    End Using

    UpdateView(modelFits)
    RaiseEvent CurrentChanged(Me, New ModelFitEventArgs(KinData.Current))
  End Sub
  ''' <summary>
  ''' Works on the fits returned by FitsQuery with True as its second argument. Accepted is set only
  ''' on fits that have results; any other status, such as Cleared from the clear-flags button, is
  ''' set on all of them. StatusChanged is raised only when at least one fit was returned.
  ''' </summary>
  Private Sub ChangeStatusOfFlaggedSamples(ByVal changeType As FitStatus, ByVal sender As Object, ByVal e As EventArgs)
    Dim flaggedModels As ModelFit() = KinData.FitsQuery(Nothing, True, Nothing, Nothing).ToArray()
    If Not flaggedModels Is Nothing AndAlso flaggedModels.Any() Then
      For Each m As ModelFit In flaggedModels
        If m.HasResults OrElse changeType <> FitStatus.Accepted Then
          m.ChangeFitStatus(changeType)
        End If
      Next
      RaiseEvent StatusChanged(Me, New ItemsChangedEventArgs(flaggedModels))
    End If
  End Sub
  ''' <summary>
  ''' Asks once, at the first fit that has results and uses Control Rmax: Yes gives True, anything
  ''' else False. When no fit qualifies it returns True without asking. It is handed to the Fit
  ''' Settings dialog as a delegate.
  ''' </summary>
  Private Function ConfirmAdjustment() As Boolean
    For Each m In KinData.ModelFits
      If m.HasAnyResultsAndConstRmax Then
        Select Case Util.EvalMessageBox("Adjustments will apply to all series that use Control Rmax. " & vbNewLine & _
        "Existing fits that use Control Rmax will be removed." & vbNewLine & _
        "Do you want to continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
          Case System.Windows.Forms.DialogResult.Yes
            Return True
          Case Else
            Return False
        End Select
      End If
    Next
    Return True
  End Function

  ''' <summary>
  ''' Places the form 20 px right of the toolbar's left edge and 20 px below its bottom, in screen
  ''' coordinates, using the form's current size. If any corner falls outside the working area of
  ''' the toolbar's screen, the form is centred on screen instead.
  ''' </summary>
  Private Sub SetFormLocation(ByVal targetForm As Form)
    Dim offsetX As Integer = 20
    Dim offsetY As Integer = offsetX
    targetForm.StartPosition = FormStartPosition.Manual
    targetForm.Location = _toolStrip.PointToScreen(New Point(offsetX, offsetY + _toolStrip.Height))
    If Not IsFormVisible(Screen.FromControl(_toolStrip), targetForm) Then
      targetForm.StartPosition = FormStartPosition.CenterScreen
    End If
  End Sub
  ''' <summary>
  ''' Every corner must be inside the area. The point test is inclusive, so a form whose Right
  ''' equals the area's Right, for example 1920 on a 0–1920 area, still counts as visible.
  ''' </summary>
  Private Shared Function IsFormVisible(ByVal s As Screen, ByVal f As Form) As Boolean
    Return IsPointVisible(s, New Point(f.Left, f.Top)) AndAlso _
      IsPointVisible(s, New Point(f.Right, f.Top)) AndAlso _
      IsPointVisible(s, New Point(f.Left, f.Bottom)) AndAlso _
      IsPointVisible(s, New Point(f.Right, f.Bottom))
  End Function
  Private Shared Function IsPointVisible(ByVal s As Screen, ByVal p As Point) As Boolean
    Dim r As Rectangle = s.WorkingArea
    Return p.X >= r.Left AndAlso p.X <= r.Right AndAlso p.Y >= r.Top AndAlso p.Y <= r.Bottom
  End Function
  ''' <summary>
  ''' The sender is passed on to the ranking child. A Nothing sender, as from MoveToVisible, updates
  ''' both children before the host is told.
  ''' </summary>
  Private Sub UpdateCurrent(ByVal sender As Object, ByVal e As ModelFitEventArgs)
    If Not sender Is _thumbnailScreening Then
      _thumbnailScreening.UpdateCurrent()
    End If
    If Not sender Is _rankingScreening Then
      _rankingScreening.UpdateCurrent(sender)
    End If
    RaiseEvent CurrentChanged(Me, e)
  End Sub
  Private Sub UpdateSelection(ByVal sender As Object, ByVal e As ItemsChangedEventArgs)
    If Not sender Is _thumbnailScreening Then
      _thumbnailScreening.UpdateSelection()
    End If
    If Not sender Is _rankingScreening Then
      _rankingScreening.UpdateSelection(sender)
    End If
    RaiseEvent SelectionChanged(Me, e)
  End Sub
#End Region
#Region "event handlers"
#Region "menu handlers"
  ''' <summary>
  ''' The fits chosen in the apply-to dialog are fitted only if none of them uses Control Rmax with
  ''' an empty Rmax expression. If even one does, nothing is fitted and the user is told. An empty
  ''' choice does nothing.
  ''' </summary>
  Private Sub _fitToolStripSplitButton_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _fitButton.Click
    Try
      Using dlg As New SimpleSelectApplyToForm()
        dlg.Icon = FindForm.Icon
        SetFormLocation(dlg)
        If dlg.ShowDialog(ParentForm) = System.Windows.Forms.DialogResult.OK Then
          Dim modelFits As ModelFit() = KinData.FitsQuery(dlg.ApplyTo, True).ToArray()
          If modelFits.Any() Then
            If modelFits.Any(Function(m As ModelFit) m.ModelBase.HasConstRmax AndAlso String.IsNullOrEmpty(m.ModelBase.ConstRmaxExpression)) Then
              Util.EvalMessageBox(Me, _
                "Use the Fit Settings dialog to enter Control Rmax values for the curve sets before performing a fit.", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
              Me.DoAFit(modelFits.ToList())
            End If
          End If
        End If
      End Using
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' After a rearrange, every fit is refreshed in the view that did not raise the event.
  ''' </summary>
  Private Sub NewArrangeOrder(ByVal sender As Object, ByVal e As System.EventArgs) Handles _thumbnailScreening.ThumbNailViewNewArrangeOrder, _rankingScreening.NewArrangeOrder
    Try
      UpdateView(sender, KinData.ModelFits)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' MoveToVisible runs first, so the CurrentChanged raised here carries the current fit after any
  ''' move. Only that fit is refreshed in the other view; the event's own model is not used.
  ''' </summary>
  Private Sub ExcludeFit(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _thumbnailScreening.ThumbNailViewFitStatusChanged, _rankingScreening.ExcludeOrIncludeFit
    Try
      MoveToVisible()
      Dim fitChanged As New ModelFitEventArgs(KinData.Current)
      RaiseEvent CurrentChanged(Me, fitChanged)
      UpdateView(sender, New ModelFit() {fitChanged.Model})
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' As with a single fit, but the whole current selection is refreshed in the other view.
  ''' </summary>
  Private Sub ChangedStatusOfSelectedFits(ByVal sender As Object, ByVal e As SelectionEventArgs(Of FitStatus)) Handles _rankingScreening.SelectionHasChangedStatus
    Try
      MoveToVisible()
      Dim currentModel As ModelFit = KinData.Current
      RaiseEvent CurrentChanged(Me, New ModelFitEventArgs(currentModel))
      UpdateView(sender, KinData.Selection)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  Private Sub RestoreExcludedRows(ByVal sender As Object, ByVal e As EventArgs) Handles _thumbnailScreening.ThumbNailViewRestoreExcludedThumbs, _rankingScreening.RestoreExcludedFits
    Try
      MoveToVisible()
      UpdateView(sender, KinData.ModelFits)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' Returning when the fit is already current means a notification for it raises nothing and
  ''' doesn't re-notify the other view.
  ''' </summary>
  Private Sub CurrentChangedHandler(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _thumbnailScreening.ThumbNailViewCurrentChanged, _rankingScreening.FitSelected
    Try
      If e.Model Is KinData.Current Then
        Return
      End If
      KinData.Current = e.Model
      UpdateCurrent(sender, e)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' SequenceEqual is order-sensitive, so the same fits in a different order count as a new
  ''' selection.
  ''' </summary>
  Private Sub SelectionChangedEventHandler(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _thumbnailScreening.ThumbNailViewSelectionChanged, _rankingScreening.SelectionChanged
    Try
      If Not KinData.Selection Is Nothing AndAlso KinData.Selection.SequenceEqual(e.Models) Then
        Return
      End If
      KinData.Selection = e.Models
      UpdateSelection(sender, e)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  Private Sub _thumbnailView_ThumbNailViewViewDetails(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _thumbnailScreening.ThumbNailViewViewDetails, _rankingScreening.ViewDetails
    Try
      RaiseEvent ShowResultsDialog(Me, e)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' Shows a wait cursor during export and restores it in Finally even when export fails. After a
  ''' successful export, all fits are queued for the ranking view.
  ''' </summary>
  Private Sub _thumbnailScreening_ThumbNailViewExport(ByVal sender As Object, ByVal e As EventArgs) Handles _thumbnailScreening.ThumbNailViewExport
    Dim oldCursor As Cursor = Nothing
    Try
      oldCursor = Cursor
      Cursor = Cursors.WaitCursor
      Using dlg As New ScreeningExportControl()
        dlg.KinData = KinData
        dlg.Columns = Columns
        dlg.CreatedByPublishedMethod = CreatedByPublishedMethod
        If dlg.ExportThumbnails(FindForm, Mode, _folderBrowserDialog, Settings) Then
          HandleRankingViewUpdating(KinData.ModelFits)
        End If
      End Using
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    Finally
      If oldCursor IsNot Nothing Then
        Cursor = oldCursor
      End If
    End Try
  End Sub
  ''' <summary>
  ''' The thumbnails tab returns to the last thumbnail size used; the ranking tab selects the kakd
  ''' view type.
  ''' </summary>
  Private Sub _tabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tabControl.SelectedIndexChanged
    Try
      If _tabControl.SelectedTab Is _thumbnailsTabPage Then
        ChangeViewType(Settings.LatestThumbnailSize)
      ElseIf _tabControl.SelectedTab Is _rankingTabPage Then
        ChangeViewType(ViewType.kakd)
      End If
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  Private Sub _thumbnailScreening_ViewTypeChanged(ByVal sender As Object, ByVal e As ViewTypeEventArgs) Handles _thumbnailScreening.ViewTypeChanged
    Try
      ChangeViewType(e.viewType)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  Private Sub _thumbnailScreening_AnnotationsUpdated(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _thumbnailScreening.AnnotationsUpdated, _rankingScreening.AnnotationsChanged
    Try
      RaiseEvent AnnotationsChanged(Me, e)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' Gathers every fit's annotation mapping for the editor, which is read-only in Results mode or
  ''' when the data came from a published method. After an edit, the ranking view reloads its
  ''' columns only if the annotation columns changed, and the host is told that all fits changed.
  ''' </summary>
  Private Sub _annotationsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _annotationsMenuItem.Click
    Try
      Dim mappings As New List(Of Dictionary(Of Annotation, Comment))
      For Each m As ModelFit In KinData.ModelFits
        mappings.Add(m.AnnotationMapping)
      Next
      Dim [readOnly] As Boolean = (ViewMode = ScreeningViewMode.Results) OrElse CreatedByPublishedMethod
      If AnnotationHandler.EditAndUpdateAnnotations(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.Data), Me.ParentForm, KinData.Annotations, mappings, [readOnly]) Then
        If Columns.UpdateAnnotationColumns(KinData.MarkerNames) Then
          _rankingScreening.UpdateColumns()
        End If
        RaiseEvent AnnotationsChanged(Me, New ItemsChangedEventArgs(KinData.ModelFits))
      End If
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' The current fit's column provider seeds the dialog along with factory and template column
  ''' sets. On OK the chosen columns are copied to each model of the same name in the applied-to
  ''' fits, skipping Accepted and Rejected fits. CustomizeExportChanged is raised after OK even when
  ''' no fit matched; cancel raises nothing.
  ''' </summary>
  Private Sub _customizeExportMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _customizeExportMenuItem.Click
    Try
      If (Model Is Nothing OrElse Not Model.HasResults) Then
        Return
      End If
      Dim baseModel As ModelBase = Model.ModelBase
      Dim curProviderColumns As ExportDataColumnDefinitionList = baseModel.CustomizeDataForExportProvider.GetColumnsDefinition(baseModel.ModelType, baseModel)
      Dim factoryColumns As ExportDataColumnDefinitionList = ExportDataColumnDefinitionList.CreateFactoryColumns(baseModel.ModelType, baseModel)
      Dim templateColumns As ExportDataColumnDefinitionList = ExportDataColumnDefinitionList.CreateTemplateColumns(baseModel.ModelType, baseModel)
      Using dlg As New ExportDataColumnDialog(curProviderColumns, factoryColumns, templateColumns, True, baseModel.ModelName)
        dlg.Icon = FindForm.Icon
        If dlg.ShowDialog(FindForm) <> System.Windows.Forms.DialogResult.OK Then
          Return
        End If
        For Each fit As ModelFit In KinData.FitsQuery(dlg.ApplyTo, Nothing)
          If fit.FitStatus <> FitStatus.Accepted AndAlso fit.FitStatus <> FitStatus.Rejected Then
            For Each m As ModelBase In fit.GetModelsWithFits(baseModel.ModelName)
              Dim columnsProvider As ExportDataColumnDefinitionList = m.CustomizeDataForExportProvider.GetColumnsDefinition(m.ModelType, m)
              dlg.Columns.CopyAllTo(columnsProvider)
            Next
          End If
        Next
      End Using
      RaiseEvent CustomizeExportChanged(Me, EventArgs.Empty)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' The dialog edits a clone of the current model with its parameters reset and the current curve
  ''' set attached, so the current fit is left untouched. If that model isn't available, Edit mode
  ''' goes on with the default model and Results mode stops. PropertiesChanged is raised only when
  ''' the dialog applies to some fits and something changed.
  ''' </summary>
  Private Sub _fitSettingsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _fitSettingsMenuItem.Click
    Try
      If Me.Model Is Nothing Then Return
      Dim modelTemplate As ModelBase = Nothing
      If Not Model.ModelBase Is Nothing Then
        modelTemplate = Model.ModelBase.Clone()
        modelTemplate.ResetParameters()
        modelTemplate.AddCurveSet(Model.CurveSet, String.Empty)
      End If
      Dim modelAvailable As Boolean = True
      If Not KineticsAffinity.ModelCreators.VerifyModelAvailable(modelTemplate, Me.Mode) Then
        modelAvailable = False
        If ViewMode = ScreeningViewMode.Edit Then
          Util.EvalMessageBox(FindForm, "The user-defined fitting model assigned to the current curve set is not available on this computer. The default fitting model will be selected in the Fit Settings dialog.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
          Util.EvalMessageBox(FindForm, "The user-defined fitting model assigned to the current curve set is not available on this computer.", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Exit Sub
        End If
      End If
      Dim adjSettingsClone As IAdjustmentSettings = Nothing
      Dim confirmdelegate As System.Func(Of Boolean) = Nothing
      ' In affinity screen mode, AdjustmentSettings must be set. The dialog edits a clone, and
      ' that clone travels in PropertiesChanged, so the stored settings change only if the host
      ' applies them.
      If Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
        adjSettingsClone = DirectCast(AdjustmentSettings.Clone(), IAdjustmentSettings)
        confirmdelegate = AddressOf ConfirmAdjustment
      End If
      Using dlg As New FitMethodSelectionForm() With {.ViewMode = ViewMode, _
        .ModelAvailable = modelAvailable, _
        .Model = modelTemplate, _
        .CurveSet = Model.CurveSet, _
        .Mode = Me.Mode, _
        .StartPosition = FormStartPosition.CenterParent, _
        .Icon = Me.FindForm().Icon, _
        .AdjustmentSettings = adjSettingsClone, _
        .ConfirmAdjustmentDelegate = confirmdelegate, _
        .SupportConstRmax = KinData.ModelFits.All(Function(m As ModelFit) m.CurveSet.NoSubsets = 1)}
        SetFormLocation(dlg)
        If dlg.ShowDialog(FindForm()) <> System.Windows.Forms.DialogResult.OK Then
          Exit Sub
        End If
        If dlg.ApplyTo <> ApplyTo.None AndAlso (dlg.IsModelChanged OrElse dlg.IsParametersChanged OrElse dlg.AddNewModel) Then
          RaiseEvent PropertiesChanged(Me, New PropertiesChangedEventArgs(dlg.ApplyTo, dlg.Model, dlg.AddNewModel, dlg.AdjustmentsModified, adjSettingsClone))
        End If
      End Using
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' The dialog works on a clone of the current fit's report point settings. On OK, the clone is
  ''' sent to the host together with the dialog's apply-to choice.
  ''' </summary>
  Private Sub _reportPointSettingsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _reportPointSettingsMenuItem.Click
    Try
      If Model Is Nothing Then Return
      Using dlg As New AffinityRptSettingsDialog()
        SetFormLocation(dlg)
        Dim newSettings As ReportPointSettings = Model.ReportPointSettings.Clone()
        If dlg.DoModal(FindForm, True, ViewMode = ScreeningViewMode.Results, newSettings.Position, newSettings.Relative, newSettings.Window) = System.Windows.Forms.DialogResult.OK Then
          RaiseEvent ReportPointChanged(Me, New ReportPointChangedEventArgs(dlg.ApplyTo, newSettings))
        End If
      End Using
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  Private Sub clearFlagsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _clearFlagsButton.Click
    Try
      ChangeStatusOfFlaggedSamples(FitStatus.Cleared, sender, Nothing)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' The dialog gets a disposable copy of the current curve set along with the shared cut settings.
  ''' CutChanged is raised only on OK, after the copy has been disposed.
  ''' </summary>
  Private Sub _rangesMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _rangesMenuItem.Click
    Try
      If Model Is Nothing Then Return
      Using dlg As New MasterCutDialog()
        Using cs As CurveSetItem = Model.CurveSet.Copy(True)
          If dlg.DoModal(FindForm, Mode, ViewMode = ScreeningViewMode.Results, KinData.CutSettings, cs) <> DialogResult.OK Then
            Return
          End If
        End Using
      End Using
      RaiseEvent CutChanged(Me, EventArgs.Empty)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  ''' <summary>
  ''' The visible fits are compared before and after toggling the rejected filter. If nothing
  ''' changed, for instance when no fit is rejected, there is no move and no event; otherwise the
  ''' current fit may move to a visible one and the host is told. The check mark shows the hidden
  ''' state.
  ''' </summary>
  Private Sub _hideRejectedMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _hideRejectedMenuItem.Click
    Try
      Dim oldVisObjects As ModelFit() = KinData.Filter.BuildQuery(KinData.ModelFits).ToArray()
      KinData.Filter.RejectedVisible = Not KinData.Filter.RejectedVisible
      _hideRejectedMenuItem.Checked = Not KinData.Filter.RejectedVisible
      Dim newVisObjs As ModelFit() = KinData.Filter.BuildQuery(KinData.ModelFits).ToArray()
      If newVisObjs.SequenceEqual(oldVisObjects) Then
        Return
      End If
      MoveToVisible()
      RaiseEvent FilterChanged(Me, EventArgs.Empty)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
  Private Sub PrintToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
    Try
      RaiseEvent PrintRequested(Me, e)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try
  End Sub
#End Region
#End Region
End Class
