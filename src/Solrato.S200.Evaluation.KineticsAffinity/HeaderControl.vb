' A collapsible section header. The caption is shown in a label, and clicking the tool strip flips
' IsExpanded. Each real change of IsExpanded raises ExpandedStateChanged and swaps the
' expand/collapse button image. The mouse enter, leave, down and up handlers keep two flags, and
' UpdateRendererBrush turns those flags into the renderer's background brush. The two highlight
' brushes are created in the constructor and released when the control is disposed.
Imports System.Windows.Forms

<System.ComponentModel.DefaultProperty("Caption")> _
Public Class HeaderControl
    Inherits UserControl

    ''' <summary>
    ''' Raised only when the IsExpanded setter receives a value different from the current one, and
    ''' the args carry the new state.
    ''' </summary>
    Public Event ExpandedStateChanged As EventHandler(Of ExpandedStateEventArgs)

    ''' <summary>
    ''' These must be assigned in the constructor because they are ReadOnly. They belong to this
    ''' control and are released in HeaderControl_Disposed, unlike the system brush.
    ''' </summary>
    Private ReadOnly _selectedBrush, _pressedBrush As Brush

    ''' <summary>
    ''' UpdateRendererBrush reads both flags together, and a pressed look appears only while the
    ''' hover flag is also set.
    ''' </summary>
    Private _mouseHover As Boolean = False
    Private _mouseDown As Boolean = False
    Private _caption As String
    ''' <summary>
    ''' Starts expanded, so the constructor's first image update shows the Collapse image.
    ''' </summary>
    Private _isExpanded As Boolean = True

    Public Property IsExpanded() As Boolean
        Get
            Return _isExpanded
        End Get
        Set(ByVal value As Boolean)
            ' The guard stops duplicate events when the same value is assigned twice.
            If _isExpanded <> value Then
                _isExpanded = value
                ' The event fires before the image is swapped, so a handler sees the new
                ' IsExpanded value while the button still shows the old image.
                RaiseEvent ExpandedStateChanged(Me, New ExpandedStateEventArgs(_isExpanded))
                UpdateExpandCollapseImage()
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    Public Property Caption() As String
        Get
            Return _caption
        End Get
        Set(ByVal value As String)
            _caption = value
            _label.Text = _caption
        End Set
    End Property


    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Runs after InitializeComponent because _expandButton must already exist.
        UpdateExpandCollapseImage()
        Dim renderer As New ScreeningToolStripRenderer
        _toolStrip.Renderer = renderer

        ' The renderer's own button highlight colours are reused so the whole header matches the
        ' strip's hover and press colours.
        _selectedBrush = New SolidBrush(renderer.ColorTable.ButtonSelectedHighlight)
        _pressedBrush = New SolidBrush(renderer.ColorTable.ButtonPressedHighlight)

    End Sub

    Private Sub HeaderControl_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        _selectedBrush.Dispose()
        _pressedBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Example: press the mouse, drag out and the Control brush shows; come back with the button
    ''' still down and the pressed brush returns. Invalidate is needed so the new brush is actually
    ''' painted.
    ''' </summary>
    Private Sub UpdateRendererBrush()
        Dim renderer As ScreeningToolStripRenderer = CType(_toolStrip.Renderer, ScreeningToolStripRenderer)
        If _mouseHover Then
            If _mouseDown Then
                renderer.BackgroundBrush = _pressedBrush
            Else
                renderer.BackgroundBrush = _selectedBrush
            End If
        Else
            renderer.BackgroundBrush = SystemBrushes.Control
        End If
        _toolStrip.Invalidate()
    End Sub

    Private Sub UpdateExpandCollapseImage()
        If IsExpanded Then
            _expandButton.Image = My.Resources.Collapse
            _expandButton.Text = "Collapse"
        Else
            _expandButton.Image = My.Resources.Expand
            _expandButton.Text = "Expand"
        End If
    End Sub

    ''' <summary>
    ''' Each mouse handler catches any exception and reports it through ExceptionManager with no
    ''' owner form, so nothing escapes the event.
    ''' </summary>
    Private Sub _toolStrip_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _toolStrip.MouseEnter
        Try
            _mouseHover = True
            UpdateRendererBrush()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    Private Sub _toolStrip_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _toolStrip.MouseLeave
        Try
            _mouseHover = False
            UpdateRendererBrush()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    Private Sub _toolStrip_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _toolStrip.MouseDown
        Try
            _mouseDown = True
            UpdateRendererBrush()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    Private Sub _toolStrip_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _toolStrip.MouseUp
        Try
            _mouseDown = False
            UpdateRendererBrush()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A click anywhere on the strip toggles the state, and the setter does the event and image
    ''' work.
    ''' </summary>
    Private Sub _toolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _toolStrip.Click
        Try
            Me.IsExpanded = Not Me.IsExpanded
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

End Class

''' <summary>
''' Carries the expanded state that was just set, with True meaning expanded.
''' </summary>
Public Class ExpandedStateEventArgs
    Inherits EventArgs

    Private _State As Boolean
    Public Property State() As Boolean
        Get
            Return _State
        End Get
        Set(ByVal value As Boolean)
            _State = value
        End Set
    End Property

    Public Sub New(ByVal state As Boolean)
        Me.State = state
    End Sub

End Class
