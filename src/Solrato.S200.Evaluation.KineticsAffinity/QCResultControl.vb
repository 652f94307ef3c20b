' A user control that shows a QC result as a coloured status icon beside a text label, framed by
' black lines. The first instance loads the icons from embedded resources into shared fields, and
' all later instances reuse them. QCResult stores the colour, swaps the picture and sets the
' height by the number of text rows. QCImage returns a copy of the icon for the stored colour, and
' Paint draws the frame.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Solrato.ExceptionManagement


Public Class QCResultControl

#Region " Private constants "
 Private Const _GREEN_ICON As String = "Green.ico"
 Private Const _YELLOW_ICON As String = "Yellow.ico"
 Private Const _RED_ICON As String = "Red.ico"
 Private Const _BLUE_ICON As String = "Blue.ico"

 ''' <summary>
 ''' Height for single-line text; the two-row height is used when the text contains a CRLF.
 ''' </summary>
 Private Const _HEIGHT_ONE_ROW As Integer = 32
 Private Const _HEIGHT_TWO_ROWS As Integer = 42
#End Region


#Region " Constructor "

 ''' <summary>
 ''' The icons are shared, so only the first instance reads the resource streams.
 ''' </summary>
 Public Sub New()
   MyBase.New()

   'This call is required by the Windows Form Designer.
   InitializeComponent()

   'Add any initialization after the InitializeComponent() call

   If (_greenIcon Is Nothing) Or _
      (_yellowIcon Is Nothing) Or _
      (_redIcon Is Nothing) Or _
      (_blueIcon Is Nothing) Or _
      (_blankIcon Is Nothing) Then
     '// load the first time the icons
     _greenIcon = New Icon(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType, _GREEN_ICON))
     _yellowIcon = New Icon(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType, _YELLOW_ICON))
     _redIcon = New Icon(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType, _RED_ICON))
     _blueIcon = New Icon(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType, _BLUE_ICON))
     ' A transparent bitmap the size of the green icon, so QCImage has an icon to return for None.
     _blankIcon = Icon.FromHandle(New Bitmap(_greenIcon.Width, _greenIcon.Height).GetHicon())
   End If
 End Sub

#End Region


#Region " Public methods "
 Public Sub QCResult(ByVal resultColor As QCResultColor, ByVal text As String)
   _resultColor = resultColor
   ' ToBitmap makes a new bitmap each time, so the replaced one is disposed below.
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
   ' The identity check keeps the image just assigned from being disposed.
   If (oldImage IsNot Nothing) AndAlso (oldImage IsNot _pictureLabel.Image) Then
     oldImage.Dispose()
   End If
   ' For example, "Pass" gives 32 pixels, while "Pass" & vbCrLf & "Low" gives 42.
   If (text.IndexOf(vbCrLf) >= 0) Then
     Me.Height = _HEIGHT_TWO_ROWS
   Else
     Me.Height = _HEIGHT_ONE_ROW
   End If
   _label.Text = text
 End Sub
#End Region

#Region " Public properties "
 ' BottomLine
 Public Property BottomLine() As Boolean
   Get
     Return _bottomLine
   End Get
   Set(ByVal Value As Boolean)
     _bottomLine = Value
   End Set
 End Property

 ' QCImage
 Public ReadOnly Property QCImage() As Icon
   Get
     Dim icon As Icon = Nothing
     Select Case _resultColor
       Case QCResultColor.Green
         icon = _greenIcon
       Case QCResultColor.Yellow
         icon = _yellowIcon
       Case QCResultColor.Red
         icon = _redIcon
       Case QCResultColor.Blue
         icon = _blueIcon
       Case QCResultColor.None
         icon = _blankIcon
     End Select
     ' The copy lets callers dispose their icon without harming the shared one.
     Return CType(icon.Clone, Icon)
   End Get
 End Property

 ' QCText
 Public ReadOnly Property QCText() As String
   Get
     Return _label.Text
   End Get
 End Property
#End Region


#Region " Private helpers "
 Private Sub QCResultControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
   Try
     ' A zero-width pen always draws one-pixel lines.
     Using pen As New Pen(Color.Black, 0.0!)
       e.Graphics.DrawLine(pen, 0, 0, Me.Width, 0)
       e.Graphics.DrawLine(pen, 0, 0, 0, Me.Height)
       ' Uses Width - 1 because the last visible pixel column is at Width - 1.
       e.Graphics.DrawLine(pen, Me.Width - 1, 0, Me.Width - 1, Me.Height)
       If _bottomLine Then
         e.Graphics.DrawLine(pen, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
       End If
     End Using
   Catch ex As Exception
     ' Painting errors are shown in a dialog owned by the containing form instead of being
     ' rethrown.
     ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
   End Try
 End Sub
#End Region

#Region " private properties "
 Private _bottomLine As Boolean
 Private _resultColor As QCResultColor

 Private Shared _greenIcon As Icon
 Private Shared _yellowIcon As Icon
 Private Shared _redIcon As Icon
 Private Shared _blueIcon As Icon
 Private Shared _blankIcon As Icon
#End Region


End Class
