''' <summary>
''' Event data carrying one Util.ViewType value in a public field.
''' </summary>
Public Class ViewTypeEventArgs
    Inherits EventArgs

    Public viewType As Util.ViewType

    Public Sub New(ByVal viewType As Util.ViewType)

        Me.viewType = viewType

    End Sub

End Class
