' Hosts a thumbnail view of kinetic model fits, passing its data and settings straight through to
' the inner view, adding a tool strip menu for thumbnail size, plot type and display settings, and
' relaying the inner view's events to its own listeners. Setting Settings or KinData re-applies
' the stored view type and the current fit, while OnLoad does the one-time setup and the first
' thumbnail build only if Settings is already assigned. The _ignoreEvents flag is shared by the
' menu handlers and CheckBoxes, so that syncing check marks from Settings does not trigger another
' change. Each event handler catches its exceptions and shows them in a dialog instead of letting
' them leave the handler.
Imports Solrato.ExceptionManagement

Friend Class ThumbnailScreeningControl
    Inherits UserControl

    Public Event ThumbNailViewFitStatusChanged As EventHandler(Of ModelFitEventArgs)
    Public Event ThumbNailViewCurrentChanged As EventHandler(Of ModelFitEventArgs)
    Public Event ThumbNailViewSelectionChanged As EventHandler(Of ItemsChangedEventArgs)
    Public Event ThumbNailViewViewDetails As EventHandler(Of ModelFitEventArgs)
    Public Event ThumbNailViewExport As EventHandler
    Public Event ThumbNailViewRestoreExcludedThumbs As EventHandler
    Public Event ThumbNailViewNewArrangeOrder As EventHandler
    Public Event ThumbNailViewManageAnnotations As EventHandler(Of ItemsChangedEventArgs)
    Public Event AnnotationsUpdated As EventHandler(Of ItemsChangedEventArgs)
    Public Event ViewTypeChanged As EventHandler(Of ViewTypeEventArgs)

    ''' <summary>
    ''' True only while CheckBoxes is setting menu check states, so the click handlers that test it
    ''' return at once and nothing is raised or rebuilt.
    ''' </summary>
    Private _ignoreEvents As Boolean = False

#Region "Properties"
    ''' <summary>
    ''' Setting this also re-runs InitializeThumbnailView. The current fit is only pushed once both
    ''' Settings and KinData are non-null, so whichever of the two is assigned second completes the
    ''' setup.
    ''' </summary>
    Public Property Settings() As ThumbnailSettings
        Get
            Return _thumbnailView.Settings
        End Get
        Set(ByVal value As ThumbnailSettings)
            _thumbnailView.Settings = value
            InitializeThumbnailView()
        End Set
    End Property

    Public Property ViewMode() As ScreeningViewMode
        Get
            Return _thumbnailView.ViewMode
        End Get
        Set(ByVal value As ScreeningViewMode)
            _thumbnailView.ViewMode = value
            ' The status display is enabled only in Edit mode; every other mode disables
            ' it.
            If value = ScreeningViewMode.Edit Then
                _thumbnailView.DisplayStatusDefault = StatusDisplayMode.Enabled
            Else
                _thumbnailView.DisplayStatusDefault = StatusDisplayMode.Disabled
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like Settings, assigning this re-applies the view type and current fit; with Settings still
    ''' Nothing only the fit step is tried, and UpdateCurrent skips it.
    ''' </summary>
    Public Property KinData() As IKineticData
        Get
            Return _thumbnailView.KinData
        End Get
        Set(ByVal value As IKineticData)
            _thumbnailView.KinData = value
            InitializeThumbnailView()
        End Set
    End Property

    Public Property CurrentViewType() As Util.ViewType
        Get
            Return _thumbnailView.CurrentViewType
        End Get
        Set(ByVal value As Util.ViewType)
            _thumbnailView.CurrentViewType = value
        End Set
    End Property

    Public ReadOnly Property CurrentFit() As ModelFit
        Get
            Return _thumbnailView.CurrentFit
        End Get
    End Property

    Public Property Columns() As ColumnDefinitionList
        Get
            Return _thumbnailView.Columns
        End Get
        Set(ByVal value As ColumnDefinitionList)
            _thumbnailView.Columns = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Copies the data's current fit into the view, but only when data with at least one fit and
    ''' Settings are both present; otherwise the view keeps its previous current fit.
    ''' </summary>
    Public Sub UpdateCurrent()
        If KinData IsNot Nothing Then
            If KinData.ModelFitCount > 0 AndAlso Settings IsNot Nothing Then
                _thumbnailView.CurrentFit = KinData.Current
            End If
        End If
    End Sub

    ''' <summary>
    ''' A Nothing selection is replaced by an empty array, so the view always receives an array
    ''' rather than Nothing and shows no selection.
    ''' </summary>
    Public Sub UpdateSelection()
        If KinData IsNot Nothing Then
            If KinData.ModelFitCount > 0 AndAlso Settings IsNot Nothing Then
                If KinData.Selection IsNot Nothing Then
                    _thumbnailView.SelectedFits = KinData.Selection
                Else
                    _thumbnailView.SelectedFits = Enumerable.Empty(Of ModelFit)().ToArray()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds thumbnails for every model fit from the current Settings. KinData must be non-null
    ''' here, since its ModelFits is read without a check. OnLoad passes False, while a plot type
    ''' change passes True so that all thumbnails are rebuilt.
    ''' </summary>
    Public Sub CreateGraphs(ByVal createAll As Boolean)
        Dim creator As New CurveThumbnailsCreator
        creator.CreateThumbnails(Settings, KinData.ModelFits, createAll)
    End Sub

    ''' <summary>
    ''' The second argument to the inner view is True exactly when no change arguments are given,
    ''' for example UpdateView(Nothing) gives UpdateView(Nothing, True).
    ''' </summary>
    Public Sub UpdateView(ByVal args As ItemsChangedEventArgs)
        _thumbnailView.UpdateView(args, (args Is Nothing))
    End Sub

    ''' <summary>
    ''' All setup below reads Settings, so it runs only if Settings was assigned before the control
    ''' loads; a control loaded without settings gets no renderer, check marks or thumbnails.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Settings IsNot Nothing Then
            ' Connects the arrange-by button on the tool strip to the inner view.
            _thumbnailView.AddArrangeByHandler(_arrangeByButton)
            _toolStrip.Renderer = New ScreeningToolStripRenderer
            CheckBoxes()
            ' False is passed here, unlike the full rebuild done after a plot type change.
            CreateGraphs(False)
            _thumbnailView.SelectionMode = ThumbnailSelectionMode.Click
            _thumbnailView.UpdateView(Nothing, False)
        End If
    End Sub

    ''' <summary>
    ''' Called from the Settings and KinData setters so that either assignment brings the view type
    ''' and current fit up to date.
    ''' </summary>
    Private Sub InitializeThumbnailView()
        If Settings IsNot Nothing Then
            _thumbnailView.CurrentViewType = Settings.ThumbnailViewType
        End If
        Me.UpdateCurrent()
    End Sub

    ''' <summary>
    ''' Check marks are derived only from Settings, so after a click they show what the settings
    ''' hold and not simply which item was clicked.
    ''' </summary>
    Private Sub CheckBoxes()
        _ignoreEvents = True

        _smallThumbnailsMenuItem.Checked = (Settings.LatestThumbnailSize = Util.ViewType.ThumbSmall)
        _standardThumbnailsMenuItem.Checked = (Settings.LatestThumbnailSize = Util.ViewType.ThumbStandard)
        _extendedThumbnailsMenuItem.Checked = (Settings.LatestThumbnailSize = Util.ViewType.ThumbExtended)

        _reportPointsMenuItem.Checked = (Settings.ThumbnailPlotType = ThumbnailPlotType.RespVsConc)
        _sensorgramsMenuItem.Checked = (Settings.ThumbnailPlotType = ThumbnailPlotType.Sensorgram)

        _ignoreEvents = False
    End Sub

    ''' <summary>
    ''' Does nothing if the type is unchanged. Otherwise each fit gets the new type, all thumbnails
    ''' are rebuilt and redrawn, and only then is the new type stored in Settings. If the rebuild
    ''' throws, Settings keeps the old type, so choosing the item again retries the change.
    ''' </summary>
    Private Sub ChangePlotType(ByVal newPlotType As ThumbnailPlotType)
        If newPlotType <> Settings.ThumbnailPlotType Then
            For Each model As ModelFit In KinData.ModelFits
                model.ThumbnailPlotType = newPlotType
            Next
            CreateGraphs(True)
            _thumbnailView.UpdateView(Nothing, False)
            Settings.ThumbnailPlotType = newPlotType
        End If
    End Sub

    ''' <summary>
    ''' The view type is not changed here. The choice is raised through ViewTypeChanged for a
    ''' listener to apply, and CheckBoxes then re-reads Settings.LatestThumbnailSize. For example,
    ''' clicking Small when no listener updates the settings leaves the previous size checked.
    ''' </summary>
    Private Sub ViewMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _smallThumbnailsMenuItem.Click, _
            _standardThumbnailsMenuItem.Click, _
            _extendedThumbnailsMenuItem.Click
        Try
            If _ignoreEvents = True Then
                Exit Sub
            End If

            Dim viewType As Util.ViewType
            If sender Is _smallThumbnailsMenuItem Then
                viewType = Util.ViewType.ThumbSmall
            ElseIf sender Is _standardThumbnailsMenuItem Then
                viewType = Util.ViewType.ThumbStandard
            ElseIf sender Is _extendedThumbnailsMenuItem Then
                viewType = Util.ViewType.ThumbExtended
            End If

            RaiseEvent ViewTypeChanged(Me, New ViewTypeEventArgs(viewType))

            CheckBoxes()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the clicked item to a plot type, for example the sensorgrams item gives Sensorgram,
    ''' applies it through ChangePlotType and then re-syncs the check marks.
    ''' </summary>
    Private Sub PlotMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _reportPointsMenuItem.Click, _
            _sensorgramsMenuItem.Click
        Try
            If _ignoreEvents = True Then
                Exit Sub
            End If

            Dim plotType As ThumbnailPlotType
            If sender Is _reportPointsMenuItem Then
                plotType = ThumbnailPlotType.RespVsConc
            ElseIf sender Is _sensorgramsMenuItem Then
                plotType = ThumbnailPlotType.Sensorgram
            End If

            ChangePlotType(plotType)

            CheckBoxes()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs both from the menu item and when the inner view requests display settings. It opens the
    ''' dialog with the current scales and the tab for the active plot type, then copies the chosen
    ''' scales back into Settings.
    ''' </summary>
    Private Sub _displaySettingsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _displaySettingsMenuItem.Click, _
            _thumbnailView.ThumbNailViewDisplaySettings
        Dim currentCursor As Cursor = Nothing
        Try
            If _ignoreEvents = True Then
                Exit Sub
            End If

            currentCursor = Cursor.Current

            Dim scaleSame As Boolean = True
            Dim sensorgramScaleSame As Boolean = True
            Using settingsDialog As New ThumbnailSettingsDialog
                settingsDialog.Icon = Me.FindForm.Icon
                settingsDialog.SensorgramTabPageSelected = (Settings.ThumbnailPlotType = ThumbnailPlotType.Sensorgram)
                settingsDialog.InitialRespVsConcScale = Settings.RespVsConcScale
                settingsDialog.InitialSensorgramScale = Settings.SensorgramScale

                ' On cancel, Settings is left unchanged; the Finally block still restores the
                ' cursor saved above.
                If settingsDialog.ShowDialog(Me.FindForm) <> DialogResult.OK Then
                    Exit Sub
                End If

                ' The comparison has to happen before the assignments below, because afterwards
                ' Settings would equal the dialog values and no redraw would be triggered.
                scaleSame = Settings.RespVsConcScale.SettingsEquals(settingsDialog.RespVsConcScale)
                sensorgramScaleSame = Settings.SensorgramScale.SettingsEquals(settingsDialog.SensorgramScale)

                Settings.RespVsConcScale = settingsDialog.RespVsConcScale
                Settings.SensorgramScale = settingsDialog.SensorgramScale
            End Using
            ' A redraw is done only if at least one of the two scales changed, so confirming the
            ' dialog without changes costs nothing. The wait cursor is reset in Finally.
            If Not scaleSame OrElse Not sensorgramScaleSame Then
                Cursor.Current = Cursors.WaitCursor
                _thumbnailView.UpdateView(Nothing, True)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        Finally
            Cursor.Current = currentCursor
        End Try
    End Sub
#Region "Thumbnail View Events"
    ''' <summary>
    ''' Passes the inner view's fit status change on to this control's listeners under this control
    ''' as sender; the handlers below relay their events the same way.
    ''' </summary>
    Private Sub _thumbnailView_ThumbNailViewExcludeThumb(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _thumbnailView.ThumbNailViewFitStatusChanged
        Try
            RaiseEvent ThumbNailViewFitStatusChanged(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _thumbnailView_ThumbNailViewNewArrangeOrder(ByVal sender As Object, ByVal e As EventArgs) Handles _thumbnailView.ThumbNailViewNewArrangeOrder
        Try
            RaiseEvent ThumbNailViewNewArrangeOrder(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _thumbnailView_ThumbNailViewRestoreExcludedThumbs(ByVal sender As Object, ByVal e As EventArgs) Handles _thumbnailView.ThumbNailViewRestoreExcludedThumbs
        Try
            RaiseEvent ThumbNailViewRestoreExcludedThumbs(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' No current-fit change is relayed while the control is being disposed, so listeners are not
    ''' notified while it is torn down.
    ''' </summary>
    Private Sub _thumbnailView_ThumbNailViewCurrentChanged(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _thumbnailView.ThumbNailViewCurrentChanged
        Try
            If Me.Disposing Then Exit Sub

            RaiseEvent ThumbNailViewCurrentChanged(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selection changes are dropped during disposal in the same way as current-fit changes.
    ''' </summary>
    Private Sub _thumbnailView_ThumbNailViewSelectionChanged(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _thumbnailView.ThumbNailViewSelectionChanged
        Try
            If Me.Disposing Then Exit Sub

            RaiseEvent ThumbNailViewSelectionChanged(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _thumbnailView_ThumbNailViewViewDetails(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _thumbnailView.ThumbNailViewViewDetails
        Try
            RaiseEvent ThumbNailViewViewDetails(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _thumbnailView_ThumbNailViewExport(ByVal sender As Object, ByVal e As EventArgs) Handles _thumbnailView.ThumbNailViewExport
        Try
            RaiseEvent ThumbNailViewExport(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _thumbnailView_ThumbNailViewManageAnnotations(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _thumbnailView.ThumbNailViewManageAnnotations
        Try
            RaiseEvent ThumbNailViewManageAnnotations(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Annotation updates made in the inner view are relayed unchanged, keeping the original
    ''' ItemsChangedEventArgs.
    ''' </summary>
    Private Sub _thumbnailView_AnnotationsUpdated(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _thumbnailView.AnnotationsUpdated
        Try
            RaiseEvent AnnotationsUpdated(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
#End Region
End Class
