' Keeps a plot's ranking and cut-off state: the current mode, an ordered list of rankings, and a
' map from curve name to cut-off. Both are derived from control sample series, which are grouped
' by sample name from the data reader. Changing RankingMode discards the old rankings and cut-offs
' and refreshes statistics; in Ranking mode it also builds one ranking per control that has an
' average response. Save and Open write and read the same XML layout, and Open rebuilds the
' control samples before it reattaches loaded cut-offs to them. The control sample table is built
' lazily on first access and is reused until UpdateControlSamples runs again.
Imports System.Collections.Generic

Imports Solrato.S200.Evaluation.EvaluationModule
Imports Solrato.S200.SharedModules.Utilities
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports System.Drawing


Public Class RankingCutOff
    'local members
    Private _plotSettings As PlotSettings

    Private _rankingMode As RankingMode
    Private _rankingList As List(Of Ranking)
    ''' <summary>
    ''' Key String.Empty holds a single default cut-off shared by all curves, and
    ''' CheckCurveNameToCutOffMap forbids mixing it with per-curve keys. The map stays Nothing until
    ''' GetCutOff or Open creates it.
    ''' </summary>
    Private _curveNameToCutOffMap As Dictionary(Of String, CutOff)
    Private _dataReader As DataReader
    ''' <summary>
    ''' Keyed by the value of each curve's SampleName keyword; the ControlSamplesTable property
    ''' builds it lazily.
    ''' </summary>
    Private _controlSamplesTable As Dictionary(Of String, ControlSampleSeries)

    ' obs make sure that colors are different from the ones in the graph
    Private _lastUsedColor As Integer

    Private _numericalFormat As String

    Friend Const NO_CONTROLS_AVAILABLE As String = "No controls are available"
    Private Const _LOWEST_POINTS_RANKING As String = "Lowest Points"
    ''' <summary>
    ''' Used as both the Id and the Value of the lowest-points ranking, so automatic rankings get
    ''' values from 1 upward.
    ''' </summary>
    Private Const _LOWEST_POINTS_RANKING_VALUE As Integer = 0

    'local constants
    Private Const _RANKING_SECTION As String = "rankingSection"
    Private Const _CUTOFF_LIST_SECTION As String = "cutOffListSection"
    Private Const _CUTOFF_SECTION As String = "cutOffSection"
    Private Const _CURVE_NAME_ATTRIBUTE As String = "curveName"
    Private Const _RANKING_MODE_ATTRIBUTE As String = "rankingMode"
    Private Const _RANKING_ID_ATTRIBUTE As String = "rankingId"

    'constructor
    Friend Sub New(ByVal plotSettings As PlotSettings)
        ' observe members are initialized in respective property
        _plotSettings = plotSettings
        _dataReader = _plotSettings.DataReader
        _rankingMode = RankingMode.None
    End Sub

    'properties
    Friend Property RankingMode() As RankingMode
        Get
            Return _rankingMode
        End Get
        Set(ByVal value As RankingMode)
            ' Setting the same mode again does nothing, so existing rankings and cut-offs are
            ' kept; any real change drops both collections before rebuilding what the new mode
            ' needs.
            If value <> _rankingMode Then
                _rankingList = Nothing
                _curveNameToCutOffMap = Nothing
                _rankingMode = value
                If _rankingMode <> RankingMode.None Then
                    UpdateStatistics()
                End If
                If _rankingMode = RankingMode.Ranking Then
                    CreateAutomaticRanking()
                End If
            End If
        End Set
    End Property
    Friend ReadOnly Property RankingList() As List(Of Ranking)
        Get
            If _rankingList Is Nothing Then
                _rankingList = New List(Of Ranking)
            End If
            Return _rankingList
        End Get
    End Property
    ''' <summary>
    ''' May return Nothing when no cut-off has been requested or loaded since the last mode change.
    ''' </summary>
    Friend ReadOnly Property CurveNameAndCutOffs() As IEnumerable(Of KeyValuePair(Of String, CutOff))
        Get
            Return _curveNameToCutOffMap
        End Get
    End Property
    Friend ReadOnly Property ControlSamplesTable() As Dictionary(Of String, ControlSampleSeries)
        Get
            If _controlSamplesTable Is Nothing Then
                UpdateControlSamples()
            End If
            Return _controlSamplesTable
        End Get
    End Property
    Friend ReadOnly Property FirstValidControlSampleSeries() As ControlSampleSeries
        Get
            ' Among series with valid statistics, picks the one whose DisplayName sorts first;
            ' returns Nothing when none qualify.
            Return ControlSamplesTable.Values.Where(Function(cs) cs.HasValidStatistics).Select(Function(cs) cs).OrderBy(Function(cs) cs.DisplayName).FirstOrDefault()
        End Get
    End Property
    Friend ReadOnly Property MaxRankingValue() As Integer
        Get
            Dim maxValue As Integer
            ' -1 signals an empty list, so callers can tell it apart from the lowest-points value
            ' 0.
            If _rankingList.Count > 0 Then
                maxValue = _rankingList.Select(Function(r) r.Value).Max()
            Else
                maxValue = -1
            End If
            Return maxValue
        End Get
    End Property
    Friend ReadOnly Property LowestPointsRanking() As Ranking
        Get
            ' Returns Nothing when the list has no lowest-range entry, for example before
            ' CreateRanking has run.
            Return _rankingList.Where(Function(r) r.IsLowestRange).Select(Function(r) r).FirstOrDefault()
        End Get
    End Property
    Friend ReadOnly Property AcceptQuestion() As String
        Get
            ' Fragment screens always get the reset message regardless of mode; otherwise None
            ' mode yields an empty string.
            If _plotSettings.IsFragmentScreen = False Then
                If Me.RankingMode = RankingMode.Ranking Then
                    Return "Changing Report Point Adjustment will turn off Ranking."
                ElseIf Me.RankingMode = RankingMode.CutOff Then
                    Return "Changing Report Point Adjustment will turn off Cut-off."
                Else
                    Return ""
                End If
            Else
                Return "Changing Report Point Adjustment will reset cut-off level to default value."
            End If
        End Get
    End Property
    Friend Property NumericalFormat() As String
        Get
            Return _numericalFormat
        End Get
        Set(ByVal value As String)
            _numericalFormat = value
            ' Reading ControlSamplesTable builds the table first if needed, then the format is
            ' pushed to every series currently in it.
            For Each cs As ControlSampleSeries In ControlSamplesTable.Values
                cs.NumericalFormat = _numericalFormat
            Next
        End Set
    End Property

    'functions
    Friend Function CreateRanking() As Ranking
        Dim newRanking As Ranking
        ' On first use this seeds the list with the "Lowest Points" catch-all (id 0, value 0,
        ' level NaN) so there is always a bottom band. Going through RankingList also creates the
        ' list if it is Nothing.
        If RankingList.Count = 0 Then
            newRanking = New Ranking(_LOWEST_POINTS_RANKING_VALUE)
            newRanking.Name = _LOWEST_POINTS_RANKING
            newRanking.Value = _LOWEST_POINTS_RANKING_VALUE
            newRanking.IsLowestRange = True
            newRanking.Level = Double.NaN
            newRanking.Color = GetRankingColor()
            _rankingList.Add(newRanking) ' default value
        End If

        ' The returned ranking is not added to the list; the caller fills in its fields and adds
        ' it. Example: after seeding, the max id is 0, so the new ranking gets id 1.
        Dim maxId As Integer = _rankingList.Select(Function(r) r.Id).Max()
        newRanking = New Ranking(maxId + 1)

        Return newRanking
    End Function

    ' ControlSampleSeries.UpdateStatistics() performs validation of the number of replicates
    ' depending on the ReplicateViolationBehaviour.
    Friend Sub UpdateStatistics()
        ' For fragment screens nothing is updated here.
        If _plotSettings.IsFragmentScreen Then

        Else
            For Each cs As ControlSampleSeries In ControlSamplesTable.Values
                cs.UpdateStatistics()
            Next

            ' The default cut-off lives under String.Empty with an initial level of 100.0;
            ' GetCutOff throws if per-curve cut-offs are already present.
            Dim defaultCutOff As CutOff = GetCutOff(String.Empty, 100.0)
            ' Double.Equals treats NaN as equal to NaN (unlike =). An unset number of standard
            ' deviations therefore takes defaults from the control sample series; otherwise the
            ' level is recomputed.
            If defaultCutOff.NrOfStDev.Equals(Double.NaN) Then
                defaultCutOff.SetDefaultFromControlSampleSeries()

            Else
                defaultCutOff.UpdateLevel()
            End If
        End If
    End Sub
    Friend Event UpdatedRankingMode(ByVal rankingMode As RankingMode)

    Friend Sub SetRankingModeWithEvent(ByVal rankingMode As RankingMode)
        ' Writes the field directly, bypassing the RankingMode setter, so rankings, cut-offs and
        ' statistics are left as they are and only listeners are told.
        _rankingMode = rankingMode
        RaiseEvent UpdatedRankingMode(rankingMode)
    End Sub

    'rebuilds the control sample table
    Friend Sub UpdateControlSamples()
        ' Replaces the whole table, so series from a previous selection are dropped.
        _controlSamplesTable = New Dictionary(Of String, ControlSampleSeries)
        ' The selection limits data to control cycles, the report point on the Y axis and the
        ' selected curves.
        Dim sel As DataSelection = New DataSelection

        ' cycle asp for control
        sel.AddCycleASP(CycleASP.Control)

        ' report point currently presented on YAxis
        sel.AddReportPoint(_plotSettings.YAxisReportPointName)

        ' all currently selected curves
        Dim curveName As String
        For Each curveName In _plotSettings.SelectedCurveNames
            sel.AddCurve(curveName)
        Next

        For Each item As ReportPointItem In _dataReader.GetReportPoints(sel)
            Dim reportpointKeyword As KeywordItem = Nothing
            Dim controlSampleID As String = ""
            ' Report points whose curve has no sample name keyword, or an empty one, are ignored;
            ' the rest are grouped into one series per distinct sample name.
            reportpointKeyword = item.Curve.GetKeyword(KeywordType.SampleName)
            If Not reportpointKeyword Is Nothing Then
                controlSampleID = reportpointKeyword.Value
                If controlSampleID <> "" Then
                    Dim cs As ControlSampleSeries
                    If _controlSamplesTable.ContainsKey(controlSampleID) = True Then
                        cs = _controlSamplesTable(controlSampleID)

                    Else
                        cs = New ControlSampleSeries(controlSampleID, _plotSettings)
                        _controlSamplesTable.Add(controlSampleID, cs)
                    End If
                    cs.AddReportPoint(item)
                End If
            End If
        Next
    End Sub

    Friend Sub CreateAutomaticRanking()
        Dim index As Integer = 0

        ' Exclude control sample series without average response value from the count.
        Dim n As Integer = _
                ControlSamplesTable.Values.
                Where(Function(cs) Not cs.AverageResponse.Equals(Single.NaN)).
                OrderBy(Function(cs) cs.AverageResponse).
                Count()

        Dim newRanking As Ranking
        ' Controls are visited in ascending average response, so rankings are created from Low
        ' upward, and series whose average is NaN are skipped. If none remain, no lowest-points
        ' ranking is added either.
        For Each cs As ControlSampleSeries In (From ctrSample In ControlSamplesTable.Values
                                                Where Not ctrSample.AverageResponse.Equals(Single.NaN)
                                                Order By ctrSample.AverageResponse)
            index += 1
            newRanking = CreateRanking()
            newRanking.Level = cs.AverageResponse
            newRanking.Name = GetAutomaticRankingName(index, n)
            ' MaxRankingValue is read before the add, so values run 1, 2, 3 above the
            ' lowest-points value 0. Example: averages 10, 20, 30 give Low (level 10, value 1),
            ' Medium (20, 2) and High (30, 3).
            newRanking.Value = MaxRankingValue + 1
            newRanking.Color = GetRankingColor()
            _rankingList.Add(newRanking)
        Next
    End Sub

    Friend Sub RemoveCutOff(ByVal curveName As String)
        ' An empty name also throws, so the default cut-off under String.Empty can't be removed
        ' here; a name not in the map is ignored.
        If String.IsNullOrEmpty(curveName) Then
            Throw New ArgumentNullException(_CURVE_NAME_ATTRIBUTE)
        End If

        _curveNameToCutOffMap.Remove(curveName)
    End Sub

    Friend Function GetCutOff(ByVal curveName As String, ByVal defaultLevel As Double) As CutOff
        If _curveNameToCutOffMap Is Nothing Then
            _curveNameToCutOffMap = New Dictionary(Of String, CutOff)
        End If

        Dim foundCutOff As CutOff = Nothing
        ' Unknown names get a new cut-off at the given level, stored in the map, so repeated calls
        ' for one name share one instance.
        If _curveNameToCutOffMap.TryGetValue(curveName, foundCutOff) = False Then
            foundCutOff = New CutOff() With {.Level = defaultLevel}
            _curveNameToCutOffMap.Add(curveName, foundCutOff)
        End If

        CheckCurveNameToCutOffMap()

        Return foundCutOff
    End Function

    Private Sub CheckCurveNameToCutOffMap()
        ' The String.Empty default entry may only exist alone; a map holding it next to any curve
        ' name is rejected.
        If _curveNameToCutOffMap.Count > 1 AndAlso _curveNameToCutOffMap.ContainsKey(String.Empty) Then
            Throw New InvalidOperationException("Inconsistent curve name to cut-off map.")
        End If
    End Sub

    Public Sub Save(ByVal section As XmlManagement.XmlSection)
        ' Only the mode and the collection belonging to that mode are written; in None mode the
        ' section gets just the attribute.
        section.AddAttribute(_RANKING_MODE_ATTRIBUTE, _rankingMode.ToString())
        If _rankingMode = RankingMode.Ranking Then
            Dim index As Integer = 0
            Dim secRankingName As String

            For Each rankingItem As Ranking In RankingList
                ' Sections are named rankingSection0, rankingSection1 and so on in list order;
                ' Open reads them back by counting up from 0 until a name is missing.
                secRankingName = _RANKING_SECTION & index.ToString(Globalization.CultureInfo.InvariantCulture)
                Dim rankingSection As New XmlManagement.XmlSection("<" & secRankingName & "></" & secRankingName & ">")
                rankingSection.AddAttribute(_RANKING_ID_ATTRIBUTE, rankingItem.Id)
                rankingItem.Save(rankingSection)
                section.AddChildSection(rankingSection)
                index += 1

            Next

        ElseIf _rankingMode = RankingMode.CutOff Then
            Dim cutOffList As New XmlManagement.XmlSection("<" & _CUTOFF_LIST_SECTION & "></" & _CUTOFF_LIST_SECTION & ">")
            For Each keyValuePair As KeyValuePair(Of String, CutOff) In _curveNameToCutOffMap
                Dim cutOffSection As New XmlManagement.XmlSection("<" & _CUTOFF_SECTION & "></" & _CUTOFF_SECTION & ">")
                cutOffSection.AddAttribute(_CURVE_NAME_ATTRIBUTE, keyValuePair.Key)
                keyValuePair.Value.Save(cutOffSection)
                cutOffList.AddChildSection(cutOffSection)

            Next

            section.AddChildSection(cutOffList)
        End If
    End Sub

    Public Sub Open(ByVal section As XmlManagement.XmlSection)
        ' Enum.Parse is case-sensitive here and throws for an unknown mode name.
        _rankingMode = [Enum].Parse(GetType(RankingMode), section.GetAttribute(_RANKING_MODE_ATTRIBUTE).Value)
        If _rankingMode = RankingMode.Ranking Then
            _rankingList = New List(Of Ranking)
            Dim secRankingName As String
            Dim index As Integer = 0
            Do
                secRankingName = _RANKING_SECTION & index.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ' Reading stops at the first missing number, so a gap in the numbering drops all
                ' later rankings.
                Dim rankingSection As XmlManagement.XmlSection = section.GetSection(secRankingName)
                If rankingSection Is Nothing Then
                    Exit Do
                End If
                ' The attribute string is converted implicitly to Integer.
                Dim rankingId As Integer = rankingSection.GetAttribute(_RANKING_ID_ATTRIBUTE).Value
                Dim loadedRanking As New Ranking(rankingId)
                loadedRanking.Open(rankingSection)
                _rankingList.Add(loadedRanking)
                index += 1
            Loop

        ElseIf _rankingMode = RankingMode.CutOff Then
            ' Control samples are rebuilt first so each loaded cut-off can be linked to its
            ' current series by name.
            UpdateControlSamples()

            _curveNameToCutOffMap = New Dictionary(Of String, CutOff)
            Dim cutOffList As XmlManagement.XmlSection = section.GetSection(_CUTOFF_LIST_SECTION)
            For Each cutOffSectionAsXmlNode As Xml.XmlNode In cutOffList.GetChildNodes()
                Dim cutOffSection As New XmlManagement.XmlSection(cutOffSectionAsXmlNode)
                Dim curveName As String = cutOffSection.GetAttribute(_CURVE_NAME_ATTRIBUTE).Value
                Dim loadedCutOff As New CutOff
                ' Duplicate curve names in the section make Dictionary.Add throw.
                _curveNameToCutOffMap.Add(curveName, loadedCutOff)
                loadedCutOff.Open(cutOffSection)
                ' A cut-off whose control sample is no longer present keeps its stored level and
                ' gets no series. An automatic one with a matching series has its level recomputed
                ' from current statistics.
                If ControlSamplesTable.ContainsKey(loadedCutOff.ControlSampleName) = True Then
                    loadedCutOff.ControlSampleSeries = ControlSamplesTable(loadedCutOff.ControlSampleName)
                    If loadedCutOff.CutOffMode = CutOffMode.Automatic Then
                        loadedCutOff.UpdateLevel()
                    End If
                End If
            Next
        End If
    End Sub

    Private Function GetAutomaticRankingName(ByVal index As Integer, ByVal maxIndex As Integer) As String
        Dim rankingName As String
        Dim uniqueName As Integer
        ' Example with five controls (maxIndex 5): Low, Medium, High 1, High 2, High 3; with
        ' exactly three controls the last one is just High.
        Select Case index
            Case 1
                rankingName = "Low"
            Case 2
                rankingName = "Medium"
            Case 3
                If maxIndex = 3 Then
                    rankingName = "High"
                Else
                    rankingName = "High 1"
                End If
            Case Else
                rankingName = "High " & (index - 2).ToString(Globalization.CultureInfo.CurrentCulture)
        End Select

        ' If the name is taken, suffixes _1, _2 and so on are tried in order and the first free
        ' one is used; for example, with "Low" and "Low_1" present the result is "Low_2".
        If (From r In _rankingList Select r Where r.Name = rankingName).Count() > 0 Then
            Dim name As String = rankingName
            uniqueName = 1
            While (From r In _rankingList Select r Where r.Name = name).Count() > 0
                name = rankingName & "_" & uniqueName.ToString(Globalization.CultureInfo.CurrentCulture)
                uniqueName += 1
            End While
            rankingName = name ' unique name
        End If

        Return rankingName
    End Function

    Private Function GetRankingColor() As Color
        Dim rankingColor As Color
        ' The counter advances before use and wraps from 6 to 0, so successive calls give
        ' DarkBlue, DarkGreen, DarkRed, DarkGray, DarkOrange, Black and then repeat. It is never
        ' reset, so colors continue across mode changes.
        _lastUsedColor += 1
        If _lastUsedColor >= 6 Then
            ' all colors used
            _lastUsedColor -= 6
        End If

        Select Case _lastUsedColor
            Case 0
                rankingColor = Color.Black
            Case 1
                rankingColor = Color.DarkBlue
            Case 2
                rankingColor = Color.DarkGreen
            Case 3
                rankingColor = Color.DarkRed
            Case 4
                rankingColor = Color.DarkGray
            Case 5
                rankingColor = Color.DarkOrange
            Case Else
                rankingColor = Color.DarkViolet
        End Select

        Return rankingColor
    End Function
End Class
