Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.EvaluationManagement.Calculations
Imports Solrato.S200.Evaluation.Shared
Imports System.Windows.Forms

''' <summary>
''' Enlarged thumbnail card for one ModelFit. Every text, graph and icon position is an absolute
''' pixel offset within the fixed 300 x 360 size.
''' </summary>
Public Class ThumbnailExtended
  Inherits FlowLayoutSelectionItem
  Implements IThumbnail
#Region "Member declarations"

  Private _fit As ModelFit

#End Region

#Region "Constructor and properties"

  ''' <summary>
  ''' Gets or sets the settings to use.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Property Settings() As ThumbnailSettings Implements IThumbnail.Settings

  ''' <summary>
  ''' Gets or sets the Fit to visualize.
  ''' </summary>
  ''' <value></value>
  ''' <returns>ModelFit to visualize.</returns>
  ''' <remarks>Setter triggers a redraw of the control.</remarks>
  Friend Property Fit() As ModelFit Implements IThumbnail.Fit
    Get
      Return _fit
    End Get
    Set(ByVal value As ModelFit)
      ' DrawControl reads _fit without a check, so Fit must be set before the control paints.
      _fit = value
      UpdateDataHasChanged()
    End Set
  End Property

  ''' <summary>
  ''' Gets whether a tooltip should be shown.
  ''' </summary>
  ''' <value></value>
  ''' <returns>Always False.</returns>
  ''' <remarks></remarks>
  Friend ReadOnly Property ShowTooltip() As Boolean Implements IThumbnail.ShowTooltip
    Get
      Return False
    End Get
  End Property

  ''' <summary>
  ''' Creates a new instance
  ''' </summary>
  ''' <remarks>Sets thumbnail size to the extended size.</remarks>
  Public Sub New()
    MyBase.New()
    ' ResizeRedraw repaints the whole card on a size change. DoubleBuffered avoids flicker from
    ' the many separate draw calls.
    Me.SetStyle(ControlStyles.ResizeRedraw, True)
    MyBase.Size = New Size(ThumbnailSettings.EXTENDED_THUMBNAIL_WIDTH, ThumbnailSettings.EXTENDED_THUMBNAIL_HEIGHT)
    Me.DoubleBuffered = True
  End Sub

#End Region

#Region "Methods"
  ''' <summary>
  ''' Indicates that the underlying ModelFit data has changed
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub UpdateDataHasChanged() Implements IThumbnail.UpdateDataHasChanged
    UpdateFitStatusInGuiAccordingToFit()
    Me.Invalidate()
  End Sub

  ''' <summary>
  ''' Paints the control to the graphic area provided by e.
  ''' </summary>
  ''' <param name="pe">A System.Windows.Forms.PaintEventArgs  that contains the 
  ''' event data.</param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
    MyBase.OnPaint(pe)
    ' Passing False lets a caller draw the card onto a surface that already has its own
    ' background.
    DrawControl(pe.Graphics, True) ' fill background by default
  End Sub

  ''' <summary>
  ''' Draws itself to g using the coordinates specified in p.
  ''' </summary>
  ''' <param name="g">Graphic to draw to</param>
  ''' <param name="fillBackground">If true background will be filled before drawing</param>
  ''' <param name="graph">Graph (if any) to use for plotting</param>
  ''' <remarks></remarks>
  Friend Sub DrawControl(ByVal g As Graphics, ByVal fillBackground As Boolean, Optional ByVal graph As Image = Nothing)
    ' Skipped in the designer, where there is no Fit or Settings to read.
    If Not DesignMode Then
      Dim borderPen As New Pen(Color.Black)
      Dim normalFont As New Font("Microsoft Sans Serif", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
      Dim boldFont As New Font(normalFont, FontStyle.Bold)
      Const labelXPos As Single = 15
      Const valueXPos As Single = 66
      Dim fontBrush As Brush = Brushes.Black
      'Draw border
      Dim borderBounds As New Rectangle(3, 3, Me.Width - 6 - 1, Me.Height - 6 - 1)
      If fillBackground Then
        g.FillRectangle(SystemBrushes.Control, borderBounds)
      End If
      g.DrawRectangle(borderPen, borderBounds)
      'Sub draw file description
      g.DrawString("File:", boldFont, fontBrush, labelXPos, 9)
      ' Only the file name is shown, without its folder. Text is clipped at 66 + 223 = 289
      ' pixels, inside the border.
      g.DrawString(System.IO.Path.GetFileName(_fit.FileName), normalFont, fontBrush, New RectangleF(valueXPos, 9, 223, 14))
      g.DrawString("Item:", boldFont, fontBrush, labelXPos, 28)
      g.DrawString(_fit.Item, normalFont, fontBrush, New RectangleF(valueXPos, 28, 223, 14))
      g.DrawString("Ligand:", boldFont, fontBrush, labelXPos, 47)
      g.DrawString(_fit.Ligand, normalFont, fontBrush, New RectangleF(valueXPos, 47, 223, 14))
      g.DrawString("Sample:", boldFont, fontBrush, labelXPos, 67)
      g.DrawString(_fit.Sample, normalFont, fontBrush, New RectangleF(valueXPos, 67, 223, 14))
      g.DrawString("Curve:", boldFont, fontBrush, labelXPos, 86)
      g.DrawString(_fit.ShortCurve, normalFont, fontBrush, New RectangleF(valueXPos, 86, 80, 14))
      g.DrawString("Temperature:", boldFont, fontBrush, 152, 86)
      ' Right edge 248 + 42 = 290, matching the other value boxes.
      g.DrawString(String.Concat(CStr(_fit.Temperature), " ", My.Resources.Resources.UNIT_TEMPERATURE), normalFont, fontBrush, New RectangleF(248, 86, 42, 14))
      'Sub draw model and parameter holder
      g.DrawString("Model:", boldFont, fontBrush, labelXPos, 298)
      g.DrawString(_fit.Model, normalFont, fontBrush, New RectangleF(valueXPos, 298, 223, 14))
      ' Any other parameter type draws no parameter rows.
      Select Case _fit.ParameterType
        Case ModelType.SINGLE_KAKD
          'Draw ka,kd parameters
          g.DrawString(Util.ParamNameString(My.Resources.Resources.KA_NAME, _fit, ParamName.KA), boldFont, fontBrush, labelXPos, 317)
          g.DrawString(Util.ParamValueString(_fit, ParamName.KA), normalFont, fontBrush, New RectangleF(91, 317, 60, 14))
          g.DrawString(Util.ParamNameString(My.Resources.Resources.KD_NAME, _fit, ParamName.KD), boldFont, fontBrush, labelXPos, 336)
          g.DrawString(Util.ParamValueString(_fit, ParamName.KD), normalFont, fontBrush, New RectangleF(91, 336, 60, 14))
          g.DrawString(Util.ParamNameString(My.Resources.Resources.KDAFFINITY_NAME, _fit, ParamName.KD_AFFINITY), boldFont, fontBrush, 167, 317)
          g.DrawString(Util.ParamValueString(_fit, ParamName.KD_AFFINITY), normalFont, fontBrush, New RectangleF(231, 317, 60, 14))

        Case ModelType.MULTIPLE_KAKD
          'Draw multiple ka,kd parameters
          g.DrawString(Util.ParamNameString(My.Resources.Resources.KA1_NAME, _fit, ParamName.KA1), boldFont, fontBrush, labelXPos, 317)
          g.DrawString(Util.ParamValueString(_fit, ParamName.KA1), normalFont, fontBrush, New RectangleF(84, 317, 60, 14))
          g.DrawString(Util.ParamNameString(My.Resources.Resources.KD1_NAME, _fit, ParamName.KD1), boldFont, fontBrush, labelXPos, 336)
          g.DrawString(Util.ParamValueString(_fit, ParamName.KD1), normalFont, fontBrush, New RectangleF(84, 336, 60, 14))
          g.DrawString(Util.ParamNameString(My.Resources.Resources.KA2_NAME, _fit, ParamName.KA2), boldFont, fontBrush, 140, 317)
          g.DrawString(Util.ParamValueString(_fit, ParamName.KA2), normalFont, fontBrush, New RectangleF(217, 317, 60, 14))
          g.DrawString(Util.ParamNameString(My.Resources.Resources.KD2_NAME, _fit, ParamName.KD2), boldFont, fontBrush, 140, 336)
          g.DrawString(Util.ParamValueString(_fit, ParamName.KD2), normalFont, fontBrush, New RectangleF(198, 336, 60, 14))
        Case ModelType.KD_AFFINITY
          'Draw kd affiity parameters
          g.DrawString(Util.ParamNameString(My.Resources.Resources.KDAFFINITY_NAME, _fit, ParamName.KD_AFFINITY), boldFont, fontBrush, 15, 317)
          g.DrawString(Util.ParamValueString(_fit, ParamName.KD_AFFINITY), normalFont, fontBrush, New RectangleF(91, 317, 60, 14))
      End Select

      'Draw graph
      Dim drawImage As Action(Of Image) = Sub(graphToUse As Image) g.DrawImage(graphToUse, 8, 104, Me.Settings.ThumbNailWidth, Me.Settings.ThumbNailHeight)
      If graph Is Nothing Then
        ' A bitmap created here is disposed after drawing. A supplied graph belongs to the
        ' caller and is not disposed.
        Using graphics As Bitmap = _fit.Bitmaps.Create(ThumbnailBitmapType.Standard)
          drawImage(graphics)
        End Using
      Else
        drawImage(graph)
      End If
      'Draw Flag 16x16
      Dim flag As Image = My.Resources.NoFlag
      ' A status not listed keeps the NoFlag image.
      Select Case Fit.FitStatus
        Case FitStatus.Accepted
          flag = My.Resources.AllAnnotations_Complete
        Case FitStatus.Flagged
          flag = My.Resources.Flag
        Case FitStatus.Cleared
          flag = My.Resources.NoFlag
        Case FitStatus.Rejected
          flag = My.Resources.Disable
      End Select
      ' The flag occupies x 273 to 289; the warning dot sits 20 pixels to its left.
      g.DrawImage(flag, 273, 333, 16, 16)
      ' The QC warning dot is shown only for fits that are not accepted, have results and have a
      ' model with a QC warning.
      If Fit.HasResults AndAlso Fit.ModelBase IsNot Nothing AndAlso Fit.ModelBase.HasQCWarning() AndAlso Not Fit.IsAccepted Then
        'Draw yellow dot
        Using iconStream As Stream = Me.GetType.Assembly.GetManifestResourceStream(Me.GetType, "Yellow.ico"), warningIcon As New Icon(iconStream), warningBitmap As Bitmap = warningIcon.ToBitmap
          g.DrawImage(warningBitmap, 253, 333, 16, 16)
        End Using
      End If
      borderPen.Dispose()
      boldFont.Dispose()
      normalFont.Dispose()
    End If

  End Sub

  ''' <summary>
  ''' Group icon handling (green and yellow icons)
  ''' </summary>
  Public Overridable Sub UpdateFitStatusInGuiAccordingToFit()

  End Sub

#End Region

End Class
