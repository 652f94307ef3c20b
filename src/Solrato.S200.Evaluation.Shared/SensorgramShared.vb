' Adjusts a sensorgram curve by optionally subtracting a blank curve, then shifting X so a chosen
' report point or injection event becomes the origin, and rescaling Y against one or two reference
' points. AdjustSensorgramCurve drives the chain. It first computes the curve's X offset with
' CalculateXOffset, then calls PerformBlankSubtraction, which takes either a named subtraction
' curve or a nearby blank cycle from the same file and aligns and subtracts it through
' AlignAndSubtract. It then applies one combined transform. Blank candidates are collected in the
' module-level _blankCyclesList, which is rebuilt on every automatic blank subtraction. A
' by-reference flag records whether blank subtraction already applied the X shift, so the shift is
' not applied twice.
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement

Public Module SensorgramShared

#Region " Private consts "
    ''' <summary>
    ''' Separates the file number from the cycle number in names such as "2-15", as read by
    ''' ParseCycleName.
    ''' </summary>
    Private Const SEPARATOR As String = "-"
#End Region

#Region " Private members "

    ''' <summary>
    ''' Shared by all calls in the module and cleared and refilled by UpdateBlanksCycleList at the
    ''' start of each automatic blank subtraction, so it holds only the blanks found for the most
    ''' recent call.
    ''' </summary>
    Private _blankCyclesList As New List(Of FileCycleKey)

#End Region

#Region " API "
    ''' <summary>
    ''' Wraps dataCurve in a new SensorgramCurveItem and runs the full adjustment on it; when the
    ''' adjustment returns Nothing the wrapper is disposed here, otherwise the caller receives it
    ''' and is responsible for disposing it.
    ''' </summary>
    Public Function AdjustSensorgramCurve(ByVal dataReader As DataReader, ByVal dataCurve As CurveItem, ByVal adjustmentSettings As IAdjustmentSettings) As SensorgramCurveItem
        Dim curve As New SensorgramCurveItem(dataCurve)
        Dim adjustedcurve = AdjustSensorgramCurve(dataReader, dataCurve, curve, adjustmentSettings)
        If adjustedcurve Is Nothing Then
            curve.Dispose()
        End If
        Return adjustedcurve
    End Function

    ''' <summary>
    ''' Order matters: the X offset comes first because blank alignment uses it, then blank
    ''' subtraction, then the Y references read from the already subtracted curve, then a single
    ''' Transform. Returns Nothing as soon as any named report point, injection or blank cannot be
    ''' found.
    ''' </summary>
    Public Function AdjustSensorgramCurve(ByVal dataReader As DataReader, ByVal dataCurve As CurveItem, ByVal curve As SensorgramCurveItem, ByVal adjustmentSettings As IAdjustmentSettings) As SensorgramCurveItem
        Dim T0Y As Double
        Dim T1Y As Double
        Dim xadjustmentperformed = False
        ' Stores the offset in curve.XOffset; this fails only when the configured X report point
        ' or injection name is not on the curve.
        If CalculateXOffset(adjustmentSettings, dataCurve, curve) = False Then
            adjustmentSettings = Nothing
            Return Nothing
        End If
        If adjustmentSettings.BlankSubtractionEnabled Then
            ' Can come back as Nothing, for example when no blank exists in the file or the blank
            ' lacks the X reference; the flag returns True when the curve was already shifted by
            ' its X offset during alignment.
            curve = PerformBlankSubtraction(dataReader, dataCurve, curve, adjustmentSettings, xadjustmentperformed)
            If curve Is Nothing Then
                Return Nothing
            End If
        End If

        Dim reportpoint As ReportPointItem
        Dim [injection] As InjectionItem

        ' T0Y is the first Y reference value; it stays 0 when YAdjustmentType is None.
        Select Case adjustmentSettings.YAdjustmentType
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                reportpoint = curve.Reportpoints.Item(adjustmentSettings.YReportPointName)
                If reportpoint Is Nothing Then
                    Return Nothing
                End If
                curve.GetPointFromX(curve.Reportpoints.Item(adjustmentSettings.YReportPointName).Time, 0, T0Y)
            Case SensorgramAdjustmentType.ZeroAtInjection
                [injection] = curve.Injections.Item(adjustmentSettings.YInjectionName)
                If [injection] Is Nothing Then
                    Return Nothing
                End If
                ' Unlike the X offset, these Y reference times are used without adding the curve's
                ' time-correction delta.
                Select Case adjustmentSettings.YInjectionEvent
                    Case InjectionEventType.AtStart
                        curve.InterpolateY([injection].StartTime, T0Y)
                    Case InjectionEventType.AtStop
                        curve.InterpolateY([injection].StopTime, T0Y)
                    Case InjectionEventType.AtDissociationEnd
                        curve.InterpolateY([injection].DissociationEndTime, T0Y)
                End Select
        End Select

        ' T1Y is the second Y reference and only takes effect when both Y adjustments are set.
        Select Case adjustmentSettings.Y2AdjustmentType
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                reportpoint = curve.Reportpoints.Item(adjustmentSettings.Y2ReportPointName)
                If reportpoint Is Nothing Then
                    Return Nothing
                End If
                curve.GetPointFromX(reportpoint.Time, 0, T1Y)
            Case SensorgramAdjustmentType.ZeroAtInjection
                [injection] = curve.Injections.Item(adjustmentSettings.Y2InjectionName)
                If [injection] Is Nothing Then
                    Return Nothing
                End If
                Select Case adjustmentSettings.Y2InjectionEvent
                    Case InjectionEventType.AtStart
                        curve.InterpolateY([injection].StartTime, T1Y)
                    Case InjectionEventType.AtStop
                        curve.InterpolateY([injection].StopTime, T1Y)
                    Case InjectionEventType.AtDissociationEnd
                        curve.InterpolateY([injection].DissociationEndTime, T1Y)
                End Select
        End Select

        ' Prevents a double shift: when blank subtraction already moved the curve by its X offset,
        ' only Y is transformed here. With XAdjustmentType None the offset is 0 in both cases.
        Dim xOffset = If(xadjustmentperformed, 0, curve.XOffset)
        ' Two-point scaling maps T0Y to 0 and T1Y to 100. Example: T0Y 20 and T1Y 70 give b = 2,
        ' so a point at Y 45 becomes 2*(45-20) = 50. Equal references give b = 0, which turns
        ' every Y into 0.
        If adjustmentSettings.Y2AdjustmentType <> SensorgramAdjustmentType.None And adjustmentSettings.YAdjustmentType <> SensorgramAdjustmentType.None Then
            Dim b As Double
            If (T0Y <> T1Y) Then
                b = 100 / (T1Y - T0Y)
            Else
                b = 0
            End If
            ' The Y change is passed as expression text; VB's Str always writes a period as
            ' decimal separator, so the text does not depend on the current culture.
            curve.Transform(-1 * xOffset, Str(b) & "*(Y-" & Str(T0Y) & ")")
        Else
            ' Reached when only one Y adjustment applies. If Y is None, only X is shifted and any
            ' Y2 setting is ignored. Otherwise T0Y is subtracted so the reference point reads 0.
            If adjustmentSettings.YAdjustmentType = SensorgramAdjustmentType.None Then
                curve.Transform(-1 * xOffset, 0)
            Else
                curve.Transform(-1 * xOffset, "Y-" & Str(T0Y))
            End If
        End If

        curve.IsAdjusted = True
        Return curve
    End Function

    ''' <summary>
    ''' Subtracts the curve named BlankSubCurveName from the cycle given in BlankSubCycleName as
    ''' "file-cycle", instead of searching for a blank cycle.
    ''' </summary>
    Private Function PerformBlankSubtractionUsingSpecificCurve(ByVal dataReader As DataReader, ByVal dataCurve As CurveItem, ByVal curve As SensorgramCurveItem, ByVal adjustmentSettings As IAdjustmentSettings, ByRef xAdjustmentPerformed As Boolean) As SensorgramCurveItem
        Dim blankSubCycleName As String = ""
        Dim blankSubFileIndex As String = ""
        ' Text before the first "-" lands in blankSubCycleName and text after it in
        ' blankSubFileIndex; the parses below use them as file index and cycle number. Example:
        ' "2-15" gives file 2 and cycle 15. Without a separator both stay empty and Nothing is
        ' returned.
        ParseCycleName(adjustmentSettings.BlankSubCycleName, blankSubCycleName, blankSubFileIndex)
        If (blankSubCycleName = "") Or (blankSubFileIndex = "") Then
            Return Nothing
        End If
        ' A non-numeric part throws here; the Try in PerformBlankSubtraction catches it and
        ' returns Nothing.
        Dim fileIndex As Integer = Integer.Parse(blankSubCycleName, System.Globalization.CultureInfo.InvariantCulture)
        Dim cycleNumber As Integer = Integer.Parse(blankSubFileIndex, System.Globalization.CultureInfo.InvariantCulture)

        Dim substractCycleCurve = dataReader.GetCurve(fileIndex, cycleNumber, adjustmentSettings.BlankSubCurveName)

        If substractCycleCurve Is Nothing Then
            Return Nothing
        End If
        ' The subtraction curve is disposed when the block ends, including on the early Return.
        Using subcurve As New SensorgramCurveItem(substractCycleCurve)
            ' Each curve is shifted to its own reference zero before subtracting so their
            ' reference events line up; curve uses the offset AdjustSensorgramCurve computed
            ' earlier.
            If adjustmentSettings.XAdjustmentType <> SensorgramAdjustmentType.None Then
                curve.Transform(-1 * curve.XOffset, 0)
                If (Not CalculateXOffset(adjustmentSettings, substractCycleCurve, subcurve)) Then
                    Return Nothing
                End If
                subcurve.Transform(-1 * subcurve.XOffset, 0)
                xAdjustmentPerformed = True
            End If
            curve.Subtract(subcurve)
        End Using
        Return curve
    End Function

    ''' <summary>
    ''' Returns the modified curve, or Nothing on any failure or exception. In automatic mode only
    ''' cycles of the Concentration type are processed; other cycles also get Nothing.
    ''' </summary>
    Public Function PerformBlankSubtraction(ByVal dataReader As DataReader, ByVal dataCurve As CurveItem, ByVal curve As SensorgramCurveItem, ByVal adjustmentSettings As IAdjustmentSettings, ByRef xAdjustmentPerformed As Boolean) As SensorgramCurveItem
        Try
            ' Reset first so an early return never reports a shift that was not made.
            xAdjustmentPerformed = False
            If adjustmentSettings.BlankSubtractionType = BlankSubtractionType.UseSubtractionCurve Then
                Return PerformBlankSubtractionUsingSpecificCurve(dataReader, dataCurve, curve, adjustmentSettings, xAdjustmentPerformed)
            End If

            If dataCurve.Cycle.CycleASP = CycleASP.Concentration Then
                Dim currentFileIndex = dataCurve.Cycle.FileNumber
                Dim currentCycleNumber = dataCurve.Cycle.CycleNumber
                ' The list is rebuilt for the whole reader and then narrowed to blanks from the
                ' current cycle's file.
                UpdateBlanksCycleList(dataReader, adjustmentSettings)
                Dim relevantBlankCycle = From p In _blankCyclesList
                                        Where p.Filenumber = currentFileIndex
                                        Select p
                Dim relevantBlankCycleList As List(Of FileCycleKey)
                relevantBlankCycleList = relevantBlankCycle.ToList
                If relevantBlankCycleList.Count <= 0 Then
                    Return Nothing
                End If

                ' -1 marks that no blank exists on that side of the current cycle.
                Dim nearestPrecedingBlankCycleNumber = -1
                Dim nearestFollowingBlankCycleNumber = -1
                Dim nearestBlankCycleNumber = -1
                ' The list is non-empty here, so Min and Max always have values.
                Dim minimumBlankNumber = relevantBlankCycleList.Min(Function(fileCycle) fileCycle.CycleNumber)
                Dim maximumBlankNumber = relevantBlankCycleList.Max(Function(fileCycle) fileCycle.CycleNumber)

                ' Takes the highest blank cycle not after the current one, falling back to the
                ' first following blank when all blanks come later. Example: blanks 3 and 10 with
                ' current cycle 7 give 3, and current cycle 2 gives 3.
                If adjustmentSettings.BlankSubtractionMode = BlankSubtractionMode.PrecedingBlank Then
                    If currentCycleNumber >= minimumBlankNumber Then
                        nearestBlankCycleNumber = (From fileCycle In relevantBlankCycleList
                        Where fileCycle.CycleNumber <= currentCycleNumber
                        Select fileCycle.CycleNumber).Max
                    Else
                        nearestBlankCycleNumber = (From fileCycle In relevantBlankCycleList
                        Where fileCycle.CycleNumber >= currentCycleNumber
                        Select fileCycle.CycleNumber).Min
                    End If
                ElseIf adjustmentSettings.BlankSubtractionMode = BlankSubtractionMode.FollowingBlank Then
                    ' Mirror of the preceding rule: the lowest blank not before the current cycle,
                    ' else the last earlier blank. Example: blanks 3 and 10 with current cycle 12
                    ' give 10.
                    If currentCycleNumber <= maximumBlankNumber Then
                        nearestBlankCycleNumber = (From fileCycle In relevantBlankCycleList
                                       Where fileCycle.CycleNumber >= currentCycleNumber
                                       Select fileCycle.CycleNumber).Min
                    Else
                        nearestBlankCycleNumber = (From fileCycle In relevantBlankCycleList
                        Where fileCycle.CycleNumber <= currentCycleNumber
                        Select fileCycle.CycleNumber).Max
                    End If
                Else
                    ' Nearest and averaged modes look at both sides; a side stays -1 when no blank
                    ' exists there.
                    If currentCycleNumber >= minimumBlankNumber Then
                        nearestPrecedingBlankCycleNumber = (From fileCycle In relevantBlankCycleList
                       Where fileCycle.CycleNumber <= currentCycleNumber
                       Select fileCycle.CycleNumber).Max
                    End If
                    If currentCycleNumber <= maximumBlankNumber Then
                        nearestFollowingBlankCycleNumber = (From fileCycle In relevantBlankCycleList
                     Where fileCycle.CycleNumber >= currentCycleNumber
                     Select fileCycle.CycleNumber).Min
                    End If
                    If adjustmentSettings.BlankSubtractionMode = BlankSubtractionMode.NearestBlank Then
                        If nearestPrecedingBlankCycleNumber > -1 AndAlso nearestFollowingBlankCycleNumber > -1 Then
                            ' Ties go to the preceding blank. Current cycle 7 with blanks 5 and 9
                            ' picks 5, while blanks 4 and 9 pick 9.
                            If currentCycleNumber - nearestPrecedingBlankCycleNumber <= nearestFollowingBlankCycleNumber - currentCycleNumber Then
                                nearestBlankCycleNumber = nearestPrecedingBlankCycleNumber
                            Else
                                nearestBlankCycleNumber = nearestFollowingBlankCycleNumber
                            End If
                        ElseIf nearestPrecedingBlankCycleNumber > -1 Then
                            nearestBlankCycleNumber = nearestPrecedingBlankCycleNumber
                        ElseIf nearestFollowingBlankCycleNumber > -1 Then
                            nearestBlankCycleNumber = nearestFollowingBlankCycleNumber
                        Else
                            Return Nothing
                        End If
                    ElseIf adjustmentSettings.BlankSubtractionMode = BlankSubtractionMode.AverageNearestBlanks Then
                        ' Receives the CurveItem whose report points and injections provide the X
                        ' reference for the averaged blank.
                        Dim nearestBlankCurveItem As CurveItem = Nothing
                        Dim averagedblank = GetAverageNearestBlanks(dataReader, adjustmentSettings, nearestPrecedingBlankCycleNumber, nearestFollowingBlankCycleNumber, currentFileIndex, nearestBlankCurveItem, dataCurve.Name)
                        If averagedblank Is Nothing Then
                            Return Nothing
                        Else
                            ' When the blank's X reference is missing, AlignAndSubtract sets curve
                            ' to Nothing through ByRef, so Nothing is returned.
                            xAdjustmentPerformed = AlignAndSubtract(curve, nearestBlankCurveItem, averagedblank, adjustmentSettings)
                            averagedblank.Dispose()
                            Return curve
                        End If
                    End If
                End If

                If adjustmentSettings.BlankSubtractionMode <> BlankSubtractionMode.AverageNearestBlanks Then
                    ' Loads the blank by the same curve name as the data curve, from the same
                    ' file.
                    Dim nearestBlankCurve = dataReader.GetCurve(currentFileIndex, nearestBlankCycleNumber, dataCurve.Name)
                    If nearestBlankCurve Is Nothing Then
                        Return Nothing
                    End If
                    Dim sensorgramNearestBlankCurve As New SensorgramCurveItem(nearestBlankCurve)

                    xAdjustmentPerformed = AlignAndSubtract(curve, nearestBlankCurve, sensorgramNearestBlankCurve, adjustmentSettings)
                    ' The subtraction has already been applied to curve, so the blank wrapper is
                    ' no longer needed.
                    sensorgramNearestBlankCurve.Dispose()
                    Return curve
                End If
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

#End Region

#Region "Public shared functions"

    ''' <summary>
    ''' Returns the concentration of the first Sample injection that has a non-empty concentration
    ''' keyword, or -1 when none does.
    ''' </summary>
    Public Function GetFirstConcentration(ByVal cycle As CycleItem, ByVal curve As CurveItem) As Double
        For Each injection As InjectionItem In cycle.Injections
            If injection.Type = InjectionType.Sample Then
                Dim num As Integer = 0
                Dim name As String = injection.Name
                ' Example: "Analyte #2" gives num 2 and name "Analyte", and the numbered keyword
                ' is then tried as CONC, CONC1 and CONC2 in that order. A name without such a
                ' suffix uses the plain concentration keyword.
                If System.Text.RegularExpressions.Regex.IsMatch(name, " #\d") Then
                    num = Int32.Parse(name.Substring(name.LastIndexOf("#") + 1))
                    name = System.Text.RegularExpressions.Regex.Replace(name, " #\d+", "")
                End If
                Dim keyword As KeywordItem
                If num = 0 Then
                    keyword = curve.GetKeyword(KeywordType.Concentration, name)
                Else
                    keyword = curve.GetKeyword(name, "CONC", num)
                    If keyword Is Nothing Then
                        keyword = curve.GetKeyword(name, "CONC1", num)
                    End If
                    If keyword Is Nothing Then
                        keyword = curve.GetKeyword(name, "CONC2", num)
                    End If
                End If
                If Not keyword Is Nothing Then
                    If keyword.Value.Trim().Length > 0 Then
                        Dim concentration As Double
                        ' When the value cannot be parsed, TryParse leaves concentration at 0 and
                        ' that 0 is returned.
                        Double.TryParse(keyword.Value, System.Globalization.NumberStyles.[Float], System.Globalization.NumberFormatInfo.InvariantInfo, concentration)
                        Return concentration
                    End If
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Fills the list of all the blanks which are included into the analysis
    ''' </summary>
    Private Sub UpdateBlanksCycleList(ByVal dataReader As DataReader, ByVal adjustmentSettings As IAdjustmentSettings)
        ' With SubtractOnSample, blanks are included Blank-type cycles whose sample name keyword
        ' on AnyCurve equals BlankSample. Otherwise they are included Concentration cycles whose
        ' first concentration is exactly 0, so a zero-concentration cycle being adjusted is itself
        ' in the list and is picked with distance 0.
        _blankCyclesList.Clear()
        For Each cycle As CycleItem In dataReader.Cycles
            Dim blankConcentration As Double
            If adjustmentSettings.BlankType = BlankType.SubtractOnSample Then
                Dim firstCurveBlankSampleNameKeyword As KeywordItem
                Dim blankSampleName = ""
                ' A missing keyword leaves the name empty, which matches only an empty
                ' BlankSample.
                firstCurveBlankSampleNameKeyword = cycle.Curves.AnyCurve.GetKeyword(KeywordType.SampleName)
                If Not (firstCurveBlankSampleNameKeyword Is Nothing) Then
                    blankSampleName = firstCurveBlankSampleNameKeyword.Value
                End If
                If (cycle.IsIncluded = True) AndAlso cycle.CycleASP = Solrato.Data.EvaluationDataManagement.CycleASP.Blank AndAlso blankSampleName = adjustmentSettings.BlankSample Then
                    _blankCyclesList.Add(New FileCycleKey(cycle.FileNumber, cycle.CycleNumber))
                End If
            Else
                blankConcentration = GetFirstConcentration(cycle, cycle.Curves.AnyCurve)
                If (cycle.IsIncluded AndAlso cycle.CycleASP = CycleASP.Concentration AndAlso blankConcentration = 0) Then
                    _blankCyclesList.Add(New FileCycleKey(cycle.FileNumber, cycle.CycleNumber))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' When X adjustment is on, both curves are shifted to their own reference zero before
    ''' subtraction, and True tells the caller to skip the final X shift. If the blank lacks the X
    ''' reference, curve is set to Nothing through ByRef and False is returned without subtracting.
    ''' </summary>
    Private Function AlignAndSubtract(ByRef curve As SensorgramCurveItem, ByVal blankCurveItem As CurveItem, ByVal blankCurve As SensorgramCurveItem, ByVal adjustmentSettings As IAdjustmentSettings) As Boolean
        Dim xadjustmentperformed = False
        If adjustmentSettings.XAdjustmentType <> SensorgramAdjustmentType.None Then
            curve.Transform(-1 * curve.XOffset, 0)
            If (Not CalculateXOffset(adjustmentSettings, blankCurveItem, blankCurve)) Then
                curve = Nothing
                Return False
            End If
            blankCurve.Transform(-1 * blankCurve.XOffset, 0)
            xadjustmentperformed = True
        End If
        curve.Subtract(blankCurve)
        Return xadjustmentperformed
    End Function

    ''' <summary>
    ''' Loads the blank on each side, skipping a side passed as -1. With both present, the following
    ''' blank is averaged into the preceding blank's object and the preceding CurveItem is returned
    ''' through curve. With one side, that blank alone is returned. The caller disposes the returned
    ''' curve.
    ''' </summary>
    Private Function GetAverageNearestBlanks(ByVal dataReader As DataReader, ByVal adjustmentSettings As IAdjustmentSettings, ByVal nearestPrecedingBlank As Integer, ByVal nearestFollowingBlank As Integer, ByVal fileNumber As Integer, ByRef curve As CurveItem, ByVal curveTypeName As String) As SensorgramCurveItem
        Dim nearestPrecedingBlankCurveItem As CurveItem = Nothing
        Dim nearestFollowingBlankCurveItem As CurveItem = Nothing
        Dim nearestPrecedingBlankCurve As SensorgramCurveItem = Nothing
        Dim nearestFollowingBlankCurve As SensorgramCurveItem = Nothing
        If nearestPrecedingBlank > -1 Then
            nearestPrecedingBlankCurveItem = dataReader.GetCurve(fileNumber, nearestPrecedingBlank, curveTypeName)
            nearestPrecedingBlankCurve = New SensorgramCurveItem(nearestPrecedingBlankCurveItem)
        End If
        If nearestFollowingBlank > -1 Then
            nearestFollowingBlankCurveItem = dataReader.GetCurve(fileNumber, nearestFollowingBlank, curveTypeName)
            nearestFollowingBlankCurve = New SensorgramCurveItem(nearestFollowingBlankCurveItem)
        End If
        If Not nearestPrecedingBlankCurveItem Is Nothing AndAlso Not nearestFollowingBlankCurveItem Is Nothing Then
            If adjustmentSettings.XAdjustmentType <> SensorgramAdjustmentType.None Then
                ' OrElse skips the second offset once the first fails, and both wrappers are
                ' disposed before returning.
                If CalculateXOffset(adjustmentSettings, nearestPrecedingBlankCurveItem, nearestPrecedingBlankCurve) = False OrElse CalculateXOffset(adjustmentSettings, nearestFollowingBlankCurveItem, nearestFollowingBlankCurve) = False Then
                    nearestPrecedingBlankCurve.Dispose()
                    nearestFollowingBlankCurve.Dispose()
                    Return Nothing
                End If
                ' The following blank is moved onto the preceding blank's time frame; the
                ' averaged blank is shifted once by the preceding offset in AlignAndSubtract.
                nearestFollowingBlankCurve.Transform(-1 * (nearestFollowingBlankCurve.XOffset - nearestPrecedingBlankCurve.XOffset), 0)
            End If
            nearestPrecedingBlankCurve.Average(nearestFollowingBlankCurve)
            nearestFollowingBlankCurve.Dispose()
            curve = nearestPrecedingBlankCurveItem
            Return nearestPrecedingBlankCurve
        ElseIf Not nearestPrecedingBlankCurveItem Is Nothing Then
            curve = nearestPrecedingBlankCurveItem
            Return nearestPrecedingBlankCurve
        ElseIf Not nearestFollowingBlankCurveItem Is Nothing Then
            curve = nearestFollowingBlankCurveItem
            Return nearestFollowingBlankCurve
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns False only when the named report point or injection is not on curve, and then leaves
    ''' XOffset unchanged. Injection event times are increased by dataCurve's time-correction delta
    ''' at that time, converted to Single. Example: a start time of 120 with a delta of 0.5 gives an
    ''' offset of 120.5.
    ''' </summary>
    Private Function CalculateXOffset(ByVal adjustmentSettings As IAdjustmentSettings, ByVal dataCurve As CurveItem, ByVal curve As SensorgramCurveItem) As Boolean
        Dim reportpoint As ReportPointItem
        Dim [injection] As InjectionItem
        Select Case adjustmentSettings.XAdjustmentType
            Case SensorgramAdjustmentType.None
                curve.XOffset = 0
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                reportpoint = curve.Reportpoints.Item(adjustmentSettings.XReportPointName)
                If reportpoint Is Nothing Then
                    Return False
                End If
                curve.XOffset = reportpoint.Time
            Case SensorgramAdjustmentType.ZeroAtInjection
                [injection] = curve.Injections.Item(adjustmentSettings.XInjectionName)
                If [injection] Is Nothing Then
                    Return False
                End If
                Select Case adjustmentSettings.XInjectionEvent
                    Case InjectionEventType.AtStart
                        curve.XOffset = [injection].StartTime + CSng(dataCurve.TimeCorrectionDeltaTime([injection].StartTime))
                    Case InjectionEventType.AtStop
                        curve.XOffset = [injection].StopTime + CSng(dataCurve.TimeCorrectionDeltaTime([injection].StopTime))
                    Case InjectionEventType.AtDissociationEnd
                        curve.XOffset = [injection].DissociationEndTime + CSng(dataCurve.TimeCorrectionDeltaTime([injection].DissociationEndTime))
                End Select
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Splits at the first SEPARATOR: "2-15" gives "2" and "15", and "1-2-3" gives "1" and "2-3".
    ''' Without a separator both ByRef arguments keep the values the caller passed in.
    ''' </summary>
    Public Sub ParseCycleName(ByVal cycleName As String, ByRef fileIndex As String, ByRef cycleNumber As String)
        If (cycleName.IndexOf(SEPARATOR) >= 0) Then 'parse filenumber & cycle number from cyclename.
            fileIndex = cycleName.Substring(0, cycleName.IndexOf(SEPARATOR, StringComparison.Ordinal))
            cycleNumber = cycleName.Substring(cycleName.IndexOf(SEPARATOR, StringComparison.Ordinal) + 1)
        End If
    End Sub

#End Region

End Module
