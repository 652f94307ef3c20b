Public Class TransparentPanel

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' WS_EX_TRANSPARENT
    ' Specifies that a window created with this style is to be transparent. That is, 
    ' any windows that are beneath the window are not obscured by the window. A 
    ' window created with this style receives WM_PAINT messages only after all 
    ' sibling windows beneath it have been updated.
    Private Const _WS_EX_TRANSPARENT As Integer = &H20

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or _WS_EX_TRANSPARENT

            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Repaints the parent's area under the panel, including child controls, because the panel
    ''' draws no background of its own. Location is in parent coordinates, so the rectangle matches.
    ''' </summary>
    Protected Sub InvalidateEx()
        If Not (Me.Parent Is Nothing) Then
            Me.Parent.Invalidate(New Rectangle(Me.Location, Me.Size), True)
        End If
    End Sub

    ''' <summary>
    ''' Left empty so that nothing is painted over what lies beneath.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' do nothing
    End Sub

End Class
