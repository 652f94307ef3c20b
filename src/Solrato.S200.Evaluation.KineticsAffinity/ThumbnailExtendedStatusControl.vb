' Shows a fit's status on a thumbnail tile and lets the user change it from a drop-down menu, plus
' opens annotation management. A menu click maps the chosen item to a FitStatus, applies it to
' Fit, marks data as changed and notifies the owning ThumbnailViewUserControl.
' UpdateFitStatusInGuiAccordingToFit works the other way, reading Fit to set the button images,
' enabled items and check marks. DisplayStatus decides whether the status and annotation buttons
' react at all.
Imports Solrato.S200.Evaluation.SensorgramViewControls
Imports Solrato.UIAuthorization.UIItems
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.Framework
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared

Public Class ThumbnailExtendedStatusControl
    Inherits ThumbnailExtended

    ''' <summary>
    ''' Defaults to Enabled; only the public constructor changes it, so a value passed there fixes
    ''' the tile's behaviour.
    ''' </summary>
    Private _DisplayStatus As StatusDisplayMode = StatusDisplayMode.Enabled
    Private Property DisplayStatus() As StatusDisplayMode
        Get
            Return _DisplayStatus
        End Get
        Set(ByVal value As StatusDisplayMode)
            _DisplayStatus = value
        End Set
    End Property

    Private _ThumbnailViewUserControl As ThumbnailViewUserControl = Nothing
    Private Property ThumbnailViewUserControl() As ThumbnailViewUserControl
        Get
            Return _ThumbnailViewUserControl
        End Get
        Set(ByVal value As ThumbnailViewUserControl)
            _ThumbnailViewUserControl = value
        End Set
    End Property

    Private Sub New()
        InitializeComponent()
        ' With AutoSize off, the status drop-down keeps a fixed width of 27 instead of growing to
        ' fit its items.
        _statusMenuStrip.AutoSize = False
        _statusMenuStrip.Width = 27
    End Sub

    Public Sub New(ByVal thumbnailViewUserControl As ThumbnailViewUserControl, ByVal statusDisplayMode As StatusDisplayMode)
        Me.New()

        Me.ThumbnailViewUserControl = thumbnailViewUserControl
        DisplayStatus = statusDisplayMode
    End Sub

    ''' <summary>
    ''' Shared by all four status items; the sender tells which one was picked.
    ''' </summary>
    Private Sub ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExcludedToolStripMenuItem.Click, FlaggedToolStripMenuItem.Click, AcceptedToolStripMenuItem.Click, ClearedToolStripMenuItem.Click

        Try
            Dim toolStripMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            ' The button image changes before any check, so it updates even when Fit is Nothing or
            ' the status change is skipped below.
            _statusButton.Image = toolStripMenuItem.Image

            Dim newStatus As FitStatus = DetermineChange(toolStripMenuItem)
            If Not (Fit Is Nothing) Then
                ' Accepted is applied only to a fit with results; other statuses always apply.
                ' Example: for a fit without results, clicking Accepted changes the image but
                ' leaves the status as it was.
                If Fit.HasResults OrElse newStatus <> FitStatus.Accepted Then
                    Fit.ChangeFitStatus(newStatus)
                End If
            End If

            ' Runs even when Fit is Nothing, so the data is flagged as changed on every click.
            UpdateDataHasChanged()

            If Not Me.ThumbnailViewUserControl Is Nothing Then
                Me.ThumbnailViewUserControl.OnThumbNailViewExcludeThumb(Fit)
            End If

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub


    ''' <summary>
    ''' An item matching none of the four yields FitStatus.None. Choosing Accepted also hides the QC
    ''' exclamation label at once.
    ''' </summary>
    Private Function DetermineChange(ByVal item As ToolStripMenuItem) As FitStatus
        Dim status As FitStatus = FitStatus.None
        If item.Equals(AcceptedToolStripMenuItem) Then
            status = FitStatus.Accepted
            exclamationToolStripLabel.Visible = False
        End If
        If item.Equals(FlaggedToolStripMenuItem) Then
            status = FitStatus.Flagged
        End If
        If item.Equals(ClearedToolStripMenuItem) Then
            status = FitStatus.Cleared
        End If
        If item.Equals(ExcludedToolStripMenuItem) Then
            status = FitStatus.Rejected
        End If
        Return status
    End Function

    Public Overrides Sub UpdateFitStatusInGuiAccordingToFit()
        ' Everything is reset first, so the label and items start from a known state on every
        ' refresh.
        exclamationToolStripLabel.Visible = False
        ' The annotation icon depends only on whether AnnotationMapping has at least one entry.
        If Fit IsNot Nothing AndAlso _
            (From ann As KeyValuePair(Of Annotation, Comment) In Fit.AnnotationMapping).Any _
            Then
            _annotationButton.Image = My.Resources.Resources.Annotation
        Else
            _annotationButton.Image = My.Resources.Resources.noannotation
        End If

        If Fit IsNot Nothing Then
            Me.ClearedToolStripMenuItem.Enabled = True 'enable shown menu items
            Me.FlaggedToolStripMenuItem.Enabled = True
            Me.AcceptedToolStripMenuItem.Enabled = True
            Me.ExcludedToolStripMenuItem.Enabled = True

            ' The QC warning needs QC display turned on, results, a model reporting a warning, and
            ' a fit not yet accepted.
            If EvaluationManager.ShowQualityControl AndAlso Fit.HasResults AndAlso Fit.ModelBase IsNot Nothing AndAlso Fit.ModelBase.HasQCWarning AndAlso Not Fit.IsAccepted Then
                exclamationToolStripLabel.Visible = True
            End If

            ' Matches the click handler's rule that Accepted needs results.
            If Not Fit.HasResults Then
                AcceptedToolStripMenuItem.Enabled = False
            End If

            ' Priority is excluded, then accepted, then flagged, then cleared; the current
            ' status's item is disabled so it can't be chosen again.
            If Not Fit.Included Then
                _statusButton.Image = Me.ExcludedToolStripMenuItem.Image
                Me.ExcludedToolStripMenuItem.Enabled = False
                SetCheckedStatus()
            Else
                If Fit.IsAccepted Then
                    _statusButton.Image = Me.AcceptedToolStripMenuItem.Image
                    AcceptedToolStripMenuItem.Enabled = False
                    SetCheckedStatus()
                Else
                    If Fit.IsFlagged Then
                        _statusButton.Image = Me.FlaggedToolStripMenuItem.Image
                        Me.FlaggedToolStripMenuItem.Enabled = False
                        SetCheckedStatus()
                    Else
                        _statusButton.Image = Me.ClearedToolStripMenuItem.Image
                        Me.ClearedToolStripMenuItem.Enabled = False
                        SetCheckedStatus()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checked is derived from the fit's status, with the same priority as the caller uses.
    ''' </summary>
    Private Sub SetCheckedStatus()
        ' Uses the same priority, so exactly one item ends up checked. Fit must not be Nothing; it
        ' is only called inside a branch where Fit is set.
        Me.ExcludedToolStripMenuItem.Checked = Not Fit.Included
        Me.ClearedToolStripMenuItem.Checked = Fit.Included AndAlso Not Fit.IsAccepted AndAlso Not Fit.IsFlagged
        Me.FlaggedToolStripMenuItem.Checked = Fit.Included AndAlso Not Fit.IsAccepted AndAlso Fit.IsFlagged
        Me.AcceptedToolStripMenuItem.Checked = Fit.Included AndAlso Fit.IsAccepted
    End Sub

    Private Sub _statusButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _statusButton.Click
        Try
            If DisplayStatus = StatusDisplayMode.Enabled Then
                ' Opens the menu just below the button, lined up with its left edge.
                _statusMenuStrip.Show(_toolStrip, _statusButton.Bounds.X, _statusButton.Height)
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try

    End Sub

    Private Sub _annotationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _annotationButton.Click
        Try
            ' The click does nothing while the display mode isn't Enabled or when no owning view
            ' is set.
            If DisplayStatus = StatusDisplayMode.Enabled Then
                If ThumbnailViewUserControl IsNot Nothing Then
                    Me.ThumbnailViewUserControl.OnThumbNailViewManageAnnotation()
                End If
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub
End Class
