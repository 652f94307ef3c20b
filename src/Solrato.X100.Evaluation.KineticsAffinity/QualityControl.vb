' Runs a set of quality checks on a fitted kinetics model and keeps a colour grade and a message
' for each check. Test is the only entry point. It clones the fit, picks classic or titration mode
' from the number of injections, and then calls the private Update methods in a fixed order,
' because later ones read fields that earlier ones set: response levels feed the typical signal,
' which in turn feeds the RI limits, the U-value advice and the residual limits. SaveXML and
' OpenFromXML write and read the graded results, and Clone copies an instance through that same
' XML round trip.
Imports System.Collections.Generic
Imports Solrato.Math
Imports Solrato.X100.SharedModules
Imports Solrato.XmlManagement

''' <summary>
''' Keeps the results of a quality control test for a kinetic fit
''' </summary>
Public Class QualityControl

    ''' <summary>
    ''' Private copy of the fit under test. Its CurveSet is the caller's own object, so the checks
    ''' read the caller's curve data.
    ''' </summary>
    Private _fit As ModelKineticsPreDefined
    ''' <summary>
    ''' Classic when no cycle has more than one injection, Titration otherwise. It decides how
    ''' response levels, typical signal and RI limits are computed.
    ''' </summary>
    Private _mode As KineticsMode
    'result
    Private _uValue As Double
    ''' <summary>
    ''' Direction that gave the largest U-value. It is read only to choose advice text when the
    ''' U-value exceeds 0.15.
    ''' </summary>
    Private _uValueDirection As UValueDirection
    ''' <summary>
    ''' Signal size derived from the response levels: average plus median in classic mode, average
    ''' plus one in titration mode.
    ''' </summary>
    Private _typicalSignal As Double
    ''' <summary>
    ''' One entry per curve, in the order CurveSet enumerates them. NaN marks a classic curve with
    ''' no points in its averaging window.
    ''' </summary>
    Private _responseLevels As List(Of Double)
    Private _instrumentSpecificationsColor As QCResultColor
    Private _instrumentSpecificationsText As String
    Private _RIColor As QCResultColor
    Private _RIText As String
    Private _uValueColor As QCResultColor
    Private _uValueText As String
    Private _curvatureColor As QCResultColor
    Private _curvatureText As String
    Private _residualColor As QCResultColor
    Private _residualText As String
    ''' <summary>
    ''' Grows with the typical signal; the high limit is this value plus the square root of the
    ''' absolute typical signal.
    ''' </summary>
    Private _residualLimitHigh As Double
    Private _residualLimitLow As Double

    Private Const _KIN_CONST_OK As String = "Reported kinetic constants are within instrument specifications."

    Private Const _KIN_CONST_KD_WARNING As String = "Reported kinetic constant kd is approaching the limits that can be" _
        & " measured by the instrument."
    Private Const _KIN_CONST_KA_WARNING As String = "Reported kinetic constant ka is approaching the limits that can be" _
        & " measured by the instrument."
    Private Const _KIN_CONST_KA_AND_KD_WARNING As String = "Reported kinetic constants ka and kd are approaching the limits" _
        & " that can be measured by the instrument."

    Private Const _KIN_CONST_KA_AND_KD_BAD As String = "Reported kinetic constants ka and kd are outside the limits that" _
        & " can be measured by the instrument."
    Private Const _KIN_CONST_KD_BAD As String = "Reported kinetic constant kd is outside the limits that can be measured" _
        & " by the instrument."
    Private Const _KIN_CONST_KA_BAD As String = "Reported kinetic constant ka is outside the limits that can be measured" _
        & " by the instrument."
    Private Const _KIN_CONST_KD_BAD_KA_WARNING As String = "Reported kinetic constant kd is outside and kinetic constant" _
        & " ka is approaching the limits that can be measured by the instrument."
    Private Const _KIN_CONST_KA_BAD_KD_WARNING As String = "Reported kinetic constant ka is outside and kinetic constant" _
        & " kd is approaching the limits that can be measured by the instrument."

    'RI test
    Private Const _RI_OK As String = "No significant bulk contributions (RI) found."
    Private Const _RI_TOO_LARGE As String = "High bulk contributions (RI) found."
    Private Const _RI_CONSTANT As String = "Bulk contributions (RI) were not evaluated." _
 & " The RI parameter is set to constant."

    'U-value test
    Private Const _U_VALUE_FAILED As String = "Failed to calculate U-value."
    Private Const _U_VALUE_UNIQUE As String = "Kinetic constants appear to be uniquely determined."
    Private Const _U_VALUE_DIFFICULT As String = "Kinetic constants were difficult to determine."
    Private Const _U_VALUE_OUTSIDE As String = "Kinetic constants cannot be uniquely determined."
    Private Const _U_VALUE_EXTEND_DISSOCIATION As String = "Try to extend the dissociation time."
    Private Const _U_VALUE_LESS_LIGAND As String = "Try to immobilize less ligand."
    Private Const _U_VALUE_INCREASE_ANALYTE_CONCENTRATION As String _
    = "Try to immobilize less ligand or increase analyte concentration."

    Private Const _CURVATURE_ADVICE As String = "Check that sensorgrams have sufficient curvature."
    Private Const _RESIDUALS_ADVICE As String = "Examine the residual plot. Pay attention to systematic and non-random deviations."

    'member variables

    Private Const _NODE_QC As String = "QualityControl"

    Private Const _NODE_INSTRUMENT_SPECIFICATION As String = "InstrumentSpecification"
    Private Const _NODE_U_VALUE As String = "UValue"
    Private Const _NODE_CURVATURE As String = "Curvature"
    Private Const _NODE_RI As String = "RI"
    Private Const _NODE_COLOR As String = "Color"
    Private Const _NODE_TEXT As String = "Text"
    Private Const _NODE_RESIDUAL_LIMITS As String = "ResidualLimits"
    Private Const _NODE_LOW As String = "Low"
    Private Const _NODE_HIGH As String = "High"

#Region " public methods "

    ''' <summary>
    ''' Tests sillulated fit model, evaluates deviation from 
    ''' known specifications (limits)
    ''' </summary>
    ''' <param name="fit">Fit model to be tested</param>
    Public Sub Test(ByVal fit As ModelKineticsPreDefined)

        ' The fit is cloned so the U-value calculations work on a private model.
        _fit = fit.Clone()

        ' The CurveSet is assigned back so the clone and the caller share the same curve
        ' collection.
        _fit.CurveSet = fit.CurveSet

        ' Reset on every call because UpdateResponseLevels only appends, so levels from an earlier
        ' Test would otherwise remain.
        _responseLevels = New List(Of Double)
        ' Curvature and residuals are not computed; they always get fixed advice text graded Blue.
        _curvatureText = _CURVATURE_ADVICE
        _curvatureColor = QCResultColor.Blue
        _residualText = _RESIDUALS_ADVICE
        _residualColor = QCResultColor.Blue


        ' A single injection per cycle means one response per curve; more injections means
        ' titration-style cycles with several RI parameters each.
        If _fit.CurveSet.MaxNoInjections = 1 Then
            _mode = KineticsMode.Classic
        Else
            _mode = KineticsMode.Titration
        End If
        ' Order matters: _typicalSignal needs _responseLevels, and the RI test, U-value advice and
        ' residual limits need _typicalSignal.
        UpdateResponseLevels()
        UpdateTypicalSignal()
        UpdateInstrumentSpecifications()
        UpdateRITest()
        UpdateUValue()
        UpdateResidualLimits()
    End Sub

#End Region

#Region " properties "

    Public ReadOnly Property InstumentLimitsColor() As QCResultColor
        Get
            Return _instrumentSpecificationsColor
        End Get
    End Property


    Public ReadOnly Property InstumentLimitsText() As String
        Get
            Return _instrumentSpecificationsText
        End Get
    End Property


    Public ReadOnly Property UValueColor() As QCResultColor
        Get
            Return _uValueColor
        End Get
    End Property

    Public ReadOnly Property UValueText() As String
        Get
            Return _uValueText
        End Get
    End Property

    Public ReadOnly Property RIColor() As QCResultColor
        Get
            Return _RIColor
        End Get
    End Property


    Public ReadOnly Property RIText() As String
        Get
            Return _RIText
        End Get
    End Property

    Public ReadOnly Property CurvatureColor() As QCResultColor
        Get
            Return _curvatureColor
        End Get
    End Property


    Public ReadOnly Property CurvatureText() As String
        Get
            Return _curvatureText
        End Get
    End Property

    Public ReadOnly Property ResidualsColor() As QCResultColor
        Get
            Return _residualColor
        End Get
    End Property


    Public ReadOnly Property ResidualsText() As String
        Get
            Return _residualText
        End Get
    End Property

    Public ReadOnly Property ResidualLimitHigh() As Double
        Get
            Return _residualLimitHigh
        End Get
    End Property


    Public ReadOnly Property ResidualLimitLow() As Double
        Get
            Return _residualLimitLow
        End Get
    End Property

    Public ReadOnly Property UValue() As Double
        Get
            Return _uValue
        End Get
    End Property


#End Region

#Region " private methods "

    ''' <summary>
    ''' Grades ka and kd against two nested ranges from KinAffSettings, an inner warning range and
    ''' an outer bound range, using strict inequalities. Both inside the warning range gives Green.
    ''' Both inside the bounds, with at least one outside its warning range, gives Yellow. Anything
    ''' else gives Red. For example, ka inside its warning range and kd between a warning limit and
    ''' its bound gives Yellow with the kd warning.
    ''' </summary>
    Private Sub UpdateInstrumentSpecifications()
        'get ka and kd
        Dim ka As Double = _fit.GetAnyParameter("ka").Value
        Dim kd As Double = _fit.GetAnyParameter("kd").Value
        If ka < KinAffSettings.kaWarningUpper And ka > KinAffSettings.kaWarningLower And _
            kd < KinAffSettings.kdWarningUpper And kd > KinAffSettings.kdWarningLower Then
            _instrumentSpecificationsColor = QCResultColor.Green
            _instrumentSpecificationsText = _KIN_CONST_OK
        ElseIf ka < KinAffSettings.kaBoundUpper And ka > KinAffSettings.kaBoundLower And _
        kd < KinAffSettings.kdBoundUpper And kd > KinAffSettings.kdBoundLower Then
            ' Within the Yellow branch, the constant that is still inside its warning range is
            ' fine, so the other one is named. If neither is inside, both are named.
            If ka < KinAffSettings.kaWarningUpper And ka > KinAffSettings.kaWarningLower Then
                'ka is ok, therefore kd
                _instrumentSpecificationsColor = QCResultColor.Yellow
                _instrumentSpecificationsText = _KIN_CONST_KD_WARNING
            ElseIf kd < KinAffSettings.kdWarningUpper And kd > KinAffSettings.kdWarningLower Then
                _instrumentSpecificationsColor = QCResultColor.Yellow
                _instrumentSpecificationsText = _KIN_CONST_KA_WARNING
            Else
                _instrumentSpecificationsColor = QCResultColor.Yellow
                _instrumentSpecificationsText = _KIN_CONST_KA_AND_KD_WARNING
            End If
        Else
            ' In the Red branch, ka inside its bounds means kd is outside its bounds. The only
            ' remaining question is whether ka also needs a warning.
            If ka < KinAffSettings.kaBoundUpper And ka > KinAffSettings.kaBoundLower Then
                If ka < KinAffSettings.kaWarningUpper And ka > KinAffSettings.kaWarningLower Then
                    'ka is ok, therefore kd
                    _instrumentSpecificationsColor = QCResultColor.Red
                    _instrumentSpecificationsText = _KIN_CONST_KD_BAD
                Else
                    _instrumentSpecificationsColor = QCResultColor.Red
                    _instrumentSpecificationsText = _KIN_CONST_KD_BAD_KA_WARNING
                End If
            ElseIf kd < KinAffSettings.kdBoundUpper And kd > KinAffSettings.kdBoundLower Then
                If kd < KinAffSettings.kdWarningUpper And kd > KinAffSettings.kdWarningLower Then
                    'kd is ok, therefore ka
                    _instrumentSpecificationsColor = QCResultColor.Red
                    _instrumentSpecificationsText = _KIN_CONST_KA_BAD
                Else
                    _instrumentSpecificationsColor = QCResultColor.Red
                    _instrumentSpecificationsText = _KIN_CONST_KA_BAD_KD_WARNING
                End If
            Else
                _instrumentSpecificationsColor = QCResultColor.Red
                _instrumentSpecificationsText = _KIN_CONST_KA_AND_KD_BAD
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends exactly one level per curve, walking subsets and then curves. UpdateRITest relies on
    ''' this order to match levels with curves.
    ''' </summary>
    Private Sub UpdateResponseLevels()
        Dim x() As Double = Nothing
        Dim y() As Double = Nothing
        For Each ssi As SampleSubSetItem In _fit.CurveSet
            For Each curveItem As KinCurveItem In ssi
                Select Case _mode
                    Case KineticsMode.Classic
                        'calculate average between 10 and 5 sec before the end of the injection
                        Dim endMeasurement As Double = curveItem.InjectionStopTime(0)
                        curveItem.GetDoubleArrays(True, endMeasurement - 5 - 5, endMeasurement - 5, x, y)
                        ' An empty window yields NaN, which UpdateTypicalSignal and the classic RI
                        ' test skip.
                        If y.Length = 0 Then
                            _responseLevels.Add(Double.NaN)
                        Else
                            _responseLevels.Add(Statistics.Average(y))
                        End If
                    Case KineticsMode.Titration
                        curveItem.GetDoubleArrays(True, x, y)
                        'take up to 200 y-values
                        Dim step_ As Integer = System.Math.Min(200, y.Length)
                        Dim y2(y.Length - 1) As Double
                        Dim s As Integer = y.Length \ step_
                        Dim pos As Integer = 0
                        Dim i2 As Integer = 0
                        While pos < y.Length
                            ' Only positive responses are kept, so i2 counts the accepted samples.
                            If y(pos) > 0 Then
                                y2(i2) = y(pos)
                                i2 += 1
                            End If
                            pos += s
                        End While
                        ' A curve with no positive sample contributes a level of 1.
                        If i2 = 0 Then
                            _responseLevels.Add(1)
                        Else
                            ReDim Preserve y2(i2 - 1)
                            ' The array is trimmed to the accepted samples before averaging. The
                            ' level is average plus median, not a plain mean.
                            _responseLevels.Add(Statistics.Average(y2) + Statistics.Median(y2))
                        End If

                End Select
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reduces the per-curve response levels to one number used by the RI, U-value and residual
    ''' checks.
    ''' </summary>
    Private Sub UpdateTypicalSignal()
        Dim temp As New List(Of Double)
        Dim y As Double()
        Select Case _mode
            Case KineticsMode.Classic
                For Each value As Double In _responseLevels
                    ' NaN levels from empty classic windows are dropped before the average and
                    ' median.
                    If Not Double.IsNaN(value) Then temp.Add(value)
                Next
                y = temp.ToArray()
                _typicalSignal = Statistics.Average(y) + Statistics.Median(y)
            Case KineticsMode.Titration
                y = _responseLevels.ToArray()
                ' Titration adds 1 to the average instead of adding the median.
                _typicalSignal = Statistics.Average(y) + 1

        End Select
    End Sub

    ''' <summary>
    ''' Counts curves (classic) or injections (titration) whose fitted RI magnitude exceeds a limit
    ''' that scales with signal. Any exceedance gives Yellow, and none gives Green.
    ''' </summary>
    Private Sub UpdateRITest()

        ' When RI is held constant in the template, there is nothing fitted to judge, so the
        ' result is Blue and the test stops.
        If _fit.GetTemplateParameter(_NODE_RI, True).IsConstant Then
            _RIColor = QCResultColor.Blue
            _RIText = _RI_CONSTANT
            Exit Sub
        End If

        'Check if RI#1 <= 1 + response level*0.1 for each cycle
        Dim k As Integer
        Select Case _mode
            Case KineticsMode.Classic
                k = 0
                Dim m As Integer = 0
                For i1 As Integer = 0 To _fit.CurveSet.NoSubsets - 1
                    Dim ssi As SampleSubSetItem = _fit.CurveSet.GetSubset(i1)
                    For Each curveItem As KinCurveItem In ssi
                        ' m walks _responseLevels in step with the curves. The subset and curve
                        ' order here must match the order UpdateResponseLevels added them in.
                        Dim levels As Double = _responseLevels(m)
                        Dim v1 As Double = _fit.GetParameterValue(i1, curveItem.CycleName, "RI#1")
                        If Not Double.IsNaN(levels) Then
                            ' A level of 50 gives a limit of 1 + 5 = 6. Curves with a NaN level
                            ' are never counted.
                            Dim v2 As Double = 1 + levels * 0.1
                            If System.Math.Abs(v1) > v2 Then k += 1
                        End If
                        m += 1
                    Next
                Next
            Case KineticsMode.Titration
                k = 0
                Dim m As Integer = 0
                For i1 As Integer = 0 To _fit.CurveSet.NoSubsets - 1
                    Dim ssi As SampleSubSetItem = _fit.CurveSet.GetSubset(i1)
                    For Each curveItem As KinCurveItem In ssi
                        ' Each injection i has its own parameter RI#i, numbered from 1.
                        For i As Integer = 1 To curveItem.NoInjections
                            Dim v1 As Double = _fit.GetParameterValue(i1, curveItem.CycleName, "RI#" & i)
                            ' The allowance rises with injection index. With a typical signal of
                            ' 200, injection 1 allows 1 + 20 × 0.5 = 11 and injection 2 allows 1 +
                            ' 20 × 0.75 = 16.
                            Dim v2 As Double = 1 + _typicalSignal * 0.1 * (1 - 1 / (2 * i))
                            If System.Math.Abs(v1) > v2 Then k += 1
                        Next
                    Next
                Next


        End Select

        If k = 0 Then
            _RIColor = QCResultColor.Green
            _RIText = _RI_OK
        Else
            _RIColor = QCResultColor.Yellow
            _RIText = _RI_TOO_LARGE
        End If

    End Sub

    ''' <summary>
    ''' Asks the fit for a U-value along each UValueDirection and keeps the largest, then grades it
    ''' and may append advice chosen by the winning direction.
    ''' </summary>
    Private Sub UpdateUValue()

        'Calculate U-value for the six directions

        Dim namesRa As New List(Of String)
        Dim namesRb As New List(Of String)

        Dim currentUValue As Double
        _uValue = 0
        ' currentUValue starts at KinAffSettings.UValueStart and is handed to each CalculateUValue
        ' call.
        currentUValue = KinAffSettings.UValueStart
        ' Every value of the UValueDirection enum is tried, in the order GetValues returns them.
        For Each d As UValueDirection In [Enum].GetValues(GetType(UValueDirection))
            Dim okUvalue As Boolean
            namesRa.Clear()
            namesRb.Clear()
            Select Case d
                Case UValueDirection.ka
                    namesRa.Add("ka")
                Case UValueDirection.kd
                    namesRa.Add("kd")
                Case UValueDirection.Rmax
                    ' Rmax can be one parameter or one per subset, as built by RmaxParameterNames.
                    namesRa.AddRange(RmaxParameterNames())
                Case UValueDirection.kakd
                    namesRa.Add("ka")
                    namesRb.Add("kd")
                Case UValueDirection.kaRmax
                    namesRa.Add("ka")
                    namesRb.AddRange(RmaxParameterNames())
                Case UValueDirection.kdRmax
                    namesRa.Add("kd")
                    namesRb.AddRange(RmaxParameterNames())
            End Select
            Select Case d
                ' Single directions pass one name list, and paired directions pass two.
                Case UValueDirection.ka, UValueDirection.kd, UValueDirection.Rmax
                    okUvalue = _fit.CalculateUValue(namesRa, currentUValue)
                Case UValueDirection.kaRmax, UValueDirection.kdRmax, UValueDirection.kakd
                    okUvalue = _fit.CalculateUValue(namesRa, namesRb, currentUValue)
            End Select

            ' The first failing direction sets the result to NaN and stops the loop, so the
            ' remaining directions are not tried.
            If Not okUvalue Then
                _uValue = Double.NaN
                Exit For
            End If
            ' _uValue starts at 0, so a direction is recorded only when some value is above 0.
            If currentUValue > _uValue Then
                _uValue = currentUValue
                _uValueDirection = d
            End If
        Next

        ' Below 0.15 is Green, below 0.25 is Yellow, and anything else is Red. NaN is graded None
        ' with the failure text.
        If Double.IsNaN(_uValue) Then
            _uValueColor = QCResultColor.None
            _uValueText = _U_VALUE_FAILED
        ElseIf _uValue < 0.15 Then
            _uValueColor = QCResultColor.Green
            _uValueText = _U_VALUE_UNIQUE
        ElseIf _uValue < 0.25 Then
            _uValueColor = QCResultColor.Yellow
            _uValueText = _U_VALUE_DIFFICULT
        Else
            _uValueColor = QCResultColor.Red
            _uValueText = _U_VALUE_OUTSIDE
        End If

        'Add advice on how to increase U-value
        If _uValue > 0.15 Then
            Select Case _uValueDirection
                Case UValueDirection.kd
                    _uValueText &= vbCrLf & _U_VALUE_EXTEND_DISSOCIATION
                Case UValueDirection.kakd
                    ' The less-ligand hint is added only when the typical signal is above 100.
                    If _typicalSignal > 100 Then _uValueText &= vbCrLf & _U_VALUE_LESS_LIGAND
                Case UValueDirection.kaRmax
                    _uValueText &= vbCrLf & _U_VALUE_INCREASE_ANALYTE_CONCENTRATION
            End Select
        End If

    End Sub

    ''' <summary>
    ''' The low limit is piecewise linear in the typical signal and continuous at the breakpoints:
    ''' 2.5 at 50 and 8.75 at 300. A signal of 100 gives low = 2.5 + 1.25 = 3.75 and high = 3.75 +
    ''' 10 = 13.75.
    ''' </summary>
    Private Sub UpdateResidualLimits()
        If _typicalSignal < 50 Then
            _residualLimitLow = 1 + 0.03 * _typicalSignal
        ElseIf _typicalSignal < 300 Then
            _residualLimitLow = 2.5 + 0.025 * (_typicalSignal - 50)
        Else
            _residualLimitLow = 8.75 + 0.02 * (_typicalSignal - 300)
        End If
        _residualLimitHigh = _residualLimitLow + System.Math.Sqrt(System.Math.Abs(_typicalSignal))
    End Sub

    ''' <summary>
    ''' Returns "Rmax" for a single subset and "Rmax_1" … "Rmax_n" otherwise. For 3 subsets this is
    ''' Rmax_1, Rmax_2, Rmax_3.
    ''' </summary>
    Private Function RmaxParameterNames() As List(Of String)
        Dim parameterNames As New List(Of String)
        If _fit.CurveSet.NoSubsets = 1 Then
            parameterNames.Add("Rmax")
        Else
            For i As Integer = 1 To _fit.CurveSet.NoSubsets
                parameterNames.Add("Rmax_" & i.ToString())
            Next
        End If

        Return (parameterNames)
    End Function

#End Region

#Region "Save/Read XML"
    ''' <summary>
    ''' Writes five child sections under a QualityControl node. Only colours, texts and the residual
    ''' limits are stored; the U-value number, its direction, mode and typical signal are not.
    ''' </summary>
    Public Sub SaveXML(ByVal section As XmlSection)
        Dim temp As New XmlSection("<" & _NODE_QC & ">" & "</" & _NODE_QC & ">")
        Dim child As XmlSection
        child = New XmlSection("<" & _NODE_INSTRUMENT_SPECIFICATION & ">" & "</" & _NODE_INSTRUMENT_SPECIFICATION & ">")
        ' Colours are stored as enum names so that TextToColor can parse them back.
        child.AddChildNode(_NODE_COLOR, _instrumentSpecificationsColor.ToString(), XmlSectionValueNodeType.Tag)
        child.AddChildNode(_NODE_TEXT, _instrumentSpecificationsText, XmlSectionValueNodeType.Tag)
        temp.AddChildSection(child)

        child = New XmlSection("<" & _NODE_U_VALUE & ">" & "</" & _NODE_U_VALUE & ">")
        child.AddChildNode(_NODE_COLOR, _uValueColor.ToString(), XmlSectionValueNodeType.Tag)
        child.AddChildNode(_NODE_TEXT, _uValueText, XmlSectionValueNodeType.Tag)
        temp.AddChildSection(child)

        child = New XmlSection("<" & _NODE_RESIDUAL_LIMITS & ">" & "</" & _NODE_RESIDUAL_LIMITS & ">")
        child.AddChildNode(_NODE_LOW, _residualLimitLow)
        child.AddChildNode(_NODE_HIGH, _residualLimitHigh)
        child.AddChildNode(_NODE_COLOR, _residualColor.ToString(), XmlSectionValueNodeType.Tag)
        child.AddChildNode(_NODE_TEXT, _residualText, XmlSectionValueNodeType.Tag)
        temp.AddChildSection(child)

        child = New XmlSection("<" & _NODE_CURVATURE & ">" & "</" & _NODE_CURVATURE & ">")
        child.AddChildNode(_NODE_COLOR, _curvatureColor.ToString(), XmlSectionValueNodeType.Tag)
        child.AddChildNode(_NODE_TEXT, _curvatureText, XmlSectionValueNodeType.Tag)
        temp.AddChildSection(child)

        child = New XmlSection("<" & _NODE_RI & ">" & "</" & _NODE_RI & ">")
        child.AddChildNode(_NODE_COLOR, _RIColor.ToString(), XmlSectionValueNodeType.Tag)
        child.AddChildNode(_NODE_TEXT, _RIText, XmlSectionValueNodeType.Tag)
        temp.AddChildSection(child)

        section.AddChildSection(temp)
    End Sub

    ''' <summary>
    ''' Expects the QualityControl node with all five child sections that SaveXML writes.
    ''' </summary>
    Public Sub OpenFromXML(ByVal section As XmlSection)
        Dim temp As XmlSection = section.GetSection(_NODE_QC)
        Dim child As XmlSection = temp.GetSection(_NODE_INSTRUMENT_SPECIFICATION)
        _instrumentSpecificationsColor = TextToColor(child.GetString(_NODE_COLOR))
        _instrumentSpecificationsText = child.GetString(_NODE_TEXT)
        child = temp.GetSection(_NODE_U_VALUE)
        _uValueColor = TextToColor(child.GetString(_NODE_COLOR))
        _uValueText = child.GetString(_NODE_TEXT)
        child = temp.GetSection(_NODE_RESIDUAL_LIMITS)
        _residualColor = TextToColor(child.GetString(_NODE_COLOR))
        _residualText = child.GetString(_NODE_TEXT)
        _residualLimitHigh = child.GetDouble(_NODE_HIGH)
        _residualLimitLow = child.GetDouble(_NODE_LOW)
        child = temp.GetSection(_NODE_CURVATURE)
        _curvatureColor = TextToColor(child.GetString(_NODE_COLOR))
        _curvatureText = child.GetString(_NODE_TEXT)
        child = temp.GetSection(_NODE_RI)
        _RIColor = TextToColor(child.GetString(_NODE_COLOR))
        _RIText = child.GetString(_NODE_TEXT)
    End Sub

    Private Function TextToColor(ByVal text As String) As QCResultColor
        ' Enum.Parse matches names case-sensitively and throws an ArgumentException for a name
        ' that is not a QCResultColor member.
        Return CType([Enum].Parse(GetType(QCResultColor), text), QCResultColor)
    End Function

#End Region

    ''' <summary>
    ''' Copies through SaveXML and OpenFromXML, so only saved fields carry over. The clone's UValue
    ''' reads 0, and it holds no fit.
    ''' </summary>
    Public Function Clone() As QualityControl

        Dim qc As New QualityControl
        ' The wrapper root only hosts the QualityControl child that OpenFromXML looks up by name.
        Dim section As New XmlSection("<Dummy></Dummy>")
        SaveXML(section)
        qc.OpenFromXML(section)
        Return qc

    End Function

End Class
