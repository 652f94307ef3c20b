' Draws a percentage as a pie on the background panel: a full green disc first, then a red wedge
' over it whose sweep grows with Procent. Setting Procent stores the value and repaints at once.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Syncfusion.Drawing

Public Class CircularGradientProgressbar
    Dim _procent As Int32

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _procent = 50
    End Sub

    Public Property Procent() As Int32
        Get
            Return _procent
        End Get
        Set(ByVal value As Int32)
            _procent = value
            Me.Refresh()

        End Set
    End Property

    Private Sub _backgroundPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _backgroundPanel.Paint
        Dim d As Int32 = System.Math.Min(Me.ClientSize.Width, Me.ClientSize.Height) - 20
        Dim rect As New Rectangle(0, 0, d, d)
        ' Maps percent to degrees, e.g. 25 gives a 90-degree red wedge starting at the 3 o'clock
        ' position and sweeping clockwise.
        Dim angle As Single = (360 * _procent) / 100.0F
        e.Graphics.FillPie(Brushes.Green, rect, 0, 360)
        e.Graphics.FillPie(Brushes.Red, rect, 0, angle)
    End Sub
End Class
