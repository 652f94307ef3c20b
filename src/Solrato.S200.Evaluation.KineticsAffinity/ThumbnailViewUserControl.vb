Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports AxBchartLib
Imports System.Drawing
Imports Solrato.S200.Evaluation.Kinetics
Imports Solrato.Data.DataManagementBase.BChart5
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.S200.Evaluation.Shared

Public Class ThumbnailViewUserControl
    Inherits FlowLayoutSelectionItem
    ''' <summary>
    ''' Each time the context menu opens in Results mode, the previous handler is disposed and a new
    ''' one is built from the current selection.
    ''' </summary>
    Private Property AnnotationPopUpMenuHandler As AnnotationHandlerContextMenuStrip

#Region "Fields"
    ''' <summary>
    ''' Source of the fits, the filter, the arrange order and the annotations. UpdateView does
    ''' nothing while this is Nothing, and OnLoad reads it when it has to build the column list.
    ''' </summary>
    Private _kinData As IKineticData
    ''' <summary>
    ''' Chooses which thumbnail control CreateThumbnail builds. ViewType.None makes UpdateView
    ''' return at once. The constructor sets it to ThumbStandard.
    ''' </summary>
    Private _thumbType As Util.ViewType
    ''' <summary>
    ''' The thumbnail under the mouse when the context menu last opened, or Nothing. Export and View
    ''' Details act on it only while the panel still contains it, because UpdateView can replace
    ''' every control in between.
    ''' </summary>
    Private _menuThumbnail As Control
    ''' <summary>
    ''' Columns offered in the Arrange By submenu. If nothing assigns a list before OnLoad, OnLoad
    ''' builds one.
    ''' </summary>
    Private _cols As ColumnDefinitionList
    ''' <summary>
    ''' A fit requested as current while the panel had no controls. The next UpdateView takes it in
    ''' preference to the panel's index, clears it, and applies it after the thumbnails exist.
    ''' </summary>
    Private _pendingCurrentFit As ModelFit
    ''' <summary>
    ''' True only for the duration of UpdateView, so that the panel's index-change handlers neither
    ''' repaint frames nor raise events while controls are being replaced and the selection is
    ''' restored.
    ''' </summary>
    Private _ignoreEvents As Boolean = False

#End Region

#Region "Events"

    ''' <summary>
    ''' These events report fits and menu actions to the owner. This control changes fit status,
    ''' arrangement and check state only through KinData, or through the fits themselves when
    ''' restoring.
    ''' </summary>
    Public Event ThumbNailViewFitStatusChanged As EventHandler(Of ModelFitEventArgs)
    Public Event ThumbNailViewCurrentChanged As EventHandler(Of ModelFitEventArgs)
    Public Event ThumbNailViewSelectionChanged As EventHandler(Of ItemsChangedEventArgs)
    Public Event ThumbNailViewViewDetails As EventHandler(Of ModelFitEventArgs)
    Public Event ThumbNailViewRestoreExcludedThumbs As EventHandler
    Public Event ThumbNailViewNewArrangeOrder As EventHandler
    Public Event ThumbNailViewDisplaySettings As EventHandler
    Public Event ThumbNailViewExport As EventHandler
    Public Event ThumbNailViewManageAnnotations As EventHandler(Of ItemsChangedEventArgs)
    Public Event AnnotationsUpdated As EventHandler(Of ItemsChangedEventArgs)
#End Region

#Region "Constructor"

    ''' <summary>
    ''' The one context menu strip is set on this control and on the panel here, and CreateThumbnail
    ''' sets it on every thumbnail and their children. A right-click anywhere therefore opens it,
    ''' and ContextMenuStrip_Opening decides which items show.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler _contextMenuStrip.Opening, AddressOf ContextMenuStrip_Opening
        ContextMenuStrip = _contextMenuStrip
        _summaryFlowLayoutPanel.ContextMenuStrip = _contextMenuStrip
        _thumbType = Util.ViewType.ThumbStandard
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Passed to each thumbnail, to CurveThumbnailsCreator and to chart drawing. OnLoad sets up
    ''' columns and the arrange handler only when this is set.
    ''' </summary>
    Public Property Settings() As ThumbnailSettings

    ''' <summary>
    ''' MouseOver highlights the hovered thumbnail only. Click tracks current and selected indexes
    ''' and raises the current and selection events. Each panel handler exits when the mode does not
    ''' match.
    ''' </summary>
    Public Property SelectionMode() As ThumbnailSelectionMode = ThumbnailSelectionMode.MouseOver

    Public Property CurrentViewType() As Util.ViewType
        Get
            Return _thumbType
        End Get
        Set(ByVal value As Util.ViewType)
            _thumbType = value
        End Set
    End Property

    Public Property KinData() As IKineticData
        Get
            Return _kinData
        End Get
        Set(ByVal value As IKineticData)
            _kinData = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the panel's CurrentIndex back to the fit of the thumbnail at that position. An index of
    ''' -1 gives Nothing.
    ''' </summary>
    Public Property CurrentFit() As ModelFit
        Get
            With _summaryFlowLayoutPanel
                If .CurrentIndex >= 0 Then
                    Return CType(.Controls(.CurrentIndex), IThumbnail).Fit
                End If
                Return Nothing
            End With
        End Get
        Set(ByVal value As ModelFit)
            ' Any earlier pending request is discarded first. With thumbnails present, the index
            ' is the fit's position among the panel's fits, so a fit with no thumbnail gives
            ' IndexOf -1 and clears the current one. With an empty panel, the fit is kept for the
            ' next UpdateView.
            With _summaryFlowLayoutPanel
                _pendingCurrentFit = Nothing
                If value Is Nothing Then
                    .CurrentIndex = -1
                ElseIf .Controls.Count > 0 Then
                    .CurrentIndex = (From t As IThumbnail In .Controls.Cast(Of IThumbnail)() Select t.Fit).ToList().IndexOf(value)
                Else
                    _pendingCurrentFit = value
                End If
            End With
        End Set
    End Property

    ''' <summary>
    ''' Selected indexes are translated to fits in the order the panel holds them. This lets callers
    ''' and UpdateView keep a selection that survives index changes.
    ''' </summary>
    Public Property SelectedFits() As IEnumerable(Of ModelFit)
        Get
            With _summaryFlowLayoutPanel
                Return (From i As Integer In .SelectedIndexes Select CType(.Controls(i), IThumbnail).Fit).ToArray
            End With
        End Get

        Set(ByVal value As IEnumerable(Of ModelFit))
            ' Each given fit is looked up among the thumbnails' fits, and fits with no thumbnail
            ' (IndexOf -1) are dropped. For example, with thumbnails for A, B and C, setting {C,
            ' X, A} selects indexes 2 and 0 only.
            With _summaryFlowLayoutPanel
                Dim currentFits = (From t As IThumbnail In .Controls.Cast(Of IThumbnail)() Select t.Fit).ToList()
                .SelectedIndexes = New ObjectModel.ReadOnlyCollection(Of Integer)((From m As ModelFit In value Select currentFits.IndexOf(m)).Where(Function(idx) idx >= 0).ToList)
            End With
        End Set

    End Property

    Public Property Columns() As ColumnDefinitionList
        Get
            Return _cols
        End Get
        Set(ByVal value As ColumnDefinitionList)
            _cols = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the constructor of every thumbnail that CreateThumbnail builds.
    ''' </summary>
    Public Property DisplayStatusDefault() As StatusDisplayMode = StatusDisplayMode.Enabled

    ''' <summary>
    ''' Edit shows the status items (exclude, flag, accept, clear) in the context menu. Results adds
    ''' the annotation submenu instead.
    ''' </summary>
    Friend Property ViewMode As ScreeningViewMode = ScreeningViewMode.Results

#End Region

#Region "Methods"

    ''' <summary>
    ''' Brings the thumbnails in line with KinData. Without args, it removes the existing thumbnails
    ''' and creates one for every fit. With args, it regenerates curve images for args.Models and
    ''' refreshes the existing controls in place. In both paths, current and selection are restored
    ''' by fit rather than by index, then visibility and frame colours are recomputed.
    ''' </summary>
    Public Sub UpdateView(Optional ByVal args As ItemsChangedEventArgs = Nothing, Optional forceUpdateOfAll As Boolean = False)

        If Me._thumbType = Util.ViewType.None OrElse Me._kinData Is Nothing Then
            Exit Sub
        End If
        ' Layout is suspended and events are muted until the Finally block. Both are undone even
        ' if building thumbnails throws.
        _ignoreEvents = True
        Me._summaryFlowLayoutPanel.SuspendLayout()
        Try

            Dim modelFits = Me._kinData.FitsQuery()
            Dim isUpdatedCollectionProvided = args IsNot Nothing

            If isUpdatedCollectionProvided Then

                ' For a partial update, the curve images of the changed models are regenerated
                ' first. This call passes False as the last argument, whereas DoRefreshGraphs
                ' passes True.
                Dim thumbNailCreator = New CurveThumbnailsCreator
                thumbNailCreator.CreateThumbnails(Me.Settings, args.Models, False)
            End If

            ' A complete refresh happens when the caller forces it, or when a shared axis no
            ' longer matches the preferred range over all fits. In that case every fit's images
            ' are regenerated, because a common scale affects every thumbnail.
            Dim completeRefresh = (forceUpdateOfAll OrElse DetermineIfCompleteRefreshIsNeccessary(modelFits, Settings))

            ' Only a partial update (args given, no complete refresh) limits the work to
            ' args.Models. Otherwise all fits are processed.
            Dim modelFitsToUpdate = If(Not completeRefresh AndAlso isUpdatedCollectionProvided, args.Models, modelFits)

            Dim current As ModelFit = Nothing
            Dim previouslySelectedFits As ModelFit()
            Dim thumbnailControls As IEnumerable(Of Control)

            With Me._summaryFlowLayoutPanel

                ' A pending fit is taken first, because it was set only while the panel was empty
                ' and so has no index yet.
                If Me._pendingCurrentFit IsNot Nothing Then
                    current = Me._pendingCurrentFit
                    Me._pendingCurrentFit = Nothing
                ElseIf .CurrentIndex >= 0 Then
                    current = CType(.Controls(.CurrentIndex), IThumbnail).Fit
                End If

                ' The selection is captured as fits before any control is removed or replaced,
                ' since the indexes will no longer point at the same fits afterwards.
                previouslySelectedFits = (From i As Integer In .SelectedIndexes Select CType(.Controls(i), IThumbnail).Fit).ToArray

                ' Current thumbnails whose fit is still in the data. The control list is copied
                ' with ToList before filtering, so removing controls below does not disturb this
                ' sequence.
                thumbnailControls = .Controls.OfType(Of Control)().ToList().Cast(Of IThumbnail)().Where(Function(p) modelFits.Contains(p.Fit)).Cast(Of Control)()

                If Not isUpdatedCollectionProvided Then
                    ' In the full rebuild, old thumbnails are detached from the double-click
                    ' handler and disposed. Thumbnails whose fit has left the data are not in this
                    ' list, but Clear below drops them from the panel.
                    RemoveThumbnails(thumbnailControls.ToArray(), Me)
                End If

                If completeRefresh Then
                    DoRefreshGraphs(modelFits.ToArray(), Settings, .Controls)
                End If

                If Not isUpdatedCollectionProvided Then
                    ' One new control per fit, in the order FitsQuery returns. View types without
                    ' a thumbnail control yield Nothing and are filtered out.
                    Dim ctrls = (From p As ModelFit In modelFitsToUpdate Select CreateThumbnail(Me._thumbType, p, Me.Settings, Me._contextMenuStrip, Me, Me.DisplayStatusDefault)).Where(Function(p As Control) p IsNot Nothing).ToArray()

                    ' Clear, then AddRange, then Initialize, so the panel starts from the new set
                    ' of controls only.
                    Me._summaryFlowLayoutPanel.Clear()
                    Me._summaryFlowLayoutPanel.Controls.AddRange(ctrls)
                    Me._summaryFlowLayoutPanel.Initialize()
                Else
                    ' Partial path: the images for the affected models are regenerated. Each
                    ' surviving thumbnail then redraws, and its tooltip is rebuilt from its fit,
                    ' since the fit's tooltip text may have changed.
                    Dim curveThumbNailsCreator = New CurveThumbnailsCreator()
                    curveThumbNailsCreator.CreateThumbnails(Settings, modelFitsToUpdate.ToArray(), False)
                    For Each thumbnailControl As FlowLayoutSelectionItem In thumbnailControls
                        Dim thumbnail = CType(thumbnailControl, IThumbnail)
                        thumbnail.UpdateDataHasChanged()
                        If thumbnail.ShowTooltip Then
                            AddToolTips(thumbnailControl, thumbnailControl.ToolTip, Util.FitToTooltip(thumbnail.Fit))
                        End If
                    Next
                End If


                Me.SelectedFits = previouslySelectedFits  'Select all fits which were selected in the old selectionpanel (all "old" thumbnails may be deleted above)
                ' Current is reapplied only if there was one. If that fit no longer has a
                ' thumbnail, the setter leaves current cleared.
                If current IsNot Nothing Then
                    Me.CurrentFit = current
                End If

            End With

            ' Visibility is computed after the controls exist, and frames after the selection is
            ' restored, so the colours match the final indexes.
            UpdateThumbnailVisibility()
            UpdateThumbnailFrame()

        Finally
            Me._summaryFlowLayoutPanel.ResumeLayout()
            _ignoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Each control is removed from the panel by its position, then disposed. The double-click
    ''' handler is detached first, so the disposed control keeps no reference to the owner.
    ''' </summary>
    Private Shared Sub RemoveThumbnails(ByVal thumbNailsToRemove() As Control, ByVal owner As ThumbnailViewUserControl)
        For Each ctrl As Control In thumbNailsToRemove
            RemoveHandler ctrl.MouseDoubleClick, AddressOf owner.ThumbNailDoubleClick
            owner._summaryFlowLayoutPanel.Remove(owner._summaryFlowLayoutPanel.Controls.IndexOf(ctrl))
            ctrl.Dispose()
            ctrl = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Small and Standard both build ThumbnailStandard, in Small and Compact mode; Standard also
    ''' passes True. Extended builds ThumbnailExtendedStatusControl. Any other type returns Nothing,
    ''' which UpdateView filters out. Settings are assigned before Fit.
    ''' </summary>
    Private Shared Function CreateThumbnail(ByVal thumbType As Util.ViewType, ByVal fit As ModelFit, ByVal settings As ThumbnailSettings, ByVal menu As ContextMenuStrip, ByVal owner As ThumbnailViewUserControl, Optional displayStatus As StatusDisplayMode = StatusDisplayMode.Enabled) As Control
        Dim t As FlowLayoutSelectionItem
        Select Case thumbType
            Case Util.ViewType.ThumbSmall
                t = New ThumbnailStandard(owner, Mode.Small, displayStatus)
            Case Util.ViewType.ThumbStandard
                t = New ThumbnailStandard(owner, Mode.Compact, displayStatus, True)
            Case Util.ViewType.ThumbExtended
                t = New ThumbnailExtendedStatusControl(owner, displayStatus)
            Case Else
                Return Nothing

        End Select

        t.TabIndex = 1
        Dim thumbnail As IThumbnail = CType(t, IThumbnail)

        thumbnail.Settings = settings
        thumbnail.Fit = fit

        ' The Finally block makes the thumbnail redraw from its fit even if wiring the handler,
        ' tooltip or menu throws. The exception still reaches the caller.
        Try
            AddHandler t.MouseDoubleClick, AddressOf owner.ThumbNailDoubleClick
            If thumbnail.ShowTooltip Then
                AddToolTips(t, t.ToolTip, Util.FitToTooltip(fit))
            End If
            AddContextMenus(t, menu)
        Finally
            thumbnail.UpdateDataHasChanged()
        End Try


        Return t

    End Function

    ''' <summary>
    ''' Lays out fits checked for the kinetics summary four per report table row. Each row is one
    ''' metafile sized to the variable's content width and height. For example, with w=800 and
    ''' h=200, slots start at x 0, 200, 400 and 600, each 200 wide. A fifth fit starts a new row. If
    ''' no fit is checked, no row is added.
    ''' </summary>
    Public Sub PrintThumbnails(ByVal e As PrepareReportSectionEventArgs, variableName As String)

        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If

        If variableName Is Nothing Then
            Throw New ArgumentNullException("variableName")
        End If

        Dim w = e.GetColumnVariableProperty(variableName, VariableProperties.Pixel2ContentWidth)
        Dim h = e.GetColumnVariableProperty(variableName, VariableProperties.Pixel2ContentHeight)

        ' The screen device context serves as the reference for every metafile created below. It
        ' is released only after the loop.
        Dim g = Me.CreateGraphics()
        Dim hdc As IntPtr = g.GetHdc()

        Dim imgtmp As Metafile = Nothing
        Dim imgtmpg As Graphics = Nothing

        ' One chart is reused for every fit. DrawThumbnailToMetafile clears it before each draw.
        Dim chartWithData = New EmptyChart()
        Dim refChart As AxBchart = chartWithData.Chart

        Dim i = 0
        For j = 0 To _kinData.ModelFitCount - 1
            Dim fit As ModelFit = _kinData.ModelFitAtPos(j)
            If fit.IsCheckedInKineticsSummary Then
                If i = 0 Then
                    imgtmp = New Metafile(hdc, New Rectangle(0, 0, w, h), MetafileFrameUnit.Pixel)
                    imgtmpg = Graphics.FromImage(imgtmp)
                End If
                Using img = DrawThumbnailToMetafile(fit, hdc, refChart)
                    imgtmpg.DrawImage(img, New RectangleF((i * w) / 4, 0, w / 4, h))
                End Using
                i += 1
                ' Once the fourth slot is filled, the row's Graphics is disposed before the
                ' metafile is handed to the report row, and the counter restarts for the next row.
                If i = 4 Then
                    imgtmpg.Dispose()
                    e.TableRows.AddTableRow.SetColumnVariable(variableName, imgtmp)
                    i = 0
                End If
            End If
        Next
        ' A last row holding one to three fits is added here. Its remaining slots stay empty.
        If i > 0 Then
            imgtmpg.Dispose()
            e.TableRows.AddTableRow.SetColumnVariable(variableName, imgtmp)
        End If


        g.ReleaseHdc(hdc)
        g.Dispose()

    End Sub

    ''' <summary>
    ''' The submenu is rebuilt every time it opens; see ArrangeToolStripItem_Opening.
    ''' </summary>
    Friend Sub AddArrangeByHandler(ByVal menuItem As ToolStripDropDownItem)
        AddHandler menuItem.DropDownOpening, AddressOf Me.ArrangeToolStripItem_Opening
    End Sub

    ''' <summary>
    ''' Called by a thumbnail. Visibility is recomputed from each fit's check state and the filter
    ''' before the owner hears about the fit.
    ''' </summary>
    Friend Sub OnThumbNailViewExcludeThumb(ByVal fit As ModelFit)
        UpdateThumbnailVisibility()
        RaiseEvent ThumbNailViewFitStatusChanged(Me, New ModelFitEventArgs(fit))
    End Sub

    Friend Sub OnThumbNailViewManageAnnotation()
        RaiseEvent ThumbNailViewManageAnnotations(Me, New ItemsChangedEventArgs(Me.SelectedFits))
    End Sub


#End Region

    ''' <summary>
    ''' When Settings is set and no column list was assigned, one is built from KinData, so KinData
    ''' must already be set by load time.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If Me.Settings IsNot Nothing Then
            If Me._cols Is Nothing Then
                Me._cols = New ColumnDefinitionList(PredefinedColumnsType.Affinity, Me.KinData.ModelFits, Me.KinData.MarkerNames)
            End If

            Me.AddArrangeByHandler(Me.OrderByToolStripMenuItem)

        End If
    End Sub

    ''' <summary>
    ''' Loads the fit into the reused chart and applies the thumbnail scales. The chart is rendered
    ''' through CreateMetaFile into a bitmap at three times thumbnail size, and then
    ''' ThumbnailExtended draws itself, using that bitmap, into a new 300×360 metafile. The caller
    ''' owns and disposes the result.
    ''' </summary>
    Private Function DrawThumbnailToMetafile(ByVal fit As ModelFit, ByVal hdc As System.IntPtr, ByVal chartForReuse As AxBchart) As Metafile


        ChartClear(chartForReuse)
        fit.DisplayInGraph(chartForReuse, Settings)
        SetChartScales(Settings, fit, chartForReuse)

        Dim tempImage As Metafile = Nothing
        Dim returnImage As Metafile

        Try

            ' Create a metafile, this will be returned later.
            tempImage = New Metafile(hdc, New Rectangle(0, 0, 300, 360), MetafileFrameUnit.Pixel)

            ' For example, ThumbNailWidth 100 and ThumbNailHeight 120 give a 300×360 bitmap.
            Using bit As New Bitmap(3 * Settings.ThumbNailWidth, 3 * Settings.ThumbNailHeight)
                ' Now we draw on the bitmap.
                Using m = CreateMetaFile(chartForReuse, bit.Height, bit.Width)
                    Using g As Graphics = Graphics.FromImage(bit)
                        g.DrawImage(m, 0, 0, bit.Width, bit.Height)
                    End Using
                End Using

                Using ctrl = New ThumbnailExtended() With {.Settings = Settings, .Fit = fit}

                    Using g As Graphics = Graphics.FromImage(tempImage)
                        ctrl.DrawControl(g, False, bit)
                    End Using
                End Using
                ' Ownership passes to returnImage and tempImage is cleared, so the Finally block
                ' disposes the metafile only when an exception stopped the method before this
                ' point.
                returnImage = tempImage
                tempImage = Nothing
            End Using

            Return returnImage
        Finally
            ' Clean up.
            If tempImage IsNot Nothing Then
                tempImage.Dispose()
                tempImage = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Same test as in UpdateView, but it always covers every fit in the data.
    ''' </summary>
    Private Sub RefreshGraphsIfNecessary()
        If DetermineIfCompleteRefreshIsNeccessary(Me._kinData.ModelFits, Settings) Then
            DoRefreshGraphs(Me._kinData.ModelFits, Settings, Me._summaryFlowLayoutPanel.Controls)
        End If
    End Sub

    ''' <summary>
    ''' Shows the wait cursor while images for the given fits are regenerated (last argument True).
    ''' It then asks each thumbnail whose fit is in the list to redraw. The Finally block puts the
    ''' previous cursor back even on failure.
    ''' </summary>
    Private Shared Sub DoRefreshGraphs(ModelFits As ModelFit(), thumbnailSettings As ThumbnailSettings, controls As Control.ControlCollection)
        Dim currentCursor = System.Windows.Forms.Cursor.Current
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Dim curveThumbNailsCreator As New CurveThumbnailsCreator()
            curveThumbNailsCreator.CreateThumbnails(thumbnailSettings, ModelFits, True)

            Dim thumbnails = From p As IThumbnail In controls.OfType(Of IThumbnail)() Where p IsNot Nothing AndAlso ModelFits.Contains(p.Fit)
            For Each thumb In thumbnails
                thumb.UpdateDataHasChanged()
            Next
        Finally
            System.Windows.Forms.Cursor.Current = currentCursor
        End Try
    End Sub

    ''' <summary>
    ''' Looks at each plot type and axis whose scale mode is not Individual. It compares the largest
    ''' preferred range over fits of that type with the current shared scale. Any differing edge
    ''' returns True, and NaN edges are skipped. Example: shared sensorgram X with preferred 0..500
    ''' and current 0..400 differs on Right, so it returns True.
    ''' </summary>
    Private Shared Function DetermineIfCompleteRefreshIsNeccessary(modelFits As IEnumerable(Of ModelFit), thumbnailSettings As ThumbnailSettings) As Boolean
        Dim refreshNeeded As Boolean = False
        Dim maxPreferredScale = GetMaxPreferredScale(thumbnailSettings, (From m As ModelFit In modelFits Where m.ThumbnailPlotType = ThumbnailPlotType.Sensorgram).ToArray())
        Dim maxPreferredConcScale = GetMaxPreferredScale(thumbnailSettings, (From m As ModelFit In modelFits Where m.ThumbnailPlotType = ThumbnailPlotType.RespVsConc).ToArray())
        Dim sensoCurScale As RectangleF = thumbnailSettings.SensorgramScale.CurrentScales
        Dim rvcCurScale As RectangleF = thumbnailSettings.RespVsConcScale.CurrentScales
        If thumbnailSettings.RespVsConcScale.XScaleMode <> ThumbnailScaleMode.Individual Then
            If (Not Double.IsNaN(maxPreferredConcScale.Left) AndAlso maxPreferredConcScale.Left <> rvcCurScale.Left) _
                OrElse (Not Double.IsNaN(maxPreferredConcScale.Right) AndAlso maxPreferredConcScale.Right <> rvcCurScale.Right) Then
                refreshNeeded = True
            End If
        End If
        If thumbnailSettings.SensorgramScale.XScaleMode <> ThumbnailScaleMode.Individual Then
            If (Not Double.IsNaN(maxPreferredScale.Left) AndAlso maxPreferredScale.Left <> sensoCurScale.Left) _
               OrElse (Not Double.IsNaN(maxPreferredScale.Right) AndAlso maxPreferredScale.Right <> sensoCurScale.Right) Then
                refreshNeeded = True
            End If
        End If
        If thumbnailSettings.RespVsConcScale.YScaleMode <> ThumbnailScaleMode.Individual Then
            If (Not Double.IsNaN(maxPreferredConcScale.Top) AndAlso maxPreferredConcScale.Top <> rvcCurScale.Top) _
               OrElse (Not Double.IsNaN(maxPreferredConcScale.Bottom) AndAlso maxPreferredConcScale.Bottom <> rvcCurScale.Bottom) Then
                refreshNeeded = True
            End If
        End If
        If thumbnailSettings.SensorgramScale.YScaleMode <> ThumbnailScaleMode.Individual Then
            If (Not Double.IsNaN(maxPreferredScale.Top) AndAlso maxPreferredScale.Top <> sensoCurScale.Top) _
               OrElse (Not Double.IsNaN(maxPreferredScale.Bottom) AndAlso maxPreferredScale.Bottom <> sensoCurScale.Bottom) Then
                refreshNeeded = True
            End If
        End If
        Return refreshNeeded
    End Function

    ''' <summary>
    ''' Recursive, so the same text shows whichever child the mouse is over. Children are handled
    ''' before the control itself.
    ''' </summary>
    Private Shared Sub AddToolTips(ByVal ctrl As Control, ByVal tip As ToolTip, ByVal tipStr As String)
        For Each con As Control In ctrl.Controls
            AddToolTips(con, tip, tipStr)
        Next
        tip.SetToolTip(ctrl, tipStr)
    End Sub

    ''' <summary>
    ''' Sets the shared menu on every nested child too, so a right-click on any part of a thumbnail
    ''' opens this control's menu.
    ''' </summary>
    Private Shared Sub AddContextMenus(ByVal ctrl As Control, ByVal menu As ContextMenuStrip)
        For Each con As Control In ctrl.Controls
            AddContextMenus(con, menu)
        Next
        ctrl.ContextMenuStrip = menu
    End Sub

    ''' <summary>
    ''' In MouseOver mode only the hovered thumbnail is CornflowerBlue. In Click mode the current
    ''' one is Blue, and other selected ones are CornflowerBlue. Current is tested before selected,
    ''' so a thumbnail that is both shows Blue. All others take this control's BackColor.
    ''' </summary>
    Private Sub UpdateThumbnailFrame()
        With Me._summaryFlowLayoutPanel
            For i = 0 To .Controls.Count - 1
                Dim cont = CType(.Controls(i), FlowLayoutSelectionItem)

                If i = .HoverIndex AndAlso SelectionMode = ThumbnailSelectionMode.MouseOver Then
                    cont.BackColor = System.Drawing.Color.CornflowerBlue
                ElseIf i = .CurrentIndex AndAlso SelectionMode = ThumbnailSelectionMode.Click Then
                    cont.BackColor = System.Drawing.Color.Blue
                ElseIf .SelectedIndexes.Contains(i) AndAlso SelectionMode = ThumbnailSelectionMode.Click Then
                    cont.BackColor = System.Drawing.Color.CornflowerBlue
                Else
                    cont.BackColor = Me.BackColor
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' A thumbnail shows only when its fit is checked for the kinetics summary and, if a filter
    ''' exists, the filter accepts it. The copy commands skip hidden thumbnails.
    ''' </summary>
    Private Sub UpdateThumbnailVisibility()
        For Each cont As Control In Me._summaryFlowLayoutPanel.Controls
            Dim fit = CType(cont, IThumbnail).Fit
            cont.Visible = fit.IsCheckedInKineticsSummary AndAlso (KinData.Filter Is Nothing OrElse KinData.Filter.IsVisible(fit))
        Next
    End Sub

    ''' <summary>
    ''' KinData applies the status to its own selection and returns the fits it changed. Only when
    ''' something changed is the view rebuilt and the events raised. The current fit is read before
    ''' UpdateView.
    ''' </summary>
    Private Sub ChangeStatusOfSelection(ByVal sender As System.Object, ByVal e As System.EventArgs, newStatus As FitStatus)
        Dim changedFits = Me.KinData.ChangeSelectionsStatus(newStatus)
        If changedFits.Any Then

            Dim currentModelFit = KinData.Current
            UpdateView()
            RaiseEvent ThumbNailViewRestoreExcludedThumbs(Me, New EventArgs())
            RaiseEvent ThumbNailViewFitStatusChanged(Me, New ModelFitEventArgs(currentModelFit))
        End If
    End Sub

    ''' <summary>
    ''' Redraws the chart of each visible thumbnail into a grid on one metafile and puts it on the
    ''' clipboard. Column count is this control's width divided by the first thumbnail's width plus
    ''' the X gap. Cell positions use the Settings sizes. Example: width 1000, thumbnail 200 and gap
    ''' 10 give 4 columns, and 6 thumbnails give (6+3)\4 = 2 rows.
    ''' </summary>
    Private Sub CopyGraphs(ByVal controls As IEnumerable(Of Control))

        Dim g As System.Drawing.Graphics = Me.CreateGraphics

        Dim hdc As IntPtr = g.GetHdc()

        '(1) Find all thumbnails
        Dim thumbCount = 0
        Dim thumbWidth = -1
        For Each ctrl As Control In From c As Control In controls Where c.Visible
            If TypeOf ctrl Is IThumbnail Then
                If thumbWidth = -1 Then
                    thumbWidth = ctrl.Width
                End If
                thumbCount += 1
            End If
        Next
        ' With no visible thumbnail the device context is released and the clipboard is left
        ' unchanged.
        If thumbCount = 0 Then
            g.ReleaseHdc(hdc)
            g.Dispose()
            Exit Sub
        End If

        '(2) Generate new metafile
        Dim columnCount As Integer = Me.Width \ (thumbWidth + CurveThumbnailsCreator.ThumbnailXOffset)
        If columnCount = 0 Then
            columnCount = 1
        End If
        Dim rowCount As Integer = (thumbCount + columnCount - 1) \ columnCount
        ' Rows are computed before this cap, which narrows the picture when there are fewer
        ' thumbnails than fit in a row. For example, 2 thumbnails with 4 columns give 1 row, 2
        ' cells wide.
        If columnCount > thumbCount Then
            columnCount = thumbCount
        End If

        Dim metafile As New Metafile(hdc, New Rectangle(0, 0, columnCount * (Me.Settings.ThumbNailWidth + CurveThumbnailsCreator.ThumbnailXOffset) - CurveThumbnailsCreator.ThumbnailXOffset, rowCount * (Me.Settings.ThumbNailHeight + CurveThumbnailsCreator.ThumbnailYOffset) - CurveThumbnailsCreator.ThumbnailYOffset), System.Drawing.Imaging.MetafileFrameUnit.Pixel)
        Dim metaG As Graphics = Graphics.FromImage(metafile)
        Dim metaHdc As IntPtr = metaG.GetHdc

        Dim chartWithData = New EmptyChart()
        Dim refChart As AxBchart = chartWithData.Chart
        Dim i = 0
        For Each ctrl As Control In From c As Control In controls Where c.Visible
            If TypeOf ctrl Is IThumbnail Then
                Dim thumb As IThumbnail = CType(ctrl, IThumbnail)

                Dim fit As ModelFit = thumb.Fit

                ChartClear(refChart)
                fit.DisplayInGraph(refChart, Settings)
                SetChartScales(Settings, fit, refChart)

                ' Row-major placement: with 4 columns, i=5 lands in column 1 of row 1.
                Dim x = (i Mod columnCount) * (Me.Settings.ThumbNailWidth + CurveThumbnailsCreator.ThumbnailXOffset)
                Dim y = (i \ columnCount) * (Me.Settings.ThumbNailHeight + CurveThumbnailsCreator.ThumbnailYOffset)
                mycChartDraw(metaHdc, refChart.lChart, x, y, Me.Settings.ThumbNailWidth, Me.Settings.ThumbNailHeight)

                i += 1

            End If
        Next
        ' The metafile's Graphics is disposed before the clipboard call, which ends recording so
        ' that the drawn content is in the metafile.
        g.ReleaseHdc(hdc)
        g.Dispose()
        metaG.ReleaseHdc(metaHdc)
        metaG.Dispose()
        ClipboardMetafileHelper.PutEnhMetafileOnClipboard(Me.Handle, metafile)

    End Sub

    ''' <summary>
    ''' Same grid as CopyGraphs, but the controls themselves are captured with DrawToBitmap. Cells
    ''' are sized from the first visible thumbnail's width and height rather than from Settings.
    ''' </summary>
    Private Sub CopyThumbnails(ByVal controls As IEnumerable(Of Control))


        '(1) Find all thumbnails
        Dim thumbCount = 0
        Dim thumbWidth = -1
        Dim thumbHeight = -1
        For Each ctrl As Control In From c As Control In controls Where c.Visible
            If TypeOf ctrl Is IThumbnail Then
                If thumbWidth = -1 Then
                    thumbWidth = ctrl.Width
                End If
                If thumbHeight = -1 Then
                    thumbHeight = ctrl.Height
                End If
                thumbCount += 1
            End If
        Next
        If thumbCount = 0 Then
            Exit Sub
        End If

        '(2) Generate new bitmap
        Dim columnCount As Integer = Me.Width \ (thumbWidth + CurveThumbnailsCreator.ThumbnailXOffset)
        If columnCount = 0 Then
            columnCount = 1
        End If
        Dim rowCount As Integer = (thumbCount + columnCount - 1) \ columnCount
        If columnCount > thumbCount Then
            columnCount = thumbCount
        End If

        Dim bmp As New Bitmap(columnCount * (thumbWidth + CurveThumbnailsCreator.ThumbnailXOffset) - CurveThumbnailsCreator.ThumbnailXOffset, rowCount * (thumbHeight + CurveThumbnailsCreator.ThumbnailYOffset) - CurveThumbnailsCreator.ThumbnailYOffset)

        Dim grp As System.Drawing.Graphics = Graphics.FromImage(bmp)
        ' The whole bitmap is filled white first, so the gaps between cells are not transparent on
        ' the clipboard.
        Dim brush As SolidBrush = New System.Drawing.SolidBrush(Drawing.Color.White)
        grp.FillRectangle(brush, 0, 0, columnCount * (thumbWidth + CurveThumbnailsCreator.ThumbnailXOffset) - CurveThumbnailsCreator.ThumbnailXOffset, rowCount * (thumbHeight + CurveThumbnailsCreator.ThumbnailYOffset) - CurveThumbnailsCreator.ThumbnailYOffset)
        brush.Dispose()

        Dim i = 0
        For Each ctrl As Control In From c As Control In controls Where c.Visible
            If TypeOf ctrl Is IThumbnail Then
                Dim x = (i Mod columnCount) * (thumbWidth + CurveThumbnailsCreator.ThumbnailXOffset)
                Dim y = (i \ columnCount) * (thumbHeight + CurveThumbnailsCreator.ThumbnailYOffset)

                ctrl.DrawToBitmap(bmp, New Rectangle(x, y, thumbWidth, thumbHeight))

                i += 1

            End If
        Next
        Clipboard.SetImage(bmp)
        grp.Dispose()

    End Sub

#Region "ContextMenu"

    ''' <summary>
    ''' Finds the visible thumbnail under the mouse. Over a thumbnail, the per-thumbnail items show,
    ''' with the status items only in Edit mode. Elsewhere they are hidden and _menuThumbnail is
    ''' cleared. The restore item, the annotation submenu and the trailing separator are then
    ''' settled. Errors go to the exception dialog.
    ''' </summary>
    Private Sub ContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Try

            Dim thumbnail As Control = Me._summaryFlowLayoutPanel.GetChildAtPoint(Me._summaryFlowLayoutPanel.PointToClient(MousePosition), GetChildAtPointSkip.Invisible)
            If TypeOf thumbnail Is IThumbnail Then
                Dim isEditMode = Me.ViewMode = ScreeningViewMode.Edit
                Me.ExcludeToolStripMenuItem.Visible = isEditMode
                Me.ExportCurvesToolStripMenuItem.Visible = True
                Me.CopyGraphToolStripMenuItem.Visible = True
                Me.CopyThumbnailToolStripMenuItem.Visible = True
                Me.ViewDetailsToolStripMenuItem.Visible = True
                Me.FlagSelectionToolStripMenuItem.Visible = isEditMode
                Me.AcceptSelectionToolStripMenuItem.Visible = isEditMode
                Me.ClearStatusOfSelectionToolStripMenuItem.Visible = isEditMode
                Me._separator2.Visible = isEditMode
                Me._separator3.Visible = isEditMode
                Me._menuThumbnail = thumbnail

                Dim thumbnailIndex = Me._summaryFlowLayoutPanel.Controls.IndexOf(thumbnail)
                ' Right-clicking an unselected thumbnail makes it current and the only selection.
                ' Right-clicking inside an existing selection keeps it, so the actions apply to
                ' every selected fit.
                If Not Me._summaryFlowLayoutPanel.SelectedIndexes.Contains(thumbnailIndex) Then
                    Me._summaryFlowLayoutPanel.CurrentIndex = thumbnailIndex
                    Me._summaryFlowLayoutPanel.SelectedIndexes = New ObjectModel.ReadOnlyCollection(Of Integer)(New List(Of Integer) From {thumbnailIndex})
                End If
                UpdateThumbnailFrame()

            Else
                Me.ExcludeToolStripMenuItem.Visible = False
                Me.ExportCurvesToolStripMenuItem.Visible = False
                Me.CopyGraphToolStripMenuItem.Visible = False
                Me.CopyThumbnailToolStripMenuItem.Visible = False
                Me.ViewDetailsToolStripMenuItem.Visible = False
                Me.FlagSelectionToolStripMenuItem.Visible = False
                Me.AcceptSelectionToolStripMenuItem.Visible = False
                Me.ClearStatusOfSelectionToolStripMenuItem.Visible = False
                Me._separator2.Visible = False
                Me._separator3.Visible = False


                Me._menuThumbnail = Nothing
            End If

            ' Restore shows only when some fit is excluded or unchecked and at least one fit has
            ' IsKineticsSummary set.
            If Me._kinData.HasExcludedOrUncheckedFits Then
                If Me._kinData.ModelFits.Any(Function(m) m.IsKineticsSummary) Then
                    Me.RestoreExcludedThumbnailsToolStripMenuItem.Visible = True
                Else
                    Me.RestoreExcludedThumbnailsToolStripMenuItem.Visible = False
                End If
            Else
                Me.RestoreExcludedThumbnailsToolStripMenuItem.Visible = False
            End If

            If Me.ViewMode = ScreeningViewMode.Results Then
                If Me.AnnotationPopUpMenuHandler IsNot Nothing Then
                    Me.AnnotationPopUpMenuHandler.Dispose()
                    Me.AnnotationPopUpMenuHandler = Nothing
                End If
                ' Collects the annotation mapping of each selected fit, so the submenu can reflect
                ' what the selection already carries.
                Dim assignedAnnotations As New List(Of Dictionary(Of Annotation, Comment))
                For Each fit In Me.SelectedFits
                    assignedAnnotations.Add(fit.AnnotationMapping)
                Next
                Me.AnnotationPopUpMenuHandler = New AnnotationHandlerContextMenuStrip(Me._contextMenuStrip,
                                                                                      KinData.Annotations,
                                                                                      assignedAnnotations)
                Me.AnnotationPopUpMenuHandler.AddAnnotationMenu()
                AddHandler Me.AnnotationPopUpMenuHandler.OnAnnotationSelected, AddressOf Me.OnAnnotationSelected
            End If
            ' This overrides the visibility set above for _separator2. It stays visible unless it
            ' would be the last available item in the menu.
            Me._separator2.Visible = True
            If Me._contextMenuStrip.Items.OfType(Of ToolStripItem).Last(Function(t) t.Available) Is Me._separator2 Then
                Me._separator2.Visible = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the current selection to the owner after an annotation item is chosen.
    ''' </summary>
    Private Sub OnAnnotationSelected(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            RaiseEvent AnnotationsUpdated(Me, New ItemsChangedEventArgs(Me.SelectedFits))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

#End Region

#Region "SummaryContextMenu"

    ''' <summary>
    ''' Rebuilds the Arrange By submenu on each opening. Old items are removed and disposed from the
    ''' end, so the remaining indexes stay valid.
    ''' </summary>
    Private Sub ArrangeToolStripItem_Opening(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim menu = CType(sender, ToolStripDropDownItem)
            'For thumb view the menu is recreated here
            For i = menu.DropDownItems.Count - 1 To 0 Step -1
                Dim m = menu.DropDownItems(i)
                menu.DropDownItems.RemoveAt(i)
                m.Dispose()
            Next i

            ' If no fit has results, only General and Annotation columns are offered.
            Dim thumbnailAvailable = Me.KinData.ModelFits.Any(Function(m) m.HasResults)
            For Each col In Me._cols.GetVisibleColumns()
                If thumbnailAvailable OrElse (col.ColumnType = ColumnType.General OrElse col.ColumnType = ColumnType.Annotation) Then
                    menu.DropDownItems.Add(col.NameAndUnit, Nothing, AddressOf Me.ArrangeMenuClick)
                End If
            Next
            Dim arrangeColumn As ColumnDefinition = Nothing
            Dim ascending As Boolean
            Me._kinData.GetCurrentArrange(arrangeColumn, ascending, Nothing, Nothing)
            If arrangeColumn Is Nothing Then
                Exit Sub
            End If
            ' The active column is found by its menu text. If it is not among the offered items,
            ' no direction items are added and nothing is checked.
            Dim selectedItem = (From m As System.Windows.Forms.ToolStripMenuItem In menu.DropDownItems.OfType(Of System.Windows.Forms.ToolStripMenuItem)() Where m.Text = arrangeColumn.NameAndUnit).FirstOrDefault()
            If selectedItem Is Nothing Then
                Exit Sub
            End If

            menu.DropDownItems.Add("-")


            Dim asc = New System.Windows.Forms.ToolStripMenuItem("Ascending")
            Dim desc = New System.Windows.Forms.ToolStripMenuItem("Descending")
            AddHandler asc.Click, AddressOf Me.AscendingDescendingMenuClick
            AddHandler desc.Click, AddressOf Me.AscendingDescendingMenuClick

            If ascending Then
                asc.Checked = True
            Else
                desc.Checked = True
            End If

            menu.DropDownItems.Add(asc)
            menu.DropDownItems.Add(desc)

            selectedItem.Checked = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub RestoreExcludedThumbnailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreExcludedThumbnailsToolStripMenuItem.Click
        Try
            For Each fit As ModelFit In Me._kinData.ModelFits
                fit.IsCheckedInKineticsSummary = True
            Next
            UpdateView()
            RaiseEvent ThumbNailViewRestoreExcludedThumbs(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub ThumbNailDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            Dim ctrl As IThumbnail = CType(sender, IThumbnail)
            RaiseEvent ThumbNailViewViewDetails(Me, New ModelFitEventArgs(ctrl.Fit))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the visible column whose NameAndUnit exactly matches the clicked text. Single throws
    ''' if none or several match, and the handler shows that error. Clicking the column that is
    ''' already active passes Nothing to Arrange instead of the column.
    ''' </summary>
    Private Sub ArrangeMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Dim clickedItemName = CType(sender, ToolStripItem).Text
            Dim column = (From c In Me._cols.GetVisibleColumns() Where String.Equals(c.NameAndUnit, clickedItemName, StringComparison.Ordinal)).Single()
            Dim currentColumn As ColumnDefinition = Nothing
            Dim asc As Boolean
            Me._kinData.GetCurrentArrange(currentColumn, asc, Nothing, Nothing)
            If currentColumn Is column Then
                column = Nothing
            End If
            Me._kinData.Arrange(column)
            UpdateView()
            RaiseEvent ThumbNailViewNewArrangeOrder(Me, New EventArgs())

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the current arrange column and passes it back to Arrange, then rebuilds the view and
    ''' reports the new order.
    ''' </summary>
    Private Sub AscendingDescendingMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim column As ColumnDefinition = Nothing
            Me._kinData.GetCurrentArrange(column, Nothing, Nothing, Nothing)
            Me._kinData.Arrange(column)
            UpdateView()
            RaiseEvent ThumbNailViewNewArrangeOrder(Me, New EventArgs)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

#End Region

#Region "ContextMenu"

    ''' <summary>
    ''' Copies the charts of the selected thumbnails, in the order of SelectedIndexes.
    ''' </summary>
    Private Sub CopyGraphToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyGraphToolStripMenuItem.Click
        Try
            CopyGraphs(From i As Integer In Me._summaryFlowLayoutPanel.SelectedIndexes Select Me._summaryFlowLayoutPanel.Controls(i))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes every control; CopyGraphs then skips the hidden ones.
    ''' </summary>
    Private Sub CopyAllGraphsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyAllGraphsToolStripMenuItem.Click
        Try
            CopyGraphs(Me._summaryFlowLayoutPanel.Controls.OfType(Of Control)())
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Acts only on the right-clicked thumbnail, and only while the panel still holds it. A new
    ''' chart is loaded with the fit, and it is passed with the chosen file name to cChartSaveCrvs.
    ''' </summary>
    Private Sub ExportCurvesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportCurvesToolStripMenuItem.Click
        Try

            If Me._menuThumbnail IsNot Nothing AndAlso Me._summaryFlowLayoutPanel.Controls.Contains(Me._menuThumbnail) Then
                Dim thumbnail As IThumbnail = CType(Me._menuThumbnail, IThumbnail)
                Dim fit As ModelFit = thumbnail.Fit

                Using dialog As New SaveFileDialog()
                    dialog.Filter = "Text file (*.txt)|*.txt|All files (*.*)|*.*"
                    dialog.DefaultExt = "txt"
                    If dialog.ShowDialog() = DialogResult.OK Then
                        Dim chartWithData = New EmptyChart()
                        Dim refChart As AxBchart = chartWithData.Chart
                        fit.DisplayInGraph(refChart, Settings)
                        cChartSaveCrvs(refChart.lChart, dialog.FileName)
                    End If
                End Using

            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub ExportAllGraphsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportAllGraphsToolStripMenuItem.Click
        Try
            RaiseEvent ThumbNailViewExport(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies images of the selected thumbnails, in the order of SelectedIndexes.
    ''' </summary>
    Private Sub CopyThumbnailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyThumbnailToolStripMenuItem.Click
        Try
            CopyThumbnails(From i As Integer In Me._summaryFlowLayoutPanel.SelectedIndexes Select Me._summaryFlowLayoutPanel.Controls(i))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes every control; CopyThumbnails then skips the hidden ones.
    ''' </summary>
    Private Sub CopyAllThumbnailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyAllThumbnailsToolStripMenuItem.Click
        Try
            CopyThumbnails(Me._summaryFlowLayoutPanel.Controls.OfType(Of Control)())
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same guard as export: the right-clicked thumbnail must still be in the panel.
    ''' </summary>
    Private Sub ViewDetailsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewDetailsToolStripMenuItem.Click
        Try

            If Me._menuThumbnail IsNot Nothing AndAlso Me._summaryFlowLayoutPanel.Controls.Contains(Me._menuThumbnail) Then
                Dim thumbnail As IThumbnail = CType(Me._menuThumbnail, IThumbnail)
                Dim fit As ModelFit = thumbnail.Fit
                RaiseEvent ThumbNailViewViewDetails(Me, New ModelFitEventArgs(fit))
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _displaySettingsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _displaySettingsMenuItem.Click
        Try
            RaiseEvent ThumbNailViewDisplaySettings(Me, New EventArgs())
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ignored during UpdateView and outside Click mode. The frames are repainted, and an event is
    ''' raised only for a real index, so clearing the current thumbnail raises nothing.
    ''' </summary>
    Private Sub _summaryFlowLayoutPanel_CurrentIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _summaryFlowLayoutPanel.CurrentIndexChanged
        Try

            If _ignoreEvents Then
                Exit Sub
            End If

            If SelectionMode <> ThumbnailSelectionMode.Click Then
                Exit Sub
            End If
            UpdateThumbnailFrame()

            With Me._summaryFlowLayoutPanel
                If .CurrentIndex < 0 Then
                    Exit Sub
                End If

                Dim curr = CType(.Controls(.CurrentIndex), IThumbnail)
                RaiseEvent ThumbNailViewCurrentChanged(Me, New ModelFitEventArgs(curr.Fit))
            End With
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hover only changes frame colours, and only in MouseOver mode.
    ''' </summary>
    Private Sub _summaryFlowLayoutPanel_HoverIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _summaryFlowLayoutPanel.HoverIndexChanged
        Try
            If _ignoreEvents Then
                Exit Sub
            End If

            If SelectionMode <> ThumbnailSelectionMode.MouseOver Then
                Exit Sub
            End If
            UpdateThumbnailFrame()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Ignored during UpdateView and outside Click mode. An empty selection repaints frames but
    ''' raises nothing. Otherwise the selected fits are sent in index order.
    ''' </summary>
    Private Sub _summaryFlowLayoutPanel_SelectedIndicesChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _summaryFlowLayoutPanel.SelectedIndexesChanged
        Try

            If _ignoreEvents Then
                Exit Sub
            End If

            If SelectionMode <> ThumbnailSelectionMode.Click Then
                Exit Sub
            End If

            UpdateThumbnailFrame()


            With Me._summaryFlowLayoutPanel
                If .SelectedIndexes.Count = 0 Then
                    Exit Sub
                End If

                Dim fits = (From i As Integer In .SelectedIndexes Select CType(.Controls(i), IThumbnail).Fit).ToArray()
                RaiseEvent ThumbNailViewSelectionChanged(Me, New ItemsChangedEventArgs(fits))
            End With

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Four menu items share this handler. The sender decides the status: Exclude maps to Rejected,
    ''' then Cleared, Flagged and Accepted for the other three.
    ''' </summary>
    Private Sub ClearStatusOfSelectionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) _
Handles ExcludeToolStripMenuItem.Click, ClearStatusOfSelectionToolStripMenuItem.Click, FlagSelectionToolStripMenuItem.Click, _
    AcceptSelectionToolStripMenuItem.Click
        Try
            Dim newStatus As FitStatus
            If sender Is Me.ExcludeToolStripMenuItem Then
                newStatus = FitStatus.Rejected
            End If
            If sender Is Me.ClearStatusOfSelectionToolStripMenuItem Then
                newStatus = FitStatus.Cleared
            End If

            If sender Is Me.FlagSelectionToolStripMenuItem Then
                newStatus = FitStatus.Flagged
            End If
            If sender Is Me.AcceptSelectionToolStripMenuItem Then
                newStatus = FitStatus.Accepted
            End If

            ChangeStatusOfSelection(sender, e, newStatus)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

#Region "IThumbnailView Members"

    Public Sub KineticDataUpdated(ByVal appendedData As Boolean)
    End Sub

#End Region
End Class
