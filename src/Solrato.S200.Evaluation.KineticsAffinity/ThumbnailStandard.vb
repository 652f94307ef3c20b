' Displays one model fit as a selectable thumbnail: a chart bitmap, sample, ligand and model
' labels, kinetic parameter labels and a status toolbar. Assigning Fit, or calling
' UpdateDataHasChanged, runs UpdateData, which fills the texts, picks the bitmap for the current
' Mode and lays out the controls with ArrangeControl. It then syncs the status toolbar through
' UpdateFitStatusInGuiAccordingToFit. Choosing a status from the menu applies it to the fit,
' refreshes the toolbar from the fit and notifies the hosting ThumbnailViewUserControl. Settings
' must be assigned before a non-null Fit, because layout sizes come from it.
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.ExceptionManagement

Public Class ThumbnailStandard
    Inherits FlowLayoutSelectionItem
    Implements IThumbnail

    ''' <summary>
    ''' Backing field read by UpdateData and UpdateParameterPresentation; Nothing means an empty
    ''' thumbnail.
    ''' </summary>
    Private _fit As ModelFit = Nothing
    Public Property Fit As ModelFit Implements IThumbnail.Fit
        Get
            Return _fit
        End Get
        Set(value As ModelFit)
            _fit = value
            ' Every assignment re-renders the control, even when the same fit is assigned again.
            UpdateData()
        End Set
    End Property

    Public ReadOnly Property ShowTooltip As Boolean Implements IThumbnail.ShowTooltip
        Get
            ' Tooltips are offered only in the Compact and Small modes, where the labels are
            ' hidden.
            If Me.Mode = Mode.Standard Then
                Return False
            End If
            Return True
        End Get
    End Property


    ''' <summary>Property to display Sample in Diagram</summary>
    Private Property DisplaySampleInfo As Boolean = False

    ''' <summary>Property to display Status in Diagram</summary>
    Public Property DisplayStatus As StatusDisplayMode = StatusDisplayMode.Enabled

    ''' <summary>
    ''' Supplies the base thumbnail size and the scale factors for Small and Compact; UpdateData
    ''' throws if it is Nothing while a fit is set.
    ''' </summary>
    Public Property Settings As ThumbnailSettings Implements IThumbnail.Settings

    ''' <summary>
    ''' Object hosting this ThumbnailControl
    ''' </summary>
    Private Property ThumbnailViewUserControl As ThumbnailViewUserControl

    ''' <summary>
    ''' Property to hold the display mode
    ''' </summary>
    ''' <value>One of MODE.STANDARD; MODE.COMPACT or MODE.SMALL</value>
    Private Property Mode As Mode

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _statusMenuStrip.AutoSize = False
        ' Keeps the status drop-down menu at a fixed width instead of sizing it to its items.
        _statusMenuStrip.Width = 27

        ' Shows the Cleared image on the status button at start; with no fit and no host yet,
        ' nothing is changed or notified.
        Me.ToolStripMenuItem_Click(ClearedToolStripMenuItem, Nothing)

        Mode = Mode.Standard
        DisplayStatus = StatusDisplayMode.Enabled
        DisplaySampleInfo = False
    End Sub

    Public Sub New(ByVal thumbnailViewUserControl As ThumbnailViewUserControl, Optional ByVal mode As Mode = Mode.Standard, Optional ByVal displayStatus As StatusDisplayMode = StatusDisplayMode.Enabled, Optional ByVal displaySampleInfo As Boolean = False)
        ' The default constructor runs first, so its initial status click happens before the host
        ' is stored and is never reported to it.
        Me.New 'call to default constructor
        Me.ThumbnailViewUserControl = thumbnailViewUserControl
        Me.Mode = mode
        Me.DisplayStatus = displayStatus
        Me.DisplaySampleInfo = displaySampleInfo
    End Sub

    ''' <summary>
    ''' Order matters: the parameter labels are made visible before ArrangeControl runs, so the
    ''' Compact and Small layouts can hide them again.
    ''' </summary>
    Private Sub UpdateData()

        ' A cleared fit empties all texts and the image and hides the parameters, but leaves the
        ' status toolbar as it was.
        If _fit Is Nothing Then
            Me._ligandValueLabel.Text = Nothing
            Me._sampleValueLabel.Text = Nothing
            Me._chartPictureBox.Image = Nothing
            Me._modelLabel.Text = Nothing
            Me.HideAllParameterPresentation()
            Return
        End If

        Dim modelFit As ModelFit = _fit
        ' Checked only for a non-null fit, because an empty thumbnail needs no sizes.
        If Me.Settings Is Nothing Then
            Throw New InvalidOperationException("Settings has not been assigned.")
        End If

        ' Texts are set before visibility; both depend on the fit's model type.
        Me.UpdateParameterPresentation(modelFit.ParameterType)
        Me.ShowParameterPresentation(modelFit.ParameterType)

        Me.ArrangeControl(Me.Mode, Me.DisplaySampleInfo)

        ' Only one of these three lines matches, so the bitmap is chosen by the display mode.
        If Me.Mode = Mode.Small Then Me._chartPictureBox.Image = modelFit.Bitmaps.Create(ThumbnailBitmapType.SmallStandard)
        If Me.Mode = Mode.Compact Then Me._chartPictureBox.Image = modelFit.Bitmaps.Create(ThumbnailBitmapType.CompactStandard)
        If Me.Mode = Mode.Standard Then Me._chartPictureBox.Image = modelFit.Bitmaps.Create(ThumbnailBitmapType.Standard)


        ArrangeControl(Me.Mode, Me.DisplaySampleInfo)

        '' Show Information
        Me._ligandValueLabel.Text = modelFit.Ligand
        Me._sampleValueLabel.Text = modelFit.Sample
        Me._modelLabel.Text = modelFit.Model

        '' Special situation where there is no space in design and thus the ligand information is added to the sample label
        If Me.Mode = Mode.Compact Then
            ' Compact mode hides the ligand label, so the ligand is appended: sample "S1" and
            ' ligand "L1" give "S1/L1", while an empty ligand or "N/A" leaves "S1".
            Me._sampleValueLabel.Text = modelFit.Sample
            If Not String.IsNullOrEmpty(modelFit.Ligand) AndAlso Not String.Equals(modelFit.Ligand, "N/A") Then
                Me._sampleValueLabel.Text = Me._sampleValueLabel.Text & "/" & modelFit.Ligand
            End If
        End If

        '' In some occations the memory consumption wasn't resolved correctly by das GC.Collect
        modelFit = Nothing

        ' Brings the status button, menu states and QC marker in line with the new fit.
        UpdateFitStatusInGuiAccordingToFit()
    End Sub

    ''' <summary>
    ''' This procedure alligns the Controls dependend on th Display-Mode
    ''' Visible State is controlled by the property DisplaySampleInfo
    ''' </summary>
    ''' <param name="mode">Standard(default) Compact or Small - Representation Style for the Information (bitmap etc.)</param>
    ''' <param name="displaySampleInfo">Display or hide Information about the Sample </param>
    ''' <remarks>_sampleInfoLabel is set invisible because the Sample of interest is allways displayed in the_sampleValueLabel</remarks>
    Private Sub ArrangeControl(Optional ByVal mode As Mode = Mode.Standard, Optional ByVal displaySampleInfo As Boolean = False)
        ' The base size is scaled per mode; for example, a width of 201 with factor 0.5 gives
        ' 100.5, which Convert.ToInt32 rounds to the even value 100.
        Dim thumbNailSizeFactor As Double = 1.0
        If mode = mode.Small Then thumbNailSizeFactor = Settings.SmallThumbNailFactor
        If mode = mode.Compact Then thumbNailSizeFactor = Settings.CompactThumbNailFactor

        Dim thumbNailWidth As Int32 = Convert.ToInt32(Settings.ThumbNailWidth * thumbNailSizeFactor)
        Dim thumbNailHeight As Int32 = Convert.ToInt32(Settings.ThumbNailHeight * thumbNailSizeFactor)

        ' Vertical space reserved under the chart for the status toolbar.
        Dim diffFit As Int32 = Me._toolStrip.Height

        '' If the status is hidden the place reserved for The tooolstrip should be nil
        If Me.DisplayStatus = StatusDisplayMode.Hidden Then
            ' With the status hidden, no strip is reserved and the toolbar is hidden; nothing here
            ' makes it visible again.
            diffFit = 0
            Me._toolStrip.Visible = False
        End If
        Dim diffMargin As Int32 = 2
        ' Standard layout: the chart sits below the sample label with a 4-pixel gap.
        Me._chartPictureBox.SetBounds(0, Me._sampleValueLabel.Bottom + 2 * diffMargin, thumbNailWidth, thumbNailHeight)

        If mode = mode.Compact OrElse mode = mode.Small Then
            Me._chartPictureBox.SetBounds(0, 0, thumbNailWidth, thumbNailHeight)
            ' The control wraps the chart plus toolbar with a 2-pixel margin: a 100x80 chart with
            ' a 25-pixel strip gives a 104x109 control.
            Me.SetBounds(0, 0, thumbNailWidth + 2 * diffMargin, thumbNailHeight + diffFit + 2 * diffMargin, BoundsSpecified.Size)
            Me._thumbNailPanel.Margin = New System.Windows.Forms.Padding(diffMargin)
            ' The panel is inset by the margin and is tall enough for the chart and the toolbar
            ' row.
            Me._thumbNailPanel.SetBounds(diffMargin, diffMargin, thumbNailWidth, thumbNailHeight + diffFit)
            ' Toolstrip coordinates are relative to the panel. With height 129 and diffFit 25, the
            ' top is 129 - 2 - 25 = 102. Only the location is applied; the right edge meets the
            ' panel's inner edge whatever width the runtime gives the strip (48 px under Mono).
            Me._toolStrip.SetBounds(Me._thumbNailPanel.ClientSize.Width - Me._toolStrip.Width, Me.Height - diffMargin - diffFit, 0, 0, BoundsSpecified.Location)

            ' Compact and Small show only the chart and toolbar, plus the sample name when it is
            ' requested.
            Me._modelLabel.Visible = False
            Me._sampleInfoLabel.Visible = False
            If displaySampleInfo Then
                ' The sample name shares the toolbar row, 3 pixels lower to line up with the
                ' strip's text.
                Me._sampleInfoLabel.Top = Me._toolStrip.Top
                Me._sampleValueLabel.Top = Me._toolStrip.Top + 3

                Me._sampleInfoLabel.Left = diffMargin
                Me._sampleValueLabel.Left = diffMargin
                ' The name ends 5 pixels before the toolbar so the two never overlap.
                Me._sampleValueLabel.Width = Me._toolStrip.Left - Me._sampleValueLabel.Left - 5
            Else
                Me._sampleValueLabel.Visible = False
            End If

            Me._ligandInfoLabel.Visible = False
            Me._ligandValueLabel.Visible = False
            Me._fitLabel.Visible = False

            ' Overrides the visibility that ShowParameterPresentation set just before this call.
            Me.HideAllParameterPresentation()
        End If

        '' Set the Bitmap for the Analysis-Comment
        If Fit Is Nothing OrElse Fit.AnnotationMapping Is Nothing OrElse Not Fit.AnnotationMapping.Any Then
            '' Set empty
            Me._annotationButton.Image = My.Resources.NoAnnotation
        Else
            ' Any annotation entry gives the Annotation image; a missing fit, a missing mapping or
            ' an empty mapping keeps NoAnnotation.
            Me._annotationButton.Image = My.Resources.Annotation
        End If

    End Sub

    ''' <summary>
    ''' Hides all four name/value pairs; used for an empty thumbnail and for the Compact and Small
    ''' layouts.
    ''' </summary>
    Private Sub HideAllParameterPresentation()
        _ka1InfoLabel.Visible = False
        _ka1ValueLabel.Visible = False

        _kd1InfoLabel.Visible = False
        _kd1ValueLabel.Visible = False

        _ka2InfoLabel.Visible = False
        _ka2ValueLabel.Visible = False

        _kd2InfoLabel.Visible = False
        _kd2ValueLabel.Visible = False

    End Sub

    ''' <summary>
    ''' Slot 1 is always shown, slot 1's kd is shown unless the model is KD_AFFINITY, and slot 2 is
    ''' shown only for MULTIPLE_KAKD; SINGLE_KAKD therefore shows two pairs.
    ''' </summary>
    Private Sub ShowParameterPresentation(ByVal parameterType As ModelType)
        _ka1InfoLabel.Visible = True
        _ka1ValueLabel.Visible = True

        _kd1InfoLabel.Visible = parameterType <> ModelType.KD_AFFINITY
        _kd1ValueLabel.Visible = parameterType <> ModelType.KD_AFFINITY

        _ka2InfoLabel.Visible = parameterType = ModelType.MULTIPLE_KAKD
        _ka2ValueLabel.Visible = parameterType = ModelType.MULTIPLE_KAKD

        _kd2InfoLabel.Visible = parameterType = ModelType.MULTIPLE_KAKD
        _kd2ValueLabel.Visible = parameterType = ModelType.MULTIPLE_KAKD
    End Sub

    ''' <summary>
    ''' Reads _fit directly, so it must run after the field is set. Model types not listed here
    ''' leave the previous texts in place.
    ''' </summary>
    Private Sub UpdateParameterPresentation(ByVal parameterType As ModelType)
        Select Case parameterType
            Case ModelType.SINGLE_KAKD
                _ka1InfoLabel.Text = Util.ParamNameString(My.Resources.KA_NAME, _fit, ParamName.KA)
                _ka1ValueLabel.Text = Util.ParamValueString(_fit, ParamName.KA)
                _kd1InfoLabel.Text = Util.ParamNameString(My.Resources.KD_NAME, _fit, ParamName.KD)
                _kd1ValueLabel.Text = Util.ParamValueString(_fit, ParamName.KD)

                Return

            Case ModelType.MULTIPLE_KAKD
                _ka1InfoLabel.Text = Util.ParamNameString(My.Resources.KA1_NAME, _fit, ParamName.KA1)
                _ka1ValueLabel.Text = Util.ParamValueString(_fit, ParamName.KA1)
                _kd1InfoLabel.Text = Util.ParamNameString(My.Resources.KD1_NAME, _fit, ParamName.KD1)
                _kd1ValueLabel.Text = Util.ParamValueString(_fit, ParamName.KD1)

                _ka2InfoLabel.Text = Util.ParamNameString(My.Resources.KA2_NAME, _fit, ParamName.KA2)
                _ka2ValueLabel.Text = Util.ParamValueString(_fit, ParamName.KA2)
                _kd2InfoLabel.Text = Util.ParamNameString(My.Resources.KD2_NAME, _fit, ParamName.KD2)
                _kd2ValueLabel.Text = Util.ParamValueString(_fit, ParamName.KD2)
                Return

            Case ModelType.KD_AFFINITY
                ' The affinity constant reuses the ka1 labels, which ShowParameterPresentation
                ' keeps visible for this type.
                _ka1InfoLabel.Text = Util.ParamNameString(My.Resources.KDAFFINITY_NAME, _fit, ParamName.KD_AFFINITY)
                _ka1ValueLabel.Text = Util.ParamValueString(_fit, ParamName.KD_AFFINITY)
                Return
        End Select
    End Sub

    ''' <summary>
    ''' Maps the clicked menu item to a status, applies it to the fit, refreshes the toolbar and
    ''' tells the host; errors are shown in a dialog instead of being raised.
    ''' </summary>
    Private Sub ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearedToolStripMenuItem.Click, FlaggedToolStripMenuItem.Click, AcceptedToolStripMenuItem.Click, ExcludedToolStripMenuItem.Click
        Try
            ' Change selected status
            Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            ' Set at once so the button changes even with no fit; the refresh below may replace it
            ' with the fit's actual status.
            _statusButton.Image = item.Image

            Dim fitStatus As FitStatus = DetermineChange(item)
            If Fit IsNot Nothing Then
                ' Accepted is applied only to fits with results; any other status is always
                ' applied.
                If Fit.HasResults OrElse fitStatus <> FitStatus.Accepted Then
                    Fit.ChangeFitStatus(fitStatus)
                End If
            End If

            ' Update color of thumbnail and activate / deactivate items depending on excluded state
            UpdateFitStatusInGuiAccordingToFit()

            If Me.ThumbnailViewUserControl IsNot Nothing Then
                ' The host is notified for every status choice, not only for exclusion, and Fit
                ' may be Nothing.
                Me.ThumbnailViewUserControl.OnThumbNailViewExcludeThumb(Fit)
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' The Excluded item maps to Rejected; a sender that is none of the four items yields None.
    ''' </summary>
    Private Function DetermineChange(ByVal item As ToolStripMenuItem) As FitStatus
        Dim fitStatus As FitStatus = FitStatus.None
        If Object.Equals(item, AcceptedToolStripMenuItem) Then fitStatus = FitStatus.Accepted
        If Object.Equals(item, FlaggedToolStripMenuItem) Then fitStatus = FitStatus.Flagged
        If Object.Equals(item, ClearedToolStripMenuItem) Then fitStatus = FitStatus.Cleared
        If Object.Equals(item, ExcludedToolStripMenuItem) Then fitStatus = FitStatus.Rejected

        Return fitStatus
    End Function

    Public Sub UpdateFitStatusInGuiAccordingToFit()
        ' Repaints the chart so the rejection cross follows the current status.
        Me._chartPictureBox.Invalidate()

        ' The warning marker needs QC display enabled, a fit with results and a model whose QC
        ' check warns, and the fit must not be accepted.
        If EvaluationManager.ShowQualityControl AndAlso Fit IsNot Nothing AndAlso Fit.HasResults AndAlso Fit.ModelBase IsNot Nothing AndAlso Fit.ModelBase.HasQCWarning() AndAlso Not Fit.IsAccepted Then
            exclamationToolStripLabel.Visible = True
        Else
            exclamationToolStripLabel.Visible = False
        End If

        ' Forces the toolbar to re-layout and redraw now so the marker change shows immediately.
        _toolStrip.PerformLayout()
        _toolStrip.Update()

        ' With no fit, the menu items keep their previous enabled and checked states.
        If Fit IsNot Nothing Then
            ClearedToolStripMenuItem.Enabled = True
            FlaggedToolStripMenuItem.Enabled = True
            AcceptedToolStripMenuItem.Enabled = True
            ExcludedToolStripMenuItem.Enabled = True
            ' A fit without results cannot be accepted, matching the guard in the click handler.
            If Fit.HasResults = False Then
                AcceptedToolStripMenuItem.Enabled = False
            End If

            ' Priority is excluded, then accepted, then flagged, then cleared; the current
            ' status's item is disabled so it cannot be chosen again.
            If Not Fit.Included Then
                _statusButton.Image = ExcludedToolStripMenuItem.Image
                ExcludedToolStripMenuItem.Enabled = False

                SetCheckedStatus()

            ElseIf Fit.IsAccepted Then
                _statusButton.Image = AcceptedToolStripMenuItem.Image
                AcceptedToolStripMenuItem.Enabled = False

                SetCheckedStatus()

            ElseIf Fit.IsFlagged Then
                _statusButton.Image = FlaggedToolStripMenuItem.Image
                FlaggedToolStripMenuItem.Enabled = False

                SetCheckedStatus()
            Else
                _statusButton.Image = ClearedToolStripMenuItem.Image
                ClearedToolStripMenuItem.Enabled = False

                SetCheckedStatus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Requires a non-null Fit, which every caller ensures. Exactly one item ends up checked; an
    ''' included fit that is both accepted and flagged checks only Accepted.
    ''' </summary>
    Private Sub SetCheckedStatus()
        ' Checked is derived from the fit's status, with the same priority as the caller uses.
        ExcludedToolStripMenuItem.Checked = Not Fit.Included
        ClearedToolStripMenuItem.Checked = Fit.Included AndAlso Not Fit.IsAccepted AndAlso Not Fit.IsFlagged
        FlaggedToolStripMenuItem.Checked = Fit.Included AndAlso Not Fit.IsAccepted AndAlso Fit.IsFlagged
        AcceptedToolStripMenuItem.Checked = Fit.Included AndAlso Fit.IsAccepted
    End Sub

    ''' <summary>
    ''' Re-renders when the fit's contents changed but the same object is still assigned.
    ''' </summary>
    Public Sub UpdateDataHasChanged() Implements IThumbnail.UpdateDataHasChanged
        UpdateData()
    End Sub

    Private Sub _statusButton_Click(sender As Object, e As EventArgs) Handles _statusButton.Click
        Try
            If DisplayStatus = StatusDisplayMode.Enabled Then
                ' Opens the status menu just below the button, and only when status display is
                ' Enabled.
                _statusMenuStrip.Show(_toolStrip, _statusButton.Bounds.X, _statusButton.Height)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _annotationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _annotationButton.Click
        Try
            ' Annotation management is requested only when status is Enabled and a host exists.
            If DisplayStatus = StatusDisplayMode.Enabled AndAlso Me.ThumbnailViewUserControl IsNot Nothing Then
                Me.ThumbnailViewUserControl.OnThumbNailViewManageAnnotation()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overlays a cross on rejected fits unless the status is hidden; any error while painting is
    ''' ignored so painting never fails.
    ''' </summary>
    Private Sub _chartPictureBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _chartPictureBox.Paint
        Try
            If Fit Is Nothing Then
                Exit Sub
            End If

            If Not (DisplayStatus = StatusDisplayMode.Hidden) Then
                Dim diffBorderLeft As Integer = 12
                If Fit.FitStatus = FitStatus.Rejected Then
                    Dim blackPen As New Pen(Drawing.Color.Black, 7)
                    Dim coloredPen As New Pen(Drawing.Color.OrangeRed, 7)

                    Dim crossHeight As Integer = _chartPictureBox.Height - 2 * diffBorderLeft
                    ' The cross is square and centred: with a chart of 120x100, crossHeight is 76,
                    ' crossLeft is 22 and crossBottom is 88, so the strokes run from (22,12) to
                    ' (98,88).
                    Dim crossLeft As Integer = CInt((_chartPictureBox.Width - crossHeight) / 2)
                    Dim crossBottom As Integer = _chartPictureBox.Height - diffBorderLeft

                    ' The black strokes are shifted 2 pixels right and drawn first, so they show
                    ' as a shadow behind the orange-red cross.
                    e.Graphics.DrawLine(blackPen, crossLeft + 2, diffBorderLeft, _chartPictureBox.Width - crossLeft + 2, crossBottom)
                    e.Graphics.DrawLine(blackPen, crossLeft + 2, crossBottom, _chartPictureBox.Width - crossLeft + 2, diffBorderLeft)
                    e.Graphics.DrawLine(coloredPen, crossLeft, diffBorderLeft, _chartPictureBox.Width - crossLeft, crossBottom)
                    e.Graphics.DrawLine(coloredPen, crossLeft, crossBottom, _chartPictureBox.Width - crossLeft, diffBorderLeft)

                    blackPen.Dispose()
                    coloredPen.Dispose()
                End If
            End If

        Catch ex As Exception
            'do nothing
        End Try
    End Sub

End Class
