Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Microsoft.Win32

#Region "PreviewFile class"
''' <summary>
''' Represents a file that contains previewed 
''' information. Also provides services for 
''' printing and saving the file to disk.
''' </summary>
''' <remarks>RC Internal.</remarks>
Public Class PreviewFile
  Implements IDisposable
  Private _preview As combit.ListLabel14.PreviewFile
  Private _printerName As String
  Private _margins As Printing.Margins = Nothing

  ''' <summary>
  ''' _preview stays Nothing here, so PageCount and SaveAs need one of the other constructors.
  ''' </summary>
  Friend Sub New(ByVal printerName As String)
    _preview = Nothing
    _printerName = printerName
    _margins = Nothing
  End Sub

  Friend Sub New(ByVal preview As combit.ListLabel14.PreviewFile, _
    ByVal printerName As String, _
    ByVal margins As Printing.Margins)
    MyBase.New()
    _preview = preview
    _printerName = printerName
    _margins = margins
  End Sub

  Friend Sub New(ByVal preview As combit.ListLabel14.PreviewFile, _
    ByVal printerName As String)
    MyBase.New()
    _preview = preview
    _printerName = printerName
    _margins = Nothing
  End Sub

  ''' <summary>
  ''' Saves the preview file to disk using specified
  ''' format. The file is not deleted and can still 
  ''' be used after the save.
  ''' </summary>
  ''' <param name="outputFileName">The name of the file
  ''' name to save as.</param>
  ''' <param name="outputFormat">The save format.</param>
  Public Sub SaveAs(ByVal outputFileName As String, ByVal outputFormat As PreviewSaveAsFormats)
    ' Any format other than PDF writes nothing and raises no error.
    Select Case outputFormat
      Case PreviewSaveAsFormats.PDF
        _preview.ConvertTo(outputFileName, "PDF")
    End Select
  End Sub

  ''' <summary>
  ''' Deletes the preview file. The file cannot 
  ''' be used after this call.
  ''' </summary>
  Public Sub Dispose() Implements System.IDisposable.Dispose
    PerformCleanup()
  End Sub

  ''' <summary>
  ''' Gets the page count in the preview file.
  ''' </summary>
  Public ReadOnly Property PageCount() As Integer
    Get
      Return _preview.Count
    End Get
  End Property

  Friend Sub ReloadPreviewFile()
    ' Opens a new instance on the same file name. The old instance is disposed after the new
    ' one opens, and the file stays on disk.
    Dim oldPreview As combit.ListLabel14.PreviewFile = _preview
    _preview = New combit.ListLabel14.PreviewFile(oldPreview.Filename)
    oldPreview.Dispose()
  End Sub

  Friend Sub AppendPreviewFile(ByVal llPreviewFileName As String)
    Dim llPrevFile As New combit.ListLabel14.PreviewFile(llPreviewFileName)

    ' The source file is deleted after its pages are appended, so the given name is unusable
    ' afterwards.
    _preview.Append(llPrevFile)
    llPrevFile.DeleteFiles()
    llPrevFile.Dispose()
    llPrevFile = Nothing
  End Sub

  Friend Sub ReadyGenerating()
    _preview.Close()
  End Sub

  Friend ReadOnly Property PrinterName() As String
    Get
      Return _printerName
    End Get
  End Property

  Friend ReadOnly Property ListLabelPreview() As combit.ListLabel14.PreviewFile
    Get
      Return _preview
    End Get
  End Property

  Friend ReadOnly Property UseMargins() As Boolean
    Get
      ' This is True only with the three-argument constructor, and it replaces the automatic
      ' 50-unit inset.
      Return Not _margins Is Nothing
    End Get
  End Property

  Friend ReadOnly Property Margins() As Printing.Margins
    Get
      Return _margins
    End Get
  End Property

  ''' <summary>
  ''' Does nothing when _preview is Nothing, so repeated Dispose calls or the printer-only
  ''' constructor are tolerated. Failures are logged, never thrown, and _preview is cleared only
  ''' after a successful Dispose.
  ''' </summary>
  Private Sub PerformCleanup()
    Try
      If _preview Is Nothing Then
        Return
      End If

      Try
        _preview.DeleteFiles()
      Catch ex As Exception
        ' If DeleteFiles fails, only the main file name is removed.
        Kill(_preview.Filename)
      End Try

      _preview.Dispose()
      _preview = Nothing
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.LogException(ex)
    End Try
  End Sub
End Class
#End Region

#Region "PreviewPrinter class"
''' <summary>
''' Handles the printout of a preview file. 
''' The printer settings in the specified
''' preview file is used.</summary>
''' <remarks>RC Internal.</remarks>
Public Class PreviewPrinter
  Private _preview As PreviewFile
  Private _currentPageIndex As Integer
  Private WithEvents _printDocument As PrintDocument
  Private _printPageBorders As Boolean = False

  Public Sub New(ByVal preview As PreviewFile)
    MyBase.New()
    _preview = preview
    _printDocument = New PrintDocument()
    _printDocument.PrinterSettings.PrinterName = _preview.PrinterName

    ' If the key or value is absent, page borders stay off.
    Dim rkey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Solrato\ReportControl")
    If Not rkey Is Nothing Then
      _printPageBorders = CBool(rkey.GetValue("PrintPageBorders", False))
      rkey.Close()
    End If
  End Sub

  ''' <summary>
  ''' Starts the printing of the preview file.
  ''' </summary>
  Public Sub Print()
    ' The index is reset so the same instance can print again.
    _currentPageIndex = 0
    _printDocument.Print()
  End Sub

  Private Sub _printDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles _printDocument.PrintPage
    Try
      If abort Then
        e.Cancel = True
        Return
      End If

      ' Mono's PostScript page graphics has no bounds, so its VisibleClipBounds is empty: the whole page is visible there.
      Dim visibleBounds As RectangleF = e.Graphics.VisibleClipBounds
      If visibleBounds.IsEmpty Then visibleBounds = e.PageBounds

      ' Moves the margin origin from page coordinates into the graphics' origin by subtracting
      ' half the non-printable border on each axis. For example, page width 827 and visible
      ' width 787 leave 40, so MarginBounds.Left 100 becomes X 80.
      Dim originalPrintableArea As Rectangle = New Rectangle( _
        CInt(e.MarginBounds.Left - (e.PageBounds.Width - visibleBounds.Width) / 2), _
        CInt(e.MarginBounds.Top - (e.PageBounds.Height - visibleBounds.Height) / 2), _
        e.MarginBounds.Width, _
        e.MarginBounds.Height)

      ' Pick up the actual printers printable area and use as defaul values
      Dim printableArea As New Rectangle( _
        CInt(visibleBounds.X), _
        CInt(visibleBounds.Y), _
        CInt(visibleBounds.Width), _
        CInt(visibleBounds.Height))

      If _preview.UseMargins Then
        ' Explicit margins are measured inside the visible clip area, not from the paper edge.
        printableArea.X = printableArea.X + _preview.Margins.Left
        printableArea.Y = printableArea.Y + _preview.Margins.Top
        printableArea.Width = printableArea.Width - (_preview.Margins.Left + _preview.Margins.Right)
        printableArea.Height = printableArea.Height - (_preview.Margins.Top + _preview.Margins.Bottom)
      Else
        ' Auto adjust printable area
        printableArea.X = printableArea.X + 50
        printableArea.Y = printableArea.Y + 50
        printableArea.Width = printableArea.Width - 100
        printableArea.Height = printableArea.Height - 100

        ' After the 50-unit inset, X and Y move out to the margin origin if that is smaller, and
        ' right and bottom are stretched to the margin edges, so the area covers both
        ' rectangles. With visible 787x1129 the inset gives (50,50,687,1029). A margin rectangle
        ' (80,80,627,969) ends at 707 and 1049, so the inset stays.
        printableArea.X = Math.Min(printableArea.X, originalPrintableArea.X)
        printableArea.Y = Math.Min(printableArea.Y, originalPrintableArea.Y)

        If printableArea.Right < originalPrintableArea.Right Then
          printableArea.Width = originalPrintableArea.Right - printableArea.X
        End If

        If printableArea.Bottom < originalPrintableArea.Bottom Then
          printableArea.Height = originalPrintableArea.Bottom - printableArea.Y
        End If
      End If

      Dim page As combit.ListLabel14.PreviewPage = _preview.ListLabelPreview(_currentPageIndex)
      Dim pageScaleArea As Rectangle = GetPageRectangle(page, printableArea)

      Dim pen As Pen = Nothing
      If _printPageBorders Then
        pen = New Pen(Color.Black)
        e.Graphics.DrawRectangle(pen, printableArea)
        e.Graphics.DrawRectangle(pen, pageScaleArea)
      End If

      Using pageImage As Image = page.GetMetafile()
        e.Graphics.DrawImage(pageImage, pageScaleArea)
      End Using

      ' This is computed before the increment. With 3 pages, index 2 gives 3 < 3, which is False
      ' and ends the job.
      e.HasMorePages = _currentPageIndex + 1 < _preview.ListLabelPreview.Count

      _currentPageIndex += 1

      If Not pen Is Nothing Then
        pen.Dispose()
      End If
    Catch ex As Exception
      ' The exception is logged and rethrown, so the job ends and Print reports the failure to
      ' its caller.
      ExceptionManagement.ExceptionManager.Instance.LogException(ex)
      Throw
    End Try
  End Sub

  Private Sub _printDocument_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles _printDocument.QueryPageSettings
    Try
      ' QueryPageSettings runs before each PrintPage with the same 0-based index, so the
      ' orientation matches the page about to be drawn.
      Dim page As combit.ListLabel14.PreviewPage = _preview.ListLabelPreview(_currentPageIndex)
      e.PageSettings.Landscape = (page.Orientation = combit.ListLabel14.LlOrientation.ll_Orientation_Landscape)
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.LogException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Fits the page into printableArea at PAPER_ASPECT_RATIO (long side over short side) and
  ''' centres it on the trimmed axis. If the ratio were 1.5, a 700x900 portrait area gives 900/700
  ''' ≈ 1.29, below 1.5, so the width becomes 600 and X moves right by 50. CType rounds halves to
  ''' even.
  ''' </summary>
  Private Shared Function GetPageRectangle( _
    ByVal page As combit.ListLabel14.PreviewPage, ByVal printableArea As Rectangle) As Rectangle
    Dim scalingRect As Rectangle

    ' Initialize to the original rectangle
    scalingRect = printableArea

    If page.Orientation = combit.ListLabel14.LlOrientation.ll_Orientation_Portrait Then
      If scalingRect.Height / scalingRect.Width < PAPER_ASPECT_RATIO Then
        Dim newWidth As Integer = CType(scalingRect.Height / PAPER_ASPECT_RATIO, Integer)
        scalingRect.X = scalingRect.Left + CType((scalingRect.Width - newWidth) / 2, Integer)
        scalingRect.Width = newWidth
      Else
        Dim newHeight As Integer = CType(scalingRect.Width * PAPER_ASPECT_RATIO, Integer)
        scalingRect.Y = scalingRect.Top + CType((scalingRect.Height - newHeight) / 2, Integer)
        scalingRect.Height = newHeight
      End If
    Else
      If scalingRect.Width / scalingRect.Height < PAPER_ASPECT_RATIO Then
        Dim newHeight As Integer = CType(scalingRect.Width / PAPER_ASPECT_RATIO, Integer)
        scalingRect.Y = scalingRect.Top + CType((scalingRect.Height - newHeight) / 2, Integer)
        scalingRect.Height = newHeight
      Else
        Dim newWidth As Integer = CType(scalingRect.Height * PAPER_ASPECT_RATIO, Integer)
        scalingRect.X = scalingRect.Left + CType((scalingRect.Width - newWidth) / 2, Integer)
        scalingRect.Width = newWidth
      End If
    End If

    Return scalingRect
  End Function
End Class
#End Region
