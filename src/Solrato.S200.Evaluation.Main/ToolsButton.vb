Imports System.ComponentModel

''' <summary>
''' Fixed-size wrapper around a CustomButton that shows two lines of text and an image, and passes
''' the inner button's clicks on as this control's Click.
''' </summary>
Friend Class ToolsButton
    Inherits UserControl

#Region "Constants"
    ' Should be same as the width & height in the Designer
    Private Const _WIDTH As Integer = 200
    ''' <summary>
    ''' InitializeComponent reads these constants too, so changing them resizes both the designer
    ''' layout and the enforced bounds.
    ''' </summary>
    Private Const _HEIGHT As Integer = 43
#End Region

#Region "Initialization"
    Public Sub New()
        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._customButton.ForeColor = Color.Black
        Me._customButton.BackColor = SystemColors.GradientInactiveCaption
        Me._customButton.ForeColorMouseOver = Me._customButton.ForeColor
        ' Hover, pressed and disabled back colours are derived from BackColor as it stands here,
        ' so BackColor must be set first; changing it later leaves these shades unchanged.
        Me._customButton.BackColorMouseOver = ControlPaint.Light(Me._customButton.BackColor)
        Me._customButton.ForeColorMouseDown = Me._customButton.ForeColor
        Me._customButton.BackColorMouseDown = ControlPaint.LightLight(Me._customButton.BackColor)
        Me._customButton.ForeColorDisabled = Color.DarkGray
        Me._customButton.BackColorDisabled = ControlPaint.Light(Me._customButton.BackColor)
        Me._customButton.EdgeColor = Color.Black
        Me._customButton.EdgeColorMouseOver = Me._customButton.EdgeColor
        Me._customButton.EdgeColorMouseDown = Me._customButton.EdgeColor
        Me._customButton.EdgeColorDisabled = Color.DarkGray
        ' Both lines use the same 9 point face, so the bold main text and regular second line
        ' differ by weight only.
        Me._customButton.Font = New Font("Microsoft Sans Serif", CSng(9), FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        Me._customButton.SecondFont = New Font("Microsoft Sans Serif", CSng(9), FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me._customButton.AllowDrawEnabledImageWhenDisabled = True
    End Sub
#End Region

#Region "ButtonText"
    <Category("Appearance")> _
    Public Property ButtonText() As String
        Get
            ' Return the value stored in the internal CustomButton.Text 
            Return Me._customButton.Text
        End Get
        Set(ByVal Value As String)
            ' Store the passed value in the internal CustomButton.Text 
            Me._customButton.Text = Value
        End Set
    End Property
#End Region

#Region "SecondButtonText"
    <Category("Appearance")> _
   Public Property SecondButtonText() As String
        Get
            ' Return the value stored in the internal CustomButton.SecondText 
            Return Me._customButton.SecondText
        End Get
        Set(ByVal Value As String)
            ' Store the passed value in the internal CustomButton.SecondText 
            Me._customButton.SecondText = Value
        End Set
    End Property
#End Region

#Region "ButtonImage"
    <Category("Appearance")> _
    Public Property ButtonImage() As Image
        Get
            ' Return the value stored in the internal CustomButton 
            Return Me._customButton.Image
        End Get
        Set(ByVal Value As Image)
            ' Store the passed value in the internal CustomButton 
            Me._customButton.Image = Value
        End Set
    End Property
#End Region

#Region "ButtonImageDisabled"
    <Category("Appearance")> _
    Public Property ButtonImageDisabled() As Image
        Get
            ' Return the value stored in the internal CustomButton 
            Return Me._customButton.ImageDisabled
        End Get
        Set(ByVal Value As Image)
            ' Store the passed value in the internal CustomButton 
            Me._customButton.ImageDisabled = Value
        End Set
    End Property
#End Region

#Region "AllowDrawEnabledImageWhenDisabled"
    <Category("Appearance")> _
    Public Property AllowDrawEnabledImageWhenDisabled() As Boolean

        Get
            Return Me._customButton.AllowDrawEnabledImageWhenDisabled
        End Get
        Set(ByVal Value As Boolean)
            Me._customButton.AllowDrawEnabledImageWhenDisabled = Value
        End Set
    End Property
#End Region

#Region "SetBoundsCore"
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, _
                                          ByVal y As Integer, ByVal width As Integer, _
                                          ByVal height As Integer, ByVal specified As BoundsSpecified)
        ' Requested width and height are ignored, so layout, anchoring or the designer can move
        ' this control but never resize it from 200 by 43; the inner button is then stretched to
        ' fill it.
        MyBase.SetBoundsCore(x, y, _WIDTH, _HEIGHT, specified)
        Me._customButton.SetBounds(0, 0, _WIDTH, _HEIGHT)
    End Sub
#End Region

#Region "ClickEvent"
    Private Sub _customButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _customButton.Click
        ' The host sees this control as the sender rather than the inner button, and the original
        ' event arguments are replaced with empty ones.
        Me.OnClick(EventArgs.Empty)
    End Sub
#End Region
End Class
