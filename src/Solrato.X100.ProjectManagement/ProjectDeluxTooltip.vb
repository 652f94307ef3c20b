''' <summary>
''' An owner-drawn tooltip whose content is a bitmap rebuilt each time it pops up. The Popup handler
''' creates the new image, disposes the previous one and sizes the tooltip to match it. The Draw
''' handler paints the background, the border and that image, and the Disposed handler releases the
''' last image. All three handlers share the _image field, so Draw has something to paint only after
''' a Popup has succeeded.
''' </summary>
Public Class ProjectDeluxTooltip
    Inherits ToolTip

    Private _image As Image = Nothing

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal cont As System.ComponentModel.IContainer)
        MyBase.New(cont)
    End Sub


    Private Sub DeluxTooltip_Popup(ByVal sender As Object, ByVal e As PopupEventArgs) Handles MyBase.Popup
        Try
            ' OwnerDraw is switched on at each popup so that the Draw handler below is raised.
            OwnerDraw = True

            ' The new image is built before the old one is disposed. If building it throws, the
            ' previous image stays in place and the tooltip size is left unchanged.
            Dim newImage As Image = Me.GenerateImage(e.AssociatedControl.FindForm)
            If Me._image Is Nothing = False Then
                Me._image.Dispose()
            End If
            _image = newImage

            e.ToolTipSize = New Size(_image.Width, _image.Height)
        Catch ex As Exception
            ' Ignore errors.
        End Try
    End Sub

    Private Sub DeluxTooltip_Draw(ByVal sender As Object, ByVal e As DrawToolTipEventArgs) Handles MyBase.Draw
        Try
            e.DrawBackground()
            e.DrawBorder()

            ' Drawing the user-content
            If Me._image Is Nothing = False Then
                e.Graphics.DrawImage(Me._image, 0, 0)
            End If
        Catch ex As Exception
            ' Ignore errors.
        End Try
    End Sub


    ''' <summary>
    ''' Disposes any created _image (if any).
    ''' </summary>
    Private Sub DeluxTooltip_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        If Me._image Is Nothing = False Then
            Me._image.Dispose()
            Me._image = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Draws onto a fixed 300 by 100 pixel ARGB bitmap using the owning form's font. The caller
    ''' takes ownership of the returned bitmap and must dispose it.
    ''' </summary>
    Private Function GenerateImage(ByVal form As Form) As Image

        ' Creating a bitmap
        Dim image As New Bitmap(300, 100, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

        ' Drawing on the bitmap with the graphics-classes.
        Using g As Graphics = Graphics.FromImage(image)

            Using icon1 As New System.Drawing.Icon("c:\test.ico")
                g.DrawIcon(icon1, 5, 5)
            End Using
            g.DrawString("Contains 13 result files", form.Font, Brushes.Black, 40, 10)
            Using icon2 As New System.Drawing.Icon("c:\test2.ico")
                g.DrawIcon(icon2, 5, 40)
            End Using
            g.DrawString("Contains 12 workflows", form.Font, Brushes.Black, 40, 45)
        End Using

        Return image
    End Function
End Class
