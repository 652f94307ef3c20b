' Wraps one sample cycle of a spectrometer response curve for the calibration-free concentration
' evaluation. It keeps the cycle's points in a BDataCurve together with its injection times,
' keywords, fit window and initial rate. The CurveItem constructor cuts the raw curve around the
' sample injection and shifts it so the injection starts at x = 0 and the baseline averages to
' zero; it then sets a default fit window. Open rebuilds the same state from an XML section
' written by Save, which stores the arrays as base64 of raw Single bytes. Later calls such as
' XCut, XAdjust, Subtract and the initial-rate methods read and rewrite the shared BDataCurve and
' fit bounds, and DisplayInGrid and DisplayInChart show the results.
Option Strict On
Option Explicit On 

Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.Math.ModelFit
Imports Solrato.Math
Imports Syncfusion.Windows.Forms.Grid

''' <summary>
''' Both ordering and Equals key on file number first and cycle number second, so sorting gives
''' (1,20), (2,3), (2,7).
''' </summary>
Public Class ConcCurveItem
    Implements IComparable
    Implements IDisposable
    ''' <summary>
    ''' Single store for this item's points; every array read, transform, cut, subtraction and save
    ''' goes through it, Clone replaces it and Dispose releases it.
    ''' </summary>
    Private _bDataCurve As New Solrato.Data.DataManagementBase.BDataCurve(BDataCurveType.SpectrometerResponse, BDataCurveClass.Raw, _
                                  BDataCurveDataType.BFloat)
    Private _included As Boolean
    Private _display As Boolean
    Private _fileNumber As Integer
    Private _cycleNumber As Integer
    Private _sampleName As String
    Private _temperature As Integer
    Private _curveName As String
    ''' <summary>
    ''' Stays at its default unless the SampleInjectionItem built in the constructor reports a
    ''' status other than Ok; that status is then copied here and the curve gets no points.
    ''' </summary>
    Private _status As EnumsAndHelp.CurveStatus
    ''' <summary>
    ''' A value above 0 means a blank cycle was subtracted; DisplayInGrid shows N/A for 0 or less.
    ''' </summary>
    Private _blankCycleForSubtraction As Integer
    Private _blankFileNumberForSubtraction As Integer
    ''' <summary>
    ''' Injection start and stop times; after the CurveItem constructor they sit in the shifted
    ''' frame where the first injection starts at 0.
    ''' </summary>
    Private _sampleInjections As New List(Of SampleInjectionItem)
    Private _flow As Double
    Private _toolTip As String
    Private _assayStep As String
    Private _ligand As String
    Private _sampleKeywords As New List(Of KeywordItem)
    Private _color As Color
    ''' <summary>
    ''' Shared by all instances and incremented by every run of the parameterless constructor,
    ''' including those made through Clone and the CurveItem constructor.
    ''' </summary>
    Private Shared _colorIndex As Integer
    ''' <summary>
    ''' Fit window bounds in the shifted x frame; XAdjust sets both to NaN when no good points
    ''' remain.
    ''' </summary>
    Private _xStartFit As Double
    Private _xEndFit As Double
    ''' <summary>
    ''' Stays -1 until a caller assigns a position through Index.
    ''' </summary>
    Private _index As Integer = -1
    Private _displayStyle As EnumsAndHelp.CurveDisplayStyle = EnumsAndHelp.CurveDisplayStyle.SOLID
    ''' <summary>
    ''' NaN when no rate could be computed; DisplayInGrid shows that as nd.
    ''' </summary>
    Private _initialRate As Double
    ''' <summary>
    ''' Holds the result of the last successful CalculateLinearFit; the initial-rate methods read
    ''' its parameter a right after fitting.
    ''' </summary>
    Private _expression As Solrato.Math.Expression.ExpressionBase
    ''' <summary>
    ''' Curve number passed to ModelBase.Calculate in CalculateFinalInitalRate, where -1 yields a
    ''' NaN rate.
    ''' </summary>
    Private _curveIndex As Integer

    ' members used for open/save
    Private Const _CAPTURE_INJECTION_PREFIX As String = "CAPTURE_"
    ''' <summary>
    ''' These strings are the XML node names used by both Save and Open; renaming one makes that
    ''' value unreadable in files written earlier.
    ''' </summary>
    Private Const _NODE_FILE_INDEX As String = "FileIndex"
    Private Const _NODE_CYCLE_NUMBER As String = "CycleNumber"
    Private Const _NODE_CONC_UNIT As String = "ConcUnit"
    Private Const _NODE_TOOL_TIP As String = "ToolTip"
    Private Const _NODE_SAMLE_NAME As String = "SampleName"
    Private Const _SECTION_FIT_START_X As String = "FitStartX"
    Private Const _SECTION_FIT_END_X As String = "FitEndX"
    Private Const _SECTION_CURVE_INCLUDED As String = "Included"
    Private Const _SECTION_FLOW As String = "Flow"
    Private Const _SECTION_BLANK_CYCLE_FOR_SUBTRACTION As String = "BlankCycleForSubtraction"
    Private Const _SECTION_BLANK_FILE_NUMBER_FOR_SUBTRACTION As String = "BlankFileNumberForSubtraction"
    ''' <summary>
    ''' The stored spelling is part of the file format, so Save and Open must keep using the same
    ''' text.
    ''' </summary>
    Private Const _SECTION_INITIAL_RATE As String = "InitalRate"
    Private Const _NODE_INJECTIONS As String = "SampleInjections"
    Private Const _NODE_INJECTION As String = "SampleInjection"
    Private Const _NODE_START_TIME As String = "StartTime"
    Private Const _NODE_STOP_TIME As String = "StopTime"
    Private Const _NODE_X_ARRAY As String = "XArray"
    Private Const _NODE_Y_ARRAY As String = "YArray"
    ''' <summary>
    ''' Window in the shifted x of _bDataCurve, with the injection start at 0, over which the
    ''' initial rate is fitted; points from x 12 through x 25 inclusive are kept.
    ''' </summary>
    Private Const INTIAL_RATE_WINDOW_START As Double = 12
    Private Const INTIAL_RATE_WINDOW_END As Double = 25

#Region "Properties"

    Friend Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal Value As Integer)
            _index = Value
        End Set
    End Property

    Friend Property CurveIndex() As Integer
        Get
            Return _curveIndex
        End Get
        Set(ByVal Value As Integer)
            _curveIndex = Value
        End Set
    End Property


    Friend Property Included() As Boolean
        Get
            Return _included
        End Get

        Set(ByVal Value As Boolean)
            _included = Value
        End Set

    End Property

    Friend Property Display() As Boolean
        Get
            Return _display
        End Get

        Set(ByVal Value As Boolean)
            _display = Value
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

    Friend ReadOnly Property Temperature() As Integer
        Get
            Return _temperature
        End Get
    End Property

    Friend Property BlankCycleForSubtraction() As Integer
        Get
            Return _blankCycleForSubtraction
        End Get
        Set(ByVal Value As Integer)
            _blankCycleForSubtraction = Value
        End Set
    End Property

    Friend Property BlankFileNumberForSubtraction() As Integer
        Get
            Return _blankFileNumberForSubtraction
        End Get
        Set(ByVal Value As Integer)
            _blankFileNumberForSubtraction = Value
        End Set
    End Property

    Friend ReadOnly Property ToolTip() As String
        Get
            Return _toolTip
        End Get
    End Property

    Friend ReadOnly Property CurveName() As String
        Get
            Return _curveName
        End Get
    End Property

    ''' <summary>
    ''' File and cycle are joined by a dash, so file 2 and cycle 15 give "2-15".
    ''' </summary>
    Friend ReadOnly Property CycleName() As String
        Get
            Return CStr(_fileNumber) + "-" + CStr(_cycleNumber)
        End Get
    End Property

    Friend ReadOnly Property Status() As EnumsAndHelp.CurveStatus
        Get
            Return _status
        End Get
    End Property

    ''' <summary>
    ''' A curve with no injections counts as blank, because the loop never runs and True is
    ''' returned.
    ''' </summary>
    Friend ReadOnly Property IsBlank() As Boolean
        Get
            Dim si As SampleInjectionItem
            For Each si In _sampleInjections
                If si.IsBlank = False Then Return False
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
    ''' This is the default property, so item(0) returns the first injection's start time; an index
    ''' outside 0..NoInjections-1 throws from the List.
    ''' </summary>
    Default Friend ReadOnly Property InjectionStartTime(ByVal index As Integer) As Double
        Get
            Return _sampleInjections.Item(index).StartTime
        End Get
    End Property

    Friend ReadOnly Property InjectionStopTime(ByVal index As Integer) As Double
        Get
            Return _sampleInjections.Item(index).StopTime
        End Get
    End Property


    ''' <summary>
    ''' CInt rounds to the nearest integer with halves going to even, so a flow of 12.5 reads as 12
    ''' and 13.5 reads as 14.
    ''' </summary>
    Friend ReadOnly Property Flow() As Integer
        Get
            Return CInt(Me._flow)
        End Get
    End Property

    ''' <summary>
    ''' The cycle number is zero-padded to five digits so string order matches numeric order; 7
    ''' becomes "00007" and sorts before "00012". Name, ligand, sample and temperature then separate
    ''' equal cycles.
    ''' </summary>
    Friend ReadOnly Property SortKey() As String
        Get
            Return Me._cycleNumber.ToString.PadLeft(5, "0"c) & _curveName & _ligand & _sampleName & _temperature.ToString
        End Get
    End Property


    Friend Property DisplayStyle() As EnumsAndHelp.CurveDisplayStyle
        Get
            Return Me._displayStyle
        End Get
        Set(ByVal Value As EnumsAndHelp.CurveDisplayStyle)
            _displayStyle = Value
        End Set
    End Property

    Friend ReadOnly Property InitialRate() As Double
        Get
            Return Me._initialRate
        End Get
    End Property

    Friend ReadOnly Property FitStart() As Double
        Get
            Return Me._xStartFit
        End Get
    End Property

    Friend ReadOnly Property FitEnd() As Double
        Get
            Return Me._xEndFit
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Bumps the shared counter and marks the item for display; every other field keeps its default
    ''' until the CurveItem constructor, Open or Clone fills it.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        _colorIndex = _colorIndex + 1
        _display = True
    End Sub

    ''' <summary>
    ''' Builds the item from a raw curve: it finds the sample injection, cuts and normalizes the
    ''' points, sets the fit window, then collects names, keywords and the tool tip. It returns
    ''' early with no points when no injection name starts with "Sample" or when the injection item
    ''' is not Ok.
    ''' </summary>
    Friend Sub New(ByVal curve As CurveItem, ByVal sampleName As String)
        Me.New()
        Dim xArray() As Single = Nothing
        Dim yArray() As Single = Nothing
        _curveName = curve.Name
        _temperature = curve.Temperature
        _display = True
        _displayStyle = EnumsAndHelp.CurveDisplayStyle.SOLID

        Dim hostText As String = ""
        Dim si As InjectionItem
        Dim ds As SampleInjectionItem
        ' Only the first injection whose name starts with "Sample" is used, and its flow becomes
        ' this item's flow.
        For Each si In curve.Cycle.Injections
            If si.Name.StartsWith("Sample") Then
                hostText = si.Name
                Me._flow = si.Flow
                Exit For
            End If
        Next
        If hostText = "" Then Return
        si = curve.Cycle.Injections.Item(hostText)
        ds = New SampleInjectionItem(si, curve)
        ' A failing injection leaves _sampleInjections empty, so the status is what tells callers
        ' why.
        If ds.Status = EnumsAndHelp.CurveStatus.Ok Then
            _sampleInjections.Add(ds)
        Else
            _status = ds.Status
            Exit Sub
        End If

        If _sampleInjections.Count = 0 Then Exit Sub

        ' Get the Arrays
        Dim firstStart As Double = Double.MaxValue
        Dim lastStop As Double = Double.MinValue
        Dim sampleInjection1 As SampleInjectionItem

        ' Finds the earliest injection start and the latest end. The end is the dissociation end
        ' when that is valid and the injection stop otherwise, so start 120, stop 240 and a valid
        ' dissociation end of 600 give a window from 120 to 600 before padding.
        For Each sampleInjection1 In _sampleInjections
            If sampleInjection1.StartTime < firstStart Then firstStart = sampleInjection1.StartTime
            If sampleInjection1.IsDissociationValid = True Then
                If sampleInjection1.DissociationEndTime > lastStop Then lastStop = sampleInjection1.DissociationEndTime
            Else
                If sampleInjection1.StopTime > lastStop Then lastStop = sampleInjection1.StopTime
            End If
        Next
        ' Pads the window by the before-start and after-dissociation margins so baseline and tail
        ' points are included in the copied arrays.
        curve.GetArrays(False, firstStart - TIME_BEFORE_INJECTION_START, lastStop + TIME_AFTER_DISSOCIATION_END, xArray, yArray)
        _bDataCurve.SetArrays(xArray, yArray)
        ' The start is negated so the transform moves the first injection start to x = 0; a start
        ' at 120 gives a shift of -120.
        Dim FShift As Double = (-1.0#) * firstStart     ' Must be multiplied by -1      (for x-shift)
        Dim i1 As Integer
        Dim i2 As Integer
        ' The baseline index range is looked up on the original, unshifted curve at fixed offsets
        ' after the injection start, and every point between the two indices inclusive is
        ' averaged.
        Call curve.GetPointFromX(firstStart + Y_TRANSFORM_AVERAGING_START, i1, 0.0#, 0.0#)
        Call curve.GetPointFromX(firstStart + Y_TRANSFORM_AVERAGING_END, i2, 0.0#, 0.0#)
        Dim yav As Double = 0.0#
        Dim iav As Integer = 0
        Dim y As Double
        For i3 As Integer = i1 To i2
            Call curve.GetPoint(i3, 0.0#, y)
            yav = yav + y
            iav = iav + 1
        Next
        ' The average is negated so the baseline shift pulls the mean over that range to zero;
        ' readings of 100, 102 and 104 give -102.
        yav = (-1.0#) * yav / CDbl(iav)    ' BaseLine shift
        _bDataCurve.Transform(FShift, yav)

        ' Injection times get the same x shift as the points so they stay aligned with the
        ' transformed curve.
        For Each sampleInjection1 In _sampleInjections
            sampleInjection1.xTransform((-1.0#) * firstStart)
        Next

        ' Only one injection is added above, so sampleInjection1 still refers to it here. The fit
        ' starts an offset before that injection's start. Its end is pulled in by the stop offset
        ' only if the result still lies after the fit start; otherwise the injection stop itself
        ' is used.
        _xStartFit = sampleInjection1.StartTime - FIT_START_OFFSET_BEFORE_INJECTION_START
        If sampleInjection1.StopTime - FIT_STOP_OFFSET_BEFORE_INJECTION_STOP > _xStartFit Then
            _xEndFit = sampleInjection1.StopTime - FIT_STOP_OFFSET_BEFORE_INJECTION_STOP
        Else
            _xEndFit = sampleInjection1.StopTime
        End If

        Dim keyword As KeywordItem

        _fileNumber = curve.Cycle.FileNumber
        _cycleNumber = curve.Cycle.CycleNumber
        ' The sample name comes from the INJ_SAMPLE keyword of the first sample injection, while
        ' assay step and ligand fall back to empty text when their keywords are missing.
        keyword = curve.GetKeyword(KeywordType.INJ_SAMPLE, curve.FirstSampleInjectionName)
        _sampleName = keyword.Value

        ' get assay step
        keyword = curve.GetKeyword(KeywordType.ASSAY_STEP)
        If keyword Is Nothing Then
            _assayStep = ""
        Else
            _assayStep = keyword.Value
        End If

        keyword = curve.GetKeyword(hostText, "Ligand", 0)
        If keyword Is Nothing Then
            _ligand = ""
        Else
            _ligand = keyword.Value
        End If

        ' Keyword keys use underscores where the injection name has spaces, so "Sample 1" selects
        ' keys starting with "Sample_1". GetParameterValueFromKeyword and GetMolecularWeight
        ' search this list.
        Dim keywordItemName As String = hostText.Replace(" ", "_")
        For Each keyword In curve.KeyWords
            If keyword.Key.StartsWith(keywordItemName) Then _sampleKeywords.Add(keyword)
        Next

        ' With several result files the tool tip includes the file number, giving "#2-15  Flow:
        ' 30(unit)" instead of "#15  Flow: 30(unit)".
        If CalibrationFreeConcSettings.MoreThanOneResultFile Then
            _toolTip = "#" & _fileNumber.ToString & "-" & _cycleNumber.ToString
        Else
            _toolTip = "#" & _cycleNumber.ToString
        End If
        _toolTip &= "  Flow: " & _flow & "(" & CalibrationFreeConcSettings.FlowUnit & ")"

    End Sub


    ''' <summary>
    ''' Fits a straight line and keeps it in _expression. It returns False when there are fewer than
    ''' two points or fewer than two distinct x values; x = {5, 5, 5} returns False. BadInData from
    ''' the fit also returns False, while any other math error propagates.
    ''' </summary>
    Private Function CalculateLinearFit(ByRef xValues() As Double, ByVal yValues() As Double) As Boolean
        ' Returns False if number of points < 2

        If Not xValues.Length >= 2 Then Return False

        ' The scan stops as soon as two distinct x values are seen, so a long array is not walked
        ' in full.
        Dim xList As New ArrayList
        For Each currValue As Double In xValues
            If Not xList.Contains(currValue) Then xList.Add(currValue)
            If xList.Count >= 2 Then Exit For
        Next
        If xList.Count < 2 Then Return False

        Dim linear As New Solrato.Math.Expression.LinearRegressionExpression
        Try
            linear.Fit(xValues, yValues)
        Catch ex As SolratoMathException
            If ex.Type = SolratoMathExceptionType.BadInData Then
                Return False
            Else
                Throw
            End If
        End Try
        _expression = linear
        Return True
    End Function

    ''' <summary>
    ''' Returns the points of _bDataCurve between minX and maxX. Both arrays come back as Nothing
    ''' when no usable range exists or any exception occurs, and callers test xArray for Nothing.
    ''' </summary>
    Private Sub GetArrays(ByVal removeBadData As Boolean, ByVal minX As Double, ByVal maxX As Double, ByRef xArray() As Double, ByRef yArray() As Double)

        Try
            _bDataCurve.GetArrays(removeBadData, minX, maxX, xArray, yArray)
            Dim i1 As Integer
            Dim i2 As Integer
            ' y values of 1.0E+35 or more count as bad. i1 and i2 become the first and last
            ' indices that lie inside the range and have good y, and the arrays are fetched again
            ' using those x values as bounds.
            If removeBadData Then
                For i1 = 0 To xArray.Length - 1
                    If xArray(i1) >= minX AndAlso yArray(i1) < 1.0E+35 Then Exit For
                Next
                For i2 = xArray.Length - 1 To 0 Step -1
                    If xArray(i2) <= maxX AndAlso yArray(i2) < 1.0E+35 Then Exit For
                Next
                If i1 > 0 Or i2 < xArray.Length - 1 Then
                    ' At least two points are required; when i1 equals i2, leaving a single point,
                    ' the result is also Nothing.
                    If i1 < i2 Then
                        Dim newXArray() As Double = Nothing
                        Dim newYArray() As Double = Nothing
                        Dim newMinX As Double = xArray(i1)
                        Dim newMaxX As Double = xArray(i2)
                        _bDataCurve.GetArrays(removeBadData, newMinX, newMaxX, newXArray, newYArray)
                        xArray = newXArray
                        yArray = newYArray
                    Else
                        ' no points with the acceptable range
                        xArray = Nothing
                        yArray = Nothing
                    End If
                Else
                    ' No need to do anything
                End If
            Else
                ' Without bad-data removal, any points still past the bounds are trimmed by
                ' copying. For x = {0, 5, 10, 15, 20} with minX 4 and maxX 16, i1 = 1 and i2 = 3,
                ' giving {5, 10, 15}.
                For i1 = 0 To xArray.Length - 1
                    If xArray(i1) >= minX Then Exit For
                Next
                For i2 = xArray.Length - 1 To 0 Step -1
                    If xArray(i2) <= maxX Then Exit For
                Next
                If i1 > 0 Or i2 < xArray.Length - 1 Then
                    Dim newXArray(i2 - i1) As Double
                    Dim newYArray(i2 - i1) As Double
                    For i3 As Integer = 0 To i2 - i1
                        newXArray(i3) = xArray(i1 + i3)
                        newYArray(i3) = yArray(i1 + i3)
                    Next
                    xArray = newXArray
                    yArray = newYArray
                Else
                    ' No need to do anything
                End If
            End If
        Catch ex As Exception
            xArray = Nothing
            yArray = Nothing
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Fills one grid row: an inclusion checkbox labeled with the cycle number, the rounded flow,
    ''' the initial rate and the blank that was used.
    ''' </summary>
    Friend Sub DisplayInGrid(ByVal grid As GridControl, ByVal rowIndex As Integer)
        With grid
            .Item(rowIndex, GRID_COL_CYCLE).CellType = "CheckBox"
            .Item(rowIndex, GRID_COL_CYCLE).CheckBoxOptions = New GridCheckBoxCellInfo(True.ToString, False.ToString, "", True)
            .Item(rowIndex, GRID_COL_CYCLE).Description = Me.CycleNumber.ToString
            .Item(rowIndex, GRID_COL_CYCLE).CellValue = _included
            .Item(rowIndex, GRID_COL_FLOW).CellValue = Me.Flow.ToString
            ' Double.Equals treats NaN as equal to NaN, so a rate that was not computed shows as
            ' nd.
            If _initialRate.Equals(Double.NaN) Then
                .Item(rowIndex, GRID_COL_INITIAL_RATE).CellValue = "nd"
            Else
                .Item(rowIndex, GRID_COL_INITIAL_RATE).CellValue = _initialRate
            End If
            ' The blank column shows "#file-cycle" when there are several result files, for
            ' example "#2-4", and the cycle alone otherwise. It shows N/A when no blank cycle
            ' above 0 is set.
            If CalibrationFreeConcSettings.MoreThanOneResultFile Then
                .Item(rowIndex, GRID_COL_BLANK_USED).Text = CStr(IIf(BlankCycleForSubtraction > 0, "#" & BlankFileNumberForSubtraction.ToString & "-" & BlankCycleForSubtraction.ToString, "N/A"))
            Else
                .Item(rowIndex, GRID_COL_BLANK_USED).Text = CStr(IIf(BlankCycleForSubtraction > 0, BlankCycleForSubtraction.ToString, "N/A"))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds this curve to the chart as a linked curve, registers the tool tip for it and returns
    ''' the chart's curve id. Passing Color.Empty as the color means the item's own color is used.
    ''' </summary>
    Friend Function DisplayInChart(ByVal chart As ConcChartControl, ByVal toolTip As String, ByVal color As Color) As Integer
        Dim v As Integer
        Dim displayColor As Color
        If color = System.Drawing.Color.Empty Then
            displayColor = _color
        Else
            displayColor = color
        End If
        Dim lineStyle As Integer
        ' The display style picks the line style code; washed-out curves keep the solid code but
        ' get a lighter color.
        Select Case (_displayStyle)
            Case EnumsAndHelp.CurveDisplayStyle.SOLID
                lineStyle = 6
            Case EnumsAndHelp.CurveDisplayStyle.DASHED
                lineStyle = 1
            Case EnumsAndHelp.CurveDisplayStyle.WASHED_OUT
                lineStyle = 6
                ' This lightens displayColor, capping each channel at 255. (100, 50, 200)
                ' becomes (255, 230, 255).
                displayColor = System.Drawing.Color.FromArgb(System.Math.Min(displayColor.R + EXCLUDED_INCREASE_FACTOR, 255), System.Math.Min(displayColor.G + EXCLUDED_INCREASE_FACTOR, 255), System.Math.Min(displayColor.B + EXCLUDED_INCREASE_FACTOR, 255))
        End Select
        ' RGB packs the three channels into the integer color that the chart call takes.
        v = RGB(displayColor.R, displayColor.G, displayColor.B)
        Dim bChartId As Integer = _bDataCurve.CreateLinkedBChartCurve(chart.ChartId, toolTip, False, v, 0, False, lineStyle)
        chart.AddCurveToolTip(toolTip, bChartId)
        Return bChartId
    End Function


    ''' <summary>
    ''' Empty text gives NaN. Text that parses as an invariant-culture number is returned as is, so
    ''' "1.5e3" gives 1500. Anything else is evaluated by CurveCalcChar over the curve's points with
    ''' bad data removed.
    ''' </summary>
    Public Function GetValueFromExpression(ByVal expression As String) As Double
        Dim v As Double
        Dim xValues() As Double = Nothing
        Dim yValues() As Double = Nothing
        If expression = "" Then
            Return Double.NaN
        ElseIf Double.TryParse(expression, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, v) Then
            Return v
        Else
            _bDataCurve.GetArrays(True, xValues, yValues)
            Return CurveMathUtil.CurveCalcChar(expression, xValues, yValues)
        End If
    End Function

    ''' <summary>
    ''' The cast throws when obj is not a ConcCurveItem; file number decides first and cycle number
    ''' breaks ties.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim compareCurve As ConcCurveItem = CType(obj, ConcCurveItem)
        If _fileNumber <> compareCurve._fileNumber Then
            Return _fileNumber.CompareTo(compareCurve._fileNumber)
        Else
            Return _cycleNumber.CompareTo(compareCurve._cycleNumber)
        End If

    End Function

    ''' <summary>
    ''' Returns True only when both file number and cycle number match; differing file numbers
    ''' always return False.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim compareCurve As ConcCurveItem = CType(obj, ConcCurveItem)
        If _fileNumber <> compareCurve._fileNumber Then
            Return (_fileNumber.CompareTo(compareCurve._fileNumber) = 0)
        Else
            Return _cycleNumber.Equals(compareCurve._cycleNumber)
        End If
    End Function

    ''' <summary>
    ''' Copies the current fit window into the two arguments; both may be NaN after XAdjust found no
    ''' points.
    ''' </summary>
    Friend Function GetXMinMaxForFit(ByRef minX As Double, ByRef maxX As Double) As Boolean
        minX = _xStartFit
        maxX = _xEndFit
    End Function

    ''' <summary>
    ''' Matches the key suffix "_" plus the name while ignoring case, so "conc" finds
    ''' "Sample_1_Conc". The first match wins, and no match gives empty text.
    ''' </summary>
    Friend Function GetParameterValueFromKeyword(ByVal parameterName As String) As String
        For Each keyword As KeywordItem In _sampleKeywords
            If keyword.Key.ToUpper.EndsWith("_" + parameterName.ToUpper) Then Return keyword.Value
        Next
        Return ""
    End Function

    ''' <summary>
    ''' A keyword of type MOL_WEIGHT wins over one whose key ends in "_MW1"; empty text is returned
    ''' when neither exists.
    ''' </summary>
    Friend Function GetMolecularWeight() As String
        For Each keyword As KeywordItem In _sampleKeywords
            If keyword.Type = KeywordType.MOL_WEIGHT Then Return keyword.Value
        Next
        For Each keyword As KeywordItem In _sampleKeywords
            If keyword.Key.ToUpper.EndsWith("_MW1") Then Return keyword.Value
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Divides the stored flow by 6e10, so 30 gives 5e-10; this uses the unrounded flow, unlike the
    ''' Flow property.
    ''' </summary>
    Friend Function GetFlowSI() As Double
        Return Me._flow / 60000000000.0
    End Function

    ''' <summary>
    ''' Returns the start and stop of each injection in list order, so two injections give start0,
    ''' stop0, start1, stop1.
    ''' </summary>
    Friend Function RestartTimes() As List(Of Double)
        Dim times As New List(Of Double)
        For iinj As Integer = 0 To NoInjections - 1
            times.Add(InjectionStartTime(iinj))
            times.Add(InjectionStopTime(iinj))
        Next
        Return times
    End Function

    ''' <summary>
    ''' Removes the points between fromX and toX; an empty curve is left unchanged.
    ''' </summary>
    Friend Sub XCut(ByVal fromX As Double, ByVal toX As Double)
        If _bDataCurve.NumberOfPoints = 0 Then Exit Sub

        Dim te As Double
        Dim tb As Double
        Dim yMin As Double
        Dim yMax As Double
        Dim removeAll As Boolean
        ' te and tb are compared with the cut range. If both lie strictly inside it, the whole
        ' curve is cleared; if only one does, removeAll is False; if neither does, it is True. The
        ' flag is then passed to ZapXRange.
        _bDataCurve.GetMinMax(te, tb, yMin, yMax)

        ' check if the entire table/curve should be removed
        If te > fromX And tb < toX Then
            _bDataCurve.Clear()
            Exit Sub
        ElseIf te > fromX Or tb < toX Then
            removeAll = False
        Else
            removeAll = True
        End If

        Dim xArray() As Single = Nothing
        Dim yArray() As Single = Nothing

        _bDataCurve.GetArrays(False, xArray, yArray)
        Try
            CurveMathUtil.ZapXRange(xArray, yArray, removeAll, fromX, toX)
            _bDataCurve.SetArrays(xArray, yArray)
        Catch ex As SolratoMathException
            If ex.Type = SolratoMathExceptionType.NoPointsLeftInCurve Then
                _bDataCurve.Clear()
            Else
                Throw
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets the fit window to the part of fromX..toX that has good data; fromX 5 and toX 50 with
    ''' good points from 8 to 40 give 8 and 40.
    ''' </summary>
    Friend Sub XAdjust(ByVal fromX As Double, ByVal toX As Double)
        Dim xArray() As Double = Nothing
        Dim yArray() As Double = Nothing

        If _bDataCurve.NumberOfPoints = 0 Then
            _xStartFit = Double.NaN
            _xEndFit = Double.NaN
            Exit Sub
        End If

        GetArrays(True, fromX, toX, xArray, yArray)

        If xArray Is Nothing Then
            ' use NaN (instead of Nothing) to avoid exceptions in chart control
            _xStartFit = Double.NaN
            _xEndFit = Double.NaN
        Else
            _xStartFit = System.Math.Max(fromX, xArray(0))
            _xEndFit = System.Math.Min(toX, xArray(xArray.Length - 1))
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when GetArrays finds at least two good points between the fit bounds.
    ''' </summary>
    Friend Function VerifyCurve() As Boolean
        Dim xArray() As Double = Nothing
        Dim yArray() As Double = Nothing

        If _xStartFit = Double.NaN Or _xEndFit = Double.NaN Then
            Return False
        End If

        GetArrays(True, _xStartFit, _xEndFit, xArray, yArray)

        If xArray Is Nothing Then
            Return False
        ElseIf xArray.Length >= 2 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Fits a line to the good points in the 12 to 25 window and stores that fit's parameter a. No
    ''' points, or a failed fit, give NaN.
    ''' </summary>
    Friend Sub CalculateInitalRate()
        Dim xArray() As Double = Nothing
        Dim yArray() As Double = Nothing

        GetArrays(True, INTIAL_RATE_WINDOW_START, INTIAL_RATE_WINDOW_END, xArray, yArray)

        If xArray Is Nothing OrElse xArray.Length = 0 Then
            _initialRate = Double.NaN
            Exit Sub
        End If

        If CalculateLinearFit(xArray, yArray) Then
            _initialRate = _expression.GetParameter("a").Value
        Else
            _initialRate = Double.NaN
        End If
    End Sub

    ''' <summary>
    ''' Uses the same window, but the y values come from the fitted model for this curve's index,
    ''' evaluated at the curve's own x values. A missing model or an index of -1 gives NaN.
    ''' </summary>
    Friend Sub CalculateFinalInitalRate(ByVal fit As Math.ModelFit.ModelBase)
        Dim xArray() As Double = Nothing
        Dim yArray() As Double = Nothing

        ' Bad points are not removed here, because the model values replace the measured y anyway.
        GetArrays(False, INTIAL_RATE_WINDOW_START, INTIAL_RATE_WINDOW_END, xArray, yArray)

        If fit Is Nothing Or _curveIndex = -1 Then
            _initialRate = Double.NaN
            Exit Sub
        End If

        yArray = fit.Calculate(_curveIndex, xArray)
        If xArray Is Nothing OrElse xArray.Length = 0 Then
            _initialRate = Double.NaN
            Exit Sub
        End If

        If CalculateLinearFit(xArray, yArray) Then
            _initialRate = _expression.GetParameter("a").Value
        Else
            _initialRate = Double.NaN
        End If

    End Sub

    ''' <summary>
    ''' Returns all points with no x bounds, unlike GetDoubleArraysForFit, which limits them to the
    ''' fit window.
    ''' </summary>
    Friend Sub GetDoubleArrays(ByVal removeBadData As Boolean, ByRef xArray() As Double, ByRef yArray() As Double)

        _bDataCurve.GetArrays(removeBadData, xArray, yArray)

    End Sub

    Friend Sub GetDoubleArraysForFit(ByVal removeBadData As Boolean, ByRef xArray() As Double, ByRef yArray() As Double)
        GetArrays(removeBadData, _xStartFit, _xEndFit, xArray, yArray)
    End Sub

    ''' <summary>
    ''' Replaces this curve's data with this curve minus curve2, taken on their common x values.
    ''' </summary>
    Friend Sub Subtract(ByVal curve2 As ConcCurveItem)
        Math(curve2, "-")
    End Sub


    Private Sub Math(ByVal curve2 As ConcCurveItem, ByVal op As String)
        Dim xArrayHandle As Solrato.Data.DataManagementBase.Handle = Nothing
        Dim yArrayHandle As Solrato.Data.DataManagementBase.Handle = Nothing
        Dim yArray2Handle As Solrato.Data.DataManagementBase.Handle = Nothing
        ' Both curves are interpolated onto shared x values over their overlap, so only that
        ' overlap remains in the result.
        _bDataCurve.GetOverlappingInterpolatedArrays(curve2._bDataCurve, xArrayHandle, yArrayHandle, yArray2Handle)

        Dim xArray() As Single
        Dim yArray() As Single
        Dim yArray2() As Single
        ' The Finally block frees all three handles even when a conversion throws.
        Try
            xArray = xArrayHandle.ToSingleArray
            yArray = yArrayHandle.ToSingleArray
            yArray2 = yArray2Handle.ToSingleArray
        Finally
            xArrayHandle.Free()
            yArrayHandle.Free()
            yArray2Handle.Free()
        End Try
        ' The formula is "Y" + op + "Y_Crv2", so op "-" gives "Y-Y_Crv2", meaning this curve minus
        ' curve2; the resulting yArray is written back.
        CurveMathUtil.CurveMath(xArray, yArray, yArray2, "Y" + op + "Y_Crv2")
        _bDataCurve.SetArrays(xArray, yArray)
    End Sub

#Region "Open and Save"
    ''' <summary>
    ''' Writes the scalar settings, then the injections as StartTime/StopTime pairs, then the raw
    ''' points; Open reads the same node names back.
    ''' </summary>
    Friend Sub Save(ByVal curveSection As Solrato.XmlManagement.XmlSection)
        Dim xArray() As Single = Nothing
        Dim yArray() As Single = Nothing

        curveSection.AddChildNode(_NODE_CYCLE_NUMBER, Me._cycleNumber)
        curveSection.AddChildNode(_NODE_TOOL_TIP, _toolTip, Solrato.XmlManagement.XmlSectionValueNodeType.Attibute)
        curveSection.AddChildNode(_SECTION_FIT_START_X, _xStartFit)
        curveSection.AddChildNode(_SECTION_FIT_END_X, _xEndFit)
        curveSection.AddChildNode(_SECTION_CURVE_INCLUDED, _included)
        curveSection.AddChildNode(_SECTION_FLOW, _flow)
        curveSection.AddChildNode(_SECTION_BLANK_CYCLE_FOR_SUBTRACTION, _blankCycleForSubtraction)
        curveSection.AddChildNode(_SECTION_BLANK_FILE_NUMBER_FOR_SUBTRACTION, _blankFileNumberForSubtraction)
        curveSection.AddChildNode(_SECTION_INITIAL_RATE, _initialRate)

        Dim injX As Solrato.XmlManagement.XmlSection = _
                New Solrato.XmlManagement.XmlSection("<" + _NODE_INJECTIONS + "></" + _NODE_INJECTIONS + ">")
        Dim injI As Solrato.XmlManagement.XmlSection
        For Each sampleInjection As SampleInjectionItem In _sampleInjections
            injI = New Solrato.XmlManagement.XmlSection("<" + _NODE_INJECTION + "></" + _NODE_INJECTION + ">")
            injI.AddChildNode(_NODE_START_TIME, sampleInjection.StartTime)
            injI.AddChildNode(_NODE_STOP_TIME, sampleInjection.StopTime)
            injX.AddChildSection(injI)
        Next
        curveSection.AddChildSection(injX)

        _bDataCurve.GetArrays(False, xArray, yArray)
        Save(curveSection, xArray, _NODE_X_ARRAY)
        Save(curveSection, yArray, _NODE_Y_ARRAY)

    End Sub

    ''' <summary>
    ''' Stores the raw bytes of the Single array as base64 at four bytes per value, so three points
    ''' take twelve bytes and sixteen base64 characters.
    ''' </summary>
    Private Shared Sub Save(ByRef section As Solrato.XmlManagement.XmlSection, ByRef singleArray() As Single, ByVal sectionName As String)
        Dim bytes(System.Buffer.ByteLength(singleArray) - 1) As Byte
        System.Buffer.BlockCopy(singleArray, 0, bytes, 0, System.Buffer.ByteLength(singleArray))
        Dim base64Data As String = Convert.ToBase64String(bytes)
        section.AddChildNode(sectionName, base64Data, Solrato.XmlManagement.XmlSectionValueNodeType.Attibute)
    End Sub


    ''' <summary>
    ''' Restores the state written by Save. File number and sample name come from the caller because
    ''' Save does not write them, and curve name, temperature, keywords and status stay at their
    ''' defaults.
    ''' </summary>
    Friend Sub Open(ByVal curveSection As Solrato.XmlManagement.XmlSection, ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader, ByVal curveName As String, ByVal fileNumber As Integer, ByVal sampleName As String)

        Dim xArray() As Single = Nothing
        Dim yArray() As Single = Nothing

        _fileNumber = fileNumber
        _sampleName = sampleName
        _cycleNumber = curveSection.GetInteger(_NODE_CYCLE_NUMBER)
        _toolTip = curveSection.GetString(_NODE_TOOL_TIP)
        _xStartFit = curveSection.GetDouble(_SECTION_FIT_START_X)
        _xEndFit = curveSection.GetDouble(_SECTION_FIT_END_X)
        _included = curveSection.GetBoolean(_SECTION_CURVE_INCLUDED)
        _flow = curveSection.GetDouble(_SECTION_FLOW)
        _blankCycleForSubtraction = curveSection.GetInteger(_SECTION_BLANK_CYCLE_FOR_SUBTRACTION)
        ' Files saved without it read 0.
        _blankFileNumberForSubtraction = curveSection.GetInteger(_SECTION_BLANK_FILE_NUMBER_FOR_SUBTRACTION)
        _initialRate = curveSection.GetDouble(_SECTION_INITIAL_RATE)

        ' Get sample injections
        Dim secInjections As Solrato.XmlManagement.XmlSection
        ' When the section has no injection node, the injections are read from the data reader's
        ' curve instead. Each "Sample" injection is rebuilt to start at 0 and keep its duration,
        ' so 100 to 220 becomes 0 to 120.
        secInjections = curveSection.GetSection(_NODE_INJECTIONS)
        If Not secInjections Is Nothing Then
            Dim x As System.Xml.XmlNode
            Dim secItem As Solrato.XmlManagement.XmlSection
            Dim startTime As Double
            Dim stopTime As Double
            For Each x In secInjections.GetChildNodes
                secItem = New Solrato.XmlManagement.XmlSection(x)
                startTime = secItem.GetDouble(_NODE_START_TIME)
                stopTime = secItem.GetDouble(_NODE_STOP_TIME)
                _sampleInjections.Add(New SampleInjectionItem(startTime, stopTime))
            Next
        Else
            ' old format/without sample injections
            Dim curve As CurveItem = dataReader.GetCurve(_fileNumber, _cycleNumber, curveName)
            For Each si As InjectionItem In curve.Cycle.Injections
                If si.Name.StartsWith("Sample") Then
                    _sampleInjections.Add(New SampleInjectionItem(0, si.StopTime - si.StartTime))
                End If
            Next
        End If

        xArray = Open(curveSection, _NODE_X_ARRAY)
        yArray = Open(curveSection, _NODE_Y_ARRAY)
        _bDataCurve.SetArrays(xArray, yArray)

    End Sub

    Private Shared Function Open(ByVal section As Solrato.XmlManagement.XmlSection, ByVal sectionName As String) As Single()
        ' This is the inverse of the Save helper: base64 text becomes bytes, and every four bytes
        ' become one Single, so twelve bytes yield three values.
        Dim bytes() As Byte = Convert.FromBase64String(section.GetString(sectionName))
        Dim singleArray(System.Buffer.ByteLength(bytes) \ 4 - 1) As Single
        System.Buffer.BlockCopy(bytes, 0, singleArray, 0, System.Buffer.ByteLength(bytes))
        Return singleArray
    End Function
#End Region

    ''' <summary>
    ''' Copies all state into a new item. The BDataCurve made by the new item's constructor is
    ''' disposed before a clone of this one replaces it. Each injection is copied through its own
    ''' Clone, and the keywords go into a new list.
    ''' </summary>
    Friend Function Clone() As ConcCurveItem
        Dim v As New ConcCurveItem
        v._bDataCurve.Dispose()
        v._bDataCurve = CType(_bDataCurve.Clone, BDataCurve)
        v._blankCycleForSubtraction = _blankCycleForSubtraction
        v._blankFileNumberForSubtraction = _blankFileNumberForSubtraction
        v._included = _included
        v._display = _display
        v._fileNumber = _fileNumber
        v._cycleNumber = _cycleNumber
        v._sampleName = _sampleName
        v._temperature = _temperature
        v._curveName = _curveName
        v._flow = _flow
        v._status = _status
        v._sampleInjections = New List(Of SampleInjectionItem)
        Dim si As SampleInjectionItem
        For Each si In _sampleInjections
            v._sampleInjections.Add(si.Clone)
        Next
        v._toolTip = _toolTip
        v._assayStep = _assayStep
        v._color = _color
        v._ligand = _ligand
        v._sampleKeywords = New List(Of KeywordItem)
        Dim k As KeywordItem
        For Each k In _sampleKeywords
            v._sampleKeywords.Add(k)
        Next
        v._xStartFit = _xStartFit
        v._xEndFit = _xEndFit
        v._index = _index
        v._curveIndex = _curveIndex
        v._displayStyle = _displayStyle
        v._initialRate = _initialRate
        Return v
    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Releases _bDataCurve only on the first call with disposing True; the flag is set in
        ' every case, so later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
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
