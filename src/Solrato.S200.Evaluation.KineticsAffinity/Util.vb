' Collects helpers for kinetics and affinity evaluation: drawing a native chart control into
' metafiles, bitmaps and the clipboard; reading and setting its axis ranges for thumbnails;
' filtering model fits and formatting their parameters for tables and tooltips; reading ligand
' keywords from curves; and storing rectangles in XML sections. All chart output goes through
' mycChartDraw, which fills a RECT and calls the native draw entry. GetMaxPreferredScale computes
' a combined range that SetChartScales can apply, and SetChartScales skips an axis whose range is
' NaN. The axis helpers select an axis through AxisId before they touch AxisMin or AxisMax, so the
' order of those assignments matters.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml

Imports AxBchartLib
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.XmlManagement

Public Module Util
    ' The message and name helpers of the S200 shared part, under this part's Util.
    Public Function EvalMessageBox(ByVal prompt As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return [Shared].Util.EvalMessageBox(prompt, buttons, icon)
    End Function

    Public Function EvalMessageBox(ByVal owner As IWin32Window, ByVal prompt As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return [Shared].Util.EvalMessageBox(owner, prompt, buttons, icon)
    End Function

    Public Function IsNameValid(ByVal entryName As String, ByVal name As String, ByVal maxLength As Integer) As Boolean
        Return [Shared].Util.IsNameValid(entryName, name, maxLength)
    End Function

    Public Function ValidateItemName(ByVal entryName As String, ByRef tb As TextBox, ByVal nameService As IVerifyItemName) As Boolean
        Return [Shared].Util.ValidateItemName(entryName, tb, nameService)
    End Function

    Public Function ColorToUint32(ByVal color As Color) As UInt32
        Return [Shared].Util.ColorToUint32(color)
    End Function

    ''' <summary>
    ''' Element names written by SaveRectangleF and read by OpenRectangleF; renaming any of them
    ''' makes previously saved rectangles unreadable.
    ''' </summary>
    Const _X_NODE As String = "x"
    Const _Y_NODE As String = "y"
    Const _WIDTH_NODE As String = "width"
    Const _HEIGHT_NODE As String = "height"

    Public Enum ViewType
        List
        ThumbSmall
        ThumbStandard
        ThumbExtended
        kakd
        KD
        None
    End Enum

#Region " Structures and Constants "

    ''' <summary>
    ''' Native draw entry of the chart control, renamed so that the Friend Sub of the same name can
    ''' wrap it. The call inside that Sub resolves to this declaration because its argument list
    ''' (two handles, a RECT and an IntPtr) matches only this overload.
    ''' </summary>
    Private Declare Function mycChartDraw Lib "BChart5.ocx" _
    Alias "cChartDraw" (ByVal hMetaDC As IntPtr, _
                        ByVal hDC As IntPtr, _
                        ByVal lCh As Integer, _
                        ByRef lprcDev As Bchart5.RECT, _
                        ByVal lprcLog As IntPtr, _
                        ByVal bUseCurrentMapping As Integer) As Integer

    ''' <summary>
    '''   Создает метафайл в памяти
    ''' </summary>
    ''' <returns>Метафайл</returns>
    Public Function CreateMetaFile(ByVal chart As AxBchart, _
                            ByVal imageHeight As Integer, _
                            ByVal imageWidth As Integer) As System.Drawing.Imaging.Metafile
        ' The native call returns a raw enhanced-metafile handle. Passing True to the Metafile
        ' constructor makes the Metafile delete that handle when it is disposed, so the caller
        ' owns only the returned Metafile.
        Dim hDC = Bchart5.cChartCreateMemEMF(chart.lChart, 0, imageWidth, imageHeight)

        CreateMetaFile = New System.Drawing.Imaging.Metafile(New IntPtr(hDC), True)
    End Function

    Friend Function CreateBitmap(ByVal chart As AxBchart, _
                                 ByVal imageHeight As Integer, _
                                 ByVal imageWidth As Integer) As Bitmap

        ' The caller owns and must dispose the returned bitmap. The chart is drawn at the bitmap's
        ' full size from its top-left corner.
        Dim image As New Bitmap(imageWidth, imageHeight)
        Dim graph = Graphics.FromImage(image)
        Dim ptr = graph.GetHdc()
        mycChartDraw(ptr, chart.lChart, 0, 0, imageWidth, imageHeight)
        ' The device context must be released before the Graphics is disposed and before the
        ' bitmap is used elsewhere; until then GDI+ does not see what the native draw wrote.
        graph.ReleaseHdc(ptr)
        graph.Dispose()

        Return image
    End Function

    Public Sub ChartClear( _
                    ByVal chart As AxBchartLib.AxBchart)
        ' Curves, points, cursors and selections are deleted in that order. A nonzero native
        ' result counts as failure and throws with the name of the failing call; deletions that
        ' already succeeded are not undone.
        If (Bchart5.cCrvDeleteAll(chart.lChart) <> 0) Then
            Throw New ExceptionManagement.SolratoException("cCrvDeleteAll failed")
        End If
        If (Bchart5.cPointRemoveAll(chart.lChart) <> 0) Then
            Throw New ExceptionManagement.SolratoException("cPointRemoveAll failed")
        End If
        If (Bchart5.cCursorDeleteAll(chart.lChart) <> 0) Then
            Throw New ExceptionManagement.SolratoException("cCursorDeleteAll failed")
        End If
        If Bchart5.cSelDeleteAll(chart.lChart) <> 0 Then
            Throw New ExceptionManagement.SolratoException("cSelDeleteAll failed")
        End If
    End Sub

    ''' <summary>
    ''' Turns a left/top/width/height box into the native RECT. For example, left 0, top 0, width
    ''' 400, height 300 gives right 400 and bottom 300. The same DC is passed as both target
    ''' handles, with no logical rectangle and with 0 for bUseCurrentMapping.
    ''' </summary>
    Friend Sub mycChartDraw(ByVal hDC As IntPtr, _
                            ByVal lCh As Integer, _
                            ByVal left As Integer, _
                            ByVal top As Integer, _
                            ByVal width As Integer, _
                            ByVal height As Integer)
        Dim rect As BChart5.RECT
        rect.top = top
        rect.left = left
        rect.bottom = top + height
        rect.right = left + width
        mycChartDraw(hDC, hDC, lCh, rect, IntPtr.Zero, 0)
    End Sub

#End Region

    ''' <summary>
    ''' Reads the range of axis 0 as the horizontal extent and axis 2 as the vertical extent. For
    ''' example, axis 0 at 0..100 and axis 2 at -5..20 give X 0, Y -5, Width 100, Height 25. As a
    ''' side effect, the chart is left with AxisId set to 2.
    ''' </summary>
    Friend Function GetChartScales(ByVal chart As AxBchart) As System.Drawing.RectangleF
        chart.AxisId = 0
        Dim left As Single = chart.AxisMin
        Dim right As Single = chart.AxisMax
        chart.AxisId = 2
        Dim top As Single = chart.AxisMin
        Dim bottom As Single = chart.AxisMax
        Return New RectangleF(left, top, right - left, bottom - top)
    End Function

    Friend Sub SetChartScales( _
        ByVal settings As ThumbnailScaleSettings, _
        ByVal chart As AxBchartLib.AxBchart, _
        ByVal newSize As System.Drawing.RectangleF)
        With chart
            ' Because VB's Not binds looser than =, this test reads as XScaleMode <> 0. A NaN left
            ' edge, which GetMaxPreferredScale returns when no fit contributed, leaves the axis
            ' unchanged. And evaluates both sides here.
            If Not (settings.XScaleMode) = 0 And Not Single.IsNaN(newSize.Left) Then
                .AxisId = 0
                .AxisMin = newSize.Left
                .AxisMax = newSize.Right
                .AxisMinor = -1
                .AxisMajor = -1
            End If
            ' The Y axis uses the rectangle's Top as its minimum and Bottom as its maximum,
            ' matching the layout that GetChartScales produces.
            If Not (settings.YScaleMode) = 0 And Not Single.IsNaN(newSize.Bottom) Then
                .AxisId = 2
                .AxisMin = newSize.Top
                .AxisMax = newSize.Bottom
                .AxisMinor = -1
                .AxisMajor = -1
            End If
            ' We need to tell the chart to redraw, otherwise it is not finished when we try to get the metafile.
            .Refresh()
        End With
    End Sub

    Friend Sub SetChartScales( _
        ByVal settings As ThumbnailSettings, _
        ByVal fit As ModelFit, _
        ByVal currChart As AxBchartLib.AxBchart)
        ' The scale settings depend on the fit's thumbnail plot type, so fits shown as different
        ' plot types can get different ranges. The chart is touched only when at least one axis
        ' mode is nonzero, and the range then comes from CurrentScales.
        Dim scaleSettings = settings.GetScaleSettings(fit.ThumbnailPlotType())
        If scaleSettings.XScaleMode <> 0 OrElse scaleSettings.YScaleMode <> 0 Then
            SetChartScales(scaleSettings, currChart, scaleSettings.CurrentScales())
        End If
    End Sub

    ''' <summary>
    ''' Builds the union of the preferred graph ranges of the fits that are shown: included fits
    ''' that are either not kinetics summaries or are checked in the summary. Each bound starts as
    ''' NaN, so the first qualifying fit seeds all four; later fits only widen them. With null, an
    ''' empty array or no qualifying fit, every bound stays NaN.
    ''' </summary>
    Friend Function GetMaxPreferredScale( _
    ByVal settings As ThumbnailSettings, _
    ByVal fits() As ModelFit _
    ) As RectangleF
        Dim totalleft As Single = Single.NaN
        Dim totalright As Single = Single.NaN
        Dim totaltop As Single = Single.NaN
        Dim totalbottom As Single = Single.NaN
        If Not fits Is Nothing Then
            For Each fit In fits
                If fit.Included Then
                    If Not fit.IsKineticsSummary OrElse fit.IsCheckedInKineticsSummary Then
                        Dim sett As ThumbnailScaleSettings = settings.GetScaleSettings(fit.ThumbnailPlotType())
                        ' Example: preferred X ranges 0..100 and then -10..80 give a left of -10
                        ' and a right of 100. When the axis mode is SameManual, a bound that would
                        ' move takes the manual limit instead of the fit's value. Or evaluates
                        ' both operands, and a NaN on the fit side never passes the comparison.
                        If fit.PreferredGraphScale.Left < totalleft Or Single.IsNaN(totalleft) Then
                            If sett.XScaleMode() = ThumbnailScaleMode.SameManual Then
                                'set to manual value
                                totalleft = sett.XManualMin()
                            Else
                                totalleft = fit.PreferredGraphScale.Left
                            End If
                        End If
                        If fit.PreferredGraphScale.Right > totalright Or Single.IsNaN(totalright) Then
                            If sett.XScaleMode() = ThumbnailScaleMode.SameManual Then
                                'set to manual value
                                totalright = sett.XManualMax()
                            Else
                                totalright = fit.PreferredGraphScale.Right
                            End If
                        End If
                        If fit.PreferredGraphScale.Top < totaltop Or Single.IsNaN(totaltop) Then
                            If sett.YScaleMode() = ThumbnailScaleMode.SameManual Then
                                'set to manual value
                                totaltop = sett.YManualMin()
                            Else
                                totaltop = fit.PreferredGraphScale.Top
                            End If
                        End If
                        If fit.PreferredGraphScale.Bottom > totalbottom Or Single.IsNaN(totalbottom) Then
                            If sett.YScaleMode() = ThumbnailScaleMode.SameManual Then
                                'set to manual value
                                totalbottom = sett.YManualMax()
                            Else
                                totalbottom = fit.PreferredGraphScale.Bottom
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Width and height are max minus min, so any NaN bound makes the matching size NaN as
        ' well.
        Return New RectangleF(totalleft, totaltop, totalright - totalleft, totalbottom - totaltop)
    End Function


    ''' <summary>
    ''' The result is a deferred LINQ query, so the filters run each time it is enumerated and see
    ''' the fits' state at that moment. The two plot modes keep only checked, included fits of the
    ''' matching model type whose plotted parameters have OK status. Selection returns the input
    ''' unfiltered, and any other mode returns an empty sequence.
    ''' </summary>
    Public Function FitsQuery(ByVal modelFits As IEnumerable(Of ModelFit), ByVal mode As TableMode) As IEnumerable(Of ModelFit)
        Select Case mode
            Case TableMode.KaKdPlot
                Return modelFits.Where(Function(m) m.IsCheckedInKineticsSummary AndAlso m.Included AndAlso m.ParameterType = ModelType.SINGLE_KAKD AndAlso
                        m.ModelBase.GetParameterStatus("ka", "1/Ms") = ParameterResultStatus.OK AndAlso
                        m.ModelBase.GetParameterStatus("kd", "1/s") = ParameterResultStatus.OK)
            Case TableMode.KDplot
                Return modelFits.Where(Function(m) m.IsCheckedInKineticsSummary AndAlso m.Included AndAlso m.ParameterType = ModelType.KD_AFFINITY AndAlso
                        m.ModelBase.GetParameterStatus("KD", "M") = ParameterResultStatus.OK)
            Case TableMode.Selection
                Return modelFits
            Case Else
                Return Enumerable.Empty(Of ModelFit)()
        End Select
    End Function


    ''' <summary>
    ''' A Ligand keyword with a non-empty value wins. Otherwise the first keyword whose key contains
    ''' "_Ligand" (case-sensitive) is used, for example a key such as "A_Ligand". If there is none,
    ''' the result is an empty string.
    ''' </summary>
    Public Function LigandName(ByVal curve As CurveItem) As String
        Dim keyword As KeywordItem = curve.GetKeyword(KeywordType.Ligand)
        If Not keyword Is Nothing AndAlso Not String.IsNullOrEmpty(keyword.Value) Then
            Return keyword.Value
        End If
        Dim keywordValue As String = (From k As KeywordItem In curve.KeyWords
                                   Where k.Key.Contains("_Ligand")).Select(Function(k) k.Value).DefaultIfEmpty(String.Empty).First()
        Return keywordValue
    End Function

    ''' <summary>
    ''' The shared lookup is called with preferStorage False. A missing level is returned as -1, so
    ''' callers must treat negative values as "no level".
    ''' </summary>
    Public Function LigandLevel(ByVal curve As CurveItem, ByVal dataReader As DataReader) As Double
        Dim preferStorage As Boolean = False
        Dim level As Double? = Global.Solrato.S200.Evaluation.Shared.Util.GetLigandLevel(dataReader, curve, preferStorage)
        Return If(level.HasValue, level.Value, -1)
    End Function

    ''' <summary>
    ''' True only when every bit of flag is also set in instance. For example, with instance bits
    ''' 0101, flag 0100 gives True and flag 0110 gives False. A zero flag always gives True.
    ''' </summary>
    Public Function HasFlag(ByVal instance As ApplyTo, ByVal flag As ApplyTo) As Boolean
        Return (instance And flag) = flag
    End Function


    ''' <summary>
    ''' The item's Tag stores its original text on the first call, and hiding blanks the text as
    ''' well as hiding the item. Because Tag is reserved for this, an item whose Tag already holds
    ''' another value gets CStr of that value as its text when shown.
    ''' </summary>
    Public Sub SetVisibility(ByVal instance As ToolStripItem, ByVal visible As Boolean)
        If instance.Tag Is Nothing Then
            instance.Tag = instance.Text
        End If
        If visible Then
            instance.Text = CStr(instance.Tag)
            instance.Visible = True
        Else
            instance.Text = String.Empty
            instance.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the MD5 of the UTF-8 bytes as 32 lowercase hex characters: 16 bytes, each formatted
    ''' with "x2". A null input throws, while an empty string hashes normally.
    ''' </summary>
    Function GetMd5Hash(ByVal input As String) As String
        If (input Is Nothing) Then
            Throw New ArgumentNullException("input")
        End If

        Using md5Hash As MD5 = MD5.Create()
            ' Convert the input string to a byte array and compute the hash. 
            Dim data() As Byte = md5Hash.ComputeHash(Encoding.UTF8.GetBytes(input))

            ' Create a new Stringbuilder to collect the bytes 
            ' and create a string.
            Dim sBuilder As New StringBuilder()

            ' Loop through each byte of the hashed data  
            ' and format each one as a hexadecimal string. 
            Dim i As Integer
            For i = 0 To data.Length - 1
                sBuilder.Append(data(i).ToString("x2"))
            Next

            ' Return the hexadecimal string. 
            Return sBuilder.ToString()
        End Using
    End Function

#Region "Open/Save - Property lists"

    ''' <summary>
    ''' The element is built by string concatenation without escaping, so name must already be a
    ''' valid XML element name.
    ''' </summary>
    Public Function CreateSection(ByVal name As String, ByVal document As XmlDocument) As XmlSection
        Return New XmlSection("<" & name & "></" & name & ">", document)
    End Function

    Public Function CreateSection(ByVal document As XmlDocument) As XmlSection
        Return CreateSection("section", document)
    End Function

    Public Function CreateSection(ByVal node As XmlNode) As XmlSection
        Return New XmlSection(node)
    End Function

    ''' <summary>
    ''' With unit "1/s" and name "kd" the result is "kd (1/s) :". A null or empty unit gives "kd:"
    ''' with no space before the colon.
    ''' </summary>
    Public Function ParamNameString(ByVal name As String, ByVal fit As ModelFit, ByVal param As ParamName) As String
        Dim unit As String = fit.ParameterUnit(param)
        If unit Is Nothing OrElse unit.Length = 0 Then
            Return name & ":"
        End If
        Return name & " (" & unit & ") :"
    End Function

    ''' <summary>
    ''' Maps every known status to display text. OK values are shown with four significant digits,
    ''' and an unlisted status throws. The overload below repeats the same mapping but formats OK
    ''' values with a caller-given format, so a new status must be added to both.
    ''' </summary>
    Public Function ParamValueString(ByVal fit As ModelFit, ByVal param As ParamName) As String
        Dim paramValue As ParameterResult = fit.ParameterValue(param)
        Select Case paramValue.Status()
            Case ParameterResultStatus.OK
                Return NumberFormatter.FormatToSignificantDigits(paramValue.Value, 4, Nothing)
            Case ParameterResultStatus.FitNotAvailable
                Return String.Empty
            Case ParameterResultStatus.ParameterNotAvailable
                Return "N/A"
            Case ParameterResultStatus.ParameterLocal
                Return My.Resources.LOCALFIT_TEXT
            Case ParameterResultStatus.ParameterConstant
                Return My.Resources.CONSTANT_TEXT
            Case ParameterResultStatus.MultipleValues
                Return My.Resources.MULTIPLE_VALUES_TEXT
            Case Else
                Throw New InvalidOperationException("Invalid status.")
        End Select
    End Function

    Public Function ParamValueString(ByVal format As EnumsAndHelp.PrmFormat, ByVal result As ParameterResult) As String
        Select Case result.Status()
            Case ParameterResultStatus.OK
                Return FormatParameterValue.FormatValue(result.Value, format)
            Case ParameterResultStatus.FitNotAvailable
                Return String.Empty
            Case ParameterResultStatus.ParameterNotAvailable
                Return "N/A"
            Case ParameterResultStatus.ParameterLocal
                Return My.Resources.LOCALFIT_TEXT
            Case ParameterResultStatus.ParameterConstant
                Return My.Resources.CONSTANT_TEXT
            Case ParameterResultStatus.MultipleValues
                Return My.Resources.MULTIPLE_VALUES_TEXT
            Case Else
                Throw New InvalidOperationException("Invalid status.")
        End Select
    End Function

#End Region

#Region "Tooltips" ' ==================================================================================

    ''' <summary>
    ''' Produces Ligand, Sample and Model lines followed by the model's parameter lines, with each
    ''' label separated from its value by a tab and lines joined by vbLf. A model type outside the
    ''' three listed adds no parameter lines, and the text then ends with a trailing vbLf.
    ''' </summary>
    Public Function FitToTooltip(ByVal fit As ModelFit) As String
        Dim fitParams As String = ""
        Select Case fit.ParameterType
            Case ModelType.SINGLE_KAKD
                fitParams = ParamToTooltip(My.Resources.KA_NAME, fit, ParamName.KA) & vbLf &
                            ParamToTooltip(My.Resources.KD_NAME, fit, ParamName.KD)
            Case ModelType.MULTIPLE_KAKD
                fitParams = ParamToTooltip(My.Resources.KA1_NAME, fit, ParamName.KA1) & vbLf &
                            ParamToTooltip(My.Resources.KD1_NAME, fit, ParamName.KD1) & vbLf &
                            ParamToTooltip(My.Resources.KA2_NAME, fit, ParamName.KA2) & vbLf &
                            ParamToTooltip(My.Resources.KD2_NAME, fit, ParamName.KD2)
            Case ModelType.KD_AFFINITY
                fitParams = ParamToTooltip(My.Resources.KDAFFINITY_NAME, fit, ParamName.KD_AFFINITY)
        End Select
        Return "Ligand:" & vbTab & fit.Ligand & vbLf &
               "Sample:" & vbTab & fit.Sample & vbLf &
               "Model: " & vbTab & fit.Model & vbLf &
               fitParams
    End Function

    ''' <summary>
    ''' Yields one tooltip line such as "kd (1/s) :" plus a tab and the formatted value.
    ''' </summary>
    Private Function ParamToTooltip(ByVal name As String, ByVal fit As ModelFit, ByVal param As ParamName) As String
        Return ParamNameString(name, fit, param) & vbTab & ParamValueString(fit, param)
    End Function

#End Region ' Tooltips

    ''' <summary>
    ''' Looks at only one curve per cycle, the one AnyCurve returns, and stops at the first cycle
    ''' whose keyword value parses as an invariant-culture float. For example, "1.5e-9" counts,
    ''' while "n/a" or "1,5" do not. No cycles, or no parseable value, gives False.
    ''' </summary>
    Public Function DoesKeywordExist(ByVal dataReader As DataReader, ByVal keywordType As KeywordType) As Boolean
        For Each cycle As CycleItem In dataReader.Cycles
            Dim key As KeywordItem = cycle.Curves.AnyCurve().GetKeyword(keywordType)
            If key IsNot Nothing Then
                Dim val As Double = 0
                If Double.TryParse(key.Value, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, val) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Adds one child section named name that holds x, y, width and height. OpenRectangleF must be
    ''' called with the same name to read it back.
    ''' </summary>
    Public Sub SaveRectangleF( _
            ByVal section As XmlSection, _
            ByVal name As String, _
            ByVal rect As RectangleF)
        Dim document As XmlDocument = section.Document()
        Dim rectSection As XmlSection = CreateSection(name, document)
        With rectSection
            .AddChildNode(_X_NODE, rect.X)
            .AddChildNode(_Y_NODE, rect.Y)
            .AddChildNode(_WIDTH_NODE, rect.Width)
            .AddChildNode(_HEIGHT_NODE, rect.Height)
        End With
        section.AddChildSection(rectSection)
    End Sub

    Public Function OpenRectangleF( _
            ByVal section As XmlSection, _
            ByVal name As String) As RectangleF
        ' The values are read as Double and narrowed to Single by the RectangleF constructor.
        Dim rectSection As XmlSection = section.GetSection(name)
        Return New RectangleF( _
            rectSection.GetDouble(_X_NODE), _
            rectSection.GetDouble(_Y_NODE), _
            rectSection.GetDouble(_WIDTH_NODE), _
            rectSection.GetDouble(_HEIGHT_NODE))
    End Function

    Friend Class ClipboardMetafileHelper

        <DllImport("user32.dll", EntryPoint:="OpenClipboard", ExactSpelling:=True, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Friend Shared Function OpenClipboard( _
            ByVal hWnd As IntPtr) As Boolean
        End Function

        <DllImport("user32.dll", EntryPoint:="EmptyClipboard", ExactSpelling:=True, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Friend Shared Function EmptyClipboard() _
                As Boolean
        End Function

        <DllImport("user32.dll", EntryPoint:="SetClipboardData", ExactSpelling:=True, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Friend Shared Function SetClipboardData( _
            ByVal uFormat As Integer, _
            ByVal hWnd As IntPtr) As IntPtr
        End Function

        <DllImport("user32.dll", EntryPoint:="CloseClipboard", ExactSpelling:=True, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Friend Shared Function CloseClipboard() _
            As Boolean
        End Function

        <DllImport("gdi32.dll", EntryPoint:="CopyEnhMetaFileA", ExactSpelling:=True, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Friend Shared Function CopyEnhMetaFile( _
                ByVal hemfSrc As IntPtr, _
                ByVal hNULL As IntPtr) As IntPtr
        End Function

        <DllImport("gdi32.dll", EntryPoint:="DeleteEnhMetaFile", ExactSpelling:=True, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Friend Shared Function DeleteEnhMetaFile( _
            ByVal hemfSrc As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' Returns True only when the clipboard accepted the copy. On success the clipboard keeps
        ''' the copy, which is why that copy is deleted only on failure. The handle taken from mf is
        ''' always deleted, and mf cannot be used afterwards.
        ''' </summary>
        Friend Shared Function PutEnhMetafileOnClipboard( _
                ByVal hWnd As IntPtr, _
                ByVal mf As Metafile) As Boolean

            Dim bResult As Boolean
            bResult = False

            Dim hEMF As IntPtr, hEMF2 As IntPtr
            hEMF = mf.GetHenhmetafile() ' invalidates mf
            ' Each step runs only if the previous one produced a non-zero handle or succeeded, so
            ' a failure at any point leaves bResult False.
            If Not hEMF.Equals(New IntPtr(0)) Then
                hEMF2 = CopyEnhMetaFile(hEMF, New IntPtr(0))
                If Not hEMF2.Equals(New IntPtr(0)) Then
                    If OpenClipboard(hWnd) Then
                        If EmptyClipboard() Then
                            Dim hRes As IntPtr
                            hRes = SetClipboardData(14, hEMF2) ' 14 = CF_ENHMETAFILE
                            bResult = hRes.Equals(hEMF2)
                            CloseClipboard()
                        End If
                    End If
                    If Not bResult Then
                        DeleteEnhMetaFile(hEMF2)
                    End If
                End If
                DeleteEnhMetaFile(hEMF)
            End If
            Return bResult
        End Function
    End Class

    Friend Class CopyGraphHelper

        ''' <summary>
        ''' Draws the chart at width/scale by height/scale, rounded up, and then stretches it to
        ''' width by height. For example, width 801 and scale 2 draw 401 pixels wide, which are
        ''' stretched to 801. Both intermediate metafiles are disposed once the clipboard holds its
        ''' own copy.
        ''' </summary>
        Public Shared Sub Copy(ByVal hWnd As IntPtr, ByVal chartId As Integer, ByVal width As Integer, ByVal height As Integer, ByVal scale As Double)
            Using mf = CreateMetafile(chartId, System.Math.Ceiling(width / scale), System.Math.Ceiling(height / scale))
                Using scaled = ScaleImage(mf, width, height)
                    ClipboardMetafileHelper.PutEnhMetafileOnClipboard(hWnd, scaled)
                End Using
            End Using
        End Sub

        Private Shared Function CreateMetafile(ByVal chartId As Integer, ByVal width As Integer, ByVal height As Integer) As Metafile
            ' The screen DC serves only as the reference device for a pixel-framed metafile. The
            ' chart itself is drawn through the metafile's own DC, and both DCs are released
            ' before their Graphics objects are disposed.
            Using graph = Graphics.FromHwnd(IntPtr.Zero)
                Dim ptr = graph.GetHdc()
                Dim metafile = New Metafile(ptr, New Rectangle(0, 0, width, height), MetafileFrameUnit.Pixel)
                Using graph2 = Graphics.FromImage(metafile)
                    Dim ptr2 = graph2.GetHdc()
                    mycChartDraw(ptr2, chartId, 0, 0, width, height)
                    graph2.ReleaseHdc(ptr2)
                End Using
                graph.ReleaseHdc(ptr)
                Return metafile
            End Using
        End Function

        ''' <summary>
        ''' Replays the given image into a new pixel-framed metafile of the target size. The caller
        ''' owns both the source and the returned metafile.
        ''' </summary>
        Private Shared Function ScaleImage(ByVal metafile As Drawing.Image, ByVal width As Integer, ByVal height As Integer) As Metafile
            Using graph As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Dim ptr = graph.GetHdc()
                Dim newMetafile As Metafile = New Metafile(ptr, New Rectangle(0, 0, width, height), MetafileFrameUnit.Pixel)
                Using graph2 = Graphics.FromImage(newMetafile)
                    graph2.DrawImage(metafile, 0, 0, width, height)
                End Using
                graph.ReleaseHdc(ptr)
                Return newMetafile
            End Using
        End Function
    End Class
End Module
