' Holds a group of blank kinetic curves that all have the same number of injections. It keeps
' per-injection average start and stop times and an average dissociation end time, and TestCurve
' uses these to decide whether a further curve fits the group. An averaged curve is built lazily
' from the included curves only. AddCurve, SetCurveIncludeState and
' UpdateInjectionStartAndStopAdjustment mark that averaged curve as stale. Open and Save persist
' the group as an XmlSection tree with numbered "Curve" child sections, and each curve's data goes
' through the given binary reader or writer.
Imports System.IO
Imports System.Globalization
Imports Solrato.XmlManagement
Imports Solrato.Data.EvaluationDataManagement

' A blank subset
Friend Class BlankSubSetItem : Inherits SubSetItem

    ''' <summary>
    ''' Number of injections every member curve must have; the parameterless constructor sets -1
    ''' until Open reads the stored value.
    ''' </summary>
    Private _noInjections As Integer

    ' List constaining the average start times for each injection 
    ' in 0-based order.
    Private _averageStartTimes As List(Of Double)

    ''' <summary>
    ''' Average stop time per injection, kept parallel to _averageStartTimes and indexed the same
    ''' way.
    ''' </summary>
    Private _averageStopTimes As List(Of Double)

    ' The average dissociation end time
    Private _averageDissEndTime As Double

    ' The average curve
    Private _average As KinCurveItem

    ' Flag if _average curve is determined or not
    ' (needed for inclusions of pots in blank)
    Private _averageExist As Boolean

    ' Section names for save/load
    Private Const _SECTION_CURVE_NAME As String = "CurveName"
    Private Const _SECTION_CURVE As String = "Curve" ' will be numerated "Curve0", "Curve1", etc
    Private Const _SECTION_NO_INJECTIONS As String = "NoInjections"
    Private Const _SECTION_AVERAGE_START_TIMES As String = "AverageStartTimes"
    Private Const _SECTION_AVERAGE_STOP_TIMES As String = "AverageStopTimes"
    Private Const _SECTION_AVERAGE_DISS_END_TIME As String = "AverageDissEndTime"
    Private Const _SECTION_AVERAGE As String = "Average"
    Private Const _SECTION_AVERAGE_EXIST As String = "AverageExist"

    ''' <summary>
    ''' Joins the per-injection times into one attribute string, e.g. start times 12.5 and 80.25 are
    ''' saved as "12.5|80.25".
    ''' </summary>
    Private Const _TIME_SEPARATOR As Char = "|"c

    Friend Sub New()
        ' -1 stands for an injection count not yet known, and Open overwrites it.
        Me.New(-1)
    End Sub

    Friend Sub New(ByVal noInjections As Integer)
        _noInjections = noInjections
        _averageStartTimes = New List(Of Double)
        _averageStopTimes = New List(Of Double)
        _averageExist = False
    End Sub

    Friend Sub Open(ByVal mode As EnumsAndHelp.KineticsAffinityMode, _
    ByVal blankSetSection As XmlSection, _
    ByVal reader As BinaryReader, _
    ByVal dataReader As DataReader)

        ' Read first because every KinCurveItem.Open below receives the curve name.
        _curveName = blankSetSection.GetString(_SECTION_CURVE_NAME)

        Dim section As XmlSection
        Dim sectionCounter As Integer = 0
        Dim curve As KinCurveItem
        ' Reads Curve0, Curve1, … and stops at the first missing index, so curves load in the
        ' order Save numbered them.
        Do
            section = blankSetSection.GetSection(_SECTION_CURVE & sectionCounter.ToString)
            If section Is Nothing Then
                Exit Do
            End If
            curve = New KinCurveItem
            curve.Open(mode, section, reader, dataReader, _curveName)
            _curves.Add(curve)
            sectionCounter += 1
        Loop

        _noInjections = blankSetSection.GetInteger(_SECTION_NO_INJECTIONS)

        ' Parsed with the invariant culture to match the formatting in Save, so saved files read
        ' back the same on any locale.
        _averageStartTimes = New List(Of Double)( _
            blankSetSection.GetString(_SECTION_AVERAGE_START_TIMES). _
                Split(_TIME_SEPARATOR). _
                Select(Function(s) Double.Parse(s, NumberStyles.Any, NumberFormatInfo.InvariantInfo)) _
            )
        _averageStopTimes = New List(Of Double)( _
            blankSetSection.GetString(_SECTION_AVERAGE_STOP_TIMES). _
                Split(_TIME_SEPARATOR). _
                Select(Function(s) Double.Parse(s, NumberStyles.Any, NumberFormatInfo.InvariantInfo)) _
            )

        _averageDissEndTime = blankSetSection.GetDouble(_SECTION_AVERAGE_DISS_END_TIME)

        ' The average section is optional because Save writes it only when an average curve
        ' exists.
        Dim averageSection As XmlSection = blankSetSection.GetSection(_SECTION_AVERAGE)
        If Not averageSection Is Nothing Then
            _average = New KinCurveItem
            _average.Open(mode, averageSection, reader, dataReader, _curveName)
        Else
            _average = Nothing
        End If

        ' The flag is restored on its own; when it is False, the first call to Average or
        ' DisplayAverageInChart rebuilds the curve.
        _averageExist = blankSetSection.GetBoolean(_SECTION_AVERAGE_EXIST)
    End Sub

    Friend Sub Save(ByVal mode As EnumsAndHelp.KineticsAffinityMode, _
    ByVal blankSetSection As XmlSection, _
    ByVal writer As BinaryWriter)

        ' The owning document is needed to create detached sections, which AddChildSection then
        ' attaches.
        Dim doc As Xml.XmlDocument = blankSetSection.Document

        blankSetSection.AddChildNode(_SECTION_CURVE_NAME, _curveName, XmlSectionValueNodeType.Attribute)

        Dim section As XmlSection

        ' Add first all data curves 
        Dim curvesCounter As Integer = 0
        ' The counter gives the sequential "CurveN" names that the Open loop expects.
        For Each curve As KinCurveItem In _curves
            ' Always create a new section. AddChildSection will clone it.
            section = Util.CreateSection(_SECTION_CURVE & curvesCounter.ToString, doc)
            curve.Save(mode, section, writer)
            blankSetSection.AddChildSection(section)
            curvesCounter += 1
        Next

        blankSetSection.AddChildNode(_SECTION_NO_INJECTIONS, _noInjections)
        blankSetSection.AddChildNode(_SECTION_AVERAGE_START_TIMES, String.Join(_TIME_SEPARATOR, _
            _averageStartTimes.Select(Function(t) t.ToString(NumberFormatInfo.InvariantInfo)).ToArray), _
            XmlSectionValueNodeType.Attribute)

        blankSetSection.AddChildNode(_SECTION_AVERAGE_STOP_TIMES, String.Join(_TIME_SEPARATOR, _
            _averageStopTimes.Select(Function(t) t.ToString(NumberFormatInfo.InvariantInfo)).ToArray), _
            XmlSectionValueNodeType.Attribute)

        blankSetSection.AddChildNode(_SECTION_AVERAGE_DISS_END_TIME, _averageDissEndTime)

        ' Average curve might not exist
        If Not _average Is Nothing Then
            section = Util.CreateSection(_SECTION_AVERAGE, doc)
            _average.Save(mode, section, writer)
            blankSetSection.AddChildSection(section)
        End If

        blankSetSection.AddChildNode(_SECTION_AVERAGE_EXIST, _averageExist)
    End Sub

    ''' <summary>
    ''' Accepts a candidate only if its injection count matches and every injection start and stop
    ''' time, plus the last dissociation end time, lies within the MAX_DIFF tolerances of the stored
    ''' averages. The average lists must already hold _noInjections entries, either from Open or
    ''' from UpdateAverageTimes. The default indexer blankCurve(i) gives the start time of injection
    ''' i, as UpdateAverageTimes also uses it.
    ''' </summary>
    Friend Function TestCurve(ByVal blankCurve As KinCurveItem) As Boolean
        ' Number of injections has to be the same
        If blankCurve.NoInjections <> _noInjections Then
            Return False
        End If

        For i As Integer = 0 To _noInjections - 1
            ' Check if the injection start position is within tolerance (tolerance = 1.5 s / 2 = 0.75 s)
            If System.Math.Abs(_averageStartTimes(i) - blankCurve(i)) > MAX_DIFF_START Then
                Return False
            End If

            ' Check if the injection stop position is within tolerance (tolerance = 1.5 s / 2 = 0.75 s)
            If System.Math.Abs(_averageStopTimes(i) - blankCurve.InjectionStopTime(i)) > MAX_DIFF_STOP Then
                Return False
            End If
        Next

        ' Check if the dissociation end time is within tolerance
        If System.Math.Abs(_averageDissEndTime - blankCurve.InjectionDissociationEndTime(_noInjections - 1)) > MAX_DIFF_DISSEND Then
            Return False
        End If

        ' All tests passed
        Return True
    End Function
    ''' <summary>
    ''' The curve is appended without running TestCurve, and the times are then re-averaged over all
    ''' curves, excluded ones included.
    ''' </summary>
    Friend Sub AddCurve(ByVal newBlankCurve As KinCurveItem)
        _curves.Add(newBlankCurve)
        UpdateAverageTimes()
        ' New average has to be generated on request
        DisposeAverageCurve()
        _averageExist = False
    End Sub

    ''' <summary>
    ''' Plain arithmetic mean over every curve in _curves, whatever its Included state; e.g. start
    ''' times 30.0 and 31.0 for injection 0 give 30.5. With no curves, 0/0 in Double division makes
    ''' every average NaN.
    ''' </summary>
    Private Sub UpdateAverageTimes()
        ' The lists are rebuilt with _noInjections zero entries so the loop below can add into
        ' them by index.
        _averageStartTimes.Clear()
        _averageStopTimes.Clear()
        For i As Integer = 0 To _noInjections - 1
            _averageStartTimes.Add(0)
            _averageStopTimes.Add(0)
        Next
        _averageDissEndTime = 0
        For Each curve As KinCurveItem In _curves
            For i As Integer = 0 To _noInjections - 1
                _averageStartTimes(i) += curve(i)
                _averageStopTimes(i) += curve.InjectionStopTime(i)
            Next
            _averageDissEndTime += curve.InjectionDissociationEndTime(_noInjections - 1)
        Next
        For i As Integer = 0 To _noInjections - 1
            _averageStartTimes(i) = _averageStartTimes(i) / _curves.Count
            _averageStopTimes(i) = _averageStopTimes(i) / _curves.Count
        Next
        _averageDissEndTime = _averageDissEndTime / _curves.Count
    End Sub

    ''' <summary>
    ''' Excluded curves are skipped, and each curve is drawn with its own tooltip in the blank
    ''' color.
    ''' </summary>
    Friend Sub DisplayInChart(ByVal chart As KinChartControl, ByVal displayRpts As Boolean)
        For Each blankCurve As KinCurveItem In _curves
            If blankCurve.Included Then
                blankCurve.DisplayInChart(chart, blankCurve.ToolTip, _
                    KineticsAffinity.BlankColor(), displayRpts)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the average on demand if it is stale.
    ''' </summary>
    Friend Sub DisplayAverageInChart(ByVal chart As KinChartControl)
        If Not _averageExist Then
            GenerateAverage()
        End If
        ' No average exists when all blank curves are excluded
        If _average Is Nothing Then
            Return
        End If
        _average.DisplayInChart(chart, _SECTION_AVERAGE, _
            KineticsAffinity.AverageBlankColor(), False)
    End Sub

    ''' <summary>
    ''' Returns Nothing when no curve is included, because GenerateAverage then leaves _average
    ''' empty.
    ''' </summary>
    Friend Function Average() As KinCurveItem
        If Not _averageExist Then
            GenerateAverage()
        End If
        Return _average

    End Function

    ''' <summary>
    ''' Shadows hides the base member, so only calls made through a BlankSubSetItem reference mark
    ''' the average stale. It is marked stale only when the base call reports True.
    ''' </summary>
    Friend Shadows Function SetCurveIncludeState(ByVal fileIndex As Integer, _
    ByVal cycleNumber As Integer, ByVal includeState As Boolean) As Boolean
        If MyBase.SetCurveIncludeState(fileIndex, cycleNumber, includeState) Then
            _averageExist = False
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Clones the first included curve, adds each further included curve to it, then divides by the
    ''' included count. With three included curves the result is their sum over 3. With none
    ''' included, _averageExist stays False, so every later request tries again.
    ''' </summary>
    Private Sub GenerateAverage()
        DisposeAverageCurve()
        If NumberOfIncludedCurves = 0 Then
            Return
        End If
        Dim addFirst As Boolean = True
        For Each blankCurve As KinCurveItem In _curves
            If blankCurve.Included Then
                If addFirst Then
                    _average = blankCurve.Clone
                    addFirst = False
                Else
                    _average.Add(blankCurve)
                End If
            End If
        Next
        _average.Divide(NumberOfIncludedCurves)
        _averageExist = True
    End Sub

    ''' <summary>
    ''' The old curve is disposed before its reference is dropped so its resources are released.
    ''' </summary>
    Private Sub DisposeAverageCurve()
        If Not _average Is Nothing Then
            _average.Dispose()
            _average = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies the stored average times unchanged even when removeExcluded drops curves. The average
    ''' curve is cloned only when it is current; otherwise the copy rebuilds it on demand.
    ''' </summary>
    Friend Function Copy(ByVal removeExcluded As Boolean) As BlankSubSetItem
        Dim newBlankSetItem As New BlankSubSetItem(_noInjections)

        newBlankSetItem._curveName = _curveName
        newBlankSetItem._averageStartTimes.AddRange(_averageStartTimes)
        newBlankSetItem._averageStopTimes.AddRange(_averageStopTimes)
        newBlankSetItem._averageDissEndTime = _averageDissEndTime

        ' Copy Average if it is available
        If _averageExist Then
            newBlankSetItem._average = _average.Clone
            newBlankSetItem._averageExist = True
        Else
            newBlankSetItem._average = Nothing
            newBlankSetItem._averageExist = False
        End If

        For Each curve As KinCurveItem In _curves
            If removeExcluded And Not curve.Included Then
                Continue For
            End If
            newBlankSetItem._curves.Add(curve.Clone)
        Next

        Return newBlankSetItem
    End Function

    ''' <summary>
    ''' After the base class shifts the injection times, the averaged curve is discarded and the
    ''' average times are recomputed so TestCurve compares against the adjusted values.
    ''' </summary>
    Friend Shadows Sub UpdateInjectionStartAndStopAdjustment( _
    ByVal startAdjustmentDelta As Double, _
    ByVal stopAdjustmentDelta As Double)

        MyBase.UpdateInjectionStartAndStopAdjustment(startAdjustmentDelta, stopAdjustmentDelta)
        DisposeAverageCurve()
        _averageExist = False
        UpdateAverageTimes()

    End Sub

    ''' <summary>
    ''' Disposes the average curve only on an explicit dispose, then lets the base class finish,
    ''' which is also where disposedValue is managed.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ' Dispose other objects that implement IDisposable
                If Not _average Is Nothing Then
                    _average.Dispose()
                End If
            End If
            ' Dispose of other shared resources
            MyBase.Dispose(disposing)
        End If
    End Sub

End Class
