' Shared helpers for the report control: a named log4net logger, module-wide flags and settings,
' removal of a layout file together with its companion files, and reading page orientation from a
' layout's text. It also declares the GDI and print-spooler functions that
' PrepareReportSectionEventArgs uses to build a reference device context.
Option Explicit On 

Imports System.IO
Imports System.Text.RegularExpressions
Imports Solrato.LogManagement
Imports Solrato.ExceptionManagement

Module [Global]
    Friend log As log4net.ILog = LogManager.GetLogger("ReportControl")

    Friend allowDesigner As Boolean = True

    Friend reportStorageDirectory As String
    ''' <summary>
    ''' Square root of 2, about 1.414. Public and not constant, so other code can change it at run
    ''' time.
    ''' </summary>
    Public PAPER_ASPECT_RATIO As Double = Math.Sqrt(2.0)
    Friend abort As Boolean = False

    ''' <summary>
    ''' Besides the given file, deletes siblings with the same base name. For example, "a.lst" also
    ''' removes "a.~lst", "a.lsp" and "a.lsv". Each is checked first, so missing files are skipped.
    ''' </summary>
    Friend Sub DeleteLLFiles(ByVal fileName As String)
        Dim fn As String = Path.Combine(Path.GetDirectoryName(fileName), Path.GetFileNameWithoutExtension(fileName))
        If File.Exists(fileName) Then
            File.Delete(fileName)
        End If
        If File.Exists(fn & ".~" & Path.GetExtension(fileName).TrimStart("."c)) Then
            File.Delete(fn & ".~" & Path.GetExtension(fileName).TrimStart("."c))
        End If
        If File.Exists(fn & ".lsp") Then
            File.Delete(fn & ".lsp")
        End If
        If File.Exists(fn & ".lsv") Then
            File.Delete(fn & ".lsv")
        End If
    End Sub

    ''' <summary>
    ''' Loads the whole layout as text and uses the first PaperFormat.Orientation= entry. A value
    ''' starting with "2" gives Landscape. Any other value, or no entry at all, gives Portrait.
    ''' </summary>
    Friend Function GetPageOrientationFromLstFile(ByVal lstFileName As String) As combit.ListLabel14.LlOrientation
        Dim layout As String = File.ReadAllText(lstFileName)
        Dim orM As Match = Regex.Match(layout, "PaperFormat.Orientation=(?<value>.*)")
        If (orM.Success) Then
            If (orM.Groups(1).Value.StartsWith("2")) Then
                Return combit.ListLabel14.LlOrientation.Landscape
            Else
                Return combit.ListLabel14.LlOrientation.Portrait
            End If
        Else
            Return combit.ListLabel14.LlOrientation.Portrait
        End If
    End Function


    ''' <summary>
    ''' ANSI entry points whose handles are passed as 32-bit Integer values. CreateDC returns 0 on
    ''' failure, which GetReferenceDC checks.
    ''' </summary>
    Friend Declare Function CreateDC Lib "gdi32" Alias "CreateDCA" (ByVal lpDriverName As String, ByVal lpDeviceName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpOutput As String, ByVal lpInitData As Integer) As Integer
    Friend Declare Function DeleteDC Lib "gdi32" (ByVal hDC As Integer) As Integer
    Friend Declare Function OpenPrinter Lib "winspool.drv" Alias "OpenPrinterA" (ByVal pPrinterName As String, ByRef phPrinter As Integer, ByVal pDefault As Integer) As Integer
    Public Declare Function ClosePrinter Lib "winspool.drv" (ByVal hPrinter As Integer) As Integer
End Module
