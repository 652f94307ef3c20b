Imports Solrato.Analysis
Imports Solrato.ExceptionManagement
Imports Solrato.Util

Public Class EvaluationExplorerToolStrip


    ''' <summary>
    ''' True once the panel is fully shown, so the next timer run slides it out; False means the
    ''' next run slides it in.
    ''' </summary>
    Private _doFade As Boolean = False
    ''' <summary>
    ''' Blocks repeated MouseEnter handling while a slide is running. Each direction clears it
    ''' when its slide ends.
    ''' </summary>
    Private _haveProcessedMouseEnter As Boolean = False
    Private _currentControl As Control = Nothing
    ''' <summary>
    ''' Point is a value type, so Offset on Location would change only a copy. The slide moves
    ''' this cached copy, then assigns it back to Location.
    ''' </summary>
    Private _cachedControlPoint As Point = Nothing
    Private _lockPanel As Boolean = True
    Const _explorerYLocation As Integer = 49
    Private WithEvents _evaluationPanel As EvaluationExplorerPanel

#Region "Events"
    Friend Event OnToolStripInitialization(ByVal sender As Object)
#End Region

#Region "Evaluation Explorer Form Instantiation - Initialization Methods"
    ''' <summary>
    ''' Initializes the state based on the given explorer panel
    ''' </summary>
    ''' <param name="evalExplorer"></param>
    ''' <remarks></remarks>
    Friend Sub Initialization(ByVal evalExplorer As EvaluationExplorerPanel)
        ' _currentControl must be set before ShowExplorer, which dereferences it and adds it
        ' to Parent.Controls, so this control needs a Parent first.
        _evaluationPanel = evalExplorer
        _evaluationPanel.Visible = True
        Width = _evaluationToolStrip.Width
        _currentControl = _evaluationPanel

        'ensure the control begins showing at the screen
        ShowExplorer()
        ' Starts pinned: hides this strip and raises OnToolStripInitialization.
        _evaluationPanel_OnLockStateAction(_evaluationPanel, True, True)
    End Sub
#End Region

#Region "Evaluation Explorer Panel Mouse Leave Handler"
    ''' <summary>
    ''' Ensures the explorer control is hidden when
    ''' the mouse leaves the Evaluation Explorer Panel
    ''' </summary>
    ''' <param name="sender">Evaluation Explorer Form</param>
    ''' <remarks></remarks>
    Private Sub _evaluationPanel_OnPanelMouseLeave(ByVal sender As Object) Handles _evaluationPanel.OnPanelMouseLeave
        Try
            'will hide the control with a fade
            'out effect if it is NOT pinned
            If Not _lockPanel Then
                ' The timer's direction follows _doFade. The panel slides out only if it had
                ' fully slid in; otherwise the slide in just continues.
                _panelTimer.Start()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub _evaluationPanel_OnLockStateAction(ByVal sender As Object, ByVal lockPanel As Boolean, ByVal initialize As Boolean) Handles _evaluationPanel.OnLockStateAction
        Try
            _lockPanel = lockPanel

            'adjust the visibility of this control based on
            'the lock state of the panel contained within.
            'if the panel is unlocked, the control must be set
            'to visible otherwise the panel cannot be shown by
            'the mouse entering the 'explorer stub'.
            If _lockPanel Then
                ' Pinned means the strip is hidden and the panel sits at the strip's left
                ' edge.
                Visible = False
                _panelTimer.Stop()
                _currentControl.Location = New Point(_evaluationToolStrip.Location.X, _explorerYLocation)
                _cachedControlPoint = _currentControl.Location
            Else
                Visible = True
                'ensure the panel is visible
                _currentControl.Location = New Point(_evaluationToolStrip.Location.X + _evaluationToolStrip.Width, _explorerYLocation)
                _cachedControlPoint = _currentControl.Location
                ' With _doFade False the panel is already at the strip's right edge, so the
                ' first tick only stops the timer and sets _doFade. The next mouse leave then
                ' slides it out.
                _doFade = False
                _panelTimer.Start()
            End If

            ' Only the initial call raises the event, so later pin toggles do not repeat
            ' parent initialization.
            If initialize Then
                'fire an event so the parent form
                'can continue initialization
                RaiseEvent OnToolStripInitialization(Me)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub
#End Region


#Region "Mouse styles and appearance method"

    ''' <summary>
    ''' MouseEnter handler for the toolstrip. Determines how the toolstrip should appear
    ''' to the user. Fades panel in/out depending on what the action was previously.
    ''' </summary>
    Private Sub _evaluationToolStrip_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _evaluationToolStrip.MouseEnter
        Try
            'control can ONLY be shown if it is unpinned
            If Not _lockPanel AndAlso Not _haveProcessedMouseEnter Then
                'used to signify the mouse enter event is being processed
                _haveProcessedMouseEnter = True

                'determine if the control is currently fading out when
                'the mouse enters the toolstrip.... if so, the control
                'should be reshown. Otherwise, it should appear at the screen
                'as this is a show from the unpinned state
                If _doFade Then
                    ' A slide-out is in progress or pending. Stopping it and clearing _doFade
                    ' makes the restart slide the panel back in from where it is.
                    _panelTimer.Stop()
                    _doFade = False
                Else
                    If _currentControl Is Nothing Then
                        ShowExplorer()
                    End If
                End If

                'begin showing the control
                _panelTimer.Start()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the timer tick event and drives the fade in/out shown while
    ''' the user mouses over the toolstrip or away from the toolstrip.
    ''' </summary>
    Private Sub _panelTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _panelTimer.Tick
        Try
            'If the panel is to fade out...
            If _doFade Then
                'If the panel isn't hidden against the left hand side of the screen yet,
                'make it move over again
                If _cachedControlPoint.X + _currentControl.Size.Width > _evaluationToolStrip.Location.X + _evaluationToolStrip.Width Then
                    _cachedControlPoint.Offset(-10, 0)
                    _currentControl.Location = _cachedControlPoint

                Else
                    'If the panel is now hidden over the left hand side of the screen,
                    'stop the timer and stop it from fading (since it's now at start pos)
                    _panelTimer.Stop()
                    ' Lets the next MouseEnter start a new slide in.
                    _haveProcessedMouseEnter = False
                    _doFade = False
                End If
            Else
                'The control is to fade in.
                'If the control isn't fully displayed over
                'it's normal docked position, make it move out again
                If _cachedControlPoint.X < _evaluationToolStrip.Location.X + _evaluationToolStrip.Width Then
                    _cachedControlPoint.Offset(10, 0)
                    _currentControl.Location = _cachedControlPoint
                Else
                    'The control is now fully shown in it's normal docked position,
                    'so stop the scroll...
                    _panelTimer.Stop()
                    _haveProcessedMouseEnter = False
                    'and have it fade out on MouseLeave
                    _doFade = True
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Friend Property LockPanel() As Boolean
        Get
            Return _lockPanel
        End Get
        Set(ByVal value As Boolean)
            ' Only stores the flag. Unlike OnLockStateAction, it neither moves the panel nor
            ' changes Visible.
            _lockPanel = value
        End Set
    End Property


    ''' <summary>
    ''' The panel goes into the parent's controls, not this control's, so it can extend past the
    ''' strip's narrow width.
    ''' </summary>
    Private Sub ShowExplorer()
        _currentControl.Location = New Point(_evaluationToolStrip.Location.X + _evaluationToolStrip.Width, _explorerYLocation)
        _cachedControlPoint = _currentControl.Location
        Parent.Controls.Add(_currentControl)
    End Sub

#End Region
End Class
