''' <summary>
''' Carries thumbnail-creation progress: how many graphs were already built and how many are
''' expected in total.
''' </summary>
Public Class CTCUpdateEventArgs
    Inherits EventArgs

    Public Property ThumbnailsCreated As Integer
    Public Property ThumbnailsTotal As Integer

    Public Sub New(ByVal thumbnailsCreated As Integer, ByVal thumbnailsTotal As Integer)
        Me.ThumbnailsCreated = thumbnailsCreated
        Me.ThumbnailsTotal = thumbnailsTotal
    End Sub
End Class
