' Groups calibration, sample and control-sample cycles into curves keyed by integer group id, fits
' each calibration curve and turns every cycle's response back into a concentration, either on its
' own curve or on the calibration curve nearest in cycle order. AddCalibrationData builds the
' Hashtables that CalculateCalibrationCurves and CalculateConcentrations walk with keys 1 to
' Count. CalculateCalibrationCurves must run before CalculateConcentrations, because the fitted
' expression and the stored MinValue and MaxValue of each curve bound the inverse estimate. The
' remaining members check whether a point or curve may be excluded, show fit parameters, and
' refresh the result form and the control-sample chart.
#Region " Imports "

Imports System.Drawing
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Math
Imports Solrato.Math.Expression
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.[Shared]
Imports Solrato.X100.SharedModules
Imports Solrato.ExceptionManagement
#End Region

Partial Public Class ConcentrationAnalysis
    Inherits EvaluationItemBase

#Region " Class member variables "


    'Introduced for Doing active analysis (Project explorer)
#End Region

#Region " Constants "

#End Region

    ''' <summary>
    ''' Adds one item to the curve for groupId, or starts a new curve when that id is not yet in
    ''' theCollection. The ByVal theCalibrationItemCollection argument only serves as a local here.
    ''' groupId is ByRef, so a change made by TestCalibrationCurve reaches the caller.
    ''' </summary>
    Private Sub AddCalibrationData(ByVal key As String, ByVal theCollection As Hashtable, ByVal theCalibrationItem As CalibrationItem, ByVal theCalibrationItemCollection As CalibrationCurveItem, ByVal theCycleType As CycleASP, ByVal theCalibrationData As CalibrationData, ByRef failedToFit As Boolean, ByRef groupId As Integer, _
                      Optional ByVal tempGroupId As Integer = 0)
        Try
            theCalibrationItem.ToolTipText = "#" & theCalibrationItem.FileNumber & "-" & theCalibrationItem.CycleNumber & " Calibration curve: " & groupId
            ' An existing group only gets the item appended. Only the first item of a new group
            ' triggers the check and the registration in CalibrationData.
            If theCollection.ContainsKey(groupId) Then
                DirectCast(theCollection(groupId), CalibrationCurveItem).AddCalibrationItem(key, theCalibrationItem)
            Else
                ' Before opening a new group, the previous one is checked. If it is dropped,
                ' groupId falls back to tempGroupId, so the new curve takes over the removed
                ' curve's id.
                TestCalibrationCurve(theCollection, theCycleType, groupId, tempGroupId, failedToFit)
                ' The tooltip is written again because groupId may have changed in the call above.
                theCalibrationItem.ToolTipText = "#" & theCalibrationItem.FileNumber & "-" & theCalibrationItem.CycleNumber & " Calibration curve: " & groupId
                theCalibrationItemCollection = New CalibrationCurveItem(theCycleType, True)
                theCalibrationItemCollection.AddCalibrationItem(key, theCalibrationItem)
                ' Each cycle type registers the new curve in its own collection of
                ' theCalibrationData. Any other type leaves the curve unregistered.
                Select Case theCycleType
                    Case CycleASP.Sample
                        theCalibrationData.AddSampleCollection(groupId, theCalibrationItemCollection)
                    Case CycleASP.ControlSample
                        theCalibrationData.AddControlSampleCollection(groupId, theCalibrationItemCollection)
                    Case CycleASP.Calibration
                        theCalibrationData.AddCalibrationCurve(groupId, theCalibrationItemCollection)
                End Select
            End If
        Catch ex As Exception
            ' Errors are shown in a dialog and not rethrown, so the caller carries on.
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Drops the previous calibration curve (key tempGroupId) when it cannot give a usable fit.
    ''' That happens when it holds fewer than two items, or exactly two items with the same
    ''' SampleConcentration. For example, items at 5 and 5 are a duplicate, so the curve is removed,
    ''' groupId is set to tempGroupId and anycurvefailedToFit is set.
    ''' </summary>
    Private Sub TestCalibrationCurve(ByVal theCollection As Hashtable, ByVal theCycleType As CycleASP, ByRef groupId As Integer, ByVal tempGroupId As Integer, ByRef anycurvefailedToFit As Boolean)
        Dim dropPreviousCurve As Boolean = False
        Dim list As New ArrayList()
        ' Hashtable.Item returns Nothing for a missing key, so previousCurve is Nothing when
        ' tempGroupId has no entry.
        Dim previousCurve As CalibrationCurveItem = theCollection.Item(tempGroupId)
        ' Test here if the replicates are not injected.
        ' Only check this for the bulk buffer.
        If theCycleType = CycleASP.Calibration Then
            If theCollection.Count > 0 AndAlso previousCurve.CalibrationItemSet.Count = 2 Then
                For Each calibItem As CalibrationItem In previousCurve.CalibrationItemSet.Items
                    ' The list of seen concentrations detects a repeated value among the two
                    ' items.
                    If list.Contains(calibItem.SampleConcentration) Then
                        dropPreviousCurve = True
                    Else
                        list.Add(calibItem.SampleConcentration)
                    End If
                Next
            ElseIf theCollection.Count > 0 AndAlso previousCurve.CalibrationItemSet.Count < 2 Then
                dropPreviousCurve = True
            End If
        End If
        If dropPreviousCurve = True Then
            ' Removing the entry frees the id. The reset groupId then lets the next curve reuse
            ' it, so keys stay contiguous for the 1-to-Count loops.
            theCollection.Remove(tempGroupId)
            groupId = tempGroupId
            anycurvefailedToFit = True
        End If
    End Sub
    ''' <summary>
    ''' Fits every calibration curve in CalibrationGroupCollection. Only included items are used as
    ''' points (x = SampleConcentration, y = response). The x range of those points is stored on the
    ''' curve for CalculateConcentrations.
    ''' </summary>
    Private Sub CalculateCalibrationCurves(ByVal theCalibrationData As CalibrationData)
        Dim theConcentration As Double
        Dim theCollection As Hashtable = theCalibrationData.CalibrationGroupCollection
        Dim calibrationCurve As CalibrationCurveItem
        Dim theMinValue As Double = Double.MaxValue
        Dim theMaxValue As Double = Double.MinValue
        Dim index As Integer = 0
        Dim minXValue, maxXValue As Double
        ' Both arrays start with one zero element. A curve with no included items is therefore
        ' fitted on the single point (0, 0) and gets a range of 0 to 0.
        Dim xValues() As Double = New Double(0) {}
        Dim yValues() As Double = New Double(0) {}

        If theCollection.Count > 0 Then
            ' Keys are read as the integers 1 to Count, so group ids must be contiguous from 1.
            For curveId As Integer = 1 To theCollection.Count
                calibrationCurve = DirectCast(theCollection(curveId), CalibrationCurveItem)
                index = 0
                For Each theCalibrationItem As CalibrationItem In calibrationCurve.CalibrationItemSet
                    ' The response is RelativeResponse when non-zero, otherwise Slope, otherwise
                    ' 0. CalculateConcentrations applies the same choice, so fit and inversion use
                    ' the same measure.
                    If theCalibrationItem.RelativeResponse <> 0 Then
                        theConcentration = theCalibrationItem.RelativeResponse
                    ElseIf theCalibrationItem.Slope <> 0 Then
                        theConcentration = theCalibrationItem.Slope
                    Else
                        theConcentration = 0
                    End If

                    If theCalibrationItem.Included Then
                        theMinValue = System.Math.Min(theMinValue, theCalibrationItem.SampleConcentration)
                        theMaxValue = System.Math.Max(theMaxValue, theCalibrationItem.SampleConcentration)
                        ' ReDim Preserve grows both arrays one slot per included item. index
                        ' counts only included items, so excluded items leave no gaps.
                        ReDim Preserve xValues(index)
                        ReDim Preserve yValues(index)
                        xValues(index) = theCalibrationItem.SampleConcentration
                        yValues(index) = theConcentration
                        index += 1
                    End If

                Next
                'Fit the calibration curves here.
                calibrationCurve.Fit(xValues, yValues, theCalibrationData.FittingFunction)
                minXValue = 0.0
                maxXValue = 0.0
                'determines the min and max sample concentration of the calibration curve
                GetMinAndMaxX(xValues, minXValue, maxXValue)
                ' The arrays are reset so that a later curve with no included items does not keep
                ' the points of this one.
                xValues = New Double(0) {}
                yValues = New Double(0) {}
                'We need to store the min and Max value specially for linear fitting. When we calculate the conc using the calibration curve...we need these values.
                'we should not use the min and max values of the calibration items as they are not based on the same basis.
                calibrationCurve.MinValue = minXValue
                calibrationCurve.MaxValue = maxXValue
            Next

        End If
    End Sub
    ''' <summary>
    ''' Scans the array once for its smallest value and once for its largest. An empty array yields
    ''' 0 for both. The arrays are passed ByRef but are only read.
    ''' </summary>
    Private Sub GetMinAndMaxX(ByRef xValues() As Double, ByRef minXValue As Double, ByRef maxXValue As Double)
        If xValues.Length > 0 Then
            minXValue = xValues(0)
            For counter As Integer = 1 To xValues.Length - 1
                If xValues(counter) < minXValue Then
                    minXValue = xValues(counter)
                End If
            Next
        Else
            minXValue = 0.0
        End If

        If xValues.Length > 0 Then
            maxXValue = xValues(0)
            For counter As Integer = 1 To xValues.Length - 1
                If xValues(counter) > maxXValue Then
                    maxXValue = xValues(counter)
                End If
            Next
        Else
            maxXValue = 0.0
        End If
    End Sub
    ''' <summary>
    ''' Computes CalculatedConcentration for every item of the collection matching theCycleType, by
    ''' solving the fitted expression for x. It also records on each item the group id of the curve
    ''' used.
    ''' </summary>
    Private Sub CalculateConcentrations(ByVal theCycleType As CycleASP, ByVal theCalibrationData As CalibrationData)
        Dim theConcentration As Double
        Dim Conc As Double = Nothing
        Dim theCollection As Hashtable = Nothing
        Dim groupId As Integer
        Dim curveItem As CalibrationCurveItem
        Dim calibrationCurve As CalibrationCurveItem

        Try
            ' Select collection depending on cycle type.
            Select Case theCycleType
                Case CycleASP.Sample
                    theCollection = theCalibrationData.SampleGroupCollection
                Case CycleASP.Calibration
                    theCollection = theCalibrationData.CalibrationGroupCollection
                Case CycleASP.ControlSample
                    theCollection = theCalibrationData.ControlSampleGroupCollection
            End Select

            ' theCollection stays Nothing for any cycle type other than the three handled above.
            For curveId As Integer = 1 To theCollection.Count
                curveItem = DirectCast(theCollection(curveId), CalibrationCurveItem)
                Dim arCalibrationItems As ArrayList = curveItem.CalibrationItemSet.Items
                For Each theCalibrationItem As CalibrationItem In arCalibrationItems
                    If theCalibrationItem.RelativeResponse <> 0 Then
                        theConcentration = theCalibrationItem.RelativeResponse
                    ElseIf theCalibrationItem.Slope <> 0 Then
                        theConcentration = theCalibrationItem.Slope
                    Else
                        theConcentration = 0
                    End If

                    ' If curve type is 'Bulk', select the current selected curve from 'drop down', 
                    ' else use the number of the corresponding calibration curve selected from treeview.
                    If curveItem.Type = CycleASP.Calibration Then
                        calibrationCurve = curveItem
                        groupId = curveId
                    Else
                        ' The calibration curve selected is nothing but calibration curve number + no of file number*total cycles
                        calibrationCurve = GetCalibrationCurve(CInt(theCalibrationItem.CycleNumber), theCalibrationItem.FileNumber, groupId, theCalibrationData)
                    End If

                    ' Handle sample less than lowest FIT range of the calibration curve.
                    ' if log is negative make all values closer to zero so that minValue can be calculated as min to max of reponse (sensitive for concentration).
                    Dim minValue As Double = calibrationCurve.MinValue - (0.5 * (calibrationCurve.MaxValue - calibrationCurve.MinValue))
                    Dim maxValue As Double = calibrationCurve.MaxValue + (0.5 * (calibrationCurve.MaxValue - calibrationCurve.MinValue))
                    If minValue < 0.0 Then
                        minValue = System.Math.Max(minValue * 0.01, 1.0E-15)
                    End If


                    ' A failed fit, or no solution found by EstimateX inside the window, gives the
                    ' text "N/A" instead of a number.
                    If calibrationCurve.FittingSuccessful = False Then
                        theCalibrationItem.CalculatedConcentration = "N/A"
                    ElseIf calibrationCurve.Expression.EstimateX(theConcentration, minValue, maxValue, Conc) = False Then
                        theCalibrationItem.CalculatedConcentration = "N/A"
                    Else
                        If theCycleType = CycleASP.Sample Then
                            ' So if the conc value is Nan or beyond the not available limit
                            If Conc > calibrationCurve.MinValue And Conc < calibrationCurve.MaxValue Then
                                ' Invariant formatting lets PlotControlSamples parse the string
                                ' back with InvariantInfo on any machine culture.
                                theCalibrationItem.CalculatedConcentration = Conc.ToString(Globalization.NumberFormatInfo.InvariantInfo)
                            Else
                                theCalibrationItem.CalculatedConcentration = "N/A"
                            End If

                        Else
                            theCalibrationItem.CalculatedConcentration = Conc.ToString(Globalization.NumberFormatInfo.InvariantInfo)
                        End If
                    End If
                    ' Set the calib curve on which this pt is based on.
                    theCalibrationItem.CalibrationCurve = groupId
                Next
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub
    ' returns the calibration curve based on the sample cycle number.
    Private Function GetCalibrationCurve(ByVal sampleCycleNumber As Integer, ByVal sampleFileNumber As Integer, ByRef theCalibrationCurveNumber As Integer, ByVal theCalibrationData As CalibrationData) As CalibrationCurveItem
        Dim minDiff As Integer = 0
        Dim calibrationCurve As CalibrationCurveItem = Nothing
        Dim theCalibrationCollection As Hashtable
        Dim curveItem As CalibrationCurveItem
        Dim calibrationItem As CalibrationItem
        Dim theDiff As Integer
        Dim cycleNo As Integer
        Dim theFileNumber As Integer = sampleFileNumber
        If theFileNumber > 1 Then
            sampleCycleNumber = CInt(sampleCycleNumber + (theFileNumber * theCalibrationData.NumberOfCyclesInTheFile))
        End If

        theCalibrationCollection = theCalibrationData.CalibrationGroupCollection
        For curveId As Integer = 1 To theCalibrationCollection.Count
            ' need to test if the replicates are not injected for calc conc.
            curveItem = DirectCast(theCalibrationCollection(curveId), CalibrationCurveItem)
            If curveItem.Included Then
                ' The curve's position is taken from its second item, Items(1), so each included
                ' curve needs at least two items.
                calibrationItem = DirectCast(curveItem.CalibrationItemSet.Items(1), CalibrationItem)
                ' 1. Get the calibration curve number for which this calibration curve has to be compared
                If calibrationItem.FileNumber > 1 Then
                    cycleNo = CInt(calibrationItem.CycleNumber) + (calibrationItem.FileNumber * theCalibrationData.NumberOfCyclesInTheFile)
                Else
                    cycleNo = CInt(calibrationItem.CycleNumber)
                End If
                ' 2. Go Back/Forwards for the closest sample cycle.
                theDiff = cycleNo - sampleCycleNumber
                ' The first included curve is always taken. A later curve replaces the current
                ' choice when it lies closer on the same side. For example, with sample cycle 20,
                ' curves at 10 (-10) then 15 (-5) pick 15. A further curve at 30 (+10) does not
                ' replace it, because +10 is not below -5.
                If minDiff = 0 Then
                    minDiff = theDiff
                    calibrationCurve = curveItem
                    theCalibrationCurveNumber = curveId
                ElseIf theDiff < 0 And theDiff > minDiff Then
                    minDiff = theDiff
                    calibrationCurve = curveItem
                    theCalibrationCurveNumber = curveId
                ElseIf theDiff > 0 And theDiff < minDiff Then
                    minDiff = theDiff
                    calibrationCurve = curveItem
                    theCalibrationCurveNumber = curveId
                End If
            End If
        Next
        Return calibrationCurve
    End Function
    ''' <summary>
    ''' Splits a point tag of the form "key:cycle:file", as written by PlotControlSamples, into
    ''' three strings. InStr is 1-based, so for "3:12:1" the colons are at 2 and 5, giving "3", "12"
    ''' and "1".
    ''' </summary>
    Private Function GetPointInformation(ByVal pointTag As String) As ArrayList
        Dim theArray As New ArrayList()
        Dim indexOfColon1 As Integer = InStr(1, pointTag, ":")
        Dim indexOfColon2 As Integer = InStr(indexOfColon1 + 1, pointTag, ":")
        theArray.Add(pointTag.Substring(0, indexOfColon1 - 1))
        theArray.Add(pointTag.Substring(indexOfColon1, indexOfColon2 - indexOfColon1 - 1))
        theArray.Add(pointTag.Substring(indexOfColon2, pointTag.Length - indexOfColon2))
        Return theArray
    End Function
    ''' <summary>
    ''' Refreshes the result view from _currentCalibrationData. The result form is created only once
    ''' and reused on later calls. Charts are initialised and grids filled before points are plotted
    ''' and the first rows selected. The control-sample chart and grid are handled only when
    ''' UseControlSamples is set.
    ''' </summary>
    Private Sub UpdateResultForm()
        If _concentrationResultForm Is Nothing Then
            'should be used for creating active analysis
            Dim resultForm As New ConcentrationAnalysisResultForm(_evaluationManager.PublishedMode, _X100ConfigSettings.UseControlSamples)
            resultForm.Initialize(Me, _name)
            _concentrationResultForm = resultForm
        End If
        _resultMode = True
        _concAnalysisUserContol = Nothing
        _concAnalysisUserContol = _concentrationResultForm.ConcentrationAnalysisUserControl1
        Init()
        FillEditModeData(_currentCalibrationData)
        InitChart(_concAnalysisUserContol.CalibrationChart)
        InitChart(_concAnalysisUserContol.SampleChart)
        If _X100ConfigSettings.UseControlSamples Then
            InitChart(_concAnalysisUserContol.ControlSampleChart)
        End If
        FillCalibrationGrid(_concAnalysisUserContol.CalibrationGrid, _currentCalibrationData)
        If _X100ConfigSettings.UseControlSamples Then
            FillSampleGrid(_concAnalysisUserContol.ControlSampleGridWrapper, CycleASP.ControlSample, _currentCalibrationData)
            _concAnalysisUserContol.ControlSampleGridWrapper.SelectRow(1)
        End If
        FillSampleGrid(_concAnalysisUserContol.SampleGridWrapper, CycleASP.Sample, _currentCalibrationData)
        _concAnalysisUserContol.SampleGridWrapper.SelectRow(1)
        PlotCurvesInCalibrationChart(_currentCalibrationData)
        PlotCurvesInSampleChart(_currentCalibrationData)
    End Sub

    ''' <summary>
    ''' Returns an empty string when the point may be excluded, otherwise the message to show. The
    ''' count compared is the number of distinct included concentrations, so a curve at the minimum
    ''' cannot lose another distinct level. Fitting functions other than LINEAR and
    ''' PARAMETER_FUNCTION are never blocked.
    ''' </summary>
    Private Function CanPointBeExcluded(ByVal calibrationCurveNumber As Integer, ByVal theCalibrationData As CalibrationData, ByVal concOfExcludedCycle As Double) As String
        Dim errorMsg As String = ""
        Dim noOfPts As Integer = GetNumberOfPointsInCurve(calibrationCurveNumber, theCalibrationData, True, concOfExcludedCycle)
        If theCalibrationData.FittingFunction = LINEAR Then
            If noOfPts <= NUMBER_OF_MINIMUM_POINTS_IN_LINEAR_FIT Then
                errorMsg = "Failed to exclude cycle. Current fitting function requires at least 2 points."
            End If
        ElseIf theCalibrationData.FittingFunction = PARAMETER_FUNCTION Then
            If noOfPts <= NUMBER_OF_MINIMUM_POINTS_IN_PARAMETER_FIT Then
                errorMsg = "Failed to exclude cycle. Current fitting function requires at least 4 points."
            End If
        End If
        Return errorMsg
    End Function
    ''' <summary>
    ''' Counts the distinct SampleConcentration values among the included items of the given curve,
    ''' or returns 0 when the curve id is absent. With checkReplicates, when 2 or 4 distinct levels
    ''' exist and the excluded concentration has replicates, one is added. For example,
    ''' concentrations 1, 1 and 5 give 2 levels, and excluding concentration 1 reports 3, so
    ''' removing one replicate is not refused.
    ''' </summary>
    Private Function GetNumberOfPointsInCurve(ByVal calibrationCurveNumber As Integer, ByVal theCalibrationData As CalibrationData, ByVal checkReplicates As Boolean, ByVal concOfExcludedCycle As Double) As Integer
        Dim noOfPts As Integer
        Dim theCollection As ArrayList
        Dim calibrationItem As CalibrationItem
        Dim concNoOfItem As New Hashtable()
        Dim noOfItem As Integer
        Dim count As Integer = 1

        If theCalibrationData.CalibrationGroupCollection.Contains(calibrationCurveNumber) Then
            theCollection = DirectCast(theCalibrationData.CalibrationGroupCollection(calibrationCurveNumber), CalibrationCurveItem).CalibrationItemSet.Items
            For Each calibrationItem In theCollection
                If calibrationItem.Included Then
                    ' Remove then Add replaces the stored count for that concentration with the
                    ' incremented value.
                    If concNoOfItem.ContainsKey(calibrationItem.SampleConcentration) Then
                        noOfItem = CType(concNoOfItem.Item(calibrationItem.SampleConcentration), Integer)
                        noOfItem += 1
                        concNoOfItem.Remove(calibrationItem.SampleConcentration)
                        concNoOfItem.Add(calibrationItem.SampleConcentration, noOfItem)
                    Else
                        concNoOfItem.Add(calibrationItem.SampleConcentration, count)
                    End If
                End If
            Next
        End If

        If checkReplicates Then
            If concNoOfItem.Count = 2 Or concNoOfItem.Count = 4 Then
                'if the noOfItem is > 1 for a particular concentration Then
                If CType(concNoOfItem.Item(concOfExcludedCycle), Integer) > 1 Then
                    noOfPts = concNoOfItem.Count + 1
                Else
                    noOfPts = concNoOfItem.Count
                End If
            Else
                noOfPts = concNoOfItem.Count
            End If
        Else
            noOfPts = concNoOfItem.Count
        End If

        Return noOfPts
    End Function
    ''' <summary>
    ''' Counts the included curves under keys 1 to Count. It returns the message when fewer than two
    ''' are included, and an empty string otherwise.
    ''' </summary>
    Private Function CanCurveBeExcluded(ByVal calibrationCurves As Hashtable) As String
        Dim errorMsg As String = ""
        Dim noOfCurves As Integer = 0
        For index As Integer = 1 To calibrationCurves.Count
            If DirectCast(calibrationCurves(index), CalibrationCurveItem).Included = True Then
                noOfCurves += 1
            End If
        Next
        If noOfCurves < 2 Then
            errorMsg = "At least one calibration curve must exist to make a concentration evaluation."
        End If
        Return errorMsg
    End Function
    ''' <summary>
    ''' Writes the fit parameters of one curve into the rich text box. A count above one shows only
    ''' an overlay header, and 0 leaves the box blank. Each label is bolded after appending by
    ''' styling from (text length minus appended chunk length) for the length of "name = ". For
    ''' example, appending "A = 3    " (9 chars) to reach length 30 styles characters 21 to 24.
    ''' </summary>
    Private Sub AddParameters(ByVal fitType As String, ByVal calibrationCurve As CalibrationCurveItem, ByVal numberOfCurves As Integer, ByVal calibrationCurveNumber As Integer)
        Dim intercept As Double
        Dim Chisq As Double
        Dim ChisqType As String
        Dim Slope As Double
        Dim Intercept_Type As String = "Intercept"
        Dim slopeTypeName As String = SLOPE_TYPE
        _concAnalysisUserContol._parameterRichTextBox.Clear()

        'Determine Chi sq type based on fitting function
        If fitType = LINEAR Then
            ' Linear fits report R² from the regression expression. Other fits report the curve's
            ' Chi2.
            ChisqType = "R²"
        Else
            ChisqType = "Chi²"
        End If

        'Display parameters for calibration curve
        If calibrationCurve.FittingSuccessful Then
            If numberOfCurves = 0 Then
                _concAnalysisUserContol._parameterRichTextBox.Text = ""
            ElseIf numberOfCurves > 1 Then
                _concAnalysisUserContol._parameterRichTextBox.Text = "Parameters: " & ControlChars.CrLf & ControlChars.CrLf
                SetTextProperties(0, "Parameters: ".Length, _concAnalysisUserContol._parameterRichTextBox, True, Color.Black)
                _concAnalysisUserContol._parameterRichTextBox.AppendText("<Overlay>")
            ElseIf calibrationCurve.FittingSuccessful Then
                _concAnalysisUserContol._parameterRichTextBox.Text = "Parameters for curve: " & calibrationCurveNumber & ControlChars.CrLf & ControlChars.CrLf
                SetTextProperties(0, ("Parameters for curve: " & calibrationCurveNumber).Length, _concAnalysisUserContol._parameterRichTextBox, True, Color.Black)
                If fitType = LINEAR Then
                    ' The casts assume a LINEAR fit always produces a LinearRegressionExpression.
                    intercept = DirectCast(calibrationCurve.Expression, LinearRegressionExpression).Intercept
                    Slope = DirectCast(calibrationCurve.Expression, LinearRegressionExpression).Slope
                    _concAnalysisUserContol._parameterRichTextBox.AppendText(slopeTypeName & " = " & DblToStr(Slope) & "    ")
                    SetTextProperties(_concAnalysisUserContol._parameterRichTextBox.Text.Length - (slopeTypeName & " = " & DblToStr(Slope) & "    ").Length, (slopeTypeName & " = ").Length, _concAnalysisUserContol._parameterRichTextBox, True, Color.Black)
                    _concAnalysisUserContol._parameterRichTextBox.AppendText(Intercept_Type & " = " & DblToStr(intercept) & "    ")
                    SetTextProperties(_concAnalysisUserContol._parameterRichTextBox.Text.Length - (Intercept_Type & " = " & DblToStr(intercept) & "    ").Length, (Intercept_Type & " = ").Length, _concAnalysisUserContol._parameterRichTextBox, True, Color.Black)
                    Chisq = DirectCast(calibrationCurve.Expression, LinearRegressionExpression).R2
                    _concAnalysisUserContol._parameterRichTextBox.AppendText(ControlChars.CrLf & ChisqType & " = " & DblToStr(Chisq))
                    SetTextProperties(_concAnalysisUserContol._parameterRichTextBox.Text.Length - (ChisqType & " = " & DblToStr(Chisq)).Length, (ChisqType & " = ").Length, _concAnalysisUserContol._parameterRichTextBox, True, Color.Black)
                Else
                    ' Non-linear fits list every expression parameter by name on one line,
                    ' followed by Chi² on the next.
                    For Each param As ExpressionParameter In calibrationCurve.Expression.Parameters()
                        _concAnalysisUserContol._parameterRichTextBox.AppendText(param.Name & " = " & DblToStr(CDbl(param.Value)) & "    ")
                        SetTextProperties(_concAnalysisUserContol._parameterRichTextBox.Text.Length - (param.Name & " = " & DblToStr(CDbl(param.Value)) & "    ").Length, (param.Name & " = ").Length, _concAnalysisUserContol._parameterRichTextBox, True, Color.Black)
                    Next
                    _concAnalysisUserContol._parameterRichTextBox.AppendText(ControlChars.CrLf & ChisqType & " = " & DblToStr(calibrationCurve.Chi2))
                    SetTextProperties(_concAnalysisUserContol._parameterRichTextBox.Text.Length - (ChisqType & " = " & DblToStr(calibrationCurve.Chi2)).Length, (ChisqType & " = ").Length, _concAnalysisUserContol._parameterRichTextBox, True, Color.Black)
                End If
            End If
        Else
            ' A failed fit replaces any text with a red message, whatever numberOfCurves is.
            _concAnalysisUserContol._parameterRichTextBox.Text = "Fitting failed"
            SetTextProperties(0, ("Fitting failed" & calibrationCurveNumber).Length, _concAnalysisUserContol._parameterRichTextBox, True, Color.Red)

        End If
        _concAnalysisUserContol._parameterRichTextBox.ReadOnly = True
        _concAnalysisUserContol._parameterRichTextBox.Refresh()
    End Sub

    ''' <summary>
    ''' Copies the analysis settings of theCalibrationData into the read-only text boxes of the user
    ''' control.
    ''' </summary>
    Private Sub FillEditModeData(ByVal theCalibrationData As CalibrationData)
        _concAnalysisUserContol._flowCellTextBox.Text = theCalibrationData.FlowCell
        _concAnalysisUserContol._reportPointTextBox.Text = theCalibrationData.ReportPoint
        _concAnalysisUserContol._responseTypeTextBox.Text = theCalibrationData.CalibResponseType.ToString
        _concAnalysisUserContol._fittingFunctionTextBox.Text = theCalibrationData.FittingFunction
    End Sub

    ''' <summary>
    ''' Redraws the control-sample chart. One point is drawn per item whose CalculatedConcentration
    ''' parses as a number, at x = cycle and y = that concentration, so "N/A" items get no point.
    ''' One legend curve is drawn per sample id. Auto redraw is off while points are rebuilt and
    ''' turned back on before rescaling.
    ''' </summary>
    Friend Sub PlotControlSamples(ByVal chart As AxBchartLib.AxBchart, ByVal theCalibrationData As CalibrationData)
        Dim theCollection As Hashtable = theCalibrationData.ControlSampleGroupCollection
        Dim theItemCollection As ArrayList
        Dim count As Integer = 0
        chart.AutoRedraw = False
        BChart5.cPointRemoveAll(chart.lChart)
        BChart5.cCrvDeleteAll(chart.lChart)

        chart.LabelId = BchartLib.bcBlockLabel.bcBCbLL
        chart.LabelText = ""
        Dim pointItem As BchartLib.bcPointItem
        Dim cicrlePointMarker As BchartLib.psMarkerStyle
        Dim pointLabel As String
        Dim NoSampleMess As String
        If theCollection.Count > 0 Then
            Dim sampleIdList As New ArrayList
            Dim sampleColorIndex As New Hashtable()
            For Each theKey As String In theCollection.Keys
                theItemCollection = DirectCast(theCollection(CInt(theKey)), CalibrationCurveItem).CalibrationItemSet.Items
                count += 1
                ' Colour indices cycle 1 to MENU_EXCLUDECURVE_INDEX, so groups beyond that reuse
                ' earlier colours.
                If count > MENU_EXCLUDECURVE_INDEX Then
                    count = 1
                End If

                sampleIdList.Add(DirectCast(theItemCollection(0), CalibrationItem).SampleId)
                ' Each group's colour is recorded under the SampleId of its first item. A later
                ' group with the same id overwrites it, so the legend shows the last colour used.
                sampleColorIndex(DirectCast(theItemCollection(0), CalibrationItem).SampleId) = count

                For Each theCalibrationItem As CalibrationItem In theItemCollection
                    If theCalibrationItem.Included Then
                        ' Included items are drawn as circles, excluded ones as stars, so
                        ' exclusion stays visible on the chart.
                        cicrlePointMarker = BchartLib.psMarkerStyle.bcMSCircle
                    Else
                        cicrlePointMarker = BchartLib.psMarkerStyle.bcMSStar
                    End If
                    pointLabel = "#"
                    ' The file number prefix is added only when several result files are loaded.
                    ' For example, the label reads "#2-7: …" rather than "#7: …".
                    If _dataReader.NumberOfResultFiles > 1 Then
                        pointLabel += theCalibrationItem.FileNumber & "-"
                    End If
                    pointLabel += theCalibrationItem.CycleNumber & ": Sample=" & theCalibrationItem.SampleId & " Conc=" & DblToStr(theCalibrationItem.SampleConcentration) & " " & theCalibrationData.ConcentrationUnit
                    pointItem = New BchartLib.bcPointItemClass
                    pointItem.x = CSng(theCalibrationItem.CycleNumber)
                    Dim yValue As Double
                    If Double.TryParse(theCalibrationItem.CalculatedConcentration, System.Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, yValue) Then
                        pointItem.y = CSng(yValue)
                        pointItem.Style.MarkerStyle = cicrlePointMarker
                        pointItem.Style.Color = Convert.ToUInt32(RGB(_chartColorArray(count).R, _chartColorArray(count).G, _chartColorArray(count).B))
                        ' The tag "key:cycle:file" is what GetPointInformation splits back into
                        ' its three parts.
                        pointItem.Data.Tag = theKey & ":" & theCalibrationItem.CycleNumber & ":" & theCalibrationItem.FileNumber
                        pointItem.Tag = pointLabel
                        pointItem.Data.Label = pointLabel
                        pointItem.LabelOrientation = BchartLib.piLabelOrientation.bcPLOVertical
                        pointItem.LabelPlacement = BchartLib.piLabelPlacement.bcPLUpperLeft
                        pointItem.Style.Size = MARKER_SIZE
                        pointItem.AllowExport = True
                        If _isPointLabelsIncludedControlSampleChart Then
                            pointItem.LabelVisible = 1
                        Else
                            pointItem.LabelVisible = 0
                        End If
                        BChart5.cPointAdd(chart.lChart, pointItem)
                    End If
                Next theCalibrationItem

            Next theKey
            count = 0
            sampleIdList.Sort()
            For Each sampleid As String In sampleIdList
                ' Sample ids are sorted for the legend, and each takes the colour index its
                ' points were drawn with.
                count = count Mod MENU_EXCLUDECURVE_INDEX + 1
                CreateFakeCurveForControlSamplePoint(sampleid, _chartColorArray(CInt(sampleColorIndex(sampleid))))
            Next
        Else
            ' The "no control samples" message is shown only when the file has none. When control
            ' samples exist but no groups were built, the label is left blank.
            If AnySamplesInFile(CycleASP.ControlSample) Then
                NoSampleMess = ""
            Else
                NoSampleMess = "No control samples are available."
            End If

            chart.LabelId = BchartLib.bcBlockLabel.bcBCbLL
            chart.LabelFont = New Font("Arial", 12)
            chart.LabelText = NoSampleMess
            chart.LabelId = BchartLib.bcBlockLabel.bcBCbAl
        End If

        ' Axis units and labels are set after the points, for both the empty and the filled chart.
        SetXAxisUnitAndLabel("#", _CYCLE, chart)

        'yunit
        SetYAxisUnitAndLabel(_currentCalibrationData.ConcentrationUnit, _CALC_CONCENTRATION_LABEL, chart)

        chart.AutoRedraw = True
        Dim chartWidth As Integer = 28
        Dim chartHeight As Integer = 28

        BChart5Util.BChartRescale(chart, False, chartWidth, chartHeight)
    End Sub
End Class
