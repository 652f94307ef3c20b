''' <summary>
''' Shows a fit as a small chart image, which is rebuilt from the fit's bitmaps each time Fit is
''' assigned.
''' </summary>
Public Class ThumbnailSmall
    Implements IThumbnail


  Friend Sub New()
    MyBase.New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub
  Private _fit As ModelFit
  Friend Property Settings() As ThumbnailSettings Implements IThumbnail.Settings
  Friend Property Fit() As ModelFit Implements IThumbnail.Fit
    Get
      Return _fit
    End Get
    Set(ByVal value As ModelFit)
      _fit = value
      UpdateData()
    End Set
  End Property

  Friend ReadOnly Property ShowTooltip() As Boolean Implements IThumbnail.ShowTooltip
    Get
      Return True
    End Get
  End Property

  Friend Sub UpdateDataHasChanged() Implements IThumbnail.UpdateDataHasChanged
    ' Assigning Fit to itself runs the setter again, regenerating the image from the current data.
    Fit = Fit
  End Sub

  Private Sub UpdateData()
    _chartPictureBox.Image = _fit.Bitmaps.Create(ThumbnailBitmapType.Small)
  End Sub
End Class
