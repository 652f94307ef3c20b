' Turns report points from the data reader into chart points, color groups, legend entries and
' fitted curves, as set by the plot's PlotSettings, and runs the plot's life as an evaluation
' item: create and edit through a modal settings dialog, load and save XML sections, print and
' export. CreatePlotPoints queries the reader and builds each point with one of two builders,
' chosen by plot type. It then gives each point a color group and collects points from included
' cycles into FittedCurveItem objects. CalculateSplineFit fits those objects, so CreatePlotPoints
' must run first. The result window is created only by OnCreate (on OK), OpenItemSpecific and
' OpenFromMethodItemSpecific, and many members use it directly. Name lists from the reader are
' cached on first use and dropped on edit or close, and events tell subscribers when to show or
' refresh.
Option Strict On
Option Explicit On 

Imports Solrato.Data
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.XmlManagement

Imports System.Drawing
Imports System.Windows.Forms

Public Class Plot
    Inherits EvaluationItemBase

#Region "Declarations"
    ''' <summary>
    ''' All user choices for this plot. It is replaced whole when opening from XML, restored from a
    ''' clone when an edit is cancelled, and set to Nothing in OnClose.
    ''' </summary>
    Private _plotSettings As PlotSettings
    ''' <summary>
    ''' The result window. It is created only after a confirmed create or an open, and members such
    ''' as Print, ExportToXMLItem, the Case Else branches of the point builders and ShowSensorgram
    ''' use it without a Nothing check.
    ''' </summary>
    Private WithEvents _plotResultWindow As PlotWindow
    ''' <summary>
    ''' A new settings dialog is made for each create or edit, and FillReportPointCombos writes
    ''' straight into its combo boxes, so that method needs one of these dialogs to exist.
    ''' </summary>
    Private WithEvents _plotSettingsWindow As PlotSettingsForm

    ''' <summary>
    ''' Index of the grid column last sorted by SortCol, which uses it to reset that column's header
    ''' cell before marking the new one. It starts at 0 and OnClose resets it to 0.
    ''' </summary>
    Private _sortedColumn As Integer
    ''' <summary>
    ''' Rebuilt from scratch by each CreatePlotPoints call, and it holds only points that passed
    ''' every validity check.
    ''' </summary>
    Private _plotPoints As ArrayList
    ''' <summary>
    ''' One legend text per distinct color group, in the sorted order that also picks each group's
    ''' color index.
    ''' </summary>
    Private _legendNames As Specialized.StringCollection
    ''' <summary>
    ''' One FittedCurveItem per fit key, filled only from points whose cycle is included.
    ''' </summary>
    Private _fittedCurves As ArrayList
    ''' <summary>
    ''' Cached name lists, filled on first request from the reader. OnClose clears all three, and
    ''' OnEdit clears the report point names so the dialog reads them again.
    ''' </summary>
    Private _reportPointNames As List(Of String)
    Private _curveNames As List(Of String)
    Private _keyWordNames As List(Of String)
    ''' <summary>
    ''' Set by OnUpdate from the lowest bit of the update type, and read by subscribers through
    ''' CurvesHaveBeenChanged.
    ''' </summary>
    Private _curvesHaveBeenChanged As Boolean = False

    ''' <summary>
    ''' Ranking results read by GetRankedVariables. When the x variable is "Cycle Number" the
    ''' entries must be integer strings, because that path runs CInt on each one.
    ''' </summary>
    Private _rankedAsHigh As New System.Collections.Specialized.StringCollection
    Private _rankedAsLow As New System.Collections.Specialized.StringCollection
    Private _rankedAsMedium As New System.Collections.Specialized.StringCollection

    ''' <summary>
    ''' Twenty colors shared by every plot. A color group's index wraps modulo the length, so the
    ''' 21st group gets Red again.
    ''' </summary>
    Private Shared _colors As Color() = {Color.Red, Color.ForestGreen, Color.Blue, Color.Magenta, _
                                         Color.DarkTurquoise, Color.Goldenrod, Color.DarkGray, Color.DarkMagenta, _
                                         Color.LimeGreen, Color.Tomato, Color.BlueViolet, Color.Firebrick, _
                                         Color.Violet, Color.DarkSlateGray, Color.Chocolate, Color.MediumOrchid, _
                                         Color.Maroon, Color.CornflowerBlue, Color.MediumVioletRed, Color.YellowGreen}


#Region "Constant declarations"
    Private Const _CURVE_NAME As String = "Curve"
    Private Const _SAMPLE As String = "Sample"

    ' Constants used for sorting data
    Private Const _CYCLE_NAME_CURVE_NAME_SEPARATOR As String = ":"
    ''' <summary>
    ''' Point tags take the form file-cycle:curve, for example "2-5:Curve1", which ParsePointTag
    ''' splits. The same "-" joins file and cycle numbers in "File &amp; Cycle Number" x values and
    ''' in ColorByItem text.
    ''' </summary>
    Private Const _FILE_NO_CYCLE_NAME_SEPARATOR As String = "-"

    ' Variable constants
    Friend Const _MW_VARIABLE As String = "MW"
    ''' <summary>
    ''' Conc and MW are plotted by their numeric keyword value (through Val) rather than by category
    ''' slot in GetPointForReportPointVsVariable.
    ''' </summary>
    Friend Const _CONC_VARIABLE As String = "Conc"
    ''' <summary>
    ''' Matches the ColorBy value "Curve", which groups points by curve name in GetColorByItem.
    ''' </summary>
    Friend Const _CURVE_SELECTED_SERIES As String = "Curve"

    ' Variable and series
    Private Const _UNDEFINED_KEYWORD As String = "Undefined"

    ''' <summary>
    ''' GetColorByItem compares ColorBy with these constants exactly. Note the lowercase "n" in
    ''' "File &amp; Cycle number". The x-axis branches compare "File &amp; Cycle Number"
    ''' case-insensitively, but SetXAxisLabelFormat compares it exactly.
    ''' </summary>
    Friend Const _FILE_VARIABLE As String = "File"
    Friend Const _FILE_AND_CYCLE_NUMBER_VARIABLE As String = "File & Cycle number"
#End Region

    ''' <summary>
    ''' Chooses which of the three ranking collections GetRankedVariables formats.
    ''' </summary>
    Friend Enum RankingValue As Integer
        High = 0
        Medium = 1
        Low = 2
    End Enum

#End Region

#Region "Events"


    ''' <summary>
    ''' Raised by OnEdit after a confirmed edit and by OnShowResults, passing the MDI parent to show
    ''' the plot in.
    ''' </summary>
    Friend Event OnShow(ByVal MDIParent As Form)
    ''' <summary>
    ''' Raised by OnClose after the cached state is cleared but before _plotResultWindow is set to
    ''' Nothing.
    ''' </summary>
    Friend Event OnCloseWindow()

    ' Event for when new settings from Settings DLG -> need to refit, replot etc 
    Friend Event ShowPlot(ByVal MDIParent As Form, ByVal newPlotSettings As Boolean)
    ' Event for when data has been updated and update need to take place.
    Friend Event OnUpdateData()

#End Region

#Region "Properties"

    ''' <summary>
    ''' The setter swaps the whole settings object, and nothing is rebuilt until the next
    ''' CreatePlotPoints.
    ''' </summary>
    Friend Property PlotSettings() As PlotSettings
        Get
            Return _plotSettings
        End Get
        Set(ByVal value As PlotSettings)
            _plotSettings = value
        End Set
    End Property

    Friend ReadOnly Property DataReader() As Data.EvaluationDataManagement.DataReader
        Get
            Return _dataReader
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, which is Nothing until the first CreatePlotPoints and again after
    ''' OnClose.
    ''' </summary>
    Friend ReadOnly Property PlotPoints() As ArrayList
        Get
            Return _plotPoints
        End Get
    End Property

    Friend ReadOnly Property LegendNames() As Specialized.StringCollection
        Get
            Return _legendNames
        End Get
    End Property

    Friend ReadOnly Property FittedCurves() As ArrayList
        Get
            Return _fittedCurves
        End Get
    End Property

    ''' <summary>
    ''' Returns the shared array itself, so changing an element changes the palette for every plot.
    ''' </summary>
    Friend ReadOnly Property Colors() As Drawing.Color()
        Get
            Return _colors
        End Get
    End Property

    Friend ReadOnly Property CurvesHaveBeenChanged() As Boolean
        Get
            Return _curvesHaveBeenChanged
        End Get
    End Property


    ''' <summary>
    ''' Delegates to the reader. ShowSensorgram uses the same count to decide whether titles show
    ''' the file number.
    ''' </summary>
    Friend ReadOnly Property NumberOfJoinedFiles() As Integer
        Get
            Return _dataReader.NumberOfResultFiles
        End Get
    End Property

    Friend Property RankedAsHigh() As Specialized.StringCollection
        Get
            Return _rankedAsHigh
        End Get
        Set(ByVal Value As Specialized.StringCollection)
            _rankedAsHigh = Value
        End Set
    End Property

    Friend Property RankedAsMedium() As Specialized.StringCollection
        Get
            Return _rankedAsMedium
        End Get
        Set(ByVal Value As Specialized.StringCollection)
            _rankedAsMedium = Value
        End Set
    End Property

    Friend Property RankedAsLow() As Specialized.StringCollection
        Get
            Return _rankedAsLow
        End Get
        Set(ByVal Value As Specialized.StringCollection)
            _rankedAsLow = Value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Refills both report point combo boxes with the same names and turns on sorting after the
    ''' items are added, so the items reorder alphabetically before SetDefaultComboSelection looks
    ''' names up by index. It returns False and leaves both combos empty and unselected when the
    ''' reader has no report point names.
    ''' </summary>
    Friend Function FillReportPointCombos() As Boolean
        'New graph characteristic -> need to load report point combos again
        _plotSettingsWindow._leftYAxisRpComboBox.Items.Clear()
        _plotSettingsWindow._xAxisRptComboBox.Items.Clear()

        Dim reportPointName As String
        Dim addedAtLeastOne As Boolean = False

        For Each reportPointName In ReportPointNames()
            _plotSettingsWindow._leftYAxisRpComboBox.Items.Add(reportPointName)
            _plotSettingsWindow._xAxisRptComboBox.Items.Add(reportPointName)

            addedAtLeastOne = True
        Next
        _plotSettingsWindow._leftYAxisRpComboBox.Sorted = True
        _plotSettingsWindow._xAxisRptComboBox.Sorted = True

        If addedAtLeastOne Then
            SetDefaultComboSelection(_plotSettingsWindow._leftYAxisRpComboBox, _
                                     _plotSettings.YAxisReportPointName)
            SetDefaultComboSelection(_plotSettingsWindow._xAxisRptComboBox, _
                                     _plotSettings.XAxisReportPointName)
        End If
        Return addedAtLeastOne

    End Function

    ''' <summary>
    ''' Selects the item for name in combo. If name is Nothing, or is empty and no item matches it,
    ''' the first report point with a valid relative response is chosen, falling back to index 0. If
    ''' a non-empty name is not among the items, the selection is cleared to -1. Otherwise the
    ''' name's own index is used. An empty combo is left untouched.
    ''' </summary>
    Friend Sub SetDefaultComboSelection(ByVal combo As ComboBox, ByVal name As String)
        Dim selection As Integer
        Dim dataSel As New Data.EvaluationDataManagement.DataSelection
        Dim rpt As ReportPointItem
        Dim rptString As String

        ' Stays empty when no report point has a valid relative response. IndexOf("") then gives
        ' -1, and each branch below turns that into index 0.
        Dim rptWithRltRespName As String = "" ' Name of report points with relative response
        If combo.Items.Count > 0 Then
            If name Is Nothing Then
                'No report point selected 
                'Find an apropriate report point 
                'Start by selecting all report points
                For Each rptString In ReportPointNames()
                    ' Adding every known name makes ReportPoints return every report point, so the
                    ' search below can find any one with a valid relative response.
                    dataSel.AddReportPoint(rptString)
                Next

                If Not dataSel Is Nothing Then
                    'get the report point whith relative response
                    For Each rpt In ReportPoints(dataSel)
                        If rpt.IsRelativeResponseValid Then
                            rptWithRltRespName = rpt.Name
                            Exit For
                        End If
                    Next
                End If
                ' Example: with no valid relative response, IndexOf("") is -1 and Max(0, -1)
                ' selects the first item.
                combo.SelectedIndex = System.Math.Max(0, combo.Items.IndexOf(rptWithRltRespName))
            Else

                selection = combo.Items.IndexOf(name)
                ' Nothing was handled above, so this branch covers an empty string that is not
                ' itself an item. It repeats the same search for a report point with relative
                ' response.
                If (selection < 0) And (name = "") Then
                    For Each rptString In ReportPointNames()
                        dataSel.AddReportPoint(rptString)
                    Next

                    If Not dataSel Is Nothing Then
                        'get the report point whith relative response
                        For Each rpt In ReportPoints(dataSel)
                            If rpt.IsRelativeResponseValid Then
                                rptWithRltRespName = rpt.Name
                                Exit For
                            End If
                        Next
                    End If

                    selection = combo.Items.IndexOf(rptWithRltRespName)
                    If selection < 0 Then
                        combo.SelectedIndex = 0
                    Else
                        combo.SelectedIndex = selection
                    End If

                ElseIf selection < 0 And Not (name = "") Then
                    'report point used as variable but resort to different one
                    Dim found As Boolean = False
                    ' The name was not found by IndexOf, so each item's text is compared with the
                    ' name. If none matches, the selection is cleared rather than moved to another
                    ' report point.
                    For Each object_rpt As Object In combo.Items
                        If CStr(object_rpt) = name Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        combo.SelectedIndex = -1
                    Else
                        selection = combo.Items.IndexOf(name)
                        combo.SelectedIndex = selection
                    End If
                Else
                    ' The name is an item, so its sorted index is selected directly.
                    combo.SelectedIndex = selection
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the reader's curve names into a new list on first call and returns that same list
    ''' afterwards until OnClose. Callers that change the returned list change the cache.
    ''' </summary>
    Friend Function CurveNames() As List(Of String)
        If _curveNames Is Nothing Then
            _curveNames = New List(Of String)
            For Each exStr As String In _dataReader.CurveNames()
                _curveNames.Add(exStr)
            Next exStr
        End If
        Return _curveNames
    End Function

    ''' <summary>
    ''' Passes the selection straight to the reader, with no caching, so each call queries again.
    ''' </summary>
    Friend Function ReportPoints(ByVal theSelection As DataSelection) As List(Of ReportPointItem)
        Return _dataReader.GetReportPoints(theSelection)
    End Function

    ''' <summary>
    ''' Caches whatever list the reader returns. The list created on the line before is replaced at
    ''' once. OnEdit and OnClose reset the cache so the next call reads fresh names.
    ''' </summary>
    Friend Function ReportPointNames() As List(Of String)
        If _reportPointNames Is Nothing Then

            _reportPointNames = New List(Of String)
            _reportPointNames = _dataReader.ReportPointNames()
        End If
        Return _reportPointNames
    End Function

    ''' <summary>
    ''' Same caching pattern as ReportPointNames. Only OnClose resets it.
    ''' </summary>
    Friend Function KeyWordNames() As List(Of String)

        If _keyWordNames Is Nothing Then
            _keyWordNames = New List(Of String)
            _keyWordNames = _dataReader.KeywordNames()
        End If

        Return _keyWordNames
    End Function

    ''' <summary>
    ''' Reads the include flag of one cycle through the reader. CreatePlotPoints uses it to keep
    ''' excluded cycles out of fitted curves while still plotting them.
    ''' </summary>
    Friend Function IsCycleIncluded(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As Boolean
        Return _dataReader.GetCycle(fileNumber, cycleNumber).IsIncluded
    End Function

    ' Creates the plot points and groups them into fitted curves
    Friend Sub CreatePlotPoints()
        ' Next free x slot for category values, starting at 1. It is passed ByRef so
        ' GetPointForReportPointVsVariable can advance it once per new category. Example: keyword
        ' values "A", "B", "A" get x positions 1, 2, 1.
        Dim x As Integer = 1
        Dim reportPoint As ReportPointItem
        Dim pointValid As Boolean

        'could we just have a global collection holding all the ReportPointNames not just those selected.....
        Dim dataSel As DataSelection
        ' Maps category text to its x slot across all points of this build, so equal values share
        ' one position.
        Dim reportPointHash As Hashtable
        Dim colorItem As ColorByItem
        ' colorItems gets one entry per valid point, in point order. uniqueColorItems holds the
        ' distinct groups, which depends on ColorByItem equality because ArrayList.Contains uses
        ' Equals.
        Dim colorItems As New ArrayList
        Dim uniqueColorItems As New ArrayList

        ' The query is narrowed to the selected curves, the selected cycle types and only the
        ' y-axis report point.
        dataSel = New DataSelection
        dataSel.AddCurve(_plotSettings.ConvertArrayListToStringArrayList(_plotSettings.SelectedCurveNames))
        dataSel.AddCycleASP(_plotSettings.SelectedCycleTypes)
        dataSel.AddReportPoint(_plotSettings.YAxisReportPointName)

        reportPointHash = New Hashtable()

        'Create the plotpoints  (only first keyword -> need to add this to criterias)
        _plotPoints = New ArrayList()
        For Each reportPoint In _dataReader.GetReportPoints(dataSel)
            Dim newPoint As PlotPoint = Nothing
            ' Each builder reports its result through ByRef arguments. The point is used only when
            ' pointValid comes back True.
            Select Case _plotSettings.PlotType
                Case PlotType.ReportPointVsVariable
                    GetPointForReportPointVsVariable(reportPoint, newPoint, pointValid, x, reportPointHash)
                Case PlotType.ReportPointVsReportPoint
                    GetPointForReportPointVsReportPoint(reportPoint, newPoint, pointValid)
            End Select

            If pointValid Then
                ' The tooltip text for the point's file, cycle and curve becomes the chart point's
                ' label.
                DirectCast(newPoint.Data, BchartLib.IbcPointData).Label = _
                    _dataReader.GetTooltipText(newPoint.FileNumber, newPoint.CycleNumber, newPoint.CurveName)
                ' CInt(True) is -1 and CInt(False) is 0 in Visual Basic, so the visibility value
                ' is -1 or 0.
                newPoint.LabelVisible = CInt(_plotSettings.LabelsVisible)

                _plotPoints.Add(newPoint)


                ' Builds the point's color group key from the ColorBy setting. The key also keeps
                ' a reference to the point.
                colorItem = GetColorByItem(reportPoint, newPoint)
                colorItems.Add(colorItem)
                If Not uniqueColorItems.Contains(colorItem) Then
                    uniqueColorItems.Add(colorItem)
                End If
            End If
        Next

        ' Shared ColorByItem settings are assigned before the unique items are sorted and turned
        ' into legend text below.
        ColorByItem.FileCycleSeparator = _FILE_NO_CYCLE_NAME_SEPARATOR
        ColorByItem.UnDefinedName = _UNDEFINED_KEYWORD
        ' Sorting with ColorByItem's comparison fixes both the legend order and each group's color
        ' index.
        uniqueColorItems.Sort()

        ' Now we have a list of items of different colors, a list for the unique items.
        Dim series As Integer = 0


        ' Legend entries follow the sorted unique groups, so legend position n shows color n
        ' modulo the palette length.
        _legendNames = New Specialized.StringCollection
        For Each colorItem In uniqueColorItems
            _legendNames.Add(colorItem.ToString)
        Next

        _fittedCurves = New ArrayList
        Dim plotPointColorBy As PlotPoint
        For Each colorItem In colorItems
            Dim fittedCurve As FittedCurveItem = Nothing

            ' Example: the third sorted group has index 2 and gets Blue. The 22nd group has index
            ' 21, and 21 Mod 20 = 1 gives ForestGreen.
            series = uniqueColorItems.IndexOf(colorItem) Mod _colors.Length 'find a color

            ' The item's stored point is the same object that was added to _plotPoints, so the
            ' color and series name set here appear on the plotted point.
            plotPointColorBy = DirectCast(colorItem.Item, PlotPoint)
            plotPointColorBy.Color = _colors(series)
            plotPointColorBy.SeriesName = colorItem.ToString

            Dim fit As String
            ' Points from excluded cycles keep their color and stay in _plotPoints but join no
            ' fitted curve.
            If IsCycleIncluded(plotPointColorBy.FileNumber, plotPointColorBy.CycleNumber) Then
                ' The fit key decides which points share a curve: the color group text when
                ' fitting by colors, otherwise the curve name. The first point for a key sets the
                ' curve's color.
                If _plotSettings.FitByColors Then
                    fit = plotPointColorBy.SeriesName
                Else
                    fit = plotPointColorBy.CurveName
                End If

                'Look for curve
                For Each existingfit As FittedCurveItem In _fittedCurves
                    ' Linear search by key, so each key gets one FittedCurveItem.
                    If existingfit.Key = fit Then
                        fittedCurve = existingfit
                        Exit For
                    End If
                Next

                If fittedCurve Is Nothing Then
                    fittedCurve = New FittedCurveItem(fit, _
                            plotPointColorBy.Color)
                    _fittedCurves.Add(fittedCurve)
                End If
                ' the plots are added to fitted curve

                fittedCurve.AddPoint(plotPointColorBy)
                fittedCurve = Nothing
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the color group key for one point. Curve groups by curve name as text, File and
    ''' "Cycle Number" by the number as a Double, File &amp; Cycle number by the pair, and anything
    ''' else by a keyword of the point's curve. A keyword that is missing, blank or, for a numerical
    ''' keyword, not parseable falls into the empty group made by the point-only constructor.
    ''' </summary>
    Private Function GetColorByItem(ByVal rpt As ReportPointItem, ByVal point As PlotPoint) As ColorByItem
        Select Case _plotSettings.ColorBy
            Case _CURVE_SELECTED_SERIES
                Return New ColorByItem(rpt.Curve.Name, point)

            Case _FILE_VARIABLE
                Return New ColorByItem(CType(rpt.Curve.Cycle.FileNumber, Double), point)

            Case _FILE_AND_CYCLE_NUMBER_VARIABLE
                Return New ColorByItem(rpt.Curve.Cycle.FileNumber, rpt.Curve.Cycle.CycleNumber, point)

            Case "Cycle Number"
                Return New ColorByItem(CType(rpt.Curve.Cycle.CycleNumber, Double), point)

            Case Else

                Dim keyword As String
                ' The ColorBy text is a display name. It is turned into the real keyword name, and
                ' passed through Variables.GetRealName as well unless it is one of the renamed
                ' keywords.
                keyword = PlotConfigSettings.GetRealKeywordName(_plotSettings.ColorBy)
                If Not PlotConfigSettings.KeywordsToRename.Contains(keyword) Then keyword = _plotSettings.Variables.GetRealName(keyword)

                Dim kw As KeywordItem = CType(rpt.Curve.KeyWords(keyword), KeywordItem)
                If kw Is Nothing _
                    OrElse kw.Value Is Nothing _
                    OrElse kw.Value.Trim.Length = 0 Then
                    ' This is the "empty" variable
                    Return New ColorByItem(point)
                Else

                    ' Numerical keywords are parsed with the invariant culture, so "1.5" becomes
                    ' 1.5 whatever the user's locale. That gives a numeric key, which the sort
                    ' orders by value.
                    If _dataReader.NumericalKeywordNames.IndexOf(keyword) >= 0 Then
                        Dim nr As Double
                        If Double.TryParse(kw.Value, _
                                           Globalization.NumberStyles.Float, _
                                           Globalization.NumberFormatInfo.InvariantInfo, _
                                           nr) Then

                            Return New ColorByItem(nr, point)

                        Else
                            Return New ColorByItem(point)
                        End If
                    End If

                    ' Reached for keywords not in the numerical list. The raw text becomes the
                    ' group key.
                    Return New ColorByItem(kw.Value, point)

                End If
        End Select
    End Function

    ''' <summary>
    ''' Builds one point for a report-point-versus-report-point plot. y comes from this report
    ''' point, and x from the report point named XAxisReportPointName on the same curve, each in its
    ''' own response type. pointValid is cleared by a non-matching name, an invalid relative
    ''' response, a missing, unparseable or zero MW, or a missing x report point.
    ''' </summary>
    Friend Sub GetPointForReportPointVsReportPoint(ByVal reportPoint As ReportPointItem, _
                                                   ByRef point As PlotPoint, _
                                                   ByRef pointValid As Boolean)

        ' The name comparison ignores case here. The variable builder compares names exactly.
        If reportPoint.Name.ToUpper <> _plotSettings.YAxisReportPointName.ToUpper Then
            pointValid = False
            Exit Sub
        End If


        Dim result As PlotPoint = New PlotPoint(reportPoint.Curve.Cycle.FileNumber, _
                                                reportPoint.Curve.Cycle.CycleNumber, _
                                                reportPoint.Curve.Name)
        ' pointValid starts True, and each failing check below only clears it. Nothing sets it
        ' back.
        pointValid = True
        Select Case _plotSettings.YAxisResponseType
            Case "Absolute Response"
                result.y = CType(reportPoint.AbsoluteResponse, Single)

            Case "Relative Response"
                If reportPoint.IsRelativeResponseValid Then
                    result.y = CType(reportPoint.RelativeResponse, Single)
                Else
                    pointValid = False
                End If

            Case "Slope"
                result.y = CType(reportPoint.Slope, Single)

            ' MW adjusted response is 100 × relative response / MW. Example: relative response 50
            ' with MW 25000 gives 100 × 50 / 25000 = 0.2.
            Case "MW Adjusted Response"
                ' retrieve value for sample(i)_MW for parameter % of MW
                Dim keywordName As String = GetMWKeywordName(reportPoint.Name)

                Dim kw As KeywordItem
                If reportPoint.Curve.KeyWords.ContainsKey(keywordName) Then
                    kw = reportPoint.Curve.KeyWords.Item(keywordName)
                Else
                    kw = Nothing
                End If

                If kw IsNot Nothing Then
                    Dim mw As Double
                    ' MW text is parsed with the invariant culture. Zero MW is rejected below
                    ' before the division.
                    If Double.TryParse(kw.Value, _
                                       Globalization.NumberStyles.Float, _
                                       Globalization.NumberFormatInfo.InvariantInfo, _
                                       mw) Then

                        If reportPoint.IsRelativeResponseValid And mw <> 0 Then
                            result.y = CType(100 * reportPoint.RelativeResponse / mw, Single)
                        Else
                            pointValid = False
                        End If
                    Else
                        pointValid = False
                    End If
                Else
                    pointValid = False
                End If
            Case Else
                ' An unrecognized y response type removes this plot through the evaluation
                ' manager, and execution continues with the x value afterwards.
                _evaluationManager.RemoveMe(_plotResultWindow.MdiParent, Me)
        End Select

        ' Now set the x value to that of the selected item for the x-axis report point
        Dim referenceReportPoint As ReportPointItem = CType(reportPoint.Curve.ReportPoints.Item(_plotSettings.XAxisReportPointName), _
                                                            ReportPointItem)
        ' No report point with the x-axis name on this curve means no x value, so the point is
        ' dropped.
        If Not referenceReportPoint Is Nothing Then
            Select Case _plotSettings.XAxisResponseType
                Case "Absolute Response"
                    ' DefaultXValue keeps the computed x and x starts equal to it. The pair is set
                    ' together in every branch.
                    result.DefaultXValue = CType(referenceReportPoint.AbsoluteResponse, Single)
                    result.x = result.DefaultXValue

                Case "Relative Response"
                    If referenceReportPoint.IsRelativeResponseValid Then
                        result.DefaultXValue = CType(referenceReportPoint.RelativeResponse, Single)
                        result.x = result.DefaultXValue
                    Else
                        pointValid = False
                    End If

                Case "Slope"
                    result.DefaultXValue = CType(referenceReportPoint.Slope, Single)
                    result.x = result.DefaultXValue

                Case "MW Adjusted Response"
                    ' retrieve value for sample(i)_MW for parameter % of MW
                    Dim keywordName As String = GetMWKeywordName(referenceReportPoint.Name)

                    Dim kw As KeywordItem
                    If reportPoint.Curve.KeyWords.ContainsKey(keywordName) Then
                        kw = reportPoint.Curve.KeyWords.Item(keywordName)
                    Else
                        kw = Nothing
                    End If

                    If kw IsNot Nothing Then
                        Dim mw As Double
                        If Double.TryParse(kw.Value, _
                                           Globalization.NumberStyles.Float, _
                                           Globalization.NumberFormatInfo.InvariantInfo, _
                                           mw) Then

                            If referenceReportPoint.IsRelativeResponseValid And mw <> 0 Then
                                result.DefaultXValue = CType(100 * referenceReportPoint.RelativeResponse / mw, Single)
                                result.x = result.DefaultXValue
                            Else
                                pointValid = False
                            End If
                        Else
                            pointValid = False
                        End If
                    Else
                        pointValid = False
                    End If
                Case Else
                    _evaluationManager.RemoveMe(_plotResultWindow.MdiParent, Me)
            End Select
        Else
            'x report point not valid -> not calculated
            pointValid = False
        End If

        ' The point is handed back even when invalid. CreatePlotPoints reads pointValid before
        ' using it.
        point = result

    End Sub

    ''' <summary>
    ''' Builds one point for a report-point-versus-variable plot. y is computed as in the report
    ''' point builder. x comes from the cycle number, file number, file-cycle pair or a keyword of
    ''' the point's curve, and only values present in SelectedVariableValues keep the point.
    ''' Category-like values take consecutive x slots through keyWordToXAxisNumber and xAxisNumber,
    ''' which the caller shares across all points of one build.
    ''' </summary>
    Friend Sub GetPointForReportPointVsVariable(ByVal reportPoint As ReportPointItem, _
                                                ByRef point As PlotPoint, _
                                                ByRef pointValid As Boolean, _
                                                ByRef xAxisNumber As Integer, _
                                                ByRef keyWordToXAxisNumber As Hashtable)

        ' point is assigned only on the path where the y value is valid. Otherwise, and on the
        ' early Returns below, the caller's variable keeps its prior value.
        Dim result As PlotPoint = Nothing
        ' Exact, case-sensitive name match with the y-axis report point.
        If reportPoint.Name = _plotSettings.YAxisReportPointName Then
            result = New PlotPoint(reportPoint.Curve.Cycle.FileNumber, _
                                   reportPoint.Curve.Cycle.CycleNumber, _
                                   reportPoint.Curve.Name)
            pointValid = True
            Select Case _plotSettings.YAxisResponseType
                Case "Absolute Response"
                    result.y = CType(reportPoint.AbsoluteResponse, Single)

                Case "Relative Response"
                    If reportPoint.IsRelativeResponseValid Then
                        result.y = CType(reportPoint.RelativeResponse, Single)
                    Else
                        pointValid = False
                    End If

                Case "Slope"
                    result.y = CType(reportPoint.Slope, Single)

                Case "MW Adjusted Response"
                    ' retrieve value for sample(i)_MW for parameter % of MW
                    Dim keywordName As String = GetMWKeywordName(reportPoint.Name)

                    Dim kw As KeywordItem
                    If reportPoint.Curve.KeyWords.ContainsKey(keywordName) Then
                        kw = reportPoint.Curve.KeyWords.Item(keywordName)
                    Else
                        kw = Nothing
                    End If

                    If kw IsNot Nothing Then
                        Dim mw As Double
                        If Double.TryParse(kw.Value, _
                                           Globalization.NumberStyles.Float, _
                                           Globalization.NumberFormatInfo.InvariantInfo, _
                                           mw) Then

                            If reportPoint.IsRelativeResponseValid And mw <> 0 Then
                                result.y = CType(100 * reportPoint.RelativeResponse / mw, Single)
                            Else
                                pointValid = False
                            End If
                        Else
                            pointValid = False
                        End If
                    Else
                        pointValid = False
                    End If
                Case Else
                    _evaluationManager.RemoveMe(_plotResultWindow.MdiParent, Me)
            End Select

            ' Casting a Double outside the Single range yields Infinity. For example, an absolute
            ' response of 1e40 becomes Infinity and the point is dropped, as is NaN.
            If Single.IsInfinity(result.y) _
            Or Single.IsNaN(result.y) Then
                pointValid = False

            End If
        Else
            pointValid = False
        End If


        If pointValid Then

            ' The cycle number itself is the x value. Example: with SelectedVariableValues holding
            ' Doubles 1 and 3, cycle 3 stays and cycle 2 is dropped.
            If _plotSettings.XAxisVariableName.ToUpper = "Cycle Number".ToUpper Then
                result.KeywordKey = "Cycle Number"
                result.DefaultXValue = CType(reportPoint.Curve.Cycle.CycleNumber, Single)
                result.x = result.DefaultXValue
                result.KeyWordValue = result.DefaultXValue.ToString
                result.IsKeyWordNumerical = True
                result.NumberFormat = PlotPoint.ValueFormat.None

                ' An empty SelectedVariableValues hides the point. Otherwise the type of the
                ' first element decides whether values are matched as Double or as text.
                If _plotSettings.SelectedVariableValues.Count = 0 Then
                    pointValid = False
                ElseIf TypeOf _plotSettings.SelectedVariableValues(0) Is Double Then
                    ' Val turns the Single x into a Double, so it can equal a boxed Double entry
                    ' under ArrayList.Contains.
                    If Not _plotSettings.SelectedVariableValues.Contains(Val(result.x)) Then pointValid = False
                Else
                    ' Text entries are compared with the Single's string form, for example "3".
                    If Not _plotSettings.SelectedVariableValues.Contains(result.x.ToString) Then pointValid = False
                End If
            ElseIf _plotSettings.XAxisVariableName.ToUpper = _FILE_VARIABLE.ToUpper Then

                ' Same handling as the cycle number branch, using the file number.
                result.KeywordKey = _FILE_VARIABLE
                result.DefaultXValue = CType(reportPoint.Curve.Cycle.FileNumber, Single)
                result.x = result.DefaultXValue
                result.KeyWordValue = result.DefaultXValue.ToString
                result.IsKeyWordNumerical = True
                result.NumberFormat = PlotPoint.ValueFormat.None

                If _plotSettings.SelectedVariableValues.Count = 0 Then
                    pointValid = False
                ElseIf TypeOf _plotSettings.SelectedVariableValues(0) Is Double Then
                    If Not _plotSettings.SelectedVariableValues.Contains(Val(result.x)) Then pointValid = False
                Else
                    If Not _plotSettings.SelectedVariableValues.Contains(result.x.ToString) Then pointValid = False
                End If
            ElseIf _plotSettings.XAxisVariableName.ToUpper = "File & Cycle Number".ToUpper Then
                ' The x value is a category slot for the "file-cycle" key, for example "1-3".
                ' Slots are handed out in order of first appearance among selected keys, so "1-3",
                ' "2-1", "1-3" plot at 1, 2, 1.
                result.KeywordKey = "File & Cycle Number"

                Dim fileCycleName As String = _
                    reportPoint.Curve.Cycle.FileNumber & _FILE_NO_CYCLE_NAME_SEPARATOR & reportPoint.Curve.Cycle.CycleNumber

                ' Unselected keys are not added to the map. Item then returns Nothing, which
                ' converts to 0, but such points are already invalid.
                If Not _plotSettings.SelectedVariableValues.Contains(fileCycleName) Then
                    pointValid = False
                ElseIf Not keyWordToXAxisNumber.Contains(fileCycleName) Then
                    keyWordToXAxisNumber.Add(fileCycleName, xAxisNumber)
                    xAxisNumber += 1
                End If

                result.KeyWordValue = fileCycleName
                result.DefaultXValue = CType(keyWordToXAxisNumber.Item(fileCycleName), Single)
                result.x = result.DefaultXValue
                result.NumberFormat = PlotPoint.ValueFormat.None
            Else
                ' KeyWords.Item can throw a DataManagementException. Only KeywordItemNotFound
                ' marks the point invalid, and other types are caught without changing pointValid.
                Try
                    'if is _CONC_VARIABLE or _MW_VARIABLE
                    If _plotSettings.XAxisVariableName.ToUpper = _CONC_VARIABLE.ToUpper Or _
                       _plotSettings.XAxisVariableName.ToUpper = _MW_VARIABLE.ToUpper Then
                        result.KeywordKey = _plotSettings.XAxisVariableName
                        Try
                            ' Conc and MW use Val on the keyword text, which reads the leading
                            ' number with "." as the decimal separator. For example, "12.5 nM"
                            ' gives 12.5 and "abc" gives 0.
                            Dim kw As KeywordItem = CType(reportPoint.Curve.KeyWords.Item(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName)), _
                                              KeywordItem)

                            If Not kw Is Nothing Then
                                If kw.Value.Trim <> "" Then
                                    result.KeyWordValue = kw.Value
                                    result.DefaultXValue = CType(Val(kw.Value), Single)
                                    result.x = result.DefaultXValue
                                    result.IsKeyWordNumerical = True
                                    result.NumberFormat = PlotPoint.ValueFormat.DecimalValue
                                Else
                                    pointValid = False
                                End If
                            Else
                                pointValid = False
                            End If

                            'check if Value is numeric -> Val must work
                            result.x = result.DefaultXValue

                            ' The first selected value decides between numeric matching through
                            ' Val and raw text matching. An empty SelectedVariableValues throws
                            ' here, and the Catch below hides the point.
                            If TypeOf _plotSettings.SelectedVariableValues(0) Is Double Then
                                If Not _plotSettings.SelectedVariableValues.Contains(Val(CType(reportPoint.Curve.KeyWords.Item(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName)), _
                                                 KeywordItem).Value)) Then pointValid = False
                            Else
                                If Not _plotSettings.SelectedVariableValues.Contains(CType(reportPoint.Curve.KeyWords.Item(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName)), _
                                                 KeywordItem).Value) Then
                                    pointValid = False
                                End If
                            End If

                        Catch ex As Exception
                            'it's ok, no x variable keyword for this plot point, it's not displayed
                            pointValid = False
                        End Try
                    Else
                        ' Any other variable is treated as a keyword looked up by its real name.
                        ' Selected values map to category slots, but a numerical keyword plots at
                        ' its parsed value instead of its slot.
                        result.KeywordKey = _plotSettings.XAxisVariableName
                        Dim kw As KeywordItem = CType(reportPoint.Curve.KeyWords.Item(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName)), _
                                                      KeywordItem)
                        If kw Is Nothing Then
                            pointValid = False
                            Return
                        End If

                        ' An empty selection hides every point, as in the other branches.
                        If _plotSettings.SelectedVariableValues.Count = 0 Then
                            pointValid = False
                            Return
                        End If

                        If TypeOf _plotSettings.SelectedVariableValues(0) Is Double Then
                            If Not _plotSettings.SelectedVariableValues.Contains(Val(kw.Value)) Then
                                pointValid = False
                            Else
                                ' Only selected values get a slot, so slot numbers stay
                                ' consecutive over what is shown.
                                If Not keyWordToXAxisNumber.Contains(kw.Value) Then
                                    keyWordToXAxisNumber.Add(kw.Value, xAxisNumber)
                                    xAxisNumber += 1
                                End If
                            End If
                        Else
                            If Not _plotSettings.SelectedVariableValues.Contains(kw.Value) Then
                                pointValid = False
                            Else
                                If Not keyWordToXAxisNumber.Contains(kw.Value) Then
                                    keyWordToXAxisNumber.Add(kw.Value, xAxisNumber)
                                    xAxisNumber += 1
                                End If
                            End If
                        End If

                        If _dataReader.NumericalKeywordNames.IndexOf(_plotSettings.Variables.GetRealName(_plotSettings.XAxisVariableName)) >= 0 Then
                            result.IsKeyWordNumerical = True
                        End If

                        ' A numerical keyword with blank text has no position, so the point is
                        ' dropped.
                        If result.IsKeyWordNumerical AndAlso kw.Value.Trim = "" Then
                            pointValid = False
                        End If

                        result.KeyWordValue = kw.Value
                        If result.IsKeyWordNumerical And kw.Value <> "" Then
                            Dim nr As Double
                            ' AllowThousands with the invariant culture reads "1,250.5" as 1250.5.
                            ' A failed parse leaves nr at 0 and drops the point.
                            If Not Double.TryParse(kw.Value, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.NumberFormatInfo.InvariantInfo, nr) Then pointValid = False
                            result.DefaultXValue = CType(nr, Single)
                        Else
                            ' Non-numerical values use their category slot. A value without a slot
                            ' gives Nothing, which converts to 0.
                            result.DefaultXValue = CType(keyWordToXAxisNumber(kw.Value), Single)
                        End If
                        result.x = result.DefaultXValue
                    End If
                Catch ex As DataManagementException
                    If ex.Type = DataManagementExceptionType.KeywordItemNotFound Then
                        pointValid = False
                    End If

                End Try
            End If
            ' Returned whenever the y value passed, even if an x check cleared pointValid
            ' afterwards.
            point = result
        End If

    End Sub

    ''' <summary>
    ''' Splits a tag such as "2-5:Curve1" into file 2, cycle 5 and curve "Curve1". The first ":" and
    ''' the first "-" before it are used, so a curve name may itself hold ":". A tag without ":"
    ''' leaves all three ByRef values unchanged, and non-numeric parts make Integer.Parse throw.
    ''' </summary>
    Private Sub ParsePointTag(ByVal pointTag As String, _
                             ByRef fileNumber As Integer, _
                             ByRef cycleNumber As Integer, _
                             ByRef curveName As String)

        If pointTag.IndexOf(_CYCLE_NAME_CURVE_NAME_SEPARATOR) >= 0 Then
            Dim cyc As String = pointTag.Substring(0, pointTag.IndexOf(_CYCLE_NAME_CURVE_NAME_SEPARATOR))
            fileNumber = Integer.Parse(cyc.Substring(0, cyc.IndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR)))
            cycleNumber = Integer.Parse(cyc.Substring(cyc.IndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR) + 1))
            curveName = pointTag.Substring(pointTag.IndexOf(_CYCLE_NAME_CURVE_NAME_SEPARATOR) + 1)
        End If
    End Sub

    ''' <summary>
    ''' Derives the MW keyword from the suffix after the last underscore, underscore included. For
    ''' example, "Binding_2" gives "_2" and then "sample_2_MW". A name with no underscore, or only
    ''' one at position 0, gives "sample_1_MW".
    ''' </summary>
    Private Function GetMWKeywordName(ByVal reportPointName As String) As String
        Dim indexOfUnderscore As Integer = reportPointName.LastIndexOf("_")
        If indexOfUnderscore > 0 Then
            Dim sampleNumber As String = reportPointName.Substring(indexOfUnderscore, reportPointName.Length - indexOfUnderscore)

            Return String.Concat("sample", sampleNumber, "_MW")
        Else
            Return "sample_1_MW"
        End If
    End Function

    ' Used for retrieving the variables for Ranking High to Low
    '
    Friend Function GetRankedVariables(ByVal variable As String, ByVal ranking As RankingValue) As String
        ' Builds the display text for one ranking class. For "Cycle Number" the cycle numbers are
        ' merged into ranges: {1,2,3,5} scans 1 to 6, opens 1, extends to 3, writes "1 - 3" at the
        ' gap at 4, writes ", " and opens 5, then writes "5" at 6, giving "Cycle 1 - 3, 5". Other
        ' variables are listed once each in first-seen order and prefixed with the variable name.
        ' An empty class returns an empty string.
        Dim variables As String
        Dim intermediateString As String
        Dim RankingPointsToDisplay As Specialized.StringCollection = Nothing
        Dim currentItemToBeAdded As Specialized.StringCollection = New Specialized.StringCollection
        variables = ""
        Dim rangeStart As Integer
        Dim rangeEnd As Integer
        Dim currentValue As Integer

        Select Case ranking
            Case RankingValue.High
                RankingPointsToDisplay = _rankedAsHigh
            Case RankingValue.Low
                RankingPointsToDisplay = _rankedAsLow
            Case RankingValue.Medium
                RankingPointsToDisplay = _rankedAsMedium
        End Select

        ' Exact, case-sensitive match. Any other spelling takes the plain list branch.
        If _plotSettings.XAxisVariableName = "Cycle Number" Then
            rangeEnd = 0
            Dim currentIndex As Integer
            For currentIndex = 0 To RankingPointsToDisplay.Count - 1
                currentValue = CInt(RankingPointsToDisplay(currentIndex))
                If currentValue > rangeEnd Then
                    rangeEnd = currentValue
                End If
            Next

            rangeStart = 0
            For currentIndex = 1 To rangeEnd + 1
                currentValue = currentIndex
                intermediateString = ""
                If Not RankingPointsToDisplay.Contains(CStr(currentIndex)) Then
                    ' A run is written only when the scan reaches the number just after it. The
                    ' loop's upper bound of the largest value plus one makes sure the last run
                    ' gets written.
                    If rangeStart <> 0 And currentValue = rangeEnd + 1 Then
                        If rangeStart = rangeEnd Then
                            intermediateString = CStr(rangeStart)
                        Else
                            intermediateString = CStr(rangeStart) + " - " + CStr(rangeEnd)
                        End If
                        variables += intermediateString
                    End If
                ElseIf rangeStart = 0 Or Not (currentValue = rangeEnd + 1) Then
                    If rangeStart <> 0 Then
                        variables += ", "
                    End If
                    rangeStart = currentValue
                    rangeEnd = currentValue
                Else
                    rangeEnd = currentValue
                End If
            Next
        Else
            Dim rankingString As String
            For Each rankingString In RankingPointsToDisplay
                If currentItemToBeAdded.Contains(rankingString) = False Then
                    currentItemToBeAdded.Add(rankingString)
                End If
            Next
            For Each s As String In currentItemToBeAdded
                If variables = "" Then
                    variables = s
                Else
                    variables = variables + ", " + s
                End If
            Next
        End If

        If variables <> "" Then
            If _plotSettings.XAxisVariableName = "Cycle Number" Then
                GetRankedVariables = "Cycle " + variables
            Else
                GetRankedVariables = _plotSettings.XAxisVariableName + " " + variables
            End If
        Else
            GetRankedVariables = variables
        End If
    End Function
    ''' <summary>
    ''' For names starting with "Sample", returns the text after the second underscore. For
    ''' "Sample_1_Ligand", InStr finds the underscores at 1-based positions 7 and 9, and
    ''' Substring(9, 6) returns "Ligand". With fewer than two underscores the second InStr returns
    ''' 0, and the whole name comes back.
    ''' </summary>
    Friend Function RetrieveKeyWordDisplayName(ByVal name As String) As String
        If name.StartsWith(_SAMPLE) Then
            Dim endChar As Integer = name.Length
            Dim startChar As Integer

            ' assumming the o/p is like Sample_1_Sample -> we need to return "Sample" from between the underscores
            startChar = InStr(name, "_")
            startChar = InStr(startChar + 1, name, "_")

            RetrieveKeyWordDisplayName = name.Substring(startChar, endChar - startChar)

        Else
            RetrieveKeyWordDisplayName = name
        End If
    End Function

    ''' <summary>
    ''' Opens a modal 800×600 sensorgram dialog for the clicked points. Several tags are shown
    ''' together under one title. A single tag gets a title with cycle and curve, plus the file when
    ''' more than one result file is joined. Afterwards the plot help topic is shown again if help
    ''' is open.
    ''' </summary>
    Friend Sub ShowSensorgram(ByVal parent As Form, ByVal tagList As ArrayList)
        Dim ssf As ShowSensorgramForm

        Dim pointTag As String
        Dim curveName As String = ""
        Dim cycleNumber As Integer
        Dim fileNumber As Integer

        Dim sensorgramCurveNames As New List(Of String)
        Dim cycles As New List(Of CycleId)

        Dim cycleTitle As String = ""

        ssf = New ShowSensorgramForm(_dataReader)
        ssf.DisplayReportPointIDs = True
        If tagList.Count > 1 Then

            For Each pointTag In tagList
                ' Tags without ":" keep the file, cycle and curve parsed from the previous tag.
                ParsePointTag(pointTag, fileNumber, cycleNumber, curveName)

                ' The text of an Integer is never empty, so the curve name decides which tags are
                ' kept.
                If cycleNumber.ToString <> "" And curveName <> "" Then
                    sensorgramCurveNames.Add(curveName)
                    cycles.Add(New CycleId(fileNumber, cycleNumber))
                End If
            Next

            ssf.AddSensorgrams(cycles, sensorgramCurveNames, "Sensorgrams")
        Else
            ' An empty list also lands in this branch, where tagList(0) throws
            ' ArgumentOutOfRangeException.
            pointTag = CStr(tagList(0))
            ParsePointTag(pointTag, fileNumber, cycleNumber, curveName)
            If _dataReader.NumberOfResultFiles > 1 Then
                cycleTitle = "File: " + fileNumber.ToString + "      Cycle: " + cycleNumber.ToString + "      Curve: " + curveName
            Else
                cycleTitle = "Cycle: " + cycleNumber.ToString + "      Curve: " + curveName
            End If
            ssf.AddSensorgram(fileNumber, cycleNumber, curveName, cycleTitle)
        End If
        ssf.DoModal(parent, _
         "Sensorgrams", HelpTopicToString(HelpTopic.ShowSensorgram), 800, 600)

        ShowHelpTopic(_plotResultWindow, HelpTopic.Plot, False)

    End Sub

    ' Actually calculates the spline fit
    Friend Sub CalculateSplineFit()
        ' Fits each FittedCurveItem with the configured function. Other FittingFunction values
        ' leave the curves unfitted. _fittedCurves must already exist from CreatePlotPoints.
        Dim fc As FittedCurveItem

        For Each fc In _fittedCurves
            Select Case _plotSettings.FittingFunction
                Case FittingFunction.Linear
                    fc.FitLinear()

                Case FittingFunction.Parameter
                    fc.Fit4Parameter()

            End Select
        Next
    End Sub

    ' Remove or include the Curve-Cycle combinations specified in the array
    Friend Sub SetCurvesIncludeState(ByVal tagList As ArrayList, ByVal isIncluded As Boolean)

        ' Sets the include flag for each tagged file and cycle. The curve name is not passed on,
        ' so the flag is per file and cycle. One update notice is sent after the loop rather than
        ' one per tag.
        Dim pointTag As String
        Dim curveName As String = ""
        Dim cycleNumber As Integer
        Dim fileNumber As Integer
        For Each pointTag In tagList
            ParsePointTag(pointTag, fileNumber, cycleNumber, curveName)

            If cycleNumber.ToString <> "" And curveName <> "" Then
                _dataModifier.SetCycleIncludeState(fileNumber, cycleNumber, isIncluded)
            End If
        Next

        _evaluationManager.Update(UpdateType.CycleIncludeState)
    End Sub

    ''' <summary>
    ''' The single-bit cycle purposes of CycleASP, each once: the enum also holds other names of these
    ''' and values that are masks.
    ''' </summary>
    Friend Shared ReadOnly Property CycleASPs() As IEnumerable(Of CycleASP)
        Get
            ' Distinct drops duplicate values that come from alias names. The bit test keeps
            ' single-bit values: 4 And 3 = 0 passes, while 6 And 5 = 4 fails. A zero member would
            ' also pass the test.
            Return [Enum].GetValues(GetType(CycleASP)).Cast(Of CycleASP)().Distinct().Where(Function(v) v <= CycleASP.Undefined AndAlso (CInt(v) And (CInt(v) - 1)) = 0)
        End Get
    End Property

    ''' <summary>Creates an Arraylist containing the cycletypes supported.</summary>
    ''' <returns>A System.Collections.ArrayList containing the supported cycletypes.</returns>
    ''' <remarks>As this is based on System.Enum.GetValues, the cycle types will be returned in alphabetical order.</remarks>
    Friend Function GetCycleTypesAsArraylist() As ArrayList
        ' Returns the first declared name of each selected single-bit cycle type. The order
        ' follows CycleASPs, which is ascending value order from Enum.GetValues.
        Dim result As New ArrayList
        Dim value As CycleASP

        For Each value In CycleASPs
            ' A flag is selected when its bit is set in SelectedCycleTypes. For example, a
            ' selection of 6 includes flags 2 and 4 but not 1.
            If (_plotSettings.SelectedCycleTypes And value) > 0 Then
                result.Add(FirstDeclaredName(value))
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Same filter as GetCycleTypesAsArraylist but returns the enum values themselves.
    ''' </summary>
    Friend Function GetSelectedCycleTypes() As ArrayList
        Dim result As New ArrayList
        Dim value As CycleASP

        For Each value In CycleASPs
            If (_plotSettings.SelectedCycleTypes And value) > 0 Then
                result.Add(value)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Sorts the grid by one column. The sort direction is kept in the header cell's Tag: an
    ''' untagged column starts Descending, and later clicks toggle between Ascending (0) and
    ''' Descending (1). With useSameSortDirection the stored Tag is reused without toggling. The
    ''' grid is then resized to its columns, and the column and direction are saved in the settings.
    ''' </summary>
    Friend Sub SortCol(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl, _
                       ByVal sortColumn As Integer, _
                       Optional ByVal useSameSortDirection As Boolean = False)

        Dim gw As New SharedModules.Grid.GridWrapper(grid, Nothing)

        grid.Focus()
        ' The grid is made writable only while sorting and resizing, and set back to read-only at
        ' the end.
        grid.ReadOnly = False
        grid.BeginUpdate()

        If useSameSortDirection = False Then
            ' The previously sorted header goes back to a plain header cell so only one column
            ' shows the sorted header style.
            If _sortedColumn >= 0 Then grid.Item(0, _sortedColumn).CellType = "Header"

            grid.Item(0, sortColumn).CellType = "ColumnHeaderCell"

            If grid.Item(0, sortColumn).HasTag Then
                If CInt(grid.Item(0, sortColumn).Tag) = 0 Then
                    grid.Item(0, sortColumn).Tag = System.ComponentModel.ListSortDirection.Descending
                    _plotSettings.GridSortOrder = System.ComponentModel.ListSortDirection.Descending
                Else
                    grid.Item(0, sortColumn).Tag = System.ComponentModel.ListSortDirection.Ascending
                    _plotSettings.GridSortOrder = System.ComponentModel.ListSortDirection.Ascending
                End If
            Else
                grid.Item(0, sortColumn).Tag = System.ComponentModel.ListSortDirection.Descending
                _plotSettings.GridSortOrder = System.ComponentModel.ListSortDirection.Descending
            End If
        End If

        ' A missing Tag converts to 0, which sorts Ascending.
        grid.Data.SortByColumn(sortColumn, CType(CInt(grid.Item(0, sortColumn).Tag), System.ComponentModel.ListSortDirection))

        gw.ResizeColumnsToFitContents(0, 0, grid.RowCount, grid.ColCount, True, False)
        Dim IntTotalColumnWidth As Integer = grid.ColWidths.GetTotal(0, grid.ColCount)
        ' The width is the total column width plus 4 plus the system scroll bar width. For
        ' example, 400 + 4 + 17 gives 421.
        grid.Width = CInt(IntTotalColumnWidth + 4 + SystemInformation.VerticalScrollBarWidth)

        grid.EndUpdate()
        grid.ReadOnly = True
        grid.Refresh()

        _plotSettings.SortedColumn = sortColumn
        _sortedColumn = sortColumn
    End Sub

    ''' <summary>
    ''' Chooses the x-axis label style. Report point x values get decimal labels, and file and cycle
    ''' variables get integer labels. A numerical keyword gets decimal labels, while any other
    ''' keyword hides the labels, because those points sit at category slot numbers.
    ''' </summary>
    Friend Function SetXAxisLabelFormat(ByVal XAxisVariableName As String) As XAxisScaleEnum
        If PlotSettings.PlotType = PlotType.ReportPointVsReportPoint Then
            Return XAxisScaleEnum.DoubleLabel
        Else

            Select Case XAxisVariableName
                ' Exact, case-sensitive matches, unlike the case-insensitive checks in
                ' GetPointForReportPointVsVariable.
                Case _FILE_VARIABLE, "Cycle Number", "File & Cycle Number"
                    Return XAxisScaleEnum.IntegerLabel

                Case Else
                    Dim indexOfVariable As Integer ' the name of the x axis
                    XAxisVariableName = PlotConfigSettings.GetRealKeywordName(XAxisVariableName)
                    Dim realName As String = PlotSettings.Variables.GetRealName(XAxisVariableName)
                    indexOfVariable = _dataReader.NumericalKeywordNames.IndexOf(realName)

                    If indexOfVariable < 0 Then
                        Return XAxisScaleEnum.Hidden
                    Else
                        Return XAxisScaleEnum.DoubleLabel
                    End If
            End Select
        End If

    End Function

#End Region

#Region "Event handlers/overrides and methods for those overrides"

    ' Initializes the evaluation item type with configurations.
    Protected Overrides Sub Initialize()
        PlotConfigSettings.Initialize()
    End Sub

    ''' <summary>
    ''' Drops the settings, dialog, points and cached names, raises OnCloseWindow while the window
    ''' reference is still set, and only then clears the window.
    ''' </summary>
    Protected Overrides Sub OnClose()
        _plotSettings = Nothing
        _sortedColumn = 0
        _plotSettingsWindow = Nothing
        _plotPoints = Nothing
        _reportPointNames = Nothing
        _curveNames = Nothing
        _keyWordNames = Nothing

        RaiseEvent OnCloseWindow()

        _plotResultWindow = Nothing
    End Sub
    ''' <summary>
    ''' Finds a free name by trying "Plot", then "Plot 2", "Plot 3" and so on until the evaluation
    ''' manager accepts one. It then opens the settings dialog. On OK the first available curve and
    ''' every cycle type are selected and the result window is created. On any other result cancel
    ''' is set and no window exists.
    ''' </summary>
    Protected Overrides Sub OnCreate(ByVal parent As Form, ByRef cancel As Boolean)
        Dim uniqueNumber As Integer = 2

        _name = "Plot"

        'Generate unique plot name
        While Not _evaluationManager.VerifyEvaluationItemName(Me, _name, "", True)
            _name = "Plot " + uniqueNumber.ToString
            uniqueNumber += 1
        End While

        ' Create PlotSettings
        _plotSettings = New PlotSettings(_name, _dataReader)

        ' Show setting dialog
        _plotSettingsWindow = New PlotSettingsForm
        ' Set before the dialog opens so the dialog starts with coloring by curve.
        _plotSettings.ColorBy = "Curve"
        If _plotSettingsWindow.DoModal(parent, Me) = DialogResult.OK Then
            cancel = False

            ' Add the first curve as default
            _plotSettings.SelectedCurveNames.Add(CType(_plotSettings.AvailableCurveNames.Item(0), String))
            ' Add all cycle types as default
            _plotSettings.SelectedCycleTypes = _plotSettings.CycleTypes

            _plotResultWindow = New PlotWindow(Me)

        Else
            cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Keeps a clone of the current settings so a cancelled dialog can restore them exactly. The
    ''' object created on the first line is replaced by the clone at once. After OK, the curve
    ''' selection is reset to the first available curve and the cycle types are reset before the
    ''' window is refreshed and shown.
    ''' </summary>
    Protected Overrides Function OnEdit(ByVal parent As Form) As Boolean
        Dim oldSettings As New PlotSettings(_name, _dataReader)

        oldSettings = CType(_plotSettings.Clone, PlotSettings)

        _plotSettingsWindow = New PlotSettingsForm
        ' Cleared so the dialog's combos are filled from freshly read report point names.
        _reportPointNames = Nothing

        If _plotSettingsWindow.DoModal(parent, Me) <> DialogResult.OK Then

            _plotSettings = oldSettings
            Return False
        End If

        _plotSettings.SelectedCurveNames.Clear()
        _plotSettings.SelectedCycleTypes = CType(0, CycleASP)
        _plotSettings.SelectedCurveNames.Add(CType(_plotSettings.AvailableCurveNames.Item(0), String))

        ' Add all cycle types as default
        _plotSettings.SelectedCycleTypes = CType(415, CycleASP)

        ' Run before the grid and chart update so they work with freshly initialized previous and
        ' next dialogs.
        _plotResultWindow.InitializePreviousNextDialogs()

        ' If a different report point is selected on the y axis, the change will not take effect in the
        ' plot screen if we call ShowPlot(), we must call UpdateGridsandChart() before that because the 
        ' law of the new report point is retrieved and applied in the grid. 

        _plotResultWindow.UpdateGridsAndChart()
        ' Grid and chart are updated inside showPlot  
        RaiseEvent OnShow(parent)

        Return True
    End Function

    ' Forces the control to be visible
    Protected Overrides Sub OnShowResults(ByVal MDIParent As Form)
        RaiseEvent OnShow(MDIParent)
    End Sub

    ' Handles data updates
    Protected Overrides Sub OnUpdate(ByVal type As UpdateType)
        ' Updates before the window exists are ignored. Otherwise the lowest bit of the update
        ' type sets the flag: a type value of 3 sets it, 2 clears it.
        If Not _plotResultWindow Is Nothing Then
            If (CInt(type) And 1) > 0 Then
                _curvesHaveBeenChanged = True
            Else
                _curvesHaveBeenChanged = False
            End If

            RaiseEvent OnUpdateData()
        End If
    End Sub

    ' overridden functions for OpenItem
    Protected Overrides Sub OpenItemSpecific(ByVal section As XmlSection)
        ' Loads saved settings (the False flag marks a saved item, where methods pass True) and
        ' prepares variables for the selected curves. When several sample injections exist,
        ' "Sample" and "Ligand" on the x axis or in ColorBy are replaced by the "Sample_1_" forms,
        ' as the existing comment explains. The window is created last, in result mode.
        _plotSettings = New PlotSettings("", _dataReader)
        _plotSettings.LoadSettings(section, False)

        _plotSettings.Variables.PopulateVariablesForSelectedCurves(_plotSettings.SelectedCurveNamesAsListOfString, DataReader)


        If _plotSettings.Variables.MultipleSampleInjections(_plotSettings.SelectedCurveNamesAsListOfString, DataReader) Then

            ' if the variable being used for colorby or xAxis is _SAMPLE then change the variable to _SAMPLE_1_SAMPLE 
            ' similarly change the sample variable to _SAMPLE_1_LIGAND since _SAMPLE_1_LIGAND var is set to Nothing(in PopulateVariablesForSelectedCurves)
            If _plotSettings.XAxisVariableName = _SAMPLE Then
                _plotSettings.XAxisVariableName = _SAMPLE + "_1" + "_Sample"
            ElseIf _plotSettings.XAxisVariableName = "Ligand" Then
                _plotSettings.XAxisVariableName = _SAMPLE + "_1" + "_Ligand"
            End If

            If _plotSettings.ColorBy = _SAMPLE Then
                _plotSettings.ColorBy = _SAMPLE + "_1" + "_Sample"
            ElseIf _plotSettings.ColorBy = "Ligand" Then
                _plotSettings.ColorBy = _SAMPLE + "_1" + "_Ligand"
            End If

        End If

        ' The item takes its name from the loaded settings.
        _name = _plotSettings.PlotName

        _plotSettings.ResultMode = True
        _plotResultWindow = New PlotWindow(Me)

    End Sub

    Protected Overrides Sub SaveItemSpecific(ByRef section As XmlSection)
        _plotSettings.SaveSettings(section, Me.Name, _dataReader, False)
    End Sub

    ' overridden functions for OpenItemFromMethod
    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, ByRef cancel As Boolean, ByRef message As String)
        ' VerifySettings decides cancel, with True cancelling, and fills message. Variables, name
        ' and window are set up only when verification passes.
        _plotSettings = New PlotSettings("", _dataReader)
        _plotSettings.LoadSettings(section, True)
        cancel = _plotSettings.VerifySettings(Me.CreatedByDefaultMethod, _dataReader, Me, message)

        If Not cancel Then
            _plotSettings.Variables.PopulateVariablesForSelectedCurves(_plotSettings.SelectedCurveNamesAsListOfString, DataReader)
            _name = _plotSettings.PlotName
            _plotSettings.ResultMode = True
            _plotResultWindow = New PlotWindow(Me)

        End If
    End Sub

    Protected Overrides Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)
        _plotSettings.SaveSettings(section, Me.Name, _dataReader, True)
    End Sub

    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
        evalItemPreview = _plotSettings.SaveSettingsPreview(Me.Name, _dataReader)
        Return True
    End Function

    ' Handles name changes
    Protected Overrides Sub updateName()
        ' Keeps the window name, caption, settings and chart title in step with the item name.
        ' Before a window exists nothing is changed.
        If Not _plotResultWindow Is Nothing Then
            _plotResultWindow.Name = Me.Name
            _plotResultWindow.Text = Me.Name

            _plotSettings.PlotName = Me.Name
            _plotResultWindow.UpdateChartName()
        End If
    End Sub

    Protected Overrides Sub Print(ByVal e As PrepareReportSectionEventArgs)
        ' Needs the result window, so it works only after a confirmed create or an open.
        _plotResultWindow.Print(e)
    End Sub

    Public Overrides Sub UpdatePrintSections()
        ClearAllPrintSections()
        ' The chart section is included but not shown in the section list, and the table section
        ' is excluded by default.
        AddPrintSection("Plot", _className + ": " + _name, PrintInclusionStatus.InvisibleAndYes)
        AddPrintSection("Plot-XYtable", _name + ": " + "Table", PrintInclusionStatus.No)
    End Sub

    Protected Overrides Function IncludeInExportToXML() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Writes the x axis (a variable, or a report point with its response type), the y axis and,
    ''' when ranking is on, the boundaries and the ranked variables for each class. Boundary 2 is
    ''' written only for two-boundary ranking.
    ''' </summary>
    Protected Overrides Sub ExportToXMLItem(ByRef section As XmlSection)
        Dim xAxisElement As XmlSection
        Dim yAxisElement As XmlSection
        Dim rankingElement As XmlSection

        xAxisElement = New XmlSection("<XAxis></XAxis>")

        Select Case Me.PlotSettings.PlotType
            Case PlotType.ReportPointVsVariable
                xAxisElement.AddChildNode("Variable", Me.PlotSettings.XAxisVariableName, XmlSectionValueNodeType.Text)

            Case PlotType.ReportPointVsReportPoint
                xAxisElement.AddChildNode("ReportPoint", Me.PlotSettings.XAxisReportPointName, XmlSectionValueNodeType.Text)
                xAxisElement.AddChildNode("ResponseType", Me.PlotSettings.XAxisResponseType, XmlSectionValueNodeType.Text)
        End Select

        section.AddChildSection(xAxisElement)

        yAxisElement = New XmlSection("<YAxis></YAxis>")
        yAxisElement.AddChildNode("ReportPoint", Me.PlotSettings.YAxisReportPointName, XmlSectionValueNodeType.Text)
        yAxisElement.AddChildNode("ResponseType", Me.PlotSettings.YAxisResponseType, XmlSectionValueNodeType.Text)

        section.AddChildSection(yAxisElement)

        ' add Ranking element if ranking type selected in PlotSettings tab
        '
        If _plotSettings.RankingType <> RankingType.None Then
            rankingElement = New XmlSection("<Ranking></Ranking>")

            ' Boundaries use the invariant culture so the XML reads the same in every locale.
            rankingElement.AddChildNode("RankingBoundary1", Me.PlotSettings.FirstRankingValue.ToString(Globalization.NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Text)
            If _plotSettings.RankingType = RankingType.Two Then
                rankingElement.AddChildNode("RankingBoundary2", Me.PlotSettings.SecondRankingValue.ToString(Globalization.NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Text)
            End If
            rankingElement.AddChildNode("RankedAsHigh", GetRankedVariables(_plotSettings.XAxisVariableName, RankingValue.High), XmlSectionValueNodeType.Text)
            rankingElement.AddChildNode("RankedAsMedium", GetRankedVariables(_plotSettings.XAxisVariableName, RankingValue.Medium), XmlSectionValueNodeType.Text)
            rankingElement.AddChildNode("RankedAsLow", GetRankedVariables(_plotSettings.XAxisVariableName, RankingValue.Low), XmlSectionValueNodeType.Text)

            section.AddChildSection(rankingElement)
        End If

        ' Reads the column header texts of row 0, columns 1 to ColCount, into a local collection.
        With _plotResultWindow.Table
            If .ColCount > 0 Then
                Dim columnHead As New Specialized.StringCollection
                Dim i As Integer

                For i = 1 To .ColCount
                    columnHead.Add(.Item(0, i).Text)
                Next
            End If
        End With
    End Sub

    Protected Overrides Function IncludeInExportToExcel() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Writes axis descriptions, both ranking boundaries (with "N/A" where unused) and the result
    ''' grid. Boundaries use the current culture here, unlike the invariant format of the XML
    ''' export.
    ''' </summary>
    Protected Overrides Sub ExportToExcelItem(ByVal workSheet As SharedModules.ExportToExcel.ExcelWorkSheet)
        Select Case Me.PlotSettings.PlotType
            Case PlotType.ReportPointVsVariable
                workSheet.InsertTextRow("X-axis:", Me.PlotSettings.XAxisVariableName)

            Case PlotType.ReportPointVsReportPoint
                workSheet.InsertTextRow("X-axis:", Me.PlotSettings.XAxisReportPointName + " (" + Me.PlotSettings.XAxisResponseType + ")")
        End Select
        workSheet.InsertTextRow("Y-axis:", Me.PlotSettings.YAxisReportPointName + " (" + Me.PlotSettings.YAxisResponseType + ")")
        workSheet.GotoNextRow()
        workSheet.InsertText("Ranking boundary 1:")

        ' add Ranking element if ranking type selected in PlotSettings tab
        '
        Select Case _plotSettings.RankingType
            Case RankingType.One, RankingType.Two
                workSheet.InsertText(Me.PlotSettings.FirstRankingValue.ToString(Globalization.NumberFormatInfo.CurrentInfo))
            Case RankingType.None
                workSheet.InsertText("N/A")
        End Select

        workSheet.GotoNextRow()
        workSheet.InsertText("Ranking boundary 2:")
        Select Case _plotSettings.RankingType
            Case RankingType.Two
                workSheet.InsertText(Me.PlotSettings.SecondRankingValue.ToString(Globalization.NumberFormatInfo.CurrentInfo))
            Case RankingType.None, RankingType.One
                workSheet.InsertText("N/A")
        End Select

        workSheet.InsertEmptyRows(1)
        workSheet.InsertTextRow("Table")
        workSheet.InsertGrid(_plotResultWindow.Table, False, False)
    End Sub

    ''' <summary>
    ''' Opens the help navigator at "Plot_" plus the topic name, anchored to the result window. The
    ''' owner form is used only to show an error dialog when this fails.
    ''' </summary>
    Friend Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic, ByVal openIfClosed As Boolean)
        Try
            ShowHelpNavigator(_plotResultWindow, "Plot_" + topic.ToString, "gs_plot", openIfClosed)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(owner, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the same topic string that ShowHelpTopic builds. For example, HelpTopic.Plot becomes
    ''' "Plot_Plot".
    ''' </summary>
    Friend Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
        Return "Plot_" + topic.ToString
    End Function

#End Region

End Class
