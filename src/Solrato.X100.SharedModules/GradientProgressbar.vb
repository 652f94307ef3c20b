' Draws a progress bar on an inner panel. The panel is cleared to BackColor, the part not yet
' reached is filled with ForeColor, and any text is drawn centred in black, so BackColor is the
' colour of the progress itself. Each public setter stores its field and calls Refresh, which
' repaints through the panel's Paint handler. That handler reads _value, _maximum, _direction and
' _text fresh on every pass, so setters can be called in any order. Mouse moves over the panel are
' re-raised as the control's own MouseMove event.
Imports System.Drawing.Drawing2D

Public Class GradientProgressbar

#Region " Member variables "

    Private _direction As GradientDirection
    Private _text As String
    ''' <summary>
    ''' Neither the maximum nor _value is clamped. A value above the maximum gives a percentage over
    ''' 100, which paints the same as a full bar because no remainder is drawn.
    ''' </summary>
    Private _maximum As Integer
    Private _value As Integer
    Private _textStyle As GradientTextStyle

#End Region

#Region " Constructor "

    ''' <summary>
    ''' The defaults are a bar 30 percent along out of 100 that grows from the left. The text starts
    ''' as Nothing, so nothing is written until Text is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        _maximum = 100
        _value = 30
        _direction = GradientDirection.Right

    End Sub

#End Region

#Region " Public properties "
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Sets or gets the textstyle on the progressbar
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Property TextStyle() As GradientTextStyle
        Get
            Return _textStyle
        End Get
        Set(ByVal Value As GradientTextStyle)
            _textStyle = Value
            Refresh()
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Sets or gets the maximum value
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Property Maximum() As Integer
        Get
            Return _maximum
        End Get
        Set(ByVal Value As Integer)
            ' Any integer is stored here, zero included. The paint handler checks for zero before
            ' it divides.
            _maximum = Value
            Refresh()
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Sets or gets the direction of the control
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Property Direction() As GradientDirection
        Get
            Return _direction
        End Get
        Set(ByVal Value As GradientDirection)
            _direction = Value
            Refresh()
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Sets or gets the value of the control
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal Value As Integer)
            ' No range check is done. A negative value or one above Maximum is kept as given and
            ' only affects how the next paint is computed.
            _value = Value
            Refresh()
        End Set
    End Property

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Sets or gets the gradient text
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Overrides Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            ' Overrides the base Text with a private field. Only this field is read when painting,
            ' and Nothing or an empty string skips drawing the text.
            _text = Value
            Refresh()
        End Set
    End Property

#End Region

#Region " Public events "
    ''' <summary>
    ''' Shadows hides the inherited MouseMove, so listeners receive the moves raised from the inner
    ''' panel instead.
    ''' </summary>
    Public Shadows Event MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
#End Region

#Region " Component click events "
    Private Sub _backgroundPanel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _backgroundPanel.MouseMove
        ' Passes Me rather than the panel as sender, so handlers see the progress bar. The event
        ' args keep the panel's client coordinates.
        RaiseEvent MouseMove(Me, e)
    End Sub
#End Region

#Region " Component paint events "
    ''' <summary>
    ''' Redraws the whole bar on every panel paint. It works out a remainder rectangle from the
    ''' percentage and the direction, then builds the text as a path, rotates it about the panel
    ''' centre and fills it. Drawing goes through a Graphics created from the panel, which is
    ''' disposed at the end.
    ''' </summary>
    Private Sub _backgroundPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _backgroundPanel.Paint

        Dim lgb As LinearGradientBrush
        Dim clrFirst As Color
        Dim clrSecond As Color
        Dim panel As Panel = DirectCast(sender, Panel)
        Dim grphx As Graphics = panel.CreateGraphics
        Dim rect As Rectangle
        Dim strToRotate As PointF
        Dim matRotate As New Matrix
        ' The font supplies only its family and style. The size of the text path comes from
        ' fontSize, which is passed to AddString as an em size.
        Dim SpecifiedFont As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
        ' With centre alignment on both axes and a point as the layout origin, AddString lays the
        ' text out around that point rather than starting at it.
        Dim format As New StringFormat(StringFormatFlags.NoWrap)
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        Dim path As New GraphicsPath
        Dim fontSize As Integer = 10
        ' '/' divides as floating point and CInt rounds, so 1 of 3 gives 33 and 2 of 3 gives 67.
        ' A maximum of zero shows no progress.
        Dim percentValue As Integer = If(_maximum = 0, 0, CInt(100 * (_value / _maximum)))

        ' Writes the control name and the percentage to standard output on every paint.
        Console.WriteLine(Name + " " + percentValue.ToString() + "%")

        Select Case _direction
            ' Up: the remainder is a full-width strip at the top, so progress rises from the
            ' bottom. With a height of 100 at 30 percent, the strip is 70 pixels tall from y 0,
            ' leaving the lower 30 pixels in BackColor.
            Case GradientDirection.Up

                grphx.Clear(BackColor)

                If percentValue < 100 Then

                    ' Both gradient stops are ForeColor, so the brush paints one flat colour.
                    clrFirst = ForeColor
                    clrSecond = ForeColor

                    rect = New Rectangle(0, 0, panel.ClientSize.Width, CInt(panel.ClientSize.Height * ((100 - percentValue) / 100)))

                    ' The LinearGradientBrush constructor rejects a rectangle with zero width or
                    ' height. This check therefore skips the fill when rounding collapses the
                    ' strip or the panel has no area.
                    If rect.Width > 0 AndAlso rect.Height > 0 Then
                        lgb = New LinearGradientBrush(rect, clrFirst, clrSecond, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                        grphx.FillRectangle(lgb, rect)
                    End If
                End If

                ' The text path is centred on the panel and rotated 270 degrees about that centre,
                ' so in Up and Down the text reads from bottom to top.
                If (_text IsNot Nothing AndAlso _text.Length > 0) Then
                    grphx.SmoothingMode = SmoothingMode.AntiAlias
                    strToRotate = New PointF(CSng(panel.ClientSize.Width / 2), CSng(panel.ClientSize.Height / 2))
                    path.AddString(_text, SpecifiedFont.FontFamily, CType(SpecifiedFont.Style, Integer), fontSize, strToRotate, format)
                    matRotate.RotateAt(270, strToRotate)
                    path.Transform(matRotate)
                    grphx.FillPath(Brushes.Black, path)
                    SpecifiedFont.Dispose()
                    path.Dispose()
                End If

            ' Down: the remainder strip starts at the height minus its own height, so it sits at
            ' the bottom and progress grows from the top. A height of 100 at 30 percent gives a
            ' strip from y 30 with height 70.
            Case GradientDirection.Down

                grphx.Clear(BackColor)

                If percentValue < 100 Then

                    clrFirst = ForeColor
                    clrSecond = ForeColor

                    rect = New Rectangle((panel.ClientSize.Height - CInt(panel.ClientSize.Height * ((100 - percentValue) / 100))), 0, 0, 0)
                    rect = New Rectangle(0, (panel.ClientSize.Height - CInt(panel.ClientSize.Height * ((100 - percentValue) / 100))), panel.ClientSize.Width, CInt(panel.ClientSize.Height * ((100 - percentValue) / 100)))

                    If rect.Width > 0 AndAlso rect.Height > 0 Then
                        lgb = New LinearGradientBrush(rect, clrFirst, clrSecond, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                        grphx.FillRectangle(lgb, rect)
                    End If

                End If

                If (_text IsNot Nothing AndAlso _text.Length > 0) Then
                    grphx.SmoothingMode = SmoothingMode.AntiAlias
                    strToRotate = New PointF(CSng(panel.ClientSize.Width / 2), CSng(panel.ClientSize.Height / 2))
                    path.AddString(_text, SpecifiedFont.FontFamily, CType(SpecifiedFont.Style, Integer), fontSize, strToRotate, format)
                    matRotate.RotateAt(270, strToRotate)
                    path.Transform(matRotate)
                    grphx.FillPath(Brushes.Black, path)
                    SpecifiedFont.Dispose()
                    path.Dispose()
                End If

            ' Right: the remainder sits at the right edge. A width of 200 at 30 percent gives
            ' CInt(200 * 0.7) = 140, so the rectangle starts at x 60 and the left 60 pixels show
            ' BackColor as progress.
            Case GradientDirection.Right

                grphx.Clear(BackColor)

                If percentValue < 100 Then

                    clrFirst = ForeColor
                    clrSecond = ForeColor

                    rect = New Rectangle((panel.ClientSize.Width - CInt(panel.ClientSize.Width * ((100 - percentValue) / 100))), 0, CInt(panel.ClientSize.Width * ((100 - percentValue) / 100)), panel.ClientSize.Height)

                    If rect.Width > 0 AndAlso rect.Height > 0 Then
                        ' Vertical mode is used for every direction. Because both colours are
                        ' equal, the mode has no visible effect.
                        lgb = New LinearGradientBrush(rect, clrFirst, clrSecond, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

                        grphx.FillRectangle(lgb, rect)
                    End If
                End If

                If (_text IsNot Nothing AndAlso _text.Length > 0) Then
                    grphx.SmoothingMode = SmoothingMode.AntiAlias
                    strToRotate = New PointF(CSng(panel.ClientSize.Width / 2), CSng(panel.ClientSize.Height / 2))
                    path.AddString(_text, SpecifiedFont.FontFamily, CType(SpecifiedFont.Style, Integer), fontSize, strToRotate, format)
                    ' A rotation of 0 leaves the path as laid out, so the text reads horizontally
                    ' in Left and Right.
                    matRotate.RotateAt(0, strToRotate)
                    path.Transform(matRotate)
                    grphx.FillPath(Brushes.Black, path)
                    SpecifiedFont.Dispose()
                    path.Dispose()
                End If

            ' Left: the remainder starts at x 0 with the remaining width, so progress grows from
            ' the right edge towards the left.
            Case GradientDirection.Left

                grphx.Clear(BackColor)

                If percentValue < 100 Then

                    clrFirst = ForeColor
                    clrSecond = ForeColor

                    rect = New Rectangle(0, 0, CInt(panel.ClientSize.Width * ((100 - percentValue) / 100)), panel.ClientSize.Height)

                    If rect.Width > 0 AndAlso rect.Height > 0 Then
                        lgb = New LinearGradientBrush(rect, clrFirst, clrSecond, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

                        grphx.FillRectangle(lgb, rect)
                    End If
                End If

                If (_text IsNot Nothing AndAlso _text.Length > 0) Then
                    grphx.SmoothingMode = SmoothingMode.AntiAlias
                    strToRotate = New PointF(CSng(panel.ClientSize.Width / 2), CSng(panel.ClientSize.Height / 2))
                    path.AddString(_text, SpecifiedFont.FontFamily, CType(SpecifiedFont.Style, Integer), fontSize, strToRotate, format)
                    matRotate.RotateAt(0, strToRotate)
                    path.Transform(matRotate)
                    grphx.FillPath(Brushes.Black, path)
                    SpecifiedFont.Dispose()
                    path.Dispose()
                End If
        End Select

        ' Releases the panel Graphics and the GDI+ objects made above. The brush exists only if a
        ' fill rectangle was actually drawn.
        grphx.Dispose()
        If lgb IsNot Nothing Then lgb.Dispose()
        SpecifiedFont.Dispose()
        path.Dispose()
        format.Dispose()
        matRotate.Dispose()

    End Sub

#End Region

End Class
