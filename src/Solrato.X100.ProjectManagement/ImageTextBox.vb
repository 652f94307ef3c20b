Imports System.ComponentModel

''' <summary>
''' A text box with a small image in front of the text (the selected folder in SaveAsDialogBox).
''' ControlReadOnly makes the text read-only.
''' </summary>
Public Class ImageTextBox
    Inherits UserControl

    Private WithEvents _pictureBox As New PictureBox
    Private WithEvents _textBox As New TextBox

    ''' <summary>
    ''' Adding the text box before the picture box makes the picture box dock first and take its
    ''' 20-pixel left strip, so the Fill-docked text box gets the remaining width instead of
    ''' covering the image.
    ''' </summary>
    Public Sub New()
        _pictureBox.SizeMode = PictureBoxSizeMode.CenterImage
        _pictureBox.Dock = DockStyle.Left
        _pictureBox.Width = 20
        _textBox.Dock = DockStyle.Fill
        _textBox.BorderStyle = BorderStyle.None
        ' The border is drawn by the control rather than the inner text box, so the image sits
        ' inside the same border as the text.
        BorderStyle = BorderStyle.Fixed3D
        BackColor = SystemColors.Window
        Controls.Add(_textBox)
        Controls.Add(_pictureBox)
    End Sub

    Public Property Image() As Image
        Get
            Return _pictureBox.Image
        End Get
        Set(ByVal value As Image)
            _pictureBox.Image = value
        End Set
    End Property

    ''' <summary>
    ''' UserControl hides Text from the designer, so these attributes show it and save it.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return _textBox.Text
        End Get
        Set(ByVal value As String)
            _textBox.Text = value
        End Set
    End Property

    Public Property ControlReadOnly() As Boolean
        Get
            Return _textBox.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            _textBox.ReadOnly = value
            ' A read-only TextBox normally turns grey, so its background is reset to match the
            ' control.
            _textBox.BackColor = SystemColors.Window
        End Set
    End Property

End Class
