' Holds one sample injection's timing and concentration data for affinity evaluation, built either
' from stored values or from an injection and its curve. The injection-based constructor shifts
' the start, stop and dissociation end times by the curve's time correction. It then reads
' concentration keywords, trying a single concentration first and falling back to a CONC1/CONC2
' pair, and converts each value to molar through GetMolarConc. The result is recorded in Status,
' and any early exit leaves the remaining fields at their defaults. The report point comes from
' either the value-based constructor or UpdateReportPoint, and the time-shifting methods leave it
' where it is.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.SharedModules
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions

Friend Class SampleInjectionItem
    'sample injection properties kept as in data file
    Protected _startTime As Double
    Protected _stopTime As Double
    ''' <summary>
    ''' When the dissociation end is not valid, the injection-based constructor sets this to the
    ''' stop time.
    ''' </summary>
    Protected _dissociationEndTime As Double
    Protected _dissociationValid As Boolean
    ''' <summary>
    ''' _conc is in the caller's concentration unit and _molarConc is in M; a concentration of 0
    ''' gives a molar value of 0 without using a molecular weight.
    ''' </summary>
    Protected _conc As Double
    Protected _molarConc As Double
    Protected _conc2Exists As Boolean
    ''' <summary>
    ''' The second-component values only mean something when _conc2Exists is True.
    ''' </summary>
    Protected _conc2 As Double
    Protected _molarConc2 As Double
    ''' <summary>
    ''' Stays Nothing after the injection-based constructor until UpdateReportPoint runs, which
    ''' IsRptValid handles.
    ''' </summary>
    Private _rpt As AffinityReportPointItem
    Protected _status As CurveStatus
    Private _keywords As List(Of SampleKeywordItem)

    ''' <summary>
    ''' Used only by Clone, which fills the fields directly.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Stores the values as given and builds the report point from rptValid and rptResponse;
    ''' _status keeps the enum's default value.
    ''' </summary>
    Friend Sub New(ByVal startTime As Double, ByVal stopTime As Double, ByVal dissociationEndTime As Double, ByVal dissociationValid As Boolean, ByVal concentration As Double, ByVal molarConcentration As Double, ByVal conc2Exists As Boolean, ByVal conc2 As Double, ByVal molarConc2 As Double, ByVal rptValid As Boolean, ByVal rptResponse As Double, ByVal keywords As List(Of SampleKeywordItem))
        _startTime = startTime
        _stopTime = stopTime
        _dissociationEndTime = dissociationEndTime
        _dissociationValid = dissociationValid
        _conc = concentration
        _molarConc = molarConcentration
        _conc2Exists = conc2Exists
        _conc2 = conc2
        _molarConc2 = molarConc2

        _rpt = New AffinityReportPointItem(rptValid, rptResponse)
        _keywords = keywords
    End Sub

    Friend Sub New(ByVal injection As InjectionItem, ByVal curve As CurveItem, ByVal concentrationUnit As String)
        'create item from injection
        Dim injectionName As String = injection.Name
        Dim index As Integer
        ' Worked example: "Sample #12" gives index 12 and injectionName "Sample"; a name without "
        ' #digit" gives index 0.
        If Regex.IsMatch(injectionName, " #\d") Then
            index = Integer.Parse(injectionName.Substring(injectionName.LastIndexOf("#") + 1))
            injectionName = Regex.Replace(injectionName, " #\d+", "")
        Else
            index = 0
        End If

        ' Gives up only when both the stop time and the dissociation end time are invalid.
        If injection.IsStopTimeValid = False And injection.IsDissociationEndTimeValid = False Then
            _status = CurveStatus.IncompleteSampleInjection
            Exit Sub
        End If

        'check that all corrections are suitable for affinity
        'assume suitable for now
        'inherit all corrections 
        _startTime = injection.StartTime + CSng(curve.TimeCorrectionDeltaTime(injection.StartTime))
        ' Each time is shifted by the curve's correction at that same time, and CSng narrows that
        ' delta to single precision before it is added.
        _stopTime = injection.StopTime + CSng(curve.TimeCorrectionDeltaTime(injection.StopTime))
        _dissociationValid = injection.IsDissociationEndTimeValid
        If _dissociationValid Then
            _dissociationEndTime = injection.DissociationEndTime + CSng(curve.TimeCorrectionDeltaTime(injection.DissociationEndTime))
        Else
            ' Without a valid dissociation end, the dissociation phase collapses to zero length at
            ' the stop time.
            _dissociationEndTime = _stopTime
        End If
        _conc2Exists = False

        Dim concKeyword, mwKeyword As KeywordItem
        ' Unindexed injections use the typed SampleConc keyword, while indexed ones look up "CONC"
        ' with the index; the MW lookup never uses the index.
        If index = 0 Then
            concKeyword = curve.GetKeyword(KeywordType.SampleConc, injectionName)
        Else
            concKeyword = curve.GetKeyword(injectionName, "CONC", index)
        End If
        mwKeyword = curve.GetKeyword(KeywordType.SampleMW, injectionName)

        Dim concStatus, conc2Status As CurveStatus
        Dim stat As CurveStatus = GetMolarConc(concKeyword, mwKeyword, concentrationUnit, _conc, _molarConc)
        ' The fallback treats the sample as two components; the CONC1 attempt overwrites _conc and
        ' _molarConc even if it later fails.
        If stat <> CurveStatus.Ok Then
            concKeyword = curve.GetKeyword(injectionName, "CONC1", index)
            mwKeyword = curve.GetKeyword(injectionName, "MW1", index)
            concStatus = GetMolarConc(concKeyword, mwKeyword, concentrationUnit, _conc, _molarConc)

            concKeyword = curve.GetKeyword(injectionName, "CONC2", index)
            mwKeyword = curve.GetKeyword(injectionName, "MW2", index)
            conc2Status = GetMolarConc(concKeyword, mwKeyword, concentrationUnit, _conc2, _molarConc2)

            ' If both components fail, the first single-keyword status is kept; if only one fails,
            ' that component's status is reported.
            If concStatus <> CurveStatus.Ok And conc2Status <> CurveStatus.Ok Then
                _status = stat
                Exit Sub
            ElseIf concStatus = CurveStatus.Ok And conc2Status <> CurveStatus.Ok Then
                _status = conc2Status
                Exit Sub
            ElseIf concStatus <> CurveStatus.Ok And conc2Status = CurveStatus.Ok Then
                _status = concStatus
                Exit Sub
            Else
                _conc2Exists = True
            End If
        End If

        'copy keywords
        _keywords = CreateKeywords(curve, injection)

        ' This point is reached only after the times, the concentrations and the keywords have all
        ' been set.
        _status = CurveStatus.Ok
    End Sub

    ''' <summary>
    ''' Example: the injection "Sample 1 #1" becomes the prefix "Sample_1", so every curve keyword
    ''' whose key starts with it, such as "Sample_1_CONC", is copied.
    ''' </summary>
    Friend Shared Function CreateKeywords(ByVal curve As CurveItem, ByVal injection As InjectionItem) As List(Of SampleKeywordItem)
        Dim res As New List(Of SampleKeywordItem)

        Dim cleanInjName As String = injection.Name.Replace(" #1", "").Replace(" ", "_")
        For Each keyword As KeywordItem In curve.KeyWords
            If keyword.Key.StartsWith(cleanInjName) Then
                res.Add(New SampleKeywordItem(keyword.Key, keyword.Value, keyword.Type))
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Parsing happens in order: a missing or blank concentration gives MissingConc, and an
    ''' unparsable one gives FailedToInterpretConc. Otherwise the value is converted from concUnit
    ''' to M, with an MW of -1 when the MW keyword is missing or unparsable. A failed or negative
    ''' conversion gives FailedToConvertConcToMolar.
    ''' </summary>
    Private Function GetMolarConc(ByVal concKeyword As KeywordItem, ByVal mwKeyword As KeywordItem, ByVal concUnit As String, ByRef conc As Double, ByRef molarConc As Double) As CurveStatus
        If concKeyword Is Nothing Then
            Return CurveStatus.MissingConc
        End If
        If concKeyword.Value.Trim = "" Then
            Return CurveStatus.MissingConc
        End If

        ' The invariant culture means a value such as "1.5e-6" uses a dot whatever the user's
        ' locale.
        If Double.TryParse(concKeyword.Value.Trim, NumberStyles.Float, NumberFormatInfo.InvariantInfo, conc) = False Then
            Return CurveStatus.FailedToInterpretConc
        Else
            If conc = 0 Then
                molarConc = 0
                Return CurveStatus.Ok
            Else
                Dim mw As Double
                If mwKeyword Is Nothing OrElse mwKeyword.Value.Trim = "" Then
                    mw = -1
                Else
                    If Double.TryParse(mwKeyword.Value.Trim, NumberStyles.Float, NumberFormatInfo.InvariantInfo, mw) = False Then
                        mw = -1
                    End If
                End If

                If ConcentrationConverter.RecalcConc(conc, concUnit, molarConc, "M", mw) = False Then
                    molarConc = -1
                End If
                If molarConc < 0 Then
                    Return CurveStatus.FailedToConvertConcToMolar
                Else
                    Return CurveStatus.Ok
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the times and concentrations and clones each keyword; the report point and status are
    ''' not copied, so IsRptValid returns False until UpdateReportPoint runs.
    ''' </summary>
    Friend Function Clone() As SampleInjectionItem
        Dim res As New SampleInjectionItem
        res._startTime = _startTime
        res._stopTime = _stopTime
        res._dissociationEndTime = _dissociationEndTime
        res._dissociationValid = _dissociationValid
        res._conc = _conc
        res._molarConc = _molarConc
        res._conc2Exists = _conc2Exists
        res._conc2 = _conc2
        res._molarConc2 = _molarConc2
        res._keywords = New List(Of SampleKeywordItem)
        For Each keyword As SampleKeywordItem In _keywords
            res._keywords.Add(keyword.Clone)
        Next
        Return res
    End Function

    ''' <summary>
    ''' All three times move together, so the durations of the phases do not change.
    ''' </summary>
    Friend Sub xTransform(ByVal xOffset As Double)
        _startTime += xOffset
        _stopTime += xOffset
        _dissociationEndTime += xOffset
        'report point will not be calibrated to new injection start
    End Sub

    ''' <summary>
    ''' The start time stays fixed, so the association phase lengthens or shortens by delta.
    ''' </summary>
    Friend Sub AdjustStopAndDissEndTimes(ByVal delta As Double)
        _stopTime += CSng(delta)
        _dissociationEndTime += CSng(delta)
        'report point will not be calibrated to new stop time
    End Sub

    ''' <summary>
    ''' Only the stop time moves, so a dissociation end that equalled the stop time no longer does.
    ''' </summary>
    Friend Sub AdjustStopTime(ByVal delta As Double)
        _stopTime += CSng(delta)
        'report point will not be calibrated to new stop time
    End Sub

    ''' <summary>
    ''' Example: AfterInjectionStart with a start of 100 and a position of 10 gives RelX 110, and
    ''' BeforeInjectionStop with a stop of 220 and a position of 5 gives 215. An unlisted relative
    ''' value leaves RelX at 0.
    ''' </summary>
    Friend Sub UpdateReportPoint(ByVal curve As KinCurveItem, ByVal window As Integer, ByVal position As Integer, ByVal relative As RelativeToInjection)
        Dim RelX As Double
        Select Case relative
            Case RelativeToInjection.AfterInjectionStart
                RelX = _startTime + position
            Case RelativeToInjection.BeforeInjectionStop
                RelX = _stopTime - position
            Case RelativeToInjection.AfterInjectionStop
                RelX = _stopTime + position
        End Select
        _rpt = New AffinityReportPointItem(curve, RelX, window)
    End Sub

    Friend Sub DisplayRpt(ByVal chart As KinChartControl)
        _rpt.DisplayRpt(chart)
    End Sub

#Region " properties "
    Friend ReadOnly Property StartTime() As Double
        Get
            Return _startTime
        End Get
    End Property

    Friend ReadOnly Property StopTime() As Double
        Get
            Return _stopTime
        End Get
    End Property

    Friend ReadOnly Property IsDissociationValid() As Boolean
        Get
            Return _dissociationValid
        End Get
    End Property

    Friend ReadOnly Property DissociationEndTime() As Double
        Get
            Return _dissociationEndTime
        End Get
    End Property

    Friend ReadOnly Property Status() As CurveStatus
        Get
            Return _status
        End Get
    End Property

    Friend ReadOnly Property Conc() As Double
        Get
            Return _conc
        End Get
    End Property

    Friend ReadOnly Property MolarConc2() As Double
        Get
            ' NaN marks a single-component sample, so callers can tell it apart from a real zero.
            If _conc2Exists = False Then Return Double.NaN Else Return _molarConc2
        End Get
    End Property

    ''' <summary>
    ''' Uses the current culture and separates the two components with three spaces, for example "10
    ''' 20".
    ''' </summary>
    Friend ReadOnly Property ConcAsString() As String
        Get
            Dim res As String
            res = _conc.ToString(NumberFormatInfo.CurrentInfo)
            If _conc2Exists = True Then
                res &= "   " & _conc2.ToString(NumberFormatInfo.CurrentInfo)
            End If
            Return res
        End Get
    End Property

    Friend ReadOnly Property MolarConc() As Double
        Get
            Return _molarConc
        End Get
    End Property

    Friend ReadOnly Property Conc2() As Double
        Get
            Return _conc2
        End Get
    End Property

    Friend ReadOnly Property Conc2Exists() As Boolean
        Get
            Return _conc2Exists
        End Get
    End Property

    ''' <summary>
    ''' A sample is blank only when every concentration that exists is zero.
    ''' </summary>
    Friend ReadOnly Property IsBlank() As Boolean
        Get
            If _conc2Exists Then
                Return _conc = 0 And _conc2 = 0
            Else
                Return _conc = 0
            End If
        End Get
    End Property

    Friend ReadOnly Property IsRptValid() As Boolean
        Get
            If _rpt Is Nothing Then
                Return False
            Else
                Return _rpt.Valid
            End If
        End Get
    End Property

    ''' <summary>
    ''' Throws when the report point is not valid, so callers should check IsRptValid first.
    ''' </summary>
    Friend ReadOnly Property RptResponse() As Double
        Get
            If _rpt.Valid = False Then Throw New Solrato.Data.DataManagementBase.DataManagementBaseException(Solrato.Data.DataManagementBase.DataManagementBaseExceptionType.NeedInPolicy)
            Return _rpt.Response
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored list itself rather than a copy.
    ''' </summary>
    Friend ReadOnly Property Keywords() As IEnumerable(Of SampleKeywordItem)
        Get
            Return _keywords
        End Get
    End Property
#End Region

End Class
