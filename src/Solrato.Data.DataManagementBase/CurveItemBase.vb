''' <summary>
''' Base for a measurement curve. It wraps a BDataCurve handle together with its report points,
''' area points and keywords, which subclasses fill.
''' </summary>
Public MustInherit Class CurveItemBase
    Implements IDisposable

#Region "Constructor"

    ''' <summary>
    ''' Only the window is stored here; the curve handle comes from the field initializer.
    ''' </summary>
    Protected Sub New(ByVal window As WindowItemBase)
        MyBase.new()
        _window = window
    End Sub

#End Region 'Constructor

#Region "Properties"
    Public ReadOnly Property BDataCurve() As BDataCurve
        Get
            Return _bDataCurve
        End Get
    End Property

    ''' <summary>
    ''' Read from the BDataCurve, so a rename made by the curve collection's Add shows here.
    ''' </summary>
    Public Overridable ReadOnly Property Name() As String
        Get
            Return _bDataCurve.Name
        End Get
    End Property

    Public ReadOnly Property Window() As WindowItemBase
        Get
            Return _window
        End Get
    End Property

    Public ReadOnly Property AreaPoints() As AreaPointItemCollectionBase
        Get 
            Return _areaPoints 
        End Get
    End Property

    Public ReadOnly Property ReportPoints() As ReportPointItemCollectionBase
        Get 
            Return _reportPoints 
        End Get
    End Property

    Public ReadOnly Property KeyWords() As KeywordItemCollectionBase
        Get 
            Return _keywords
        End Get
    End Property

    Public ReadOnly Property FlowCell() As String
        Get
            ' A missing keyword yields an empty string rather than an error.
            If _keywords.ContainsKey(SystemKeywords.Fc.ToString()) Then
                Return _keywords(SystemKeywords.Fc.ToString()).Value
            Else
                Return ("")
            End If
        End Get
    End Property

    Public ReadOnly Property DiodeRow() As Integer
        Get
            If _keywords.ContainsKey(SystemKeywords.DiodeRow) Then
                ' CInt throws if the keyword value is not numeric. A missing keyword yields 0.
                Return CInt(_keywords(SystemKeywords.DiodeRow).Value)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property Spot() As String
        Get
            If _keywords.ContainsKey(SystemKeywords.Spot) Then
                Return _keywords(SystemKeywords.Spot).Value
            Else
                Return ("")
            End If
        End Get
    End Property

#End Region ' Properties

#Region "Methods"

#Region "Display"

    Public Overridable Function CreateLinkedBChartCurve(ByVal chartId As Integer, ByVal curveName As String, Optional ByVal displayOnRightXAxis As Boolean = False, Optional ByVal color As Integer = -1, Optional ByVal lineWidth As Integer = 0, Optional ByVal showQualityData As Boolean = True, Optional ByVal lineStyle As Integer = bcLineStyle.lsSolid_6) As Integer
        Return _bDataCurve.CreateLinkedBChartCurve(chartId, curveName, displayOnRightXAxis, color, lineWidth, showQualityData, lineStyle)
    End Function

    ''' <summary>
    ''' Standard implementation of the curve display.
    ''' Curve display is implemented here and report points are created and displayed 
    ''' if parameter displayRpt is True.
    ''' If parameter displayRptId is True, the report point name is displayed as well.
    ''' </summary>
    Protected Overridable Function DisplayInChart(ByVal chartId As Integer, ByVal curveName As String, Optional ByVal displayOnRightXAxis As Boolean = False, Optional ByVal color As Integer = -1, Optional ByVal lineWidth As Integer = 0, Optional ByVal showQualityData As Boolean = True, Optional ByVal lineStyle As Integer = bcLineStyle.lsSolid_6, Optional ByVal displayRpt As Boolean = False, Optional ByVal displayRptId As Boolean = False) As Integer

        ' The measured curve is created first, and its id is what this method returns.
        Dim bcCrvId As Integer = CreateLinkedBChartCurve(chartId, curveName, displayOnRightXAxis, color, lineWidth, showQualityData, lineStyle)

        'display report points
        If displayRpt Then
            ' Report points go on their own curve with unconnected-line style, so they are not
            ' joined to the measured line.
            Dim rptCrvId As Integer = BChart5.cCrvCreate(chartId, "RPoint", -1, 0, bcCurveStyle.cvStyleUnconnectedLine, 0, 0)
            ' The chart library reports failure with negative return codes. Every call below
            ' is checked the same way and aborts with the code in the message.
            If rptCrvId < 0 Then
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.BChartError, "BChart.Dll cCrvCreate: BCE=" & rptCrvId)
            End If
            Dim bce As Integer = BChart5.cCrvSetMarker(chartId, rptCrvId, -32766, bcMarkerStyle.msBox, 0)
            If bce < 0 Then
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.BChartError, "BChart.Dll cCrvSetMarker: BCE=" & bce)
            End If

            'make it annotatable
            bce = BChart5.cGrpAssign(chartId, 1, rptCrvId, 0, bcCrvGrpOrder.cgoBoth)
            If bce < 0 Then
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.BChartError, "BChart.Dll cGrpAssign: BCE=" & bce)
            End If

            'Make sure report point curve will be created enabled. Without this call Browser
            'may create the curve disabled if it is reopened from Program manager.
            bce = BChart5.cCrvEnable(chartId, rptCrvId, 0)
            If bce < 0 Then
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.BChartError, "BChart.Dll cCrvEnable: BCE=" & bce)
            End If

            'hide from legend
            bce = BChart5.cCrvShowInLegend(chartId, rptCrvId, 0)
            If bce < 0 Then
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.BChartError, "BChart.Dll cCrvShowInLegend: BCE=" & bce)
            End If

            Dim point As BchartLib.bcPointItem
            ' Each valid report point adds exactly three points, in the order left, centre,
            ' right. Invalid ones add nothing.
            For Each rpt As ReportPointItemBase In _reportPoints
                If rpt.IsValid Then 'display only valid report points
                    Dim tplRpt As Global.Solrato.Data.DataManagementBase.ThreePointPlotValues = rpt.GetTriPlotValues()
                    'create a tri-plot
                    bce = BChart5.cCrvXYAdd(chartId, rptCrvId, tplRpt.xLeft, tplRpt.yLeft)
                    If bce < 0 Then
                        Throw New DataManagementBaseException(DataManagementBaseExceptionType.BChartError, "BChart.Dll cCrvXYAdd: BCE=" & bce)
                    End If
                    bce = BChart5.cCrvXYAdd(chartId, rptCrvId, tplRpt.x, tplRpt.y)
                    If bce < 0 Then
                        Throw New DataManagementBaseException(DataManagementBaseExceptionType.BChartError, "BChart.Dll cCrvXYAdd: BCE=" & bce)
                    End If
                    bce = BChart5.cCrvXYAdd(chartId, rptCrvId, tplRpt.xRight, tplRpt.yRight)
                    If bce < 0 Then
                        Throw New DataManagementBaseException(DataManagementBaseExceptionType.BChartError, "BChart.Dll cCrvXYAdd: BCE=" & bce)
                    End If

                    'show report point names if requested
                    If displayRptId Then
                        ' The label stands vertically at the centre point with no marker, so
                        ' only the name text is drawn.
                        point = New BchartLib.bcPointItemClass
                        point.LabelOrientation = BchartLib.piLabelOrientation.loVert270
                        point.LabelPlacement = BchartLib.piLabelPlacement.lpOppositeAnchor
                        point.LabelVisible = -1
                        point.Data.Label = rpt.Name
                        point.Data.Style.MarkerStyle = BchartLib.psMarkerStyle.psMsNone
                        ' The chart point takes Single, so coordinates keep only about 7
                        ' significant digits.
                        point.x = CType(tplRpt.x, Single)
                        point.y = CType(tplRpt.y, Single)
                        bce = BChart5.cPointAdd(chartId, point)
                    End If
                End If
            Next
        End If
        Return bcCrvId
    End Function

#End Region 'Display

    ''' <summary>
    ''' Replaces this curve's points, within the x range shared with the reference, by y minus
    ''' the reference y interpolated at the time-corrected x. If the ranges do not overlap, or
    ''' if a bounding point cannot be found, the method returns with no change.
    ''' </summary>
    Public Sub ReferenceSubtraction(ByVal referenceCurve As CurveItemBase)

        Dim minX As Double
        Dim maxX As Double
        ' Used only as throw-away outputs in the calls below. Because they are constants,
        ' Visual Basic passes copies, so they stay 0.
        Const minY As Double = 0
        Const maxY As Double = 0

        Dim hXSourceHandle As Handle = Nothing
        Dim hYSourceHandle As Handle = Nothing
        Try

        ' Get the size of the actual curve
        Dim bce As Integer = Bdata2.dCrvGetMinMax(_bDataCurve.BDataCurveHandle, _
                                                  minX, maxX, minY, maxY)

        If bce = BDataCurve.BDATA_OK Then

            Dim referenceMinTime As Double
            Dim referenceMaxTime As Double
            Dim referenceMinY As Double
            Dim referenceMaxY As Double

            referenceCurve.BDataCurve.GetMinMax(referenceMinTime, referenceMaxTime, referenceMinY, referenceMaxY)

            If bce = BDataCurve.BDATA_OK Then

                ' This returns before any handle is created, so nothing needs releasing.
                If (minX > referenceMaxTime) Or (maxX < referenceMinTime) Then
                    Exit Sub 'subtracting reference has no effect
                End If

                'determine subtraction range
                Dim minBoundX As Double
                Dim maxBoundX As Double

                Dim index As Integer

                ' If necessary, restrict the start of the subtraction range to the reference
                If minX >= referenceMinTime Then
                    minBoundX = minX
                Else
                    ' Search for the first point inside the reference
                    bce = Bdata2.dCrvGetPtFromX(_bDataCurve.BDataCurveHandle, referenceMinTime, _
                                                index, minBoundX, maxY)

                    If bce <> BDataCurve.BDATA_OK Then
                        Exit Sub
                    ElseIf minBoundX < referenceMinTime Then
                        bce = Bdata2.dCrvGetPt(_bDataCurve.BDataCurveHandle, index + 1, _
                                               minBoundX, maxY)

                        If bce <> BDataCurve.BDATA_OK Then
                            Exit Sub
                        End If
                    End If
                End If

                ' If necessary, restrict the end of the subtraction range to the reference
                If maxX <= referenceMaxTime Then
                    maxBoundX = maxX
                Else
                    ' Search for the last point inside the reference
                    bce = Bdata2.dCrvGetPtFromX(_bDataCurve.BDataCurveHandle, referenceMaxTime, _
                                                index, maxBoundX, minY)

                    If bce <> BDataCurve.BDATA_OK Then
                        Exit Sub
                    ElseIf maxBoundX > referenceMaxTime Then
                        bce = Bdata2.dCrvGetPt(_bDataCurve.BDataCurveHandle, index - 1, _
                                               maxBoundX, minY)

                        If bce <> BDataCurve.BDATA_OK Then
                            Exit Sub
                        End If
                    End If
                End If

                ' Get the arrays of the subtraction range of the actual curve
                _bDataCurve.GetArrays(BDataCurveDataType.Floats, False, minBoundX, maxBoundX, _
                                      hXSourceHandle, hYSourceHandle)


                ' Get the indices of the subtraction range
                Dim startIndex As Integer
                Dim endIndex As Integer

                ' These indices are inclusive, so the arrays below hold endIndex - startIndex
                ' + 1 elements. For example, indices 10 to 14 give Dim dx(4), which is 5
                ' slots.
                bce = Bdata2.dCrvGetPtFromX(_bDataCurve.BDataCurveHandle, minBoundX, _
                                            startIndex, minY, maxY)

                bce = Bdata2.dCrvGetPtFromX(_bDataCurve.BDataCurveHandle, maxBoundX, _
                                            endIndex, minY, maxY)

                ' Create the new arrays for the subtracted points 
                Dim dx(endIndex - startIndex) As Single
                Dim dy(endIndex - startIndex) As Single
                Dim interpolY As Double
                Dim deltaTimeReference As Double
                Dim deltaTimeCurve As Double
                Dim deltaTime As Double

                Dim count As Integer = 0
                Dim i As Integer
                For i = startIndex To endIndex
                    Dim x As Double
                    Dim y As Double
                    Bdata2.dCrvGetPt(_bDataCurve.BDataCurveHandle, i, x, y)   'get x,y values of the actual curve

                    ' Compensate a potential time difference between the reference curve and the actual curve
                    deltaTimeCurve = _bDataCurve.TimeCorrection.GetDeltaTime(x)
                    deltaTimeReference = referenceCurve.BDataCurve.TimeCorrection.GetDeltaTime(x)
                    deltaTime = deltaTimeReference - deltaTimeCurve

                    ' Get the according interpolated y value of the reference curve
                    bce = Bdata2.dCrvInterpolateY(referenceCurve.BDataCurve.BDataCurveHandle, x + deltaTime, interpolY)

                    Select Case bce
                        Case BDataCurve.BDATA_OK
                            ' Save the new x and y values in the new render arrays
                            dx(count) = CType(x, Single)
                            dy(count) = CType(y - interpolY, Single)
                            count += 1
                        Case Bdata2.BDE_OUTOFRANGE
                            ' Value out of range, no reference counterpart exists, skip it 
                        Case Else
                            ' Any other code aborts the whole subtraction. The curve data has
                            ' not been written yet at this point.
                            Throw New BDataException(bce, "dCrvInterpolateY")
                    End Select
                Next i

                ' Shorten the new arrays to the correct length
                ReDim Preserve dx(count - 1)
                ' Sized from dx so both arrays have exactly count elements.
                ReDim Preserve dy(dx.Length - 1)

                Dim hXDestinationHandle As New Handle(dx)
                Dim hYDestinationHandle As New Handle(dy)
                Try
                ' Segmented curves are wrapped around a cloned handle first. The new arrays
                ' are then written to that clone.
                If _bDataCurve.CurveType = BDataCurveType.Segmented Then
                    _bDataCurve = New BDataCurve(_bDataCurve.CreateClonedBdataCurveHandle())
                End If

                'update curve in Bdata
                bce = Bdata2.dCrvXYSetArrays(_bDataCurve.BDataCurveHandle, 1, _
                                             dx.Length, hXDestinationHandle.Handle, hYDestinationHandle.Handle)

                If bce <> BDataCurve.BDATA_OK Then
                    Throw New BDataException(bce, "dCrvXYSetArrays")
                End If
                Finally
                    hXDestinationHandle.Dispose()
                    hYDestinationHandle.Dispose()
                End Try

                'in case of packed/segmented curves update report points
                CalculateReportPoints()

            End If
        End If

        Finally
        If hXSourceHandle IsNot Nothing Then
            hXSourceHandle.Dispose()
        End If
        If hYSourceHandle IsNot Nothing Then
            hYSourceHandle.Dispose()
        End If
        End Try
    End Sub


    ''' <summary>
    ''' Move curve and report points in x and y direction by the specified amount handling 
    ''' areas and baselines.
    ''' </summary>
    Protected Sub Transform(ByVal xOffset As Double, ByVal yOffset As Double)

        'move curve and area points
        _bDataCurve.Transform(xOffset, yOffset)

        ' Report point times are shifted here by hand. The recalculation below then re-reads
        ' their values from the moved curve.
        If xOffset <> 0 Then
            For Each rpt As ReportPointItemBase In _reportPoints
                rpt.SetTime(rpt.Time + xOffset)
            Next
        End If

        'update report points
        CalculateReportPoints()
    End Sub

    ''' <summary>
    ''' Calculate all report points of the curve from x,y values of the corresponding 
    ''' area points in the curve. This method must be triggered if points are moved by the 
    ''' user or by other disturbances like initial time correction (retune) or reference subtraction.
    ''' </summary>
    Protected Overridable Sub CalculateReportPoints()

        Dim previousBaselineValid As Boolean = False
        Dim previousBaselineY As Double = 0

        For Each rpt As ReportPointItemBase In _reportPoints
            rpt.CalculateReportPoint(previousBaselineValid, previousBaselineY)
            If rpt.IsBaseline Then
                previousBaselineValid = rpt.IsValid
                If rpt.IsValid Then
                    previousBaselineY = rpt.AbsoluteResponse
                End If
            End If
        Next
    End Sub

#End Region

#Region "MemberData"

    ''' <summary>
    ''' Each instance allocates its own handle at construction, and Dispose releases it.
    ''' </summary>
    Protected _bDataCurve As New BDataCurve() 'gets a new handle
    Protected _window As WindowItemBase
    Protected _reportPoints As ReportPointItemCollectionBase
    Protected _areaPoints As AreaPointItemCollectionBase
    Protected _keywords As KeywordItemCollectionBase

#End Region ' MemberData

#Region "IDisposable Support"

    Private disposedValue As Boolean = False        ' Dient zum Erkennen redundanter Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag keeps a second Dispose from touching the already released handle.
        If Not Me.disposedValue Then
            If disposing Then
                _bDataCurve.Dispose()
                _bDataCurve = Nothing
                _window = Nothing

                If _reportPoints IsNot Nothing Then
                    _reportPoints.Dispose()
                    _reportPoints = Nothing
                End If

                If _areaPoints IsNot Nothing Then
                    _areaPoints.Dispose()
                    _areaPoints = Nothing
                End If

                If _keywords IsNot Nothing Then
                    _keywords.Dispose()
                    _keywords = Nothing
                End If

            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region ' Ip Dispose_Pattern

#Region "helper classes and enums"

    ''' <summary>
    ''' 3-point plot values defined explicitly for X and Y axis.
    ''' </summary>
    Protected Structure ThreePointPlotValues
        ''' <summary>
        ''' Holds a centre point plus its left and right neighbours. Note that the constructor
        ''' takes them as x, y, yLeft, yRight, xLeft, xRight, which is not in x/y pairs.
        ''' </summary>
        Public x As Double
        Public y As Double
        Public yLeft As Double
        Public yRight As Double
        Public xLeft As Double
        Public xRight As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal yLeft As Double, ByVal yRight As Double, ByVal xLeft As Double, ByVal xRight As Double)
            Me.x = x
            Me.y = y
            Me.yLeft = yLeft
            Me.yRight = yRight
            Me.xLeft = xLeft
            Me.xRight = xRight
        End Sub  'New

        Public Overrides Function ToString() As String
            Return "x/y: " & x & " " & y & ", yL/yR: " & yLeft & " " & yRight & ", xL/xR: " & xLeft & " " & xRight
        End Function 'ToString
    End Structure 'ThreePointPlotValues

#End Region

End Class
