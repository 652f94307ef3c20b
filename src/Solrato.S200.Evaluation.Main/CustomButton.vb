' Panel drawn entirely by hand to act as a focusable button with separate looks for normal, hover,
' pressed and disabled states. The mouse overrides keep two private flags, IsOver and IsDown,
' whose setters repaint only on a real change. OnPaint then layers background, text, image and
' edge in that order. Each layer picks its colour by the same priority: disabled, then
' pressed-while-over, then over, then normal. Enter and Space are routed to OnClick, so keys raise
' the same Click event as the mouse.
Option Explicit On
Option Strict On

Friend Class CustomButton
    Inherits Panel

    '--------------------
    '--------------------
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.Selectable, True)
        ' The Selectable style plus TabStop let the panel take focus by Tab and by mouse-down. The
        ' focus rectangle in PaintEdge depends on this.
        TabStop = True
    End Sub

    ''' <summary>
    ''' State colours and images are plain fields with no change notification, so the owner sets
    ''' them and the next repaint picks them up. Colours that are never set stay Color.Empty.
    ''' </summary>
    Public ForeColorMouseOver As Color
    Public BackColorMouseOver As Color
    Public ForeColorMouseDown As Color
    Public BackColorMouseDown As Color
    Public ForeColorDisabled As Color
    Public BackColorDisabled As Color
    Public EdgeColor As Color
    Public EdgeColorMouseOver As Color
    Public EdgeColorMouseDown As Color
    Public EdgeColorDisabled As Color
    Public Image As Image
    Public ImageDisabled As Image
    Public AllowDrawEnabledImageWhenDisabled As Boolean
    ''' <summary>
    ''' SecondText is drawn only when SecondFont is also set, and together they switch PaintText to
    ''' a two-line layout.
    ''' </summary>
    Public SecondText As String
    Public SecondFont As Font

    Private Property IsDown() As Boolean
        Get
            Return _isDown
        End Get
        Set(ByVal value As Boolean)
            ' Skipping equal values avoids a repaint on every mouse move, since OnMouseMove sets
            ' IsOver again and again.
            If value = _isDown Then
                Return
            End If

            _isDown = value
            Me.Invalidate()
        End Set
    End Property
    Private _isDown As Boolean, _isOver As Boolean

    Private Property IsOver() As Boolean
        Get
            Return _isOver
        End Get
        Set(ByVal value As Boolean)
            If value = _isOver Then
                Return
            End If

            _isOver = value
            Me.Invalidate()
        End Set
    End Property

    Private Sub PaintBackground(ByVal g As Graphics)
        Dim b As Brush = Nothing

        Try
            If Not MyBase.Enabled Then
                b = New SolidBrush(BackColorDisabled)
            ElseIf IsDown AndAlso IsOver Then
                b = New SolidBrush(BackColorMouseDown)
            ElseIf IsOver Then
                b = New SolidBrush(BackColorMouseOver)
            Else
                b = New SolidBrush(MyBase.BackColor)
            End If

            g.FillRectangle(b, 0, 0, Me.Width, Me.Height)

        Finally
            If b IsNot Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub

    Private Sub PaintText(ByVal g As System.Drawing.IDeviceContext)
        Dim textColor As Color

        If Not MyBase.Enabled Then
            textColor = ForeColorDisabled
        ElseIf IsDown AndAlso IsOver Then
            textColor = ForeColorMouseDown
        ElseIf IsOver Then
            textColor = ForeColorMouseOver
        Else
            textColor = MyBase.ForeColor
        End If

        If SecondText IsNot Nothing AndAlso SecondFont IsNot Nothing Then
            ' The two-line layout splits the height. For a 40-pixel button, the main text sits
            ' bottom-aligned in rows 0–18 and the second text starts at row 19 with a height of
            ' 20. Both keep a 4-pixel margin on each side.
            TextRenderer.DrawText(g, MyBase.Text, MyBase.Font, New Rectangle(4, 0, Me.Width - 8, Me.Height \ 2 - 1), textColor, TextFormatFlags.Bottom)
            TextRenderer.DrawText(g, SecondText, SecondFont, New Rectangle(4, Me.Height \ 2 - 1, Me.Width - 8, Me.Height \ 2), textColor, TextFormatFlags.Default)
        Else
            TextRenderer.DrawText(g, MyBase.Text, MyBase.Font, New Rectangle(4, 0, Me.Width - 8, Me.Height), textColor, TextFormatFlags.VerticalCenter)
        End If
    End Sub

    Private Sub PaintImage(ByVal g As Graphics)
        If Image IsNot Nothing Then
            ' The image is right-aligned 8 pixels from the edge and vertically centred. A 16x16
            ' image in a 200x30 button lands at x 176, y 7.
            Dim x As Integer = Me.Width - Image.Width - 8
            Dim y As Integer = CInt(Me.Height - Image.Height) \ 2

            If MyBase.Enabled Then
                g.DrawImage(Image, x, y, Image.Width, Image.Height)
            Else
                ' Disabled drawing prefers ImageDisabled. If that is not set, it uses the normal
                ' image when AllowDrawEnabledImageWhenDisabled is set, and otherwise a greyed copy
                ' of the normal image.
                If ImageDisabled IsNot Nothing Then
                    g.DrawImage(ImageDisabled, x, y, ImageDisabled.Width, ImageDisabled.Height)
                Else
                    If AllowDrawEnabledImageWhenDisabled Then
                        g.DrawImage(Image, x, y, Image.Width, Image.Height)
                    Else
                        ControlPaint.DrawImageDisabled(g, Image, x, y, Color.Transparent)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PaintEdge(ByVal g As Graphics)
        Dim p As Pen = Nothing

        Try
            ' Focus replaces the coloured edge with a focus rectangle and returns early with no
            ' pen. That is why the Finally block checks for Nothing.
            If MyBase.Focused Then
                ControlPaint.DrawFocusRectangle(g, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
                Return
            ElseIf Not MyBase.Enabled Then
                p = New Pen(EdgeColorDisabled)
            ElseIf IsDown AndAlso IsOver Then
                p = New Pen(EdgeColorMouseDown)
            ElseIf IsOver Then
                p = New Pen(EdgeColorMouseOver)
            Else
                p = New Pen(EdgeColor)
            End If

            'if black color draw 3D flat border.
            If p.Color.ToArgb() = Color.Black.ToArgb() Then
                ControlPaint.DrawBorder3D(g, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1), Border3DStyle.Flat)
            Else
                g.DrawRectangle(p, 0, 0, Me.Width - 1, Me.Height - 1)
            End If
        Finally
            If p IsNot Nothing Then
                p.Dispose()
            End If
        End Try
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        PaintBackground(e.Graphics)
        PaintText(e.Graphics)
        PaintImage(e.Graphics)
        PaintEdge(e.Graphics)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        IsOver = True
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        IsOver = False
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        IsOver = True
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        IsDown = True
        ' Taking focus on press shows the focus rectangle and lets Enter and Space act on this
        ' button next.
        MyBase.Focus()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        IsDown = False
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        ' Click also clears the pressed state, which covers keyboard clicks that never produce a
        ' MouseUp.
        IsDown = False
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        MyBase.OnEnter(e)
        MyBase.Invalidate()
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        MyBase.OnLeave(e)
        MyBase.Invalidate()
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        ' Marking Space and Enter as input keys keeps them from being treated as dialog keys, so
        ' OnKeyDown receives them.
        If keyData = Keys.Space OrElse keyData = Keys.Enter Then
            Return True
        End If

        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        Select Case e.KeyData
            Case Keys.Enter, Keys.Space
                ' Keyboard activation raises the same Click event as the mouse and is marked
                ' handled.
                OnClick(EventArgs.Empty)
                e.Handled = True
        End Select

        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        MyBase.Invalidate()
    End Sub
End Class
