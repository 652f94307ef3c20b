Imports AxBchartLib
Imports BchartLib
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.XmlManagement


''' <summary>
''' Everything the solvent correction keeps for one reference curve name: a CommonCycleItem for
''' each solvent correction cycle, and the report point range, the span of the reference's
''' relative responses during the injections to correct in the cycles to correct.
''' </summary>
Friend Class CommonReferenceItem

    Private _curveName As String
    Private _solventCorrection As SolventCorrection
    Private _color As Color
    Private _cycles As New ArrayList ' of type CommonCycleItem
    Private _reportPointRangeValid As Boolean
    Private _reportPointRangeMin As Double
    Private _reportPointRangeMax As Double


    Friend Sub New(ByVal curveName As String, ByVal solventCorrectionInstance As SolventCorrection, ByVal curveColor As Color)
        _curveName = curveName
        _solventCorrection = solventCorrectionInstance
        _color = curveColor
        CalculateReportPointRange()
    End Sub


    Friend ReadOnly Property CurveName() As String
        Get
            Return _curveName
        End Get
    End Property


    Friend ReadOnly Property ReportPointRangeValid() As Boolean
        Get
            Return _reportPointRangeValid
        End Get
    End Property


    Friend Sub AddReferenceCurve(ByVal referenceCurve As CurveItem, ByVal curveColor As Color)
        _cycles.Add(New CommonCycleItem(Me, referenceCurve, curveColor))
    End Sub


    ''' <summary>
    ''' Adds the curve to the CommonCycleItem of its own cycle; a curve whose cycle has no
    ''' reference curve here is left out.
    ''' </summary>
    Friend Sub AddReferenceSubtractedCurve(ByVal referenceSubtractedCurve As CurveItem, ByVal includedMarkerStyle As psMarkerStyle, ByVal excludedMarkerStyle As psMarkerStyle)
        Dim commonCycle As CommonCycleItem = GetCommonCycle(referenceSubtractedCurve.Cycle.FileNumber, referenceSubtractedCurve.Cycle.CycleNumber)
        If commonCycle IsNot Nothing Then commonCycle.AddReferenceSubtractedCurve(referenceSubtractedCurve, includedMarkerStyle, excludedMarkerStyle)
    End Sub


    Friend Function TotalNumberOfIncludedCurves(ByVal curveName As String) As Integer
        Dim count As Integer = 0
        For Each commonCycle As CommonCycleItem In _cycles
            count += commonCycle.NumberOfIncludedCurves(curveName)
        Next
        Return count
    End Function


    Friend Function GetSolventCorrectionCurve(ByVal curveId As Integer) As SolventCorrectionCurveItem
        Dim curve As SolventCorrectionCurveItem
        For Each commonCycle As CommonCycleItem In _cycles
            curve = commonCycle.GetSolventCorrectionCurve(curveId)
            If curve IsNot Nothing Then Return curve
        Next
        Return Nothing
    End Function


    Friend Function SolventCorrectionCurves() As ArrayList
        Dim curves As New ArrayList ' of type SolventCorrectionCurveItem
        For Each commonCycle As CommonCycleItem In _cycles
            curves.AddRange(commonCycle.SolventCorrectionCurves)
        Next
        Return curves
    End Function


    ''' <summary>
    ''' The included curve of that name from the solvent correction cycle nearest to the given
    ''' cycle: cycles of the same file first, then the smallest cycle distance, then the earlier
    ''' cycle. Nothing when no included curve of that name exists.
    ''' </summary>
    Friend Function GetClosestSolventCorrectionCurve(ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal curveName As String) As SolventCorrectionCurveItem
        Dim closest As SolventCorrectionCurveItem = Nothing
        Dim closestDistance As Long = Long.MaxValue
        Dim distance As Long
        For Each curve As SolventCorrectionCurveItem In SolventCorrectionCurves()
            If curve.CurveName = curveName And curve.Included Then
                distance = System.Math.Abs(CLng(curve.CycleNumber) - cycleNumber)
                If curve.FileIndex <> fileIndex Then distance += Integer.MaxValue
                If distance < closestDistance Or (distance = closestDistance AndAlso curve.CycleNumber < closest.CycleNumber) Then
                    closest = curve
                    closestDistance = distance
                End If
            End If
        Next
        Return closest
    End Function


    ''' <summary>
    ''' Two vertical cursors at the ends of the report point range; the cursor mapping gives
    ''' each cursor id its tooltip text.
    ''' </summary>
    Friend Sub DrawReportPointRange(ByVal chart As AxBchart, ByVal chartCursorMapping As Hashtable)
        If Not _reportPointRangeValid Then Exit Sub
        Dim color As Integer = RGB(_color.R, _color.G, _color.B)
        Dim cursorId As Integer
        cursorId = BChart5.cCursorCreate(chart.lChart, BChart5.BCCT_VERT, color)
        BChart5.cCursorMove(chart.lChart, cursorId, _reportPointRangeMin, 0)
        chartCursorMapping(cursorId) = "Report point range " & _curveName & " (min)"
        cursorId = BChart5.cCursorCreate(chart.lChart, BChart5.BCCT_VERT, color)
        BChart5.cCursorMove(chart.lChart, cursorId, _reportPointRangeMax, 0)
        chartCursorMapping(cursorId) = "Report point range " & _curveName & " (max)"
    End Sub


    Friend Function SaveAsXML() As XmlSection
        Dim section As New XmlSection("<" & SECTION_REFERENCE & "></" & SECTION_REFERENCE & ">")
        section.AddAttribute(ATTRIBUTE_CURVE_NAME, _curveName)
        section.AddChildNode(NODE_REPORT_POINT_RANGE_VALID, _reportPointRangeValid)
        section.AddChildNode(NODE_REPORT_POINT_RANGE_MIN, _reportPointRangeMin)
        section.AddChildNode(NODE_REPORT_POINT_RANGE_MAX, _reportPointRangeMax)
        Dim cyclesSection As New XmlSection("<" & SECTION_CYCLES & "></" & SECTION_CYCLES & ">")
        For Each commonCycle As CommonCycleItem In _cycles
            cyclesSection.AddChildSection(commonCycle.SaveAsXML())
        Next
        section.AddChildSection(cyclesSection)
        Return section
    End Function


    ''' <summary>
    ''' Restores the curves' and points' inclusion. An opened evaluation also takes its saved
    ''' report point range; an edit keeps the one calculated from the data.
    ''' </summary>
    Friend Sub LoadFromXML(ByVal section As XmlSection, ByVal mode As RestoreSettings)
        If mode = RestoreSettings.Open Then
            _reportPointRangeValid = section.GetBoolean(NODE_REPORT_POINT_RANGE_VALID)
            _reportPointRangeMin = section.GetDouble(NODE_REPORT_POINT_RANGE_MIN)
            _reportPointRangeMax = section.GetDouble(NODE_REPORT_POINT_RANGE_MAX)
        End If
        Dim cycleName As String
        For Each cycleNode As System.Xml.XmlNode In section.GetSection(SECTION_CYCLES).GetChildNodes
            cycleName = cycleNode.Attributes(ATTRIBUTE_CYCLE_NAME).Value
            For Each commonCycle As CommonCycleItem In _cycles
                If commonCycle.CycleName = cycleName Then commonCycle.LoadFromXML(New XmlSection(cycleNode))
            Next
        Next
    End Sub


    Private Function GetCommonCycle(ByVal fileIndex As Integer, ByVal cycleNumber As Integer) As CommonCycleItem
        For Each commonCycle As CommonCycleItem In _cycles
            If commonCycle.FileIndex = fileIndex And commonCycle.CycleNumber = cycleNumber Then Return commonCycle
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Non-baseline report points with a valid relative response whose time lies within an
    ''' injection to correct, on this reference curve in the included cycles to correct.
    ''' </summary>
    Private Sub CalculateReportPointRange()
        Dim selection As DataSelection = _solventCorrection.GetCyclesToCorrectSelection()
        selection.AddCurveType(CurveType.Reference)
        _reportPointRangeValid = False
        _reportPointRangeMin = Double.MaxValue
        _reportPointRangeMax = Double.MinValue
        For Each curve As CurveItem In _solventCorrection.DataReader.GetCurves(selection)
            If curve.Name = _curveName And curve.Cycle.IsIncluded Then
                For Each injection As InjectionItem In _solventCorrection.GetInjectionsToCorrect(curve)
                    For Each rp As ReportPointItem In curve.ReportPoints
                        If Not rp.IsBaseline AndAlso rp.IsValid AndAlso rp.IsRelativeResponseValid AndAlso rp.Time >= injection.StartTime AndAlso rp.Time <= injection.StopTime Then
                            If rp.RelativeResponse < _reportPointRangeMin Then _reportPointRangeMin = rp.RelativeResponse
                            If rp.RelativeResponse > _reportPointRangeMax Then _reportPointRangeMax = rp.RelativeResponse
                            _reportPointRangeValid = True
                        End If
                    Next
                Next
            End If
        Next
        If Not _reportPointRangeValid Then
            _reportPointRangeMin = 0
            _reportPointRangeMax = 0
        End If
    End Sub

End Class
