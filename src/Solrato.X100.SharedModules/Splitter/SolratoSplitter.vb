Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Reflection
Imports System.IO
Imports System.Xml.Serialization

Namespace Splitter

    Partial Public Class SolratoSplitter

        ''' <summary>
        ''' DrawHandle maps Dashed and Dotted by name and casts the other numbers directly to
        ''' ButtonBorderStyle, so for those the number, not the name or the note beside it, decides the drawn style.
        ''' </summary>
        Public Enum Border
            Raised = 3 'ButtonBorderStyle.Outset
            Dashed = 1 'ButtonBorderStyle.Dashed
            Solid = 4 'ButtonBorderStyle.Solid
            Dotted = 2 'ButtonBorderStyle.Dotted
            None = 0 'ButtonBorderStyle.None
            ' Names other callers use for the same styles.
            [Default] = None
            NoBorder = None
            Hidden = None
            Transparent = None
            SingleBorder = Solid
            Borders = Solid
            TopBorder = Solid
            BottomBorder = Solid
            Bottom = Solid
            BorderUpAndBottom = Solid
        End Enum
        Private _border As Border
        Private _image As Bitmap
        Private _highlightedImage As Bitmap
        Private _verticalImage As Bitmap
        Private _horizontalImage As Bitmap
        Private _highligthedVerticalImage As Bitmap
        Private _highligthedHorizontalImage As Bitmap

        ''' <summary>
        ''' Offset of the handle image across the splitter, used only by the Raised style.
        ''' </summary>
        Private Const _START_X_VALUE As Integer = 2
        Private Const _ADJUSTMENT_WIDTH As Integer = 2
        Private Const __ADJUSTMENT_WIDTH_FOR_RAISED_SPLITTER As Integer = 3

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            init()
        End Sub

#Region "Private Methods"

        ''' <summary>Initializes the control.</summary>
        ''' <remarks>Call <c>init</c> by calling the constructor or in general when initializing any additional values.</remarks>
        Private Sub init()
            ' ResizeRedraw repaints the whole control on resize, so the centred handle position is
            ' recomputed.
            GetPictures()
            ResizeRedraw = True

        End Sub

        ''' <summary>Loads the specified image from resource.</summary>
        ''' <remarks>Call <c>GetPicture</c> to get a specific image from a resource stream.</remarks>
        Private Function GetPicture(ByVal pictureStream As Stream, ByVal picture As Bitmap) As Bitmap
            ' Returns Nothing when the resource is missing. The incoming picture value is never
            ' used; only the new bitmap is returned.
            If Not pictureStream Is Nothing Then
                Using source As New Bitmap(pictureStream)
                    picture = New Bitmap(source)
                End Using
                pictureStream.Close()
                Return picture
            End If
            Return Nothing
        End Function

        ''' <summary>Loads the images from resource to show the separators</summary>
        ''' <remarks>Call <c>GetPictures</c> to get relevant images from resource</remarks>
        Private Sub GetPictures()
            ' Resource names are the calling assembly's simple name plus the file name; an
            ' assembly named Foo gives "Foo.SeparatorVertical.bmp". A missing resource leaves its
            ' field Nothing.
            Dim av As Reflection.Assembly = System.Reflection.Assembly.GetCallingAssembly()
            Dim pictureStream As Stream
            Dim s As String = av.GetName().Name
            ' Get the images. (Verical / Horizontal).
            pictureStream = av.GetManifestResourceStream(s & ".SeparatorVertical.bmp")
            _verticalImage = GetPicture(pictureStream, _verticalImage)

            pictureStream = av.GetManifestResourceStream(s & ".SeparatorVerticalHL.bmp")
            _highligthedVerticalImage = GetPicture(pictureStream, _highligthedVerticalImage)

            pictureStream = av.GetManifestResourceStream(s & ".SeparatorHorizontal.bmp")
            _horizontalImage = GetPicture(pictureStream, _horizontalImage)

            pictureStream = av.GetManifestResourceStream(s & ".SeparatorHorizontalHL.bmp")
            _highligthedHorizontalImage = GetPicture(pictureStream, _highligthedHorizontalImage)
        End Sub

        ''' <summary>
        ''' Picks one of four cached images by orientation and highlight state. _image is not
        ''' refreshed when Dock changes, only when this runs again.
        ''' </summary>
        Private Sub SetCorrectPictures(Optional ByVal highligted As Boolean = False)
            If highligted Then
                If IsVertical Then
                    _image = _highligthedVerticalImage
                Else
                    _image = _highligthedHorizontalImage
                End If
            Else
                If IsVertical Then
                    _image = _verticalImage
                Else
                    _image = _horizontalImage
                End If
            End If
        End Sub


        ''' <summary>Draws the handle to the control.</summary>
        ''' <remarks>Call <c>DrawHandle</c> to draw the handles to the control in the correct manner.</remarks>
        Private Sub DrawHandle(ByVal theGraphics As Graphics, ByVal xPos As Integer, ByVal yPos As Integer, ByVal width As Integer, ByVal height As Integer, ByVal style3D As Boolean)
            Dim adjustmentWidth As Integer
            Dim adjustmentHeight As Integer
            If Not _border = 0 Or Not _border = Border.Raised Then
                If IsVertical Then
                    adjustmentWidth = _ADJUSTMENT_WIDTH
                Else
                    adjustmentHeight = _ADJUSTMENT_WIDTH
                End If
            End If

            ' The control resizes itself on every paint, so the splitter thickness follows the
            ' arguments and image rather than any designer value.
            Me.Height = height + adjustmentHeight
            Me.Width = width + adjustmentWidth

            Dim myRect As New Rectangle(0, 0, Me.Width, Me.Height)
            If IsVertical Then
                ' Draws the handle one pixel inside the border line.
                xPos = xPos + 1
                If style3D Then
                    ControlPaint.DrawBorder3D(theGraphics, 0, 0, Me.Width, Me.Height, Border3DStyle.Raised, Border3DSide.Right Or Border3DSide.Left)
                Else
                    If _border = Border.Solid Then
                        ControlPaint.DrawBorder3D(theGraphics, 0, 0, Me.Width, Me.Height, Border3DStyle.Flat, Border3DSide.Right Or Border3DSide.Left)
                    Else
                        ' Only None, Dashed and Dotted reach this cast: Raised always arrives with
                        ' style3D True, and Solid is handled above.
                        ControlPaint.DrawBorder(theGraphics, myRect, System.Drawing.Color.Black, ToButtonBorderStyle(_border))
                    End If
                End If
            Else
                yPos = yPos + 1
                If style3D Then
                    ControlPaint.DrawBorder3D(theGraphics, 0, 0, Me.Width, Me.Height, Border3DStyle.Raised, Border3DSide.Top Or Border3DSide.Bottom)
                Else
                    If _border = Border.Solid Then
                        ControlPaint.DrawBorder3D(theGraphics, 0, 0, Me.Width, Me.Height, Border3DStyle.Flat, Border3DSide.Top Or Border3DSide.Bottom)
                    Else
                        ControlPaint.DrawBorder(theGraphics, myRect, System.Drawing.Color.Black, ToButtonBorderStyle(_border))
                    End If

                End If
            End If
            ' _image must not be Nothing here; it is Nothing when the matching resource was not
            ' found.
            theGraphics.DrawImage(_image, xPos, yPos, _image.Width, _image.Height)
        End Sub

        Private Function ToButtonBorderStyle(ByVal value As Border) As ButtonBorderStyle
            Select Case value
                Case Border.Dashed
                    Return ButtonBorderStyle.Dashed
                Case Border.Dotted
                    Return ButtonBorderStyle.Dotted
                Case Else
                    Return CType(value, ButtonBorderStyle)
            End Select
        End Function

#End Region

#Region "Properties"

        Private Shadows Property Width() As Integer
            Get
                Return MyBase.Width
            End Get
            Set(ByVal Value As Integer)
                MyBase.Width = Value
            End Set
        End Property

        ' Overwrite only borderstyle to implement new styles.
        Public Shadows Property BorderStyle() As Border
            Get
                Return _border
            End Get
            Set(ByVal Value As Border)
                _border = Value
            End Set
        End Property

        ''' <summary>Returns true if the control is vertical.</summary>
        ''' <remarks>Return <c>True</c> if the control is vertical.</remarks>
        Private ReadOnly Property IsVertical() As Boolean
            Get
                ' Only Left and Right docking count as vertical; Top, Bottom, Fill and None all
                ' draw the horizontal image.
                Return Dock = DockStyle.Left Or Dock = DockStyle.Right
            End Get
        End Property

#End Region

#Region "Event Methods"

        ''' <summary>Handles the painting of the control.</summary>
        ''' <remarks>Call <c>OnPaint</c> when the Splitter is to be drawn, called automatically by windows.</remarks>
        Protected Overrides Sub OnPaint(ByVal paintEvent As PaintEventArgs)
            Dim theGraphics As Graphics = paintEvent.Graphics
            Dim middle As Integer

            MyBase.OnPaint(paintEvent)

            'since middle divider never was set, it means it is never mouse clicked and dragged.
            'only for the first draw paint, not for the subsequent one
            If _image Is Nothing Then
                SetCorrectPictures()
            End If


            If _border = Border.Raised Then
                ' Draw a "equal pretty" splitter.
                If IsVertical Then
                    ' "/" divides as floating point and CType rounds to nearest even: height 201
                    ' with a 20 px image gives 100.5 - 10 = 90.5, rounded to 90.
                    middle = CType(Me.Height / 2 - _image.Height / 2, Integer)
                    ' The thickness comes from the image height plus 3, plus the 2 added in
                    ' DrawHandle: a 10 px image makes the splitter 15 px wide.
                    DrawHandle(theGraphics, _START_X_VALUE, middle, _image.Height + __ADJUSTMENT_WIDTH_FOR_RAISED_SPLITTER, Me.Height, True)
                Else
                    middle = CType(Me.Width / 2 - _image.Width / 2, Integer)
                    DrawHandle(theGraphics, middle, _START_X_VALUE, Me.Width, _image.Height + __ADJUSTMENT_WIDTH_FOR_RAISED_SPLITTER, True)
                End If
            Else
                If IsVertical Then
                    middle = CType(Me.Height / 2 - _image.Height / 2, Integer)
                    DrawHandle(theGraphics, 0, middle, _image.Width, Me.Height, False)
                Else
                    middle = CType(Me.Width / 2 - _image.Width / 2, Integer)
                    DrawHandle(theGraphics, middle, 0, Me.Width, _image.Height, False)
                End If
            End If

            paintEvent.Dispose()
        End Sub

        ''' <summary>
        ''' Refresh repaints at once, so the highlighted image appears while the pointer is still
        ''' entering.
        ''' </summary>
        Private Sub SolratoSplitter_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
            SetCorrectPictures(True)
            Refresh()
        End Sub

        Private Sub SolratoSplitter_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave
            SetCorrectPictures()
            Refresh()
        End Sub

#End Region

    End Class
End Namespace
