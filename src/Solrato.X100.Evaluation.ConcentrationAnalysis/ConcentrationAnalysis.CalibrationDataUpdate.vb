Imports System.Resources
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Math
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Framework

Partial Public Class ConcentrationAnalysis
    Inherits EvaluationManagement.EvaluationItemBase



    ' Adding Member to store the Report Points of the data opened

    'To Integrate INI file X100Configsettings

    Private _savedValue1 As Integer
    Private _savedValue2 As Integer


#Region " Public Methods "
    Friend Function UpdateCalibrationData(ByVal theCalibrationData As CalibrationData, ByRef message As String, _
                                          ByVal firstTime As Boolean, ByVal fromTemplate As Boolean, _
                                          Optional ByVal pointTable As Hashtable = Nothing, Optional ByVal newData As Boolean = True, _
                                          Optional ByVal includeAllCycles As Boolean = False) As Boolean

        Dim invertedCalibItems As New System.Collections.Specialized.StringCollection
        Dim invertedControlSampleItems As New System.Collections.Specialized.StringCollection
        Dim invertedSampleItems As New System.Collections.Specialized.StringCollection
        Dim invertedCalibGroups As New ArrayList


        Try
            ' Or evaluates both operands. In edit mode a fresh CalibrationData is always built
            ' from the combo selections, even when one was passed in.
            If theCalibrationData Is Nothing Or _onEdit Then
                'Create a new Calibration data object with the user input parameters
                theCalibrationData = New CalibrationData(CStr(_concAnalysisUserContol.ResponseTypeComboBox.SelectedItem), _
                                                         CStr(_concAnalysisUserContol.FlowCellComboBox.SelectedItem), _
                                                         CStr(_concAnalysisUserContol.ReportPointComboBox.SelectedItem), _
                                                         CStr(_concAnalysisUserContol.FittingFunctionComboBox.SelectedItem))

                ' In edit mode the current data is kept for now, so the exclusions made on it
                ' can be read before it is replaced.
                If Me._onEdit = False Then
                    _currentCalibrationData = theCalibrationData
                ElseIf Me._onEdit Then


                    For Each gpID As Integer In _currentCalibrationData.CalibrationGroupCollection.Keys
                        Dim curveItem As CalibrationCurveItem = DirectCast(_currentCalibrationData.CalibrationGroupCollection(gpID), CalibrationCurveItem)
                        For Each calItem As CalibrationItem In curveItem.CalibrationItemSet
                            If calItem.Included = False Then
                                ' Same "file:cycle" form as the key built in
                                ' GetCalibrationData, e.g. file 2 cycle 7 gives "2:7". This
                                ' lets the exclusions be found again after the data is
                                ' rebuilt.
                                Dim temp As String = (calItem.FileNumber & ":") + calItem.CycleNumber

                                invertedCalibItems.Add(temp)
                            End If
                        Next
                    Next


                    For Each gpID As Integer In _currentCalibrationData.ControlSampleGroupCollection.Keys
                        Dim curveItem As CalibrationCurveItem = DirectCast(_currentCalibrationData.ControlSampleGroupCollection(gpID), CalibrationCurveItem)
                        For Each calItem As CalibrationItem In curveItem.CalibrationItemSet
                            If calItem.Included = False Then
                                Dim temp As String = (calItem.FileNumber & ":") + calItem.CycleNumber

                                invertedControlSampleItems.Add(temp)
                            End If
                        Next
                    Next

                    For Each gpID As Integer In _currentCalibrationData.SampleGroupCollection.Keys
                        Dim curveItem As CalibrationCurveItem = DirectCast(_currentCalibrationData.SampleGroupCollection(gpID), CalibrationCurveItem)

                        For Each calItem As CalibrationItem In curveItem.CalibrationItemSet
                            If calItem.Included = False Then
                                Dim temp As String = (calItem.FileNumber & ":") + calItem.CycleNumber

                                invertedSampleItems.Add(temp)
                            End If
                        Next
                    Next

                    ' Whole calibration groups that were switched off are remembered by group
                    ' ID.
                    For Each gpID As Integer In _currentCalibrationData.CalibrationGroupCollection.Keys
                        If Not DirectCast(_currentCalibrationData.CalibrationGroupCollection(gpID), CalibrationCurveItem).Included Then
                            invertedCalibGroups.Add(gpID)
                        End If
                    Next

                End If
            End If


            ' This sets the function on the current data. When theCalibrationData was created
            ' above outside edit mode, that is the same object.
            If Not _concAnalysisUserContol Is Nothing Then
                _currentCalibrationData.FittingFunction = CStr(_concAnalysisUserContol.FittingFunctionComboBox.SelectedItem)
            End If

            ' Calibration is read first, and only it honours includeAllCycles. Each call
            ' resets _dilutionFactorList.
            If newData = True Or _onEdit = True Then
                GetCalibrationData(CycleASP.Calibration, theCalibrationData, pointTable, message, fromTemplate, firstTime, includeAllCycles)
                GetCalibrationData(CycleASP.Control, theCalibrationData, pointTable, message, fromTemplate, firstTime, False)
                GetCalibrationData(CycleASP.Sample, theCalibrationData, pointTable, message, fromTemplate, firstTime, False)
            End If


            ' Opening from a template suppresses any message produced while reading the data.
            If fromTemplate Then
                message = ""
            End If

            ' The recorded exclusions are re-applied to the rebuilt data. Keys or groups that
            ' no longer exist are skipped, and newly added cycles stay included.
            If _onEdit Then

                'ADDING THE CODE TO APPEND THE NEW CURVES(SAMPLES/CALIBRATION) ADDED TO THE PLATE
                For Each newCalData As String In invertedCalibItems

                    For Each calibGpID As Integer In theCalibrationData.CalibrationGroupCollection.Keys
                        Dim curveItem As CalibrationCurveItem = DirectCast(theCalibrationData.CalibrationGroupCollection(calibGpID), CalibrationCurveItem)


                        If curveItem.CalibrationItemSet.ContainsKey(newCalData) Then
                            DirectCast(curveItem.CalibrationItemSet.Item(newCalData), CalibrationItem).Included = False
                        End If
                    Next
                Next

                For Each newCtrlSamps As String In invertedControlSampleItems
                    For Each calibGpID As Integer In theCalibrationData.ControlSampleGroupCollection.Keys
                        Dim curveItem As CalibrationCurveItem = DirectCast(theCalibrationData.ControlSampleGroupCollection(calibGpID), CalibrationCurveItem)


                        If curveItem.CalibrationItemSet.ContainsKey(newCtrlSamps) Then
                            DirectCast(curveItem.CalibrationItemSet.Item(newCtrlSamps), CalibrationItem).Included = False
                        End If
                    Next
                Next

                For Each newSample As String In invertedSampleItems

                    For Each calibGpID As Integer In theCalibrationData.SampleGroupCollection.Keys
                        Dim curveItem As CalibrationCurveItem = DirectCast(theCalibrationData.SampleGroupCollection(calibGpID), CalibrationCurveItem)


                        If curveItem.CalibrationItemSet.ContainsKey(newSample) Then
                            DirectCast(curveItem.CalibrationItemSet.Item(newSample), CalibrationItem).Included = False
                        End If
                    Next
                Next

                For Each gpID As Integer In invertedCalibGroups
                    If theCalibrationData.CalibrationGroupCollection.ContainsKey(gpID) Then
                        DirectCast(theCalibrationData.CalibrationGroupCollection(gpID), CalibrationCurveItem).Included = False
                    End If
                Next

                'Assigning the newly calculated calibration data to current data
                _currentCalibrationData = theCalibrationData
                'Check the current data for the completeness of the calibration data for the selected fitting function.
                If CanFittingBePerformed(_currentCalibrationData, message, False, False) Then
                    ' Both select boxes are sized by the number of calibration groups.
                    InitializePreviousNextDialogs(_calibCurveSelectBox, theCalibrationData.CalibrationGroupCollection.Count)
                    InitializePreviousNextDialogs(_sampleSelectBox, theCalibrationData.CalibrationGroupCollection.Count)

                    UpdateCalculation(theCalibrationData)

                    Return True
                Else
                    Return False

                End If
            End If


            'Here check whether the newly calculated calibration data is a good set of data for the selected fitting function.
            If CanFittingBePerformed(theCalibrationData, message, firstTime, fromTemplate) Then


                'If in case  the data is valid for performing the fit, then trying to calculate the unknown concentrations 
                'of the calibration, sample and control group

                ' pointTable should be reste to null as it is not required any more
                pointTable = Nothing
                InitializePreviousNextDialogs(_calibCurveSelectBox, theCalibrationData.CalibrationGroupCollection.Count)
                InitializePreviousNextDialogs(_sampleSelectBox, theCalibrationData.CalibrationGroupCollection.Count)

                UpdateCalculation(theCalibrationData)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' After the dialog the function returns False, the Boolean default.
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try

    End Function

    Private Function CanFittingBePerformed(ByVal theCalibrationData As CalibrationData, ByRef message As String, ByVal firstTime As Boolean, ByVal opendedFromTemplate As Boolean) As Boolean

        Dim invalidCalibGpIds1 As String = ""
        Dim invalidCalibGpIds2 As String = ""

        Dim invalidmsg As String = ""
        Dim invalidFittingFunction As String = ""

        ' invalidFittingFunction is the function the combo box is switched to when the chosen
        ' one lacks points. For any other function name both strings stay empty.
        If theCalibrationData.FittingFunction = ConcentrationAnalysis.PARAMETER_FUNCTION Then

            invalidmsg = "A calibration curve must contain at least four data points to perform a 4-parameter fit."

            invalidFittingFunction = ConcentrationAnalysis.LINEAR

        ElseIf theCalibrationData.FittingFunction = ConcentrationAnalysis.LINEAR Then

            invalidmsg = "A calibration curve must contain at least two data points to perform a linear fit."

            invalidFittingFunction = ConcentrationAnalysis.PARAMETER_FUNCTION

        End If

        'Checking the availability of data for any one of the valid curves.

        For i As Integer = 1 To theCalibrationData.CalibrationGroupCollection.Count
            ' Groups are fetched by keys 1 to Count, so group IDs are expected to run
            ' consecutively from 1.
            Dim groupitem As CalibrationCurveItem = DirectCast(theCalibrationData.CalibrationGroupCollection(i), CalibrationCurveItem)

            ' Or evaluates both sides, so the points are always counted. The result is a list
            ' of groups too small for a 4-parameter fit, e.g. "1, 3, ".
            If groupitem.CalibrationItemSet.Count < NUMBER_OF_MINIMUM_POINTS_IN_PARAMETER_FIT Or _
            GetNumberOfPointsInCurve(i, theCalibrationData, False, 0.0) < NUMBER_OF_MINIMUM_POINTS_IN_PARAMETER_FIT Then
                invalidCalibGpIds1 &= i & ", "

            End If

            ' The point count is checked for the two-point limit only when the function is
            ' linear.
            If groupitem.CalibrationItemSet.Count < NUMBER_OF_MINIMUM_POINTS_IN_LINEAR_FIT Or _
                (theCalibrationData.FittingFunction = LINEAR And GetNumberOfPointsInCurve(i, theCalibrationData, False, 0.0) < NUMBER_OF_MINIMUM_POINTS_IN_LINEAR_FIT) Then
                invalidCalibGpIds2 &= i & ", "
            End If
        Next

        ' Taken when there are no calibration groups. Both paths return False, and the message
        ' is set only on a first open or from a template.
        If invalidCalibGpIds1.Length >= 0 And invalidCalibGpIds2.Length >= 0 And theCalibrationData.CalibrationGroupCollection.Count = 0 Then

            If firstTime = True Or opendedFromTemplate Then
                ' It''s a new calibration or a new template
                message = "The file does not contain required number of calibration" & vbCrLf & " samples to make a Concentration Analysis."

                Return False
            Else
                ' It''s a dialogue came after returning from fit dialog
                Return False
            End If

        ElseIf invalidCalibGpIds1.Length > 0 And theCalibrationData.FittingFunction = PARAMETER_FUNCTION Then

            ' On a first open that is not from a template, the switch to linear happens
            ' without a message.
            If firstTime = False Or opendedFromTemplate Then
                message = invalidmsg
            End If


            If opendedFromTemplate Then
                Return False
            Else

                If Not _concAnalysisUserContol Is Nothing Then
                    _concAnalysisUserContol.FittingFunctionComboBox.SelectedItem = invalidFittingFunction
                End If

                ' Outside a template, a failed 4-parameter check switches the combo box to
                ' linear and still lets the calculation go on.
                Return True

            End If

        ElseIf invalidCalibGpIds2.Length > 0 And theCalibrationData.FittingFunction = LINEAR Then

            If firstTime = False Or opendedFromTemplate Then
                message = invalidmsg
            End If

            If opendedFromTemplate Then
                Return False
            Else

                If Not _concAnalysisUserContol Is Nothing Then
                    _concAnalysisUserContol.FittingFunctionComboBox.SelectedItem = invalidFittingFunction
                End If

                ' A failed linear check switches the combo box to 4 parameter but stops the
                ' calculation.
                Return False
            End If

        Else
            Return True
        End If

    End Function


    Public Sub UpdateCalculation(ByVal theCalibrationData As CalibrationData)


        'Calculate the response parameters of the calibration data
        CalculateCalibrationCurves(theCalibrationData)

        'Make calculations for calibration curves.
        CalculateConcentrations(CycleASP.Calibration, theCalibrationData)
        'Make calculations for control samples.
        CalculateConcentrations(CycleASP.Control, theCalibrationData)
        'Make Calculations for all samples.
        CalculateConcentrations(CycleASP.Sample, theCalibrationData)

    End Sub


    Private Sub PopulateGridsandCharts(ByVal theCalibrationData As CalibrationData)

        'Populate the calibration grid
        FillCalibrationGrid(Me._concAnalysisUserContol.CalibrationGrid, theCalibrationData)

        'When child window is closed that has dock and it should sets the correct row and
        'plot the correct curve etc.
        If _X100ConfigSettings.UseControlSamples Then
            ' The control grid is filled and selected only when control samples are enabled.
            FillSampleGrid(Me._concAnalysisUserContol.ControlSampleGridWrapper, CycleASP.Control, theCalibrationData)
        End If
        FillSampleGrid(Me._concAnalysisUserContol.SampleGridWrapper, CycleASP.Sample, theCalibrationData)

        'set control list to initial visible values
        Me._concAnalysisUserContol.CalibrationGridWrapper.SelectRow(1)

        If _X100ConfigSettings.UseControlSamples Then
            Me._concAnalysisUserContol.ControlSampleGridWrapper.SelectRow(1)
        End If
        Me._concAnalysisUserContol.SampleGridWrapper.SelectRow(1)

        ' set curves to initial visible values
        PlotCurvesInCalibrationChart(theCalibrationData)
        PlotCurvesInSampleChart(theCalibrationData)

    End Sub


    ' Need to restore the code to get the report points from stratagem and not from 
    ' the LoadFile_EventEventHandler since when the Calibration is opened, the LoadFile_EventEventHandler is not invoked.

    Friend Function GetReportPointNames(Optional ByVal curveName As String = "") As ArrayList


        ' The list is built once and cached. curveName only matters on the first call, and
        ' later calls return the cached list whatever name they pass.
        If _reportPointNames Is Nothing Then

            Dim resTable As New Hashtable
            Dim currentSelection As New DataSelection

            _reportPointNames = New ArrayList

            currentSelection.AddCycleASP(CycleASP.Calibration)

            If curveName <> "" Then
                'gets report point for specific curve.(Used when curve name is explicit when needed.)
                currentSelection.AddCurve(curveName)
            End If

            '  reads report point from the current cycle data.
            For Each cycleItem As CycleItem In _dataReader.GetCycles(currentSelection)

                ' Only one curve per cycle is read for its report points. Names are kept once
                ' each, in order of first appearance.
                Dim curveItem As CurveItem = cycleItem.Curves.AnyCurve


                For Each reportPoint As ReportPointItem In curveItem.ReportPoints

                    If Not resTable.ContainsKey(reportPoint.Name) Then
                        resTable.Add(reportPoint.Name, reportPoint.Name)
                        _reportPointNames.Add(reportPoint.Name)
                    End If
                Next

            Next
            Return _reportPointNames

        Else
            Return _reportPointNames
        End If

    End Function

    ''' <summary>
    ''' Distinct curve names over all calibration cycles, in order of first appearance.
    ''' </summary>
    Private Function GetFlowCells() As ArrayList

        Dim resTable As New Hashtable
        Dim resultList As New ArrayList

        Dim currentSelection As New DataSelection
        currentSelection.AddCycleASP(CycleASP.Calibration)
        For Each cycleItem As CycleItem In _dataReader.GetCycles(currentSelection)
            For Each curveItem As CurveItem In cycleItem.Curves
                If Not resTable.ContainsKey(curveItem.Name) Then
                    resTable.Add(curveItem.Name, curveItem.Name)
                    resultList.Add(curveItem.Name)
                End If
            Next
        Next
        Return resultList

    End Function
#End Region

#Region "Not used in official way"
    Private Sub VerifyReportPoint(ByVal thecycletype As CycleASP, ByVal theCalibrationData As CalibrationData)

        For Each cycleItem As CycleItem In _dataReader.Cycles
            'with result mode all cycles otherwise only included cycles
            If (cycleItem.CycleASP = thecycletype And _resultMode) OrElse _
                cycleItem.CycleASP = thecycletype And cycleItem.IsIncluded Then

                'need flowcell first
                Dim curveItem As CurveItem = cycleItem.Curves.Item(theCalibrationData.FlowCell)
                If Not curveItem Is Nothing Then
                    'and now get report point
                    Dim reportPoint As ReportPointItem = curveItem.ReportPoints(theCalibrationData.ReportPoint)
                    If Not reportPoint Is Nothing Then
                        If reportPoint.IsRelativeResponseValid = False Then
                            'do not handle the selected index changed event here
                            Me._concAnalysisUserContol.IgnoreEvents = True
                            'ok, the selected report point is not valid, so try to loop over the collection to find an valid report point.
                            'Any other option is to set the first report point to the theCalibration and to the report point combo.
                            For index As Integer = 0 To Me._concAnalysisUserContol.ReportPointComboBox.Items.Count - 1
                                Me._concAnalysisUserContol.ReportPointComboBox.SelectedIndex = index
                                reportPoint = curveItem.ReportPoints(CStr(Me._concAnalysisUserContol.ReportPointComboBox.SelectedItem))
                                If Not reportPoint Is Nothing Then
                                    If reportPoint.IsRelativeResponseValid = True Then
                                        theCalibrationData.ReportPoint = CStr(Me._concAnalysisUserContol.ReportPointComboBox.SelectedItem)
                                        Me._concAnalysisUserContol.IgnoreEvents = False
                                        ' IgnoreEvents is cleared before leaving early, as it
                                        ' is after the loop.
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next
        Me._concAnalysisUserContol.IgnoreEvents = False
    End Sub

#End Region

#Region "  Private Methods "

    Private Sub GetCalibrationData(ByVal theCycleType As CycleASP, ByVal theCalibrationData As CalibrationData, ByVal pointTable As Hashtable, ByRef message As String, ByVal fromTemplate As Boolean, ByVal firstTime As Boolean, ByVal includeAllCycles As Boolean)

        Dim theSelection As New DataSelection
        Dim theCycleIndex As Integer
        Dim theName As String = ""
        Dim theAssayStep As String = ""
        Dim theFileIndex As Integer
        Dim theConcentration As Double
        Dim theConcentrationUnit As String
        Dim calibrationIndex As Integer = 0
        Dim dilutionfactor As Double
        Dim theCalibrationItem As CalibrationItem


        ' implemented for the new sort concept
        Dim calibrationCurveItem As CalibrationCurveItem = Nothing

        Dim theValue As Double
        Dim theReponse As Double
        Dim theSlope As Double
        Dim isOverwritingCalibrationdata As Boolean


        'Cycle number of the previously added cycle.
        Dim FileIndexMatch As Integer = 0

        'Hashtable to store the group key of each control and sample and the corresponding group number.
        Dim theLocalHashTable As New Hashtable

        'Group key built from the sample name and, for control samples, the concentration.
        Dim theHashCode As String = ""
        Dim cycleIndex As Integer = 0
        Dim cycleCounter As Integer = 0

        Dim theMatchIndex As Integer = 0
        Dim theCurrentGroupIndex As Integer


        Dim previousAssayStep As String = Nothing

        Dim isInvalidControl As Boolean = False

        Try

            'The list should be reinitialized for every new data selected from the stratagem
            _dilutionFactorList = New ArrayList

            'Check for the report point data validity only for calibration curve and for the first cycle
            'Check for a valid data for a report point by trying to change the report point  if the selected one 
            'contains invalid data.
            If firstTime And Not fromTemplate And theCycleType = CycleASP.Calibration And Not Me._concAnalysisUserContol Is Nothing Then
                ' The report point is checked only on a first open that is not from a
                ' template, only in the calibration pass, and only when a user control exists.
                VerifyReportPoint(theCycleType, theCalibrationData)
            End If

            'Populate the NumberOfCycles read from the DRL to the current calibration chart.
            theCalibrationData.NumberOfCyclesInTheFile = _dataReader.Cycles.Count

            'Make the Assay step information strict as per x100 main code
            If _X100ConfigSettings.AssayStepValid = False Then
                theMatchIndex = 1
            End If


            'If a curve of a cycle contains a valid data
            Dim theCycleItem As CycleItem
            Dim curveItem As CurveItem
            Dim reportPoint As ReportPointItem
            Dim theKeywordItem As KeywordItem


            For Each theCycleItem In _dataReader.Cycles

                'Populate the cycle information for control and sample cycles only for the result view  mode
                If (theCycleItem.CycleASP = theCycleType And Me._resultMode) OrElse _
                    theCycleItem.CycleASP = theCycleType And theCycleItem.IsIncluded OrElse _
                    theCycleItem.CycleASP = theCycleType And includeAllCycles Then

                    curveItem = theCycleItem.Curves.Item(theCalibrationData.FlowCell)

                    If Not curveItem Is Nothing Then

                        reportPoint = curveItem.ReportPoints(theCalibrationData.ReportPoint)

                        If Not reportPoint Is Nothing Then

                            theCycleIndex = reportPoint.Curve.Cycle.CycleNumber

                            Dim isValid As Boolean = False


                            ' Sample cycles need no concentration keyword and get 0. Other
                            ' cycles need the sample concentration to parse with the invariant
                            ' culture, so "1.5" is read with a decimal point on every locale.
                            If theCycleItem.CycleASP = CycleASP.Sample Then
                                theConcentration = 0
                                isValid = True

                            Else
                                theKeywordItem = reportPoint.Curve.GetKeyword(KeywordType.SampleConc)

                                If Not theKeywordItem Is Nothing AndAlso _
                                    Double.TryParse(theKeywordItem.Value, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, theConcentration) Then
                                    isValid = True
                                End If
                            End If

                            ' Kind of redundant
                            If Not reportPoint.IsRelativeResponseValid Then
                                isValid = False
                            End If

                            'Only if the specified keyword exists and only if has a value assigned in the.
                            'datafile will the calibration curve be plotted.

                            If isValid Then

                                'To get the Sample Name for each curve.
                                theKeywordItem = reportPoint.Curve.GetKeyword(KeywordType.SampleName, reportPoint.Curve.FirstSampleInjectionName)

                                If Not theKeywordItem Is Nothing Then
                                    theName = theKeywordItem.Value
                                End If

                                'To get The Cycle number if unique or same as a Calibration cycle number , for consecutive cycles.
                                theKeywordItem = reportPoint.Curve.GetKeyword(KeywordType.AssayStep)

                                If Not theKeywordItem Is Nothing Then
                                    theAssayStep = theKeywordItem.Value
                                End If

                                'To Get the Dilution factor asscoasted with each cycle.

                                theKeywordItem = reportPoint.Curve.GetKeyword(KeywordType.DilutionFactor)

                                ' A missing keyword adds nothing to the list and leaves
                                ' dilutionfactor at the previous cycle's value. An empty value
                                ' means 1. Val reads the leading number, so "2x" gives 2 and
                                ' "abc" gives 0.
                                If Not theKeywordItem Is Nothing Then

                                    If theKeywordItem.Value = "" Then
                                        ' the dilutionfirst is empty then assign it to 1
                                        dilutionfactor = 1
                                    Else
                                        dilutionfactor = Val(theKeywordItem.Value)
                                    End If

                                    _dilutionFactorList.Add(dilutionfactor)

                                End If

                                theFileIndex = reportPoint.Curve.Cycle.FileNumber
                                theConcentrationUnit = _dataReader.GetConcentrationUnit(theFileIndex, Nothing)

                                ' Key in "file:cycle" form, e.g. file 1 cycle 12 gives "1:12".
                                ' pointTable and the exclusion lists in UpdateCalibrationData
                                ' use the same form.
                                Dim tempHashCode As String = CStr(theFileIndex) & ":" & CStr(theCycleIndex)

                                ' A null pointTable accepts every cycle. Otherwise only cycles
                                ' whose key is in the table are added.
                                If pointTable Is Nothing OrElse pointTable.Contains(tempHashCode) Then

                                    ' Only the value for the selected response type is
                                    ' refreshed. The other one keeps its value from an earlier
                                    ' cycle (0 at first), and both are passed to the
                                    ' CalibrationItem.
                                    If theCalibrationData.CalibResponseType = RELATIVE_RESPONSE_TYPE Then
                                        theReponse = reportPoint.RelativeResponse
                                    ElseIf theCalibrationData.CalibResponseType = SLOPE_TYPE Then
                                        theSlope = reportPoint.Slope
                                    End If

                                    'Update the AssayStep value
                                    'isInValidControl was set to true in a case when the file(s) contained disorganized Cycle numbers.
                                    'In the following code, the first loop handles the case that the file being opened reads a valid .pky file. The second loop
                                    'handles a bad file. 


                                    If (FileIndexMatch <> 0 And Not theCycleIndex = FileIndexMatch + 1) Then

                                        If isInvalidControl Then

                                            theMatchIndex = theMatchIndex + 1

                                            isInvalidControl = False

                                        End If

                                        'Makes the assaysteps consecutive

                                    ElseIf _X100ConfigSettings.AssayStepValid Then

                                        If theAssayStep <> previousAssayStep Then

                                            theMatchIndex = theMatchIndex + 1

                                            isInvalidControl = False
                                        End If

                                    ElseIf _X100ConfigSettings.AssayStepValid = False Then
                                        isInvalidControl = False

                                    End If

                                    ' Controls and samples are numbered 1, 2, ... in order of
                                    ' first appearance of their key. Samples are keyed by
                                    ' name. Controls are keyed by name plus concentration,
                                    ' e.g. "Ctrl" and 10 give "Ctrl10", so the same name at
                                    ' two concentrations forms two groups. Calibration cycles
                                    ' are grouped by theMatchIndex instead.
                                    Select Case theCycleType

                                        Case CycleASP.Sample

                                            theHashCode = theName

                                            If Not theLocalHashTable.ContainsKey(theHashCode) Then
                                                'add line to the key dictionary
                                                cycleCounter = cycleCounter + 1
                                                theLocalHashTable.Add(theHashCode, cycleCounter)
                                            End If

                                        Case CycleASP.Control

                                            theHashCode = theName & CStr(theConcentration)

                                            If Not theLocalHashTable.ContainsKey(theHashCode) Then
                                                'add line to the key dictionary
                                                cycleCounter = cycleCounter + 1
                                                theLocalHashTable.Add(theHashCode, cycleCounter)
                                            End If

                                        Case Else

                                    End Select

                                    theCalibrationItem = New CalibrationItem(theCycleType, _
                                    CStr(theCycleIndex), _
                                    theConcentration, _
                                    reportPoint, theMatchIndex, _
                                    theName, _
                                    theFileIndex, _
                                    theSlope, _
                                    theReponse)


                                    Select Case theCycleType

                                        Case CycleASP.Control
                                            'Use the unique GroupID to put the sample into the appropriate group
                                            theCurrentGroupIndex = CInt(theLocalHashTable(theHashCode))

                                            AddCalibrationData(tempHashCode, theCalibrationData.ControlSampleGroupCollection, _
                                            theCalibrationItem, _
                                               calibrationCurveItem, _
                                               theCycleType, _
                                                   theCalibrationData, _
                                                       isOverwritingCalibrationdata, _
                                                           theCurrentGroupIndex, _
                                                               0)

                                        Case CycleASP.Sample
                                            'Use the unique GroupID to put the sample into the appropriate group
                                            theCurrentGroupIndex = CInt(theLocalHashTable(theHashCode))
                                            ' Only sample items carry the dilution factor.
                                            theCalibrationItem.DilutionFactor = dilutionfactor

                                            AddCalibrationData(tempHashCode, theCalibrationData.SampleGroupCollection, _
                                            theCalibrationItem, _
                                               calibrationCurveItem, _
                                               theCycleType, _
                                                   theCalibrationData, _
                                                       isOverwritingCalibrationdata, _
                                                           theCurrentGroupIndex, _
                                                               0)

                                        Case CycleASP.Calibration

                                            ' calibrationIndex holds the match index of the
                                            ' previous accepted cycle, 0 before the first one.
                                            AddCalibrationData(tempHashCode, theCalibrationData.CalibrationGroupCollection, _
                                            theCalibrationItem, _
                                               calibrationCurveItem, _
                                               theCycleType, _
                                                   theCalibrationData, _
                                                       isOverwritingCalibrationdata, _
                                                           theMatchIndex, _
                                                               calibrationIndex)

                                        Case Else

                                    End Select

                                    ' Bookkeeping is updated only for cycles that passed the
                                    ' pointTable filter.
                                    FileIndexMatch = theCycleIndex
                                    calibrationIndex = theMatchIndex
                                    previousAssayStep = theAssayStep
                                    cycleIndex = cycleIndex + 1

                                End If


                                'Get the concentration unit for each plate
                                If theConcentrationUnit <> theCalibrationData.ConcentrationUnit Then

                                    theCalibrationData.ConcentrationUnit = theConcentrationUnit

                                End If


                            End If

                        End If


                    End If


                ElseIf Not isInvalidControl And Not theCycleItem.CycleASP = theCycleType Then
                    isInvalidControl = True
                End If


            Next

            'Check for the individual calibration curve for its validity in terms of the data it contains
            'Irrespective of firsttime value , fit availability be verified each if there is a change in response type and the 
            'user has selected the checkbox for curveIsEnabled for the general selection in the C.A UI.
            'but firsttime is a constrint here
            TestCalibrationCurve(theCalibrationData.CalibrationGroupCollection, theCycleType, theMatchIndex, calibrationIndex, isOverwritingCalibrationdata)

            ' A message is displayed to the user about the unavailability of the valid data pertaining to this calibration curve.
            If (isOverwritingCalibrationdata) Then
                message = "One or more calibration curves contains too few data points to perform a fit. These curves have been excluded."
            End If

        Catch ex As Exception
            ' On an exception the remaining cycles are not read, and the items added so far
            ' stay in theCalibrationData.
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try

    End Sub

#End Region

End Class
