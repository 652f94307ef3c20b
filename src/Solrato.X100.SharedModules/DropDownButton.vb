''' <summary>
''' A button that supports drop-down functionality.
''' </summary>
Public Partial Class DropDownButton
    Inherits System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Decides both the arrow image and which clicks open the drop-down instead of acting as a
    ''' normal click.
    ''' </summary>
    Private _dropDownStyle As Solrato.X100.SharedModules.DropDownStyle
    ''' <summary>
    ''' Set in OnMouseDown, read in OnClick and cleared in OnMouseUp.
    ''' </summary>
    Private _clickedInDropDownZone As Boolean

    Public Event DropDown As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Gets or set the drop-down style.
    ''' </summary>
    Public Property DropDownStyle() As Solrato.X100.SharedModules.DropDownStyle
        Get
            Return _dropDownStyle
        End Get
        Set(ByVal value As Solrato.X100.SharedModules.DropDownStyle)
            _dropDownStyle = value
            SetButtonInterface()
        End Set
    End Property

    Private Sub SetButtonInterface()
        Select Case _dropDownStyle
            Case DropDownStyle.None
                Me.Image = Nothing
            Case DropDownStyle.Simple, DropDownStyle.Always
                ' The image comes from _imageList under the key "simple" and is right-aligned to
                ' mark the drop-down zone.
                Me.Image = _imageList.Images("simple")
                Me.ImageAlign = ContentAlignment.MiddleRight
            Case Else 'can't happen
        End Select
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(mevent)

        Select Case _dropDownStyle
            Case Solrato.X100.SharedModules.DropDownStyle.None
                _clickedInDropDownZone = False
            Case Solrato.X100.SharedModules.DropDownStyle.Simple
                ' The zone is the rightmost 16 pixels; on a 100-pixel-wide button, any X from 84
                ' upward counts.
                If Me.Width - mevent.X <= 16 Then
                    _clickedInDropDownZone = True
                Else
                    _clickedInDropDownZone = False
                End If
            Case Solrato.X100.SharedModules.DropDownStyle.Always
                _clickedInDropDownZone = True
        End Select
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        ' The base call comes first so that the Click it raises still sees the flag; clearing it
        ' afterwards stops a later keyboard click from reusing it.
        MyBase.OnMouseUp(mevent)
        _clickedInDropDownZone = False
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' With Always, every click raises DropDown, including keyboard clicks; the handler
        ' receives Nothing as its EventArgs.
        If _clickedInDropDownZone = True OrElse _dropDownStyle = Solrato.X100.SharedModules.DropDownStyle.Always Then
            RaiseEvent DropDown(Me, Nothing)
        Else
            MyBase.OnClick(e)
        End If
    End Sub
End Class
