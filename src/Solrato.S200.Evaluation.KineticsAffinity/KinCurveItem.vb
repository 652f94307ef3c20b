' Builds one evaluation curve from a measured cycle and keeps its sample injections, its XY data
' and the snapshots needed to undo later edits. The constructor finds the cycle's sample injection
' or numbered injection series. It copies only the data window around those injections and shifts
' time so the earliest injection starts at zero. It then shifts response so a pre-injection
' averaging window averages to zero. After that, the curve data can be edited by adding or
' subtracting other curves, dividing and cutting X ranges. PrepareForSubtraction and PrepareForCut
' keep snapshots so that repeated edits restart from the stored arrays instead of compounding.
' Save writes the descriptive fields and injections as XML and appends the float arrays to a
' separate binary stream, recording each array's byte position and length. Open reads both back in
' the same layout. Ordering, equality and hashing rest only on the file number and cycle number.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.Math

Public Class KinCurveItem
    Implements IComparable, IDisposable

    ''' <summary>
    ''' Holds the curve points. It is created with the object, replaced by a clone in DeepCopy and
    ''' Clone (the old one is disposed first), and disposed and set to Nothing in Dispose, so any
    ''' member that uses it after Dispose has nothing to work on.
    ''' </summary>
    Private _bDataCurve As BDataCurveThreadSafe = New BDataCurveThreadSafe
    ''' <summary>
    ''' Snapshot of the X and Y arrays taken before the first subtraction. It stays Nothing until
    ''' StoreArraysBeforeSubtraction runs, and PrepareForSubtraction uses its presence to choose
    ''' between restoring and storing.
    ''' </summary>
    Private _arraysBeforeSubtraction As CurveArrays
    ''' <summary>
    ''' Snapshot taken before cutting. Every store or restore of the subtraction snapshot clears it,
    ''' because a cut snapshot taken from the earlier data no longer matches the data once that
    ''' changes.
    ''' </summary>
    Private _arraysBeforeCut As CurveArrays
    ''' <summary>
    ''' Persisted only in the screen modes. Open sets it to True in the other modes, and
    ''' DisplayInChart lightens the drawing color while it is False.
    ''' </summary>
    Private _included As Boolean
    Private _fileNumber, _cycleNumber As Integer
    Private _sampleName, _concUnit As String
    ''' <summary>
    ''' Stays at the enum default until the constructor either finishes (Ok) or copies a failing
    ''' injection's status. Open does not set it, while Clone copies it.
    ''' </summary>
    Private _status As EnumsAndHelp.CurveStatus
    ''' <summary>
    ''' Kept in the order found: one item for a single sample injection, or " #1", " #2" and so on
    ''' for a numbered series. Index 0 is read by the keyword lookups and by DisplayInGrid, so those
    ''' members need at least one item.
    ''' </summary>
    Private _sampleInjections As New List(Of SampleInjectionItem)
    ''' <summary>
    ''' Taken from the first injection whose name starts with "Sample", even in a numbered series.
    ''' </summary>
    Private _flow As Integer
    Private _toolTip, _assayStep, _ligand As String
    Private _ligandLevel As Double
    Private _color As Color = Color.Black

    Private Const _CAPTURE_INJECTION_PREFIX As String = "CAPTURE_"

    'Xml node and attribute names
    Private Const _NODE_FILE_INDEX As String = "FileIndex"
    ''' <summary>
    ''' Save writes the values under these names and Open reads them back by the same names, so
    ''' renaming any of them stops earlier saved curves from opening.
    ''' </summary>
    Private Const _NODE_CYCLE_NUMBER As String = "CycleNumber"
    Private Const _NODE_CONC_UNIT As String = "ConcUnit"
    Private Const _NODE_TOOL_TIP As String = "ToolTip"
    Private Const _NODE_SAMLE_NAME As String = "SampleName"
    Private Const _NODE_LIGAND As String = "Ligand"
    Private Const _NODE_LIGAND_LEVEL As String = "LigandLevel"
    Private Const _NODE_FLOW As String = "Flow"
    Private Const _NODE_INJECTIONS As String = "Injections"
    Private Const _NODE_INJECTION As String = "Injection"
    Private Const _NODE_KEYWORDS As String = "Keywords"
    Private Const _NODE_KEYWORD As String = "Keyword"

    'Xml node names for sample injections
    Private Const _NODE_START_TIME As String = "StartTime"
    Private Const _NODE_STOP_TIME As String = "StopTime"
    Private Const _NODE_DISSOCIATION_END_TIME As String = "DissociationEndTime"
    Private Const _NODE_DISSOCIATION_VALID As String = "DissociationValid"
    Private Const _NODE_CONCENTRATION As String = "Concentration"
    Private Const _NODE_MOLAR_CONCENTRATION As String = "MolarConcentration"
    Private Const _NODE_CONCENTRATION2_EXISTS As String = "Concentration2Exists"
    Private Const _NODE_CONCENTRATION2 As String = "Concentration2"
    Private Const _NODE_MOLAR_CONCENTRATION2 As String = "MolarConcentration2"
    Private Const _NODE_RESPONSE As String = "Response"

    'Xml node names for the XY arrays
    Private Const _NODE_X_ARRAY As String = "XArray"
    Private Const _NODE_Y_ARRAY As String = "YArray"
    ''' <summary>
    ''' Snapshot arrays are written only while a snapshot exists. Open checks only the X node before
    ''' reading the matching Y node, so each X/Y pair has to be written together.
    ''' </summary>
    Private Const _NODE_X_ARRAY_BEFORE_SUBTRACTION As String = "XArrayBeforeSubtraction"
    Private Const _NODE_Y_ARRAY_BEFORE_SUBTRACTION As String = "YArrayBeforeSubtraction"
    Private Const _NODE_X_ARRAY_BEFORE_CUT As String = "XArrayBeforeCut"
    Private Const _NODE_Y_ARRAY_BEFORE_CUT As String = "YArrayBeforeCut"

    Private Const _NODE_INCLUDED As String = "Included"

    'Xml attribute names for arrays
    Private Const _ATTRIBUTE_POSITION As String = "Position"
    ''' <summary>
    ''' Position is the byte offset in the binary stream where the array's first value starts.
    ''' Length counts Single values (4 bytes each), not bytes.
    ''' </summary>
    Private Const _ATTRIBUTE_LENGTH As String = "Length"

    ''' <summary>
    ''' Leaves every field at its default and the curve empty. Clone and Open fill the instance
    ''' afterwards.
    ''' </summary>
    Friend Sub New()
        ' Do nothing.
    End Sub

    ''' <summary>
    ''' Turns a cycle's curve into an evaluation curve. If no injection name starts with "Sample",
    ''' or any sample injection reports a non-Ok status, the method returns early without curve
    ''' data, times or names, and _status is not set to Ok.
    ''' </summary>
    Friend Sub New(ByVal curve As CurveItem, ByVal concentrationUnit As String, ByVal ligandLevel As Double)
        Me.New()

        ' An empty name after the loop means no sample injection was found. In that case nothing
        ' below runs and the item keeps its default fields.
        Dim sampleInjectionName As String = ""
        For Each injection As InjectionItem In curve.Cycle.Injections
            If injection.Name.StartsWith("Sample") Then
                sampleInjectionName = injection.Name
                _flow = injection.Flow
                Exit For
            End If
        Next

        If sampleInjectionName <> "" Then
            Dim newInjection As SampleInjectionItem
            ' A name ending in " #1" marks a numbered series. The suffix is stripped and the
            ' indices 1, 2, 3 and so on are looked up until one is missing. For example, "Sample
            ' #1" and "Sample #2" present with no "Sample #3" gives two injections.
            If sampleInjectionName.EndsWith(" #1") Then
                sampleInjectionName = sampleInjectionName.Replace(" #1", "")  ' first capture are added as 1
                Dim inj As Integer = 1
                Do
                    Dim accessName As String = sampleInjectionName & " #" & inj
                    Dim injection As InjectionItem = curve.Cycle.Injections(accessName)
                    ' The series loop ends only when the lookup for the next number gives Nothing.
                    If injection Is Nothing Then
                        Exit Do
                    Else
                        newInjection = New SampleInjectionItem(injection, curve, concentrationUnit)
                        ' A failing injection abandons the whole curve. Injections already added
                        ' stay in the list, but the data window, time shift and descriptive fields
                        ' are never set.
                        If newInjection.Status = EnumsAndHelp.CurveStatus.Ok Then
                            _sampleInjections.Add(newInjection)
                        Else
                            ' a wrongly defined capture: stop adding capture injections and skip this curve
                            _status = newInjection.Status
                            Exit Sub
                        End If
                    End If
                    inj += 1
                Loop
            Else
                ' For a plain name, exactly one injection is taken, looked up by the same name
                ' that was found in the loop above.
                Dim injection As InjectionItem = curve.Cycle.Injections(sampleInjectionName)
                newInjection = New SampleInjectionItem(injection, curve, concentrationUnit)
                If newInjection.Status = EnumsAndHelp.CurveStatus.Ok Then
                    _sampleInjections.Add(newInjection)
                Else
                    ' a wrongly defined capture: skip this curve
                    _status = newInjection.Status
                    Exit Sub
                End If
            End If

            If _sampleInjections.Count <> 0 Then
                ' first becomes the earliest start time and last the latest end time. Each
                ' injection's end is its dissociation end when dissociation is valid, otherwise
                ' its stop time. For example, starts of 100 and 400, stops of 200 and 500, and a
                ' valid dissociation end of 900 on the second give first = 100 and last = 900.
                Dim first, last As Double
                first = Double.MaxValue
                last = Double.MinValue
                For Each sampleInjection As SampleInjectionItem In _sampleInjections
                    If sampleInjection.StartTime < first Then first = sampleInjection.StartTime
                    If sampleInjection.IsDissociationValid Then
                        If sampleInjection.DissociationEndTime > last Then last = sampleInjection.DissociationEndTime
                    ElseIf sampleInjection.StopTime > last Then
                        last = sampleInjection.StopTime
                    End If
                Next

                Dim x As Single() = Nothing
                Dim y As Single() = Nothing
                ' Only the window from TIME_BEFORE_INJECTION_START before the first start to
                ' TIME_AFTER_DISSOCIATION_END after the last end is copied into this item's curve.
                curve.GetArrays(False, first - TIME_BEFORE_INJECTION_START, last + TIME_AFTER_DISSOCIATION_END, x, y)
                _bDataCurve.SetArrays(x, y)
                '  Adjust the data in the curve against the average response from 15 to 5 sec before the first injection
                Dim xAdj As Double = -1 * first, yAdj As Double
                Dim ySum As Double = 0, yTerm As Double, n As Integer = 0
                Dim ind1, ind2 As Integer
                ' The window indices are looked up on the source curve, not on the copied window.
                ' The loop includes both end indices.
                curve.GetPointFromX(first + Y_TRANSFORM_AVERAGING_START, ind1, Nothing, Nothing)
                curve.GetPointFromX(first + Y_TRANSFORM_AVERAGING_END, ind2, Nothing, Nothing)
                For ii As Integer = ind1 To ind2
                    curve.GetPoint(ii, Nothing, yTerm)
                    ySum += yTerm
                    n = n + 1
                Next
                yAdj = -1 * ySum / n
                _bDataCurve.Transform(xAdj, yAdj)

                ' The injection times are shifted by the same -first as the data, so the stored
                ' start, stop and dissociation times stay aligned with the shifted curve.
                For Each sampleInjection As SampleInjectionItem In _sampleInjections
                    sampleInjection.xTransform(-1 * first)
                Next

                Me._fileNumber = curve.Cycle.FileNumber
                Me._cycleNumber = curve.Cycle.CycleNumber

                Dim keyw As KeywordItem
                ' The sample name comes from the SampleName keyword of the first sample injection,
                ' and its value is read directly.
                keyw = curve.GetKeyword(KeywordType.SampleName, curve.FirstSampleInjectionName)
                Me._sampleName = keyw.Value

                Me._concUnit = concentrationUnit

                ' A missing assay step or ligand keyword is stored as an empty string rather than
                ' Nothing.
                keyw = curve.GetKeyword(KeywordType.AssayStep)
                If keyw Is Nothing Then
                    Me._assayStep = ""
                Else
                    Me._assayStep = keyw.Value
                End If

                ' In a numbered series, sampleInjectionName is the base name with " #1" removed by
                ' this point, so the ligand keyword is looked up under that base name.
                keyw = curve.GetKeyword(sampleInjectionName, _NODE_LIGAND, 0)
                If keyw Is Nothing Then
                    Me._ligand = ""
                Else
                    Me._ligand = keyw.Value
                End If
                Me._ligandLevel = ligandLevel

                ' The tooltip follows the same pattern as Name and the chart point tags. The file
                ' number appears only when several result files are loaded, and the concentration
                ' only when there is a single injection.
                If KinAffSettings.MoreThanOneResultFile Then
                    Me._toolTip = "File: " & Me._fileNumber & " "
                End If
                Me._toolTip &= "Cycle: " & Me._cycleNumber & "  " & Me._sampleName
                If Me._sampleInjections.Count = 1 Then
                    Me._toolTip &= "  " & Me._sampleInjections(0).Conc.ToString & " " & Me._concUnit
                End If

                ' Ok is set only here, after every field has been filled, so a status of Ok means
                ' the curve is complete.
                Me._status = EnumsAndHelp.CurveStatus.Ok

            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies into an existing instance. Cloned injections are appended to copyTo's current list
    ''' rather than replacing it, and copyTo's own curve is disposed before it is replaced by a
    ''' clone of this one.
    ''' </summary>
    Protected Sub DeepCopy(ByVal copyTo As KinCurveItem)
        copyTo._included = Me._included
        copyTo._fileNumber = Me._fileNumber
        copyTo._cycleNumber = Me._cycleNumber
        copyTo._sampleName = Me._sampleName
        copyTo._ligand = Me._ligand
        copyTo._ligandLevel = Me._ligandLevel
        copyTo._concUnit = Me._concUnit
        copyTo._toolTip = Me._toolTip
        copyTo._assayStep = Me._assayStep
        copyTo._flow = Me._flow

        For Each injectionItem As SampleInjectionItem In Me._sampleInjections
            copyTo._sampleInjections.Add(injectionItem.Clone)
        Next
        If copyTo._bDataCurve IsNot Nothing Then copyTo._bDataCurve.Dispose()
        copyTo._bDataCurve = Me._bDataCurve.Clone
        copyTo._color = Me._color
    End Sub

    ''' <summary>
    ''' Fills one grid row. The columns are: 1 included check box, 2 subset index, 3 file, 4 cycle,
    ''' 5 curve name, 6 concentrations, 7 assay step, 8 flow, 9 first injection's stop minus start,
    ''' and 10 last injection's dissociation end minus stop. Indices 0 and NoInjections - 1 are
    ''' used, so at least one injection is needed.
    ''' </summary>
    Friend Sub DisplayInGrid(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl, ByVal row As Integer, _
                             ByVal subsetIndex As Integer, ByVal curveName As String)
        With grid
            .Item(row, 1).CellType = "CheckBox"
            ' The check box stores its checked and unchecked states as the strings of True and
            ' False, matching how the Boolean _included is shown as the cell value.
            .Item(row, 1).CheckBoxOptions = New Syncfusion.Windows.Forms.Grid.GridCheckBoxCellInfo(True.ToString, False.ToString, "", True)
            .Item(row, 1).CellValue = _included
            .Item(row, 3).Text = _fileNumber.ToString
            .Item(row, 4).Text = _cycleNumber.ToString
            .Item(row, 2).Text = subsetIndex.ToString
            .Item(row, 5).Text = curveName
            Dim concString As String = ""
            Dim timeString As String = ""
            Dim dissString As String = ""
            ' Each concentration is followed by a line feed, and the trailing one is trimmed
            ' afterwards, so a cell with one injection shows a single line.
            For injection As Integer = 0 To NoInjections - 1
                concString &= Me._sampleInjections(injection).ConcAsString & ControlChars.Lf
            Next
            .Item(row, 6).Text = concString.TrimEnd(ControlChars.Cr, ControlChars.Lf)
            ' Me(0) is the default property InjectionStartTime(0). For example, a start of 0 and a
            ' stop of 120.04 are shown as 120.0 with one decimal.
            timeString = NumberFormatter.FormatDecimals(InjectionStopTime(0) - Me(0), 1, _
                                                        System.Globalization.NumberFormatInfo.CurrentInfo)
            .Item(row, 9).Text = timeString
            ' The dissociation span is computed from the last injection even when its dissociation
            ' is not marked valid.
            dissString = NumberFormatter.FormatDecimals(InjectionDissociationEndTime(Me.NoInjections - 1) _
                                                        - Me.InjectionStopTime(Me.NoInjections - 1), _
                                                        1, _
                                                        System.Globalization.NumberFormatInfo.CurrentInfo)
            .Item(row, 10).Text = dissString
            .Item(row, 8).Text = _flow.ToString
            .Item(row, 7).Text = _assayStep
        End With
    End Sub

    ''' <summary>
    ''' Color.Empty selects the curve's own color. An excluded curve is drawn lighter by adding
    ''' EXCLUDED_INCREASE_FACTOR to each channel, with each sum capped at 255 so it stays a valid
    ''' channel value.
    ''' </summary>
    Private Function DisplayInChart(ByVal chartId As Integer, ByVal curveName As String, ByVal color As Color) As Integer
        Dim col As Color
        If color = Color.Empty Then
            col = _color
        Else
            col = color
        End If
        If Not _included Then col = Color.FromArgb(System.Math.Min(col.R + EXCLUDED_INCREASE_FACTOR, 255), System.Math.Min(col.G + EXCLUDED_INCREASE_FACTOR, 255), System.Math.Min(col.B + EXCLUDED_INCREASE_FACTOR, 255))

        ' The chart tooltip comes from the ToolTip property. The returned value is the linked
        ' chart curve's id, which the overloads pass on.
        Return _bDataCurve.CreateLinkedBChartCurve(chartId, ToolTip, False, RGB(col.R, col.G, col.B), 0, False, PS_SOLID)
    End Function

    ''' <summary>
    ''' Takes the underlying chart id from the ActiveX chart wrapper and draws through the private
    ''' overload.
    ''' </summary>
    Public Function DisplayInChart(ByVal chart As AxBchartLib.AxBchart, ByVal curveName As String, ByVal color As Color) As Integer
        Return DisplayInChart(chart.lChart, curveName, color)
    End Function

    ''' <summary>
    ''' Draws the curve, then registers the tooltip with the caller's color or the curve's own
    ''' color, without the lightening used for excluded curves. Report points are drawn only for
    ''' injections whose report data is valid.
    ''' </summary>
    Friend Function DisplayInChart(ByVal chart As KinChartControl, ByVal toolTip As String, ByVal color As Color, ByVal displayRpts As Boolean) As Integer
        Dim id As Integer = DisplayInChart(chart.ChartId, toolTip, color)
        Dim col As Color
        If color = Color.Empty Then
            col = _color
        Else
            col = color
        End If
        chart.AddCurveToolTip(toolTip, id, col)
        If displayRpts Then
            For Each sampleInjection As SampleInjectionItem In _sampleInjections
                If sampleInjection.IsRptValid Then
                    sampleInjection.DisplayRpt(chart)
                End If
            Next
        End If
        Return id
    End Function

    ''' <summary>
    ''' An index out of range gives Single.MinValue widened to Double as a sentinel, not
    ''' Double.MinValue, so callers must compare against that exact value.
    ''' </summary>
    Friend Function GetConcentration(ByVal injectionIndex As Integer) As Double
        If injectionIndex < 0 Or injectionIndex > _sampleInjections.Count - 1 Then
            GetConcentration = Single.MinValue
        Else
            GetConcentration = _sampleInjections(injectionIndex).Conc
        End If
    End Function

    Friend Function GetMolarConcentration(ByVal injectionIndex As Integer) As Double
        If injectionIndex < 0 Or injectionIndex > _sampleInjections.Count - 1 Then
            GetMolarConcentration = Single.MinValue
        Else
            GetMolarConcentration = _sampleInjections(injectionIndex).MolarConc
        End If
    End Function

    ''' <summary>
    ''' An empty expression gives NaN. A plain number in invariant format is returned as is, for
    ''' example "1.5e3" gives 1500. Anything else is evaluated by CurveCalcChar over the curve's
    ''' double arrays, fetched with True as the first argument.
    ''' </summary>
    Public Function GetValueFromExpression(ByVal expression As String) As Double
        If expression = "" Then
            Return Double.NaN
        End If

        Dim value As Double
        If Double.TryParse(expression, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, value) Then
            Return value
        End If

        Dim x As Double() = Nothing
        Dim y As Double() = Nothing
        _bDataCurve.GetArrays(True, x, y)

        Return CurveMathUtil.CurveCalcChar(expression, x, y)
    End Function

    Friend Property Included() As Boolean
        Get
            Return _included
        End Get
        Set(ByVal value As Boolean)
            _included = value
        End Set
    End Property

    ''' <summary>
    ''' Only this class and derived classes can change the file number, which together with the
    ''' cycle number forms the identity used by Equals and CompareTo.
    ''' </summary>
    Protected Friend Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
        Protected Set(ByVal value As Integer)
            _fileNumber = value
        End Set
    End Property

    Public Property CycleNumber() As Integer
        Get
            Return _cycleNumber
        End Get
        Protected Set(ByVal value As Integer)
            _cycleNumber = value
        End Set
    End Property

    Friend ReadOnly Property ToolTip() As String
        Get
            Return _toolTip
        End Get
    End Property

    ''' <summary>
    ''' Joins the numbers with a dash, for example "3-12", whereas ToString gives "3:12" for the
    ''' same curve.
    ''' </summary>
    Friend ReadOnly Property CycleName() As String
        Get
            Return _fileNumber & "-" & _cycleNumber
        End Get
    End Property

    Friend ReadOnly Property Status() As EnumsAndHelp.CurveStatus
        Get
            Return _status
        End Get
    End Property
    Friend ReadOnly Property SampleName() As String
        Get
            Return _sampleName
        End Get
    End Property

    Friend ReadOnly Property Ligand() As String
        Get
            Return _ligand
        End Get
    End Property

    Friend ReadOnly Property LigandLevel() As Double
        Get
            Return _ligandLevel
        End Get
    End Property

    ''' <summary>
    ''' True when every injection is blank. It is also True when there are no injections, because
    ''' the loop then never returns False.
    ''' </summary>
    Friend ReadOnly Property IsBlank() As Boolean
        Get
            For Each injection As SampleInjectionItem In _sampleInjections
                If Not injection.IsBlank Then Return False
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
    ''' The default property, so item(i) means the start time of injection i. After construction the
    ''' times are relative to the earliest injection start.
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

    Friend Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    ''' <summary>
    ''' Save writes the array nodes only when this is True.
    ''' </summary>
    Friend ReadOnly Property HasXYData() As Boolean
        Get
            Return (_bDataCurve.NumberOfPoints > 0)
        End Get
    End Property

    Protected ReadOnly Property BDataCurve() As BDataCurveThreadSafe
        Get
            Return _bDataCurve
        End Get
    End Property

    ''' <summary>
    ''' Orders by file number and then by cycle number, the same pair Equals uses. The argument is
    ''' cast directly to KinCurveItem.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim otherCurve As KinCurveItem
        otherCurve = CType(obj, KinCurveItem)

        If Me._fileNumber <> otherCurve._fileNumber Then
            CompareTo = Me._fileNumber.CompareTo(otherCurve._fileNumber)
        Else
            CompareTo = Me._cycleNumber.CompareTo(otherCurve._cycleNumber)
        End If
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim otherCurve As KinCurveItem = TryCast(obj, KinCurveItem)
        Return (otherCurve IsNot Nothing AndAlso Me._fileNumber.Equals(otherCurve._fileNumber) _
            AndAlso Me._cycleNumber.Equals(otherCurve._cycleNumber))
    End Function

    ''' <summary>
    ''' Hashes the "file:cycle" text from ToString, so items that are Equal by file and cycle always
    ''' get the same hash.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return Me.ToString().GetHashCode()
    End Function

    Public Overrides Function ToString() As String
        Return String.Format(System.Globalization.NumberFormatInfo.InvariantInfo, "{0}:{1}", _fileNumber, _cycleNumber)
    End Function

    ''' <summary>
    ''' Applies only to curves with exactly one injection; other curves are left unchanged. The data
    ''' and the stop and dissociation end times are shifted by -startAdjustmentDelta so the adjusted
    ''' start stays at time zero. For example, a delta of 2 moves the point at x = 2 to x = 0. The
    ''' stop time is then adjusted by stopAdjustmentDelta.
    ''' </summary>
    Friend Sub UpdateInjectionStartAndStopAdjustment(ByVal startAdjustmentDelta As Double, ByVal stopAdjustmentDelta As Double)
        If _sampleInjections.Count = 1 Then
            Dim injection As SampleInjectionItem = _sampleInjections(0)
            injection.AdjustStopAndDissEndTimes(-1 * startAdjustmentDelta)
            ' Transform replaces the curve's offset, so the offset set so far is first taken into the points.
            Dim x As Single() = Nothing, y As Single() = Nothing
            _bDataCurve.GetArrays(False, x, y)
            _bDataCurve.SetArrays(x, y)
            _bDataCurve.Transform(-1 * startAdjustmentDelta, 0)
            injection.AdjustStopTime(stopAdjustmentDelta)
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the curve has no data or when all X values are equal, such as a single
    ''' point. Any other data error is rethrown. minX and maxX are filled only when GetMinMax
    ''' succeeds.
    ''' </summary>
    Friend Function GetXMinMax(ByRef minX As Double, ByRef maxX As Double) As Boolean
        Dim dummyMinY, dummyMaxY As Double
        Try
            _bDataCurve.GetMinMax(minX, maxX, dummyMinY, dummyMaxY)
        Catch ex As BDataException
            If ex.BDataError = -21 Then Return False ' Bdata error num for no data on curve
            Throw
        End Try
        If minX = maxX Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The new Y values are paired index by index with the curve's current X values.
    ''' </summary>
    Friend Sub SetArray(ByVal y2Array As Single())
        Dim x1Array As Single() = Nothing
        Dim y1Array As Single() = Nothing
        _bDataCurve.GetArrays(False, x1Array, y1Array)
        _bDataCurve.SetArrays(x1Array, y2Array)
    End Sub

    ''' <summary>
    ''' Adds the other curve's response over the X range both curves share.
    ''' </summary>
    Friend Sub Add(ByVal curve2 As KinCurveItem)
        Math(curve2, "+")
    End Sub

    Friend Sub Subtract(ByVal curve2 As KinCurveItem)
        Math(curve2, "-")
    End Sub

    Friend Sub Subtract(ByVal y2Array As Single())
        Math(y2Array, "-")
    End Sub

    ''' <summary>
    ''' Both curves are interpolated onto this curve's X values within their overlap. The result
    ''' therefore replaces this curve with only the overlapping range, and points outside the other
    ''' curve's range are dropped. The handles are freed in Finally even if a conversion fails. The
    ''' expression "Y+Y_Crv2" or "Y-Y_Crv2" is written back into y1Array.
    ''' </summary>
    Private Sub Math(ByVal curve2 As KinCurveItem, ByVal op As String)
        Dim x1 As Handle = Nothing
        Dim y1 As Handle = Nothing
        Dim y2 As Handle = Nothing
        Const curve2Name As String = "Crv2"
        _bDataCurve.GetOverlappingInterpolatedArrays(curve2._bDataCurve, x1, y1, y2)
        Dim x1Array As Single() ' different curves may have different x-arrays
        Dim y1Array As Single()
        Dim y2Array As Single()
        Try
            x1Array = x1.ToSingleArray
            y1Array = y1.ToSingleArray
            y2Array = y2.ToSingleArray
        Finally
            x1.Free()
            y1.Free()
            y2.Free()
        End Try
        CurveMathUtil.CurveMath(x1Array, y1Array, y2Array, "Y" & op & "Y_" & curve2Name)
        _bDataCurve.SetArrays(x1Array, y1Array)
    End Sub

    ''' <summary>
    ''' No interpolation happens here, so y2Array is paired by index with the curve's current points
    ''' and the X values are kept.
    ''' </summary>
    Private Sub Math(ByVal y2Array As Single(), ByVal op As String)
        Dim x1Array As Single() = Nothing
        Dim y1Array As Single() = Nothing
        Const curve2Name As String = "Crv2"

        _bDataCurve.GetArrays(False, x1Array, y1Array)
        CurveMathUtil.CurveMath(x1Array, y1Array, y2Array, "Y" & op & "Y_" & curve2Name)
        _bDataCurve.SetArrays(x1Array, y1Array)
    End Sub

    ''' <summary>
    ''' Scales Y by 1 / factor and leaves X at scale 1. For example, a factor of 4 turns a response
    ''' of 100 into 25.
    ''' </summary>
    Friend Sub Divide(ByVal factor As Double)
        _bDataCurve.Rescale(1, 1 / factor)
    End Sub

    ''' <summary>
    ''' The first call stores the current arrays. Later calls restore them, so a repeated
    ''' subtraction starts from the same data instead of subtracting twice. Either path clears the
    ''' cut snapshot.
    ''' </summary>
    Friend Sub PrepareForSubtraction()
        If _arraysBeforeSubtraction IsNot Nothing Then
            RestoreArraysBeforeSubtraction()
        Else
            StoreArraysBeforeSubtraction()
        End If
    End Sub

    ''' <summary>
    ''' An existing snapshot is never overwritten, so the stored arrays stay those from before the
    ''' first subtraction.
    ''' </summary>
    Friend Sub StoreArraysBeforeSubtraction()
        If _arraysBeforeSubtraction Is Nothing Then
            _arraysBeforeSubtraction = New CurveArrays
            _bDataCurve.GetArrays(False, _arraysBeforeSubtraction.XArray, _arraysBeforeSubtraction.YArray)
        End If
        _arraysBeforeCut = Nothing
    End Sub

    ''' <summary>
    ''' Without a snapshot the curve is left as it is, but the cut snapshot is still cleared.
    ''' </summary>
    Friend Sub RestoreArraysBeforeSubtraction()
        If _arraysBeforeSubtraction IsNot Nothing Then
            _bDataCurve.SetArrays(_arraysBeforeSubtraction.XArray, _arraysBeforeSubtraction.YArray)
        End If
        _arraysBeforeCut = Nothing
    End Sub

    Friend Sub ClearArraysBeforeSubtraction()
        _arraysBeforeSubtraction = Nothing
        _arraysBeforeCut = Nothing
    End Sub

    ''' <summary>
    ''' Follows the same pattern as PrepareForSubtraction: store on the first call, restore on later
    ''' calls, so each new cut starts from the data as it was before cutting.
    ''' </summary>
    Friend Sub PrepareForCut()
        If _arraysBeforeCut IsNot Nothing Then
            RestoreArraysBeforeCut()
        Else
            StoreArraysBeforeCut()
        End If
    End Sub

    ''' <summary>
    ''' Like the subtraction snapshot, an existing cut snapshot is kept rather than replaced.
    ''' </summary>
    Friend Sub StoreArraysBeforeCut()
        If _arraysBeforeCut Is Nothing Then
            _arraysBeforeCut = New CurveArrays
            _bDataCurve.GetArrays(False, _arraysBeforeCut.XArray, _arraysBeforeCut.YArray)
        End If
    End Sub

    Friend Sub RestoreArraysBeforeCut()
        If _arraysBeforeCut IsNot Nothing Then
            _bDataCurve.SetArrays(_arraysBeforeCut.XArray, _arraysBeforeCut.YArray)
        End If
    End Sub

    Friend Sub ClearArraysBeforeCut()
        _arraysBeforeCut = Nothing
    End Sub

    ''' <summary>
    ''' An empty curve is left as it is. A curve lying strictly inside the range fromX to toX is
    ''' cleared completely, for example data from 60 to 90 with a cut from 50 to 100. When the data
    ''' covers the whole range, for example 0 to 300 against 50 to 100, keepInside is True. For a
    ''' partial overlap such as 0 to 80, it is False.
    ''' </summary>
    Friend Sub XCut(ByVal fromX As Double, ByVal toX As Double)
        If _bDataCurve.NumberOfPoints = 0 Then
            Exit Sub
        End If
        Dim minX, maxX, dummyMinY, dummyMaxY As Double
        _bDataCurve.GetMinMax(minX, maxX, dummyMinY, dummyMaxY)
        ' The comparisons are strict here but inclusive for keepInside, so data from exactly 50 to
        ' 100 is not cleared and instead goes to ZapXRange with keepInside True.
        If minX > fromX And maxX < toX Then
            Me._bDataCurve.Clear()
            Exit Sub
        End If
        Dim xArray As Single() = Nothing
        Dim yArray As Single() = Nothing
        Dim keepInside As Boolean = (minX <= fromX And maxX >= toX)

        _bDataCurve.GetArrays(False, xArray, yArray)

        Try
            CurveMathUtil.ZapXRange(xArray, yArray, keepInside, fromX, toX)
            _bDataCurve.SetArrays(xArray, yArray)

        Catch bme As SolratoMathException

            ' When ZapXRange removes every point it raises NoPointsLeftInCurve, and that case
            ' becomes an empty curve. Any other math error is rethrown.
            If bme.Type = SolratoMathExceptionType.NoPointsLeftInCurve Then  ' cut away everything
                _bDataCurve.Clear()
            Else
                Throw
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Passes this curve to each injection so the injection can read the response from this curve's
    ''' data.
    ''' </summary>
    Friend Sub UpdateReportPoint(ByVal window As Integer, ByVal position As Integer, ByVal relative As EnumsAndHelp.RelativeToInjection)
        For Each sampleInjection As SampleInjectionItem In _sampleInjections
            sampleInjection.UpdateReportPoint(Me, window, position, relative)
        Next
    End Sub

    Friend Sub DisplayRptResponseVsConcentration(ByVal chart As KinChartControl, ByVal color As Color)
        DisplayRptResponseVsConcentration(chart.ChartId, color)
    End Sub

    ''' <summary>
    ''' Adds one chart point per injection with valid report data. X is the molar concentration and
    ''' Y the response, both narrowed to Single. If cPointAdd returns non-zero an exception is
    ''' thrown, and points already added stay on the chart.
    ''' </summary>
    Public Sub DisplayRptResponseVsConcentration(ByVal chartId As Integer, ByVal color As Color)
        Dim pointItem As BchartLib.bcPointItem
        Dim retVal As Integer
        Dim pointColor As Color
        If color = Color.Empty Then
            pointColor = _color
        Else
            pointColor = color
        End If

        For Each sampleInjection As SampleInjectionItem In _sampleInjections
            If sampleInjection.IsRptValid Then

                pointItem = New BchartLib.bcPointItemClass
                pointItem.x = CSng(sampleInjection.MolarConc)
                pointItem.y = CSng(sampleInjection.RptResponse)

                pointItem.Data.Style.Color = Util.ColorToUint32(pointColor)
                ' -1 is how True is represented for COM Boolean values.
                pointItem.AllowExport = -1

                Dim tagString As String = ""
                If KinAffSettings.MoreThanOneResultFile Then
                    tagString = "File: " & _fileNumber & " "
                End If
                ' Matches the tooltip layout, except that the concentration is always included,
                ' because each point belongs to a single injection.
                tagString = tagString & "Cycle: " & _cycleNumber & "  " & _sampleName
                tagString = tagString & "  " & sampleInjection.Conc.ToString & " " & _concUnit
                pointItem.Tag = tagString

                retVal = BChart5.cPointAdd(chartId, pointItem)
                If retVal <> 0 Then
                    Throw New BChartException("cPointAdd", retVal)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends to the caller's lists without clearing them. Both lists receive their values
    ''' together, so the same index refers to the same injection in each.
    ''' </summary>
    Friend Sub GetResponseVsMolarConcentration(ByRef response As List(Of Double), ByRef molarConcentration As List(Of Double))
        For Each sampleInjection As SampleInjectionItem In _sampleInjections
            If sampleInjection.IsRptValid Then
                response.Add(sampleInjection.RptResponse)
                molarConcentration.Add(sampleInjection.MolarConc)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches only the first injection's keywords, comparing the key's end with "_" plus the
    ''' parameter name regardless of case. For example, "kd" matches a key "Sample_KD". The first
    ''' match wins, and no match returns an empty string.
    ''' </summary>
    Friend Function GetParameterValueFromKeyword(ByVal parameterName As String) As String
        For Each keyword As SampleKeywordItem In _sampleInjections(0).Keywords
            If keyword.Key.ToUpper.EndsWith("_" & parameterName.ToUpper) Then
                Return keyword.Value
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' A keyword typed as SampleMolecularWeight takes precedence. Only when there is none does a
    ''' key ending in "_MW1" count.
    ''' </summary>
    Friend Function GetMolecularWeight() As String
        For Each keyword As SampleKeywordItem In _sampleInjections(0).Keywords
            If keyword.Type = KeywordType.SampleMolecularWeight Then
                Return keyword.Value
            End If
        Next
        For Each keyword As SampleKeywordItem In _sampleInjections(0).Keywords
            If keyword.Key.ToUpper.EndsWith("_MW1") Then
                Return keyword.Value
            End If
        Next

        Return ""
    End Function

    Friend Function GetMolecularWeight2() As String
        For Each keyword As SampleKeywordItem In _sampleInjections(0).Keywords
            If keyword.Key.ToUpper.EndsWith("_MW2") Then
                Return keyword.Value
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Uses the same out-of-range sentinel as GetConcentration. Open stores NaN here when the
    ''' second concentration does not exist.
    ''' </summary>
    Friend Function GetMolarConcentration2(ByVal injectionIndex As Integer) As Double
        If injectionIndex < 0 Or injectionIndex > _sampleInjections.Count - 1 Then
            GetMolarConcentration2 = Single.MinValue
        Else
            GetMolarConcentration2 = _sampleInjections(injectionIndex).MolarConc2
        End If
    End Function

    Friend Function GetFlow() As Integer
        Return _flow
    End Function

    ''' <summary>
    ''' For example, with several subsets, subset 2, one result file, cycle 7, curve name "Fc2" and
    ''' a single injection of 10 nM, this gives "Rmax_2  Cycle: 7  Fc2  10 nM".
    ''' </summary>
    Friend Function Name(ByVal moreThanOneSubset As Boolean, _
        Optional ByVal subsetNumber As Integer = 0, _
        Optional ByVal curveName As String = "") As String
        Dim tempString As String = ""
        If moreThanOneSubset Then
            tempString &= "Rmax_" & subsetNumber.ToString & "  "
        End If
        If KinAffSettings.MoreThanOneResultFile Then
            tempString &= "File: " & _fileNumber & " "
        End If
        tempString &= "Cycle: " & _cycleNumber & "  "
        If moreThanOneSubset Then
            tempString &= curveName & "  "
        End If
        If _sampleInjections.Count = 1 Then
            tempString &= Me.GetConcentration(0).ToString & " " & _concUnit
        End If
        Return tempString
    End Function

    ''' <summary>
    ''' Returns the data as double-typed handles restricted to fromX to toX. The Math method above
    ''' shows how such handles are converted and then freed with Free.
    ''' </summary>
    Friend Sub GetDoubleArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xHandle As Handle, ByRef yHandle As Handle)
        _bDataCurve.GetArrays(BDataCurveDataType.B_XY_DOUBLE, removeBadData, fromX, toX, xHandle, yHandle)
    End Sub

    Public Sub GetDoubleArrays(ByVal removeBadData As Boolean, ByRef xArray As Double(), ByRef yArray As Double())
        _bDataCurve.GetArrays(removeBadData, xArray, yArray)
    End Sub

    Friend Sub GetDoubleArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xArray As Double(), ByRef yArray As Double())
        _bDataCurve.GetArrays(removeBadData, fromX, toX, xArray, yArray)
    End Sub

    Friend Sub GetSingleArrays(ByVal removeBadData As Boolean, ByRef xArray As Single(), ByRef yArray As Single())
        _bDataCurve.GetArrays(removeBadData, xArray, yArray)
    End Sub

    ''' <summary>
    ''' index is the return value of the curve's lookup, and x and y receive the matching point.
    ''' </summary>
    Friend Sub GetPointFromX(ByVal fromX As Double, ByRef index As Integer, _
                             ByRef x As Double, _
                             ByRef y As Double)
        index = _bDataCurve.GetPointFromX(fromX, x, y)
    End Sub

    Friend Sub GetPoint(ByVal index As Integer, ByRef x As Double, ByRef y As Double)
        Me._bDataCurve.GetPoint(index, x, y)
    End Sub

    ''' <summary>
    ''' Gives a flat list of start and stop times in injection order. For example, two injections
    ''' give [start0, stop0, start1, stop1], such as [0, 120, 400, 520].
    ''' </summary>
    Friend Function RestartTimes() As List(Of Double)
        Dim times As New List(Of Double)
        For i As Integer = 0 To NoInjections - 1
            times.Add(InjectionStartTime(i))
            times.Add(InjectionStopTime(i))
        Next
        Return times
    End Function

    ''' <summary>
    ''' Writes the layout that Open reads. The response node is written only in Affinity,
    ''' AffinityScreen and KineticScreen modes, and only when report data is valid. Included is
    ''' written only in the two screen modes. Each array is appended to the binary writer with its
    ''' position recorded in the XML.
    ''' </summary>
    Friend Sub Save(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal curveSection As XmlManagement.XmlSection, ByVal writer As System.IO.BinaryWriter)
        Dim xmlDoc As System.Xml.XmlDocument = curveSection.Document
        Dim injectionsSection As XmlManagement.XmlSection
        Dim injectionSection As XmlManagement.XmlSection
        Dim x As Single() = Nothing
        Dim y As Single() = Nothing

        curveSection.AddChildNode(_NODE_FILE_INDEX, _fileNumber)
        curveSection.AddChildNode(_NODE_CYCLE_NUMBER, _cycleNumber)
        curveSection.AddChildNode(_NODE_SAMLE_NAME, _sampleName, XmlManagement.XmlSectionValueNodeType.valueCDATA)
        curveSection.AddChildNode(_NODE_LIGAND, _ligand, XmlManagement.XmlSectionValueNodeType.valueCDATA)
        curveSection.AddChildNode(_NODE_LIGAND_LEVEL, _ligandLevel)
        curveSection.AddChildNode(_NODE_FLOW, _flow)
        curveSection.AddChildNode(_NODE_CONC_UNIT, _concUnit, XmlManagement.XmlSectionValueNodeType.valueCDATA)
        curveSection.AddChildNode(_NODE_TOOL_TIP, _toolTip, XmlManagement.XmlSectionValueNodeType.valueCDATA)

        injectionsSection = Util.CreateSection(_NODE_INJECTIONS, xmlDoc)
        For Each injection As SampleInjectionItem In _sampleInjections
            injectionSection = Util.CreateSection(_NODE_INJECTION, xmlDoc)
            injectionSection.AddChildNode(_NODE_START_TIME, injection.StartTime)
            injectionSection.AddChildNode(_NODE_STOP_TIME, injection.StopTime)
            injectionSection.AddChildNode(_NODE_DISSOCIATION_END_TIME, injection.DissociationEndTime)
            injectionSection.AddChildNode(_NODE_DISSOCIATION_VALID, injection.IsDissociationValid)
            injectionSection.AddChildNode(_NODE_CONCENTRATION, injection.Conc)
            injectionSection.AddChildNode(_NODE_MOLAR_CONCENTRATION, injection.MolarConc)
            injectionSection.AddChildNode(_NODE_CONCENTRATION2_EXISTS, injection.Conc2Exists)
            injectionSection.AddChildNode(_NODE_CONCENTRATION2, injection.Conc2)
            injectionSection.AddChildNode(_NODE_MOLAR_CONCENTRATION2, injection.MolarConc2)
            ' Open treats a missing response node as invalid report data, so modes that skip this
            ' node reload with no valid report points.
            Select Case mode
                Case EnumsAndHelp.KineticsAffinityMode.Affinity, _
                     EnumsAndHelp.KineticsAffinityMode.AffinityScreen, _
                     EnumsAndHelp.KineticsAffinityMode.KineticScreen
                    If injection.IsRptValid Then
                        injectionSection.AddChildNode(_NODE_RESPONSE, injection.RptResponse)
                    End If
            End Select
            Dim keywordsSection As XmlManagement.XmlSection = Util.CreateSection(_NODE_KEYWORDS, xmlDoc)
            For Each keyword As SampleKeywordItem In injection.Keywords
                Dim keywordSection As XmlManagement.XmlSection = Util.CreateSection(_NODE_KEYWORD, xmlDoc)
                keyword.Save(keywordSection)
                keywordsSection.AddChildSection(keywordSection)
            Next
            injectionSection.AddChildSection(keywordsSection)
            injectionsSection.AddChildSection(injectionSection)
        Next
        curveSection.AddChildSection(injectionsSection)

        ' The arrays and both snapshots are written only when the curve has points, so a curve
        ' without points reloads without any snapshots.
        If HasXYData Then
            _bDataCurve.GetArrays(False, x, y)
            Save(curveSection, writer, x, _NODE_X_ARRAY)
            Save(curveSection, writer, y, _NODE_Y_ARRAY)
            If _arraysBeforeSubtraction IsNot Nothing Then
                Save(curveSection, writer, _arraysBeforeSubtraction.XArray, _NODE_X_ARRAY_BEFORE_SUBTRACTION)
                Save(curveSection, writer, _arraysBeforeSubtraction.YArray, _NODE_Y_ARRAY_BEFORE_SUBTRACTION)
            End If
            If _arraysBeforeCut IsNot Nothing Then
                Save(curveSection, writer, _arraysBeforeCut.XArray, _NODE_X_ARRAY_BEFORE_CUT)
                Save(curveSection, writer, _arraysBeforeCut.YArray, _NODE_Y_ARRAY_BEFORE_CUT)
            End If
        End If

        If mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen OrElse mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen Then
            curveSection.AddChildNode(_NODE_INCLUDED, _included)
        End If
    End Sub

    ''' <summary>
    ''' Seeks to the end first so each array is appended after earlier ones. For example, with 800
    ''' bytes already written and 250 values, Position is 800, Length is 250, and the stream then
    ''' ends at 1800. BinaryWriter writes each Single as 4 little-endian bytes.
    ''' </summary>
    Private Shared Sub Save(ByVal section As XmlManagement.XmlSection, ByVal writer As System.IO.BinaryWriter, ByVal singleArray As Single(), ByVal sectionName As String)
        Dim childSection As XmlManagement.XmlSection
        writer.Seek(0, System.IO.SeekOrigin.End)
        childSection = Util.CreateSection(section.AddChildNode(sectionName))
        childSection.AddAttribute(_ATTRIBUTE_POSITION, writer.BaseStream.Position.ToString(Globalization.NumberFormatInfo.InvariantInfo))
        childSection.AddAttribute(_ATTRIBUTE_LENGTH, singleArray.Length.ToString(Globalization.NumberFormatInfo.InvariantInfo))
        For index As Integer = 0 To singleArray.Length - 1
            writer.Write(singleArray(index))
        Next
    End Sub

    ''' <summary>
    ''' Reverses Save. The reader must read the stream that Save wrote, because array offsets are
    ''' absolute positions in it. _status is not restored, and injections are appended to the
    ''' current list.
    ''' </summary>
    Friend Sub Open(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal curveSection As XmlManagement.XmlSection, ByVal reader As System.IO.BinaryReader, ByVal dataReader As DataReader, ByVal curveName As String)
        Dim x As Single() = Nothing
        Dim y As Single() = Nothing

        _fileNumber = curveSection.GetInteger(_NODE_FILE_INDEX)
        _cycleNumber = curveSection.GetInteger(_NODE_CYCLE_NUMBER)
        _sampleName = curveSection.GetString(_NODE_SAMLE_NAME)
        _ligand = curveSection.GetString(_NODE_LIGAND)
        _ligandLevel = curveSection.GetDouble(_NODE_LIGAND_LEVEL)
        _flow = curveSection.GetInteger(_NODE_FLOW)
        _concUnit = curveSection.GetString(_NODE_CONC_UNIT)
        _toolTip = curveSection.GetString(_NODE_TOOL_TIP)

        Dim injectionsSection As XmlManagement.XmlSection = curveSection.GetSection(_NODE_INJECTIONS)
        For Each node As System.Xml.XmlNode In injectionsSection.GetChildNodes
            Dim injectionSection As XmlManagement.XmlSection = Util.CreateSection(node)
            Dim startTime As Double = injectionSection.GetDouble(_NODE_START_TIME)
            Dim stopTime As Double = injectionSection.GetDouble(_NODE_STOP_TIME)
            Dim dissEndTime As Double = injectionSection.GetDouble(_NODE_DISSOCIATION_END_TIME)
            Dim dissValid As Boolean = injectionSection.GetBoolean(_NODE_DISSOCIATION_VALID)
            Dim conc1 As Double = injectionSection.GetDouble(_NODE_CONCENTRATION)
            Dim molarConc1 As Double = injectionSection.GetDouble(_NODE_MOLAR_CONCENTRATION)
            Dim conc2Exists As Boolean = injectionSection.GetBoolean(_NODE_CONCENTRATION2_EXISTS)
            Dim conc2 As Double = injectionSection.GetDouble(_NODE_CONCENTRATION2)
            Dim molarConc2 As Double
            ' The second molar concentration is read only when the flag says it exists; otherwise
            ' it becomes NaN.
            If conc2Exists Then
                molarConc2 = injectionSection.GetDouble(_NODE_MOLAR_CONCENTRATION2)
            Else
                molarConc2 = Double.NaN
            End If
            Dim rptValid As Boolean
            Dim rptResponse As Double
            ' The presence of the response node is what marks report data as valid, so a missing
            ' node means not valid with a response of 0.
            If injectionSection.GetNode(_NODE_RESPONSE) Is Nothing Then
                rptValid = False
                rptResponse = 0
            Else
                rptValid = True
                rptResponse = injectionSection.GetDouble(_NODE_RESPONSE)
            End If
            Dim keywords As List(Of SampleKeywordItem)
            ' Saved keywords are used when present. Otherwise they are rebuilt from the loaded
            ' measurement data, which requires at least one loaded result file and a cycle
            ' injection whose name starts with "Sample". LINQ First throws when no injection
            ' matches.
            If injectionSection.ContainsSetting(_NODE_KEYWORDS) Then
                keywords = New List(Of SampleKeywordItem)
                Dim keywordsSection As XmlManagement.XmlSection = injectionSection.GetSection(_NODE_KEYWORDS)
                For Each keywordNode As System.Xml.XmlNode In keywordsSection.GetChildNodes
                    keywords.Add(New SampleKeywordItem(Util.CreateSection(keywordNode)))
                Next
            Else
                'keywords from sample injection are only used for KS and MAC. The rest is just taking the data from the cycleItem
                If dataReader.NumberOfResultFiles = 0 Then Throw New ArgumentException("Data not loaded.", "dataReader")
                Dim cycleItem As CurveItem = dataReader.GetCurve(Me._fileNumber, Me._cycleNumber, curveName)
                Dim sampleInjection As InjectionItem = cycleItem.Cycle.Injections.OfType(Of InjectionItem)().First(Function(i As InjectionItem) i.Name.StartsWith("Sample", StringComparison.Ordinal))
                keywords = SampleInjectionItem.CreateKeywords(cycleItem, sampleInjection)
            End If
            _sampleInjections.Add(New SampleInjectionItem(startTime, stopTime, dissEndTime, dissValid, conc1, molarConc1, _
                conc2Exists, conc2, molarConc2, rptValid, rptResponse, keywords))
        Next

        ' Without an XArray node the curve stays empty.
        If curveSection.ContainsSetting(_NODE_X_ARRAY) Then
            x = Open(curveSection, reader, _NODE_X_ARRAY)
            y = Open(curveSection, reader, _NODE_Y_ARRAY)
            _bDataCurve.SetArrays(x, y)

            'skip curve history for KS summary
            If KinAffSettings.IsKineticSummary = False Then

                If curveSection.ContainsSetting(_NODE_X_ARRAY_BEFORE_SUBTRACTION) Then
                    _arraysBeforeSubtraction = New CurveArrays
                    _arraysBeforeSubtraction.XArray = Open(curveSection, reader, _NODE_X_ARRAY_BEFORE_SUBTRACTION)
                    _arraysBeforeSubtraction.YArray = Open(curveSection, reader, _NODE_Y_ARRAY_BEFORE_SUBTRACTION)
                Else
                    _arraysBeforeSubtraction = Nothing
                End If
                If curveSection.ContainsSetting(_NODE_X_ARRAY_BEFORE_CUT) Then
                    _arraysBeforeCut = New CurveArrays
                    _arraysBeforeCut.XArray = Open(curveSection, reader, _NODE_X_ARRAY_BEFORE_CUT)
                    _arraysBeforeCut.YArray = Open(curveSection, reader, _NODE_Y_ARRAY_BEFORE_CUT)
                Else
                    _arraysBeforeCut = Nothing
                End If
            End If
        End If

        ' Mirrors Save: the Included node exists only in the two screen modes, and every other
        ' mode loads the curve as included.
        If mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen OrElse mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen Then
            _included = curveSection.GetBoolean(_NODE_INCLUDED)
        Else
            _included = True  'If the curve is used for ks the status is not true, then it is added by adding marked curve in evaluation cycle selection
        End If
    End Sub

    Private Shared Function GetMolarConc(ByVal concKeyword As KeywordItem, ByVal mwKeyword As KeywordItem, _
        ByVal concUnit As String, ByRef conc As Double, ByRef molarConc As Double) As EnumsAndHelp.CurveStatus

        'If there is no conc keyword found or if the value is empty in the conc keyword then return Missing conc
        If concKeyword Is Nothing OrElse concKeyword.Value.Trim = "" Then
            Return EnumsAndHelp.CurveStatus.MissingConc
        End If

        'If the conc cannot be interpreted then return the corresponding status.
        If Not Double.TryParse(concKeyword.Value.Trim, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, conc) Then
            Return EnumsAndHelp.CurveStatus.FailedToInterpretConc
        End If

        If conc = 0 Then
            molarConc = 0
            Return EnumsAndHelp.CurveStatus.Ok
        End If

        Dim mw As Double
        If mwKeyword Is Nothing OrElse mwKeyword.Value.Trim = "" OrElse Not Double.TryParse(mwKeyword.Value.Trim, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, mw) Then
            mw = -1
        End If

        If Not ConcentrationConverter.RecalcConc(conc, concUnit, molarConc, "M", mw) Then
            molarConc = -1
        End If

        If molarConc < 0 Then
            Return EnumsAndHelp.CurveStatus.FailedToConvertConcToMolar
        Else
            Return EnumsAndHelp.CurveStatus.Ok
        End If
    End Function

    Private Shared Function OpenOld(ByVal section As XmlManagement.XmlSection, ByVal sectionName As String) As Single()
        Dim byteArray As Byte() = Convert.FromBase64String(section.GetString(sectionName))
        Dim singleArray(((Buffer.ByteLength(byteArray) \ 4) - 1)) As Single
        Buffer.BlockCopy(byteArray, 0, singleArray, 0, Buffer.ByteLength(byteArray))
        Return singleArray
    End Function

    Private Shared Function Open(ByVal section As XmlManagement.XmlSection, ByVal reader As System.IO.BinaryReader, ByVal sectionName As String) As Single()
        Dim childSection As XmlManagement.XmlSection = Util.CreateSection(section.GetElement(sectionName))
        Dim position As Long = Long.Parse(childSection.GetAttribute(_ATTRIBUTE_POSITION).Value, Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)
        Dim length As Integer = Integer.Parse(childSection.GetAttribute(_ATTRIBUTE_LENGTH).Value, Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)
        reader.BaseStream.Position = position
        Dim singleArray((length - 1)) As Single
        For index As Integer = 0 To length - 1
            singleArray(index) = reader.ReadSingle
        Next
        Return singleArray
    End Function

    ''' <summary>
    ''' Disposes the new instance's default curve before replacing it with a clone of this one. The
    ''' injections and both snapshots are cloned rather than shared, so later edits to the copy do
    ''' not touch this item.
    ''' </summary>
    Friend Function Clone() As KinCurveItem
        Dim copy As New KinCurveItem

        copy._bDataCurve.Dispose()
        copy._bDataCurve = Me._bDataCurve.Clone
        copy._included = Me._included
        copy._fileNumber = Me._fileNumber
        copy._cycleNumber = Me._cycleNumber
        copy._sampleName = Me._sampleName
        copy._concUnit = Me._concUnit

        copy._flow = Me._flow
        copy._status = Me._status
        copy._sampleInjections = New List(Of SampleInjectionItem)
        For Each sampleInjection As SampleInjectionItem In Me._sampleInjections
            copy._sampleInjections.Add(sampleInjection.Clone)
        Next
        copy._toolTip = Me._toolTip
        copy._assayStep = Me._assayStep
        copy._color = Me._color
        copy._ligand = Me._ligand
        copy._ligandLevel = Me._ligandLevel
        If Me._arraysBeforeSubtraction IsNot Nothing Then
            copy._arraysBeforeSubtraction = CType(Me._arraysBeforeSubtraction.Clone, CurveArrays)
        End If
        If Me._arraysBeforeCut IsNot Nothing Then
            copy._arraysBeforeCut = CType(Me._arraysBeforeCut.Clone, CurveArrays)
        End If
        Return copy
    End Function

    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the curve only once, and only when called from Dispose(). The field is then set
        ' to Nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If _bDataCurve IsNot Nothing Then
                    _bDataCurve.Dispose()
                    _bDataCurve = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared in this class, so this only matters for a derived class that
        ' adds one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
