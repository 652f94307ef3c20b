' Turns one curve's named report point into a chart point. The constructor reads the response
' value and the ConcA-variable and ConcB-fix keywords, and stops at the first failure with the
' cause kept in the valid state. UpdateEstimation must run before drawing: it inverts a fitted
' expression to find the calculated ConcB for the point's response. The sample chart plots ConcA
' against calculated ConcB, and the calibration chart plots calculated ConcB against response.
' ItemData packs file, cycle and included flag into one integer, and points sort by file then
' cycle.
Imports bcLib = BchartLib
Imports Solrato.S200.SharedModules

''' A sample point. Contains information derived from one curve item and one report
''' point.
Friend Class SamplePointItem
    Implements IComparable




    ''' <summary>
    ''' Starts as Valid, the zero value, until a failure is recorded. Fields set after a failure
    ''' keep their default values.
    ''' </summary>
    Private _validState As SamplePointValidState
    Private _cycleNumber As Integer
    Private _fileNumber As Integer
    Private _value As Double
    Private _concAVariable As Double
    Private _concBFix As Double
    ''' <summary>
    ''' Set only by UpdateEstimation. It is NaN after a failed or out-of-range estimate and 0 before
    ''' the first call.
    ''' </summary>
    Private _concBCalculated As Double
    ''' <summary>
    ''' Set to True only when construction succeeds, so points that fail start as excluded.
    ''' </summary>
    Private _included As Boolean

    Private _bcPointItemLabel As String

    Private _bcPointItemTag As String
    ''' <summary>
    ''' Built only on success, so it is Nothing for failed points.
    ''' </summary>
    Private _labelText As String

    ' Drawing parameters
    Private Const _MARKER_SIZE As Integer = 15
    ''' <summary>
    ''' A Color structure can't be Const, so this is an instance field.
    ''' </summary>
    Private _MARKER_COLOR As Color = Color.Red
    Private Const _MARKER_STYLE_INCLUDED As bcLib.psMarkerStyle = bcLib.psMarkerStyle.psInfo
    Private Const _MARKER_STYLE_EXCLUDED As bcLib.psMarkerStyle = bcLib.psMarkerStyle.psQuestion

    ''' <summary>
    ''' Blocks creation without a curve. Clone copies memberwise and doesn't call a constructor.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub


    Friend Sub New(ByVal curve As Data.EvaluationDataManagement.CurveItem, _
                    ByVal valueType As ResponseTypes, _
                    ByVal reportPointName As String, _
                    ByVal moreThanOneResultFile As Boolean, _
                    ByVal concUnit As String)
        MyBase.New()

        _fileNumber = curve.Cycle.FileNumber
        _cycleNumber = curve.Cycle.CycleNumber

        ' The following cause an error and must be changed:
        ' <target reportpointName>
        ' RU
        ' Response value

        ' <sensorgram:>
        ' RelativeResponse not valid
        ' DeltaRelativeResponse not valid
        ' RUmax not valid
        ' Answer not valid
        ' All these errors are dealt with invalidating the whole curve.

        ' NOTE: must handle both relative response and slope

        Dim reportPoint As Data.EvaluationDataManagement.ReportPointItem = _
            curve.ReportPoints(reportPointName)

        ' Checks run in this order: the point is missing, the point is invalid, then the
        ' response-specific check. Each failure exits with _included still False.
        If reportPoint Is Nothing Then
            _validState = SamplePointValidState.ReportPointNotFound
            Exit Sub
        ElseIf Not reportPoint.IsValid Then
            _validState = SamplePointValidState.ReportPointNotValid
            Exit Sub
        Else
            ' Any other valueType leaves _value at 0 and carries on.
            Select Case valueType
                Case ResponseTypes.RelativeResponse
                    If Not reportPoint.IsRelativeResponseValid Then
                        _validState = SamplePointValidState.RelativeResponseNotValid
                        Exit Sub
                    Else
                        _value = reportPoint.RelativeResponse
                    End If

                Case ResponseTypes.Slope
                    ' Slope must have been handled in call to ReportpointValues.UpdateValues
                    _value = reportPoint.Slope
            End Select
        End If

        Dim keyword As Data.EvaluationDataManagement.KeywordItem
        ' When several keys match, the last one wins, and a missing keyword leaves the
        ' concentration at 0. Parsing uses the invariant culture, so "1.5E-9" is accepted and
        ' "1,5" fails.
        For Each keyword In curve.KeyWords
            If keyword.Key.ToUpper.EndsWith(KEYWORD_CONCA_VARIABLE.ToUpper) Then
                ' Read ConcA-variable
                If Not Double.TryParse(keyword.Value, Globalization.NumberStyles.Float, _
                    Globalization.NumberFormatInfo.InvariantInfo, _concAVariable) Then
                    _validState = SamplePointValidState.ConcAVariableNotValid
                    Exit Sub
                End If
            ElseIf keyword.Key.ToUpper.EndsWith(KEYWORD_CONCB_FIX.ToUpper) Then
                ' Read ConcB-fix
                If Not Double.TryParse(keyword.Value, Globalization.NumberStyles.Float, _
                    Globalization.NumberFormatInfo.InvariantInfo, _concBFix) Then
                    _validState = SamplePointValidState.ConcBFixNotValid
                    Exit Sub
                End If
            End If
        Next

        ' Reached only when the response and both keywords were read.
        _included = True
        _validState = SamplePointValidState.Valid

        ' If ConcA-variable, ConcBfix and Value is OK then the point (or its curve) is OK.

        _labelText = "#"
        ' For file 2, cycle 14, ConcA 5 and unit "nM" the label is "#2:14 ConcA=5 nM" with several
        ' files, else "#14 ConcA=5 nM". ConcA is printed in the current culture, unlike the
        ' invariant parse.
        If moreThanOneResultFile Then
            _labelText &= _fileNumber & ":"
        End If
        _labelText &= _cycleNumber & " ConcA=" & _concAVariable.ToString(
                                                        Globalization.NumberFormatInfo.CurrentInfo) & " " & concUnit

    End Sub

    ''' <summary>
    ''' Finds the ConcB whose fitted response equals _value. A Nothing expression, a failed
    ''' EstimateX or an out-of-range X gives NaN and ConcBCalculatedNotValid. A later successful
    ''' call stores X but does not set the state back to Valid.
    ''' </summary>
    Friend Sub UpdateEstimation(ByVal expression As Math.Expression.ExpressionBase,
                                ByVal minValue As Double,
                                ByVal maxValue As Double)

        Dim X As Double
        ' Find ConcBCalculated and check the result

        If expression IsNot Nothing AndAlso expression.EstimateX(_value, minValue, maxValue, X) Then
            ' Bounds are inclusive: with min 0 and max 100, X = 100 is kept and X = 120 becomes
            ' NaN.
            If X < minValue Or X > maxValue Then
                _concBCalculated = Double.NaN
                _validstate = SamplePointValidState.ConcBCalculatedNotValid
            Else
                _concBCalculated = X
            End If
        Else
            _concBCalculated = Double.NaN
            _validstate = SamplePointValidState.ConcBCalculatedNotValid
        End If

    End Sub

    ''' <summary>
    ''' ItemData carries file, cycle and included flag, so FromItemData can recover which point a
    ''' chart item belongs to.
    ''' </summary>
    Friend Sub DrawSampleChart(ByVal chart As AxBchartLib.AxBchart,
                               ByVal displayPointLabels As Boolean)

        Dim itemData As Integer = ToItemData(_fileNumber, _cycleNumber, _included)
        Dim tag As String = ""
        DrawInChart(chart, _concAVariable, _concBCalculated, tag, itemData, _labelText, displayPointLabels)

    End Sub

    Friend Sub DrawCalibrationChart(ByVal chart As AxBchartLib.AxBchart,
                                    ByVal showPointLabels As Boolean)

        ' For cycle 14 and file 2 the tag is "-1:14:8:2". ItemData is 0 here, so FromItemData
        ' can't identify calibration points.
        Dim tag As String = "-1:" & _cycleNumber & ":" & 8 & ":" & _fileNumber
        Dim itemData As Integer = 0
        DrawInChart(chart, _concBCalculated, _value, tag, itemData, _labelText, showPointLabels)

    End Sub


    ''' <summary>
    ''' Coordinates are narrowed to Single. NaN values are passed to the chart unchanged.
    ''' </summary>
    Private Sub DrawInChart(ByVal chart As AxBchartLib.AxBchart,
                   ByVal X As Double,
                   ByVal Y As Double,
                   ByVal tag As String,
                   ByVal itemData As Integer,
                   ByVal labelText As String,
                   ByVal displayPointLabels As Boolean)

        Dim returnValue As Integer
        Dim bcPointItem As bcLib.bcPointItem
        bcPointItem = New bcLib.bcPointItem

        bcPointItem.x = CSng(X)
        bcPointItem.y = CSng(Y)

        If _included Then
            bcPointItem.Style.MarkerStyle = _MARKER_STYLE_INCLUDED
        Else
            bcPointItem.Style.MarkerStyle = _MARKER_STYLE_EXCLUDED
        End If

        ' RGB returns a non-negative Integer with red in the low byte, so the UInt32 conversion
        ' can't overflow.
        bcPointItem.Style.Color = Convert.ToUInt32(RGB(_MARKER_COLOR.R, _MARKER_COLOR.G, _MARKER_COLOR.B))
        bcPointItem.Style.Size = _MARKER_SIZE
        bcPointItem.ItemData = itemData

        bcPointItem.Tag = tag

        bcPointItem.Data.Label = labelText
        bcPointItem.LabelOrientation = bcLib.piLabelOrientation.piLabelOrientation270
        bcPointItem.LabelPlacement = bcLib.piLabelPlacement.piLabelPlacementAbove
        ' -1 is the COM value for True.
        bcPointItem.AllowExport = -1

        ' CShort(True) is -1 and CShort(False) is 0, matching the COM boolean.
        bcPointItem.LabelVisible = CShort(displayPointLabels)

        ' Draw point
        returnValue = BChart5.cPointAdd(chart.lChart, bcPointItem)
        If returnValue <> 0 Then
            Throw New [Shared].BChartException("cPointAdd", returnValue)
        End If

    End Sub


    ''' <summary>
    ''' All fields are value types or strings, so the shallow copy shares no mutable state with the
    ''' original.
    ''' </summary>
    Friend Function Clone() As SamplePointItem

        Return CType(MyBase.MemberwiseClone, SamplePointItem)

    End Function

    Friend ReadOnly Property ValidState() As SamplePointValidState
        Get
            Return _validState
        End Get
    End Property

    ' True if all fields are calculated without problem. The valid state specifies the status.
    Friend ReadOnly Property Valid() As Boolean
        Get
            Return (_validState = SamplePointValidState.Valid)
        End Get
    End Property

    Friend Readonly Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
    End Property

    Friend ReadOnly Property CycleNumber() As Integer
        Get
            Return _cycleNumber
        End Get
    End Property

    Friend ReadOnly Property FileAndCycleNumber() As String
        Get
            ' For example "2:14", with no padding.
            Return _fileNumber & ":" & _cycleNumber
        End Get
    End Property

    Friend ReadOnly Property Value() As Double
        Get
            Return _value
        End Get
    End Property

    ' The ConcA-variable read from the cycle.
    Friend ReadOnly Property ConcAVariable() As Double
        Get
            Return _concAVariable
        End Get
    End Property

    ' The concB concentration 
    ' (often the ConcB-fix constant originating as one of many fix calibration coefficients) 
    ' read from the cycle.
    Friend ReadOnly Property ConcBFix() As Double
        Get
            Return _concBFix
        End Get
    End Property

    ' The concentration given by the sample point (after fitting) 
    Friend ReadOnly Property ConcBCalculated() As Double
        Get
            Return _concBCalculated
        End Get
    End Property

    Friend Property Included() As Boolean
        Get
            Return _included
        End Get
        Set(ByVal Value As Boolean)
            _included = Value
        End Set
    End Property

    ''' <summary>
    ''' Orders by file number, then by cycle number. A non-SamplePointItem argument throws
    ''' InvalidCastException, and Nothing throws NullReferenceException when its fields are read.
    ''' </summary>
    Friend Function CompareTo(ByVal obj As Object) As Integer

        Dim samplePoint As SamplePointItem = CType(obj, SamplePointItem)

        If _fileNumber <> samplePoint._fileNumber Then
            Return _fileNumber.CompareTo(samplePoint._fileNumber)
        Else
            Return _cycleNumber.CompareTo(samplePoint._cycleNumber)
        End If

    End Function

    ''' <summary>
    ''' Lets IComparable-based sorting use the file-then-cycle order.
    ''' </summary>
    Private Function System_IComparable_CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

        Return Me.CompareTo(obj)

    End Function

    ''' <summary>
    ''' Bits 0–15 hold the cycle, bits 16–23 the file and bit 24 the included flag. File 2, cycle
    ''' 14, included gives &amp;H102000E (16908302). Fields are added rather than OR-ed, so a cycle
    ''' above 65535 or a file above 255 spills into the next field and doesn't round-trip.
    ''' </summary>
    Friend Shared Function ToItemData(ByVal fileNumber As Integer,
                                      ByVal cycleNumber As Integer,
                                      ByVal included As Boolean) As Integer

        Return (If(included, &H1000000, 0)) + (fileNumber << 16) + cycleNumber

    End Function

    Friend Shared Sub FromItemData(ByVal itemData As Integer,
                                   ByRef fileNumber As Integer,
                                   ByRef cycleNumber As Integer,
                                   ByRef included As Boolean)

        ' Reverses ToItemData: &H102000E gives cycle 14, then &H102 gives file 2, then 1 gives
        ' included True.
        cycleNumber = itemData And &HFFFF
        itemData >>= 16
        fileNumber = itemData And &HFF
        itemData >>= 8
        included = (itemData > 0)

    End Sub

End Class
