' Builds and manages one sample concentration series for kinetics/affinity evaluation, along with
' the blank groups that belong to it. Init reads the matching curves from a DataReader, sorts them
' into sample curves and blank groups, and records why any curve failed. IncludeOtherBlank then
' picks one blank curve for each blank group that has none included. Later calls change include
' states, subtract blank averages, adjust injection times, and draw the curves in charts and the
' wizard grid. Open and Save persist the same structure, with an XML section for each curve and
' each blank group.
Imports System.Text
Imports System.Xml
Imports System.Globalization
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.XmlManagement
Imports System.Windows.Forms
Imports System.Drawing
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp.KineticsAffinityMode


Public Class SampleSubSetItem : Inherits SubSetItem

#Region "Class level variables and properties"
  ''' <summary>
  ''' Holds what is needed to report one curve that Init rejected: its file number, its cycle number
  ''' and a readable reason taken from its CurveStatus.
  ''' </summary>
  Private Class FailedCurveItem
    Dim _fileIndex As Integer
    Dim _cycleNumber As Integer
    Dim _reason As String
    Friend Sub New(ByVal curve As CurveItem, ByVal crvStatus As CurveStatus)
      _fileIndex = curve.Cycle.FileNumber
      _cycleNumber = curve.Cycle.CycleNumber
      ' Only the four statuses listed get a reason text. Any other status leaves _reason unset, so
      ' the message ends right after "could not be evaluated.".
      Select Case crvStatus
        Case CurveStatus.MissingConc
          _reason = "No concentration exists."
        Case CurveStatus.FailedToInterpretConc
          _reason = "The concentration keyword could not be interpreted as a numerical value."
        Case CurveStatus.FailedToConvertConcToMolar
          _reason = "The concentration could not be converted to Molar."
        Case CurveStatus.IncompleteSampleInjection
          _reason = "The sample injection does not contain a complete dissociation."
      End Select
    End Sub
    ''' <summary>
    ''' The file prefix is added only on request, because Init passes
    ''' KinAffSettings.MoreThanOneResultFile. For example, file 2, cycle 7 gives "File: 2 Cycle: 7
    ''' could not be evaluated. No concentration exists.".
    ''' </summary>
    Friend Overloads Function ToString(ByVal displayFileIndex As Boolean) As String
      Dim message = ""
      If displayFileIndex Then
        message = "File: " & _fileIndex & " "
      End If
      message += "Cycle: " & _cycleNumber & " could not be evaluated. " & _reason
      Return message
    End Function
  End Class

  ''' <summary>
  ''' These hold the absolute injection start and stop adjustments already applied to the curves.
  ''' UpdateInjectionStartAndStopAdjustment uses them to work out the deltas it forwards.
  ''' </summary>
  Private _injectionStartAdjustment As Double
  Private _injectionStopAdjustment As Double
  ''' <summary>
  ''' Blank curves are grouped by which BlankSubSetItem accepts them (TestCurve). The list can hold
  ''' blanks from other sample/ligand series, which Init adds as excluded.
  ''' </summary>
  Private _blanks As New List(Of BlankSubSetItem)
  ''' <summary>
  ''' Creates one CutHandler for each CutType enum value, all built over this subset's curve list.
  ''' GetCutHandler looks them up here, and Copy rebuilds them for the copied list.
  ''' </summary>
  Private _cutHandlers As Dictionary(Of CutType, CutHandler) = [Enum].GetValues(GetType(CutType)).Cast(Of CutType)().ToDictionary(Function(ct) ct, Function(ct) New CutHandler(_curves))
  Private _blankSubtracted As Boolean
  Private _ligandName As String
  Private _sampleName As String
  ''' <summary>
  ''' Stays -1 until SetSubsetIndex is called. SubsetNumber adds one to it for display.
  ''' </summary>
  Private _subsetIndex As Integer = -1
  ''' <summary>
  ''' Names of the XML sections. "Curve" and "Blanks" get a running index appended (Curve0, Curve1,
  ''' ...) in both Open and Save.
  ''' </summary>
  Private Const _SECTION_CURVE_NAME As String = "CurveName"
  Private Const _SECTION_CURVE As String = "Curve"
  Private Const _SECTION_BLANKS As String = "Blanks"
#End Region

  Friend Sub New()
    MyBase.New()
  End Sub

#Region "Public functions"

  ''' <summary>
  ''' Create a new SampleSubSet with copys of the contained curves.
  ''' </summary>
  ''' <param name="removeExcluded">Exclude curves that has been excluded by the user.</param>
  Friend Function Copy(ByVal removeExcluded As Boolean) As SampleSubSetItem
    ' Makes an independent copy. Curves are cloned rather than shared, and only the settings
    ' fields listed here are carried over.
    Dim newSubsetItem As New SampleSubSetItem
    newSubsetItem._injectionStartAdjustment = _injectionStartAdjustment
    newSubsetItem._injectionStopAdjustment = _injectionStopAdjustment
    newSubsetItem._curveName = _curveName
    newSubsetItem._ligandName = _ligandName
    newSubsetItem._sampleName = _sampleName
    For Each curve As KinCurveItem In _curves
      ' When removeExcluded is True, a curve is skipped only if it is not included. When it is
      ' False, every curve is cloned.
      If Not (removeExcluded And Not curve.Included) Then
        newSubsetItem._curves.Add(curve.Clone)
      End If
    Next
    newSubsetItem._blanks = New List(Of BlankSubSetItem)
    For Each blank As BlankSubSetItem In _blanks
      ' Each blank group is copied with the same filter. A group that ends up with no curves is
      ' dropped, so the copy can have fewer groups than the source.
      Dim clone As BlankSubSetItem = blank.Copy(removeExcluded)
      If clone.Count > 0 Then
        newSubsetItem._blanks.Add(clone)
      End If
    Next
    newSubsetItem._blankSubtracted = _blankSubtracted
    newSubsetItem._subsetIndex = _subsetIndex
    ' The new handlers are built on the copy's own curve list. They receive the old handler as
    ' their second argument.
    newSubsetItem._cutHandlers = _cutHandlers.ToDictionary(Function(kvp) kvp.Key, Function(kvp) New CutHandler(newSubsetItem._curves, kvp.Value))
    Return newSubsetItem
  End Function

  ''' <summary>
  ''' Resets the subset and reloads it from the DataReader for one key (file, sample, ligand,
  ''' temperature, curve name). Failures are appended to message, one line each, and are not thrown.
  ''' The existing blank groups are disposed before the reload.
  ''' </summary>
  Friend Sub Init(ByVal key As SampleDictionaryKey, ByVal dataReader As DataReader, ByRef message As String)
    Dim keywordSampleName As String = ""
    MyBase.Init(key.CurveName)
    For Each blank As BlankSubSetItem In _blanks
      blank.Dispose()
    Next
    _blanks.Clear()
    _ligandName = key.LigandName
    _sampleName = key.SampleName
    _injectionStartAdjustment = 0
    _injectionStopAdjustment = 0
    ' Holds one concentration unit per result file, indexed by file number minus one. A file with
    ' no unit gets "" so that every curve still gets a non-null unit string.
    Dim concUnits(dataReader.NumberOfResultFiles - 1) As String
    For i As Integer = 0 To concUnits.Length - 1
      Dim concUnit As String = dataReader.GetConcentrationUnit(i + 1, Nothing)
      If concUnit Is Nothing Then
        concUnits(i) = ""
      Else
        concUnits(i) = concUnit
      End If
    Next
    Dim dataSelection As New DataSelection
    ' A key file number of -1 adds no file filter, so curves from every result file are read.
    If key.FileNumber <> -1 Then
      dataSelection.AddFileNumber(key.FileNumber)
    End If
    dataSelection.AddCycleASP(CycleASP.GeneralLigAnalyte)
    dataSelection.AddCurve(key.CurveName)
    Dim failedItems As New ArrayList
    For Each ci As CurveItem In dataReader.GetCurves(dataSelection)
      ' A curve is considered only if its cycle is included, its temperature matches the key
      ' exactly, and its first sample injection has a non-blank sample-name keyword.
      If ci.Cycle.IsIncluded AndAlso ci.Temperature = key.Temperature AndAlso IsSampleNameValid(ci, keywordSampleName) Then
        Dim curve As New KinCurveItem(ci, concUnits(ci.Cycle.FileNumber - 1), Util.LigandLevel(ci, dataReader))
        ' Curves from this sample and ligand are included when they are OK. Each one goes to a
        ' blank group or to the sample curves, depending on IsBlank.
        If curve.SampleName = key.SampleName AndAlso curve.Ligand = key.LigandName Then
          If curve.Status = CurveStatus.OK Then
            curve.Included = True
            If curve.IsBlank Then
              AddBlank(curve)
            Else
              _curves.Add(curve)
            End If
          Else
            failedItems.Add(New SampleSubSetItem.FailedCurveItem(ci, curve.Status))
            curve.Dispose()
          End If
        Else
          ' Curves from other series are kept only if they are blanks, and they start out
          ' excluded. IncludeOtherBlank may then switch one on, and the grid lists them as blanks
          ' from other series. Their failures are still reported.
          If curve.IsBlank Then
            If curve.Status = CurveStatus.OK Then
              curve.Included = False
              AddBlank(curve)
            Else
              failedItems.Add(New SampleSubSetItem.FailedCurveItem(ci, curve.Status))
              curve.Dispose()
            End If
          Else
            ' A non-blank curve from another series is not needed here, so it is disposed right
            ' away.
            curve.Dispose()
          End If
        End If
      End If
    Next
    ' Sorting comes before IncludeOtherBlank so that the sample curves are in their final order.
    _curves.Sort()
    IncludeOtherBlank(dataReader)
    If failedItems.Count > 0 Then
      For Each item As SampleSubSetItem.FailedCurveItem In failedItems
        message &= item.ToString(KinAffSettings.MoreThanOneResultFile) & vbCrLf
      Next
    End If
  End Sub

  ''' <summary>
  ''' For each blank group that has curves but none included, this includes the one blank whose
  ''' cumulative cycle number is closest to the average of the sample curves the group accepts. For
  ''' example, accepted samples at cumulative cycles 10 and 20 give an average of 15. Among blanks
  ''' at 5, 14 and 30, the blank at 14 is chosen. A tie keeps the first blank found, because the
  ''' comparison is a strict less-than.
  ''' </summary>
  Private Sub IncludeOtherBlank(ByVal dataReader As DataReader)
    For Each blank In From b As BlankSubSetItem In _blanks Where b.NumberOfIncludedCurves = 0 AndAlso b.Count > 0
      Dim sumCycleNumber As Integer = 0
      Dim noOfCurves As Integer = 0
      For Each curve In _curves
        If blank.TestCurve(curve) Then
          sumCycleNumber += CalculateCumulativeCycleNumber(dataReader, curve)
          noOfCurves += 1
        End If
      Next
      ' If the group accepts no sample curve, there is no average to compare against, so the group
      ' stays fully excluded.
      If noOfCurves <> 0 Then
        Dim averageCycleNumber = sumCycleNumber / noOfCurves
        Dim includedCurve As KinCurveItem = Nothing
        Dim smallestDifference As Double = Double.MaxValue
        For Each baseLineCurve As KinCurveItem In blank
          Dim difference As Double = System.Math.Abs(CalculateCumulativeCycleNumber(dataReader, baseLineCurve) - averageCycleNumber)
          If difference < smallestDifference Then
            includedCurve = baseLineCurve
            smallestDifference = difference
          End If
        Next
        If includedCurve IsNot Nothing Then
          includedCurve.Included = True
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Turns a file and cycle pair into one running cycle count across result files. It adds the
  ''' cycle counts of all earlier files to the curve's own cycle number. For example, file 3, cycle
  ''' 7, with files 1 and 2 holding 40 and 35 cycles, gives 82. This lets cycles from different
  ''' files be compared by distance.
  ''' </summary>
  Private Shared Function CalculateCumulativeCycleNumber(ByVal dataReader As DataReader, ByVal curve As KinCurveItem) As Integer
    Dim cn As Integer = 0
    For i As Integer = 1 To curve.FileNumber - 1
      cn += dataReader.NumberOfCyclesInResultFile(i)
    Next
    cn += curve.CycleNumber
    Return cn
  End Function


  ''' <summary>
  ''' Returns True only when the curve's first sample injection exists and carries a sample-name
  ''' keyword that is not blank. The trimmed value is returned through sampleName.
  ''' </summary>
  Private Function IsSampleNameValid(ByVal curve As CurveItem, ByRef sampleName As String) As Boolean
    Dim firstInjection = curve.FirstSampleInjectionName
    If firstInjection Is Nothing OrElse firstInjection = "" Then
      Return False
    Else
      Dim sampleNameKeyword As KeywordItem = curve.GetKeyword(KeywordType.SampleName, firstInjection)
      If sampleNameKeyword Is Nothing OrElse sampleNameKeyword.Value.Trim = "" Then
        Return False
      Else
        sampleName = sampleNameKeyword.Value.Trim
        Return True
      End If
    End If

  End Function

  ''' <summary>
  ''' Gets a string with all included blank cycle names for the samples.
  ''' The string contains all cycle names separated by ; and is used when saving xml files.
  ''' </summary>
  Friend Function AllIncludedBlankCycleNames() As String
    ' Collects included blank curves from every group, including groups from other series, and
    ' sorts them together before joining.
    Dim cycleNames = ""
    Dim orderedList As ArrayList = New ArrayList
    For Each baseSet As BlankSubSetItem In _blanks
      For Each curve As KinCurveItem In baseSet
        If curve.Included Then
          orderedList.Add(curve)
        End If
      Next
    Next
    If orderedList.Count = 0 Then
      Return ""
    End If
    orderedList.Sort()
    For Each curve As KinCurveItem In orderedList
      cycleNames &= curve.CycleName & ";"
    Next
    ' Removes the trailing ";". The early return above makes sure the string is not empty at this
    ' point.
    cycleNames = cycleNames.Substring(0, cycleNames.Length - 1)
    Return cycleNames
  End Function


  ''' <summary>
  ''' Gets an array with the cycle names of all included curves, in curve order.
  ''' </summary>
  Friend Function SortedIncludedCycleNames() As String()
    ' Returns names in the current order of _curves, which Init sorts. Blank curves are not
    ' included.
    Return _curves.Where(Function(curve) curve.Included).Select(Function(curve) curve.CycleName).ToArray()
  End Function

  ''' <summary>
  ''' Gets the number of curves.
  ''' </summary>
  Friend Function GridRows() As Integer
    Return _curves.Count
  End Function

  ''' <summary>
  ''' Gets the numbers of rows needed in the grid when all blank levels is displayed.
  ''' </summary>
  ''' <remarks>Two rows are added to the total number of rows if the subset contains 
  ''' blanks from other sample series.</remarks>
  Friend Function GridRowsWithBlanks() As Integer
    ' Counts one row for each sample curve and each blank curve. It adds two rows for the "Blanks
    ' from other sample series" heading, which DisplayInGrid spreads over two rows. For example, 5
    ' samples plus 3 blanks, one of them from another series, gives 5 + 3 + 2 = 10.
    Dim blanksFromOtherSeriesFound As Boolean = False

    Dim rows As Integer = _curves.Count
    For Each baselineSet As BlankSubSetItem In _blanks
      For Each curve As KinCurveItem In baselineSet
        rows += 1
        If curve.SampleName <> _sampleName OrElse curve.Ligand <> _ligandName Then
          blanksFromOtherSeriesFound = True
        End If
      Next
    Next
    If blanksFromOtherSeriesFound Then
      rows += 2
    End If
    Return rows
  End Function

  ''' <summary>
  ''' Looks in the sample curves first through the base class. If the base reports no match, it
  ''' tries each blank group and stops at the first group that reports success. Nothing happens if
  ''' no curve matches.
  ''' </summary>
  Friend Overloads Sub SetCurveIncludeState(ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal newIncludeState As Boolean)
    If Not MyBase.SetCurveIncludeState(fileIndex, cycleNumber, newIncludeState) Then
      For Each baseSet As BlankSubSetItem In _blanks
        If baseSet.SetCurveIncludeState(fileIndex, cycleNumber, newIncludeState) Then
          Return
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Takes a ";"-separated list in the form AllIncludedBlankCycleNames produces. Each entry is read
  ''' as a file number, then a hyphen, then a cycle number (for example "1-5;2-3"). An empty string
  ''' does nothing. An entry without a numeric part on each side of the hyphen makes CInt or
  ''' Substring throw.
  ''' </summary>
  Friend Overloads Sub SetCurveIncludeState(ByVal cycleNames As String, ByVal newIncludeState As Boolean)
    If cycleNames <> "" Then
      Dim cycleNamesArr() As String = cycleNames.Split(";"c)
      For Each cyc As String In cycleNamesArr
        Dim separator As Integer = cyc.IndexOf("-")
        Dim fileNumber As Integer = CInt(cyc.Substring(0, separator))
        Dim cycleNumber As Integer = CInt(cyc.Substring(separator + 1))
        SetCurveIncludeState(fileNumber, cycleNumber, newIncludeState)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Applies the state to the sample curves and to every blank group, including blanks from other
  ''' series.
  ''' </summary>
  Friend Overloads Sub SetAllCurvesIncludeState(ByVal newIncludeState As Boolean)
    MyBase.SetAllCurvesIncludeState(newIncludeState)
    For Each bs As BlankSubSetItem In _blanks
      bs.SetAllCurvesIncludeState(newIncludeState)
    Next
  End Sub

  ''' <summary>
  ''' Searches only the sample curves, not the blank groups, and returns the first curve whose name
  ''' matches, or Nothing.
  ''' </summary>
  Public Function GetCurve(ByVal cycleName As String) As KinCurveItem
    For Each curve As KinCurveItem In _curves
      If curve.CycleName = cycleName Then
        Return curve
      End If
    Next
    Return Nothing
  End Function


  ''' <summary>
  ''' Like the name lookup, this searches only the sample curves. It needs both the file number and
  ''' the cycle number to match.
  ''' </summary>
  Friend Function GetCurve(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As KinCurveItem
    For Each curve As KinCurveItem In _curves
      If curve.FileNumber = fileNumber And curve.CycleNumber = cycleNumber Then
        Return curve
      End If
    Next
    Return Nothing
  End Function


  ''' <summary>
  ''' Displays all included curves in the sample subset in the specified chart using the specified color.
  ''' </summary>
  ''' <param name="chart">The chart where the curves should be added.</param>
  ''' <param name="includedColor">The color of the curves.</param>
  ''' <param name="displaySubsetNumberInToolTip">Adds the subset number to the start of each tooltip if true; otherwise tooltips are not changed before displaying.</param>
  Friend Shadows Sub DisplayIncludedInChart(ByVal chart As KinChartControl, _
                                            ByVal includedColor As System.Drawing.Color, _
                                            ByVal displaySubsetNumberInToolTip As Boolean, _
                                            ByVal displayRpts As Boolean)

    ' The tooltip is built for every curve, but only included curves are drawn. The prefix uses
    ' SubsetNumber, so an index of -1 shows "Rmax_0".
    For Each curve As KinCurveItem In _curves
      Dim toolTip As String
      If displaySubsetNumberInToolTip Then
        toolTip = "Rmax_" & SubsetNumber & " " & curve.ToolTip
      Else
        toolTip = curve.ToolTip
      End If
      If curve.Included Then
        curve.DisplayInChart(chart, toolTip, includedColor, displayRpts)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Displays all EXCLUDED curves in the sample subset in the specified chart using the specified color.
  ''' </summary>
  ''' <param name="chart">The chart where the curves should be added.</param>
  ''' <param name="includedColor">The color of the curves.</param>
  ''' <param name="displaySubsetNumberInToolTip">Adds the subset number to the start of each tooltip if true; otherwise tooltips are not changed before displaying.</param>
  Friend Sub DisplayExcludedInChart(ByVal chart As KinChartControl, _
                                    ByVal includedColor As System.Drawing.Color, _
                                    ByVal displaySubsetNumberInToolTip As Boolean)

    ' Report points are never drawn for excluded curves: the last argument is always False.
    For Each curve As KinCurveItem In _curves
      If Not curve.Included Then
        Dim toolTip As String
        If displaySubsetNumberInToolTip Then
          toolTip = "Rmax_" & SubsetNumber.ToString & " " & curve.ToolTip
        Else
          toolTip = curve.ToolTip
        End If
        curve.DisplayInChart(chart, toolTip, includedColor, False)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Displays all included curves and all blank curves in the sample subset
  ''' in the speified chart using the specified color.
  ''' </summary>
  ''' <param name="chart">The chart where cuves should be added.</param>
  ''' <param name="displayColor">The color of the curves.</param>
  ''' <param name="displayBlanks">Adds blank curves to the chart if true.</param>
  Friend Sub DisplayInChart(ByVal chart As KinChartControl, _
                            ByVal displayColor As System.Drawing.Color, _
                            ByVal displayConcentrationSeries As Boolean, _
                            ByVal displayBlanks As Boolean, _
                            ByVal displayAverageBlanks As Boolean)
    ' Sample curves and blanks are shown independently, so a chart can show blanks only. Sample
    ' curves use their own tooltip with no subset prefix.
    If displayConcentrationSeries Then
      For Each curve As KinCurveItem In _curves
        If curve.Included Then
          curve.DisplayInChart(chart, curve.ToolTip, displayColor, False)
        End If
      Next
    End If
    If displayBlanks Then
      DisplayBlanksInChart(chart, displayAverageBlanks)
    End If
  End Sub


  ''' <summary>
  ''' Displays blank curves in the sample subset
  ''' in the speified chart.
  ''' </summary>
  ''' <param name="chart">The chart where cuves should be added.</param>
  ''' <param name="displayAverageBlanks">Adds average blank curves to the chart if true.</param>
  Friend Sub DisplayBlanksInChart(ByVal chart As KinChartControl, _
                            ByVal displayAverageBlanks As Boolean)
    ' Every blank curve is drawn, whether included or not. Averages are drawn only for groups that
    ' have at least one included curve, because a group with none has nothing to average.
    For Each bs As BlankSubSetItem In _blanks
      bs.DisplayInChart(chart, False)
    Next
    If displayAverageBlanks Then
      For Each bs As BlankSubSetItem In _blanks
        If bs.NumberOfIncludedCurves > 0 Then
          bs.DisplayAverageInChart(chart)
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Only included curves add points. The chart-id overload below does the same for a chart
  ''' identified by number.
  ''' </summary>
  Friend Sub DisplayRptResponseVsMolarConcentration(ByVal chart As KinChartControl, ByVal color As Drawing.Color)
    For Each curve As KinCurveItem In _curves
      If curve.Included Then
        curve.DisplayRptResponseVsConcentration(chart, color)
      End If
    Next
  End Sub

  Public Sub DisplayRptResponseVsMolarConcentration(ByVal chartId As Integer, ByVal color As Drawing.Color)
    For Each curve As KinCurveItem In _curves
      If curve.Included Then
        curve.DisplayRptResponseVsConcentration(chartId, color)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Displays the sample subset information in the wizard grid.
  ''' </summary>
  ''' <param name="mode">The mode the grid is being displayed in.</param>
  ''' <param name="wizardGrid">The grid where the information should be displayed.</param>
  ''' <param name="rowIndex">The start index in the grid.</param>
  ''' <param name="subsetIndex">The index of this subset in relation to all the other subsets.</param>
  Friend Overloads Sub DisplayInGrid(ByVal mode As EnumsAndHelp.WizardGridMode, _
                                     ByVal wizardGrid As WizardGridControl, _
                                     ByRef rowIndex As Integer, _
                                     ByVal subsetIndex As Integer, _
                                     ByVal displayBlanks As Boolean, _
                                     ByVal resizeGrid As Boolean, _
                                     ByVal readOnlyMode As Boolean, _
                                     ByVal multipleRmax As Boolean)
    ' Sample curves and this series' own blanks are sorted together into one block. Blanks from
    ' other series are sorted separately and listed after a heading. rowIndex is passed ByRef and
    ' ends one past the last row written, so the caller can place the next subset below.
    Dim list As New ArrayList
    Dim blanksFromOtherSeries As New ArrayList
    For Each baseline As KinCurveItem In _curves
      list.Add(baseline)
    Next
    If displayBlanks Then
      For Each bs As BlankSubSetItem In _blanks
        For Each baseline As KinCurveItem In bs
          If baseline.SampleName = _sampleName AndAlso _
                  baseline.Ligand = _ligandName Then
            list.Add(baseline)
          Else
            blanksFromOtherSeries.Add(baseline)
          End If
        Next
      Next
    End If
    list.Sort()
    blanksFromOtherSeries.Sort()

    With wizardGrid.Grid
      .BeginUpdate()
      wizardGrid.DisplayHeader(mode, multipleRmax)
      ' Column 1 is editable only when the grid is not read-only.
      wizardGrid.Grid.ColStyles.Item(1).Enabled = Not readOnlyMode
      ' Resize the grid if it is the first subset.
      If resizeGrid Then
        ' The row count is set only when resizeGrid is True. In that case it matches
        ' GridRowsWithBlanks: two extra rows for the heading when there are blanks from other
        ' series.
        If displayBlanks Then
          If blanksFromOtherSeries.Count = 0 Then
            .RowCount = list.Count
          Else
            .RowCount = list.Count + blanksFromOtherSeries.Count + 2
          End If
        Else
          .RowCount = list.Count
        End If
      End If

      ' Add the items to the grid.
      For Each item As KinCurveItem In list
        item.DisplayInGrid(wizardGrid.Grid, rowIndex, subsetIndex, _curveName)
        rowIndex += 1
      Next
      If displayBlanks And blanksFromOtherSeries.Count > 0 Then
        ' Merges two rows across all columns for the heading, with a separate two-row merge in
        ' column 1. That is why rowIndex moves on by two.
        .Model.CoveredRanges.Add(GridRangeInfo.Cells(rowIndex, 2, rowIndex + 1, .ColCount))
        .Model.CoveredRanges.Add(GridRangeInfo.Cells(rowIndex, 1, rowIndex + 1, 1))
        .Item(rowIndex, 2).VerticalAlignment = GridVerticalAlignment.Bottom
        .Item(rowIndex, 2).HorizontalAlignment = GridHorizontalAlignment.Left
        .Item(rowIndex, 2).Font.Bold = True
        .Item(rowIndex, 2).Text = "Blanks from other sample series"
        rowIndex += 2

        For Each item As KinCurveItem In blanksFromOtherSeries
          item.DisplayInGrid(wizardGrid.Grid, rowIndex, subsetIndex, _curveName)
          rowIndex += 1
        Next
      End If
      ' Row heights are fitted after all rows are written. EndUpdate then releases the batched
      ' update started by BeginUpdate.
      .Model.RowHeights.ResizeToFit(GridRangeInfo.Table)
      .EndUpdate()
      .Refresh()
    End With
  End Sub


  ''' <summary>
  ''' Displays the sample subset information in the wizard grid.
  ''' </summary>
  ''' <param name="mode">The mode the grid is being displayed in.</param>
  ''' <param name="wizardGrid">The grid where the information should be displayed.</param>
  ''' <param name="rowIndex">The start index in the grid.</param>
  ''' <param name="subsetIndex">The index of this subset in relation to all the other subsets.</param>
  Friend Sub DisplaySamplesAndOwnBlanksInGrid(ByVal mode As EnumsAndHelp.WizardGridMode, _
                                              ByVal wizardGrid As WizardGridControl, _
                                              ByRef rowIndex As Integer, _
                                              ByVal subsetIndex As Integer, _
                                              ByVal readOnlyMode As Boolean, _
                                              ByVal multipleRmax As Boolean)
    ' Same layout as DisplayInGrid with displayBlanks on, but without the blanks from other series
    ' and without resizing. The caller must have set a row count large enough.
    Dim list As List(Of KinCurveItem) = _curves.ToList
    For Each bs As BlankSubSetItem In _blanks
      For Each baseline As KinCurveItem In bs
        If baseline.SampleName = _sampleName AndAlso _
                baseline.Ligand = _ligandName Then
          list.Add(baseline)
        End If
      Next
    Next
    list.Sort()

    With wizardGrid.Grid
      .BeginUpdate()
      wizardGrid.DisplayHeader(mode, multipleRmax)
      wizardGrid.Grid.ColStyles.Item(1).Enabled = Not readOnlyMode

      For Each item As KinCurveItem In list
        item.DisplayInGrid(wizardGrid.Grid, rowIndex, subsetIndex, _curveName)
        rowIndex += 1
      Next
      .Model.RowHeights.ResizeToFit(GridRangeInfo.Table)
      .EndUpdate()
      .Refresh()
    End With
  End Sub

  ''' <summary>
  ''' Displays all curves from other series in the wizard grid.
  ''' </summary>
  ''' <param name="mode">The mode the grid is being displayed in.</param>
  ''' <param name="wizardGrid">The grid where the information should be displayed.</param>
  ''' <param name="rowIndex">The start index in the grid.</param>
  ''' <param name="subsetIndex">The index of this subset in relation to all the other subsets.</param>
  Friend Sub DisplayOtherBlanksInGrid(ByVal mode As EnumsAndHelp.WizardGridMode, _
                                      ByVal wizardGrid As WizardGridControl, _
                                      ByRef rowIndex As Integer, _
                                      ByVal subsetIndex As Integer, _
                                      ByVal readOnlyMode As Boolean, _
                                      ByVal multipleRmax As Boolean, _
                                      ByVal showTitle As Boolean)

    ' Only blanks whose sample name or ligand differs from this series are listed here. The caller
    ' sets showTitle and decides on the two heading rows, and it must allow for them in the row
    ' count.
    Dim blankList As New List(Of KinCurveItem)
    For Each bs As BlankSubSetItem In _blanks
      For Each baseline As KinCurveItem In bs
        If baseline.SampleName <> _sampleName OrElse _
                baseline.Ligand <> _ligandName Then
          blankList.Add(baseline)
        End If
      Next
    Next
    blankList.Sort()

    With wizardGrid.Grid
      .BeginUpdate()
      wizardGrid.DisplayHeader(mode, multipleRmax)
      wizardGrid.Grid.ColStyles.Item(1).Enabled = Not readOnlyMode
      ' Add the items to the grid.
      If blankList.Count > 0 Then
        If showTitle Then
          .Model.CoveredRanges.Add(GridRangeInfo.Cells(rowIndex, 2, rowIndex + 1, .ColCount))
          .Model.CoveredRanges.Add(GridRangeInfo.Cells(rowIndex, 1, rowIndex + 1, 1))
          .Item(rowIndex, 2).VerticalAlignment = GridVerticalAlignment.Bottom
          .Item(rowIndex, 2).HorizontalAlignment = GridHorizontalAlignment.Left
          .Item(rowIndex, 2).Font.Bold = True
          .Item(rowIndex, 2).Text = "Blanks from other sample series"
          rowIndex += 2
        End If
        For Each item As KinCurveItem In blankList
          item.DisplayInGrid(wizardGrid.Grid, rowIndex, subsetIndex, _curveName)
          rowIndex += 1
        Next
      End If
      .Model.RowHeights.ResizeToFit(GridRangeInfo.Table)
      .EndUpdate()
      .Refresh()
    End With
  End Sub

#End Region

#Region "Private and friend functions"
  ''' <summary>
  ''' Add a blank.
  ''' </summary>
  ''' <param name="blankCurve">The curve to add.</param>
  ''' <remarks>First tries to add the curve to an existing blank group that accepts it. 
  ''' If none is found a new group is created.</remarks>
  Private Sub AddBlank(ByVal blankCurve As KinCurveItem)
    ' A curve joins the first existing group whose TestCurve accepts it. Otherwise it starts a new
    ' group sized by the curve's injection count. A later curve that fits two groups therefore
    ' always ends up in the earlier one.
    Dim matchFound As Boolean = False
    For Each bs As BlankSubSetItem In _blanks
      If bs.TestCurve(blankCurve) Then
        bs.AddCurve(blankCurve)
        matchFound = True
        Exit For
      End If
    Next
    If Not matchFound Then
      Dim newBaseline As New BlankSubSetItem(blankCurve.NoInjections)
      newBaseline.AddCurve(blankCurve)
      _blanks.Add(newBaseline)
    End If
  End Sub

  Friend Function GetCutHandler(ByVal cutHandlerType As CutType) As CutHandler
    ' Every CutType has an entry from the field initializer or from Copy, so any enum value can be
    ' looked up.
    Return _cutHandlers(cutHandlerType)
  End Function

  ''' <summary>
  ''' Subtracts from each sample curve the average of the first blank group that accepts it and has
  ''' included curves. Curves with no such group are added to errorMessage as indented names, one
  ''' per line. When blanks are kept, PrepareForSubtraction runs on every curve first.
  ''' </summary>
  Friend Sub PerformBlankSubtraction(ByRef errorMessage As String, Optional ByVal removeBlanksAfterBlankSubtraction As Boolean = True)
    If Not removeBlanksAfterBlankSubtraction Then
      For Each curve As KinCurveItem In _curves
        curve.PrepareForSubtraction()
      Next
    End If

    Dim blankCount As Integer = 0
    For Each bs As BlankSubSetItem In _blanks
      blankCount += bs.NumberOfIncludedCurves()
    Next
    ' With no included blank in any group, nothing is subtracted, no names are reported, and
    ' _blankSubtracted keeps its value.
    If blankCount = 0 Then
      Return
    End If
    For Each curve As KinCurveItem In _curves
      Dim matchFound As Boolean = False
      For Each bs As BlankSubSetItem In _blanks
        If bs.TestCurve(curve) AndAlso bs.NumberOfIncludedCurves > 0 Then
          curve.Subtract(bs.Average)
          matchFound = True
          Exit For
        End If
      Next
      If Not matchFound Then
        errorMessage += "  " & curve.Name(False, 0, "") & vbCrLf
      Else
        ' _blankSubtracted is set as soon as any single curve is subtracted, even if others had no
        ' matching blank.
        _blankSubtracted = True
      End If
    Next
    ' After subtraction the blank groups are disposed and cleared by default. Grid and chart calls
    ' that follow will then show no blanks.
    If removeBlanksAfterBlankSubtraction Then
      For Each bs As BlankSubSetItem In _blanks
        bs.Dispose()
      Next
      _blanks.Clear()
    End If
  End Sub

  Friend Sub UpdateReportPoint(ByVal window As Integer, _
                               ByVal position As Integer, _
                               ByVal relative As EnumsAndHelp.RelativeToInjection)
    For Each curve As KinCurveItem In _curves
      curve.UpdateReportPoint(window, position, relative)
    Next
  End Sub

  ''' <summary>
  ''' Gathers response and concentration pairs from included curves and copies them into new arrays.
  ''' Array.Sort then sorts both arrays by concentration while keeping each pair together. For
  ''' example, concentrations {10, 2.5} with responses {40, 12} become {2.5, 10} and {12, 40}. With
  ''' no points, both arrays are empty, not Nothing.
  ''' </summary>
  Public Overloads Sub GetResponseVsMolarConcentration(ByRef responses As Double(), _
                                        ByRef molarConcentrations As Double())
    Dim respns As New List(Of Double)
    Dim concs As New List(Of Double)
    For Each curve As KinCurveItem In _curves.Where(Function(c) c.Included)
      curve.GetResponseVsMolarConcentration(respns, concs)
    Next
    ReDim responses(respns.Count - 1)
    Array.Copy(respns.ToArray, responses, responses.Length)
    ReDim molarConcentrations(concs.Count - 1)
    Array.Copy(concs.ToArray, molarConcentrations, molarConcentrations.Length)
    Array.Sort(molarConcentrations, responses)
  End Sub


  ''' <summary>
  ''' Rebuilds the subset from a saved subset section. Curve0, Curve1, ... are read until a section
  ''' is missing, so the numbering must have no gaps. Blank groups are read only in the two screen
  ''' modes, which matches Save. Because the binary reader is shared, curves and blanks must be read
  ''' in the order Save wrote them.
  ''' </summary>
  Friend Overloads Sub Open(ByVal fileNumber As Integer, ByVal ligandName As String, ByVal sampleName As String, _
                            ByVal temperature As Integer, ByVal mode As EnumsAndHelp.KineticsAffinityMode, _
                            ByVal subsetSection As XmlSection, ByVal reader As System.IO.BinaryReader, _
                            ByVal dataReader As DataReader)
    _ligandName = ligandName
    _sampleName = sampleName
    _curveName = subsetSection.GetString(_SECTION_CURVE_NAME)
    Dim key As New SampleDictionaryKey(fileNumber, sampleName, temperature, ligandName, _curveName)
    Dim curveSection As XmlSection
    Dim curveNumber = 0
    Do
      curveSection = subsetSection.GetSection(_SECTION_CURVE & curveNumber.ToString)
      If curveSection Is Nothing Then
        Exit Do
      End If
      Dim curve As New KinCurveItem
      curve.Open(mode, curveSection, reader, dataReader, _curveName)
      _curves.Add(curve)
      curveNumber += 1
    Loop
    ' In other modes the blank sections are not read, so _blanks stays as it was before this call.
    If mode = KineticsAffinityMode.AffinityScreen OrElse mode = KineticsAffinityMode.KineticScreen Then
      Dim baselineNumber = 0
      Dim baselineSection As XmlSection
      Do
        baselineSection = subsetSection.GetSection(_SECTION_BLANKS & baselineNumber.ToString)
        If baselineSection Is Nothing Then
          Exit Do
        End If
        Dim baselineItem As New BlankSubSetItem
        baselineItem.Open(mode, baselineSection, reader, dataReader)
        _blanks.Add(baselineItem)
        baselineNumber += 1
      Loop
    End If
  End Sub

  ''' <summary>
  ''' Writes the curve name, then one numbered section per sample curve, then one per blank group in
  ''' screen modes only. The numbering starts at 0 and counts up by one, which is what Open relies
  ''' on to stop.
  ''' </summary>
  Friend Sub Save(ByVal mode As EnumsAndHelp.KineticsAffinityMode, _
                   ByVal subsetSection As XmlSection, ByVal writer As System.IO.BinaryWriter)
    Dim xDoc As XmlDocument = subsetSection.Document
    subsetSection.AddChildNode(_SECTION_CURVE_NAME, _curveName, XmlSectionValueNodeType.Text)
    Dim curveNumber As Integer = 0
    Dim curveSection As XmlSection
    For Each curve As KinCurveItem In _curves
      curveSection = Util.CreateSection(_SECTION_CURVE & curveNumber.ToString, xDoc)
      curve.Save(mode, curveSection, writer)
      subsetSection.AddChildSection(curveSection)
      curveNumber += 1
    Next
    If mode = KineticsAffinityMode.AffinityScreen OrElse mode = KineticsAffinityMode.KineticScreen Then
      Dim baselineNumber As Integer = 0
      Dim baselineSection As XmlSection
      For Each baseline As BlankSubSetItem In _blanks
        baselineSection = Util.CreateSection(_SECTION_BLANKS & baselineNumber.ToString, xDoc)
        baseline.Save(mode, baselineSection, writer)
        subsetSection.AddChildSection(baselineSection)
        baselineNumber += 1
      Next
    End If
  End Sub

  ''' <summary>
  ''' Updates the injection start and stop time adjustment for all the curves in the subset.
  ''' </summary>
  ''' <param name="startAdjustment">Adjustment of injection start time in seconds.</param>
  ''' <param name="stopAdjustment">Adjustment of injection stop time in seconds.</param>
  Friend Sub UpdateInjectionStartAndStopAdjustment(ByVal startAdjustment As Double, ByVal stopAdjustment As Double)
    ' Stores the new absolute adjustments but passes only the change to the curves and blanks. For
    ' example, going from a start adjustment of 0.5 to 1.5 shifts every curve by 1.0. Calling
    ' again with the same values does nothing.
    If startAdjustment <> _injectionStartAdjustment OrElse stopAdjustment <> _injectionStopAdjustment Then
      Dim deltaStart As Double = startAdjustment - _injectionStartAdjustment
      Dim deltaStop As Double = stopAdjustment - _injectionStopAdjustment
      _injectionStartAdjustment = startAdjustment
      _injectionStopAdjustment = stopAdjustment
      MyBase.UpdateInjectionStartAndStopAdjustment(deltaStart, deltaStop)
      For Each bs As BlankSubSetItem In _blanks
        bs.UpdateInjectionStartAndStopAdjustment(deltaStart, deltaStop)
      Next
    End If
  End Sub

  Friend Sub SetSubsetIndex(ByVal newIndex As Integer)
    _subsetIndex = newIndex
  End Sub

  ''' <summary>
  ''' Checks that the stop times of the given injection, across included curves, span less than
  ''' 0.75. For example, 120.2 and 120.8 give 0.6, so the result is True. With no included curves,
  ''' min stays above max and the result is False.
  ''' </summary>
  Friend Function IsMaxInjectionStopTimeDifferenceValid(ByVal injectionIndex As Integer) As Boolean
    Dim maxStopTime As Double = Double.MinValue
    Dim minStopTime As Double = Double.MaxValue
    Dim stopTime As Double
    For Each curve As KinCurveItem In _curves
      If curve.Included Then
        stopTime = curve.InjectionStopTime(injectionIndex)
        If stopTime < minStopTime Then
          minStopTime = stopTime
        End If
        If stopTime > maxStopTime Then
          maxStopTime = stopTime
        End If
      End If
    Next
    If minStopTime <= maxStopTime Then
      Return maxStopTime - minStopTime < 0.75
    End If
    Return False
  End Function

  ''' <summary>
  ''' Returns the mean stop time of the given injection over included curves, or NaN when no curve
  ''' is included.
  ''' </summary>
  Friend Function CalculateAverageInjectionStopTime(ByVal injectionIndex As Integer) As Double
    Dim total As Double
    Dim included As Integer
    For Each curve As KinCurveItem In _curves
      If curve.Included Then
        total += curve.InjectionStopTime(injectionIndex)
        included += 1
      End If
    Next
    If included > 0 Then
      Return total / included
    Else
      Return Double.NaN
    End If
  End Function

  ''' <summary>
  ''' Besides the base comparison, the other subset must also be a SampleSubSetItem with the same
  ''' number of blank groups. Groups are compared in pairs by position, so the same groups in a
  ''' different order count as not equal.
  ''' </summary>
  Friend Overrides Function ContainsEqualCurvesAs(ByVal otherSubSet As SubSetItem, ByVal onlyIncluded As Boolean) As Boolean
    If Not MyBase.ContainsEqualCurvesAs(otherSubSet, onlyIncluded) Then
      Return False
    End If
    Dim otherSampleSet As SampleSubSetItem = TryCast(otherSubSet, SampleSubSetItem)
    If otherSampleSet Is Nothing OrElse _blanks.Count <> otherSampleSet._blanks.Count Then
      Return False
    End If
    For i As Integer = 0 To _blanks.Count - 1
      If Not _blanks(i).ContainsEqualCurvesAs(otherSampleSet._blanks(i), onlyIncluded) Then
        Return False
      End If
    Next
    Return True
  End Function

  Friend Overrides Function CreateCurveHashSet() As System.Collections.Generic.HashSet(Of KinCurveItem)
    Dim curves = MyBase.CreateCurveHashSet()
    ' Combines sample curves and all blank curves into one set. A curve that appears in both
    ' collapses to one entry.
    Return New HashSet(Of KinCurveItem)(curves.Concat(_blanks.SelectMany(Function(s) s.CreateCurveHashSet())))
  End Function

  ''' <summary>
  ''' Reads the value from the first sample curve only and parses it with the invariant culture. It
  ''' returns an empty Nullable when there are no curves or the text does not parse.
  ''' </summary>
  Friend Function GetMolecularWeight() As Nullable(Of Double)
    If _curves.Count > 0 Then
      Dim mwString = _curves(0).GetMolecularWeight()
      Dim mw As Double = 0R
      If Double.TryParse(mwString, NumberStyles.Float, NumberFormatInfo.InvariantInfo, mw) Then
        Return mw
      End If
    End If
    Return New Nullable(Of Double)
  End Function

#End Region

#Region "Class properties"
  Friend ReadOnly Property BlankSubtracted() As Boolean
    Get
      Return _blankSubtracted
    End Get
  End Property

  ''' <summary>
  ''' Computes the count each time it is read, by rebuilding the response arrays from the included
  ''' curves.
  ''' </summary>
  Friend ReadOnly Property NumberOfValidReportPoints As Integer
    Get
      Dim responses() As Double = Nothing
      Dim concentrations() As Double = Nothing
      GetResponseVsMolarConcentration(responses, concentrations)
      Return responses.Length
    End Get
  End Property

  Friend ReadOnly Property InjectionStartAdjustment() As Double
    Get
      Return _injectionStartAdjustment
    End Get
  End Property

  Friend ReadOnly Property InjectionStopAdjustment() As Double
    Get
      Return _injectionStopAdjustment
    End Get
  End Property

  Public ReadOnly Property SubsetIndex() As Integer
    Get
      Return _subsetIndex
    End Get
  End Property

  Friend ReadOnly Property SubsetNumber() As Integer
    Get
      Return _subsetIndex + 1
    End Get
  End Property

  ''' <summary>
  ''' Returns the largest injection count among the sample curves, ignoring blanks, or -1 when there
  ''' are no curves.
  ''' </summary>
  Friend ReadOnly Property MaxNoInjections() As Integer
    Get
      Dim max = -1
      For Each curve As KinCurveItem In _curves
        If curve.NoInjections > max Then
          max = curve.NoInjections
        End If
      Next
      Return max
    End Get
  End Property

#End Region

#Region "IDisposable Support"

  ''' <summary>
  ''' Blank groups are disposed only on an explicit dispose and only once. The base dispose runs
  ''' afterwards for the sample curves and shared state.
  ''' </summary>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        For Each baselineSet As BlankSubSetItem In _blanks
          baselineSet.Dispose()
        Next
      End If
      MyBase.Dispose(disposing)
    End If
  End Sub

#End Region

End Class
