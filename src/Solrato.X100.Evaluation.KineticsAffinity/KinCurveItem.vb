#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region

#Region " Imports Statements "

Imports Solrato.X100.Evaluation.[Shared].Util
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.Math
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.[Shared]
Imports Solrato.XmlManagement
Imports Solrato.Math.ExpressionEvaluator
Imports System.Drawing

#End Region

#Region " KinCurveItem class "
Public Class KinCurveItem
    Implements IComparable, IDisposable
#Region " Fields "
    Dim _bDataCurve As New Solrato.Data.DataManagementBase.BDataCurve( _
     Solrato.Data.DataManagementBase.BDataCurveType.kineticsData, _
     Solrato.Data.DataManagementBase.BDataCurveClass.times, _
     Solrato.Data.DataManagementBase.BDataCurveDataType.singleType) '  Will contain single versions of  the full rawdata curve
    Private _included As Boolean
    Private _fileNumber As Integer
    Private _cycleNumber As Integer
    Private _sampleName As String
    Private _concUnit As String  ' The concentration unit as shown in the pop up menu
    Private _status As CurveStatus
    Private _sampleInjections As New List(Of SampleInjectionItem)
    Private _flow As Integer
    Private _toolTip As String
    Private _assayStep As String
    Private _ligand As String
    Private _sampleKeywords As New List(Of KeywordItem)
    Private _color As Drawing.Color
    Private Const _CAPTURE_INJECTION_PREFIX As String = "CAPTURE_"

    ''' <summary>
    ''' Shared by all instances, so each new curve takes the next color in turn.
    ''' </summary>
    Private Shared _colorIndex As Integer = 0

    Const _NODE_FILE_INDEX As String = "FileIndex"
    Const _NODE_CYCLE_NUMBER As String = "CycleNumber"
    Const _NODE_CONC_UNIT As String = "ConcUnit"
    Const _NODE_TOOL_TIP As String = "ToolTip"
    Const _NODE_SAMLE_NAME As String = "SampleName"
    Const _NODE_INJECTIONS As String = "Injections"
    Const _NODE_INJECTION As String = "Injection"
    Const _NODE_START_TIME As String = "StartTime"
    Const _NODE_STOP_TIME As String = "StopTime"
    Const _NODE_CONCENTRATION As String = "Concentration"
    Const _NODE_MOLAR_CONCENTRATION As String = "MolarConcentration"
    Const _NODE_RESPONSE As String = "Response"
    Const _NODE_X_ARRAY As String = "XArray"
    Const _NODE_Y_ARRAY As String = "YArray"

#End Region

    Friend Sub New()
        _Color = GetColor(_colorIndex)
        _colorIndex += 1
    End Sub

#Region " New "
    ' This is the initial constructor
    Friend Sub New(ByVal curve As CurveItem, _
                   ByVal concentrationUnit As String)

        Me.New()

        ' Check if there are any sample injections in the cycle 
        Dim sampleInjectionName As String = ""
        ' Only the first injection whose name starts with "Sample" is used, and the flow of that
        ' injection is stored for the whole curve.
        For Each injection As InjectionItem In curve.Cycle.Injections
            If injection.Name.StartsWith("Sample") Then
                ' Assumption that there is only one type of sample injection in the cycle
                sampleInjectionName = injection.Name
                _flow = injection.Flow
                Exit For
            End If
        Next
        ' Without a sample injection the constructor returns early. _status keeps its default, the
        ' curve stays empty and no injection is stored.
        If sampleInjectionName = "" Then Exit Sub

        ' It is eg illegal to have Sample #1 twice in the curve
        ' If the a replicate sample is defined it must have explicit names "Sample #1a", "Sample #1b" ...
        If sampleInjectionName.EndsWith(" #1") Then
            'replicate sample injections.
            sampleInjectionName = sampleInjectionName.Replace(" #1", "")
            ' Replicates are looked up as "<name> #1", "<name> #2", and so on, and the search
            ' stops at the first number that is not found. Any injections after a gap in the
            ' numbering are never read.
            Dim i As Integer = 1
            While True
                Dim injection As InjectionItem = curve.Cycle.Injections(sampleInjectionName & " #" & CType(i, String))
                If injection Is Nothing Then Exit While
                Dim sampleInjection As New SampleInjectionItem(injection, curve, concentrationUnit)
                ' The first injection whose status is not Ok ends construction with that status.
                ' Injections added before it stay in the list, and no curve data is read.
                If sampleInjection.Status = CurveStatus.Ok Then
                    _sampleInjections.Add(sampleInjection)
                Else
                    Me._status = sampleInjection.Status
                    Exit Sub
                End If
                i += 1
            End While
        Else
            Dim injection As InjectionItem = curve.Cycle.Injections(sampleInjectionName)
            Dim sampleInjection As New SampleInjectionItem(injection, curve, concentrationUnit)
            If sampleInjection.Status = CurveStatus.Ok Then
                _sampleInjections.Add(sampleInjection)
            Else
                Me._status = sampleInjection.Status
                Exit Sub
            End If
        End If

        'sanity check, should not be called if not it fails about
        'two and half columns below searching for array to put pts in.

        If _sampleInjections.Count = 0 Then Exit Sub

        ' The extreme start values make the first injection set both limits. The cycle ends at the
        ' dissociation end when that time is valid, and at the stop time otherwise.
        Dim cycleBeg As Double = Double.MaxValue
        Dim cycleEnd As Double = Double.MinValue

        ' find earliest start time and latest stop time.

        For Each sampleInjection As SampleInjectionItem In _sampleInjections
            If sampleInjection.StartTime < cycleBeg Then cycleBeg = sampleInjection.StartTime
            If sampleInjection.IsDissociationValid Then
                If sampleInjection.DissociationEndTime > cycleEnd Then
                    cycleEnd = sampleInjection.DissociationEndTime
                End If
            Else
                If sampleInjection.StopTime > cycleEnd Then
                    cycleEnd = sampleInjection.StopTime
                End If
            End If
        Next

        ' Now read raw data from X100, include 60 s first regardless.
        Dim xArray As Handle = Nothing
        Dim yArray As Handle = Nothing

        Const _BUFFER_BEFORE_CYCLE_BEGIN As Double = 60.0
        Const _BUFFER_AFTER_CYCLE_END As Double = 0.0
        curve.GetSingleArrays(False, cycleBeg - _BUFFER_BEFORE_CYCLE_BEGIN, cycleEnd + _BUFFER_AFTER_CYCLE_END, xArray, yArray)

        ' SetArrays takes the data before the handles are freed, so the handles must not be used
        ' after this point.
        _bdataCurve.SetArrays(xArray, yArray)
        xArray.Free()
        yArray.Free()

        ' Now transform so that sensorgram start at time = 0 and the first correction is done
        ' This is different then we do in base control but corresponds to what we do in the affinity and kinetics 
        ' report point item.
        Dim xTransform As Double = -1.0 * cycleBeg
        Dim dummy2 As Double = 0.0

        Dim p0 As Integer
        Dim p1 As Integer

        ' p0 and p1 are the indices of the points nearest 15 s and 5 s before cycleBeg. Both lie
        ' inside the 60 s of lead data read above, so the baseline window is part of the stored
        ' curve.
        curve.GetPointFromX(cycleBeg + Y_TRANSFORM_AVERAGING_START, p0, dummy2, dummy2)
        curve.GetPointFromX(cycleBeg + Y_TRANSFORM_AVERAGING_END, p1, dummy2, dummy2)

        Dim reference As Double = 0.0
        Dim noPoints As Integer = 0
        Dim index As Integer
        Dim chartY As Double

        ' Calc average between 15 s and 5 s before cycle start
        For index = p0 To p1
            curve.GetPoint(index, dummy2, chartY)
            reference = reference + chartY
            noPoints += 1
        Next


        ' Shifts y so the average of the points between 15 s and 5 s before the earliest injection
        ' start becomes 0. For example, if that average is 1200, every y value moves down by 1200.
        Dim yTransform As Double = -1.0 * reference / noPoints

        ' x moves by -cycleBeg, so the earliest injection start becomes t = 0 and the 60 s of lead
        ' data become negative times. For example, with cycleBeg 300 the stored curve runs from
        ' -60.
        _bDataCurve.Transform(xTransform, yTransform)

        ' Also set sample injections start time relative to t=0
        For Each Fc As SampleInjectionItem In _sampleInjections
            ' Injection times get the same x shift as the curve, so report point windows and
            ' restart times stay aligned with the data.
            Fc.xTransform(-1.0 * cycleBeg)
        Next

        _fileNumber = curve.Cycle.FileNumber
        _cycleNumber = curve.Cycle.CycleNumber

        ' Sample name is the name of the only (for KA) sample injection or
        ' the common sample name for replicates
        Dim keyword As KeywordItem = curve.GetKeyWord(KeywordType.SampleName, curve.FirstSampleInjectionName)
        _sampleName = keyword.Value
        _concUnit = concentrationUnit

        keyword = curve.GetKeyWord(KeywordType.Misc)
        If keyword Is Nothing Then
            _assayStep = ""
        Else
            _assayStep = keyword.Value
        End If
        ' Added keywords for ligand immobization level
        keyword = curve.GetKeyword(sampleInjectionName, "Ligand", 0)
        If keyword Is Nothing Then
            _ligand = ""
        Else
            _ligand = keyword.Value
        End If

        ' Sample keywords are keyed by the injection name with spaces turned into underscores, for
        ' example "Sample_#1_...". For replicates the name was stripped to the common stem above,
        ' so this prefix matches the keywords of every replicate.
        Dim str As String = sampleInjectionName.Replace(" ", "_")
        For Each Kw As KeywordItem In curve.KeyWords
            If Kw.Key.StartsWith(str) Then
                _sampleKeywords.Add(Kw)
            End If
        Next

        If KinAffSettings.MoreThanOneResultFile Then
            _toolTip = "File: " & CType(_fileNumber, String) & " "
        End If
        _toolTip += "Cycle: " & CType(_cycleNumber, String) & _
                    "  " & _sampleName
        ' Add concentration if one sample injection
        If _sampleInjections.Count = 1 Then
            _toolTip += "  " & _sampleInjections(0).Conc.ToString & " " & _concUnit
        End If

        ' Ok is set only after every step above has run, so any early exit leaves the earlier
        ' status.
        _status = CurveStatus.Ok


    End Sub

    ''' <summary>
    ''' Injections are appended to copyTo's list, so copyTo should start with none to avoid
    ''' duplicates. Only the fields assigned here are copied.
    ''' </summary>
    Protected Sub DeepCopy(ByVal copyTo As KinCurveItem)
        ' Does not deep copy Pixel arrays used when visualize the data
        copyTo._included = _included
        copyTo._fileNumber = _fileNumber
        copyTo._cycleNumber = _cycleNumber
        copyTo._sampleName = _sampleName
        copyTo._concUnit = _concUnit
        copyTo._toolTip = _toolTip
        copyTo._assayStep = _assayStep


        For Each sampleInjection As SampleInjectionItem In _sampleInjections
            copyTo._sampleInjections.Add(sampleInjection.Clone)
        Next

        ' copyTo's own curve is disposed before it is replaced, so its resources are released.
        If Not copyTo._bDataCurve Is Nothing Then
            copyTo._bDataCurve.Dispose()
        End If
        copyTo._bDataCurve = CType(_bDataCurve.Clone, BDataCurve)

        copyTo._color = _color

    End Sub

#End Region

#Region " Display "
    ''' <summary>
    ''' Columns: 1 included, 2 subset, 3 file, 4 cycle, 5 sample, 6 curve name, 7 concentrations, 8
    ''' assay step, 9 flow, 10 contact time, 11 dissociation time, 12 ligand.
    ''' </summary>
    Friend Sub DisplayInGrid(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl, _
                             ByVal row As Integer, _
                             ByVal subsetIndex As Integer, _
                             ByVal curveName As String)
        With grid
            .Item(row, COL_CHECK).CellType = "CheckBox"
            .Item(row, COL_CHECK).CheckBoxOptions = New Syncfusion.Windows.Forms.Grid.GridCheckBoxCellInfo(True.ToString, False.ToString, "", True)
            .Item(row, COL_CHECK).CellValue = _included
            .Item(row, COL_FILE).Text = _fileNumber.ToString
            .Item(row, COL_CYCLE).Text = _cycleNumber.ToString()
            .Item(row, COL_SUBSET).Text = subsetIndex.ToString()
            .Item(row, COL_SAMPLE).Text = _sampleName
            .Item(row, COL_CURVE).Text = curveName

            Dim concStr As String = ""
            Dim stimeStr As String = ""
            Dim dissEndStr As String = ""
            ' Add injection concentrations in column 7 and contact and dissociation times in columns 10 and 11
            For i As Integer = 0 To NoInjections - 1
                concStr += _sampleInjections(i).ConcAsString + ControlChars.NewLine

                ' does currently only work if data from single experiment design.
                ' At a later stage we may implement a menu item that define the column to be displayed.
            Next
            ' Concentrations are one per line. The trailing newline is trimmed so the cell does
            ' not show an empty last line.
            .Item(row, COL_CONC).Text = concStr.TrimEnd(New Char() {ControlChars.Cr, ControlChars.Lf})
            ' Me(0) is the default property InjectionStartTime, so this is the contact time of the
            ' first injection. For example, start 0 and stop 120 give "120.0". The grid needs at
            ' least one injection, otherwise index 0 throws.
            stimeStr = SharedModules.NumberFormatter.FormatDecimals(Me.InjectionStopTime(0) - Me(0), 1, System.Globalization.NumberFormatInfo.CurrentInfo)

            .Item(row, COL_ASS).Text = stimeStr
            ' Dissociation time is taken from the last injection: its dissociation end minus its
            ' stop time.
            dissEndStr = SharedModules.NumberFormatter.FormatDecimals(Me.InjectionDissociationEndTime(NoInjections - 1) - Me.InjectionStopTime(NoInjections - 1), 1, System.Globalization.NumberFormatInfo.CurrentInfo)
            .Item(row, COL_DISS).Text = dissEndStr
            .Item(row, COL_FLOW).Text = _flow.ToString
            .Item(row, COL_ASSAY_STEP).Text = _assayStep

            ' Added keyword for ligand level
            .Item(row, COL_LIGAND).Text = _ligand

        End With
    End Sub

    Friend Function DisplayInChart(ByVal chart As KinChartControl, _
                                   ByVal toolTip As String, _
                                   ByVal color As Drawing.Color, _
                                   ByVal displayRpts As Boolean) As Integer

        Dim colorToUse As Drawing.Color
        If color = Drawing.Color.Empty Then
            colorToUse = _color
        Else
            colorToUse = color
        End If
        ' An excluded curve is drawn pale by adding 220 to each channel of the chosen color,
        ' capped at 255. For example, (30, 100, 200) becomes (250, 255, 255).
        If Not _included Then
            colorToUse = Drawing.Color.FromArgb(System.Math.Min(colorToUse.R + EXCLUDED_INCREASE_FACTOR, 255), _
                                                System.Math.Min(colorToUse.G + EXCLUDED_INCREASE_FACTOR, 255), _
                                                System.Math.Min(colorToUse.B + EXCLUDED_INCREASE_FACTOR, 255))
        End If
        Dim rgbColor As Integer = RGB(colorToUse.R, colorToUse.G, colorToUse.B)
        Dim curveId As Integer = _bDataCurve.CreateLinkedBChartCurve(chart.ChartId, toolTip, False, rgbColor, 0, False, 6)
        chart.AddCurveToolTip(toolTip, curveId)

        If displayRpts Then
            For Each sampleInjection As SampleInjectionItem In Me._sampleInjections
                If sampleInjection.IsRptValid Then sampleInjection.DisplayRpt(chart)
            Next
        End If

        Return curveId
    End Function
#End Region

#Region " Properties "

    ''' <summary>
    ''' An out-of-range index returns Single.MinValue, widened to Double, instead of throwing.
    ''' </summary>
    Friend Function GetConcentration(ByVal injectionIndex As Integer) As Double
        If injectionIndex < 0 Or injectionIndex > _sampleInjections.Count - 1 Then
            Return Single.MinValue
        End If
        Return _sampleInjections(injectionIndex).Conc
    End Function

    Friend Function GetMolarConcentration(ByVal injectionIndex As Integer) As Double
        If injectionIndex < 0 Or injectionIndex > _sampleInjections.Count - 1 Then
            Return Single.MinValue
        End If
        Return _sampleInjections(injectionIndex).MolarConc
    End Function
    ''' <summary>
    ''' An empty expression gives NaN, and a plain number is parsed with invariant culture so "1.5"
    ''' reads the same under every locale. Anything else is evaluated on the curve arrays with bad
    ''' data removed.
    ''' </summary>
    Public Function GetValueFromExpression(ByVal expression As String) As Double

        Dim singleArray() As Double = Nothing
        Dim singleArrayY() As Double = Nothing
        Dim retvalue As Double

        If expression = "" Then
            Return Double.NaN
        ElseIf Double.TryParse(expression, _
                               System.Globalization.NumberStyles.Float, _
                               System.Globalization.NumberFormatInfo.InvariantInfo, _
                               retvalue) Then

            Return retvalue
        Else
            ' Calculate value
            _bDataCurve.GetArrays(True, singleArray, singleArrayY)
            'Use interpreter to calculate the parameter value 
            Return CurveMathUtil.CurveCalcChar(expression, singleArray, singleArrayY)
        End If

    End Function

    Friend Property Included() As Boolean
        Get
            Return _included
        End Get
        Set(ByVal value As Boolean)
            _included = value
        End Set
    End Property

    Friend ReadOnly Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
    End Property

    Friend ReadOnly Property CycleNumber() As Integer
        Get
            Return _cycleNumber
        End Get
    End Property

    Friend ReadOnly Property ToolTip() As String
        Get
            Return _toolTip
        End Get
    End Property

    Friend ReadOnly Property CycleName() As String
        Get
            Return CType(_fileNumber, String) & "-" & CType(_cycleNumber, String)
        End Get
    End Property

    Friend ReadOnly Property Status() As CurveStatus
        Get
            Return _status
        End Get
    End Property

    Friend ReadOnly Property SampleName() As String
        Get
            Return _sampleName
        End Get
    End Property

    ''' <summary>
    ''' A curve with no injections also counts as blank.
    ''' </summary>
    Friend ReadOnly Property IsBlank() As Boolean
        Get
            For Each sampleInjection As SampleInjectionItem In _sampleInjections
                If Not sampleInjection.IsBlank Then
                    Return False
                End If
            Next
            Return True
        End Get
    End Property

    Friend ReadOnly Property NoInjections() As Integer
        Get
            Return _sampleInjections.Count
        End Get
    End Property

    ''' <summary>
    ''' As the default property, Me(i) returns the start time of injection i.
    ''' </summary>
    Default Friend ReadOnly Property InjectionStartTime(ByVal index As Integer) As Double
        Get
            Return _sampleInjections(index).StartTime
        End Get
    End Property

    Friend ReadOnly Property InjectionStopTime(ByVal index As Integer) As Double
        Get
            Return _sampleInjections(index).StopTime
        End Get
    End Property

    Friend ReadOnly Property InjectionDissociationEndTime(ByVal index As Integer) As Double
        Get
            Return _sampleInjections(index).DissociationEndTime
        End Get
    End Property

    Friend ReadOnly Property Color() As Drawing.Color
        Get
            Return _color
        End Get
    End Property

#End Region

#Region " Compare "
    ''' <summary>
    ''' Sorts by file number, then by cycle number. obj must be a KinCurveItem, or CType throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim curve2 As KinCurveItem = CType(obj, KinCurveItem)
        If _fileNumber <> curve2._fileNumber Then
            Return _fileNumber.CompareTo(curve2._fileNumber)
        End If
        Return _cycleNumber.CompareTo(curve2._cycleNumber)
    End Function
#End Region

    ''' <summary>
    ''' Only single-injection curves are adjusted; curves with several injections are left
    ''' unchanged. The data shift left by delta, so with delta 5 a point at 5 s moves to 0 s.
    ''' </summary>
    Friend Sub UpdateInjectionStartAdjustment(ByVal delta As Double)
        ' UpdateInjectionStartAdjustment
        ' This is used in the KineticsAndAffinity evaluation module where user may modify the start of the 
        ' curve before curve fitting. The start of the first injection is adjusted
        ' using the three vertical bars, e.g. using a spiked conc. as assay start.

        If _sampleInjections.Count = 1 Then
            ' A new offset replaces the curve's earlier one (Init's), so that one is first written into the points.
            Dim xArray As Handle = Nothing, yArray As Handle = Nothing
            _bDataCurve.GetArrays(BDataCurveDataType.Doubles, False, 0, 0, xArray, yArray)
            _bDataCurve.SetArrays(xArray, yArray)
            xArray.Free()
            yArray.Free()
            _sampleInjections(0).AdjustStopAndDissEndTimes(-1.0 * delta)
            _bDataCurve.Transform(-1.0 * delta, 0.0)

        End If

    End Sub

    ''' <summary>
    ''' Returns False for an empty curve or for one with a single x value (minX = maxX). All other
    ''' BData errors are rethrown.
    ''' </summary>
    Friend Function GetXMinMax(ByRef minX As Double, ByRef maxX As Double) As Boolean
        ' Used by DeleteRegionXCut in the KineticsAndAffinityReporPoint view
        ' GetMinMax on BDataCurve also get min and max for the Y array but we don't need that.
        Dim dummyY As Double
        Try

            _bDataCurve.GetMinMax(minX, maxX, dummyY, dummyY)
        Catch ex As Data.DataManagementBase.BDataException
            If ex.BDataError = Data.DataManagementBase.BDataErrors.BDataEmptyCurve Then Return False
            Throw
        End Try
        If minX = maxX Then Return False
        Return True
    End Function


    Friend Sub Add(ByVal curve2 As KinCurveItem)
        Math(curve2, "+")
    End Sub

    Friend Sub Subtract(ByVal curve2 As KinCurveItem)
        Math(curve2, "-")
    End Sub

    ''' <summary>
    ''' Both curves are interpolated onto the x range they share, so the result covers only the
    ''' overlap and replaces this curve's data. curve2 is left unchanged. The handles are freed in
    ''' Finally even if a conversion fails.
    ''' </summary>
    Private Sub Math(ByVal curve2 As KinCurveItem, ByVal op As String)
        Dim xHandle As Handle = Nothing
        Dim yHandle As Handle = Nothing
        Dim yHandle2 As Handle = Nothing
        _bDataCurve.GetOverlappingInterpolatedArrays(curve2._bDataCurve, xHandle, yHandle, yHandle2)
        Dim singleXArray As Single()
        Dim singleYArray As Single()
        Dim singleY2Array As Single()
        Try
            singleXArray = xHandle.ToSingleArray
            singleYArray = yHandle.ToSingleArray
            singleY2Array = yHandle2.ToSingleArray
        Finally
            xHandle.Free()
            yHandle.Free()
            yHandle2.Free()
        End Try

        CurveMathUtil.CurveMath(singleXArray, singleYArray, singleY2Array, "Y" & op & "Y_Crv2")

        _bDataCurve.SetArrays(singleXArray, singleYArray)
    End Sub

    Friend Sub Divide(ByVal factor As Double)
        ' Only y is scaled, by 1/factor; x is unchanged.
        _bDataCurve.Rescale(1.0, 1 / factor)
    End Sub

    ''' <summary>
    ''' When the curve lies strictly inside the window, it is cleared without calling ZapXRange.
    ''' include is True only when the window lies within the curve's x range on both sides.
    ''' </summary>
    Friend Sub XCut(ByVal fromX As Double, ByVal toX As Double)
        ' XCut(ByVal fromX As Integer, ByVal toX As Integer)
        ' XCut(   2, 4)
        '               	0   1   2   3   4       X - array
        '		                0   1   2   3	    P1 index
        '	                0 	1	2   3   4		P2 index
        '    	    	    *   *   *   #   #       * removed points,  # remaining points
        ' This is a kind of zap but where also the points on the border are removed
        Dim minX As Double
        Dim maxX As Double
        Dim minY As Double
        Dim maxY As Double
        Dim include As Boolean
        'Single array
        Dim xArraySingle() As Single = Nothing
        Dim yArraySingle() As Single = Nothing
        ' An empty curve returns before GetMinMax is called, because GetMinMax raises
        ' BDataEmptyCurve on an empty curve.
        If _bDataCurve.NumberOfPoints = 0 Then
            Exit Sub
        End If
        _bDataCurve.GetMinMax(minX, maxX, minY, maxY)
        If minX > fromX And maxX < toX Then
            ' Remove all points if curve is smaller than the window
            _bDataCurve.Clear()
            Exit Sub
        ElseIf minX > fromX Or maxX < toX Then
            include = False
        Else
            include = True
        End If

        _bDataCurve.GetArrays(False, xArraySingle, yArraySingle)
        Try
            CurveMathUtil.ZapXRange(xArraySingle, yArraySingle, include, fromX, toX)
            _bDataCurve.SetArrays(xArraySingle, yArraySingle)
        Catch ex As SolratoMathException
            ' NoPointsInCurve means the cut removed every point, so the curve is cleared instead
            ' of raising an error. Every other math error propagates.
            If ex.Type = SolratoMathExceptionType.NoPointsInCurve Then
                ' Assume that a XCut with one report point take the whole curve out = no data
                _bDataCurve.Clear()
            Else
                Throw
            End If
        End Try

    End Sub

    Friend Sub UpdateReportPoint(ByVal window As Integer, _
                                 ByVal position As Integer, _
                                 ByVal relative As RelativeToInjection)
        ' Update report point start and/or stop time for all injections in curve.
        ' This is done for multiple selection

        For Each injection As SampleInjectionItem In _sampleInjections
            injection.UpdateReportPoint(Me, window, position, relative)
        Next
    End Sub

    ''' <summary>
    ''' Adds one chart point per valid report point at (molar concentration, response). cPointAdd
    ''' returns 0 on success; any other value is thrown as an error.
    ''' </summary>
    Friend Sub DisplayRptResponseVsConcentration(ByVal chart As KinChartControl, _
                                                 ByVal color As Drawing.Color)

        Dim curveId As Integer
        Dim colorToUse As Drawing.Color
        If color = Drawing.Color.Empty Then
            colorToUse = _color
        Else
            colorToUse = color
        End If

        Dim toolTip As String

        For Each sampleInjection As SampleInjectionItem In _sampleInjections
            If sampleInjection.IsRptValid Then
                Dim p As New BchartLib.bcPointItem
                p.x = CSng(sampleInjection.MolarConc)
                p.y = CSng(sampleInjection.RptResponse)
                p.Data.Style.Color = [Shared].Util.ColorToUint32(colorToUse)
                ' -1 is the COM-style True value.
                p.AllowExport = -1 ' True
                toolTip = ""
                If KinAffSettings.MoreThanOneResultFile Then
                    toolTip = "File: " & CType(_fileNumber, String) & " "
                End If
                toolTip += "Cycle: " & CType(_cycleNumber, String) & _
                            "  " & _sampleName & _
                            "  " & sampleInjection.Conc.ToString & " " & _concUnit
                p.Tag = toolTip
                curveId = BChart5.cPointAdd(chart.ChartId, p)
                If curveId <> 0 Then
                    Throw New BChartException("cPointAdd", curveId)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Values are appended to the caller's lists, which must already exist.
    ''' </summary>
    Friend Sub GetResponseVsMolarConcentration(ByRef response As List(Of Double), _
                                               ByRef molarConcentration As List(Of Double))

        For Each sampleInjection As SampleInjectionItem In _sampleInjections
            If sampleInjection.IsRptValid Then
                response.Add(sampleInjection.RptResponse)
                molarConcentration.Add(sampleInjection.MolarConc)
            End If
        Next

    End Sub

    Friend Function GetParameterValueFromKeyword(ByVal parameterName As String) As String
        'Returns the value of the given parameter
        For Each Param As KeywordItem In _sampleKeywords
            ' The first keyword in list order whose key ends with "_" plus the name, ignoring
            ' case, wins.
            If Param.Key.ToUpper.EndsWith("_" & parameterName.ToUpper) Then
                ' The key contain the name of the sample injection.
                ' We need to match Sample_#1_Rmax and Sample_#10_Rmax in the keyword list
                ' Mark that the name _#1 could be confused with _#10, thus we need the _"

                Return Param.Value
            End If
        Next

        ' Par name not found in keywords list
        Return ""

    End Function

    ''' <summary>
    ''' A keyword of type Mw takes precedence over a key ending in "_MW1".
    ''' </summary>
    Friend Function GetMolecularWeight() As String
        ' Returns the molecular weight for the chemical component bound to the ligand
        For Each param As KeywordItem In _sampleKeywords
            If param.Type = KeywordType.Mw Then
                Return param.Value
            End If
        Next
        For Each param As KeywordItem In _sampleKeywords
            If param.Key.ToUpper.EndsWith("_MW1") Then
                Return param.Value
            End If
        Next
        Return ""
    End Function

    Friend Function GetMolecularWeight2() As String
        ' Returns the molecular weight for the chemical component for a second binding molecule to the ligand (captured in the ligand)
        For Each param As KeywordItem In _sampleKeywords
            If param.Key.ToUpper.EndsWith("_MW2") Then
                Return param.Value
            End If
        Next
        Return ""
    End Function

    Friend Function GetMolarConcentration2() As Double
        ' Returns the molar conc for the chemical component for a second binding molecule to the ligand (captured in the ligand)
        ' Not used in injection item, but here because it relates to the molar conc and 
        ' the kinetics/affinity module concentration table 
        Return _sampleInjections(0).MolarConc2
    End Function

    Friend Function GetFlow() As Integer
        Return _flow
    End Function


    ''' <summary>
    ''' For example, subset 2, cycle 5, curve name "A" and one injection at 10 nM give "Rmax_2
    ''' Cycle: 5  A  10 nM".
    ''' </summary>
    Friend Function Name(ByVal moreThanOneSubset As Boolean, _
                         Optional ByVal subsetNumber As Integer = 0, _
                         Optional ByVal curveName As String = "") As String
        ' Create a unique curve name to be displayed in the grid

        Dim tmp As String = ""
        If moreThanOneSubset Then tmp += "Rmax_" + subsetNumber.ToString + "  "

        ' Display file number if more than one result file (a kinetics assay may collect several subsets to be fitted simultaneously)
        If KinAffSettings.MoreThanOneResultFile Then
            tmp += "File: " & CType(_fileNumber, String) & " "
        End If
        ' Add cycle number and 
        tmp += "Cycle: " & CType(_cycleNumber, String) & "  "

        If moreThanOneSubset Then
            tmp += curveName + "  "
        End If
        If _sampleInjections.Count = 1 Then
            tmp += GetConcentration(0).ToString + " " + _concUnit
        End If
        Return tmp
    End Function

    ' Overloading
    Friend Sub GetDoubleArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xHandle As Handle, ByRef yHandle As Handle)
        _bDataCurve.GetArrays(BDataCurveDataType.doubleType, removeBadData, fromX, toX, xHandle, yHandle)
    End Sub

    Friend Sub GetDoubleArrays(ByVal removeBadData As Boolean, ByRef xArray As Double(), ByRef yArray As Double())
        _bDataCurve.GetArrays(removeBadData, xArray, yArray)
    End Sub

    Friend Sub GetDoubleArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xArray As Double(), ByRef yArray As Double())
        _bDataCurve.GetArrays(removeBadData, fromX, toX, xArray, yArray)
    End Sub

    ' Support deletion of report point
    Friend Sub GetPointFromX(ByVal fromX As Double, ByRef index As Integer, ByRef x As Double, ByRef y As Double)
        index = _bDataCurve.GetPointFromX(fromX, x, y)
    End Sub
    Friend Sub GetPoint(ByVal index As Integer, _
                        ByRef x As Double, _
                        ByRef y As Double)
        _bDataCurve.GetPoint(index, x, y)
    End Sub

    ''' <summary>
    ''' Returns a start and stop pair per injection, so two injections give [start0, stop0, start1,
    ''' stop1].
    ''' </summary>
    Friend Function RestartTimes() As List(Of Double)
        ' Returns a list of times for start and stop of each injection relative time zero.
        ' This is can be used by sub classes to FitModuleBase to set the restart times for piecewise fitting.
        ' Normally between steady state and dissociation state 
        Dim times As New List(Of Double)
        For i As Integer = 0 To NoInjections - 1
            times.Add(Me(i))
            times.Add(Me.InjectionStopTime(i))
        Next
        Return times
    End Function

#Region " Save / Open "

   
    Friend Sub Save(ByVal mode As KineticsAffinityMode, _
                    ByVal curveSection As XmlSection)

        Dim singleXArray() As Single = Nothing
        Dim singleYArray() As Single = Nothing

        curveSection.AddChildNode(_NODE_FILE_INDEX, _fileNumber)
        curveSection.AddChildNode(_NODE_CYCLE_NUMBER, _cycleNumber)
        curveSection.AddChildNode(_NODE_SAMLE_NAME, _sampleName, XmlSectionValueNodeType.valueCDATA)
        curveSection.AddChildNode(_NODE_CONC_UNIT, _concUnit, XmlSectionValueNodeType.valueCDATA)
        curveSection.AddChildNode(_NODE_TOOL_TIP, _toolTip, XmlSectionValueNodeType.valueCDATA)
       
        ' Nested sections with injection data 
        Dim injectionsSection As New XmlSection("<Injections></Injections>")
        Dim injectionSection As XmlSection

        For Each Injection As SampleInjectionItem In _sampleInjections
            injectionSection = New XmlSection("<Injection></Injection>")
            injectionSection.AddChildNode(_NODE_START_TIME, Injection.StartTime)
            injectionSection.AddChildNode(_NODE_STOP_TIME, Injection.StopTime)
            injectionSection.AddChildNode(_NODE_CONCENTRATION, Injection.Conc)
            injectionSection.AddChildNode(_NODE_MOLAR_CONCENTRATION, Injection.MolarConc)
            ' Response is stored only in affinity mode and only for valid report points. Open
            ' relies on this to set the report point flag.
            If mode = KineticsAffinityMode.Affinity AndAlso Injection.IsRptValid Then
                injectionSection.AddChildNode(_NODE_RESPONSE, Injection.RptResponse)
            End If
            injectionsSection.AddChildSection(injectionSection)
        Next

        curveSection.AddChildSection(injectionsSection)

        If mode = KineticsAffinityMode.Kinetics Then
            ' Save the data arrays
            _bDataCurve.GetArrays(False, singleXArray, singleYArray)
            Save(curveSection, singleXArray, _NODE_X_ARRAY)
            Save(curveSection, singleYArray, _NODE_Y_ARRAY)
        End If

    End Sub

    ''' <summary>
    ''' BlockCopy copies the raw 4-byte singles in memory order. For example, 1000 points take 4000
    ''' bytes, which become 5336 base64 characters.
    ''' </summary>
    Private Sub Save(ByRef section As XmlSection, ByRef singleArray() As Single, ByVal sectionName As String)

        ' Arrays are encoded as base64 in CDATA
        Dim bytes(System.Buffer.ByteLength(singleArray) - 1) As Byte

        System.Buffer.BlockCopy(singleArray, 0, bytes, 0, System.Buffer.ByteLength(singleArray))
        ' Convert to base 64
        Dim base64 As String = System.Convert.ToBase64String(bytes)
        ' Done!
        section.AddChildNode(sectionName, base64, XmlSectionValueNodeType.valueCDATA)

    End Sub

    ''' <summary>
    ''' Injections are appended, so this expects an empty injection list. Flow, assay step, ligand,
    ''' keywords and status are not restored, and the curve is always marked included.
    ''' </summary>
    Friend Sub Open(ByVal mode As KineticsAffinityMode, _
                    ByVal curveSection As XmlSection)

        Dim singleXArray() As Single = Nothing
        Dim singleYArray() As Single = Nothing
        Dim injectionSection As XmlSection
        Dim startTime As Double
        Dim stopTime As Double
        Dim concentration As Double
        Dim molarConcentration As Double
        Dim rptValid As Boolean
        Dim response As Double

        _fileNumber = curveSection.GetInteger(_NODE_FILE_INDEX)
        _cycleNumber = curveSection.GetInteger(_NODE_CYCLE_NUMBER)
        _sampleName = curveSection.GetString(_NODE_SAMLE_NAME)
        _concUnit = curveSection.GetString(_NODE_CONC_UNIT)
        _toolTip = curveSection.GetString(_NODE_TOOL_TIP)

        Dim injectionsSection As XmlSection = curveSection.GetSection(_NODE_INJECTIONS)

        For Each injectionNode As Xml.XmlNode In injectionsSection.GetChildNodes

            injectionSection = New XmlSection(injectionNode)

            startTime = injectionSection.GetDouble(_NODE_START_TIME)
            stopTime = injectionSection.GetDouble(_NODE_STOP_TIME)
            concentration = injectionSection.GetDouble(_NODE_CONCENTRATION)
            molarConcentration = injectionSection.GetDouble(_NODE_MOLAR_CONCENTRATION)

            ' A Response node is written only for valid affinity report points, so its presence
            ' alone marks the restored report point as valid.
            If injectionSection.GetNode(_NODE_RESPONSE) Is Nothing Then
                rptValid = False
                response = 0.0
            Else
                rptValid = True
                response = injectionSection.GetDouble(_NODE_RESPONSE)
            End If

            _sampleInjections.Add(New SampleInjectionItem( _
                                  startTime, stopTime, concentration, molarConcentration, _
                                  rptValid, response))

        Next

        ' Data arrays exist only in kinetics mode, so mode must match the mode used by Save.
        If mode = KineticsAffinityMode.Kinetics Then
            ' Read the data arrays
            singleXArray = Open(curveSection, _NODE_X_ARRAY)
            singleYArray = Open(curveSection, _NODE_Y_ARRAY)
            _bDataCurve.SetArrays(singleXArray, singleYArray)
        End If

        _included = True

    End Sub

    Private Function Open(ByVal section As XmlSection, ByVal sectionName As String) As Single()
        Dim base64 As String = section.GetString(sectionName)
        Dim bytes() As Byte = System.Convert.FromBase64String(base64)
        ' The byte count must be a multiple of 4; otherwise BlockCopy throws, because the
        ' destination array is shorter than the source.
        Dim singleArray(System.Buffer.ByteLength(bytes) \ 4 - 1) As Single
        System.Buffer.BlockCopy(bytes, 0, singleArray, 0, System.Buffer.ByteLength(bytes))
        Return singleArray
    End Function

#End Region

#Region " Clone "
    ''' <summary>
    ''' The new instance still takes and advances the shared color index before its color is
    ''' overwritten. Injections are cloned, while the keyword items are the same objects in a new
    ''' list.
    ''' </summary>
    Friend Function Clone() As KinCurveItem
        Dim curve As New KinCurveItem()
        ' The default curve created by the field initializer is disposed before the clone replaces
        ' it.
        curve._bDataCurve.Dispose()
        curve._bDataCurve = CType(_bDataCurve.Clone, BDataCurve)
        curve._included = _included
        curve._fileNumber = _fileNumber
        curve._cycleNumber = _cycleNumber
        curve._sampleName = _sampleName
        curve._concUnit = _concUnit
        curve._flow = _flow
        curve._status = _status

        curve._sampleInjections = New List(Of SampleInjectionItem)
        For Each injection As SampleInjectionItem In _sampleInjections
            curve._sampleInjections.Add(injection.Clone)
        Next

        curve._toolTip = _toolTip
        curve._assayStep = _assayStep
        curve._color = _color
        curve._ligand = _ligand
        curve._sampleKeywords = New List(Of KeywordItem)
        For Each sampleKeyword As KeywordItem In _sampleKeywords
            curve._sampleKeywords.Add(sampleKeyword)
        Next

        Return curve
    End Function
#End Region

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Repeated calls do nothing more. After disposal _bDataCurve is Nothing, so members that
        ' use the curve data fail.
        If Not Me.disposedValue Then
            If disposing Then
                ' Free managed state
                If Not _bDataCurve Is Nothing Then
                    _bDataCurve.Dispose()
                    _bDataCurve = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
#End Region
