' Collects blank curves and, for each sample curve, picks a matching blank to subtract from it. A
' blank matches when it has the same curve name and a flow within 0.01. The search prefers the
' nearest earlier included blank in the same file, then the first later one in that file, then the
' same two searches across all files. PerformSubtraction clones each sample and subtracts its
' blank only when every sample found one, then stores the results under the sample's sort key.
' Each blank's include flag, set from the grid, governs both the search and its solid or
' washed-out chart style.
Imports System.Collections.Generic
Imports Solrato.X100.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Grid
Imports System.Drawing

Friend Class BlankSubSetItem
    Implements IDisposable

    ''' <summary>
    ''' Sentinel written into BlankCycleForSubtraction whenever a sample ends up without a blank.
    ''' </summary>
    Friend Const NO_BLANK_CURVE As Integer = -1
    ''' <summary>
    ''' Sorted by the key strings of BlankCurveInfo, so file number and then cycle number lead the
    ''' order; adding a second curve with an identical key throws, since SortedList rejects
    ''' duplicate keys.
    ''' </summary>
    Private _curves As SortedList(Of BlankCurveInfo, ConcCurveItem)
    Friend Sub New()
        MyBase.New()
        _curves = New SortedList(Of BlankCurveInfo, ConcCurveItem)(New BlankComparer())
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Disposes every blank curve held in the list and then empties it; only the managed path
    ''' (disposing True) does any work.
    ''' </summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then

            If disposing Then
                For Each Cycle As ConcCurveItem In _curves.Values
                    Cycle.Dispose()
                Next
                _curves.Clear()

            End If

        End If
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region


    ''' <summary>
    ''' Returns True only when every sample found a blank; otherwise every result is an unsubtracted
    ''' clone marked NO_BLANK_CURVE. Example: three samples with blanks found for two gives 2
    ''' &lt;&gt; 3, so none is subtracted. Results are added by SortKey, so a repeated key, or one
    ''' already in the caller's list, makes Add throw.
    ''' </summary>
    Friend Function PerformSubtraction(ByVal originalSampleCurves As IList(Of ConcCurveItem), _
                                      ByRef blankSubtractedSampleCurves As SortedList(Of String, ConcCurveItem)) As Boolean
        Dim blankCurve As ConcCurveItem = Nothing
        Dim pseudoSubtrResultCurve As ConcCurveItem
        Dim sampleCurve As ConcCurveItem = Nothing
        Dim index As Integer = 0
        Dim blanksFound As Boolean = True

        ' get blank curves for each sample curve, collect them in a list
        Dim blankCurvesList As New ArrayList
        For Each sampleCurve In originalSampleCurves
            ' Besides returning the blank, GetBlankCurve writes the chosen blank cycle and file
            ' into the sample curve itself.
            If Me.GetBlankCurve(sampleCurve, blankCurve) = True Then
                blankCurvesList.Add(blankCurve)
            End If
            index += 1
        Next

        ' check if we have found all blank curve, otherwise do no subtraction
        If blankCurvesList.Count <> originalSampleCurves.Count Then
            ' All-or-nothing: one sample without a blank disables subtraction for the whole set,
            ' and this also guarantees below that list positions line up with the sample order.
            blanksFound = False
        End If

        'calculate the differences between samples and blanks
        index = 0
        For Each sampleCurve In originalSampleCurves
            ' clone method copies data from sampleCurve on new object
            pseudoSubtrResultCurve = sampleCurve.Clone()
            If blanksFound Then
                ' Blanks were appended in sample order and all were found, so position index is
                ' this sample's blank.
                blankCurve = blankCurvesList(index)
                pseudoSubtrResultCurve.Subtract(blankCurve)
            Else            ' no blanks found, habe to show original curves as result of blank subtraction
                ' we do not clone curves that can be removed, so meanwhile it is overkill to perform a check about which object was removed  
                pseudoSubtrResultCurve.BlankCycleForSubtraction = NO_BLANK_CURVE
            End If

            ' Recomputed on the result, so the rate reflects the subtracted data or, when no
            ' blanks were found, the original data.
            pseudoSubtrResultCurve.CalculateInitalRate()
            blankSubtractedSampleCurves.Add(sampleCurve.SortKey, pseudoSubtrResultCurve)
            index += 1
        Next

        Return blanksFound
    End Function

    ''' <summary>
    ''' Tries four searches in order and stops at the first success. Example: a sample at cycle 12
    ''' in file 2, with blanks at cycle 10 in file 1 and cycle 14 in file 2, fails the same-file
    ''' earlier search and gets cycle 14 from the same-file later search. Each failed search writes
    ''' NO_BLANK_CURVE into the sample before a later one overwrites it.
    ''' </summary>
    Friend Function GetBlankCurve(ByVal sampleCurve As ConcCurveItem, ByRef blankCurve As ConcCurveItem) As Boolean
        Dim overallResult As Boolean
        If Me.FindNearestBefore(sampleCurve, True, blankCurve) AndAlso Not IsNothing(blankCurve) Then
            overallResult = True
        ElseIf Me.FindNearestAfter(sampleCurve, True, blankCurve) AndAlso Not IsNothing(blankCurve) Then
            overallResult = True
        ElseIf Me.FindNearestBefore(sampleCurve, False, blankCurve) AndAlso Not IsNothing(blankCurve) Then
            overallResult = True
        ElseIf Me.FindNearestAfter(sampleCurve, False, blankCurve) AndAlso Not IsNothing(blankCurve) Then
            overallResult = True
        Else
            blankCurve = Nothing
            overallResult = False
        End If
        Return overallResult
    End Function


    ' ----------------------------------------------------------------------------
    ' gets the nearest cycle before the sample cycle, optionally in the same evaluation file.
    ' ----------------------------------------------------------------------------
    Private Function FindNearestBefore(ByVal sampleCurve As ConcCurveItem, ByVal inSameFile As Boolean, ByRef blankCurve As ConcCurveItem) As Boolean

        ' prepare return values
        Dim cycle As Integer = 0
        Dim fileNumber As Integer
        ' Starts at MaxValue so the first qualifying blank always beats it.
        Dim nearestCycle As Integer = Integer.MaxValue
        blankCurve = Nothing

        For Each curve As ConcCurveItem In _curves.Values
            If Not curve.Included Then Continue For

            ' Strictly earlier; a blank with the same cycle number as the sample is chosen by
            ' neither search.
            If curve.CycleNumber < sampleCurve.CycleNumber Then

                ' Strict < keeps the first blank met among those at equal distance. Across files,
                ' only cycle distance counts. Example: for a sample at cycle 20, blanks at 15
                ' (file 1) and 18 (file 3) give distances 5 and 2, so 18 wins.
                If Me.TestCurve(sampleCurve, curve) AndAlso _
                    (System.Math.Abs(sampleCurve.CycleNumber - curve.CycleNumber) < nearestCycle) AndAlso _
                    ((sampleCurve.FileNumber = curve.FileNumber) Or (Not inSameFile)) Then

                    cycle = curve.CycleNumber        ' remember blank cycle for subsequent access to results etc.
                    fileNumber = curve.FileNumber
                    nearestCycle = System.Math.Abs(sampleCurve.CycleNumber - curve.CycleNumber)
                    blankCurve = curve
                End If
            End If
        Next

        ' The outcome is recorded on the sample so it carries which blank it was paired with.
        If blankCurve Is Nothing Then
            sampleCurve.BlankCycleForSubtraction = NO_BLANK_CURVE         ' no blank => subtraction is skipped
            Return False
        Else
            sampleCurve.BlankCycleForSubtraction = cycle                  ' blank found
            sampleCurve.BlankFileNumberForSubtraction = fileNumber
            Return True
        End If

    End Function

    ' ----------------------------------------------------------------------------
    ' gets the next cycle after the sample cycle, optionally in the same evaluation file.
    ' ----------------------------------------------------------------------------
    Private Function FindNearestAfter(ByVal sampleCurve As ConcCurveItem, ByVal inSameFile As Boolean, ByRef blankCurve As ConcCurveItem) As Boolean

        ' Returns the first qualifying curve in sort order. Within one file that is the lowest
        ' later cycle; across files the lowest file number comes first, so the result is the first
        ' later cycle in that file.
        blankCurve = Nothing

        For Each curve As ConcCurveItem In _curves.Values

            If Not curve.Included Then Continue For

            If (curve.CycleNumber > sampleCurve.CycleNumber) AndAlso _
                ((sampleCurve.FileNumber = curve.FileNumber) Or (Not inSameFile)) AndAlso _
                TestCurve(sampleCurve, curve) Then

                blankCurve = curve
                sampleCurve.BlankCycleForSubtraction = curve.CycleNumber
                sampleCurve.BlankFileNumberForSubtraction = curve.FileNumber
                Return True
            End If

        Next

        sampleCurve.BlankCycleForSubtraction = NO_BLANK_CURVE
        Return False
    End Function

    ''' <summary>
    ''' Names must match exactly and flows may differ by at most 0.01. Example: 5.00 against 5.005
    ''' passes, 5.00 against 5.02 fails.
    ''' </summary>
    Friend Shared Function TestCurve(ByVal sampleCurve As ConcCurveItem, ByVal blankCurve As ConcCurveItem) As Boolean

        If sampleCurve.CurveName <> blankCurve.CurveName Then
            Return False
        End If

        Const EPSILON As Single = 0.01F
        If (System.Math.Abs(sampleCurve.Flow - blankCurve.Flow) > EPSILON) Then
            Return False
        End If

        Return True

    End Function

    Friend Sub AddBlankCurve(ByVal newBlankCurve As ConcCurveItem, ByVal sampleSeriesInfo As SampleSeriesInformation)
        ' The key takes sample, temperature, ligand, curve and file from the series info, but the
        ' cycle number from the curve.
        Dim key As New BlankCurveInfo(sampleSeriesInfo.Sample, sampleSeriesInfo.Temp, sampleSeriesInfo.Ligand, newBlankCurve.CycleNumber, sampleSeriesInfo.Curve, sampleSeriesInfo.FileNumber)
        _curves.Add(key, newBlankCurve)
    End Sub

    ''' <summary>
    ''' Updates every blank matching file, cycle and name; the include flag then decides whether the
    ''' searches may pick it.
    ''' </summary>
    Friend Function SetCurveIncludeState(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal newIncludeState As Boolean) As Boolean

        For Each curve As ConcCurveItem In _curves.Values
            If (curve.FileNumber = fileNumber And _
                curve.CycleNumber = cycleNumber And _
                curve.CurveName = curveName) Then

                curve.Included = newIncludeState
            End If
        Next

    End Function

    ''' <summary>
    ''' The index is the position in sort order, which equals the row index minus 1 assigned in
    ''' DisplayInGrid.
    ''' </summary>
    Friend Function SetCurveIncludeState(ByVal index As Integer, ByVal includeState As Boolean) As Boolean
        _curves.Values(index).Included = includeState
    End Function


    Friend Function SetBlankCurveDisplayState(ByVal index As Integer, ByVal displayState As Boolean) As Boolean
        _curves.Values(index).Display = displayState
    End Function


    ''' <summary>
    ''' The style follows the passed state rather than the curve's Included flag;
    ''' UpdateBlankCurvesDisplay derives it from Included for all curves.
    ''' </summary>
    Friend Sub BlankCurveDisplayChanged(ByVal curveIndex As Integer, ByVal includeState As Boolean)
        If includeState Then
            _curves.Values(curveIndex).DisplayStyle = EnumsAndHelp.CurveDisplayStyle.SOLID
        Else
            _curves.Values(curveIndex).DisplayStyle = EnumsAndHelp.CurveDisplayStyle.WASHED_OUT
        End If
    End Sub


    Friend Sub UpdateBlankCurvesDisplay()
        For Each curve As ConcCurveItem In _curves.Values
            If curve.Included Then
                curve.DisplayStyle = EnumsAndHelp.CurveDisplayStyle.SOLID
            Else
                curve.DisplayStyle = EnumsAndHelp.CurveDisplayStyle.WASHED_OUT
            End If
        Next
    End Sub

    Friend Sub DisplayInChart(ByVal chart As ConcChartControl)
        Dim label As String
        Dim color As Color

        ' The index also counts hidden curves, so each blank keeps the same color no matter which
        ' others are displayed.
        Dim index As Integer = 0
        For Each curve As ConcCurveItem In _curves.Values

            If curve.Display Then
                ' Example: file 2, cycle 7 gives "#2-7" with several result files, otherwise "#7".
                If CalibrationFreeConcSettings.MoreThanOneResultFile Then      ' differ between Process and other applications
                    label = "#" & curve.FileNumber & "-" & curve.CycleNumber
                Else
                    label = "#" & curve.CycleNumber
                End If
                label = label & " " & curve.CurveName & " Flow: " & curve.Flow & _
                        "(" & CalibrationFreeConcSettings.FlowUnit & ")"

                color = CalibrationFreeConc.GetColor(index)
                curve.DisplayInChart(chart, label, color)
            End If

            index += 1
        Next

    End Sub

    Friend Sub DisplayInGrid(ByVal grid As GridControl)
        ' Data rows start at 1 because row 0 is the header, so RowCount equal to the curve count
        ' yields rows 1 through Count.
        Dim row As Integer = 1

        With grid

            .RowCount = _curves.Count
            For Each curve As ConcCurveItem In _curves.Values
                curve.Index = row - 1

                .Item(row, BlankSettings.BLANK_SETTING_COL_CURVE_TAG).Tag = curve
                ' legend number, minus 1 because haeder row entry is counted
                .Item(row, BlankSettings.BLANK_SETTING_COL_INDEX).Text = row - 1
                .Item(row, BlankSettings.BLANK_SETTING_COL_CHECK).CellType = "CheckBox"
                ' The checkbox values are the strings of True and False, so the Boolean Included
                ' stored as CellValue maps onto checked and unchecked.
                .Item(row, BlankSettings.BLANK_SETTING_COL_CHECK).CheckBoxOptions = New GridCheckBoxCellInfo(True.ToString, False.ToString, "", True)
                .Item(row, BlankSettings.BLANK_SETTING_COL_CHECK).CellValue = curve.Included
                .Item(row, BlankSettings.BLANK_SETTING_COL_FILE).Text = curve.FileNumber
                .Item(row, BlankSettings.BLANK_SETTING_COL_CYCLE).Text = curve.CycleNumber
                .Item(row, BlankSettings.BLANK_SETTING_COL_FLOW).Text = curve.Flow
                .Item(row, BlankSettings.BLANK_SETTING_COL_CURVE).Text = curve.CurveName
                .Item(row, BlankSettings.BLANK_SETTING_COL_TEMP).Text = curve.Temperature

                row += 1
            Next

        End With
    End Sub

    ''' <summary>
    ''' Reuses and clears the caller's list when one is given, otherwise creates one; excluded
    ''' blanks are added in sort order.
    ''' </summary>
    Friend Sub GetExludedBlankCycles(ByRef blankCurveList As List(Of ConcCurveItem))
        If IsNothing(blankCurveList) Then
            blankCurveList = New List(Of ConcCurveItem)
        Else
            blankCurveList.Clear()
        End If

        For Each curve As ConcCurveItem In _curves.Values
            If curve.Included = False Then
                blankCurveList.Add(curve)
            End If
        Next

    End Sub


End Class

' ----------------------------------------------------------------------------
' Key to sort blank curve items with, allows efficient search for flow and cycle criterions.
' ----------------------------------------------------------------------------
Friend Class BlankCurveInfo : Implements IComparable

    ''' <summary>
    ''' Concatenated sort key: file, cycle, then length-prefixed curve, ligand and sample, then
    ''' temperature.
    ''' </summary>
    Private _key As String

    Public Sub New(ByVal sample As String, ByVal temp As Integer, ByVal ligand As String, ByVal cycleNumber As Integer, ByVal curve As String, ByVal file As Integer)
        ' Zero-padding to five digits makes string order match numeric order for values up to five
        ' digits. Example: cycle 7 becomes "00007" and file 2 becomes "00002", so the key starts
        ' "0000200007".
        Dim sCycleNumber As String = cycleNumber.ToString().PadLeft(5, "0"c)
        Dim sFileNumber As String = file.ToString.PadLeft(5, "0"c)
        ' The length prefixes separate the variable-length strings, for example curve "Fc1"
        ' becomes "00003Fc1"; temperature is appended last without padding.
        _key = sFileNumber & sCycleNumber & _
               Len(curve).ToString.PadLeft(5, "0"c) & curve & _
               Len(ligand).ToString.PadLeft(5, "0"c) & ligand & _
               Len(sample).ToString.PadLeft(5, "0"c) & sample & temp.ToString
    End Sub

    Friend ReadOnly Property Key() As String
        Get
            Key = _key
        End Get
    End Property

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

    End Function

End Class

Friend Class BlankComparer : Implements IComparer(Of BlankCurveInfo)

    ''' <summary>
    ''' Orders keys with String.CompareTo, a culture-sensitive string comparison; because the
    ''' numeric parts are zero-padded digits, file and cycle decide the order first.
    ''' </summary>
    Public Function Compare(ByVal x As BlankCurveInfo, ByVal y As BlankCurveInfo) As Integer Implements System.Collections.Generic.IComparer(Of BlankCurveInfo).Compare
        Return x.Key.CompareTo(y.Key)
    End Function
End Class
