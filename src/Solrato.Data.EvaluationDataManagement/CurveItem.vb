' Holds one measured curve together with its name, curve type, inclusion flag, keywords and report
' points, and moves it between the native data layer, result files and evaluation files. Loading
' runs in a fixed order: the underlying data curve is opened first, then keywords and report
' points, then report points are recalculated, and name, type and inclusion are filled in last.
' Any change to the data or to the set of report points ends with CalculateReportPoints. The name,
' type and inclusion flag persist as a small key=value text block written by GetSaveStream and
' read back by ParseSaveStream.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Solrato.Data.DataManagementBase

''' <summary>
''' Represents a curve instance.
''' </summary>
''' <remarks></remarks>
Public Class CurveItem
  Inherits CurveItemBase

  ''' <summary>
  ''' Name, type and inclusion flag are kept here rather than in the data curve; they persist only
  ''' through the "Evaluation" save stream, or are derived on load from result files and older
  ''' files.
  ''' </summary>
  Private _name As String
  Private _type As CurveType
  Private _included As Boolean

  ''' <summary>
  ''' Keys matched by ParseSaveStream; GetSaveStream writes the same words as literal prefixes, so a
  ''' change here must be made there too.
  ''' </summary>
  Private Const _CURVE_NAME As String = "Name"
  Private Const _CURVE_TYPE As String = "Type"
  Private Const _CURVE_INCLUDED As String = "Included"

  ''' <summary>
  ''' Native append of single-precision y-values to a curve handle; AddSegmentArray passes 0 for
  ''' mustBeZero and treats any non-zero return as an error code.
  ''' </summary>
  Private Declare Ansi Function dCrvSAddFltNoQuality Lib "BData2.DLL" Alias "dCrvSAdd" (ByVal hCrv As Integer, ByVal uiDataType As Integer, ByVal arY() As Single, ByVal mustBeZero As Integer, ByVal uiCnt As Integer) As Integer

  ''' <summary>
  ''' Leaves the data curve to the base constructor; the name starts empty, the type Undefined and
  ''' the inclusion flag False until a load or a setter fills them.
  ''' </summary>
  Friend Sub New(ByVal window As WindowItem)
    MyBase.New(window)
    MyBase._reportPoints = New ReportPointItemCollection
    MyBase._keywords = New KeywordItemCollection
    Me._name = ""
    Me._type = CurveType.Undefined
  End Sub

  ''' <summary>
  ''' Creates a fresh data curve of the given type as a no-calculation curve.
  ''' </summary>
  Friend Sub New(ByVal window As WindowItem, ByVal bDataCurveType As BDataCurveType)
    MyBase.New(window)
    MyBase._bDataCurve = New BDataCurve(bDataCurveType, BDataCurveClass.NoCalculationCurve, 0)
    MyBase._reportPoints = New ReportPointItemCollection
    MyBase._keywords = New KeywordItemCollection
    Me._name = ""
    Me._type = CurveType.Undefined
  End Sub

  ''' <summary>
  ''' The name is formatted only after the data curve is opened, because it is derived from the data
  ''' curve's own name; report points are calculated after both collections are loaded, and curves
  ''' from result files always start included.
  ''' </summary>
  Friend Sub OpenResultFile(ByVal resultBlockHandle As Integer, ByVal curveIndex As Integer)
    MyBase._bDataCurve.Open(resultBlockHandle, curveIndex)               'Opens data points
    Me._name = FormatBDataCurveName(MyBase._bDataCurve.Name)
    KeyWords.OpenResultFile(Me, resultBlockHandle, curveIndex)           'Opens keywords
    ReportPoints.OpenResultFile(Me, resultBlockHandle, curveIndex)       'Opens report points        
    Me.CalculateReportPoints()
    _included = True

  End Sub

  ''' <summary>
  ''' Data points, keywords and report points are written first, then the "Evaluation" stream
  ''' carrying name, type and inclusion, which OpenEvaluationFile reads back.
  ''' </summary>
  Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
    MyBase._bDataCurve.Save(storageHandle)             'Saves datapoints
    KeyWords.SaveEvaluationFile(storageHandle)       'Saves keywords
    ReportPoints.SaveEvaluationFile(storageHandle)    'Saves report points
    Util.SaveStream(storageHandle, "Evaluation", Me.GetSaveStream)    'Saves the save stream
  End Sub

  Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer)
    MyBase._bDataCurve.Open(storageHandle)         'Open datapoints
    KeyWords.OpenEvaluationFile(Me, storageHandle)       'Opens keywords
    ReportPoints.OpenEvaluationFile(Me, storageHandle)    'Opens report points
    CalculateReportPoints()
    ' If the "Evaluation" stream is absent, name, type and inclusion keep their constructor
    ' defaults.
    Dim saveStream As String = ""
    If Util.LoadStream(storageHandle, "Evaluation", saveStream) Then
      'Parses the save stream
      ParseSaveStream(saveStream)
    End If

  End Sub

  ''' <summary>
  ''' Reads the older layout: the name comes from the data curve with the words "Sensorgram" and
  ''' "Subtracted" removed, inclusion is forced to True, and the type is taken from the attributes
  ''' stream.
  ''' </summary>
  Friend Sub OpenEvaluationOldT100File(ByVal storageHandle As Integer)
    Dim saveStream As String
    Dim res As Integer
    Dim oldSaveStream As String = ""
    MyBase._bDataCurve.Open(storageHandle)         'Open datapoints
    KeyWords.OpenEvaluationFile(Me, storageHandle)    'Opens keywords
    ReportPoints.OpenEvaluationOldT100File(Me, storageHandle)    'Opens report points
    CalculateReportPoints()
    _name = _bDataCurve.Name
    ' When "Sensorgram" occurs, the first ten characters are removed, which strips the word when
    ' the name begins with it; "Sensorgram Fc=2" becomes "Fc=2" after trimming.
    res = InStr(1, _name, "Sensorgram")
    If res > 0 Then
      _name = _name.Remove(0, "Sensorgram".Length)
      _name = _name.Trim
    End If
    res = InStr(1, _name, "Subtracted")
    If res > 0 Then
      ' InStr is 1-based, so res - 1 is the word's 0-based start; "Fc=2-1 Subtracted" gives res 8
      ' and becomes "Fc=2-1" after trimming.
      _name = _name.Remove(res - 1, "Subtracted".Length)
      _name = _name.Trim
    End If
    _included = True

    If Util.LoadStream(storageHandle, FileHandlingsConstants.STREAM_ATTRIBUTES, oldSaveStream) Then
      Dim line As String
      Dim param As String
      Dim lines As String()
      Dim i As Integer
      'type is not saved into the "Evaluation" block, so just read the "Attributes" block to get curve type.
      lines = oldSaveStream.Split(ControlChars.Lf)
      For i = 0 To lines.Length - 1
        line = lines(i)
        If line.IndexOf("=") > 0 Then
          ' The key keeps its trailing "=", so the match is against "CurveType="; only the first
          ' such line is used, and a value that is not a CurveType name makes Enum.Parse throw.
          saveStream = line.Substring(0, line.IndexOf("=") + 1)
          param = line.Substring(line.IndexOf("=") + 1)
          Select Case saveStream
            Case "CurveType="
              _type = CType([Enum].Parse(GetType(CurveType), param.Trim), CurveType)
              Exit For
          End Select
        End If
      Next
    End If
  End Sub

  'Returns the save stream
  Private Function GetSaveStream() As String
    ' Produces LF-separated lines such as "Version=1", "Included=1", "Type=..." and "Name=Fc=2-1";
    ' the name is trimmed on write.
    Dim stream As New System.Text.StringBuilder

    stream.Append("Version=1")
    stream.Append(Microsoft.VisualBasic.ControlChars.Lf)
    stream.Append("Included=")
    If _included Then
      stream.Append("1")
    Else
      stream.Append("0")
    End If
    stream.Append(Microsoft.VisualBasic.ControlChars.Lf)
    stream.Append("Type=" & FirstDeclaredName(_type))
    stream.Append(Microsoft.VisualBasic.ControlChars.Lf)
    stream.Append("Name=" & _name.Trim)

    Return stream.ToString
  End Function

  'Parses the save stream
  Private Sub ParseSaveStream(ByVal stream As String)
    Dim idx As Integer
    Dim aid As String
    Dim param As String
    Dim lines As String()
    Dim line As String
    Dim i As Integer
    lines = stream.Split(ControlChars.Lf)
    For i = 0 To lines.Length - 1
      line = lines(i)
      ' Only the first "=" splits key from value, so a name containing "=" survives: "Name=Fc=2-1"
      ' gives key "Name" and value "Fc=2-1"; lines without "=", lines starting with it, and the
      ' Version line are ignored.
      idx = line.IndexOf("=")
      If idx > 0 Then
        aid = line.Substring(0, idx)
        param = line.Substring(idx + 1)
        Select Case aid
          Case _CURVE_INCLUDED
            ' Any value other than "0", including an empty one, counts as included.
            _included = (param <> "0")

          Case _CURVE_TYPE
            ' Enum.Parse throws on a name that is not a CurveType member, and the exception
            ' propagates out of OpenEvaluationFile.
            _type = CType([Enum].Parse(GetType(CurveType), param.Trim), CurveType)

          Case _CURVE_NAME
            _name = param.Trim
        End Select
      End If
    Next
  End Sub

  ''' <summary>
  ''' An unknown id is a no-op and skips the recalculation.
  ''' </summary>
  Friend Sub RemoveReportPoint(ByVal rptId As String)
    'Checks whether report point exists
    If Not MyBase._reportPoints.ContainsKey(rptId) Then
      Exit Sub
    End If

    ReportPoints.Remove(rptId)
    CalculateReportPoints()
  End Sub

  Friend Sub AddReportPoint(ByVal rptName As String, ByVal rptWindow As Double, ByVal rptTime As Double, Optional ByVal rptRelRespFromRpt As String = "")

    'Creates report point
    Dim rpt As New ReportPointItem(Me, rptName, rptTime, rptWindow, False, rptRelRespFromRpt)
    'Adds report point
    ReportPoints.Add(rpt)

    ' Every add ends in a full recalculation of all report points.
    CalculateReportPoints()

  End Sub

  ''' <summary>
  ''' Runs the base calculation first; then each report point flagged as relative to another is
  ''' recalculated from that point, looked up by id in this curve's own collection.
  ''' </summary>
  Protected Overrides Sub CalculateReportPoints()
    MyBase.CalculateReportPoints()
    '======================================================================================================
    'Calculates all R-type report points
    '======================================================================================================
    Dim rptU As ReportPointItem
    Dim rptR As ReportPointItem
    For Each rptR In MyBase._reportPoints
      If rptR.RelativeReponseCalculatedUsingOtherReportPoint Then
        rptU = ReportPoints.Item(rptR.RelativeResponseReportPoint)
        rptR.CalculateRelativeResponseUsingOtherReportPoint(rptU)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Returns the first keyword of the type in collection order, or Nothing.
  ''' </summary>
  Public Function GetKeyword(ByVal keywordType As KeywordType) As KeywordItem

    For Each keyword As KeywordItem In Me._keywords
      If keyword.Type = keywordType Then
        Return keyword
      End If
    Next

    'Not found
    Return Nothing

  End Function

  ''' <summary>
  ''' Resolves sample keywords by injection name; only sample-related keyword types and names
  ''' starting with "Sample" are handled, and anything else returns Nothing.
  ''' </summary>
  Public Function GetKeyword(ByVal keywordType As KeywordType, ByVal sampleInjectionName As String) As KeywordItem
    If sampleInjectionName.StartsWith("Sample") And _
      (keywordType = KeywordType.SampleName Or keywordType = KeywordType.SampleConc Or _
       keywordType = KeywordType.SampleMW Or keywordType = KeywordType.SampleDilution Or _
       keywordType = KeywordType.SampleD Or keywordType = KeywordType.SampleLigand) Then
      If sampleInjectionName.StartsWith("Sample ") Then
        ' A titration suffix is dropped: "Sample 2 #3" becomes "Sample 2", giving the key prefix
        ' "Sample_2".
        If Regex.IsMatch(sampleInjectionName, " #\d") Then
          'Remove #n
          sampleInjectionName = Regex.Replace(sampleInjectionName, " #\d+", "")
        End If
        Dim partialSampleKey As String = sampleInjectionName.Replace(" ", "_")
        ' With a single-digit label followed by a colon, only the first eight characters are kept:
        ' "Sample 1: Ab" gives "Sample_1", which is then matched as a key prefix.
        If Regex.IsMatch(sampleInjectionName, "Sample \d:") Then
          partialSampleKey = sampleInjectionName.Replace(" ", "_").Substring(0, 8)
        End If
        For Each keyword As KeywordItem In Me._keywords
          If keyword.Type = keywordType AndAlso keyword.Key.StartsWith(partialSampleKey) Then
            Return keyword
          End If
        Next
      End If
      ' A bare "Sample" matches the first keyword of the type, whatever its key.
      If sampleInjectionName = "Sample" Then
        For Each keyword As KeywordItem In Me._keywords
          If keyword.Type = keywordType Then
            Return keyword
          End If
        Next
      End If
    End If

    'Not found
    Return Nothing

  End Function

  ''' <summary>
  ''' Builds the exact key from the command name with spaces turned into underscores, the key, and
  ''' an optional titration suffix: ("Sample 1", "Conc", 2) gives "Sample_1_Conc_#2"; a titration
  ''' number of 0 or less adds no suffix.
  ''' </summary>
  Public Function GetKeyword(ByVal sampleCommandName As String, ByVal key As String, Optional ByVal titrationNumber As Integer = 0) As KeywordItem
    ' for titrations:
    ' Temp_#2
    Dim fullKey As String = sampleCommandName.Replace(" ", "_")
    fullKey += "_" + key
    If titrationNumber > 0 Then
      fullKey += "_" + "#" & CStr(titrationNumber)
    End If
    Return Me.KeyWords.Item(fullKey)
  End Function

  ''' <summary>
  ''' First injection of the owning cycle whose name starts with "Sample", or an empty string if
  ''' none does.
  ''' </summary>
  Public ReadOnly Property FirstSampleInjectionName() As String

    Get
      For Each injection As InjectionItem In Me.Cycle.Injections
        If injection.Name.StartsWith("Sample") Then
          Return injection.Name
        End If
      Next
      Return ""
    End Get

  End Property

  Public ReadOnly Property Cycle() As CycleItem

    Get
      ' The cycle is reached through the window passed at construction.
      Return MyBase._window.Cycle
    End Get

  End Property

  Public Overrides ReadOnly Property Name() As String

    Get
      Return _name
    End Get

  End Property

  ''' <summary>
  ''' Derives the reference curve's name from a reference-subtracted curve's name; any other type
  ''' yields an empty string.
  ''' </summary>
  Public ReadOnly Property ReferenceCurveName() As String

    Get
      Dim rc As String

      If _type <> CurveType.ReferenceSubtracted Then
        Return ""
      Else
        If InStr(_name, "Spot") > 0 Then
          ' Keeps everything through "Spot=" plus the text after the first "-" that follows it:
          ' "Fc=1 Spot=1-2" gives "Fc=1 Spot=2".
          Return Left(_name, InStr(_name, "Spot=") + 4) & Mid(_name, InStr(InStr(_name, "Spot="), _name, "-") + 1)
        Else
          If _name.StartsWith("Fc=") Then
            ' Takes the text after the first "-": "Fc=2-1" gives "Fc=1".
            Return "Fc=" + _name.Substring(_name.IndexOf("-") + 1)
          Else
            ' Skips the last "-" and the one character after it, then inserts "=" after two
            ' characters: "Fc1 - Fc2" gives "Fc2" and then "Fc=2".
            rc = Right(_name, _name.Length - _name.LastIndexOf("-") - 2)
            Return Left(rc, 2) & "=" & Mid(rc, 3)
          End If
        End If
      End If
    End Get

  End Property

  Public ReadOnly Property Type() As CurveType

    Get
      Return _type
    End Get

  End Property

  ''' <summary>
  ''' Sets all data points in the curve. Also adds the curve.
  ''' </summary>
  ''' <param name="xValues">Array with x-values</param>
  ''' <param name="yValues">Array with y-values</param>
  ''' <remarks></remarks>
  Friend Sub SetArrays(ByVal xValues As Single(), ByVal yValues As Single())
    ' The data is set first, then both collections are bound to this curve, and only then are
    ' report points recalculated.
    MyBase._bDataCurve.SetArrays(xValues, yValues)
    DirectCast(MyBase._reportPoints, ReportPointItemCollection).SetCurve(Me)
    DirectCast(MyBase._keywords, KeywordItemCollection).SetCurve(Me)
    'Calculates report points
    Me.CalculateReportPoints()
  End Sub

  ''' <summary>
  ''' Creates a new segment in the curve
  ''' </summary>
  ''' <param name="xOffset">X-value of the beginning of the segment</param>
  ''' <param name="deltaX">Sample interval in seconds</param>
  ''' <param name="yValues">Array with y-values of segment</param>
  ''' <remarks>This method is used only for creating data structures in the curve,
  ''' not for setting values.</remarks>
  Friend Sub AddSegmentArray(ByVal xOffset As Double, ByVal deltaX As Double, ByVal yValues As Single())
    ' Sets the x offset and sample interval, then sizes a new segment to the number of y-values
    ' before the native call appends them.
    _bDataCurve.SetDataSampleProperties(xOffset, deltaX, 0)
    _bDataCurve.CreateNewSegment(yValues.Length)

    Dim res As Integer = dCrvSAddFltNoQuality(_bDataCurve.BDataCurveHandle, CInt(BDataCurveDataType.[Single]), yValues, 0, yValues.Length)
    If res <> 0 Then
      ' A non-zero native result is raised as BDataException carrying that code.
      Throw New BDataException(res, "dCrvSAddFltNoQuality")
    End If

    ' As in SetArrays, both collections are bound to this curve before the recalculation.
    DirectCast(MyBase._reportPoints, ReportPointItemCollection).SetCurve(Me)
    DirectCast(MyBase._keywords, KeywordItemCollection).SetCurve(Me)
    Me.CalculateReportPoints()
  End Sub

  Public Sub CopyTimeCorrectionValues(ByVal templateCurve As CurveItem)
    BDataCurve.TimeCorrection = templateCurve.BDataCurve.TimeCorrection
  End Sub

  ''' <summary>
  ''' The overloads differ only in element type and in whether bad-data removal and an x range are
  ''' given; when omitted, removal is False and both bounds are 0.
  ''' </summary>
  Public Sub GetArrays(ByRef xValues As Single(), ByRef yValues As Single())
    _bDataCurve.GetArrays(False, 0, 0, xValues, yValues)
  End Sub

  Public Sub GetArrays(ByVal removeBadData As Boolean, ByRef xValues As Single(), ByRef yValues As Single())
    _bDataCurve.GetArrays(removeBadData, 0, 0, xValues, yValues)
  End Sub

  Public Sub GetArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xValues As Single(), ByRef yValues As Single())
    _bDataCurve.GetArrays(removeBadData, fromX, toX, xValues, yValues)
  End Sub

  Public Sub GetArrays(ByRef xValues As Double(), ByRef yValues As Double())
    _bDataCurve.GetArrays(False, 0, 0, xValues, yValues)
  End Sub

  Public Sub GetArrays(ByVal removeBadData As Boolean, ByRef xValues As Double(), ByRef yValues As Double())
    _bDataCurve.GetArrays(removeBadData, 0, 0, xValues, yValues)
  End Sub

  Public Sub GetArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xValues As Double(), ByRef yValues As Double())
    _bDataCurve.GetArrays(removeBadData, fromX, toX, xValues, yValues)
  End Sub

  <Obsolete("Don't use this method, since it uses handles. Use GetArrays instead.")> _
  Public Sub GetSingleArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xHandle As Handle, ByRef yHandle As Handle)
    _bDataCurve.GetArrays(BDataCurveDataType.[Single], removeBadData, fromX, toX, xHandle, yHandle)
  End Sub

  <Obsolete("Don't use this method, since it uses handles. Use GetArrays instead.")> _
  Public Sub GetDoubleArrays(ByVal removeBadData As Boolean, ByRef xHandle As Handle, ByRef yHandle As Handle)
    _bDataCurve.GetArrays(BDataCurveDataType.[Double], removeBadData, 0, 0, xHandle, yHandle)
  End Sub

  <Obsolete("Don't use this method, since it uses handles. Use GetArrays instead.")> _
  Public Sub GetDoubleArrays(ByVal fromX As Double, ByVal toX As Double, ByRef xHandle As Handle, ByRef yHandle As Handle)
    _bDataCurve.GetArrays(BDataCurveDataType.[Double], False, fromX, toX, xHandle, yHandle)
  End Sub

  ''' <summary>
  ''' Sets the stored name and the data curve's name to the same string, unlike OpenResultFile,
  ''' which formats the stored name from the data curve's name.
  ''' </summary>
  Friend Sub SetCurveName(ByVal curveName As String)
    _name = curveName
    _bDataCurve.Name = curveName
  End Sub

  Friend Sub SetType(ByVal type As CurveType)
    _type = type
  End Sub

  ''' <summary>
  ''' Removes the first "Sensorgram " and the first "Subtracted " and trims the result; Mid$ is
  ''' 1-based, so the cut keeps the space after the word: "Sensorgram Fc=2" gives " Fc=2", then
  ''' "Fc=2".
  ''' </summary>
  Private Function FormatBDataCurveName(ByVal bDataCurveName As String) As String

    Dim sTempString As String        'String with name of Curve
    Dim lBegin As Integer             'First character
    lBegin = InStr(1, bDataCurveName, "Sensorgram ")
    If lBegin > 0 Then
      bDataCurveName = Left$(bDataCurveName, lBegin - 1) & Mid$(bDataCurveName, Len("Sensorgram") + lBegin)
    End If
    lBegin = InStr(1, bDataCurveName, "Subtracted ")
    If lBegin > 0 Then
      bDataCurveName = Left$(bDataCurveName, lBegin - 1) & Mid$(bDataCurveName, Len("Subtracted") + lBegin)
    End If
    sTempString = Trim(bDataCurveName)

    Return sTempString
  End Function

  Public Sub GetPoint(ByVal index As Integer, ByRef x As Double, ByRef y As Double)
    _bDataCurve.GetPoint(index, x, y)
  End Sub

  Public Sub GetPointFromX(ByVal xWish As Double, ByRef pointIndex As Integer, ByRef x As Double, ByRef y As Double)
    ' The index of the point found is returned through pointIndex, and its coordinates through x
    ' and y.
    pointIndex = _bDataCurve.GetPointFromX(xWish, x, y)
  End Sub

  Public ReadOnly Property KeyWords() As KeywordItemCollection

    Get
      Return MyBase._keywords
    End Get

  End Property

  Public ReadOnly Property ReportPoints() As ReportPointItemCollection

    Get
      Return MyBase._reportPoints
    End Get

  End Property

  Public Function TimeCorrectionDeltaTime(ByVal time As Double) As Double

    Return _bDataCurve.TimeCorrection.GetDeltaTime(time)

  End Function

  ''' <summary>
  ''' Prefers the "Temp" keyword; otherwise uses the "t" parameter of the first cycle event with id
  ''' 14. If neither exists, the getter returns 0, and a non-numeric value makes Integer.Parse
  ''' throw.
  ''' </summary>
  Public ReadOnly Property Temperature() As Integer
    Get
      Dim temp As KeywordItem = Me.KeyWords.Item("Temp")
      If temp Is Nothing Then
        'Temp was not concentration specific in B100 software
        For Each ce As CycleEventItem In Me.Cycle.CycleEvents
          If ce.EventId = 14 Then '14 = Temp
            Return Integer.Parse(ce.GetParameter("t"))  'Also exists 'c' for cell temp
          End If
        Next
      Else
        Return Integer.Parse(temp.Value)
      End If
    End Get
  End Property

  Public Overloads Function DisplayInChart(ByVal chartId As Integer, ByVal curveName As String, ByVal color As Integer, ByVal lineStyle As Integer, ByVal displayRpt As Boolean, ByVal displayRptId As Boolean) As Integer
    ' Forwards to the base overload with fixed values for the arguments not exposed here.
    Return MyBase.DisplayInChart(chartId, curveName, False, color, 0, True, lineStyle, displayRpt, displayRptId)
  End Function


  Friend Function Clone() As CurveItem

    ' The new curve may already own a data curve from the base constructor; it is disposed before
    ' being replaced by a clone of this curve's data, and then the metadata is copied.
    Dim destinationCurve As New CurveItem(DirectCast(MyBase._window, WindowItem))
    If destinationCurve._bDataCurve IsNot Nothing Then
      destinationCurve._bDataCurve.Dispose()
    End If
    destinationCurve._bDataCurve = Me._bDataCurve.Clone()
    CopyMetaDataTo(destinationCurve)
    Return destinationCurve

  End Function

  ''' <summary>
  ''' Window, name, type and inclusion are copied directly; report points and keywords go into new
  ''' collection objects filled with clones, so the two curves never share a collection.
  ''' </summary>
  Friend Sub CopyMetaDataTo(ByVal destinationCurve As CurveItem)

    destinationCurve._window = Me._window
    destinationCurve._name = _name
    destinationCurve._type = _type
    destinationCurve._included = _included

    Me._bDataCurve.CopyMetaDataTo(destinationCurve._bDataCurve)
    destinationCurve._reportPoints = New ReportPointItemCollection
    For Each rpi As ReportPointItem In Me._reportPoints
      destinationCurve.ReportPoints.Add(rpi.Clone(Me))
    Next
    destinationCurve._keywords = New KeywordItemCollection
    For Each ki As KeywordItem In Me._keywords
      destinationCurve.KeyWords.Add(ki.Clone(Me))
    Next

  End Sub

End Class
