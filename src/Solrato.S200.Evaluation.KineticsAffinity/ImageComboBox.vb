''' <summary>
''' A combo box that paints its own rows, each ImageComboBoxItem showing an optional image from the
''' shared ImageList, a bold font when marked and its own text colour. Setting OwnerDrawFixed in the
''' constructor makes the control call OnDrawItem for each row, and there the item's type decides
''' how the row is painted. Items of any other type are drawn as their ToString text. Text always
''' starts one image width from the left edge, so rows with and without an image line up.
''' </summary>
Public Class ImageComboBox
    Inherits ComboBox

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        ' Without OwnerDrawFixed the control never calls OnDrawItem and rows would show only plain
        ' text.
        DrawMode = DrawMode.OwnerDrawFixed
    End Sub


#End Region 'Constructors

    ''' <summary>
    ''' Starts as an empty list because every draw reads _imageList.ImageSize, so the list must not
    ''' be Nothing even before a caller assigns one.
    ''' </summary>
    Private _imageList As New ImageList
    Public Property ImageList() As ImageList
        Get
            Return _imageList
        End Get
        Set(ByVal Value As ImageList)
            _imageList = Value
        End Set
    End Property


    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()
        Dim ForeColor As System.Drawing.Color
        ' Index -1 is the edit area with no selected row; the control's Text is drawn there, still
        ' indented by one image width.
        If e.Index < 0 Then
            Using brush As New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(Text, e.Font, brush, e.Bounds.Left + _imageList.ImageSize.Width, e.Bounds.Top)
            End Using
            Exit Sub
        End If
        If TypeOf (Items(e.Index)) Is ImageComboBoxItem Then
            Dim iitem As ImageComboBoxItem = DirectCast(Items(e.Index), ImageComboBoxItem)
            ' Transparent is the value DefaultValues gives, and it means "use the row's colour",
            ' so selected and normal rows keep their usual contrast.
            If (iitem.ForeColor.Equals(System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Transparent))) Then
                ForeColor = e.ForeColor
            Else
                ForeColor = iitem.ForeColor
            End If
            Dim f As Font
            ' The bold font is created only for marked items and disposed below; e.Font belongs to
            ' the event args and must not be disposed.
            If iitem.Mark Then
                f = New Font(e.Font, FontStyle.Bold)
            Else
                f = e.Font
            End If
            Using brush As New SolidBrush(ForeColor)
                ' An ImageIndex of -1 means no image, but the text keeps the same indent.
                If iitem.ImageIndex <> -1 Then
                    ImageList.Draw(e.Graphics, e.Bounds.Left, e.Bounds.Top, iitem.ImageIndex)
                    e.Graphics.DrawString(iitem.Text, f, brush, e.Bounds.Left + _imageList.ImageSize.Width, e.Bounds.Top)
                Else
                    e.Graphics.DrawString(iitem.Text, f, brush, e.Bounds.Left + _imageList.ImageSize.Width, e.Bounds.Top)
                End If
            End Using
            If iitem.Mark Then f.Dispose()
        Else
            Using brush As New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(Items(e.Index).ToString(), e.Font, brush, e.Bounds.Left + _imageList.ImageSize.Width, e.Bounds.Top)
            End Using
        End If
        ' The base call raises the DrawItem event, so handlers run after this drawing.
        MyBase.OnDrawItem(e)
    End Sub

End Class

''' <summary>
''' Data of one row: text, image index, bold mark, colour and a free Tag for the caller.
''' </summary>
Public Class ImageComboBoxItem

#Region " CONSTRUCTORS "

    Sub New(ByVal text As String)
        DefaultValues()
        _text = text
    End Sub


    Sub New(ByVal text As String, ByVal imageIndex As Integer)
        DefaultValues()
        _text = text
        _imageIndex = imageIndex
    End Sub


    Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal mark As Boolean)
        DefaultValues()
        _text = text
        _imageIndex = imageIndex
        _mark = mark
    End Sub


    Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal mark As Boolean, ByVal foreColor As Drawing.Color)
        DefaultValues()
        _text = text
        _imageIndex = imageIndex
        _mark = mark
        _foreColor = foreColor
    End Sub

    Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal mark As Boolean, ByVal foreColor As Drawing.Color, ByVal tag As Object)
        DefaultValues()
        _text = text
        _imageIndex = imageIndex
        _mark = mark
        _foreColor = foreColor
        _tag = tag
    End Sub


    ''' <summary>
    ''' Every constructor calls this first, so any value not passed is no image (-1), not marked,
    ''' Transparent colour and no tag.
    ''' </summary>
    Private Sub DefaultValues()
        _text = ""
        _imageIndex = -1
        _mark = False
        _foreColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Transparent)
        _tag = Nothing
    End Sub

#End Region 'CONSTRUCTORS

#Region " PUBLIC PROPERTIES "

    Private _text As String
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            _text = Value
        End Set
    End Property

    Private _foreColor As System.Drawing.Color
    Public Property ForeColor() As System.Drawing.Color
        Get
            Return _foreColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _foreColor = Value
        End Set
    End Property

    Private _imageIndex As Integer
    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(ByVal Value As Integer)
            _imageIndex = Value
        End Set
    End Property

    Private _mark As Boolean
    Public Property Mark() As Boolean
        Get
            Return _mark
        End Get
        Set(ByVal Value As Boolean)
            _mark = Value
        End Set
    End Property

    Private _tag As Object
    Public Property Tag() As Object
        Get
            Return _tag
        End Get
        Set(ByVal value As Object)
            _tag = value
        End Set
    End Property

#End Region 'PUBLIC PROPERTIES

#Region " PUBLIC METHODS "

    ''' <summary>
    ''' Returning the text lets the combo box show it wherever it uses an item's string form, such
    ''' as its Text after a selection.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _text
    End Function

#End Region 'PUBLIC METHODS

End Class
