' Grades a fitted kinetics model against several quality checks and stores a color and an advice
' text for each check, which callers read through read-only properties. Test is the only method
' that computes results. It clones the fit, picks classic or titration mode from the injection
' count, then runs the update steps in a fixed order, because later steps read what earlier ones
' stored: response levels feed the typical signal, which feeds the RI limits, the U-value advice
' and the residual limits. SaveXML and OpenFromXML persist the colors, texts and residual limits,
' and Clone copies an instance by a round trip through XML.
Imports System.Xml
Imports Solrato.UserApplication
Imports Solrato.LogManagement
Imports Solrato.XmlManagement
Imports Solrato.Math.Statistics
Imports Solrato.S200.SharedModules.Controls.KinKitLimits

Public Class QualityControl
#Region " QC messages "
    ''' <summary>
    ''' Texts for the instrument-specification check; each name says which constant is in warning
    ''' (approaching) or bad (outside) state, matching the branches of
    ''' UpdateInstrumentSpecifications.
    ''' </summary>
    Private Const _KIN_CONST_OK As String = "Kinetic constants are within instrument specifications."
    Private Const _KIN_CONST_KD_WARNING As String = "Kinetic constant kd is approaching the limits that can be measured by the instrument."
    Private Const _KIN_CONST_KA_WARNING As String = "Kinetic constant ka is approaching the limits that can be measured by the instrument."
    Private Const _KIN_CONST_KA_AND_KD_WARNING As String = "Kinetic constants ka and kd are approaching the limits that can be measured by the instrument."
    Private Const _KIN_CONST_KA_AND_KD_BAD As String = "Kinetic constants ka and kd are outside the limits that can be measured by the instrument."
    Private Const _KIN_CONST_KD_BAD As String = "Kinetic constant kd is outside the limits that can be measured by the instrument."
    Private Const _KIN_CONST_KA_BAD As String = "Kinetic constant ka is outside the limits that can be measured by the instrument."
    Private Const _KIN_CONST_KD_BAD_KA_WARNING As String = "Kinetic constant kd is outside and kinetic constant ka is approaching the limits that can be measured by the instrument."
    Private Const _KIN_CONST_KA_BAD_KD_WARNING As String = "Kinetic constant ka is outside and kinetic constant kd is approaching the limits that can be measured by the instrument."

    Private Const _RI_OK As String = "No significant bulk contributions (RI) found."
    Private Const _RI_TOO_LARGE As String = "High bulk contributions (RI) found."
    Private Const _RI_CONSTANT As String = "Bulk contributions (RI) were not evaluated. The RI parameter is set to constant."

    Private Const _U_VALUE_FAILED As String = "Failed to calculate U-value."
    Private Const _U_VALUE_UNIQUE As String = "Kinetic constants appear to be uniquely determined."
    Private Const _U_VALUE_DIFFICULT As String = "Kinetic constants were difficult to determine."
    Private Const _U_VALUE_OUTSIDE As String = "Kinetic constants cannot be uniquely determined."
    Private Const _U_VALUE_EXTEND_DISSOCIATION As String = "Try to extend the dissociation time."
    Private Const _U_VALUE_LESS_LIGAND As String = "Try to immobilize less ligand."
    Private Const _U_VALUE_INCREASE_ANALYTE_CONCENTRATION As String = "Try to immobilize less ligand or increase analyte concentration."

    Private Const _CURVATURE_ADVICE As String = "Check that sensorgrams have sufficient curvature."
    Private Const _RESIDUALS_ADVICE As String = "Examine the residual plot. Pay attention to systematic and non-random deviations."

    ''' <summary>
    ''' Element names shared by SaveXML and OpenFromXML; renaming one stops previously saved
    ''' documents from being read back.
    ''' </summary>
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
#End Region

#Region "private variables "
    Private _fit As ModelKineticsPreDefined
    Private _mode As EnumsAndHelp.KineticsMode

    ''' <summary>
    ''' Largest interval found over all U-value directions, or NaN if any direction failed; it is
    ''' not written to XML, so an instance built by Clone reports 0.
    ''' </summary>
    Private _uValue As Double
    ''' <summary>
    ''' Direction that produced _uValue; it decides which extra advice UpdateUValue appends.
    ''' </summary>
    Private _uValueDirection As UValueDirection
    ''' <summary>
    ''' Single representative response derived from _responseLevels; it drives the titration RI
    ''' limits, the ligand advice and the residual limits.
    ''' </summary>
    Private _typicalSignal As Double

    ''' <summary>
    ''' One entry per included curve, in the order the curve set enumerates subsets and curves;
    ''' UpdateRITest indexes it in that same order. Classic entries may be NaN.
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
    Private _residualLimitHigh As Double
    Private _residualLimitLow As Double
#End Region

#Region " Testing "
    Public Sub Test(ByVal fit As ModelKineticsPreDefined)
        _fit = CType(fit.Clone, ModelKineticsPreDefined)
        _fit.CurveSet = fit.CurveSet
        ' Recreated on every call, so repeated Test calls do not append to levels from an earlier
        ' run.
        _responseLevels = New List(Of Double)

        ' Curvature and residual checks are not computed; they always report Blue with fixed
        ' advice.
        _curvatureText = _CURVATURE_ADVICE
        _curvatureColor = QCResultColor.Blue
        _residualText = _RESIDUALS_ADVICE
        _residualColor = QCResultColor.Blue

        ' Exactly one injection as the maximum means classic mode; any other maximum selects
        ' titration.
        If _fit.CurveSet.MaxNoInjections = 1 Then
            _mode = EnumsAndHelp.KineticsMode.Classic
        Else
            _mode = EnumsAndHelp.KineticsMode.Titration
        End If

        ' Order matters: response levels need _mode, the typical signal needs the levels, and the
        ' RI, U-value and residual steps read _typicalSignal.
        UpdateResponseLevels()
        UpdateTypicalSignal()
        UpdateInstrumentSpecifications()
        UpdateRITest()
        UpdateUValue()
        UpdateResidualLimits()
    End Sub

    ''' <summary>
    ''' Grades ka and kd against two open ranges per constant from KinAffSettings, a warning range
    ''' and a bound range, with all comparisons strict. Both inside the warning range gives Green.
    ''' Both inside the bound range gives Yellow, naming whichever constant left its warning range.
    ''' Otherwise the result is Red, naming the constant outside its bounds, and the other constant
    ''' is named as a warning if it is in bounds but outside its warning range.
    ''' </summary>
    Private Sub UpdateInstrumentSpecifications()
        Dim ka As Double
        Dim kd As Double

        ka = _fit.GetAnyParameter("ka").Value
        kd = _fit.GetAnyParameter("kd").Value

        If ka < KinAffSettings.kaWarningUpper And ka > KinAffSettings.kaWarningLower And kd < KinAffSettings.kdWarningUpper And kd > KinAffSettings.kdWarningLower Then
            _instrumentSpecificationsColor = QCResultColor.Green
            _instrumentSpecificationsText = _KIN_CONST_OK
            Exit Sub
        End If

        ' Reaching here means at least one constant is outside its warning range, so both being
        ' within bounds gives Yellow.
        If ka < KinAffSettings.kaBoundUpper And ka > KinAffSettings.kaBoundLower And kd < KinAffSettings.kdBoundUpper And kd > KinAffSettings.kdBoundLower Then
            ' ka is inside its warning range, so kd alone caused the warning.
            If ka < KinAffSettings.kaWarningUpper And ka > KinAffSettings.kaWarningLower Then
                _instrumentSpecificationsColor = QCResultColor.Yellow
                _instrumentSpecificationsText = _KIN_CONST_KD_WARNING
                Exit Sub
            End If
            If kd < KinAffSettings.kdWarningUpper And kd > KinAffSettings.kdWarningLower Then
                _instrumentSpecificationsColor = QCResultColor.Yellow
                _instrumentSpecificationsText = _KIN_CONST_KA_WARNING
                Exit Sub
            End If
            _instrumentSpecificationsColor = QCResultColor.Yellow
            _instrumentSpecificationsText = _KIN_CONST_KA_AND_KD_WARNING
            Exit Sub
        End If

        ' The both-in-bounds test failed, so with ka in bounds, kd must be outside its bound
        ' range.
        If ka < KinAffSettings.kaBoundUpper And ka > KinAffSettings.kaBoundLower Then
            If ka < KinAffSettings.kaWarningUpper And ka > KinAffSettings.kaWarningLower Then
                _instrumentSpecificationsColor = QCResultColor.Red
                _instrumentSpecificationsText = _KIN_CONST_KD_BAD
                Exit Sub
            End If
            _instrumentSpecificationsColor = QCResultColor.Red
            _instrumentSpecificationsText = _KIN_CONST_KD_BAD_KA_WARNING
            Exit Sub
        End If

        ' ka is outside its bound range here; test whether kd is still in bounds.
        If kd < KinAffSettings.kdBoundUpper And kd > KinAffSettings.kdBoundLower Then
            If kd < KinAffSettings.kdWarningUpper And kd > KinAffSettings.kdWarningLower Then
                _instrumentSpecificationsColor = QCResultColor.Red
                _instrumentSpecificationsText = _KIN_CONST_KA_BAD
                Exit Sub
            End If
            _instrumentSpecificationsColor = QCResultColor.Red
            _instrumentSpecificationsText = _KIN_CONST_KA_BAD_KD_WARNING
            Exit Sub
        End If

        ' Both constants are outside their bound ranges.
        _instrumentSpecificationsColor = QCResultColor.Red
        _instrumentSpecificationsText = _KIN_CONST_KA_AND_KD_BAD

    End Sub

    ''' <summary>
    ''' Fills _responseLevels with one value per included curve. Classic mode averages the points
    ''' from 10 to 5 time units before the first injection stop, so a stop at 120 uses points from
    ''' 110 to 115; no points in that window gives NaN. Titration mode uses the mean plus the median
    ''' of positive samples taken at a stride, or 1 when no sample is positive.
    ''' </summary>
    Private Sub UpdateResponseLevels()
        Dim x As Double()
        Dim y As Double()

        For Each subset As SampleSubSetItem In _fit.CurveSet
            For Each curve As KinCurveItem In subset.Where(Function(c) c.Included)
                Select Case _mode
                    Case EnumsAndHelp.KineticsMode.Classic
                        Dim injStopTime As Double = curve.InjectionStopTime(0)
                        curve.GetDoubleArrays(True, injStopTime - 5 - 5, injStopTime - 5, x, y)
                        If y.Length = 0 Then
                            _responseLevels.Add(Double.NaN)
                        Else
                            _responseLevels.Add(y.Average())
                        End If
                    Case EnumsAndHelp.KineticsMode.Titration
                        curve.GetDoubleArrays(True, x, y)
                        ' The stride is y.Length \ min(200, y.Length). 1000 points give stride 5
                        ' (indices 0, 5, ..., 995), while 350 points give stride 1, so every point
                        ' is visited.
                        Dim nofPnts As Integer = System.Math.Min(200, y.Length)
                        Dim yReduced(y.Length - 1) As Double
                        Dim step1 As Integer = y.Length \ nofPnts
                        Dim i As Integer = 0
                        Dim j As Integer = 0
                        Do While i < y.Length
                            ' Only positive samples are kept; yReduced is sized for the worst case
                            ' and trimmed to j entries below.
                            If y(i) > 0 Then
                                yReduced(j) = y(i)
                                j += 1
                            End If
                            i += step1
                        Loop
                        ' With no positive sample, 1 is used so the list still holds one entry per
                        ' curve.
                        If j = 0 Then
                            _responseLevels.Add(1)
                        Else
                            ReDim Preserve yReduced(j - 1)
                            _responseLevels.Add(yReduced.Average + Median(yReduced))
                        End If
                End Select
            Next
        Next

    End Sub

    ''' <summary>
    ''' Classic mode uses the mean plus the median of the non-NaN levels, so levels 100, 120 and 200
    ''' give 140 + 120 = 260. Titration mode uses the mean of the levels plus 1.
    ''' </summary>
    Private Sub UpdateTypicalSignal()
        Dim responseLevels As New List(Of Double)
        Select Case _mode
            Case EnumsAndHelp.KineticsMode.Classic
                For Each level As Double In _responseLevels
                    If Not Double.IsNaN(level) Then
                        responseLevels.Add(level)
                    End If
                Next
                Dim arr As Double() = responseLevels.ToArray
                _typicalSignal = arr.Average + Median(arr)

            Case EnumsAndHelp.KineticsMode.Titration
                Dim arr As Double() = _responseLevels.ToArray
                _typicalSignal = arr.Average + 1
        End Select
    End Sub

    ''' <summary>
    ''' Counts RI values whose magnitude exceeds a limit tied to response size. Any exceedance gives
    ''' Yellow and none gives Green, while a constant RI parameter skips the test and reports Blue.
    ''' </summary>
    Private Sub UpdateRITest()
        ' We assume that RI > 0.1 * R
        ' where R is proportional to responseLevel 

        If _fit.GetTemplateParameter(_NODE_RI, True).IsConstant Then
            _RIColor = QCResultColor.Blue
            _RIText = _RI_CONSTANT
            Exit Sub
        End If

        Dim fractionBad As Integer
        Select Case _mode
            Case EnumsAndHelp.KineticsMode.Classic
                Dim ri As Double
                Dim bulkLimit As Double
                Dim responseLevel As Double

                fractionBad = 0
                Dim curveCount As Integer = 0
                ' curveCount walks _responseLevels, so this loop must visit included curves in the
                ' same order as UpdateResponseLevels; it relies on GetSubset(j) matching the For
                ' Each order of the curve set.
                For jSubset As Integer = 0 To _fit.CurveSet.NoSubsets - 1
                    Dim subset As SampleSubSetItem = _fit.CurveSet.GetSubset(jSubset)
                    For Each curve As KinCurveItem In subset.Where(Function(c) c.Included)
                        responseLevel = _responseLevels(curveCount)
                        ri = _fit.GetParameterValue(jSubset, curve.CycleName, "RI#1")
                        ' NaN levels, from an empty window, are skipped rather than counted. For
                        ' example, a level of 150 gives a limit of 1 + 15 = 16, so an RI#1
                        ' magnitude of 20 counts.
                        If Not Double.IsNaN(responseLevel) Then
                            bulkLimit = 1 + responseLevel * 0.1
                            If System.Math.Abs(ri) > bulkLimit Then
                                fractionBad = fractionBad + 1
                            End If
                        End If
                        curveCount = curveCount + 1
                    Next
                Next

            Case EnumsAndHelp.KineticsMode.Titration
                Dim ri As Double
                Dim bulkLimit As Double

                fractionBad = 0
                Dim curveCount As Integer = 0
                For jSubset As Integer = 0 To _fit.CurveSet.NoSubsets - 1
                    Dim subset As SampleSubSetItem = _fit.CurveSet.GetSubset(jSubset)
                    For Each curve As KinCurveItem In subset.Where(Function(c) c.Included)
                        ' Each injection step has its own RI#n parameter, and the limit grows with
                        ' the step toward 1 + 0.1 times the typical signal. A typical signal of
                        ' 200 gives 11 at step 1, 16 at step 2 and about 17.7 at step 3.
                        For jstep As Integer = 1 To curve.NoInjections
                            ri = _fit.GetParameterValue(jSubset, curve.CycleName, "RI#" & jstep)
                            bulkLimit = 1 + _typicalSignal * 0.1 * (1 - 1 / (2 * jstep))
                            If System.Math.Abs(ri) > bulkLimit Then
                                fractionBad = fractionBad + 1
                            End If
                        Next
                    Next
                Next
        End Select

        If fractionBad = 0 Then
            _RIColor = QCResultColor.Green
            _RIText = _RI_OK
        Else
            _RIColor = QCResultColor.Yellow
            _RIText = _RI_TOO_LARGE
        End If

    End Sub

    ''' <summary>
    ''' Asks the fit for an interval in each U-value direction, keeps the largest, then maps it to a
    ''' color and advice. Single-parameter directions pass only the included names, while paired
    ''' directions also pass an excluded list. If any call returns False, the whole result becomes
    ''' NaN.
    ''' </summary>
    Private Sub UpdateUValue()
        Dim interval As Double
        Dim included As New List(Of String)
        Dim excluded As New List(Of String)
        Dim include As Boolean
        _uValue = 0

        ' Loop throu all directions and find max
        ' we initialize with a known start value
        interval = KinAffSettings.UValueStart

        ' interval is not reset between directions, so each direction starts from the value left
        ' by the previous call.
        For Each uDir As UValueDirection In System.Enum.GetValues(GetType(UValueDirection))
            included.Clear()
            excluded.Clear()
            Select Case uDir
                Case UValueDirection.ka
                    included.Add("ka")
                Case UValueDirection.kd
                    included.Add("kd")
                Case UValueDirection.Rmax
                    ' Rmax names depend on the subset count; see RmaxParameterNames.
                    included.AddRange(RmaxParameterNames())
                Case UValueDirection.kakd
                    included.Add("ka")
                    excluded.Add("kd")
                Case UValueDirection.kaRmax
                    included.Add("ka")
                    excluded.AddRange(RmaxParameterNames())
                Case UValueDirection.kdRmax
                    included.Add("kd")
                    excluded.AddRange(RmaxParameterNames())
            End Select
            ' Calculate a new interval and get result
            ' Note, interval is altered here
            Select Case uDir
                Case UValueDirection.ka, UValueDirection.kd, UValueDirection.Rmax
                    include = _fit.CalculateUValue(included, interval)
                Case UValueDirection.kakd, UValueDirection.kaRmax, UValueDirection.kdRmax
                    include = _fit.CalculateUValue(included, excluded, interval)
            End Select
            ' Only include reasonable good fits
            If Not include Then
                _uValue = Double.NaN
                Exit For
            End If
            ' Save the direction giving the max interval
            If interval > _uValue Then
                _uValue = interval
                _uValueDirection = uDir
            End If
        Next

        ' Based on U_value set colors and advice
        If Double.IsNaN(_uValue) Then
            _uValueColor = QCResultColor.None
            _uValueText = _U_VALUE_FAILED
            Exit Sub
        End If
        ' For example, 0.1 gives Green, 0.2 gives Yellow and 0.3 gives Red.
        If _uValue < 0.15 Then
            _uValueColor = QCResultColor.Green
            _uValueText = _U_VALUE_UNIQUE
        ElseIf _uValue < 0.25 Then
            _uValueColor = QCResultColor.Yellow
            _uValueText = _U_VALUE_DIFFICULT
        Else
            _uValueColor = QCResultColor.Red
            _uValueText = _U_VALUE_OUTSIDE
        End If
        ' Advice is added only above 0.15, so exactly 0.15 is Yellow with no advice. For example,
        ' 0.3 in the kd direction gets the red text plus the dissociation hint. The kakd hint also
        ' needs a typical signal above 100, and the ka, Rmax and kdRmax directions add nothing.
        If _uValue > 0.15 Then
            Select Case _uValueDirection
                Case UValueDirection.kd : _uValueText &= vbCrLf & _U_VALUE_EXTEND_DISSOCIATION
                Case UValueDirection.kakd : If _typicalSignal > 100 Then _uValueText &= vbCrLf & _U_VALUE_LESS_LIGAND
                Case UValueDirection.kaRmax : _uValueText &= vbCrLf & _U_VALUE_INCREASE_ANALYTE_CONCENTRATION
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The low limit is piecewise linear in the typical signal and continuous at the joins: 50
    ''' gives 2.5 and 300 gives 8.75. The high limit adds the square root of the signal, so a signal
    ''' of 100 gives low 3.75 and high 13.75.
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
    ''' One subset uses the plain name Rmax, while n subsets use Rmax_1 to Rmax_n; three subsets
    ''' give Rmax_1, Rmax_2 and Rmax_3.
    ''' </summary>
    Private Function RmaxParameterNames() As List(Of String)
        Dim r As New List(Of String)
        If _fit.CurveSet.NoSubsets = 1 Then
            r.Add("Rmax")
            Return r
        End If
        For Rmax As Integer = 1 To _fit.CurveSet.NoSubsets
            r.Add("Rmax_" & Rmax.ToString())
        Next
        Return r
    End Function
#End Region

#Region " Xml "
    ''' <summary>
    ''' Writes a QualityControl section with five child sections, each holding a color name and a
    ''' text, and the residual section also stores the two limits. The U-value number, typical
    ''' signal, direction and response levels are not written.
    ''' </summary>
    Public Sub SaveXML(ByVal section As Solrato.XmlManagement.XmlSection)
        Dim doc As XmlDocument = section.Document
        Dim qcSection As XmlSection = CreateSection(_NODE_QC, doc)

        Dim innerSection As XmlSection = CreateSection(_NODE_INSTRUMENT_SPECIFICATION, doc)
        innerSection.AddChildNode(_NODE_COLOR, _instrumentSpecificationsColor.ToString, XmlSectionValueNodeType.Text)
        innerSection.AddChildNode(_NODE_TEXT, _instrumentSpecificationsText, XmlSectionValueNodeType.Text)
        qcSection.AddChildSection(innerSection)

        innerSection = CreateSection(_NODE_U_VALUE, doc)
        innerSection.AddChildNode(_NODE_COLOR, _uValueColor.ToString, XmlSectionValueNodeType.Text)
        innerSection.AddChildNode(_NODE_TEXT, _uValueText, XmlSectionValueNodeType.Text)
        qcSection.AddChildSection(innerSection)

        innerSection = CreateSection(_NODE_RESIDUAL_LIMITS, doc)
        ' Numeric limits are read back with GetDouble in OpenFromXML.
        innerSection.AddChildNode(_NODE_LOW, _residualLimitLow)
        innerSection.AddChildNode(_NODE_HIGH, _residualLimitHigh)
        innerSection.AddChildNode(_NODE_COLOR, _residualColor.ToString, XmlSectionValueNodeType.Text)
        innerSection.AddChildNode(_NODE_TEXT, _residualText, XmlSectionValueNodeType.Text)
        qcSection.AddChildSection(innerSection)

        innerSection = CreateSection(_NODE_CURVATURE, doc)
        innerSection.AddChildNode(_NODE_COLOR, _curvatureColor.ToString, XmlSectionValueNodeType.Text)
        innerSection.AddChildNode(_NODE_TEXT, _curvatureText, XmlSectionValueNodeType.Text)
        qcSection.AddChildSection(innerSection)

        innerSection = CreateSection(_NODE_RI, doc)
        innerSection.AddChildNode(_NODE_COLOR, _RIColor.ToString, XmlSectionValueNodeType.Text)
        innerSection.AddChildNode(_NODE_TEXT, _RIText, XmlSectionValueNodeType.Text)
        qcSection.AddChildSection(innerSection)

        section.AddChildSection(qcSection)

    End Sub

    ''' <summary>
    ''' Restores what SaveXML wrote. Without a QualityControl section the instance is left
    ''' unchanged; once that section exists, each child section is expected to be present.
    ''' </summary>
    Public Sub OpenFromXML(ByVal section As Solrato.XmlManagement.XmlSection)
        Dim qcSection As XmlSection = section.GetSection(_NODE_QC)
        If qcSection Is Nothing Then Exit Sub
        Dim innerSection As XmlSection = qcSection.GetSection(_NODE_INSTRUMENT_SPECIFICATION)
        _instrumentSpecificationsColor = TextToColor(innerSection.GetString(_NODE_COLOR))
        _instrumentSpecificationsText = innerSection.GetString(_NODE_TEXT)

        innerSection = qcSection.GetSection(_NODE_U_VALUE)
        _uValueColor = TextToColor(innerSection.GetString(_NODE_COLOR))
        _uValueText = innerSection.GetString(_NODE_TEXT)

        innerSection = qcSection.GetSection(_NODE_RESIDUAL_LIMITS)
        _residualColor = TextToColor(innerSection.GetString(_NODE_COLOR))
        _residualText = innerSection.GetString(_NODE_TEXT)
        _residualLimitHigh = innerSection.GetDouble(_NODE_HIGH)
        _residualLimitLow = innerSection.GetDouble(_NODE_LOW)

        innerSection = qcSection.GetSection(_NODE_CURVATURE)
        _curvatureColor = TextToColor(innerSection.GetString(_NODE_COLOR))
        _curvatureText = innerSection.GetString(_NODE_TEXT)

        innerSection = qcSection.GetSection(_NODE_RI)
        _RIColor = TextToColor(innerSection.GetString(_NODE_COLOR))
        _RIText = innerSection.GetString(_NODE_TEXT)

    End Sub

    ''' <summary>
    ''' Enum.Parse throws for a name that is not a QCResultColor member, so stored color text must
    ''' match the enum names exactly.
    ''' </summary>
    Private Function TextToColor(ByVal text As String) As QCResultColor
        Return CType([Enum].Parse(GetType(QCResultColor), text), QCResultColor)
    End Function

    ''' <summary>
    ''' Copies through an in-memory XML round trip, so the copy holds only the persisted fields: it
    ''' has no fit, and its UValue is 0.
    ''' </summary>
    Public Function Clone() As QualityControl
        Dim qc As New QualityControl
        Dim section As XmlSection = CreateSection(New XmlDocument)
        SaveXML(section)
        qc.OpenFromXML(section)
        Return qc
    End Function

#End Region

#Region " Properties "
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
    ''' <summary>
    ''' NaN when a U-value direction failed; 0 on an instance built by Clone.
    ''' </summary>
    Public ReadOnly Property UValue() As Double
        Get
            Return _uValue
        End Get
    End Property
#End Region

End Class
