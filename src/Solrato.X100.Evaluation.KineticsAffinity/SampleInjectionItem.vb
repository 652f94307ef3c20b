' Models one sample injection on a kinetics/affinity curve: its start, stop and dissociation-end
' times, its concentration in the caller's unit and in molar, and an affinity report point. The
' injection-based constructor shifts each time by the curve's time correction, then resolves
' concentration from a CONC keyword or, failing that, from a CONC1/MW1 and CONC2/MW2 pair, and
' records the outcome in Status. GetMolarConc does the parsing and molar conversion for each
' keyword pair. The report point is set by the value-based constructor or by UpdateReportPoint,
' which places it relative to the injection times; DisplayRpt and the Rpt properties read it.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.SharedModules

Friend Class SampleInjectionItem
    Protected _startTime As Double
    Protected _stopTime As Double
    Protected _dissociationEndTime As Double
    ''' <summary>
    ''' Set from the injection's dissociation-end validity; when False, _dissociationEndTime holds
    ''' NaN in the injection-based constructor.
    ''' </summary>
    Protected _dissociationValid As Boolean
    'should be used to decide if this concentration is a blank different bw per mill und 0
    Protected _conc As Double
    Protected _molarConc As Double

    ''' <summary>
    ''' True only when CONC failed and both CONC1 and CONC2 pairs succeeded; _conc/_molarConc then
    ''' hold the first pair and _conc2/_molarConc2 the second.
    ''' </summary>
    Protected _conc2Exists As Boolean
    Protected _conc2 As Double
    Protected _molarConc2 As Double

    Private _rpt As AffinityReportPointItem

    ''' <summary>
    ''' Outcome of concentration resolution; the constructor returns early with an error status,
    ''' leaving later fields at their defaults.
    ''' </summary>
    Protected _status As EnumsAndHelp.CurveStatus

    ''' <summary>
    ''' Used by Clone, which fills the fields itself.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Builds the item from ready values with a report point; dissociation stays not valid and
    ''' _status is not assigned.
    ''' </summary>
    Friend Sub New(ByVal startTime As Double, ByVal stopTime As Double, ByVal concentration As Double, ByVal molarConcentration As Double, ByVal rptValid As Boolean, ByVal rptResponse As Double)
        _startTime = startTime
        _stopTime = stopTime
        _conc = concentration
        _molarConc = molarConcentration
        _rpt = New AffinityReportPointItem(rptValid, rptResponse)
    End Sub

    Friend Sub New(ByVal injection As Solrato.Data.EvaluationDataManagement.InjectionItem, ByVal curve As Solrato.Data.EvaluationDataManagement.CurveItem, ByVal concentrationUnit As String)
        Dim name As String = injection.Name
        Dim parallelNo As Integer
        ' A trailing " #n" is a parallel number, e.g. "Sample #12" gives parallelNo 12 and name
        ' "Sample"; names without it use parallelNo 0.
        If System.Text.RegularExpressions.Regex.IsMatch(name, " #\d") Then
            parallelNo = Integer.Parse(name.Substring(name.LastIndexOf("#") + 1))
            name = System.Text.RegularExpressions.Regex.Replace(name, " #\d+", "")
        Else
            parallelNo = 0
        End If

        ' Only when both times are invalid does the item stop here; all times stay zero.
        If injection.IsStopTimeValid = False And injection.IsDissociationEndTimeValid = False Then
            _status = EnumsAndHelp.CurveStatus.IncompleteSampleInjection
            Return
        End If

        ' The correction is looked up at each original time point and narrowed to Single before
        ' being added.
        _startTime = injection.StartTime + CSng(curve.TimeCorrectionDeltaTime(CDbl(injection.StartTime)))
        _stopTime = injection.StopTime + CSng(curve.TimeCorrectionDeltaTime(CDbl(injection.StopTime)))
        _dissociationValid = injection.IsDissociationEndTimeValid
        If _dissociationValid Then
            _dissociationEndTime = injection.DissociationEndTime + CSng(curve.TimeCorrectionDeltaTime(CDbl(injection.DissociationEndTime)))
        Else
            _dissociationEndTime = Double.NaN
        End If

        _conc2Exists = False

        ' first check if a CONC keyword is valid
        Dim concKeyw As KeywordItem
        ' Parallel number 0 uses the typed keyword lookup; otherwise the lookup by name, keyword
        ' text and parallel number.
        If parallelNo = 0 Then
            concKeyw = curve.GetKeyword(KeywordType.CONC, name)
        Else
            concKeyw = curve.GetKeyword(name, "CONC", parallelNo)
        End If
        Dim mwKeyw As KeywordItem = curve.GetKeyword(KeywordType.MW, name)
        ' Results are written straight into _conc/_molarConc, so a failed attempt may leave
        ' partial values that the CONC1 attempt then overwrites.
        Dim rc As EnumsAndHelp.CurveStatus = GetMolarConc(concKeyw, mwKeyw, concentrationUnit, _conc, _molarConc)

        ' if CONC keyword is valid return stuff
        If rc <> EnumsAndHelp.CurveStatus.Ok Then
            ' if CONC is not valid, then try CONC1 / MW1  and CONC2 / MW2 keywords
            ' first try CONC1 / MW1
            concKeyw = curve.GetKeyword(name, "CONC1", parallelNo)
            mwKeyw = curve.GetKeyword(name, "MW1", parallelNo)
            Dim rc1 As EnumsAndHelp.CurveStatus = GetMolarConc(concKeyw, mwKeyw, concentrationUnit, _conc, _molarConc)
            ' now try CONC2 / MW2
            concKeyw = curve.GetKeyword(name, "CONC2", parallelNo)
            mwKeyw = curve.GetKeyword(name, "MW2", parallelNo)
            Dim rc2 As EnumsAndHelp.CurveStatus = GetMolarConc(concKeyw, mwKeyw, concentrationUnit, _conc2, _molarConc2)

            ' now we have all information to decide what to do
            If rc1 <> 0 And rc2 <> 0 Then
                _status = rc
                Return
            ElseIf rc1 = EnumsAndHelp.CurveStatus.Ok And rc2 <> 0 Then
                _status = rc2
                Return
            ElseIf rc1 <> 0 And rc2 = EnumsAndHelp.CurveStatus.Ok Then
                _status = rc1
                Return
            Else
                _conc2Exists = True
            End If
        End If

        ' Reached when CONC succeeded, or when both CONC1 and CONC2 succeeded.
        _status = EnumsAndHelp.CurveStatus.Ok
    End Sub


    ''' <summary>
    ''' Parses the concentration and converts it to molar via ConcentrationConverter, returning the
    ''' first failure found; conc and molarConc are outputs.
    ''' </summary>
    Private Function GetMolarConc(ByVal concKeyword As KeywordItem, ByVal mwKeyword As KeywordItem, ByVal concUnit As String, ByRef conc As Double, ByRef molarConc As Double) As EnumsAndHelp.CurveStatus
        ' first get CONC keyword, convert to conc and check fail scenarios
        If concKeyword Is Nothing Then
            Return EnumsAndHelp.CurveStatus.MissingConc
        End If
        If concKeyword.Value.Trim() = "" Then
            Return EnumsAndHelp.CurveStatus.MissingConc
        End If
        If Double.TryParse(concKeyword.Value.Trim, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo, conc) = False Then
            Return EnumsAndHelp.CurveStatus.FailedToInterpretConc
        End If
        ' convert conc into Molar concentration
        ' special case for 0 allowed
        If conc = 0 Then
            molarConc = 0.0
            Return EnumsAndHelp.CurveStatus.Ok
        End If
        ' get MW keyword. if not valid molarConc is calc with -1
        Dim mw As Double
        ' A missing, empty or unparseable MW is passed on as -1, leaving the converter to decide
        ' whether molar conversion is possible without it.
        If mwKeyword Is Nothing = True OrElse mwKeyword.Value.Trim() = "" Then
            mw = -1
        Else
            If Double.TryParse(mwKeyword.Value.Trim(), System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo, mw) = False Then
                mw = -1
            End If
        End If
        ' A failed conversion is forced to -1 so the sign check below reports it.
        If ConcentrationConverter.RecalcConc(conc, concUnit, molarConc, "M", mw) = False Then
            molarConc = -1.0
        End If
        If molarConc < 0.0 Then
            Return EnumsAndHelp.CurveStatus.FailedToConvertConcToMolar
        End If


        Return EnumsAndHelp.CurveStatus.Ok
    End Function

    ''' <summary>
    ''' Copies times and concentrations only; _rpt and _status keep their defaults in the copy.
    ''' </summary>
    Friend Function Clone() As SampleInjectionItem
        Dim copy As New SampleInjectionItem()

        copy._startTime = _startTime
        copy._stopTime = _stopTime
        copy._dissociationEndTime = _dissociationEndTime
        copy._dissociationValid = _dissociationValid

        copy._conc = _conc
        copy._molarConc = _molarConc
        copy._conc2Exists = _conc2Exists
        copy._conc2 = _conc2
        copy._molarConc2 = _molarConc2

        Return copy
    End Function

    ''' <summary>
    ''' Shifts all three times by the same offset; a NaN dissociation end stays NaN.
    ''' </summary>
    Friend Sub xTransform(ByVal xOffset As Double)
        _startTime += xOffset
        _stopTime += xOffset
        _dissociationEndTime += xOffset
    End Sub

    ''' <summary>
    ''' Start time is left alone; delta is narrowed to Single before being added.
    ''' </summary>
    Friend Sub AdjustStopAndDissEndTimes(ByVal delta As Double)
        _stopTime += CSng(delta)
        _dissociationEndTime += CSng(delta)
    End Sub

    ''' <summary>
    ''' Places the report point position seconds from an injection time, e.g. BeforeInjectionStop
    ''' with stop 300 and position 10 gives 290; any other relative value leaves rptX at 0.
    ''' </summary>
    Friend Sub UpdateReportPoint(ByVal curve As KinCurveItem, ByVal window As Integer, ByVal position As Integer, ByVal relative As EnumsAndHelp.RelativeToInjection)
        Dim rptX As Double
        Select Case relative
            Case EnumsAndHelp.RelativeToInjection.AfterInjectionStart
                rptX = _startTime + position
            Case EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
                rptX = _stopTime - position
            Case EnumsAndHelp.RelativeToInjection.AfterInjectionStop
                rptX = _stopTime + position
        End Select
        _rpt = New AffinityReportPointItem(curve, rptX, window)
    End Sub

    Friend Sub DisplayRpt(ByVal chart As KinChartControl)
        _rpt.DisplayRpt(chart)
    End Sub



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

    Friend ReadOnly Property Status() As EnumsAndHelp.CurveStatus
        Get
            Return _status
        End Get
    End Property

    Friend ReadOnly Property Conc() As Double
        Get
            Return _conc
        End Get
    End Property

    ''' <summary>
    ''' NaN signals that no second concentration was resolved.
    ''' </summary>
    Friend ReadOnly Property MolarConc2() As Double
        Get
            If _conc2Exists = False Then
                Return Double.NaN
            End If
            Return _molarConc2
        End Get
    End Property

    ''' <summary>
    ''' Second concentration, when present, follows after three spaces; both use the current
    ''' culture.
    ''' </summary>
    Friend ReadOnly Property ConcAsString() As String
        Get
            Dim c As String = _conc.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
            If _conc2Exists Then
                c = c & "   " & _conc2.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
            End If
            Return c
        End Get
    End Property
    Friend ReadOnly Property MolarConc() As Double
        Get
            Return _molarConc
        End Get
    End Property

    ''' <summary>
    ''' Blank only when every resolved concentration is exactly zero.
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
            Return _rpt.Valid
        End Get
    End Property

    ''' <summary>
    ''' Reading the response of an invalid report point throws instead of returning a value.
    ''' </summary>
    Friend ReadOnly Property RptResponse() As Double
        Get
            If _rpt.Valid = False Then
                Throw New Solrato.Data.DataManagementBase.DataManagementBaseException(Solrato.Data.DataManagementBase.DataManagementBaseExceptionType.InvalidValue)
            End If
            Return _rpt.Response
        End Get
    End Property

End Class
