' Draws each model fit into its own chart, stores the captured result on the fit as a thumbnail
' bitmap dictionary, and reports progress through UpdateEvent. CreateThumbnails takes one of two
' paths. When a full rebuild is needed, every chart is built and kept open, a shared scale is
' worked out for each plot type, and that scale is applied before each bitmap is captured.
' Otherwise each chart is captured at its own scale and disposed at once. Charts and fits are
' matched by position, so both sequences must be walked in the same order.
Imports System.Drawing
Imports System.drawing.imaging
Imports System.Runtime.InteropServices
Imports Solrato.Math.CommonTypes
Imports Solrato.Math
Imports System.Windows.Forms

Public Class CurveThumbnailsCreator

    ''' <summary>
    ''' Raised once for each chart, just before it is drawn.
    ''' </summary>
    Public Event UpdateEvent As EventHandler(Of CTCUpdateEventArgs)

    ''' <summary>
    ''' Creates the thumbnail images. 
    ''' In a first approach the images are sized as "graph image size" * "image prop."
    ''' Only in a second run the thumbnails can be cropped by specifying a certain scale (e.g. from -10RU to 100RU).
    ''' </summary>
    ''' <param name="createAll">Specifies if all thumbnails shall be created from scratch (the only way when the scale is changed)</param>
    ''' <summary>
    ''' Space between neighbouring thumbnails (their margins) in the view and its exported picture.
    ''' </summary>
    Friend Const ThumbnailXOffset As Integer = 6
    Friend Const ThumbnailYOffset As Integer = 6

    Public Sub CreateThumbnails(ByVal settings As ThumbnailSettings, ByVal fits As IEnumerable(Of ModelFit), ByVal createAll As Boolean)
        ' If any plot type among the fits uses a non-Individual X or Y scale mode, the thumbnails
        ' must share a common range, so every one is rebuilt. For example, a single Sensorgram fit
        ' with a shared Y scale forces createAll.
        If fits.Select(Function(f) f.ThumbnailPlotType).Distinct().Select(Function(p) settings.GetScaleSettings(p)).Any(Function(s) s.XScaleMode <> ThumbnailScaleMode.Individual OrElse s.YScaleMode <> ThumbnailScaleMode.Individual) Then
            createAll = True
        End If
        If createAll Then
            ' Charts stay open (disposeAfterCreation False) because the shared scale is known only
            ' after every fit has recorded its PreferredGraphScale. Recreating every fit keeps
            ' charts(i) paired with the i-th fit.
            Dim charts() As AxBchartLib.AxBchart = BuildGraphs(settings, fits, fits.Count, True, False)
            For Each plotType In {ThumbnailPlotType.RespVsConc, ThumbnailPlotType.Sensorgram}
                ' The shared scale for each plot type is taken from that plot type's fits only.
                settings.GetScaleSettings(plotType).CurrentScales = Util.GetMaxPreferredScale(settings, fits.Where(Function(f) f.ThumbnailPlotType = plotType).ToArray())
            Next
            ApplyScalesToGraphsAndStoreBitmapsOnFits(settings, charts, fits)
        Else
            ' reCreateIfAlreadyExists keeps its default of True, so every fit is still redrawn
            ' here. Each one is captured at its own scale, and the returned array is ignored.
            BuildGraphs(settings, fits, fits.Count, disposeAfterCreation:=True)
        End If
    End Sub


    ''' <summary>
    ''' graphIndex counts only the fits that are drawn. With reCreateIfAlreadyExists False, the
    ''' array is filled from the front and its trailing slots stay Nothing.
    ''' </summary>
    Private Function BuildGraphs(ByVal settings As ThumbnailSettings, ByVal fits As IEnumerable(Of ModelFit), ByVal graphsTotal As Integer, Optional ByVal reCreateIfAlreadyExists As Boolean = True, Optional ByVal disposeAfterCreation As Boolean = True) As AxBchartLib.AxBchart()
        Dim graphIndex As Integer = 0
        Dim charts(graphsTotal - 1) As AxBchartLib.AxBchart
        For Each fit In fits
            If fit.Bitmaps Is Nothing OrElse reCreateIfAlreadyExists Then
                ' Raised before drawing, so the third fit of ten reports 2 of 10.
                RaiseEvent UpdateEvent(Me, New CTCUpdateEventArgs(graphIndex, graphsTotal))
                Dim customControl As New EmptyChart()
                charts(graphIndex) = customControl.Chart
                fit.DisplayInGraph(charts(graphIndex), settings)
                ' Records the scale the chart picked after plotting, for later use as the common
                ' scale.
                fit.PreferredGraphScale = Util.GetChartScales(charts(graphIndex))
                If disposeAfterCreation Then
                    ' With no scale given, the bitmap keeps the chart's own axis ranges.
                    ApplyScaleAndStoreBitmapOnFit(fit, charts(graphIndex), settings, Nothing)
                    charts(graphIndex).Dispose()
                End If
                graphIndex += 1
            End If
        Next
        Return charts
    End Function

    ''' <summary>
    ''' Needs charts still open and in the same order as fits. Each chart is disposed once its
    ''' bitmap is stored.
    ''' </summary>
    Private Shared Sub ApplyScalesToGraphsAndStoreBitmapsOnFits(ByVal settings As ThumbnailSettings, ByVal charts() As AxBchartLib.AxBchart, ByVal fits As IEnumerable(Of ModelFit))
        Dim graphIndex As Integer = 0
        For Each fit In fits
            Dim ss As ThumbnailScaleSettings = settings.GetScaleSettings(fit.ThumbnailPlotType)
            ApplyScaleAndStoreBitmapOnFit(fit, charts(graphIndex), settings, ss, ss.CurrentScales)
            charts(graphIndex).Dispose()
            graphIndex += 1
        Next
    End Sub

    Private Shared Sub ApplyScaleAndStoreBitmapOnFit(ByVal fit As ModelFit, ByVal chart As AxBchartLib.AxBchart, ByVal settings As ThumbnailSettings, ByVal scaleSettings As ThumbnailScaleSettings, Optional ByVal newScale As RectangleF? = Nothing)
        ' For a nullable value both checks mean the same thing, so scales change only when a new
        ' scale is passed.
        If newScale IsNot Nothing AndAlso newScale.HasValue Then
            Util.SetChartScales(scaleSettings, chart, newScale.Value)
        End If
        fit.Bitmaps = New ThumbnailBitmapDictionary(settings, chart)
    End Sub

    ''' <summary>
    ''' Widens the chosen axes of all charts to the union of their ranges, writes that range back to
    ''' every chart, and returns it.
    ''' </summary>
    Private Shared Function AdjustScales(charts() As AxBchartLib.AxBchart, ByVal sameXScales As Boolean, ByVal sameYscales As Boolean) As RectangleF
        If sameXScales = False And sameYscales = False Then Return Nothing
        ' get same min and max axis scale
        Dim resXmin As Single = Single.NaN
        Dim resXmax As Single = Single.NaN
        Dim resYmin As Single = Single.NaN
        Dim resYmax As Single = Single.NaN

        For Each chart In charts
            If sameXScales Then
                chart.AxisId = 0
                ' The NaN start lets the first chart seed the range. Charts spanning 0..50 and
                ' -5..30 give -5..50.
                If chart.AxisMin < resXmin Or Single.IsNaN(resXmin) Then resXmin = chart.AxisMin
                If chart.AxisMax > resXmax Or Single.IsNaN(resXmax) Then resXmax = chart.AxisMax
            End If
            If sameYscales Then
                chart.AxisId = 2
                If chart.AxisMin < resYmin Or Single.IsNaN(resYmin) Then resYmin = chart.AxisMin
                If chart.AxisMax > resYmax Or Single.IsNaN(resYmax) Then resYmax = chart.AxisMax
            End If
        Next

        For Each chart In charts
            If sameXScales Then
                chart.AxisId = 0
                chart.AxisMin = resXmin
                chart.AxisMax = resXmax
                chart.AxisMinor = -1
                chart.AxisMajor = -1
            End If
            If sameYscales Then
                chart.AxisId = 2
                chart.AxisMin = resYmin
                chart.AxisMax = resYmax
                chart.AxisMinor = -1
                chart.AxisMajor = -1
            End If
            chart.Refresh()
        Next
        ' An axis that was not unified leaves NaN in its part of the rectangle.
        Return New RectangleF(resXmin, resYmin, resXmax - resXmin, resYmax - resYmin)
    End Function

End Class
