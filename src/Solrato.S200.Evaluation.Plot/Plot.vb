' Turns the report points picked by the plot settings into chart points, then colors them, builds
' the legend and groups the points into fitted curves. It also works out default cut-off levels
' and binding statistics from those points, and exports everything to print, XML and worksheet
' output. Create, edit and open build a PlotSettings object and a PlotWindow, and the window is
' reached through the OnShow and OnUpdateData events. The point list, legend, fitted curves and
' per-point purposes are all rebuilt together by CreatePlotPoints, and later cut-off, statistics
' and fitting calls read those lists. PlotSettings must therefore exist before points are built.
' The XML and worksheet exports read their grids from the result window, so that window must exist
' when they run.
Imports BchartLib
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Help
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.X100.SharedModules.ExportToExcel
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.XmlManagement
Imports Syncfusion.Windows.Forms.Grid
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms
Imports System.Globalization

''' <summary>
''' An evaluation item whose include check for ICycleIsIncluded comes from the data reader's cycle.
''' Several members are Overridable so a subclass can change naming, dialogs, cycle types and how
''' include state is written.
''' </summary>
Public Class [Plot]
    Inherits EvaluationItemBase
    Implements ICycleIsIncluded

#Region "Private members"
    ''' <summary>
    ''' Holds every user choice for this plot. During an edit it is swapped for a clone and restored
    ''' on cancel, and it is set to Nothing in OnClose.
    ''' </summary>
    Private _plotSettings As PlotSettings
    ''' <summary>
    ''' Assign only through PlotResultWindowEnsureDispose, so that any previous window is closed and
    ''' disposed before it is replaced.
    ''' </summary>
    Private WithEvents _plotResultWindow As PlotWindow
    Private WithEvents _plotSettingsWindow As IPlotSettingsForm
    ''' <summary>
    ''' Index of the grid column sorted last. SortCol turns that column's header back into a plain
    ''' header before marking the new one, and OnClose resets it to 0.
    ''' </summary>
    Private _sortedColumn As Integer
    ''' <summary>
    ''' Filled by CreatePlotPoints. It is Nothing before the first build, after ResetCutOffLevels
    ''' and after OnClose, and the cut-off default code rebuilds it when it finds Nothing.
    ''' </summary>
    Private _plotPoints As List(Of PlotPoint)
    ''' <summary>
    ''' Maps each point's Tag to the purpose of its cycle and is built alongside _plotPoints.
    ''' Dictionary.Add throws if two valid points share a Tag. Only Sample points count toward
    ''' cut-off defaults and binding statistics.
    ''' </summary>
    Private _plotPointPurposes As Dictionary(Of String, CycleASP)
    'Only used for binding level screen
    Private _bindingLevelScreenCutOffLevelDefaults As Dictionary(Of String, Double)
    ''' <summary>
    ''' One entry for each distinct color-by value, in sorted order, carrying the color given to
    ''' that value.
    ''' </summary>
    Private _legendItems As List(Of LegendItem)
    ''' <summary>
    ''' Holds FittedCurveItem objects keyed by series name or curve name, depending on FitByColors.
    ''' </summary>
    Private _fittedCurves As ArrayList
    ''' <summary>
    ''' Lazily filled name caches, all cleared in OnClose. The report point and sample report point
    ''' caches are also cleared at the start of an edit, so the settings dialog sees fresh data.
    ''' </summary>
    Private _reportPointNames As List(Of String)
    Private _sampleReportPointNames As List(Of String)
    Private _curveNames As List(Of String)
    Private _keyWordNames As List(Of String)
    ''' <summary>
    ''' Set by OnUpdate: True only when the last update type carried the CycleIsIncludedChanged bit.
    ''' </summary>
    Private _curvesHaveBeenChanged As Boolean = False
    ''' <summary>
    ''' True from the start of OnEdit until the modal plot window returns OK. It is False after
    ''' create, close and construction.
    ''' </summary>
    Private _editMode As Boolean
    ''' <summary>
    ''' Non-Nothing only while the plot type is BindingLevelScreen, and reassigned on every
    ''' CreatePlotPoints.
    ''' </summary>
    Private _bindingBehavior As BindingBehavior
    ''' <summary>
    ''' Non-Nothing only while the plot type is CleanScreen, and reassigned on every
    ''' CreatePlotPoints.
    ''' </summary>
    Private _residualBinding As ResidualBinding
    ''' <summary>
    ''' Guards Dispose so the windows are released once, however often Dispose is called.
    ''' </summary>
    Private _disposedValue As Boolean
#End Region

#Region "Constants"

    'Plot types
    Private Const _RESULT_PLOT As String = "Result Plot"
    Private Const _QC_PLOT As String = "QC Plot"

    Private Const _CURVE_NAME As String = "Curve"
    Private Const _SAMPLE As String = "Sample"
    ''' <summary>
    ''' Splits a point tag into its file-cycle part and its curve name. For example, ParsePointTag
    ''' reads "2-5:Fc1" as file 2, cycle 5, curve "Fc1".
    ''' </summary>
    Private Const _CYCLE_NAME_CURVE_NAME_SEPARATOR As String = ":"
    ''' <summary>
    ''' Joins file and cycle numbers, as in "3-12". It is used in point tags, in ColorByItem text
    ''' and in the "File &amp; Cycle" x-axis values, so all three must agree.
    ''' </summary>
    Private Const _FILE_NO_CYCLE_NAME_SEPARATOR As String = "-"

    ''' <summary>
    ''' These names are compared case-insensitively with the x-axis variable name.
    ''' _CURVE_SELECTED_SERIES and _FILE_VARIABLE also serve as ColorBy choices.
    ''' </summary>
    Friend Const _MW_VARIABLE As String = "MW"
    Friend Const _CONC_VARIABLE As String = "Conc"
    Friend Const _CURVE_SELECTED_SERIES As String = "Curve"
    ''' <summary>
    ''' Given to ColorByItem as the label for points whose color-by keyword has no usable value.
    ''' </summary>
    Private Const _UNDEFINED_KEYWORD As String = "Undefined"
    Friend Const _FILE_VARIABLE As String = "File"


    Friend Delegate Sub OnShowEventHandler(ByVal MDIParent As MdiParentBaseForm)
    Friend Delegate Sub OnCloseWindowEventHandler()
    Friend Delegate Sub ShowPlotEventHandler(ByVal MDIParent As Form, ByVal newPlotSettings As Boolean)

    Friend Delegate Sub OnUpdateDataEventHandler()


    ''' <summary>
    ''' OnShow is raised by OnShowResults and, for QC plots, at the end of OnEdit. OnCloseWindow is
    ''' raised inside OnClose before the result window is disposed. OnUpdateData is raised only
    ''' while a result window exists.
    ''' </summary>
    Friend Event OnShow As OnShowEventHandler
    Friend Event OnCloseWindow As OnCloseWindowEventHandler
    Friend Event ShowPlot As ShowPlotEventHandler
    Friend Event OnUpdateData As OnUpdateDataEventHandler


#End Region

#Region "Types"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Stored in PlotSettings, so it needs PlotSettings to be set first. For non-QC plots, creation
    ''' fills it with a clone of the shared local annotations.
    ''' </summary>
    Public Property Annotations() As List(Of Annotation)
        Get
            Return Me.PlotSettings.Annotations
        End Get
        Set(ByVal value As List(Of Annotation))
            Me.PlotSettings.Annotations = value
        End Set
    End Property

    Friend Property PlotSettings() As PlotSettings
        Get
            Return _plotSettings
        End Get
        Set(ByVal Value As PlotSettings)
            _plotSettings = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the reader inherited from the base item. All curve, cycle and report point data in
    ''' this class comes from it.
    ''' </summary>
    Friend ReadOnly Property DataReader() As DataReader
        Get
            Return _dataReader
        End Get
    End Property

    ''' <summary>
    ''' Read-only view of the last built point list. CreatePlotPoints must have run, because the
    ''' field is Nothing before that.
    ''' </summary>
    Friend ReadOnly Property PlotPoints() As System.Collections.ObjectModel.ReadOnlyCollection(Of PlotPoint)
        Get
            Return _plotPoints.AsReadOnly()
        End Get
    End Property

    Friend ReadOnly Property LegendItems() As List(Of LegendItem)
        Get
            Return _legendItems
        End Get
    End Property

    Friend ReadOnly Property FittedCurves() As ArrayList
        Get
            Return _fittedCurves
        End Get
    End Property

    Friend ReadOnly Property CurvesHaveBeenChanged() As Boolean
        Get
            Return _curvesHaveBeenChanged
        End Get
    End Property

    ''' <summary>
    ''' Number of result files joined in the reader. ShowSensorgram uses the same count to decide
    ''' whether headers show the file number.
    ''' </summary>
    Friend ReadOnly Property NumberOfJoinedFiles As Integer
        Get
            Return _dataReader.NumberOfResultFiles
        End Get
    End Property

    Friend Property EvaluationPlotType() As EvaluationPlotType

    ''' <summary>
    ''' Read from the reader on first access and kept until OnClose, the start of an edit, or a
    ''' setter call with Nothing.
    ''' </summary>
    Friend Property ReportPointNames() As List(Of String)
        Get
            If _reportPointNames Is Nothing Then
                _reportPointNames = New List(Of String)
                _reportPointNames = _dataReader.ReportPointNames
            End If
            Return _reportPointNames
        End Get
        Set(ByVal Value As List(Of String))
            _reportPointNames = Value
        End Set
    End Property


    ''' <summary>
    ''' Names of report points that fall inside the sample injection, ordered by how far into the
    ''' sample they start on average. Only one curve type is used: the first of DoubleReferenced,
    ''' ReferenceSubtracted and Active that any curve has, or all curves if none of them occurs.
    ''' Names whose points never overlap a sample window are left out. The result is cached until an
    ''' edit or close.
    ''' </summary>
    Friend ReadOnly Property SampleReportPointNames() As List(Of String)
        Get
            If _sampleReportPointNames Is Nothing Then
                Dim curveTypes As CurveType() = (From n As String In _dataReader.CurveNames()
                                   Select DataReader.GetCurveTypeFromCurveName(n)).Distinct.ToArray()

                Dim typeToUse As CurveType? = Nothing

                ' Preference order matters. If both DoubleReferenced and Active curves exist, only
                ' DoubleReferenced curves contribute offsets.
                For Each candidateType As CurveType In {CurveType.DoubleReferenced, CurveType.ReferenceSubtracted, CurveType.Active}
                    If curveTypes.Contains(candidateType) Then
                        typeToUse = candidateType
                        Exit For
                    End If
                Next

                Dim sampleReportPoints As New Dictionary(Of String, List(Of Double))

                ' Only Sample and CleanScreen cycles are used, and only when their "Sample 1"
                ' injection exists and has a valid stop time.
                For Each cycle As CycleItem In _dataReader.GetCycles(New DataSelection)
                    If cycle.CycleASP = CycleASP.Sample OrElse cycle.CycleASP = CycleASP.CleanScreen Then
                        Dim injection As InjectionItem = cycle.Injections("Sample 1")
                        If injection IsNot Nothing AndAlso injection.IsStopTimeValid Then
                            Dim sampleStartTime As Single = injection.StartTime
                            ' The sample window ends at the dissociation end when that is valid
                            ' and at the stop time otherwise, so report points during dissociation
                            ' still count.
                            Dim sampleEndTime As Single = If(injection.IsDissociationEndTimeValid, _
                                                             injection.DissociationEndTime, injection.StopTime)
                            For Each series As CurveItem In cycle.Curves
                                If typeToUse Is Nothing OrElse series.Type = typeToUse Then
                                    For Each reportPointInCycle As ReportPointItem In series.ReportPoints
                                        ' A report point covers its time plus or minus half its
                                        ' window. For example, time 150 with window 10 covers 145
                                        ' to 155.
                                        Dim reportPointStartTime As Double = reportPointInCycle.Time - (reportPointInCycle.Window / 2)
                                        Dim reportPointEndTime As Double = reportPointInCycle.Time + (reportPointInCycle.Window / 2)
                                        ' A point counts if its start or its end lies inside the
                                        ' sample window. With a sample from 100 to 220, the 145 to
                                        ' 155 point counts and records an offset of 45 (its start
                                        ' minus the sample start).
                                        If (sampleStartTime <= reportPointStartTime AndAlso reportPointStartTime <= sampleEndTime) _
                                            OrElse (sampleStartTime <= reportPointEndTime AndAlso reportPointEndTime <= sampleEndTime) Then
                                            Dim timeWithinSample As Double = reportPointStartTime - sampleStartTime
                                            Dim values As List(Of Double) = Nothing
                                            If Not sampleReportPoints.TryGetValue(reportPointInCycle.Name, values) Then
                                                values = New List(Of Double)
                                                sampleReportPoints.Add(reportPointInCycle.Name, values)
                                            End If
                                            values.Add(timeWithinSample)
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                Next
                ' Names are ordered by the mean of all offsets recorded for that name across
                ' cycles. For example, offsets 40 and 50 give a mean of 45, which sorts before a
                ' name with a mean of 60.
                _sampleReportPointNames = (From p As KeyValuePair(Of String, List(Of Double)) _
                             In sampleReportPoints Order By p.Value.Average() Select p.Key).ToList()
            End If
            Return _sampleReportPointNames
        End Get
    End Property

    Private ReadOnly Property RankingCutOff() As RankingCutOff
        Get
            Return Me.PlotSettings.RankingCutOff
        End Get
    End Property

    Friend ReadOnly Property EditMode() As Boolean
        Get
            Return _editMode
        End Get
    End Property

    Friend ReadOnly Property ResidualBinding() As ResidualBinding
        Get
            Return _residualBinding
        End Get
    End Property

    Friend ReadOnly Property BindingBehavior() As BindingBehavior
        Get
            Return _bindingBehavior
        End Get
    End Property

    ''' <summary>
    ''' Setting a new value first closes and disposes the current window. Setting Nothing simply
    ''' tears the window down, which Dispose and OnClose rely on.
    ''' </summary>
    Private Property PlotResultWindowEnsureDispose() As PlotWindow
        Get
            Return _plotResultWindow
        End Get
        Set(ByVal value As PlotWindow)
            If _plotResultWindow IsNot Nothing Then
                _plotResultWindow.Close()
                _plotResultWindow.Dispose()
            End If
            _plotResultWindow = value
        End Set
    End Property

    ''' <summary>
    ''' Same replace-and-dispose rule as the result window property, applied to the settings dialog.
    ''' </summary>
    Private Property PlotSettingsWindowEnsureDispose() As IPlotSettingsForm
        Get
            Return _plotSettingsWindow
        End Get
        Set(ByVal value As IPlotSettingsForm)
            If _plotSettingsWindow IsNot Nothing Then
                _plotSettingsWindow.Close()
                _plotSettingsWindow.Dispose()
            End If
            _plotSettingsWindow = value
        End Set
    End Property
#End Region

#Region "Construction and Destruction"

    ''' <summary>
    ''' New items start as QC plots in view mode. Subclasses or callers change EvaluationPlotType
    ''' before creation when another plot kind is wanted.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.EvaluationPlotType = EvaluationPlotType.QCPlot
        Me._editMode = False
    End Sub

    ''' <summary>
    ''' Windows are released through the disposing properties only for an explicit dispose, but the
    ''' fields are cleared in both paths. The Finally ensures the base class is disposed even if
    ''' closing a window throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me._disposedValue Then
                If disposing Then
                    Me.PlotResultWindowEnsureDispose = Nothing
                    Me.PlotSettingsWindowEnsureDispose = Nothing
                End If

                _plotResultWindow = Nothing
                _plotSettingsWindow = Nothing
            End If
            Me._disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Picks the combo entry to show. If name is Nothing, or an empty name matches no entry, it
    ''' picks the first report point with a valid relative response, falling back to index 0. A name
    ''' is matched case-insensitively. A non-empty name that matches no entry clears the selection
    ''' to -1. An empty combo is left untouched.
    ''' </summary>
    Friend Sub SetDefaultComboSelection(ByVal combo As ComboBox, ByVal name As String)
        'If name is nothing and selection default is true, then select a report point
        'that has been selected previously (if any), otherwise the first in list.
        'Name is used when an adjustment is canceled and combo should be set back to 
        'previously selected value.
        Dim defaultDataSelection As DataSelection
        Dim defaultReportPoint As String

        defaultDataSelection = New DataSelection
        defaultReportPoint = ""

        If combo.Items.Count > 0 Then

            If name Is Nothing Then
                ' Collects every report point name so the default is the first valid one in the
                ' order the reader returns.
                For Each reportPointName As String In Me.ReportPointNames
                    defaultDataSelection.AddReportPoint(reportPointName)
                Next
                If defaultDataSelection IsNot Nothing Then 'Should not be nothing.
                    For Each rptItem As ReportPointItem In Me.ReportPoints(defaultDataSelection)
                        If rptItem.IsRelativeResponseValid Then
                            'Take first valid report point
                            defaultReportPoint = rptItem.Name
                            Exit For
                        End If
                    Next
                End If
                ' When no report point has a valid relative response, the empty default name is
                ' not normally a combo item, so index 0 is chosen.
                Dim defaultIndex As Integer = combo.Items.IndexOf(defaultReportPoint)
                If defaultIndex < 0 Then
                    combo.SelectedIndex = 0
                Else
                    combo.SelectedIndex = defaultIndex
                End If
            Else
                ' The case-insensitive loop means "rp1" selects an item listed as "RP1".
                Dim index As Integer = -1
                For Each iName As String In combo.Items
                    If iName.ToUpper() = name.ToUpper() Then
                        index = combo.Items.IndexOf(iName)
                        Exit For
                    End If
                Next
                ' An empty name reaches this branch, while Nothing took the first branch above.
                ' Both end in the same default choice.
                If index < 0 And name = "" Then 'Combo changed by user as opposed to program code
                    For Each reportPointName As String In Me.ReportPointNames
                        defaultDataSelection.AddReportPoint(reportPointName)
                    Next
                    If defaultDataSelection IsNot Nothing Then 'Should not be nothing.
                        For Each rptItem As ReportPointItem In Me.ReportPoints(defaultDataSelection)
                            If rptItem.IsRelativeResponseValid Then
                                'Take first valid report point
                                defaultReportPoint = rptItem.Name
                                Exit For
                            End If
                        Next
                    End If
                    index = combo.Items.IndexOf(defaultReportPoint)
                    If index < 0 Then
                        combo.SelectedIndex = 0
                    Else
                        combo.SelectedIndex = index
                    End If
                ElseIf index < 0 And name <> "" Then
                    Dim found As Boolean = False
                    For Each report As String In combo.Items
                        If report = name Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        combo.SelectedIndex = -1
                    Else
                        index = combo.Items.IndexOf(name)
                        combo.SelectedIndex = index
                    End If
                Else
                    combo.SelectedIndex = index
                End If
            End If
        End If
    End Sub
#End Region

#Region "Private Methods"


    ''' <summary>
    ''' Built once from the reader's curve names and kept until OnClose, so curves added to the
    ''' reader later do not appear here until then.
    ''' </summary>
    Friend Function CurveNames() As List(Of String)
        If _curveNames Is Nothing Then
            _curveNames = New List(Of String)
            For Each curveName As String In _dataReader.CurveNames
                Me._curveNames.Add(curveName)
            Next
        End If
        Return _curveNames
    End Function

    ''' <summary>
    ''' Not cached: every call asks the reader again for the selection given.
    ''' </summary>
    Friend Function ReportPoints(ByVal theSelection As DataSelection) As List(Of Solrato.Data.EvaluationDataManagement.ReportPointItem)
        Return _dataReader.GetReportPoints(theSelection)
    End Function

    ''' <summary>
    ''' Cached on first call and cleared in OnClose.
    ''' </summary>
    Friend Function KeyWordNames() As List(Of String)
        If _keyWordNames Is Nothing Then
            _keyWordNames = New List(Of String)
            _keyWordNames = _dataReader.KeywordNames
        End If
        Return _keyWordNames
    End Function

    ''' <summary>
    ''' Rebuilds all plot output from the current settings. It selects report points for the chosen
    ''' curves, cycle purposes and Y-axis report point, and turns each into a point by plot type.
    ''' Valid points get tooltips, labels and purposes, and are colored by the color-by rule. It
    ''' then builds the legend, groups fitted-curve points and finally sorts. Each call replaces the
    ''' points, purposes, legend, fitted curves and the binding or residual helpers.
    ''' </summary>
    Friend Sub CreatePlotPoints()
        ' Passed by reference so categorical x values are numbered 1, 2, 3 in the order they are
        ' first met. The hashtable remembers which number each value got.
        Dim XAxisDefaultPosition As Integer = 1
        Dim KeyWordToXAxisNumberHash As Hashtable
        Dim AllColorByDataForCurrentPlot As ArrayList = New ArrayList
        Dim AllColorByWithoutDuplicate As ArrayList = New ArrayList
        Dim curveSelection As DataSelection = New DataSelection
        curveSelection.AddCurve(_plotSettings.ConvertArrayListToStringArrayList(_plotSettings.SelectedCurveNames))
        curveSelection.AddCycleASP(_plotSettings.SelectedCycleTypes)

        curveSelection.AddReportPoint(_plotSettings.YAxisReportPointName)

        Dim selectedReportPoints As List(Of ReportPointItem) = _dataReader.GetReportPoints(curveSelection)

        KeyWordToXAxisNumberHash = New Hashtable

        If Me._plotSettings.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then
            ' The binding behavior helper is built from the same selected report points, with a
            ' callback for ligand molecular weight. GetJoinedMarkerText and GetMarkerColor rely on
            ' it later in this loop.
            _bindingBehavior = New BindingBehavior(_dataReader, AddressOf _evaluationManager.GetLigandMolecularWeight, selectedReportPoints, _plotSettings.BindingBehaviorSettings)
        Else
            _bindingBehavior = Nothing
        End If

        If Me._plotSettings.EvaluationPlotType = EvaluationPlotType.CleanScreen Then
            ' Residual binding looks at every available curve, not just the selected ones. It gets
            ' GetCutOff and the baseline-difference calculation as callbacks.
            Dim newSelection As DataSelection = New DataSelection()
            newSelection.AddCurve(_plotSettings.AvailableCurveNames.OfType(Of String).ToList())
            newSelection.AddReportPoint(_plotSettings.YAxisReportPointName)
            _residualBinding = New ResidualBinding(AddressOf GetCutOff, _
                AddressOf _plotSettings.GetBaselineDifference, _dataReader.GetReportPoints(newSelection))
        Else
            _residualBinding = Nothing
        End If

        _plotPoints = New List(Of PlotPoint)
        _plotPointPurposes = New Dictionary(Of String, CycleASP)
        ' Dropping the old defaults makes the next cut-off default be computed from the new point
        ' list.
        _bindingLevelScreenCutOffLevelDefaults = Nothing

        For Each reportPoint As ReportPointItem In selectedReportPoints
            Dim myPoint As PlotPoint = Nothing
            Dim pointValid As Boolean
            ' QC plots take every selected report point, while other plot kinds let the settings
            ' filter individual report points.
            If EvaluationPlotType = EvaluationPlotType.QCPlot OrElse _
                Me.PlotSettings.IncludeReportPoint(reportPoint) Then
                Select Case _plotSettings.PlotType
                    Case PlotType.ReportPointVsVariable
                        GetPointForReportPointVsVariable(reportPoint, myPoint, pointValid, XAxisDefaultPosition, KeyWordToXAxisNumberHash)
                    Case PlotType.ReportPointVsReportPoint
                        GetPointForReportPointVsReportPoint(reportPoint, myPoint, pointValid)
                End Select

                If pointValid Then

                    ' The tooltip identifies file, cycle and curve. On binding level screens a
                    ' marker line is added when the point has one.
                    Dim tooltipText As String = [Shared].Util.GetTooltipText(_dataReader, myPoint.FileNumber, myPoint.CycleNumber, myPoint.CurveName)
                    If _plotSettings.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then
                        Dim markerText As String = _bindingBehavior.GetJoinedMarkerText(myPoint.Tag)
                        If Not String.IsNullOrEmpty(markerText) Then
                            tooltipText &= vbCrLf & "Marker=" & markerText
                        End If
                    End If
                    myPoint.TooltipText = tooltipText
                    ' Line feeds are replaced with commas so the chart label does not break onto
                    ' several lines, while the tooltip keeps them.
                    tooltipText = tooltipText.Replace(vbLf, ", ")
                    myPoint.Data.Label = tooltipText

                    ' CInt of a Boolean gives -1 for True and 0 for False, and that is the value
                    ' stored.
                    myPoint.LabelVisible = CInt(_plotSettings.LabelsVisible)

                    _plotPoints.Add(myPoint)
                    ' The purpose is stored by Tag so the cut-off and statistics code can keep
                    ' only Sample points without going back to the reader.
                    Me._plotPointPurposes.Add(myPoint.Tag, reportPoint.Curve.Cycle.CycleASP)


                    Dim newColorByOBJ As ColorByItem = GetColorByItem(reportPoint, myPoint)
                    AllColorByDataForCurrentPlot.Add(newColorByOBJ)

                    ' Contains relies on ColorByItem equality. The distinct list keeps the first
                    ' item seen for each value, and that item's point supplies the legend color.
                    If Not AllColorByWithoutDuplicate.Contains(newColorByOBJ) Then
                        AllColorByWithoutDuplicate.Add(newColorByOBJ)
                    End If

                End If
            End If
        Next

        ' These shared ColorByItem settings are assigned before the items are sorted and turned
        ' into legend and series text.
        ColorByItem.FileCycleSeparator = _FILE_NO_CYCLE_NAME_SEPARATOR
        ColorByItem.UnDefinedName = _UNDEFINED_KEYWORD

        AllColorByWithoutDuplicate.Sort()
        For Each colorbyObj As ColorByItem In AllColorByDataForCurrentPlot
            ' Items without a predefined color take a palette entry by their rank among the sorted
            ' distinct values, wrapping round the 20 colors. For example, the 23rd distinct value
            ' (index 22) gets the third color. Binding and residual markers keep the color set in
            ' GetColorByItem.
            If Not colorbyObj.ColorIsPredefined Then
                'Check "enum" _COLORS to get the correct color
                Dim correctColor As Integer = AllColorByWithoutDuplicate.IndexOf(colorbyObj) Mod _colors.Length
                DirectCast(colorbyObj.Item, PlotPoint).Color = _colors(correctColor)
            End If
        Next

        'set legenditems
        _legendItems = New List(Of LegendItem)
        ' One legend entry per distinct value, in sorted order, using the color now set on that
        ' value's first point.
        For Each colorByObj As ColorByItem In AllColorByWithoutDuplicate
            Dim point As PlotPoint = DirectCast(colorByObj.Item, PlotPoint)
            _legendItems.Add(New LegendItem(colorByObj.ToString(), point.Color))
        Next

        ' Add curves
        _fittedCurves = New ArrayList
        ' Points from excluded cycles and points discarded by an adjustment stay on the chart but
        ' are left out of fitting.
        For Each colorByObj As ColorByItem In AllColorByDataForCurrentPlot
            Dim point As PlotPoint = DirectCast(colorByObj.Item, PlotPoint)
            point.SeriesName = colorByObj.ToString()
            If IsCycleIncluded(point.FileNumber, point.CycleNumber) AndAlso _
                    Not point.DiscardedInAdjustment Then
                Dim key As String
                Dim currentFittedCurve As FittedCurveItem = Nothing
                ' With FitByColors, points sharing a color-by value form one fitted curve.
                ' Otherwise each curve name gets its own fit, whatever the colors.
                If _plotSettings.FitByColors Then
                    key = point.SeriesName
                Else
                    key = point.CurveName
                End If
                For Each fittedCurve As FittedCurveItem In _fittedCurves
                    If fittedCurve.Key = key Then
                        currentFittedCurve = fittedCurve
                        Exit For
                    End If
                Next
                ' The first point with a new key creates the fitted curve and gives it its color.
                If currentFittedCurve Is Nothing Then
                    currentFittedCurve = New FittedCurveItem(key, point.Color)
                    _fittedCurves.Add(currentFittedCurve)
                End If
                currentFittedCurve.AddPoint(point)
                currentFittedCurve = Nothing
            End If
        Next

        ' Sorting runs last, after points are assigned to fitted curves. Renumbering x therefore
        ' changes the x values of the same point objects the fits hold.
        SortPlotPoints()

    End Sub

    ''' <summary>
    ''' Applies only when the sort order is not AsDefined and the x axis is a variable. After
    ''' sorting with the PlotPoint comparison, x is replaced by the 1-based rank, so the x axis then
    ''' shows positions rather than variable values.
    ''' </summary>
    Private Sub SortPlotPoints()
        If _plotSettings.SortOrder <> Solrato.S200.Evaluation.Shared.SortOrder.AsDefined AndAlso _
            _plotSettings.PlotType = PlotType.ReportPointVsVariable Then
            Dim number As Integer
            _plotPoints.Sort()

            If _plotSettings.IsFragmentScreen Then
                ' On fragment screens each curve is numbered on its own. For example, curve A with
                ' three points gets 1, 2, 3 and curve B with two points gets 1, 2, each following
                ' the sorted order.
                For Each group As IGrouping(Of String, PlotPoint) In _plotPoints.GroupBy(Function(p As PlotPoint) p.CurveName)
                    Dim count As Integer = group.Count()
                    number = 1
                    Do While number <= count
                        group(number - 1).x = CType(number, Single)
                        number += 1
                    Loop
                Next
            Else
                ' Otherwise all points share one sequence from 1 to the total count.
                Dim count As Integer = _plotPoints.Count
                number = 1
                Do While number <= count
                    _plotPoints(number - 1).x = CType(number, Single)
                    number += 1
                Loop
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the item that decides a point's color group from the ColorBy setting: curve, file,
    ''' file and cycle, cycle, binding or residual marker, ranking, ranking value, or a keyword. For
    ''' binding and residual markers, the marker color is written onto the point and the item is
    ''' built with True as its third argument.
    ''' </summary>
    Private Function GetColorByItem(ByVal rpt As ReportPointItem, ByVal point As PlotPoint) As ColorByItem
        Dim newColorByOBJ As ColorByItem
        Dim realKeyWordName As String
        Dim newKeyword As KeywordItem
        Dim value As Double

        Select Case _plotSettings.ColorBy 'Use data for keyword
            Case _CURVE_SELECTED_SERIES 'Single series selection
                newColorByOBJ = New ColorByItem(rpt.Curve.Name, point)
            Case _FILE_VARIABLE
                newColorByOBJ = New ColorByItem(rpt.Curve.Cycle.FileNumber, point)
            Case "File & Cycle"
                newColorByOBJ = New ColorByItem(rpt.Curve.Cycle.FileNumber, rpt.Curve.Cycle.CycleNumber, point)
            Case "Cycle"
                newColorByOBJ = New ColorByItem(rpt.Curve.Cycle.CycleNumber, point)
            Case "Binding Behavior"
                point.Color = _bindingBehavior.GetMarkerColor(point.Tag)
                newColorByOBJ = New ColorByItem(_bindingBehavior.GetMarkerText(point.Tag), point, True)
            Case "Residual Binding"
                point.Color = _residualBinding.GetMarkerColor(point.Tag)
                newColorByOBJ = New ColorByItem(_residualBinding.GetMarkerText(point.Tag), point, True)
            ' Both ranking choices compute the ranking result for the point against the current
            ' ranking settings. One groups by ranking name, the other by the ranking's value.
            Case "Ranking"
                Dim rankingResult As RankingAndValue = RankingResults.Calculate(point, _plotSettings.RankingCutOff)
                newColorByOBJ = New ColorByItem(rankingResult.Ranking, point)
            Case "Ranking value"
                Dim rankingResult As RankingAndValue = RankingResults.Calculate(point, _plotSettings.RankingCutOff)
                newColorByOBJ = New ColorByItem(rankingResult.Value, point)
            Case Else
                ' A keyword display name is mapped to its stored name. Names outside the rename
                ' list are also translated through the plot's variable list.
                realKeyWordName = PlotConfigSettings.GetRealKeywordName(_plotSettings.ColorBy)
                If Not PlotConfigSettings.KeywordsToRename.Contains(realKeyWordName) Then
                    realKeyWordName = _plotSettings.Variables.GetRealName(realKeyWordName)
                End If
                newKeyword = rpt.Curve.KeyWords(realKeyWordName)
                ' A missing keyword, or one whose value is null or only blank, goes into the
                ' undefined group.
                If newKeyword Is Nothing OrElse newKeyword.Value Is Nothing OrElse newKeyword.Value.Trim().Length = 0 Then
                    newColorByOBJ = New ColorByItem(point)
                Else
                    ' Numeric keywords are grouped by their parsed number, so values such as "1.0"
                    ' and "1" fall into one group. All other keywords are grouped by their exact
                    ' text.
                    If _dataReader.NumericalKeywordNames.IndexOf(realKeyWordName) >= 0 Then
                        ' Parsing uses the invariant culture with Float style. "1.5e-6" gives
                        ' 0.0000015, while "1,5" fails and goes into the undefined group.
                        If Double.TryParse(newKeyword.Value, NumberStyles.Float, NumberFormatInfo.InvariantInfo, value) Then
                            newColorByOBJ = New ColorByItem(value, point)
                        Else
                            newColorByOBJ = New ColorByItem(point)
                        End If
                    Else
                        newColorByOBJ = New ColorByItem(newKeyword.Value, point)
                    End If
                End If

        End Select
        Return newColorByOBJ
    End Function

    ''' <summary>
    ''' Returns True, so result plot curves are kept even for cycles that are globally excluded. A
    ''' subclass returning False makes UpdateResultPlotCurves drop such curves and
    ''' AddToResultPlotCurves skip them.
    ''' </summary>
    Protected Overridable Function IncludeGloballyExcludedReportPoints() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Only binding level screens get statistics; every other plot kind returns Nothing. Requires
    ''' built plot points. A NaN cut-off level leaves all counts at zero.
    ''' </summary>
    Friend Function CalculateBindingStatistics(ByVal curveName As String) As BindingStatistics
        Dim statistics As BindingStatistics
        If _plotSettings.EvaluationPlotType <> EvaluationPlotType.BindingLevelScreen Then
            statistics = Nothing
        Else
            statistics = New BindingStatistics
            Dim curveCutOff As CutOff = GetCutOff(curveName)
            If Not Double.IsNaN(curveCutOff.Level) Then
                For Each point As PlotPoint In _plotPoints
                    ' A point is counted only if it is on this curve, comes from a Sample cycle,
                    ' was not discarded by an adjustment, and is included in the result plot
                    ' curves.
                    If point.CurveName = curveName AndAlso _
                        _plotPointPurposes(point.Tag) = CycleASP.Sample _
                        AndAlso Not point.DiscardedInAdjustment _
                        AndAlso ResultPlotCurve.IsIncluded(_plotSettings.ResultPlotCurves, _
                        point.FileNumber, point.CycleNumber) Then
                        statistics.IncludedTotal += 1
                        ' A point exactly on the level counts as above. For example, with level 10
                        ' and y values 5, 10 and 12, where only 12 has a marker, the result is
                        ' total 3, above 2, above without markers 1.
                        If point.y >= curveCutOff.Level Then
                            statistics.IncludedAbove += 1
                            If Not _bindingBehavior.HasMarker(point.Tag) Then
                                statistics.IncludedAboveWithoutMarkers += 1
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return statistics
    End Function

    ''' <summary>
    ''' Looks up the cached per-curve default, building the cache on first use. A curve with no
    ''' entry, such as one with fewer than two Sample points, gets 0.
    ''' </summary>
    Private Function CalculateDefaultBindingLevelScreenCutOffLevel(ByVal curveName As String) As Double
        'One in 20 times default value
        'Get include, sort, take 1/20 from the top middle point 
        'set default is the middle point at the 1/20 point.
        If _bindingLevelScreenCutOffLevelDefaults Is Nothing Then
            InitializeBindingLevelScreenCutOffLevelDefaults()
        End If
        Dim Result As Double
        If _bindingLevelScreenCutOffLevelDefaults.TryGetValue(curveName, Result) Then
            Return Result
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Gives each curve a default cut-off level taken from the upper end of its Sample points.
    ''' Points discarded by an adjustment are ignored. If the point list is Nothing it is rebuilt
    ''' first; that rebuild clears this cache, so the cache is created only after the rebuild
    ''' returns.
    ''' </summary>
    Private Sub InitializeBindingLevelScreenCutOffLevelDefaults()
        If _plotPoints Is Nothing Then
            CreatePlotPoints()
        End If
        _bindingLevelScreenCutOffLevelDefaults = _
            New Dictionary(Of String, Double)
        For Each group As IGrouping(Of String, PlotPoint) In _plotPoints.Where( _
                          Function(p As PlotPoint) _plotPointPurposes(p.Tag) = CycleASP.Sample _
                          AndAlso Not p.DiscardedInAdjustment).GroupBy( _
                          Function(p As PlotPoint) p.CurveName)

            ' Points are sorted by ascending y, so the high end of the list holds the strongest
            ' responses.
            Dim pointsSortedByYValue As List(Of PlotPoint) = group.OrderBy(Function(p As PlotPoint) p.y).ToList()

            ' This is 0.9 times the count, rounded half up. For example, 20 points give (5 + 180)
            ' \ 10 = 18 and 7 points give 68 \ 10 = 6.
            Dim count As Integer = (5 + 9 * pointsSortedByYValue.Count()) \ 10
            ' Stepping back one index keeps an element above the split. For example, 2 points give
            ' 2, which becomes 1, and the level is the mean of both points.
            If count = pointsSortedByYValue.Count Then
                count -= 1
            End If
            ' A single point gives count 1, which becomes 0, so no default is stored. For 20
            ' points the level is the mean of the 18th and 19th lowest y values.
            If count <> 0 Then
                Dim prev As Integer = count - 1
                Dim nextIndex As Integer = count
                Dim value As Single = (pointsSortedByYValue(prev).y + pointsSortedByYValue(nextIndex).y) / 2
                _bindingLevelScreenCutOffLevelDefaults.Add(group.Key, value)
            End If

        Next group
    End Sub

    ''' <summary>
    ''' The ranking settings choose the curve's cut-off and are given the default level for that
    ''' curve. For binding level screens, working out that default may build the plot points.
    ''' </summary>
    Friend Function GetCutOff(ByVal curveName As String) As CutOff
        Return Me._plotSettings.RankingCutOff.GetCutOff(curveName, _
            GetDefaultCutOffLevel(curveName))
    End Function

    ''' <summary>
    ''' Discards the points and cached defaults, then sets every stored cut-off back to its default.
    ''' On binding level screens this rebuilds the plot points from the current settings.
    ''' </summary>
    Friend Sub ResetCutOffLevels()
        'Must not be called from restore.
        Me._plotPoints = Nothing
        Me._bindingLevelScreenCutOffLevelDefaults = Nothing
        For Each cutOffOverride As KeyValuePair(Of String, CutOff) In Me.RankingCutOff.CurveNameAndCutOffs
            cutOffOverride.Value.Level = GetDefaultCutOffLevel(cutOffOverride.Key)
        Next
    End Sub

    Friend Function GetDefaultCutOffLevel(ByVal curveName As String) As Double
        ' Clean screens always default to 5.0, binding level screens compute a level from the
        ' data, and every other plot kind defaults to 100.
        Select Case _plotSettings.EvaluationPlotType
            Case EvaluationPlotType.CleanScreen
                Return 5.0
            Case EvaluationPlotType.BindingLevelScreen
                Return CalculateDefaultBindingLevelScreenCutOffLevel(curveName)
        End Select
        Return 100
    End Function

    ''' <summary>
    ''' Builds a point with Y from the Y-axis report point and X from the report point named for the
    ''' X axis on the same curve. Each axis uses its adjustment when one is valid, and otherwise the
    ''' chosen response type. The Y name is compared case-insensitively. The point is handed back
    ''' even when invalid, and the caller uses it only when pointValid is True.
    ''' </summary>
    Friend Sub GetPointForReportPointVsReportPoint(ByVal reportPoint As ReportPointItem, _
        ByRef point As PlotPoint, ByRef pointValid As Boolean)

        'Save Y value to plotPoint object.
        'Y-value for x axis is set in reportpoint
        'case.

        If reportPoint.Name.ToUpper <> _plotSettings.YAxisReportPointName.ToUpper Then
            pointValid = False
            Exit Sub
        End If

        Dim myPoint As New PlotPoint(reportPoint.Curve.Cycle.FileNumber, _
            reportPoint.Curve.Cycle.CycleNumber, reportPoint.Curve.Name, Solrato.S200.Evaluation.Shared.SortOrder.AsDefined)

        ' The point starts valid; any failing axis then clears it.
        pointValid = True

        If Me.PlotSettings.ReportPointYAxisAdjustment.AxisHasValidAdjustment Then
            'adjustment tested on active
            pointValid = Me.GetAxisAdjustedValueFromReportPoint(reportPoint, myPoint, True)
        Else
            ' The response type is compared in upper case, so stored settings match whatever their
            ' casing.
            Select Case _plotSettings.YAxisResponseType.ToUpper
                Case "Absolute Response".ToUpper
                    myPoint.SetYValue(reportPoint.AbsoluteResponse)
                Case "Relative Response".ToUpper
                    If reportPoint.IsRelativeResponseValid Then
                        myPoint.SetYValue(reportPoint.RelativeResponse)
                    Else
                        pointValid = False
                    End If
                Case "Slope".ToUpper
                    myPoint.SetYValue(reportPoint.Slope)
                Case "Baseline Difference (Cycle n+1 - Cycle n)".ToUpper
                    ' Baseline difference is only handled on the report-point-versus-variable
                    ' path.
                    Throw New NotSupportedException()
                Case Else
                    ' An unknown response type makes the evaluation manager remove this plot,
                    ' using the result window's parent. The window must therefore exist here.
                    _evaluationManager.RemoveMe(Me._plotResultWindow.MdiParent, Me)
            End Select
        End If

        'Get x-value
        Dim xReportPoint As ReportPointItem = reportPoint.Curve.ReportPoints(_plotSettings.XAxisReportPointName)
        If xReportPoint IsNot Nothing Then 'Report point found
            ' The X adjustment is applied even when Y already failed. AndAlso with the earlier
            ' result keeps a Y failure from being hidden by a good X value.
            If Me.PlotSettings.ReportPointXAxisAdjustment.AxisHasValidAdjustment Then
                'adjustment tested on active
                pointValid = Me.GetAxisAdjustedValueFromReportPoint(xReportPoint, myPoint, False) AndAlso pointValid
            Else
                Select Case _plotSettings.XAxisResponseType.ToUpper
                    Case "Absolute Response".ToUpper
                        myPoint.SetXValues(xReportPoint.AbsoluteResponse)
                    Case "Relative Response".ToUpper
                        If xReportPoint.IsRelativeResponseValid Then
                            myPoint.SetXValues(xReportPoint.RelativeResponse)
                        Else
                            pointValid = False
                        End If
                    Case "Slope".ToUpper
                        myPoint.SetXValues(xReportPoint.Slope)
                    Case "Baseline Difference (Cycle n+1 - Cycle n)".ToUpper
                        Throw New NotSupportedException()
                    Case Else
                        _evaluationManager.RemoveMe(Me._plotResultWindow.MdiParent, Me)
                End Select
            End If
        Else
            pointValid = False
        End If
        ' Returned even if invalid, which lets the caller read its fields when it needs to.
        point = myPoint
    End Sub

    ''' <summary>
    ''' Takes the value from the current adjustment for the given axis, found by the report point's
    ''' curve, file and cycle. The point fails when there is no valid adjustment for the curve or no
    ''' adjusted item for that cycle. An adjusted item that is itself invalid keeps the point valid
    ''' but marks it discarded, so it stays on the chart and is left out of fits and statistics.
    ''' </summary>
    Private Function GetAxisAdjustedValueFromReportPoint(ByVal reportPoint As ReportPointItem, _
        ByVal myPoint As PlotPoint, ByVal isYAxis As Boolean) As Boolean
        Dim pointValid As Boolean = True

        Dim axisAdjustment As AdjustmentBase
        If isYAxis Then
            axisAdjustment = Me.PlotSettings.ReportPointYAxisAdjustment.CurrentAdjustment
        Else
            axisAdjustment = Me.PlotSettings.ReportPointXAxisAdjustment.CurrentAdjustment
        End If

        Dim curveAdjustment As CurveAdjustmentBase = axisAdjustment.CurveAdjustment(reportPoint.Curve.Name)
        'adjustment tested on active in CreatePlotpoint
        If curveAdjustment IsNot Nothing AndAlso curveAdjustment.IsValid Then
            ' Both axes take the adjusted item's YValue; only the point field it is written to
            ' changes.
            Dim adjustment As PointItem = curveAdjustment.GetAdjustedPointItem(reportPoint.Curve.Cycle.FileNumber, reportPoint.Curve.Cycle.CycleNumber)
            If adjustment Is Nothing Then
                pointValid = False
            ElseIf adjustment.IsValid Then
                If isYAxis Then
                    myPoint.SetYValue(adjustment.YValue)
                Else
                    myPoint.SetXValues(adjustment.YValue)
                End If
            Else
                myPoint.DiscardedInAdjustment = True
            End If
        Else
            pointValid = False
        End If
        Return pointValid
    End Function

    ''' <summary>
    ''' Fills y from the Y-axis response type. It fails when the report point, or its relative
    ''' response, is invalid, or when no baseline difference can be formed.
    ''' </summary>
    Private Function GetValueForReportPointVsVariable(ByVal reportPoint As ReportPointItem, ByVal myPoint As PlotPoint) As Boolean
        Dim pointValid As Boolean = True

        Select Case _plotSettings.YAxisResponseType.ToUpper
            Case "Absolute Response".ToUpper
                If reportPoint.IsValid Then
                    myPoint.y = CSng(reportPoint.AbsoluteResponse)
                Else
                    pointValid = False
                End If
            Case "Relative Response".ToUpper
                If reportPoint.IsRelativeResponseValid Then
                    myPoint.y = CSng(reportPoint.RelativeResponse)
                Else
                    pointValid = False
                End If
            Case "Slope".ToUpper
                If reportPoint.IsValid Then
                    myPoint.y = CSng(reportPoint.Slope)
                Else
                    pointValid = False
                End If
            Case "Baseline Difference (Cycle n+1 - Cycle n)".ToUpper
                Dim baseline As Single
                ' The baseline difference comes from the plot settings, which work it out for this
                ' report point.
                If _plotSettings.GetBaselineDifference(reportPoint, baseline) Then
                    myPoint.y = baseline
                Else
                    pointValid = False
                End If
            Case Else
                ' An unknown response type makes the evaluation manager remove this plot, using
                ' the result window's parent.
                _evaluationManager.RemoveMe(Me._plotResultWindow.MdiParent, Me)
        End Select
        Return pointValid
    End Function

    ''' <summary>
    ''' Sets a numeric x for the Cycle or File variable and reports whether that value is among the
    ''' selected variable values. The type of the first selected value decides the comparison: as
    ''' Double if it is a Double, otherwise as text. For example, cycle 7 sets x to 7 and the
    ''' display value to "7". SelectedVariableValues must hold at least one element, because its
    ''' first element is read.
    ''' </summary>
    Private Function SetXValuesPoint(ByVal myPoint As PlotPoint, _
        ByVal keywordKey As String, ByVal defaultXValue As Single) As Boolean
        myPoint.KeywordKey = keywordKey
        myPoint.DefaultXValue = defaultXValue
        myPoint.x = myPoint.DefaultXValue
        myPoint.KeyWordValue = myPoint.DefaultXValue.ToString
        myPoint.IsKeyWordNumerical = True
        myPoint.NumberFormat = ValueFormat.None
        'Only plot points if selected variables for x axis contains this point
        If TypeOf _plotSettings.SelectedVariableValues(0) Is Double AndAlso _plotSettings.SelectedVariableValues.Contains(Val(myPoint.x)) OrElse _
            Not (TypeOf _plotSettings.SelectedVariableValues(0) Is Double) AndAlso _plotSettings.SelectedVariableValues.Contains(myPoint.x.ToString) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds a point for the Y-axis report point; other report points give invalid. The x value
    ''' depends on the x-axis variable. Cycle and File use their numbers. "File &amp; Cycle" and
    ''' categorical keywords get sequential positions. Concentration and molecular weight use Val of
    ''' the keyword text. Numeric keywords are parsed with the invariant culture. The point reaches
    ''' the caller only when valid before the x step, or through the keyword branch.
    ''' </summary>
    Friend Sub GetPointForReportPointVsVariable(ByVal reportPoint As ReportPointItem, ByRef point As PlotPoint, ByRef pointValid As Boolean, ByRef xAxisNumber As Integer, ByRef keyWordToXAxisNumber As Hashtable)

        'Save Y value to plotPoint object.
        'Y-value for x axis is set in variable case.

        Dim myPoint As PlotPoint = Nothing
        ' Unlike the report-point-versus-report-point path, this name match is case-sensitive.
        If reportPoint.Name = _plotSettings.YAxisReportPointName Then
            myPoint = New PlotPoint(reportPoint.Curve.Cycle.FileNumber, reportPoint.Curve.Cycle.CycleNumber, reportPoint.Curve.Name, _plotSettings.SortOrder)

            ' On binding level screens, points from clean screen cycles are drawn as larger
            ' crosses so they stand out from sample points.
            If Me.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen AndAlso reportPoint.Curve.Cycle.CycleASP = CycleASP.CleanScreen Then
                myPoint.Style.MarkerStyle = psMarkerStyle.psCross
                myPoint.Style.Size += 4
            End If
            pointValid = True

            'Apply report point adjustment
            If Me.PlotSettings.ReportPointYAxisAdjustment.AxisHasValidAdjustment Then
                'adjustment tested on active
                pointValid = Me.GetAxisAdjustedValueFromReportPoint(reportPoint, myPoint, True)
            Else
                ' Without a valid Y adjustment, the value comes from the chosen response type.
                pointValid = GetValueForReportPointVsVariable(reportPoint, myPoint)
            End If

            ' An infinite or NaN y cannot be drawn, so such points are dropped whichever way the
            ' value was produced.
            If Single.IsInfinity(myPoint.y) Or Single.IsNaN(myPoint.y) Then
                pointValid = False
            End If
        Else 'Only perform plot for y report point
            pointValid = False
        End If

        If pointValid Then
            ' The variable names are compared case-insensitively, so "CYCLE" also takes this
            ' branch.
            If _plotSettings.XAxisVariableName.ToUpper = "Cycle".ToUpper Then
                pointValid = pointValid And SetXValuesPoint(myPoint, "Cycle", _
                    reportPoint.Curve.Cycle.CycleNumber)
            ElseIf _plotSettings.XAxisVariableName.ToUpper = _FILE_VARIABLE.ToUpper Then
                pointValid = pointValid And SetXValuesPoint(myPoint, _FILE_VARIABLE, _
                    reportPoint.Curve.Cycle.FileNumber)
            ElseIf _plotSettings.XAxisVariableName.ToUpper = "File & Cycle".ToUpper Then
                myPoint.KeywordKey = "File & Cycle" 'do not translate
                ' For example, file 3 cycle 12 gives "3-12". The first new value met gets the
                ' current position and the counter moves on, so values are numbered in the order
                ' they appear.
                Dim sKeyWordValue As String = reportPoint.Curve.Cycle.FileNumber & _FILE_NO_CYCLE_NAME_SEPARATOR & _
                    reportPoint.Curve.Cycle.CycleNumber

                ' Values not selected get no position and make the point invalid.
                If Not _plotSettings.SelectedVariableValues.Contains(sKeyWordValue) Then
                    pointValid = False
                ElseIf Not keyWordToXAxisNumber.Contains(sKeyWordValue) Then
                    keyWordToXAxisNumber.Add(sKeyWordValue, xAxisNumber)
                    xAxisNumber += 1
                End If
                myPoint.KeyWordValue = sKeyWordValue
                myPoint.DefaultXValue = CSng(keyWordToXAxisNumber(sKeyWordValue))
                myPoint.x = myPoint.DefaultXValue
                myPoint.NumberFormat = ValueFormat.None
            Else 'all other variables concentration, MW, keywords not categorical
                Try
                    Dim keyword As KeywordItem

                    ' Concentration and molecular weight are always treated as numbers, even when
                    ' the keyword is not listed as numeric.
                    If _plotSettings.XAxisVariableName.ToUpper = _CONC_VARIABLE.ToUpper Or _
                        _plotSettings.XAxisVariableName.ToUpper = _MW_VARIABLE.ToUpper Then
                        'Set x value for point
                        myPoint.KeywordKey = _plotSettings.XAxisVariableName

                        ' Any failure here, including a missing keyword, marks the point invalid
                        ' instead of stopping the whole plot.
                        Try
                            keyword = reportPoint.Curve.KeyWords(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName))
                            If keyword IsNot Nothing AndAlso keyword.Value.Trim() <> "" Then
                                myPoint.KeyWordValue = keyword.Value
                                ' Val reads the leading number and always uses a period as the
                                ' decimal separator, so "12.5 nM" gives 12.5.
                                myPoint.DefaultXValue = CSng(Val(keyword.Value))
                                myPoint.x = myPoint.DefaultXValue
                                myPoint.IsKeyWordNumerical = True
                                myPoint.NumberFormat = ValueFormat.DecimalValue
                            Else
                                pointValid = False
                            End If
                            myPoint.x = myPoint.DefaultXValue

                            ' Selection is checked the same way as in SetXValuesPoint: as numbers
                            ' when the first selected value is a Double, otherwise as text.
                            If TypeOf _plotSettings.SelectedVariableValues(0) Is Double AndAlso _
                                Not _plotSettings.SelectedVariableValues.Contains(Val(reportPoint.Curve.KeyWords(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName)).Value)) Then
                                pointValid = False
                            ElseIf Not TypeOf _plotSettings.SelectedVariableValues(0) Is Double AndAlso _
                                Not _plotSettings.SelectedVariableValues.Contains(reportPoint.Curve.KeyWords(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName)).Value) Then
                                pointValid = False
                            End If
                        Catch ex As Exception
                            pointValid = False
                        End Try
                    Else
                        ' Any other variable is a keyword. It gets a sequential position when
                        ' categorical, or its parsed value when numeric.
                        myPoint.KeywordKey = _plotSettings.XAxisVariableName
                        keyword = reportPoint.Curve.KeyWords(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName))

                        ' Leaving here keeps the caller's point as passed in (Nothing in
                        ' CreatePlotPoints), so no point is added.
                        If keyword Is Nothing _
                        OrElse _plotSettings.SelectedVariableValues.Count = 0 Then
                            pointValid = False
                            Exit Sub
                        End If

                        If TypeOf _plotSettings.SelectedVariableValues(0) Is Double AndAlso _
                            Not _plotSettings.SelectedVariableValues.Contains(Val(keyword.Value)) Then
                            pointValid = False
                        ElseIf Not TypeOf _plotSettings.SelectedVariableValues(0) Is Double AndAlso _
                            Not _plotSettings.SelectedVariableValues.Contains(keyword.Value) Then
                            pointValid = False
                        ElseIf Not keyWordToXAxisNumber.Contains(keyword.Value) Then
                            ' Positions are handed out only to selected values, in the order they
                            ' are first met, and are shared by all points with the same text.
                            keyWordToXAxisNumber.Add(keyword.Value, xAxisNumber)
                            xAxisNumber += 1
                        End If

                        ' Whether the keyword is numeric is decided by the reader's list of
                        ' numerical keyword names, not by its text.
                        If _dataReader.NumericalKeywordNames.IndexOf(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName)) >= 0 Then
                            myPoint.IsKeyWordNumerical = True
                        End If
                        ' A numeric keyword with a blank value cannot be placed on a numeric axis.
                        If myPoint.IsKeyWordNumerical AndAlso keyword.Value.Trim() = "" Then
                            pointValid = False
                        End If
                        myPoint.KeyWordValue = keyword.Value

                        ' A numeric value is parsed with the invariant culture, so "2.5" gives
                        ' 2.5. Categorical values take their stored position.
                        If myPoint.IsKeyWordNumerical And keyword.Value <> "" Then
                            myPoint.DefaultXValue = CSng(Double.Parse(keyword.Value, CultureInfo.InvariantCulture))
                        Else
                            myPoint.DefaultXValue = CSng(keyWordToXAxisNumber(keyword.Value))
                        End If
                        myPoint.x = myPoint.DefaultXValue
                    End If
                Catch de As DataManagementException
                    If de.Type = DataManagementExceptionType.ObjectNotFound Then
                        pointValid = False
                    End If
                End Try
            End If
            point = myPoint
        End If
    End Sub


    ''' <summary>
    ''' Reads file number, cycle number and curve name from a tag. For example, "2-5:Fc1" gives 2, 5
    ''' and "Fc1". Tags without the colon leave all three outputs unchanged, so callers reusing the
    ''' variables keep the previous tag's values. A non-numeric file or cycle part makes
    ''' Integer.Parse throw.
    ''' </summary>
    Private Sub ParsePointTag(ByVal pointTag As String, ByRef fileNumber As Integer, ByRef cycleNumber As Integer, ByRef curveName As String)
        If pointTag.IndexOf(_CYCLE_NAME_CURVE_NAME_SEPARATOR) >= 0 Then
            Dim cycleName As String
            cycleName = pointTag.Substring(0, pointTag.IndexOf(_CYCLE_NAME_CURVE_NAME_SEPARATOR))
            fileNumber = Integer.Parse(cycleName.Substring(0, cycleName.IndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR)))
            cycleNumber = Integer.Parse(cycleName.Substring(cycleName.IndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR) + 1))
            curveName = pointTag.Substring(pointTag.IndexOf(_CYCLE_NAME_CURVE_NAME_SEPARATOR) + 1)
        End If
    End Sub


    ''' <summary>
    ''' For names starting with "Sample", returns the text after the second underscore; any other
    ''' name is returned as is.
    ''' </summary>
    Friend Function RetrieveKeyWordDisplayName(ByVal name As String) As String
        If name.StartsWith(_SAMPLE) Then
            Dim underScoreIndex As Integer
            Dim strLen As Integer = name.Length
            ' InStr positions are 1-based. For "Sample_1_Conc" the first underscore is at 7 and
            ' the second at 9, and Substring(9, 4) returns "Conc".
            underScoreIndex = InStr(name, "_")
            underScoreIndex = InStr(underScoreIndex + 1, name, "_")
            ' With fewer than two underscores the second InStr gives 0, so the whole name is
            ' returned. "Sample_Conc" stays "Sample_Conc".
            Return name.Substring(underScoreIndex, strLen - underScoreIndex)
        Else
            Return name
        End If
    End Function


    ''' <summary>
    ''' Opens a modal sensorgram view for the tagged points. Several tags are shown together under
    ''' one title. A single tag gets a header with cycle and curve, plus the file when more than one
    ''' result file is joined. An empty list opens nothing. The form is always disposed, even when
    ''' showing it throws.
    ''' </summary>
    Friend Sub ShowSensorgram(ByVal parent As Form, ByVal tagList As ArrayList)
        Dim strTagname As String
        Dim curveName As String = ""
        Dim fileNo, cycleNo As Integer
        Dim sensorgramCurveNames As New List(Of String)
        Dim cycleIDs As New List(Of CycleId)
        Dim headerName As String = ""
        Dim sensorgram As SensorgramLightForm

        If tagList.Count = 0 Then
            Exit Sub
        End If

        sensorgram = New SensorgramLightForm(Me._dataReader)
        Try
            sensorgram.DisplayReportPointIDs = True

            If tagList.Count > 1 Then
                For Each strTagname In tagList
                    ParsePointTag(strTagname, fileNo, cycleNo, curveName)
                    If cycleNo.ToString() <> "" And curveName <> "" Then
                        sensorgramCurveNames.Add(curveName)
                        cycleIDs.Add(New CycleId(fileNo, cycleNo))
                    End If
                Next
                sensorgram.AddSensorgrams(cycleIDs, sensorgramCurveNames, "Sensorgrams")
            ElseIf tagList.Count = 1 Then
                strTagname = CStr(tagList(0))
                ParsePointTag(strTagname, fileNo, cycleNo, curveName)
                ' For example, a single file gives "Cycle: 5      Curve: Fc1", while joined files
                ' put "File: 2" in front.
                If Me._dataReader.NumberOfResultFiles > 1 Then
                    headerName = "File: " & fileNo.ToString() & _
                        "      Cycle: " & cycleNo.ToString() _
                        & "      Curve: " & curveName
                Else
                    headerName = "Cycle: " & cycleNo.ToString() _
                        & "      Curve: " & curveName
                End If
                sensorgram.AddSensorgram(fileNo, cycleNo, curveName, headerName)
            End If

            sensorgram.DoModal(parent, "Sensorgrams", 800, 600)
        Finally
            If sensorgram IsNot Nothing Then
                DirectCast(sensorgram, IDisposable).Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Fits every fitted curve with the chosen function, linear or four-parameter. Any other
    ''' setting leaves the curves unfitted. The fitted curves must already be built by
    ''' CreatePlotPoints.
    ''' </summary>
    Friend Sub CalculateSplineFit()
        For Each curve As FittedCurveItem In _fittedCurves
            Select Case _plotSettings.FittingFunction
                Case FittingFunction.Linear
                    curve.FitLinear()
                Case FittingFunction.Parameter
                    curve.Fit4Parameter()
            End Select
        Next
    End Sub

#End Region

#Region "Not UserEvent"
    ''' <summary>
    ''' Includes or excludes the cycles behind the tagged points. Both axis adjustments are asked
    ''' first, and a cancel from either leaves everything unchanged. If either reports that its
    ''' adjustment is invalidated, ranking and cut-off are turned off, except on fragment screens.
    ''' The evaluation manager is notified once at the end.
    ''' </summary>
    Friend Sub SetCurvesIncludeState(ByVal tagList As ArrayList, ByVal isIncluded As Boolean)
        Dim fileNo As Integer
        Dim cycleNo As Integer
        Dim curveName As String
        'Get cycle obj based on tagName.
        curveName = ""
        'For each tag in objectTagArray get the cycle object from the tag.
        Dim cycleList As List(Of CycleItem) = GetCycleList(tagList, curveName, fileNo, cycleNo)

        ' Both axes are asked even when one has no adjustment, so each adjustment can answer for
        ' itself.
        Dim yResponse As ExcludeIncludeResponse = Me.PlotSettings.ReportPointYAxisAdjustment.ContinueIncludeExclude(cycleList, True)
        Dim xResponse As ExcludeIncludeResponse = Me.PlotSettings.ReportPointXAxisAdjustment.ContinueIncludeExclude(cycleList, True)

        If Not (yResponse = ExcludeIncludeResponse.Cancel Or xResponse = ExcludeIncludeResponse.Cancel) Then

            If (yResponse = ExcludeIncludeResponse.Invalidated _
            Or xResponse = ExcludeIncludeResponse.Invalidated) _
            AndAlso Not _plotSettings.IsFragmentScreen Then
                Me.RankingCutOff.SetRankingModeWithEvent(RankingMode.None)
            End If

            ' A cycle tagged by several curves has its include state set once per tag.
            For Each tag As String In tagList
                ParsePointTag(tag, fileNo, cycleNo, curveName)
                If cycleNo.ToString() <> "" And curveName <> "" Then
                    SetCycleIncludeState(isIncluded, fileNo, cycleNo)
                End If
            Next
            Me.TellEvaluationManagerThatCycleIncludeStateIsChanged()
        End If

    End Sub
#End Region

#Region "UserEvent"
    ''' <summary>
    ''' Overridable so a subclass can react differently. The base version sends one
    ''' CycleIncludeStateChanged update.
    ''' </summary>
    Protected Overridable Sub TellEvaluationManagerThatCycleIncludeStateIsChanged()
        _evaluationManager.Update(UpdateType.CycleIncludeStateChanged)
    End Sub
#End Region

#Region "UserFunction"

#Region "UserFunction.public"

    ''' <summary>
    ''' The include state is written through the data modifier, not changed on the cycle objects
    ''' directly.
    ''' </summary>
    Protected Overridable Sub SetCycleIncludeState(ByVal isIncluded As System.Boolean, ByVal fileNumber As System.Int32, ByVal cycleNumber As System.Int32)
        _dataModifier.SetCycleIncludeState(fileNumber, cycleNumber, isIncluded)
    End Sub

    ''' <summary>
    ''' CreatePlotPoints uses this to leave points from excluded cycles out of fitting.
    ''' </summary>
    Friend Overridable Function IsCycleIncluded(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As Boolean Implements ICycleIsIncluded.IsCycleIncluded
        Return _dataReader.GetCycle(fileNumber, cycleNumber).IsIncluded
    End Function


#End Region

#Region "UserFunction.private"

    ''' <summary>
    ''' Returns the cycle for each parsable tag, with repeats when several curves share a cycle. The
    ''' output parameters end up holding the values from the last tag that parsed.
    ''' </summary>
    Private Function GetCycleList(ByVal tagList As ArrayList, ByRef curveName As String, ByRef fileNumber As Integer, ByRef cycleNumber As Integer) As List(Of CycleItem)
        Dim cycleList As List(Of CycleItem)

        cycleList = New List(Of CycleItem)
        For Each tag As String In tagList
            ParsePointTag(tag, fileNumber, cycleNumber, curveName)
            If cycleNumber.ToString() <> "" And curveName <> "" Then
                cycleList.Add(Me._dataReader.GetCycle(fileNumber, cycleNumber))
            End If
        Next
        Return cycleList
    End Function

#End Region

#End Region

#Region "Notify"

#End Region

#Region "Global"
    ''' <summary>
    ''' Palette for values without a predefined color. CreatePlotPoints picks entries by rank modulo
    ''' its length, so a 21st value reuses the first color.
    ''' </summary>
    Private Shared _colors As Color() = New Color() _
    {Color.Red, Color.ForestGreen, Color.Blue, _
      Color.Magenta, Color.DarkTurquoise, Color.Goldenrod, _
      Color.DarkGray, Color.DarkMagenta, Color.LimeGreen, _
      Color.Tomato, Color.BlueViolet, Color.Firebrick, _
      Color.Violet, Color.DarkSlateGray, Color.Chocolate, _
      Color.MediumOrchid, Color.Maroon, Color.CornflowerBlue, _
       Color.MediumVioletRed, Color.YellowGreen}


    ''' <summary>
    ''' The single-bit cycle purposes of CycleASP, each once: the enum also holds other names of these
    ''' and values that are masks.
    ''' </summary>
    Friend Shared ReadOnly Property CycleASPs() As IEnumerable(Of CycleASP)
        Get
            ' v And (v - 1) is zero only for single bits. For example, 8 And 7 is 0 and is kept,
            ' while 12 And 11 is 8 and is dropped. Distinct removes repeated values, and values
            ' above Undefined are excluded.
            Return [Enum].GetValues(GetType(CycleASP)).Cast(Of CycleASP)().Distinct().Where(Function(v) v <= CycleASP.Undefined AndAlso (CInt(v) And (CInt(v) - 1)) = 0)
        End Get
    End Property

    Friend Function GetCycleTypesAsArraylist() As ArrayList
        'Function returns only those cycle types that were selected when the _plot was first generated.
        Dim arr As ArrayList = New ArrayList
        For Each so As CycleASP In CycleASPs
            ' A purpose is listed when its bit is set in the selected cycle types, and its name is
            ' the one FirstDeclaredName gives.
            If (_plotSettings.SelectedCycleTypes And so) > 0 Then
                arr.Add(FirstDeclaredName(so))
            End If
        Next
        Return arr
    End Function

    Friend Function GetSelectedCycleTypes() As ArrayList
        'Function returns only those cycle types that were selected when the _plot was first generated.
        Dim arr As ArrayList = New ArrayList
        For Each so As CycleASP In CycleASPs
            ' Same bit test as above, but the enum values themselves are returned instead of
            ' names.
            If (_plotSettings.SelectedCycleTypes And so) > 0 Then
                arr.Add(so)
            End If
        Next
        Return arr
    End Function

#Region "SortCol"
    ''' <summary>
    ''' Sorts the table grid by a column. The first click on a column sorts descending, and later
    ''' clicks toggle direction. The direction is kept in the header cell's Tag and copied into the
    ''' settings. With useSameSortDirection the stored Tag is reused, and a missing Tag converts to
    ''' Ascending (value 0). The grid is then resized and made read-only again.
    ''' </summary>
    Friend Sub SortCol(ByVal grid As GridControl, ByVal sortColumn As Integer, Optional ByVal useSameSortDirection As Boolean = False)
        Dim wrapper As New GridWrapper(grid, Nothing)
        'Grid must have focus when change colstates to headercell
        grid.Focus()

        ' The grid is writable only while header cell types and tags are changed, and is set back
        ' to read-only below.
        grid.ReadOnly = False

        grid.BeginUpdate()
        If Not useSameSortDirection Then
            ' The previously sorted column loses its sort header before the new column is marked.
            ' The first call resets column 0, since the field starts at 0.
            If _sortedColumn >= 0 Then
                grid(0, _sortedColumn).CellType = "Header"
            End If

            'Set column state to columnHeaderCell instead of Header.
            grid(0, sortColumn).CellType = "ColumnHeaderCell"

            If grid(0, sortColumn).HasTag Then
                ' A Tag of 0 is Ascending, so the next sort goes descending; any other stored
                ' value switches to ascending.
                If CInt(grid(0, sortColumn).Tag) = 0 Then
                    'Ascending
                    grid(0, sortColumn).Tag = ListSortDirection.Descending
                    _plotSettings.GridSortOrder = ListSortDirection.Descending
                Else
                    'Descending
                    grid(0, sortColumn).Tag = ListSortDirection.Ascending
                    _plotSettings.GridSortOrder = ListSortDirection.Ascending
                End If
            Else
                ' A column sorted for the first time always starts descending.
                grid(0, sortColumn).Tag = ListSortDirection.Descending
                _plotSettings.GridSortOrder = ListSortDirection.Descending
            End If
        End If
        ' The sort uses the Tag stored on the header cell, not the settings value, so the two are
        ' kept equal above.
        grid.Data.SortByColumn(sortColumn, CType(grid(0, sortColumn).Tag, ListSortDirection))

        'Autofit columns after sort. SortByColumn sometimes leaves the first column wider than necessary
        wrapper.ResizeColumnsToFitContents(0, 0, grid.RowCount, grid.ColCount, True, False)

        ' Width is the sum of all column widths plus 4 pixels and the vertical scroll bar width,
        ' so no horizontal scrolling is needed.
        Dim w As Integer = grid.ColWidths.GetTotal(0, grid.ColCount)
        grid.Width = w + 4 + SystemInformation.VerticalScrollBarWidth

        'Grid.Focus() will change column from ColumnHeaderCell to Header
        'and sort by Reportpoint will not happen.
        grid.EndUpdate()
        grid.ReadOnly = True
        grid.Refresh()

        ' Stored in both the settings and the field: the field drives the header reset on the next
        ' sort.
        _plotSettings.SortedColumn = CInt(sortColumn)
        _sortedColumn = sortColumn
    End Sub
#End Region

    ''' <summary>
    ''' Picks how x-axis labels are drawn. Report-point-versus-report-point plots and numeric
    ''' keywords use decimal labels. "Cycle" and "File &amp; Cycle" use integer labels. Categorical
    ''' keywords are hidden, since their x values are only positions.
    ''' </summary>
    Friend Function SetXAxisLabelFormat(ByVal XAxisVariableName As String) As XAxisScaleEnum
        ' Initialize labels
        If Me.PlotSettings.PlotType = PlotType.ReportPointVsReportPoint Then
            Return XAxisScaleEnum.DoubleLabel
        End If
        Select Case XAxisVariableName.ToUpper
            Case "Cycle".ToUpper, "File & Cycle".ToUpper
                Return XAxisScaleEnum.IntegerLabel
            Case Else
                ' Display names are resolved to stored keyword names through the same two steps
                ' GetColorByItem uses.
                XAxisVariableName = PlotConfigSettings.GetRealKeywordName(XAxisVariableName)
                Dim realKeyWordName As String
                realKeyWordName = Me.PlotSettings.Variables.GetRealName(XAxisVariableName)
                If _dataReader.NumericalKeywordNames.IndexOf(realKeyWordName) < 0 Then
                    'Keywordname categorical
                    Return XAxisScaleEnum.Hidden
                End If
                Return XAxisScaleEnum.DoubleLabel
        End Select
    End Function

#End Region

#Region "Overrides"

    Protected Overrides Sub Initialize()
        PlotConfigSettings.Initialize()
    End Sub
    Protected Overrides Sub OnClose()
        ' OnCloseWindow is raised only after the cached data is cleared and the settings dialog is
        ' disposed. It is raised before the result window is disposed, so listeners can still
        ' reach that window.
        Me._plotSettings = Nothing
        Me._sortedColumn = 0
        Me.PlotSettingsWindowEnsureDispose = Nothing
        Me._plotPoints = Nothing
        Me._plotPointPurposes = Nothing
        Me._reportPointNames = Nothing
        Me._sampleReportPointNames = Nothing
        Me._curveNames = Nothing
        Me._keyWordNames = Nothing
        RaiseEvent OnCloseWindow()
        Me.PlotResultWindowEnsureDispose = Nothing
        Me._editMode = False
    End Sub

    Protected Overrides Sub OnCreate(ByVal parent As System.Windows.Forms.Form, ByRef cancel As Boolean)
        ' Numbering starts at 2. If the default name and its "2" variant are taken, the name
        ' becomes the default name followed by " 3".
        Dim number As Integer = 2
        Me._name = Me.GetDefaultName()
        While Not Me._evaluationManager.VerifyEvaluationItemName(Me, Me._name, "", True)
            Me._name = Me.GetDefaultName() & " " & number.ToString
            number += 1
        End While

        ' The settings dialog runs first. The edit dialog only runs when that one was not
        ' cancelled, and returning False from it cancels creation.
        DisplaySettingsFormFollowedByCreateOfResultWindow(parent, cancel)

        If Not cancel Then
            cancel = Not Me.DisplayModalPlotEditDialog(parent)
        End If
    End Sub

    Protected Overridable Function DisplayModalPlotEditDialog(ByVal parent As Form) As Boolean
        'This is implemented by EditHistory which is the only class that inherits
        'Plot when the plot is created.
        'In all other cases the new plot is created via DisplaySettingsFormFollowedByCreateOfResultWindow
        Return True
    End Function

    ''' <summary>
    ''' Overridable factory for the settings dialog, used both on create and on edit.
    ''' </summary>
    Protected Overridable Function CreatePlotSettingsForm() As IPlotSettingsForm
        Return New PlotSettingsForm
    End Function

    ''' <summary>
    ''' Creates fresh settings and picks a default ColorBy: residual binding for clean screens,
    ''' binding behavior for binding level screens, the AssayStepPurpose keyword if present, else
    ''' curve. On OK it makes sure a curve is selected, sets default cycle types, initializes both
    ''' axis adjustments and the cut-off, refreshes the result plot curves and variables, and opens
    ''' a new result window. Cancel leaves no window.
    ''' </summary>
    Protected Sub DisplaySettingsFormFollowedByCreateOfResultWindow(ByVal parent As Form, ByRef cancel As Boolean)
        Dim ds As DataSelection
        Me._plotSettings = New PlotSettings(Me._name, Me._dataReader, Me, Me.EvaluationPlotType)
        ds = Me.GetDataSelection
        ' Done before the dialog so it sees the result plot curves. It is repeated after OK
        ' because the dialog may change the selection.
        UpdateResultPlotCurves(ds)
        If Me.EvaluationPlotType <> EvaluationPlotType.QCPlot Then
            ' A clone is stored, so later edits to this plot's annotations leave the shared local
            ' list unchanged.
            Me.Annotations = AnnotationHandler.CloneAnnotaionList(AnnotationHandler.LocalAnnotations)
        End If
        Me.PlotSettingsWindowEnsureDispose = Me.CreatePlotSettingsForm

        Dim availableKeywordNames As List(Of String) = _dataReader.KeywordNames()
        If Me._plotSettings.EvaluationPlotType = EvaluationPlotType.CleanScreen Then
            Me._plotSettings.ColorBy = "Residual Binding"
        ElseIf Me._plotSettings.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then
            Me._plotSettings.ColorBy = "Binding Behavior"
        ElseIf availableKeywordNames.Contains("AssayStepPurpose") Then
            Me._plotSettings.ColorBy = "AssayStepPurpose"
        Else
            Me._plotSettings.ColorBy = _CURVE_SELECTED_SERIES
        End If

        If _plotSettingsWindow.DoModal(parent, Me) = DialogResult.OK Then
            cancel = False
            ' With nothing selected, the first available curve is taken, so at least one curve
            ' must be available.
            If Me._plotSettings.SelectedCurveNames.Count = 0 Then
                Me._plotSettings.SelectedCurveNames.Add(CType(Me._plotSettings.AvailableCurveNames.Item(0), String))
            End If
            Me._plotSettings.SelectedCycleTypes = GetDefaultSelectedCycleTypes()

            ' True sets up the Y-axis adjustment and False the X-axis one.
            Me.PlotSettings.InitializeReportPointAdjustment(True)
            Me.PlotSettings.InitializeReportPointAdjustment(False)
            Me.PlotSettings.InitializeRankingCutOff()
            ds = GetDataSelection()
            UpdateResultPlotCurves(ds)

            'What datapoints should belong to the selected curves?
            'This sub should be the same as in ExecuteSelectedCurveNamesChanged. 
            Me.PlotSettings.PopulateAvaliableCurvesAndReportPointsAndVariables(Me, GetDataSelection(), False)

            Me.PlotResultWindowEnsureDispose = New PlotWindow(Me)
        Else
            cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Overridable so a subclass can start with fewer cycle purposes. The base version takes every
    ''' cycle type in the settings.
    ''' </summary>
    Friend Overridable Function GetDefaultSelectedCycleTypes() As Data.EvaluationDataManagement.CycleASP
        Return Me._plotSettings.CycleTypes
    End Function

    ''' <summary>
    ''' Brings the result plot curves in line with the data. It first adds curves from the
    ''' selection, then removes stored curves that no longer exist or, when globally excluded points
    ''' are not wanted, whose cycle is excluded. Returns the cycles of added and removed curves,
    ''' with repeats possible. The loop walks a copy so removing entries is allowed.
    ''' </summary>
    Private Function UpdateResultPlotCurves(ByVal theDataSelection As DataSelection) As IEnumerable(Of CycleItem)

        Dim result As List(Of CycleItem) = AddToResultPlotCurves(theDataSelection)

        For Each plotCurve As ResultPlotCurve In Me._plotSettings.ResultPlotCurves.ToArray()
            Dim curve As CurveItem = _dataReader.GetCurve(plotCurve.FileNo, plotCurve.CycleNo, plotCurve.CurveName)
            If curve Is Nothing OrElse _
                (Not Me.IncludeGloballyExcludedReportPoints AndAlso Not curve.Cycle.IsIncluded) Then
                Me._plotSettings.ResultPlotCurves.Remove(plotCurve)
                If curve IsNot Nothing Then
                    ' Removed curves whose cycle still exists are reported as well, so callers see
                    ' include-state changes in both directions.
                    result.Add(curve.Cycle)
                End If
            End If
        Next
        Return result
    End Function

    Friend Function AddToResultPlotCurves(ByVal theDataSelection As DataSelection) As List(Of CycleItem)
        Dim result As New List(Of CycleItem)
        For Each reportPoint As ReportPointItem In _dataReader.GetReportPoints(theDataSelection)
            ' The condition keeps a report point when its cycle is included or when globally
            ' excluded points are wanted, so with the base True every point is kept.
            If reportPoint.Curve.Cycle.IsIncluded _
                OrElse (Me.IncludeGloballyExcludedReportPoints AndAlso Not reportPoint.Curve.Cycle.IsIncluded) Then
                ' A curve is identified by file, cycle and curve name, so each is added once
                ' however many report points it has.
                If Me.PlotSettings.ResultPlotCurves.Where(Function(x As ResultPlotCurve) x.FileNo = reportPoint.Curve.Cycle.FileNumber AndAlso _
                        x.CycleNo = reportPoint.Curve.Cycle.CycleNumber AndAlso x.CurveName = reportPoint.Curve.Name).FirstOrDefault() Is Nothing Then
                    Me.PlotSettings.ResultPlotCurves.Add( _
                       New ResultPlotCurve(reportPoint.Curve.Cycle.FileNumber, _
                            reportPoint.Curve.Cycle.CycleNumber, reportPoint.Curve.Name, False))
                    result.Add(reportPoint.Curve.Cycle)
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Selection of available curves and every available cycle purpose for the Y-axis report point.
    ''' Enum.Parse throws if a stored purpose name is not a CycleASP name.
    ''' </summary>
    Friend Function GetDataSelection() As DataSelection
        Dim ds As New DataSelection
        ds.AddCurve(GetCurvesForDataSelection())
        For Each cycleAspName As String In _plotSettings.AvailableCycleASPs
            ds.AddCycleASP(CType([Enum].Parse(GetType(CycleASP), cycleAspName), CycleASP))
        Next

        ds.AddReportPoint(_plotSettings.YAxisReportPointName)
        Return ds
    End Function

    ''' <summary>
    ''' Overridable so a subclass can narrow the curves used for data selection.
    ''' </summary>
    Protected Overridable Function GetCurvesForDataSelection() As List(Of String)
        Return _plotSettings.AvailableCurveNames.Cast(Of String).ToList()
    End Function

    Friend Function GetCurvesForSelectedCurves() As List(Of String)
        Return _plotSettings.ConvertArrayListToStringArrayList(_plotSettings.SelectedCurveNames)
    End Function

    ''' <summary>
    ''' Edits the plot through the settings dialog on a clone of the settings; cancel puts the
    ''' original back. After OK, QC plots reset their selection. Other plots compare old and new
    ''' settings, tell the user what will be reset and later show the plot window modally. Then
    ''' result curves, adjustments, cut-off, excluded cycles and the window are refreshed. Returns
    ''' True only when the edit is accepted.
    ''' </summary>
    Protected Overrides Function OnEdit(ByVal parent As MdiParentBaseForm) As Boolean
        _editMode = True
        ' Non-QC plots get a new result window before the dialog, replacing and disposing any
        ' existing one.
        If Me.EvaluationPlotType <> EvaluationPlotType.QCPlot Then
            Me.PlotResultWindowEnsureDispose = New PlotWindow(Me)
            Me.IsViewCreated = True
        End If
        Dim backupPlotSettings As PlotSettings


        ' The dialog works on the clone, while currentPlotSettings keeps the pre-edit state for
        ' comparison and for restoring on cancel.
        backupPlotSettings = DirectCast(_plotSettings.Clone(), PlotSettings)
        Dim currentPlotSettings As PlotSettings = Me.PlotSettings

        Me.PlotSettings = backupPlotSettings
        'These X-and Y-axis must be saved before edit and restored when cancel is clicked.
        Me.PlotSettingsWindowEnsureDispose = Me.CreatePlotSettingsForm
        ' Clearing these caches makes the dialog read report point names from the reader again.
        _reportPointNames = Nothing
        _sampleReportPointNames = Nothing

        If _plotSettingsWindow.DoModal(parent, Me) <> DialogResult.OK Then
            'This is possible when: if the Menuclick is done by accelerator
            _plotSettings = currentPlotSettings
            Return False
        Else

            'Display settings changed
            If Me.EvaluationPlotType = EvaluationPlotType.QCPlot Then
                ' QC plots always return to the first available curve and to a fixed set of cycle
                ' types after their dialog.
                _plotSettings.SelectedCurveNames.Clear()
                _plotSettings.SelectedCycleTypes = CType(0, CycleASP)
                _plotSettings.SelectedCurveNames.Add(CType(_plotSettings.AvailableCurveNames.Item(0), String))
                _plotSettings.SelectedCycleTypes = CType(415, CycleASP)
            End If

            'HasSettingsChanged should be called before _plotSettings.PopulateAvaliableCurvesAndReportPointsAndVariables(Me, GetDataSelection) is used
            Dim settingsChanged As Boolean = False
            If Me.EvaluationPlotType <> EvaluationPlotType.QCPlot Then
                ' Only the Y report point, Y response type, X variable name, selected curves and
                ' selected variable values are compared.
                settingsChanged = HasSettingsChanged(Me.PlotSettings, currentPlotSettings)
                If settingsChanged Then
                    Dim message As New StringBuilder
                    ' The heading appears only when something will actually be reset; a fragment
                    ' screen with no adjustment and no ranking gets only the cut-off line.
                    If Me.RankingCutOff.RankingMode <> RankingMode.None _
                       OrElse _plotSettings.ReportPointYAxisAdjustment.AxisHasValidAdjustment Then
                        message.AppendLine("Plot settings has been changed.")
                        message.AppendLine(Environment.NewLine)
                    End If

                    If _plotSettings.ReportPointYAxisAdjustment.AxisHasValidAdjustment _
                        AndAlso Me.RankingCutOff.RankingMode <> RankingMode.None Then
                        message.AppendLine("Previous report point adjustments will be removed.")
                        message.AppendLine("Ranking/cut-off will be turned off.")

                    ElseIf _plotSettings.ReportPointYAxisAdjustment.AxisHasValidAdjustment Then
                        message.AppendLine("Previous report point adjustments will be removed.")

                    ElseIf _plotSettings.IsFragmentScreen Then
                        'cut-off level returns to default (5.0 in cleanscreen else calculate)on OK
                        message.AppendLine("Cut-off level will be reset to default value.")

                    ElseIf Me.RankingCutOff.RankingMode <> RankingMode.None Then
                        message.AppendLine("Ranking/cut-off will be turned off.")
                    End If
                    If message.Length > 0 Then
                        [Shared].Util.EvalMessageBox(message.ToString(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

            ' Cycles added or removed since the last refresh decide whether the curves, report
            ' points and variables have to be repopulated.
            Dim ds As DataSelection = GetDataSelection()
            Dim added As IEnumerable(Of CycleItem) = UpdateResultPlotCurves(ds)
            'What datapoints should belong to the selected curves?
            If added.Any() Then
                Me._plotSettings.PopulateAvaliableCurvesAndReportPointsAndVariables(Me, GetDataSelection, False)
            End If

            ' Changed settings, or any QC plot, restart both axis adjustments and the ranking
            ' cut-off and clear the window's ranking columns.
            If settingsChanged OrElse _
                Me.EvaluationPlotType = EvaluationPlotType.QCPlot Then
                Me.PlotSettings.InitializeReportPointAdjustment(True)
                Me.PlotSettings.InitializeReportPointAdjustment(False)
                Me.PlotSettings.InitializeRankingCutOff()
                Me._plotResultWindow.ClearRankingCutOffColumns()
            End If

            ' Only matters when the settings are unchanged; changed settings have already
            ' restarted the adjustments.
            HandleAnyExcludedIncludedCycles(settingsChanged, added)


            Me._plotResultWindow.InitializePreviousNextDialogs()

            'Remove any curve and cycle number selected here.
            Me._plotResultWindow.UpdateGridsAndChart()


            'initialize ranking and cut off.
            Me._plotResultWindow.initializeRankingCutOff()
            If Me.EvaluationPlotType <> EvaluationPlotType.QCPlot Then
                ' If the plot window is cancelled, the pre-edit settings object is put back,
                ' undoing everything done in this edit.
                AddHandler Me._plotResultWindow.PlotCanceled, _
                    Sub(sender As Object, e As EventArgs)
                        Me.PlotSettings = currentPlotSettings
                    End Sub
                Dim plotResult As DialogResult = Me.ShowPlotWindowModal(parent)

                If plotResult <> DialogResult.OK Then
                    Return False
                End If
                ' Edit mode ends only on OK; a cancelled window returns False with edit mode still
                ' set.
                _editMode = False
            Else
                ' QC plots are not shown modally; the OnShow listeners show them.
                RaiseEvent OnShow(parent)
                'it is the ShowWindow() function that the copy
                'that is to be changed is selected.
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs only when the settings are unchanged and some cycles were added or removed. Both axis
    ''' adjustments are asked about those cycles. If either is invalidated, the user sees the Y
    ''' message (or else the X one) with the ranking question. Ranking is then turned off, or on
    ''' fragment screens the cut-offs return to their defaults, and the settings are cloned and
    ''' their variables repopulated.
    ''' </summary>
    Private Sub HandleAnyExcludedIncludedCycles(ByVal isDirty As Boolean, ByVal diff As IEnumerable(Of CycleItem))
        Dim sb_x As StringBuilder = Nothing
        Dim sb_y As StringBuilder = Nothing
        Dim excludedIncludedCycles As Boolean
        If Not isDirty AndAlso diff.Any() Then
            Dim rpChange_x As ExcludeIncludeResponse = Me.PlotSettings.ReportPointXAxisAdjustment.ContinueIncludeExclude(diff, False, sb_x, MessageType.OnEditItem)
            Dim rpChange_y As ExcludeIncludeResponse = Me.PlotSettings.ReportPointYAxisAdjustment.ContinueIncludeExclude(diff, False, sb_y, MessageType.OnEditItem)
            ' Invalidation on either axis is enough to reset ranking or cut-offs.
            excludedIncludedCycles = rpChange_x = ExcludeIncludeResponse.Invalidated OrElse rpChange_y = ExcludeIncludeResponse.Invalidated
            If excludedIncludedCycles Then
                If sb_y IsNot Nothing Then
                    [Shared].Util.EvalMessageBox(Me.Name & Environment.NewLine & sb_y.ToString & Environment.NewLine & Me.RankingCutOff.AcceptQuestion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf sb_x IsNot Nothing Then
                    [Shared].Util.EvalMessageBox(Me.Name & Environment.NewLine & sb_x.ToString & Environment.NewLine & Me.RankingCutOff.AcceptQuestion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If Not _plotSettings.IsFragmentScreen Then
                    Me.RankingCutOff.SetRankingModeWithEvent(RankingMode.None)
                Else
                    'default cut-off level in cleanscreen. It is calculated in Rx screen.
                    For Each cutOffOverride As KeyValuePair(Of String, CutOff) _
                        In Me.RankingCutOff.CurveNameAndCutOffs
                        ' Fragment screens keep cut-off mode but move each level back to its
                        ' default. For binding level screens this default comes from the current
                        ' points.
                        cutOffOverride.Value.Level = GetDefaultCutOffLevel(cutOffOverride.Key)
                    Next
                End If
            End If

            If rpChange_x = ExcludeIncludeResponse.Invalidated OrElse rpChange_y = ExcludeIncludeResponse.Invalidated Then
                ' A fresh clone replaces the settings object before its variables are rebuilt for
                ' the selected curves.
                Me.PlotSettings = DirectCast(Me.PlotSettings.Clone(), PlotSettings)
                Me.PlotSettings.Variables.PopulateVariablesForSelectedCurves(Me.PlotSettings.SelectedCurveNamesAsListOfString, Me.DataReader)

            End If
        End If


    End Sub


    ''' <summary>
    ''' Reports a change when the Y report point, Y response type or X variable name differs. It
    ''' also does so when the selected curves or selected variable values differ in count or
    ''' content. Order is ignored, so {A, B} and {B, A} count as unchanged. Variable values are
    ''' compared as text, so 5 and "5" match.
    ''' </summary>
    Friend Shared Function HasSettingsChanged(ByVal plotSettings As PlotSettings, ByVal backupSettings As PlotSettings) As Boolean
        'Display settings changed
        If plotSettings.YAxisReportPointName <> backupSettings.YAxisReportPointName _
            OrElse plotSettings.YAxisResponseType <> backupSettings.YAxisResponseType _
            OrElse plotSettings.XAxisVariableName <> backupSettings.XAxisVariableName Then
            Return True
        End If
        If plotSettings.SelectedCurveNames.Count <> backupSettings.SelectedCurveNames.Count Then
            Return True
        End If
        ' Membership is checked one way only; together with the equal-count check above, a missing
        ' name still shows as a change.
        Dim backupSettingsSelectedCurveNames As Object() = backupSettings.SelectedCurveNames.ToArray()
        For Each selectedCurveName As Object In plotSettings.SelectedCurveNames
            If Not backupSettingsSelectedCurveNames.Any(Function(p) CType(p, String) = CType(selectedCurveName, String)) Then
                Return True
            End If
        Next

        If plotSettings.SelectedVariableValues.Count <> backupSettings.SelectedVariableValues.Count Then
            Return True
        End If
        Dim backupSettingsSelectedVariableValues As Object() = backupSettings.SelectedVariableValues.ToArray()
        For Each selectedVariableValue As Object In plotSettings.SelectedVariableValues
            If Not backupSettingsSelectedVariableValues.Any(Function(p) CType(p, String) = CType(selectedVariableValue, String)) Then
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Showing results is left to the OnShow listeners.
    ''' </summary>
    Protected Overrides Sub OnShowResults(ByVal MDIParent As Solrato.S200.Evaluation.EvaluationManagement.MdiParentBaseForm)
        RaiseEvent OnShow(MDIParent)
    End Sub

    Protected Sub SetIsResultView()
        Me._plotResultWindow.IsResultView = True
    End Sub

    ''' <summary>
    ''' Does nothing without a result window. The curves-changed flag records whether this update
    ''' carried the CycleIsIncludedChanged bit, and then the listeners refresh.
    ''' </summary>
    Protected Overrides Sub OnUpdate(ByVal type As UpdateType)
        If _plotResultWindow IsNot Nothing Then
            If (type And UpdateType.CycleIsIncludedChanged) > 0 Then
                Me._curvesHaveBeenChanged = True
            Else
                Me._curvesHaveBeenChanged = False
            End If
            RaiseEvent OnUpdateData()
        End If
    End Sub

    Protected Sub UpdateReportPoints(ByVal type As UpdateType)
        ' Only the RePrepareReportPointsAndClearData bits are kept, so other update types raise
        ' nothing here.
        type = type And UpdateType.RePrepareReportPointsAndClearData
        If _plotResultWindow IsNot Nothing Then
            If type <> 0 Then
                RaiseEvent OnUpdateData()
            End If
        End If
    End Sub

    Protected Sub OnUpdateKeepVariableSelection()
        If _plotResultWindow IsNot Nothing Then
            RaiseEvent OnUpdateData()
        End If
    End Sub

    ''' <summary>
    ''' Restores a saved plot: loads settings from the section, sets the x-label format and
    ''' variables, takes the saved name, switches to result mode and opens a result window. Result
    ''' plot curves are rebuilt only when the saved settings have none.
    ''' </summary>
    Protected Overrides Sub OpenItemSpecific(ByVal section As Solrato.XmlManagement.XmlSection)
        _plotSettings = New PlotSettings("", _dataReader, Me, Me.EvaluationPlotType)
        'used in main eval window to show result plot

        Me._plotSettings.LoadSettings(section, False, "")

        ' Runs after loading, since the format depends on the loaded x-axis variable and plot
        ' type.
        _plotSettings.XAxisLabelFormat = SetXAxisLabelFormat(_plotSettings.XAxisVariableName)
        _plotSettings.Variables.PopulateVariablesForSelectedCurves(_plotSettings.SelectedCurveNamesAsListOfString, Me.DataReader)

        Me._name = Me._plotSettings.PlotName
        Me._plotSettings.ResultMode = True

        If Me.PlotSettings.ResultPlotCurves Is Nothing OrElse _
            Not Me.PlotSettings.ResultPlotCurves.Any() Then
            Dim ds As DataSelection = GetDataSelection()
            UpdateResultPlotCurves(ds)
        End If
        Me.PlotResultWindowEnsureDispose = New PlotWindow(Me)
    End Sub

    Protected Overrides Sub SaveItemSpecific(ByRef section As Solrato.XmlManagement.XmlSection)
        'only plots (no graphs) are saved!
        If _plotSettings IsNot Nothing Then
            ' Saved with False, unlike SaveToMethod which passes True for the same call.
            _plotSettings.SaveSettings(section, Me.Name, Me._dataReader, False)
        End If
    End Sub

    ''' <summary>
    ''' Loads settings from a method and refreshes the result plot curves before verifying.
    ''' Verification may cancel the load and may add to the message. On success, fragment screens
    ''' drop cut-offs for curves that are no longer selected, and a result window is created. A
    ''' non-empty message is shown after the window is created.
    ''' </summary>
    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As Solrato.XmlManagement.XmlSection, ByRef cancel As Boolean, ByRef message As String)
        message = ""
        'Same code is also used in PlotSettingsForm.changeSettings
        _plotSettings = New PlotSettings("", _dataReader, Me, Me.EvaluationPlotType)
        'used in eval main window to show result plot
        _plotSettings.LoadSettings(section, True, message)

        'When opening a method curves from that method should be selected.
        Dim ds As DataSelection = GetDataSelection()
        ' Done before verification so it sees the curves of this data set.
        UpdateResultPlotCurves(ds)

        cancel = _plotSettings.VerifySettings(Me.CreatedByDefaultMethod, _dataReader, Me, message)
        If Not cancel Then
            ' Cut-off names are copied to an array first, because removing entries while
            ' enumerating the live collection would fail.
            If Me.PlotSettings.IsFragmentScreen Then
                For Each cutoffRemovedCurveName In (From c As KeyValuePair(Of String, CutOff) _
                                                        In Me.RankingCutOff.CurveNameAndCutOffs _
                                                        Select c.Key).ToArray()
                    If Not Me.PlotSettings.SelectedCurveNames.Contains(cutoffRemovedCurveName) _
                        Then Me.RankingCutOff.RemoveCutOff(cutoffRemovedCurveName)
                Next
            End If
            _plotSettings.XAxisLabelFormat = SetXAxisLabelFormat(_plotSettings.XAxisVariableName)
            _plotSettings.Variables.PopulateVariablesForSelectedCurves(_plotSettings.SelectedCurveNamesAsListOfString, Me.DataReader)
            Me._name = Me._plotSettings.PlotName
            Me._plotSettings.ResultMode = True

            Me.PlotResultWindowEnsureDispose = New PlotWindow(Me)
            'message may have been altered by PlotSettings.VerifySettings
            If message <> "" Then
                'Inform user that RP cannot be adjusted
                [Shared].Util.EvalMessageBox(Me.Name & Environment.NewLine & Environment.NewLine & "Failed to perform Report Point adjustment:" & Environment.NewLine & message, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Protected Overrides Sub SaveToMethod(ByRef section As Solrato.XmlManagement.XmlSection, ByRef cancel As Boolean)
        ' Saved in method form (True), using this item's current name.
        Me._plotSettings.SaveSettings(section, Me.Name, Me._dataReader, True)
    End Sub

    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
        ' Gives the settings text for a method preview and always reports success.
        evalItemPreview = Me._plotSettings.SaveSettingsPreview(Me.Name, Me._dataReader)
        Return True
    End Function


    Protected Overrides Sub updateName()
        ' Without a result window nothing is renamed, not even the name stored in the settings.
        If _plotResultWindow IsNot Nothing Then
            Me._plotResultWindow.Name = Me.Name
            Me._plotResultWindow.Text = Me.Name
            Me._plotSettings.PlotName = Me.Name
            ' The plot name as part of the default plot title text has also to be changed!
            Me._plotResultWindow.UpdateChartName()
        End If
    End Sub

    Protected Overridable Function GetDefaultName() As String
        Return Me.ChildDisplayName
    End Function

    ''' <summary>
    ''' Replaces and disposes any existing result window, then marks the new one as a result view.
    ''' </summary>
    Protected Sub CreateNewResultViewPlotWindow()
        Me.PlotResultWindowEnsureDispose = New PlotWindow(Me)
        Me._plotResultWindow.IsResultView = True
    End Sub

    Protected Function ShowPlotWindowModal(ByVal parent As Form) As DialogResult
        Return _plotResultWindow.DoModal(parent)
    End Function

    Protected Overrides Sub Print(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        _plotResultWindow.Print(e)
    End Sub

    ''' <summary>
    ''' Rebuilds the print section list. Fragment screens get one chart section per curve cut-off,
    ''' named with "@" and the curve name. Other plots get one chart section. A table section is
    ''' always added but can be unchecked. Curve-fit and adjustment sections are added only when
    ''' fitting is shown or an axis has a valid adjustment.
    ''' </summary>
    Public Overrides Sub UpdatePrintSections()
        Dim plotClassName As String

        ClearAllPrintSections()

        plotClassName = "Plot"
        If Not _plotSettings.IsFragmentScreen Then
            AddPrintSection(plotClassName, _className & ": " & _name, PrintInclusionStatus.AlwaysChecked)
        ElseIf _plotSettings IsNot Nothing Then
            For Each cutoffItem As KeyValuePair(Of String, CutOff) _
                In _plotSettings.RankingCutOff.CurveNameAndCutOffs
                AddPrintSection(plotClassName, _className & ": " & _name & "@" & cutoffItem.Key, PrintInclusionStatus.AlwaysChecked)
            Next
        End If


        AddPrintSection(plotClassName & "-XYtable", _name & ": Table", PrintInclusionStatus.DefaultChecked)

        If Me._plotSettings IsNot Nothing Then
            If Me._plotSettings.PlotFittedCurves Then
                AddPrintSection(plotClassName & "-CurveFitting", _name & ": Curve Fit Parameters", PrintInclusionStatus.AlwaysChecked)
            End If
            If Me._plotSettings IsNot Nothing AndAlso _
                    (Me._plotSettings.ReportPointXAxisAdjustment.AxisHasValidAdjustment _
                    OrElse Me._plotSettings.ReportPointYAxisAdjustment.AxisHasValidAdjustment) Then
                AddPrintSection(plotClassName & "-ReportPointAdjustments", _name & ": Report Point Adjustments", PrintInclusionStatus.AlwaysChecked)
            End If
        End If
    End Sub

    Protected Overrides Function IncludeInExportToXML() As Boolean
        Return True
    End Function

    Protected Overrides Sub ExportToXMLItem(ByRef section As Solrato.XmlManagement.XmlSection)
        '_plotSetting contains all relevant data
        Dim xsectionXaxis As New XmlSection("<XAxis></XAxis>")

        ' The X-axis node holds the variable name for variable plots. For report point plots it
        ' holds the report point, response type and any X adjustment.
        Select Case Me.PlotSettings.PlotType
            Case Is = PlotType.ReportPointVsVariable
                xsectionXaxis.AddChildNode("Variable", Me.PlotSettings.XAxisVariableName, XmlSectionValueNodeType.Text)
            Case Is = PlotType.ReportPointVsReportPoint
                xsectionXaxis.AddChildNode("ReportPoint", Me.PlotSettings.XAxisReportPointName, XmlSectionValueNodeType.Text)
                xsectionXaxis.AddChildNode("ResponseType", Me.PlotSettings.XAxisResponseType, XmlSectionValueNodeType.Text)

                'report point adjustment
                ExportAdjustmentsToXml(xsectionXaxis, Me.PlotSettings.ReportPointXAxisAdjustment)
        End Select
        section.AddChildSection(xsectionXaxis)

        Dim xsectionYaxis As New XmlSection("<YAxis></YAxis>")
        xsectionYaxis.AddChildNode("ReportPoint", Me.PlotSettings.YAxisReportPointName, XmlSectionValueNodeType.Text)
        xsectionYaxis.AddChildNode("ResponseType", Me.PlotSettings.YAxisResponseType, XmlSectionValueNodeType.Text)
        'report point adjustment
        ExportAdjustmentsToXml(xsectionYaxis, Me.PlotSettings.ReportPointYAxisAdjustment)
        section.AddChildSection(xsectionYaxis)

        If Me.RankingCutOff.RankingMode = RankingMode.Ranking Then
            Dim xSectionRanking As New XmlSection("<Ranking></Ranking>")
            Dim xSectionRankingItem As XmlSection

            'The ranking cut-off should always be checked (i.e. if ranking
            'is used, the ranking is stored with the method
            For Each rankingItem As Ranking In (From r As Ranking In Me.PlotSettings.RankingCutOff.RankingList Order By r.Level Descending)
                ' Ranking items are written from highest level to lowest.
                xSectionRankingItem = New XmlSection("<RankingItem></RankingItem>")
                xSectionRankingItem.AddChildNode("RankingName", rankingItem.Name, XmlSectionValueNodeType.Text)

                ' Double.Equals treats NaN as equal to NaN, unlike the = operator, so a missing
                ' level is written as "NA".
                If rankingItem.Level.Equals(Double.NaN) Then
                    xSectionRankingItem.AddChildNode("RankingResponse", "NA", XmlSectionValueNodeType.Text)
                Else
                    xSectionRankingItem.AddChildNode("RankingResponse", rankingItem.Level)
                End If

                xSectionRankingItem.AddChildNode("RankingValue", rankingItem.Value)

                xSectionRanking.AddChildSection(xSectionRankingItem)
            Next

            section.AddChildSection(xSectionRanking)
        ElseIf Me.RankingCutOff.RankingMode = RankingMode.CutOff Then
            Dim xSectionCutOff As New XmlSection("<CutOffs></CutOffs>")
            Dim xSectionCutOffItem As XmlSection
            For Each cutoffOverride As KeyValuePair(Of String, CutOff) In Me.RankingCutOff.CurveNameAndCutOffs
                Dim curveName As String = cutoffOverride.Key
                Dim curveCutOff As CutOff = cutoffOverride.Value
                xSectionCutOffItem = New XmlSection("<CutOff></CutOff>")

                'No CurveName in clean screen, there is only one.
                'Create the export so that Clean Screen is the same as Binding Level.
                'BUT it may be possible to select curve name in Clean screen in the future 
                'in which case > one cut off may be stored.
                If curveName IsNot Nothing AndAlso curveName <> "" Then
                    xSectionCutOffItem.AddChildNode("CurveName", curveName, XmlSectionValueNodeType.Text)
                End If

                ' Control sample details are written only for automatic cut-offs; manual ones
                ' export only the level.
                If curveCutOff.CutOffMode = CutOffMode.Automatic Then
                    xSectionCutOffItem.AddChildNode("CutOffControlSampleName", curveCutOff.ControlSampleName, XmlSectionValueNodeType.Text)

                    If curveCutOff.ControlSampleSeries.AverageResponse.Equals(Single.NaN) Then
                        xSectionCutOffItem.AddChildNode("CutOffControlSampleSeriesAvgResponse", "NA", XmlSectionValueNodeType.Text)
                    Else
                        xSectionCutOffItem.AddChildNode("CutOffControlSampleSeriesAvgResponse", CDbl(curveCutOff.ControlSampleSeries.AverageResponse))
                    End If

                    If curveCutOff.ControlSampleSeries.StandardDeviation.Equals(Single.NaN) Then
                        xSectionCutOffItem.AddChildNode("CutOffControlSampleSeriesSD", "NA", XmlSectionValueNodeType.Text)
                    Else
                        xSectionCutOffItem.AddChildNode("CutOffControlSampleSeriesSD", CDbl(curveCutOff.ControlSampleSeries.StandardDeviation))
                    End If

                    If curveCutOff.NrOfStDev.Equals(Double.NaN) Then
                        xSectionCutOffItem.AddChildNode("NoOfSD", "NA", XmlSectionValueNodeType.Text)
                    Else
                        xSectionCutOffItem.AddChildNode("NoOfSD", curveCutOff.NrOfStDev)
                    End If
                End If

                If curveCutOff.Level.Equals(Double.NaN) Then
                    xSectionCutOffItem.AddChildNode("CutOffResponse", "NA", XmlSectionValueNodeType.Text)
                Else
                    xSectionCutOffItem.AddChildNode("CutOffResponse", curveCutOff.Level)
                End If

                If Me._plotSettings.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then
                    ' For bindinglevelscreen there is a need to export number of 
                    ' points above the cut-off point.
                    Dim stats As BindingStatistics = Me.CalculateBindingStatistics(curveName)
                    ' Statistics are recomputed from the current plot points, which must already
                    ' be built.
                    xSectionCutOffItem.AddChildNode("CutOffIncludedAbovePoints", stats.IncludedAbove)


                    xSectionCutOffItem.AddChildNode("CutOffTotalPoints", stats.IncludedTotal)

                    'A hidden number format is used because the default
                    'grid number format when not in edit mode only shows
                    'one or two decimals but exports three decimal places.
                    'A conversion of the value to a double, corresponding
                    'to the type of the export cell, is necessary to show 
                    'the three decimals.
                    xSectionCutOffItem.AddChildNode("CutOffIncludedPercent", stats.IncludedPercentAbove)

                    ' Points with a marker are those above the cut-off minus those without one.
                    ' For example, 12 above with 9 unmarked gives 3.
                    xSectionCutOffItem.AddChildNode("CutOffIncludedMarkers", _
                            stats.IncludedAbove - stats.IncludedAboveWithoutMarkers)
                    xSectionCutOffItem.AddChildNode("CutOffIncludedWithoutMarkers", _
                            stats.IncludedAboveWithoutMarkers)
                End If
                xSectionCutOff.AddChildSection(xSectionCutOffItem)
            Next

            section.AddChildSection(xSectionCutOff)
        End If

        'Get fitted curve.
        If Me._plotSettings.PlotFittedCurves Then
            Dim xSectionFitCurve As New XmlSection("<curveFitting></curveFitting>")
            Dim xSectionFitCurveItem As XmlSection
            ' Fit parameters are read as text from the result window's parameter grid by fixed
            ' column position. Linear fits use columns 3 to 5 and four-parameter fits columns 3 to
            ' 7, with name and function in columns 1 and 2.
            Dim parameterGrid As GridControl = Me._plotResultWindow.ParameterTable
            For idx As Integer = 1 To parameterGrid.RowCount
                xSectionFitCurveItem = New XmlSection("<curve></curve>")
                xSectionFitCurveItem.AddChildNode("name", parameterGrid(idx, 1).Text, XmlSectionValueNodeType.Text)
                xSectionFitCurveItem.AddChildNode("function", parameterGrid(idx, 2).Text, XmlSectionValueNodeType.Text)
                If Me.PlotSettings.FittingFunction = FittingFunction.Linear Then
                    xSectionFitCurveItem.AddChildNode("slope", parameterGrid(idx, 3).Text, XmlSectionValueNodeType.Text)
                    xSectionFitCurveItem.AddChildNode("intercept", parameterGrid(idx, 4).Text, XmlSectionValueNodeType.Text)
                    xSectionFitCurveItem.AddChildNode("R2", parameterGrid(idx, 5).Text, XmlSectionValueNodeType.Text)
                Else    '4 parameter
                    xSectionFitCurveItem.AddChildNode("Rhi", parameterGrid(idx, 3).Text, XmlSectionValueNodeType.Text)
                    xSectionFitCurveItem.AddChildNode("Rlo", parameterGrid(idx, 4).Text, XmlSectionValueNodeType.Text)
                    xSectionFitCurveItem.AddChildNode("A1", parameterGrid(idx, 5).Text, XmlSectionValueNodeType.Text)
                    xSectionFitCurveItem.AddChildNode("A2", parameterGrid(idx, 6).Text, XmlSectionValueNodeType.Text)
                    xSectionFitCurveItem.AddChildNode("Chi2", parameterGrid(idx, 7).Text, XmlSectionValueNodeType.Text)
                End If
                xSectionFitCurve.AddChildSection(xSectionFitCurveItem)
            Next
            section.AddChildSection(xSectionFitCurve)
        End If


        'Get grid table.
        Dim gridtable As GridControl = Me._plotResultWindow.Table

        ' Row 0 supplies the column names and rows 1 to RowCount the data; a grid with no columns
        ' exports no table.
        If gridtable.ColCount > 0 Then
            Dim columnList As System.Collections.Specialized.StringCollection

            'Collect header information
            columnList = New System.Collections.Specialized.StringCollection
            For idx As Integer = 1 To gridtable.ColCount
                columnList.Add(gridtable(0, idx).Text)
            Next

            Dim xsectionTable As New XmlSection(Table2ExportXML.Table2XML("Table", columnList, Nothing, Table2ExportXML.Grid2String(gridtable, 1, 1, gridtable.RowCount, gridtable.ColCount)))
            section.AddChildSection(xsectionTable)
        End If
    End Sub

    ''' <summary>
    ''' Writes the axis adjustment only when it is valid. The axis name, if given, prefixes the
    ''' element name, so "X" gives XReportPointAdjustment; the calls here pass none. The five
    ''' adjustment types are checked in a fixed order, and each is written only when active.
    ''' </summary>
    Private Shared Sub ExportAdjustmentsToXml(ByRef section As XmlSection, ByVal adjustment As ReportPointAdjustment, Optional ByVal axisName As String = "")
        Dim xSectionAdjustment As XmlSection
        Dim xSectionATC As XmlSection

        If adjustment.AxisHasValidAdjustment Then
            If axisName = "" Then
                xSectionAdjustment = New XmlSection("<ReportPointAdjustment></ReportPointAdjustment>")
            Else
                xSectionAdjustment = New XmlSection("<" & axisName & "ReportPointAdjustment></" & axisName & "ReportPointAdjustment>")
            End If


            Dim baseAdjustment As AdjustmentBase

            'The available items (and the sequence that an adjustment has occurred)
            '1. Blank, 2. Average surface 3. Average CS points, 4. AFC, 5. Median filtering
            baseAdjustment = adjustment.GetSpecificAdjustment(AdjustmentType.BlankSubtraction)
            ' Blank subtraction also records the blank sample and the subtraction type.
            If baseAdjustment.IsActive Then
                xSectionATC = New XmlSection("<Adjustment></Adjustment>")
                xSectionATC.AddChildNode("AdjustmentName", baseAdjustment.Name, XmlSectionValueNodeType.Text)
                xSectionATC.AddChildNode("BlankSample", DirectCast(baseAdjustment, BlankSubtraction).BlankSample, XmlSectionValueNodeType.Text)
                xSectionATC.AddChildNode("BlankSubtractionType", DirectCast(baseAdjustment, BlankSubtraction).CurrentBlankSubtractionDisplyName, XmlSectionValueNodeType.Text)
                xSectionAdjustment.AddChildSection(xSectionATC)
            End If

            baseAdjustment = adjustment.GetSpecificAdjustment(AdjustmentType.MWAdjustment)
            If baseAdjustment.IsActive Then
                xSectionATC = New XmlSection("<Adjustment></Adjustment>")
                xSectionATC.AddChildNode("AdjustmentName", baseAdjustment.Name, XmlSectionValueNodeType.Text)
                xSectionAdjustment.AddChildSection(xSectionATC)
            End If

            baseAdjustment = adjustment.GetSpecificAdjustment(AdjustmentType.CaptureAdjustment)
            If baseAdjustment.IsActive Then
                xSectionATC = New XmlSection("<Adjustment></Adjustment>")
                xSectionATC.AddChildNode("AdjustmentName", baseAdjustment.Name, XmlSectionValueNodeType.Text)
                xSectionAdjustment.AddChildSection(xSectionATC)
            End If

            baseAdjustment = adjustment.GetSpecificAdjustment(AdjustmentType.AFCAdjustment)
            If baseAdjustment.IsActive Then
                xSectionATC = New XmlSection("<Adjustment></Adjustment>")
                xSectionATC.AddChildNode("AdjustmentName", baseAdjustment.Name, XmlSectionValueNodeType.Text)
                ' The AFC adjustment records its control names, zero response level and fitting
                ' model.
                xSectionATC.AddChildNode("PositiveControl", DirectCast(baseAdjustment, AFCAdjustment).PositiveControlName, XmlSectionValueNodeType.Text)
                xSectionATC.AddChildNode("NegativeControl", DirectCast(baseAdjustment, AFCAdjustment).NegativeControlName, XmlSectionValueNodeType.Text)
                xSectionATC.AddChildNode("ResponseSetAsZeroLevel", CDbl(DirectCast(baseAdjustment, AFCAdjustment).Response0WhenNoNegControlIsSelected))
                xSectionATC.AddChildNode("FittingFunction", DirectCast(baseAdjustment, AFCAdjustment).ModelName, XmlSectionValueNodeType.Text)
                xSectionAdjustment.AddChildSection(xSectionATC)
            End If

            baseAdjustment = adjustment.GetSpecificAdjustment(AdjustmentType.MedianFiltering)
            If baseAdjustment.IsActive Then
                xSectionATC = New XmlSection("<Adjustment></Adjustment>")
                xSectionATC.AddChildNode("AdjustmentName", baseAdjustment.Name, XmlSectionValueNodeType.Text)
                ' Limits are formatted with two decimals in the current culture, so 1.234 becomes
                ' "1.23".
                xSectionATC.AddChildNode("UpperRangeLimit", DirectCast(baseAdjustment, MedianFiltering).UpperLimit.Level.ToString("f2"), XmlSectionValueNodeType.Text)
                xSectionATC.AddChildNode("LowerRangeLimit", DirectCast(baseAdjustment, MedianFiltering).LowerLimit.Level.ToString("f2"), XmlSectionValueNodeType.Text)
                xSectionATC.AddChildNode("WindowWidth", DirectCast(baseAdjustment, MedianFiltering).Window.Width.ToString, XmlSectionValueNodeType.Text)
                xSectionAdjustment.AddChildSection(xSectionATC)
            End If
            section.AddChildSection(xSectionAdjustment)
        End If
    End Sub

    Protected Overrides Function IncludeInExportToExcel() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Writes the same content as the XML export as worksheet rows: axes, Y adjustment, ranking or
    ''' cut-off with binding statistics, fit parameters and the table. Numbers use the current
    ''' culture here instead of raw values. The result window must exist, since the fit parameters
    ''' and the table are read from its grids.
    ''' </summary>
    Protected Overrides Sub ExportToExcelItem(ByVal workSheet As Solrato.X100.SharedModules.ExportToExcel.ExcelWorkSheet)

        Select Case Me.PlotSettings.PlotType

            Case Is = PlotType.ReportPointVsVariable
                workSheet.InsertTextRow("X-axis:", Me.PlotSettings.XAxisVariableName)
            Case Is = PlotType.ReportPointVsReportPoint
                workSheet.InsertTextRow("X-axis:", Me.PlotSettings.XAxisReportPointName & " (" & Me.PlotSettings.XAxisResponseType & ")")
                'Report point adjustment
                ExportReportPointAdjustment(workSheet, Me.PlotSettings.ReportPointXAxisAdjustment)
        End Select

        workSheet.InsertTextRow("Y-axis:", Me.PlotSettings.YAxisReportPointName & " (" & Me.PlotSettings.YAxisResponseType & ")")
        workSheet.GotoNextRow()

        'Report point adjustment
        ExportReportPointAdjustment(workSheet, Me.PlotSettings.ReportPointYAxisAdjustment)

        ' Ranking rows run from highest level to lowest, with "NA" for a NaN level.
        If Me.PlotSettings.RankingCutOff.RankingMode = RankingMode.Ranking Then
            workSheet.InsertTextRow("Ranking")

            'Write header
            workSheet.InsertText("Name:")
            workSheet.InsertText("Response")
            workSheet.InsertText("Value")
            workSheet.GotoNextRow()

            For Each rankingItem As Ranking In (From r As Ranking In Me.PlotSettings.RankingCutOff.RankingList Order By r.Level Descending)
                workSheet.InsertText(rankingItem.Name)

                If rankingItem.Level.Equals(Double.NaN) Then
                    workSheet.InsertText("NA")
                Else
                    workSheet.InsertText(rankingItem.Level.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
                End If
                workSheet.InsertText(rankingItem.Value.ToString())
                workSheet.GotoNextRow()
            Next

            workSheet.GotoNextRow()
        ElseIf Me.PlotSettings.RankingCutOff.RankingMode = RankingMode.CutOff Then
            workSheet.InsertTextRow("Cut-off")

            For Each cutoffOverride As KeyValuePair(Of String, CutOff) In Me.PlotSettings.RankingCutOff.CurveNameAndCutOffs
                Dim curveName As String = cutoffOverride.Key
                Dim curveCutOff As CutOff = cutoffOverride.Value
                If curveCutOff.CutOffMode = CutOffMode.Automatic Then
                    workSheet.InsertText("Control sample name")
                    workSheet.InsertText(curveCutOff.ControlSampleName)
                    workSheet.GotoNextRow()
                    workSheet.InsertText("Control sample series Avg response")
                    If curveCutOff.ControlSampleSeries.AverageResponse.Equals(Single.NaN) Then
                        workSheet.InsertText("NA")
                    Else
                        workSheet.InsertText(curveCutOff.ControlSampleSeries.AverageResponse.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
                    End If
                    workSheet.GotoNextRow()
                    workSheet.InsertText("Control sample series SD")
                    If curveCutOff.ControlSampleSeries.StandardDeviation.Equals(Single.NaN) Then
                        workSheet.InsertText("NA")
                    Else
                        workSheet.InsertText(curveCutOff.ControlSampleSeries.StandardDeviation.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
                    End If
                    workSheet.GotoNextRow()
                    workSheet.InsertText("No. of SD")
                    If curveCutOff.NrOfStDev.Equals(Double.NaN) Then
                        workSheet.InsertText("NA")
                    Else
                        workSheet.InsertText(curveCutOff.NrOfStDev.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
                    End If
                    workSheet.GotoNextRow()
                End If
                ' The curve name is added to the label only when present, so a single unnamed
                ' cut-off appears as just "Response".
                workSheet.InsertText("Response" & If(Not String.IsNullOrEmpty(curveName), " " & curveName, String.Empty))
                If curveCutOff.Level.Equals(Double.NaN) Then
                    workSheet.InsertText("NA")
                Else
                    workSheet.InsertText(curveCutOff.Level.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
                End If
                workSheet.GotoNextRow()

                If Me._plotSettings.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then
                    ' For bindinglevelscreen there is a need to export number of 
                    ' points above the cut-off point.
                    Dim stats As BindingStatistics = Me.CalculateBindingStatistics(curveName)
                    workSheet.InsertText("  " & "Above cut-off")
                    ' Counts come from CalculateBindingStatistics and are written as "{above}
                    ' points of total included {total} ({percent} %)".
                    workSheet.InsertText(String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, "{0} points of total included {1} ({2} %)", stats.IncludedAbove, stats.IncludedTotal, stats.IncludedPercentAbove))
                    workSheet.GotoNextRow()
                    workSheet.InsertText("  " & "Above cut-off without binding behavior markers")
                    workSheet.InsertText(String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, "{0} points", stats.IncludedAboveWithoutMarkers))
                    workSheet.GotoNextRow()
                End If
            Next
        End If

        'Export fitted curve.
        If Me.PlotSettings.PlotFittedCurves Then
            'Exports only result table to excel.
            workSheet.InsertEmptyRows(1)
            workSheet.InsertTextRow("Curve Fitting")
            Dim parameterGrid As GridControl = Me._plotResultWindow.ParameterTable

            workSheet.InsertText("Curve")
            workSheet.InsertText("Function")
            If Me.PlotSettings.FittingFunction = FittingFunction.Linear Then
                workSheet.InsertText("Slope")
                workSheet.InsertText("Intercept")
                workSheet.InsertText("R2")
            Else
                workSheet.InsertText("Rhi")
                workSheet.InsertText("Rlo")
                workSheet.InsertText("A1")
                workSheet.InsertText("A2")
                workSheet.InsertText("Chi2")
            End If

            ' Fit values use the grid's formatted text, matching what the window shows, while name
            ' and function use plain text.
            For rowIdx As Integer = 1 To parameterGrid.RowCount
                workSheet.GotoNextRow()

                workSheet.InsertText(parameterGrid(rowIdx, 1).Text)
                workSheet.InsertText(parameterGrid(rowIdx, 2).Text)
                If Me.PlotSettings.FittingFunction = FittingFunction.Linear Then
                    workSheet.InsertText(parameterGrid(rowIdx, 3).FormattedText)
                    workSheet.InsertText(parameterGrid(rowIdx, 4).FormattedText)
                    workSheet.InsertText(parameterGrid(rowIdx, 5).FormattedText)
                Else    '4 parameter
                    workSheet.InsertText(parameterGrid(rowIdx, 3).FormattedText)
                    workSheet.InsertText(parameterGrid(rowIdx, 4).FormattedText)
                    workSheet.InsertText(parameterGrid(rowIdx, 5).FormattedText)
                    workSheet.InsertText(parameterGrid(rowIdx, 6).FormattedText)
                    workSheet.InsertText(parameterGrid(rowIdx, 7).FormattedText)
                End If
            Next
        End If

        workSheet.InsertEmptyRows(1)
        workSheet.InsertTextRow("Table")
        ' The table grid is copied as displayed in the result window.
        workSheet.InsertGrid(Me._plotResultWindow.Table, False, False)

    End Sub

    ''' <summary>
    ''' Lists every active adjustment ordered by AdjustmentType, one settings line per row. An
    ''' inactive or invalid adjustment writes nothing.
    ''' </summary>
    Private Shared Sub ExportReportPointAdjustment(ByVal workSheet As ExcelWorkSheet, ByVal reportPointAdjustments As ReportPointAdjustment)
        If reportPointAdjustments.AxisHasValidAdjustment Then
            workSheet.InsertTextRow("Report point adjustment:")
            workSheet.GotoNextRow()

            '1. Blank, 2. Average surface 3. Average CS points, 4. AFC, 5. Median filtering
            Dim adjustmentItemsSortedByTypeHasValidBaseLine As List(Of AdjustmentBase) _
                = (From a In reportPointAdjustments.AxisAdjustments.Values Where a.IsActive Order By _
                       a.AdjustmentType Select a).ToList()

            'Output is empty if no adjustment is performed.
            For Each activeAdjustment As AdjustmentBase In adjustmentItemsSortedByTypeHasValidBaseLine
                ' Blank, Median filtering, AFC is multi line strings
                Dim allLines As String() = activeAdjustment.GetSettingsInfo().ToString().Split(Environment.NewLine)
                ' Each piece is trimmed, which also removes any leftover line-break characters,
                ' and empty pieces are skipped.
                For Each line As String In allLines
                    line = line.Trim()
                    If line <> "" Then
                        workSheet.InsertTextRow(line)
                    End If
                Next
                workSheet.GotoNextRow()
            Next
        End If
    End Sub

#End Region
    Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic)
        ' Help topics are looked up by a "Plot_" prefix plus the enum member name.
        ShowHelpTopic(owner, HelpTopicToString(topic))
    End Sub

    Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As String)
        ' A help failure is shown in the exception dialog instead of reaching the caller.
        Try
            HelpManager.Instance.ShowHelp(owner, HelpNavigator.Topic, topic)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, ex)
        End Try
    End Sub

    Friend Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
        Return "Plot_" + topic.ToString()
    End Function

End Class
