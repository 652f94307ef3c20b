' Fits a second-degree polynomial for one solvent correction curve in one cycle. The fit maps
' reference-curve relative responses (x) to reference-subtracted responses (y), both read from
' report points solvent_1, solvent_2, and so on. The constructor collects these pairs, builds one
' chart point item per pair and runs the first fit through UpdateFit. After that, the per-point
' flags in _pointsIncluded drive refits through TryExcludePoint, IncludePoint and LoadFromXML. The
' current fitted expression is used to draw the curve with extrapolation segments, fill a grid
' row, compute correction factors and mark values outside the fitted x range.
Imports AxBchartLib
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Math
Imports Solrato.X100.SharedModules
Imports Solrato.XmlManagement
Imports BchartLib
Imports Syncfusion.Windows.Forms.Grid


''' <summary>
''' One instance of this class exists for each solvent correction curve
''' on each cycle.
''' </summary>
Friend Class SolventCorrectionCurveItem
    Implements IComparable

    ''' <summary>
    ''' A 1-based index is appended to this prefix, e.g. "solvent_3"; PointToolTip rebuilds the name
    ''' from a 0-based point index by adding 1.
    ''' </summary>
    Private Const _SOLVENT_REPORT_POINT_NAME As String = "solvent_"
    ''' <summary>
    ''' Serves as the fewest points a curve must have to be valid and the fewest included points
    ''' left after excluding one.
    ''' </summary>
    Private Const _MIN_NUMBER_OF_POINTS As Integer = 4
    Private Const _LINE_WIDTH As Integer = 1

    Private _included As Boolean
    Private _valid As Boolean
    Private _curveName As String
    ''' <summary>
    ''' Supplies this curve's color, file index, cycle number, reference curve and the count of
    ''' included curves sharing this curve's name.
    ''' </summary>
    Private _commonCycleCollection As CommonCycleItem
    Private _id As Integer
    ''' <summary>
    ''' _points and _pointsIncluded are parallel to _xValues and _yValues: index i always belongs to
    ''' report point solvent_(i+1).
    ''' </summary>
    Private _points() As bcPointItem
    Private _pointsIncluded() As Boolean
    Private _includedMarkerStyle As psMarkerStyle
    Private _excludedMarkerStyle As psMarkerStyle
    ''' <summary>
    ''' Each hollow style pairs with the filled style at the same index in _includedMarkerStyles.
    ''' </summary>
    Private Shared _excludedMarkerStyles As psMarkerStyle() = New psMarkerStyle() { _
            psMarkerStyle.psMarkerStyleBox, _
            psMarkerStyle.psMarkerStyleDiamond, _
            psMarkerStyle.psMarkerStyleStar, _
            psMarkerStyle.psMarkerStyleTriangle}
    Private Shared _includedMarkerStyles As psMarkerStyle() = New psMarkerStyle() { _
            psMarkerStyle.psMarkerStyleBoxFilled, _
            psMarkerStyle.psMarkerStyleDiamondFilled, _
            psMarkerStyle.psMarkerStyleStarFilled, _
            psMarkerStyle.psMarkerStyleTriangleFilled}
    ''' <summary>
    ''' Shared by all instances and only ever incremented here, so each item created gets a distinct
    ''' id.
    ''' </summary>
    Private Shared _curveCount As Integer
    Private _xValues() As Double
    Private _yValues() As Double
    ''' <summary>
    ''' Smallest and largest x among included points, set by UpdateFit; MinRange and MaxRange widen
    ''' them by SolventCorrection.ExtrapolationRange.
    ''' </summary>
    Private _minRange As Double
    Private _maxRange As Double
    ''' <summary>
    ''' Replaced by a new object on every UpdateFit, so it always reflects the latest set of
    ''' included points.
    ''' </summary>
    Private _expression As Solrato.Math.Expression.SecondDegreePolynomial


    ''' <summary>
    ''' When fewer than four pairs are found, or the first fit rejects the data, the constructor
    ''' leaves _valid False and returns early, with later fields unset. Callers must check Valid
    ''' before drawing, displaying or fitting with the item.
    ''' </summary>
    Friend Sub New(ByVal commonCycleCollection As CommonCycleItem, ByVal referenceCurve As CurveItem, ByVal referenceSubtractedCurve As CurveItem, ByVal includedMarkerStyle As psMarkerStyle, ByVal excludedMarkerStyle As psMarkerStyle)
        Dim solventPointIndex As Integer
        Dim referenceRP As ReportPointItem
        Dim referenceSubtractedRP As ReportPointItem

        '----------------------------------------------------------------------------------------
        '  Initializations of fields 
        '----------------------------------------------------------------------------------------
        Dim xValueList As New ArrayList
        Dim yValueList As New ArrayList
        _included = True
        _commonCycleCollection = commonCycleCollection
        _curveName = referenceSubtractedCurve.Name
        ' The id is taken before any validation, so items that turn out invalid still use up a
        ' counter value.
        _id = _curveCount
        _curveCount = _curveCount + 1

        '----------------------------------------------------------------------------------------
        '  Check that the reference curves includes (and the reference_subtracted) report points
        '  solvent_1 ... solvent_n. If any of them is missing the curve should not be included.
        '----------------------------------------------------------------------------------------
        solventPointIndex = 1
        xValueList.Clear()
        yValueList.Clear()

        ' Reading stops at the first index missing from either curve, so a gap ends the sequence:
        ' with solvent_1..3 and solvent_5 present, only three pairs are read and the curve is
        ' invalid.
        Do
            referenceRP = referenceCurve.ReportPoints.Item(_SOLVENT_REPORT_POINT_NAME & CStr(solventPointIndex))
            referenceSubtractedRP = referenceSubtractedCurve.ReportPoints.Item(_SOLVENT_REPORT_POINT_NAME & CStr(solventPointIndex))
            If referenceRP Is Nothing Or referenceSubtractedRP Is Nothing Then
                Exit Do
            End If
            xValueList.Add(referenceRP.RelativeResponse)
            yValueList.Add(referenceSubtractedRP.RelativeResponse)
            solventPointIndex = solventPointIndex + 1
        Loop

        'If we haven't reached the required number of points we must not continue.
        If xValueList.Count < _MIN_NUMBER_OF_POINTS Then
            _valid = False
            Exit Sub
        End If


        'initialize x and y values
        xValueList.TrimToSize()
        yValueList.TrimToSize()
        ' These arrays are the fixed source data; including or excluding points later never
        ' changes them, only the flags.
        _xValues = CType(xValueList.ToArray(GetType(Double)), Double())
        _yValues = CType(yValueList.ToArray(GetType(Double)), Double())


        '----------------------------------------------------------------------------------------
        ' Create point items
        '----------------------------------------------------------------------------------------
        _includedMarkerStyle = includedMarkerStyle
        _excludedMarkerStyle = excludedMarkerStyle
        ReDim _points(_xValues.Length - 1)

        Dim pointItem As bcPointItem
        For solventPointIndex = 0 To _points.Length - 1
            pointItem = New bcPointItemClass
            ' _included is always True here, so every point starts with the filled marker style.
            pointItem.Data.Style.MarkerStyle = IIf(_included, _includedMarkerStyle, _excludedMarkerStyle)
            pointItem.Data.Style.Size = 20
            ' Packs the cycle color into the RGB integer form and converts it to UInt32 for the
            ' chart's point style.
            pointItem.Data.Style.Color = Convert.ToUInt32(RGB(_commonCycleCollection.Color.R, _commonCycleCollection.Color.G, _commonCycleCollection.Color.B))
            pointItem.x = _xValues(solventPointIndex)
            pointItem.y = _yValues(solventPointIndex)
            ' ItemData holds the 0-based point index and Tag the curve id, so a point picked on
            ' the chart identifies both the curve and the point.
            pointItem.ItemData = solventPointIndex
            pointItem.Tag = _id
            _points(solventPointIndex) = pointItem
        Next

        ' set all points to be included
        ReDim _pointsIncluded(_points.Length - 1)
        For solventPointIndex = 0 To _pointsIncluded.Length - 1
            _pointsIncluded(solventPointIndex) = True
        Next

        ' First fit over all points. Only a BadInData math exception is turned into an invalid
        ' item; any other math exception propagates out of the constructor.
        If Not Me.UpdateFit Then
            _valid = False
            Exit Sub
        End If

        _valid = True
    End Sub


    Friend ReadOnly Property Valid() As Boolean
        Get
            Return _valid
        End Get
    End Property

    Friend ReadOnly Property Included() As Boolean
        Get
            Return _included
        End Get
    End Property


    ''' <summary>
    ''' Refuses when at most one curve with this name is included across the cycles, so at least one
    ''' such curve always stays included. It does not look at this item's own current state.
    ''' </summary>
    Friend Function TryExclude() As Boolean
        If _commonCycleCollection.TotalNumberOfIncludedCurves(_curveName) <= 1 Then
            Return False
        Else
            _included = False
            Return True
        End If
    End Function


    Friend Sub Include()
        _included = True
    End Sub


    Friend ReadOnly Property Id() As Integer
        Get
            Return _id
        End Get
    End Property


    ''' <summary>
    ''' True only when more than four points are included, so one exclusion still leaves at least
    ''' four; 5 included gives True, 4 gives False.
    ''' </summary>
    Friend ReadOnly Property OneMoreCanBeExcluded() As Boolean
        Get
            Dim includedCount As Integer
            includedCount = 0
            For Each value As Boolean In _pointsIncluded
                If value Then includedCount = includedCount + 1
            Next
            If includedCount > _MIN_NUMBER_OF_POINTS Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property


    Friend ReadOnly Property CurveName() As String
        Get
            Return _curveName
        End Get
    End Property


    Friend ReadOnly Property ReferenceCurveName() As String
        Get
            Return _commonCycleCollection.ReferenceCurve.Name
        End Get
    End Property


    Friend ReadOnly Property CycleName() As String
        Get
            Return _commonCycleCollection.CycleName
        End Get
    End Property


    Friend ReadOnly Property FileIndex() As Integer
        Get
            Return _commonCycleCollection.FileIndex
        End Get
    End Property


    Friend ReadOnly Property CycleNumber() As Integer
        Get
            Return _commonCycleCollection.CycleNumber
        End Get
    End Property


    ''' <summary>
    ''' Lower bound widened by the extrapolation range; _minRange 0.2 with ExtrapolationRange 0.05
    ''' gives 0.15.
    ''' </summary>
    Friend ReadOnly Property MinRange() As Double
        Get
            Return _minRange - SolventCorrection.ExtrapolationRange
        End Get
    End Property


    Friend ReadOnly Property MinRangeWithoutExtrapolation() As Double
        Get
            Return _minRange
        End Get
    End Property


    Friend ReadOnly Property MaxRange() As Double
        Get
            Return _maxRange + SolventCorrection.ExtrapolationRange
        End Get
    End Property


    Friend ReadOnly Property MaxRangeWithoutExtrapolation() As Double
        Get
            Return _maxRange
        End Get
    End Property


    Friend Function ToolTip() As String
        Dim tip As String

        tip = ""
        ' The file index is only shown when several files are loaded, since it carries no
        ' information otherwise.
        If SolventCorrection.MultipleFiles Then
            tip = tip & "File: " & CStr(FileIndex) & "  "
        End If
        tip = tip & "Cycle: " & CStr(CycleNumber) & "  Curve: " & _curveName

        Return tip
    End Function


    ''' <summary>
    ''' pointID is the 0-based ItemData; 2 gives "solvent_3  Cycle: ...".
    ''' </summary>
    Friend Function PointToolTip(ByVal pointID As Integer) As String
        Return (_SOLVENT_REPORT_POINT_NAME & CStr(pointID + 1) & "  " & Me.ToolTip)
    End Function


    ''' <summary>
    ''' Fills one grid row and reads _expression, so it needs a valid, fitted item. The Y0 column
    ''' shows the polynomial's "c" parameter.
    ''' </summary>
    Friend Sub DisplayInGrid(ByVal grid As GridControl, ByVal rowIndex As Integer)
        With grid

            'set tag to this item so it can be found again from the grid.
            .Item(rowIndex, COL_CURVE_TAG).Tag = Me

            If _included Then
                .Item(rowIndex, COL_CHECK).CellValue = GRID_CHECKED
            Else
                .Item(rowIndex, COL_CHECK).CellValue = GRID_NOT_CHECKED
            End If
            .Item(rowIndex, COL_FILE).CellValue = _commonCycleCollection.FileIndex
            .Item(rowIndex, COL_CYCLE).CellValue = _commonCycleCollection.CycleNumber
            .Item(rowIndex, COL_CURVE).Text = _curveName
            .Item(rowIndex, COL_CHI2).CellValue = _expression.Chi2
            .Item(rowIndex, COL_Y0).CellValue = _expression.GetParameter("c").Value
        End With
    End Sub


    ''' <summary>
    ''' errorMessage is only assigned when the exclusion is refused. On success the point is
    ''' flagged, its marker switched and the curve refitted, and the refit result is not returned.
    ''' </summary>
    Friend Function TryExcludePoint(ByVal index As Integer, ByRef errorMessage As String) As Boolean
        If Not Me.OneMoreCanBeExcluded Then

            errorMessage = "Not possible to exclude this point - a solvent correction curve must have at least four included points."
            Return False

        Else
            'Exclude the point
            Call SetPointStatus(index, False)

            'Refit the curve
            Call UpdateFit()

            Return True

        End If
    End Function


    Friend Sub IncludePoint(ByVal index As Integer)
        Call SetPointStatus(index, True)

        Call UpdateFit()
    End Sub


    ''' <summary>
    ''' The solid curve spans only the x range of included points. Extrapolation segments are drawn
    ''' separately with visibility 2 and hidden from the legend. Every curve handle is recorded in
    ''' chartCurveMapping against _id; Hashtable.Add throws if a handle is already a key.
    ''' </summary>
    Friend Sub DrawCurve(ByVal chart As AxBchart, ByVal chartCurveMapping As Hashtable)
        Dim status As Integer
        Dim point As bcPointItem
        Dim cycIndex As Integer
        Dim curveHandle As Integer

        Dim name As String = Me.ToolTip
        Dim visible As Integer
        If _included Then
            visible = 0 'True
        Else
            visible = 3 'Only in Curvemanager
        End If

        'Draw the curve
        curveHandle = cCrvExprCreate(chart.lChart, name, _expression.BChart5Expression, Me.MinRangeWithoutExtrapolation, Me.MaxRangeWithoutExtrapolation, visible, _LINE_WIDTH, _commonCycleCollection.IntegerColor)
        chartCurveMapping.Add(curveHandle, _id)

        'Draw the extrapolations
        If SolventCorrection.ExtrapolationRange > 0 Then
            curveHandle = cCrvExprCreate(chart.lChart, name, _expression.BChart5Expression, Me.MinRange, Me.MinRangeWithoutExtrapolation, 2, _LINE_WIDTH, _commonCycleCollection.IntegerColor)
            cycIndex = cCrvShowInLegend(chart.lChart, curveHandle, 0)
            chartCurveMapping.Add(curveHandle, _id)
            curveHandle = cCrvExprCreate(chart.lChart, name, _expression.BChart5Expression, Me.MaxRangeWithoutExtrapolation, Me.MaxRange, 2, _LINE_WIDTH, _commonCycleCollection.IntegerColor)
            cycIndex = cCrvShowInLegend(chart.lChart, curveHandle, 0)
            chartCurveMapping.Add(curveHandle, _id)
        End If

        'Draw the points
        For Each point In _points

            status = cPointAdd(chart.lChart, point)

            ' The retry copies style, coordinates, ItemData and Tag, so the new chart point still
            ' maps back to this curve and point index.
            If status = -62 Then
                'This is not a problem.
                'Create a new point and identify it as a "solvent", maybe it is not a unique point.
                Dim newPoint As bcPointItem = New bcPointItemClass

                newPoint.Data.Style.MarkerStyle = point.Data.Style.MarkerStyle
                newPoint.Data.Style.Size = point.Data.Style.Size
                newPoint.Data.Style.Color = point.Data.Style.Color
                newPoint.x = point.x
                newPoint.y = point.y
                newPoint.ItemData = point.ItemData
                newPoint.Tag = point.Tag
                status = cPointAdd(chart.lChart, newPoint)
            End If
            If status < 0 Then
                'This should never occur, I think...
                MsgBox("SolventCorrectionCurve:DrawCurve" & " Failed to add point")
            End If
        Next
    End Sub


    ''' <summary>
    ''' Compacts the included points into new arrays and refits, then recomputes the x range from
    ''' the included points. Flags T,F,T,T,T over x 1..5 fit on x 1,3,4,5, and the range is 1..5;
    ''' excluding the first point instead would give 2..5.
    ''' </summary>
    Friend Function UpdateFit() As Boolean
        Dim includedXValues As Double()
        Dim includedYValues As Double()
        Dim i, l As Integer

        ReDim includedXValues(_pointsIncluded.Length - 1)
        ReDim includedYValues(_pointsIncluded.Length - 1)
        ' l counts the included points copied so far and ends as their total.
        l = 0 'set counter for the new array
        For i = 0 To _pointsIncluded.Length - 1
            'Collect the included points in a new array in order to draw the new curve
            If _pointsIncluded(i) Then
                includedXValues(l) = _xValues(i)
                includedYValues(l) = _yValues(i)
                l = l + 1
            End If
        Next i

        'Now make sure that the new arrays have the correct length
        ReDim Preserve includedXValues(l - 1)
        ReDim Preserve includedYValues(l - 1)

        ' The expression is replaced before fitting, so after a BadInData return it holds the
        ' unfitted object while _minRange and _maxRange keep their previous values.
        _expression = New Math.Expression.SecondDegreePolynomial

        Try
            _expression.Fit(includedXValues, includedYValues)
        Catch e As Math.SolratoMathException
            If e.Type = SolratoMathExceptionType.BadInData Then
                Return False
            Else
                'Temporary workaround - We need to communicate "bad" solvent
                'correction expressions to the user by a message.
                Throw
            End If
        End Try

        'Also make sure that the minRange and maxRange variables are up to date
        _minRange = Double.MaxValue
        _maxRange = Double.MinValue
        For i = 0 To _xValues.Length - 1
            If Me.IsPointIncluded(i) Then
                If _xValues(i) < _minRange Then _minRange = _xValues(i)
                If _xValues(i) > _maxRange Then _maxRange = _xValues(i)
            End If
        Next i
        Return True
    End Function


    ''' <summary>
    ''' The marker and the flag must change together, since the chart shows the marker while
    ''' UpdateFit reads only the flag. Callers must refit afterwards for the change to affect the
    ''' curve.
    ''' </summary>
    Friend Sub SetPointStatus(ByVal pointIndex As Integer, ByVal include As Boolean)
        'Update the point item markerstyle.
        _points(pointIndex).Data.Style.MarkerStyle = IIf(include, _includedMarkerStyle, _excludedMarkerStyle)

        'We must also keep a copy of the status in the datastructure..
        _pointsIncluded(pointIndex) = include
    End Sub


    ''' <summary>
    ''' Evaluates the fitted expression at each relative response, including values outside the
    ''' fitted range, and narrows the results to Single. correctionFactors is reallocated, so the
    ''' caller's array is replaced rather than filled.
    ''' </summary>
    Friend Sub CalculateCorrectionFactors(ByVal relativeResponses As Single(), ByRef correctionFactors As Single())
        Dim numberOfDataPoints As Integer
        Dim xValues As Double()
        Dim temporaryCorrectionFactors As Double()
        Dim i As Integer

        numberOfDataPoints = relativeResponses.Length

        'Convert the data to input for the expression evaluation
        ReDim xValues(relativeResponses.Length - 1)
        For i = 0 To relativeResponses.Length - 1
            xValues(i) = relativeResponses(i)
        Next i

        'Calculate the correction factors
        temporaryCorrectionFactors = CurveMathUtil.CurveCalculateExpression(_expression.Expression, _expression.ParameterDescription, xValues)

        'Convert to output correction factors, quite unfortunate that we need
        'to do this.
        ReDim correctionFactors(temporaryCorrectionFactors.Length - 1)
        For i = 0 To correctionFactors.Length - 1
            correctionFactors(i) = temporaryCorrectionFactors(i)
        Next i
    End Sub


    ''' <summary>
    ''' In error exclusive cases, special operations are needed.
    ''' </summary>
    ''' <returns>The number of outstanding points.</returns>
    Friend Function MarkPointsOutsideCurve(ByVal referenceCurveValues As Single(), ByVal correctedCurveValues As Single()) As Integer
        Dim numberOfOutstandingPoints As Integer

        numberOfOutstandingPoints = 0
        For i As Integer = 0 To referenceCurveValues.Length - 1
            If referenceCurveValues(i) < Me.MinRange Or referenceCurveValues(i) > Me.MaxRange Then
                correctedCurveValues(i) = Single.MaxValue
                numberOfOutstandingPoints = numberOfOutstandingPoints + 1
            End If
        Next i

        Return numberOfOutstandingPoints
    End Function


    Friend Function IsPointIncluded(ByVal pointIndex As Integer) As Boolean
        Return _pointsIncluded(pointIndex)
    End Function


    ''' <summary>
    ''' Writes the curve-level flag, then one node per point named Included0, Included1 and so on,
    ''' using 0-based point indexes.
    ''' </summary>
    Friend Function SaveAsXML() As XmlSection
        Dim xmlSection As XmlSection
        xmlSection = New XmlSection("<Curve></Curve>")
        xmlSection.AddAttribute("CurveName", _curveName)
        xmlSection.AddChildNode("Included", _included)
        For i As Integer = 0 To _pointsIncluded.Length - 1
            xmlSection.AddChildNode("Included" & CStr(i), _pointsIncluded(i))
        Next i
        Return xmlSection
    End Function


    ''' <summary>
    ''' Reads IncludedN nodes from N = 0 until the first missing one, applies each through
    ''' SetPointStatus and then refits once. The section must not hold more such nodes than this
    ''' item has points. The curve name is not read back.
    ''' </summary>
    Friend Sub LoadFromXML(ByVal section As XmlSection)
        Dim value As Boolean
        _included = section.GetBoolean("Included")
        Dim i As Integer = 0
        Do
            If section.GetNode("Included" & CStr(i)) Is Nothing Then Exit Do
            value = section.GetBoolean("Included" & CStr(i))
            SetPointStatus(i, value)
            i = i + 1
        Loop
        UpdateFit()
    End Sub


    ''' <summary>
    ''' Orders by file index and then by cycle number, so two curves from the same cycle compare
    ''' equal. obj must be a SolventCorrectionCurveItem, otherwise CType throws
    ''' InvalidCastException.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim otherItem As SolventCorrectionCurveItem = CType(obj, SolventCorrectionCurveItem)
        If Me.FileIndex <> otherItem.FileIndex Then
            Return Me.FileIndex.CompareTo(otherItem.FileIndex)
        Else
            Return Me.CycleNumber.CompareTo(otherItem.CycleNumber)
        End If
    End Function

End Class
