''' <summary>
''' A user control that shows a QC result as a coloured status icon next to a text label and draws
''' its own border. QCResult loads four icons from embedded resources into shared fields, picks a
''' bitmap for the given colour, frees the previous bitmap and sets the height from the text.
''' QCImage and QCText read back the current state, and BottomLine turns the bottom border on or off
''' in Paint. Until QCResult has run, QCImage returns Nothing because the shared icons are still
''' unset.
''' </summary>
Public Class QCResultControl
    Private Shared _greenIcon As Icon
    Private Shared _yellowIcon As Icon
    Private Shared _redIcon As Icon
    Private Shared _blueIcon As Icon
    Private _bottomLine As Boolean
    Private _resultColor As QCResultColor
    Private Const _GREEN_ICON As String = "Green.ico"
    Private Const _YELLOW_ICON As String = "Yellow.ico"
    Private Const _RED_ICON As String = "Red.ico"
    Private Const _BLUE_ICON As String = "Blue.ico"
    Private Const _HEIGHT_ONE_ROW As Integer = 32
    Private Const _HEIGHT_TWO_ROWS As Integer = 42

    Public Sub QCResult(ByVal resultColor As QCResultColor, ByVal text As String)
        ' The icons are shared by every instance, so only the first call normally loads them; if
        ' any one is missing, all four are reloaded.
        If _greenIcon Is Nothing Or _yellowIcon Is Nothing Or _
            _redIcon Is Nothing Or _blueIcon Is Nothing Then
            _greenIcon = New Icon(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType, _GREEN_ICON))
            _yellowIcon = New Icon(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType, _YELLOW_ICON))
            _redIcon = New Icon(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType, _RED_ICON))
            _blueIcon = New Icon(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType, _BLUE_ICON))
        End If
        _resultColor = resultColor
        ' ToBitmap creates a new bitmap on each call, so the previous one is kept here and
        ' disposed below rather than leaked.
        Dim oldImage As Image = _pictureLabel.Image
        Select Case _resultColor
            Case QCResultColor.Green
                _pictureLabel.Image = _greenIcon.ToBitmap
            Case QCResultColor.Yellow
                _pictureLabel.Image = _yellowIcon.ToBitmap
            Case QCResultColor.Red
                _pictureLabel.Image = _redIcon.ToBitmap
            Case QCResultColor.Blue
                _pictureLabel.Image = _blueIcon.ToBitmap
            Case QCResultColor.None
                _pictureLabel.Image = Nothing
        End Select
        ' For None the new image is Nothing, so the old bitmap is still disposed.
        If oldImage IsNot Nothing AndAlso oldImage IsNot _pictureLabel.Image Then
            oldImage.Dispose()
        End If
        ' Only Environment.NewLine is searched for, so "A" & NewLine & "B" gives height 42 and "A
        ' B" gives 32.
        If text.IndexOf(System.Environment.NewLine) >= 0 Then
            Height = _HEIGHT_TWO_ROWS
        Else
            Height = _HEIGHT_ONE_ROW
        End If
        _label.Text = text
    End Sub

    Public Property BottomLine() As Boolean
        Get
            Return _bottomLine
        End Get
        Set(ByVal Value As Boolean)
            ' Nothing here calls Invalidate, so a change shows on the next repaint.
            _bottomLine = Value
        End Set
    End Property
    Public ReadOnly Property QCImage() As Icon
        Get
            Dim selectedIcon As Icon = Nothing
            Select Case _resultColor
                Case QCResultColor.Green
                    selectedIcon = _greenIcon
                Case QCResultColor.Yellow
                    selectedIcon = _yellowIcon
                Case QCResultColor.Red
                    selectedIcon = _redIcon
                Case QCResultColor.Blue
                    selectedIcon = _blueIcon
            End Select
            If selectedIcon Is Nothing Then
                Return Nothing
            End If
            ' A clone is returned so the caller can dispose it without destroying the shared icon.
            Return CType(selectedIcon.Clone, Icon)
        End Get
    End Property
    Public ReadOnly Property QCText() As String
        Get
            Return _label.Text
        End Get
    End Property

    Private Sub QCResultControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' A zero-width pen always draws one-pixel lines.
        Dim pen As New Pen(Color.Black, 0)
        e.Graphics.DrawLine(pen, 0, _
           0, Width, 0)
        'Left
        e.Graphics.DrawLine(pen, 0, 0, 0, _
           Height)
        'Right
        e.Graphics.DrawLine(pen, Width - 1, _
           0, Width - 1, Height)
        'Bottom
        If _bottomLine Then
            e.Graphics.DrawLine(pen, 0, _
               Height - 1, Width - 1, Height - 1)
        End If
        ' The pen is created on every paint, so it is freed here.
        pen.Dispose()
    End Sub
End Class
