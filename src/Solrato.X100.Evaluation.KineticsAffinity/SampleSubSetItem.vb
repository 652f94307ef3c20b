' Loads, edits and displays one sample series: the curves of one curve name and temperature whose
' sample name matches, plus blank curves that are sorted into BlankSubSetItem groups. Init fills
' the sample curve list inherited from SubSetItem and the blank groups from a DataReader.
' PerformBlankSubtraction then subtracts a blank average from each sample curve and discards the
' groups. X-axis cuts are kept as strings on a stack and can be replayed in order with Cut(). Save
' and Open persist the curve name and the sample curves as numbered child sections.
Imports System.Drawing
Imports System.Text

Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.XmlManagement

''' <summary>
''' Sample curves and the curve name live in the inherited _curves and _curveName members. Blank
''' curves are kept apart in _blanks until subtraction.
''' </summary>
Public Class SampleSubSetItem
    Inherits SubSetItem

    ' Constants
    Private Const _SECTION_CURVE_NAME As String = "CurveName"
    Private Const _SECTION_CURVE As String = "Curve"

    ' Private variables
    Private _injectionStartAdjustment As Double = 0.0
    ''' <summary>
    ''' Blank groups are emptied and disposed by PerformBlankSubtraction and by Init. Copy keeps
    ''' only groups that still hold curves.
    ''' </summary>
    Private _blanks As New List(Of BlankSubSetItem)
    ''' <summary>
    ''' Each entry has the form "cycle;cycle:from:to", with the newest cut on top. Cut() replays the
    ''' whole stack oldest first.
    ''' </summary>
    Private _cuts As New Stack
    ''' <summary>
    ''' Set once at least one sample curve has had a blank average subtracted.
    ''' </summary>
    Private _blankSubtracted As Boolean = False
    Private _sampleName As String
    ''' <summary>
    ''' Stays -1 until SetSubsetIndex is called. SubsetNumber adds one to give the one-based number
    ''' used in tooltips.
    ''' </summary>
    Private _subsetIndex As Integer = -1


#Region " Constructors / Initial data "

    Friend Sub New()
        'Nothing
    End Sub

    ''' <summary>
    ''' The copy starts with a new empty cut stack and no sample name. Only the fields assigned
    ''' below carry over, and curves are cloned rather than shared.
    ''' </summary>
    Friend Function Copy(ByVal removeExcluded As Boolean) As SampleSubSetItem
        Dim item As New SampleSubSetItem

        item._injectionStartAdjustment = _injectionStartAdjustment
        item._curveName = _curveName
        For Each curve As KinCurveItem In _curves
            ' A curve is skipped only when removeExcluded is set and the curve is excluded. With
            ' removeExcluded False, every curve is cloned.
            If Not (removeExcluded And Not curve.Included) Then item._curves.Add(curve.Clone)
        Next

        item._blanks = New List(Of BlankSubSetItem)
        Dim newBlank As BlankSubSetItem
        For Each blank As BlankSubSetItem In _blanks
            newBlank = blank.Copy(removeExcluded)
            ' A blank group left with no curves after its own copy is dropped, so the copy never
            ' holds empty groups.
            If (newBlank.Count > 0) Then item._blanks.Add(newBlank)
        Next

        item._blankSubtracted = _blankSubtracted
        item._subsetIndex = _subsetIndex

        Return item
    End Function

    ''' <summary>
    ''' Rebuilds the series from the reader. Curves that fail their status check are disposed and
    ''' described, one per line, appended to the ByRef message.
    ''' </summary>
    Friend Overloads Sub Init(ByVal sampleName As String, ByVal temperature As Integer, ByVal curveName As String, ByVal dataReader As DataReader, ByRef message As String)
        Const _EMPTY_SAMPLE_NAME As String = ""

        Dim sampleInjectionName As String = _EMPTY_SAMPLE_NAME
        Dim failedCurves As New ArrayList
        Dim curve As KinCurveItem
        Dim curveSampleName As String
        Dim concUnits() As String
        Dim failedCurve As FailedCurveItem
        Dim conc As String

        Init(curveName)

        ' Old blank groups are disposed before reloading, so a second Init does not mix stale
        ' blanks with new ones.
        For Each blank As BlankSubSetItem In _blanks
            blank.Dispose()
        Next
        _blanks.Clear()

        _sampleName = sampleName

        ' The unit of concentration depends upon the file index.
        ReDim concUnits(dataReader.NumberOfResultFiles - 1)
        For fileIndex As Integer = 0 To concUnits.Length - 1
            conc = dataReader.GetConcentrationUnit(fileIndex + 1, Nothing)
            If (conc Is Nothing) Then
                concUnits(fileIndex) = ""
            Else
                concUnits(fileIndex) = conc
            End If
        Next

        ' Get the required curves.
        Dim dataSelection As New DataSelection
        ' read data for all cycles
        dataSelection.AddCycleASP(CycleASP.All)
        ' read data for all selected curve
        dataSelection.AddCurve(curveName)

        For Each curveItem As CurveItem In dataReader.GetCurves(dataSelection)
            ' Only cycles marked included and run at the requested temperature are considered.
            If (curveItem.Cycle.IsIncluded AndAlso curveItem.Temperature = temperature) Then
                ' Curves without a first sample injection name, or whose sample name keyword is
                ' blank, are skipped silently and are not reported as failed.
                If (IsSampleNameValid(curveItem, sampleInjectionName)) Then
                    ' Sample names differ between files.
                    curve = New KinCurveItem(curveItem, concUnits(curveItem.Cycle.FileNumber - 1))
                    curveSampleName = curve.SampleName

                    ' Curves of this sample with OK status are included. Blanks go to a blank
                    ' group and all others go to the sample list.
                    If (curveSampleName = sampleName) Then
                        If (curve.Status = EnumsAndHelp.CurveStatus.OK) Then
                            curve.Included = True
                            If (curve.IsBlank) Then
                                AddBlank(curve)
                            Else
                                _curves.Add(curve)
                            End If
                        Else
                            failedCurves.Add(New FailedCurveItem(curveItem, curve.Status))
                            curve.Dispose()
                        End If
                    ElseIf (curve.IsBlank) Then
                        If (curve.Status = EnumsAndHelp.CurveStatus.OK) Then
                            curve.Included = False
                            AddBlank(curve)
                        Else
                            failedCurves.Add(New FailedCurveItem(curveItem, curve.Status))
                            curve.Dispose()
                        End If
                    Else
                        ' Non-blank curves of other samples are not kept.
                        curve.Dispose()
                    End If

                End If
            End If
        Next

        ' Sorting uses KinCurveItem's own comparison. SortedCycleNames and the grid rely on this
        ' order.
        _curves.Sort()

        ' The file number is shown in each line only when there is more than one result file.
        If (failedCurves.Count > 0) Then
            For Each failedCurve In failedCurves
                message &= failedCurve.ToString(KinAffSettings.MoreThanOneResultFile) & vbCrLf
            Next
        End If

    End Sub


#End Region

#Region " Public functions "


#End Region

#Region " Internal functions "

    ''' <summary>
    ''' Returns False when the curve has no first sample injection name, or when the sample name
    ''' keyword for it is missing or blank. On success, the trimmed name is written to the ByRef
    ''' argument.
    ''' </summary>
    Private Function IsSampleNameValid(ByVal curve As CurveItem, ByRef sampleName As String) As Boolean
        ' Check that the name of the first sample injection has been defined.
        Dim sampleInjectionName As String = curve.FirstSampleInjectionName()
        If (sampleInjectionName Is Nothing OrElse sampleInjectionName = "") Then
            Return False
        End If

        ' Check that there is a sample name.
        Dim keyword As KeywordItem = curve.GetKeyword(KeywordType.Injection_Parameters_Sample_Name, sampleInjectionName)
        If (keyword Is Nothing OrElse keyword.Value.Trim() = "") Then
            Return False
        End If

        sampleName = keyword.Value.Trim()
        Return True

    End Function

    ''' <summary>
    ''' Collects the included curves of all blank groups, sorts them, and joins their cycle names
    ''' with ";". Two blanks give, for example, "1-3;1-7". Returns "" when no blank curve is
    ''' included.
    ''' </summary>
    Friend Function AllIncludedBlankCycleNames() As String

        Dim names As String = ""
        Dim blankCurves As New ArrayList

        For Each subset As BlankSubSetItem In _blanks
            For Each curve As KinCurveItem In subset
                If (curve.Included) Then
                    blankCurves.Add(curve)
                End If
            Next
        Next

        If (blankCurves.Count = 0) Then
            Return ""
        Else
            blankCurves.Sort()

            For Each curve As KinCurveItem In blankCurves
                names &= curve.CycleName & ";"
            Next
            ' Drops the trailing ";" added after the last name.
            names = names.Substring(0, names.Length - 1)

            Return names
        End If
    End Function

    ''' <summary>
    ''' Names follow the current _curves order, which Init leaves sorted. With no curves, the array
    ''' is empty.
    ''' </summary>
    Friend Function SortedCycleNames() As String()
        Dim names(Me._curves.Count - 1) As String
        Dim curve As KinCurveItem

        For i As Integer = 0 To Me._curves.Count - 1
            curve = Me._curves.Item(i)
            names(i) = curve.CycleName
        Next

        Return names
    End Function

    ''' <summary>
    ''' Applies one cut string of the form "cycles:from:to", for example "1-2;1-5:100:250". Each
    ''' listed cycle found among the sample curves gets XCut(100, 250); blank curves are not
    ''' searched. The result lists only the found cycles and keeps the original from and to text, so
    ''' if only 1-5 exists it returns "1-5:100:250". It returns Nothing when none is found.
    ''' </summary>
    Private Function Cut(ByVal cutString As String) As String
        Dim ret As String
        Dim cycles As String
        Dim crv As KinCurveItem
        Dim cutCycles As String = ""
        Dim newList() As String
        Dim fromMs, toMs As Double

        newList = cutString.Split(":"c)
        cycles = newList(0)
        ' Val reads the leading number, so text that is not numeric becomes 0 rather than raising
        ' an error.
        fromMs = Val(newList(1))
        toMs = Val(newList(2))

        Dim list() As String = cycles.Split(";"c)

        For Each cy As String In list
            crv = Me.GetCurve(cy)
            If (crv IsNot Nothing) Then
                crv.XCut(fromMs, toMs)
                cutCycles &= cy & ";"
            End If
        Next

        If cutCycles <> "" Then
            cutCycles = cutCycles.Substring(0, cutCycles.Length - 1)
        End If

        If (cutCycles = "") Then
            ret = Nothing
        Else
            ret = cutCycles + ":" + newList(1) + ":" + newList(2)
        End If

        Return ret

    End Function

    Friend Sub Cut()
        Dim tmp As New ArrayList
        ' Draining the stack leaves tmp ordered newest first and _cuts empty for the replay below.
        While (_cuts.Count > 0)
            tmp.Add(_cuts.Pop)
        End While

        Dim cutString As String
        Dim cutResult As String

        ' tmp holds the newest cut first, so walking it backwards replays the cuts oldest
        ' first. They are pushed back in their original order, and each entry is replaced by
        ' the result of Cut, which lists only the cycles that were found. A cut that found no
        ' cycle is dropped.
        For i As Integer = tmp.Count - 1 To 0 Step -1
            cutString = CStr(tmp.Item(i))
            cutResult = Cut(cutString)
            If (cutResult IsNot Nothing) Then
                _cuts.Push(cutResult)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The cut is applied, and the original string is pushed even when no cycle matched. Only a
    ''' later replay with Cut() drops such entries.
    ''' </summary>
    Friend Sub CutAndPush(ByVal cutString As String)
        Cut(cutString)
        _cuts.Push(cutString)
    End Sub

    ''' <summary>
    ''' Counts sample curves only. DisplayInGrid can use more rows when blanks are shown.
    ''' </summary>
    Friend Function GridRows() As Integer
        Return Me._curves.Count
    End Function

    ''' <summary>
    ''' The sample curves are tried first. Only when the base reports no match are the blank groups
    ''' tried, and the search stops at the first group that accepts the change.
    ''' </summary>
    Friend Overloads Sub SetCurveIncludeState(ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal newIncludeState As Boolean)
        If (Not MyBase.SetCurveIncludeState(fileIndex, cycleNumber, newIncludeState)) Then
            For Each subset As BlankSubSetItem In _blanks
                If (subset.SetCurveIncludeState(fileIndex, cycleNumber, newIncludeState)) Then
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each name must be "file-cycle", split at the first "-". For example, "2-14" gives file 2 and
    ''' cycle 14. An empty string changes nothing.
    ''' </summary>
    Friend Overloads Sub SetCurveIncludeState(ByVal cycleNames As String, ByVal newIncludeState As Boolean)
        If Not cycleNames = "" Then
            Dim names() As String = cycleNames.Split(";"c)
            Dim fileIndex As Integer
            Dim cycleNumber As Integer
            Dim index As Integer

            For Each name As String In names
                index = name.IndexOf("-")
                fileIndex = CInt(name.Substring(0, index))
                cycleNumber = CInt(name.Substring(index + 1))
                SetCurveIncludeState(fileIndex, cycleNumber, newIncludeState)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies the state to the sample curves and to every blank group.
    ''' </summary>
    Friend Overloads Sub SetAllCurvesIncludeState(ByVal newIncludeState As Boolean)
        MyBase.SetAllCurvesIncludeState(newIncludeState)
        For Each subset As BlankSubSetItem In _blanks
            subset.SetAllCurvesIncludeState(newIncludeState)
        Next
    End Sub


    ''' <summary>
    ''' Returns the first sample curve with that cycle name, or Nothing. Blank curves are not
    ''' searched.
    ''' </summary>
    Friend Function GetCurve(ByVal cycleName As String) As KinCurveItem
        For Each curve As KinCurveItem In _curves
            If (curve.CycleName = cycleName) Then
                Return curve
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same linear search as the overload above, matching file number and cycle number together.
    ''' </summary>
    Friend Function GetCurve(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As KinCurveItem
        For Each curve As KinCurveItem In _curves
            If (curve.FileNumber = fileNumber And curve.CycleNumber = cycleNumber) Then
                Return curve
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Only included curves are drawn. With the subset number enabled, index 0 produces a tooltip
    ''' prefix of "Rmax_1 ".
    ''' </summary>
    Friend Overloads Sub DisplayIncludedInChart(ByVal chart As KinChartControl, ByVal includedColor As Color, ByVal displaySubsetNumberInToolTip As Boolean, ByVal displayRpts As Boolean)
        Dim toolTip As String

        For Each curve As KinCurveItem In _curves
            If (displaySubsetNumberInToolTip) Then
                toolTip = "Rmax_" & CStr(SubsetNumber) & " " & curve.ToolTip
            Else
                toolTip = curve.ToolTip
            End If

            If (curve.Included) Then
                curve.DisplayInChart(chart, toolTip, includedColor, displayRpts)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws only excluded curves, in the given color and always without report points.
    ''' </summary>
    Friend Overloads Sub DisplayExcludedInChart(ByVal chart As KinChartControl, ByVal includedColor As Color, ByVal displaySubsetNumberInToolTip As Boolean)
        Dim toolTip As String

        For Each curve As KinCurveItem In _curves
            If (Not curve.Included) Then
                If (displaySubsetNumberInToolTip) Then
                    toolTip = "Rmax_" & SubsetNumber.ToString & " " & curve.ToolTip
                Else
                    toolTip = curve.ToolTip
                End If

                curve.DisplayInChart(chart, toolTip, includedColor, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The three flags select independent layers. The average of a blank group is drawn only when
    ''' the group has at least one included curve.
    ''' </summary>
    Friend Overloads Sub DisplayInChart(ByVal chart As KinChartControl, ByVal displayColor As Color, ByVal displayConcentrationSeries As Boolean, ByVal displayBlanks As Boolean, ByVal displayAverageBlanks As Boolean)
        Dim toolTip As String

        If (displayConcentrationSeries) Then
            For Each curve As KinCurveItem In _curves
                toolTip = curve.ToolTip
                If (curve.Included) Then
                    curve.DisplayInChart(chart, toolTip, displayColor, False)
                End If
            Next
        End If

        If (displayBlanks) Then
            For Each blankSubset As BlankSubSetItem In _blanks
                blankSubset.DisplayInChart(chart, False)
            Next
        End If

        If (displayAverageBlanks) Then
            For Each blankSubset As BlankSubSetItem In _blanks
                If (blankSubset.NumberOfIncludedCurves > 0) Then
                    blankSubset.DisplayAverageInChart(chart)
                End If
            Next
        End If
    End Sub

    Friend Sub DisplayRptResponseVsMolarConcentration(ByVal chart As KinChartControl, ByVal color As Drawing.Color)
        For Each curve As KinCurveItem In _curves
            If (curve.Included) Then
                curve.DisplayRptResponseVsConcentration(chart, color)
            End If
        Next
    End Sub

    ''' <summary>
    ''' rowIndex is ByRef and left after the last written row, so callers can place several subsets
    ''' one after another. Blanks whose sample name matches this series are sorted together with the
    ''' sample curves. Other blanks go into a separate section below a two-row header.
    ''' </summary>
    Friend Overloads Sub DisplayInGrid(ByVal mode As EnumsAndHelp.WizardGridMode, ByVal grid As WizardGridControl, ByRef rowIndex As Integer, ByVal subsetIndex As Integer, ByVal displayBlanks As Boolean, ByVal resizeGrid As Boolean)
        Dim curves As New ArrayList
        Dim blanksFromOtherSeries As New ArrayList
        For Each curve As KinCurveItem In _curves
            curves.Add(curve)
        Next
        If (displayBlanks) Then
            For Each blankSubset As BlankSubSetItem In _blanks
                For Each curve As KinCurveItem In blankSubset
                    If (curve.SampleName = _sampleName) Then
                        curves.Add(curve)
                    Else
                        blanksFromOtherSeries.Add(curve)
                    End If
                Next
            Next
        End If
        curves.Sort()
        blanksFromOtherSeries.Sort()

        With grid.Grid
            .BeginUpdate()
            grid.DisplayHeader(mode)

            If (resizeGrid) Then
                If (displayBlanks) Then
                    If (blanksFromOtherSeries.Count = 0) Then
                        .RowCount = curves.Count
                    Else
                        ' Two extra rows hold the header of the other-series section. For example,
                        ' 6 own rows plus 2 other blanks gives 10 rows.
                        .RowCount = curves.Count + blanksFromOtherSeries.Count + 2
                    End If
                Else
                    .RowCount = curves.Count
                End If
            End If

            ' Display the curves and the blanks from this sample series.
            For Each curve As KinCurveItem In curves
                curve.DisplayInGrid(grid.Grid, rowIndex, subsetIndex, _curveName)
                rowIndex += 1
            Next

            ' Display the blanks from other sample series.
            If (displayBlanks And blanksFromOtherSeries.Count > 0) Then
                ' The header text spans two rows across columns 2 to the last column, and column 1
                ' is merged over the same two rows separately.
                .Model.CoveredRanges.Add(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(rowIndex, 2, rowIndex + 1, .ColCount))
                .Model.CoveredRanges.Add(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(rowIndex, 1, rowIndex + 1, 1))
                .Item(rowIndex, 2).VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
                .Item(rowIndex, 2).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
                .Item(rowIndex, 2).Font.Bold = True
                .Item(rowIndex, 2).Text = "Blanks from other sample series"
                .Model.RowHeights.SetSize(rowIndex, 1)
                ' Skips both header rows before writing the other-series blanks.
                rowIndex += 2

                For Each curve As KinCurveItem In blanksFromOtherSeries
                    curve.DisplayInGrid(grid.Grid, rowIndex, subsetIndex, _curveName)
                    rowIndex += 1
                Next
            End If

            .Model.RowHeights.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Table())
            .EndUpdate()
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Puts the blank into the first group whose TestCurve accepts it. Otherwise it starts a new
    ''' group built from the curve's injection count, so groups are created in the order the blanks
    ''' first appear.
    ''' </summary>
    Private Sub AddBlank(ByVal blankCurve As KinCurveItem)
        Dim curveHasBeenAdded As Boolean = False
        For Each sub_ As BlankSubSetItem In _blanks
            If (sub_.TestCurve(blankCurve)) Then
                sub_.AddCurve(blankCurve)
                curveHasBeenAdded = True
                Exit For
            End If
        Next
        If (Not curveHasBeenAdded) Then
            Dim sub_ As New BlankSubSetItem(blankCurve.NoInjections)
            sub_.AddCurve(blankCurve)
            _blanks.Add(sub_)
        End If
    End Sub

#End Region

#Region " Internal properties "

    ''' <summary>
    ''' Gives the stack object itself to callers. Setting it does not reapply any cuts; call Cut()
    ''' for that.
    ''' </summary>
    Friend Property CutStack() As Stack
        Get
            Return Me._cuts
        End Get
        Set(ByVal Value As Stack)
            Me._cuts = Value
        End Set
    End Property

    Friend ReadOnly Property CutsExist() As Boolean
        Get
            Return 0 < Me._cuts.Count
        End Get
    End Property

    ''' <summary>
    ''' When no blank curve is included anywhere, nothing changes and the blank groups are kept.
    ''' Otherwise each sample curve subtracts the average of the first accepting group that has
    ''' included curves. Each curve without such a group is named on its own line in errorMessage.
    ''' All blank groups are then disposed, so a second call finds no blanks and does nothing.
    ''' </summary>
    Friend Sub PerformBlankSubtraction(ByRef errorMessage As String)
        Dim result As Boolean
        Dim numberOfBlanks As Integer = 0

        For Each blankSet As BlankSubSetItem In _blanks
            numberOfBlanks += blankSet.NumberOfIncludedCurves
        Next

        If (numberOfBlanks <> 0) Then
            For Each curve As KinCurveItem In _curves
                result = False

                For Each sub_ As BlankSubSetItem In _blanks
                    If (sub_.TestCurve(curve) AndAlso sub_.NumberOfIncludedCurves > 0) Then
                        curve.Subtract(sub_.Average())
                        result = True
                        Exit For
                    End If
                Next

                If (Not result) Then
                    errorMessage &= "  " & curve.Name(False, 0, "") & vbCrLf
                Else
                    _blankSubtracted = True
                End If
            Next

            For Each blankSubset As BlankSubSetItem In _blanks
                blankSubset.Dispose()
            Next
            _blanks.Clear()
        End If
    End Sub

    Friend Overloads Sub UpdateReportPoint(ByVal window As Integer, ByVal position As Integer, ByVal relative As EnumsAndHelp.RelativeToInjection)
        For Each curve As KinCurveItem In _curves
            curve.UpdateReportPoint(window, position, relative)
        Next
    End Sub

    ''' <summary>
    ''' Each curve appends its own points to the two lists, so the arrays can hold several points
    ''' per curve.
    ''' </summary>
    Public Overloads Sub GetResponseVsMolarConcentration(ByRef responses() As Double, ByRef molarConcentrations() As Double)
        '
        ' Return all data points in an array sorted 
        ' by ascending concentration.
        '

        Dim molarConcentrationList As New List(Of Double)
        Dim responseList As New List(Of Double)

        For Each curve As KinCurveItem In _curves
            curve.GetResponseVsMolarConcentration(responseList, molarConcentrationList)
        Next

        ReDim responses(responseList.Count - 1)
        Array.Copy(responseList.ToArray, responses, responses.Length)

        ReDim molarConcentrations(molarConcentrationList.Count - 1)
        Array.Copy(molarConcentrationList.ToArray, molarConcentrations, molarConcentrations.Length)
        ' Sorting with keys and items keeps each response paired with its concentration. For
        ' example, concentrations [2, 1] and responses [10, 5] become [1, 2] and [5, 10].
        Array.Sort(molarConcentrations, responses)

    End Sub

    ''' <summary>
    ''' Returns the cuts oldest first and pushes them back in the same order, so the stack is
    ''' unchanged afterwards. Pushing A then B gives ["A", "B"].
    ''' </summary>
    Friend Function GetCutsAsArray() As String()
        Dim arReturn(Me._cuts.Count - 1) As String
        Dim al As New ArrayList

        While (_cuts.Count > 0)
            al.Add(_cuts.Pop)
        End While

        Dim cut As String
        Dim j As Integer = 0

        For i As Integer = al.Count - 1 To 0 Step -1
            cut = CStr(al.Item(i))
            arReturn(j) = cut
            _cuts.Push(cut)
            j += 1
        Next

        Return arReturn
    End Function

    ''' <summary>
    ''' Array order is push order, so the last element ends on top. Cut() then replays every cut on
    ''' the stack, including any already there, and drops cuts that match no cycle.
    ''' </summary>
    Friend Sub SetCutsFromArray(ByVal cuts() As String)
        If (cuts Is Nothing OrElse cuts.Length = 0) Then
            Return
        End If
        For Each cutString As String In cuts
            _cuts.Push(cutString)
        Next
        Cut()
    End Sub

#End Region

#Region " Save / Open "

    ''' <summary>
    ''' Reads Curve0, Curve1 and so on until the first missing index, so a gap in the numbering ends
    ''' loading. Curves are appended to the existing list without clearing it first.
    ''' </summary>
    Friend Sub Open(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal subsetSection As XmlSection)
        _curveName = subsetSection.GetString(_SECTION_CURVE_NAME)
        Dim curveSection As XmlSection
        Dim sectionName As String
        Dim count As Integer = 0

        Do
            sectionName = _SECTION_CURVE & count.ToString
            curveSection = subsetSection.GetSection(sectionName)

            If (curveSection Is Nothing) Then Exit Do

            Dim curve As New KinCurveItem

            curve.Open(mode, curveSection)
            _curves.Add(curve)
            count += 1
        Loop
    End Sub

    ''' <summary>
    ''' Curves are numbered from 0 in list order, matching the loop in Open. Blanks, cuts and the
    ''' injection start adjustment are not written by this method.
    ''' </summary>
    Friend Sub Save(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal subsetSection As XmlSection)
        subsetSection.AddChildNode(_SECTION_CURVE_NAME, _curveName, XmlSectionValueNodeType.DefaultString)

        Dim curveSection As XmlSection
        Dim index As Integer = 0
        Dim sectionName As String

        For Each curve As KinCurveItem In _curves
            sectionName = _SECTION_CURVE & index.ToString
            curveSection = New XmlSection("<" & sectionName & "></" & sectionName & ">")
            curve.Save(mode, curveSection)
            subsetSection.AddChildSection(curveSection)
            index += 1
        Next

    End Sub

    ''' <summary>
    ''' Takes the new absolute value but passes only the change to the curves. Going from 0 to 1.5
    ''' shifts by 1.5, and then going to 1.0 shifts by -0.5. An unchanged value does nothing.
    ''' </summary>
    Friend Sub UpdateInjectionStartAdjustment(ByVal absoluteDelta As Double)
        If Not (absoluteDelta = _injectionStartAdjustment) Then
            Dim delta As Double = absoluteDelta - Me._injectionStartAdjustment
            Me._injectionStartAdjustment = absoluteDelta
            MyBase.UpdateInjectionStartAdjustment(delta)
            For Each subset As BlankSubSetItem In _blanks
                subset.UpdateInjectionStartAdjustment(delta)
            Next
        End If
    End Sub


    Friend Sub SetSubsetIndex(ByVal newIndex As Integer)
        _subsetIndex = newIndex
    End Sub

#End Region

#Region " Internal read only properties "

    Friend ReadOnly Property BlankSubtracted() As Boolean
        Get
            Return _blankSubtracted
        End Get
    End Property

    ''' <summary>
    ''' Builds the full response and concentration arrays on every read and returns their length.
    ''' </summary>
    Friend ReadOnly Property NumberOfValidReportPoints() As Integer
        Get
            Dim responses() As Double = Nothing, molarConcentrations() As Double = Nothing
            Me.GetResponseVsMolarConcentration(responses, molarConcentrations)
            Return responses.Length
        End Get
    End Property

    Friend ReadOnly Property InjectionStartAdjustment() As Double
        Get
            Return _injectionStartAdjustment
        End Get
    End Property

    Friend ReadOnly Property SubsetIndex() As Integer
        Get
            Return _subsetIndex
        End Get
    End Property


    Friend ReadOnly Property SubsetNumber() As Integer
        Get
            Return (_subsetIndex + 1)
        End Get
    End Property

    ''' <summary>
    ''' Returns -1 when there are no sample curves.
    ''' </summary>
    Friend ReadOnly Property MaxNoInjections() As Integer
        Get
            Dim n As Integer = -1
            For Each crv As KinCurveItem In Me._curves
                If crv.NoInjections > n Then n = crv.NoInjections
            Next
            Return n
        End Get
    End Property
#End Region

#Region " Dispose "
    ''' <summary>
    ''' Blank groups are disposed only on an explicit dispose. The disposedValue check keeps a
    ''' repeated call from disposing twice.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                For Each blankSet As BlankSubSetItem In _blanks
                    blankSet.Dispose()
                Next
            End If

            MyBase.Dispose(disposing)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Records the file number, cycle number and a reason text for a curve that was rejected during
    ''' Init.
    ''' </summary>
    Private Class FailedCurveItem

        Private _fileIndex As Integer
        Private _cycleNumber As Integer
        Private _reason As String

        Friend Sub New(ByVal curve As CurveItem, ByVal crvStatus As EnumsAndHelp.CurveStatus)
            _fileIndex = curve.Cycle.FileNumber
            _cycleNumber = curve.Cycle.CycleNumber


            ' A status not listed here leaves the reason as Nothing, and the message then ends
            ' right after "evaluated. ".
            Select Case crvStatus
                Case EnumsAndHelp.CurveStatus.MissingConc
                    _reason = "No concentration exists."

                Case EnumsAndHelp.CurveStatus.FailedToInterpretConc
                    _reason = "The concentration keyword could not be interpreted as a numerical value."

                Case EnumsAndHelp.CurveStatus.FailedToConvertConcToMolar
                    _reason = "The concentration could not be converted to Molar."

                Case EnumsAndHelp.CurveStatus.IncompleteSampleInjection
                    _reason = "The sample injection does not contain a complete dissociation."
            End Select
        End Sub

        ''' <summary>
        ''' With the file index shown, this gives, for example, "File: 2 Cycle: 14 could not be
        ''' evaluated. No concentration exists."
        ''' </summary>
        Friend Function ToString(ByVal displayFileIndex As Boolean) As String
            Dim str As String = ""

            If (displayFileIndex) Then str = "File: " & CStr(_fileIndex) & " "

            str &= "Cycle: " & CStr(_cycleNumber) & " could not be evaluated. " & _reason
            Return str

        End Function
    End Class

End Class
