' Holds an editable copy of a curve that belongs to one cycle, and draws that copy in a chart. The
' constructor copies the template's name, cycle and point arrays into a newly created BDataCurve.
' It also clones the template's report points and keywords. XCut, Transform and Subtract each read
' the point arrays, pass them through CurveMathUtil and write the result back; XCut then
' recalculates report points. Injections, cycle events and cycle numbers are not copied and are
' read through the shared CycleItem. DisplayInChart stores the chart's curve id, which stays -1
' until that method is first called.
Imports System
Imports System.Drawing
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Math

''' <summary>
''' Summary description for SensorgramCurve.
''' </summary>
Friend Class SensorgramCurveItem
   Inherits CurveItemBase
   Friend Sub New(ByVal templateCurve As CurveItem)
      MyBase.New(templateCurve.Window)

      Dim x As Single()
      Dim y As Single()

      _name = templateCurve.Name
      ' The original name is fixed here, while Name can be changed later through its setter.
      _originalName = templateCurve.Name
      _cycle = templateCurve.Cycle

      ' BDataCurve should be only one instance per curve. cloned BDataCurves cause memory leaks because second instance was only disposed once, first instance never disposed
      If MyBase._bDataCurve IsNot Nothing Then
         ' compare with CurveItem for correct disposable 
         MyBase._bDataCurve.Dispose()
         MyBase._bDataCurve = Nothing
      End If
      ' Points are held in a new BDataCurve created for this item, so edits made here go to this
      ' item's curve rather than to the template's.
      MyBase._bDataCurve = New BDataCurve(BDataCurveType.Sensorgram, BDataCurveClass.Float, BDataCurveDataType.X100)
      templateCurve.GetArrays(x, y)
      MyBase._bDataCurve.SetArrays(x, y)
      ' Clone is given this item, so the copied collections are created against the new curve
      ' rather than the template.
      _reportPoints = templateCurve.ReportPoints.Clone(Me)
      _keywords = templateCurve.KeyWords.Clone(Me)
   End Sub

   Friend ReadOnly Property Cycle() As CycleItem
      Get
         Return _cycle
      End Get
   End Property

   Friend ReadOnly Property Key() As String
      Get
         ' Key has the form "file-cycle"; for example, file 3 and cycle 12 give "3-12".
         ' SensorgramCurveListItem parses cycle names in this same format.
         Return _cycle.FileNumber.ToString() & "-" & _cycle.CycleNumber.ToString()
      End Get
   End Property

   Friend ReadOnly Property Keywords() As KeywordItemCollection
      Get
         Return _keywords
      End Get
   End Property

   Friend ReadOnly Property Reportpoints() As ReportPointItemCollection
      Get
         Return _reportPoints
      End Get
   End Property

   Friend ReadOnly Property Injections() As InjectionItemCollection
      Get
         Return _cycle.Injections
      End Get
   End Property

   Friend ReadOnly Property FileNumber() As Integer
      Get
         Return _cycle.FileNumber
      End Get
   End Property

   Friend ReadOnly Property CycleNumber() As Integer
      Get
         Return _cycle.CycleNumber
      End Get
   End Property

   Friend Property Name() As String
      Get
         Return _name
      End Get
      Set(ByVal Value As String)
         _name = Value
      End Set
   End Property

   Friend ReadOnly Property OriginalName() As String
      Get
         Return _originalName
      End Get
   End Property

   Friend Property Color() As Color
      Get
         Return _color
      End Get
      Set(ByVal value As Color)
         _color = value
      End Set
   End Property

   Friend ReadOnly Property IntegerColor() As Integer
      Get
         ' RGB packs the channels as R + G*256 + B*65536 and drops alpha; for example, pure red
         ' (255,0,0) gives 255.
         Return RGB(_color.R, _color.G, _color.B)
      End Get
   End Property

   Friend ReadOnly Property CycleASP() As CycleASP
      Get
         Return _cycle.CycleASP
      End Get
   End Property

   Friend ReadOnly Property CycleEvents() As CycleEventItemCollection
      Get
         Return _cycle.CycleEvents
      End Get
   End Property

   ''' <summary>
   ''' Does nothing on an empty curve, and any change is followed by a report point recalculation.
   ''' </summary>
   Friend Shadows Sub XCut(ByVal fromX As Double, ByVal toX As Double)
      Dim minX As Double
      Dim maxX As Double
      Dim minY As Double
      Dim maxY As Double
      Dim invertXCut As Boolean

      Dim xArray As Single()
      Dim yArray As Single()

      If _bDataCurve.NumberOfPoints <> 0 Then
         ' Get range of this curve
         _bDataCurve.GetMinMax(minX, maxX, minY, maxY)
         ' Clear the curve if its range is sub set of the XCut range
         If minX > fromX And maxX < toX Then
            _bDataCurve.Clear()
            CalculateReportPoints()
            Return
         End If

         ' The flag is set only when the curve spans the whole range on both sides. For range
         ' 100–200, a curve over 0–500 gives True, while a curve over 150–500 gives False.
         If (minX > fromX Or maxX < toX) Then
            invertXCut = False
         Else ' Invert the XCut range 
            invertXCut = True
         End If

         _bDataCurve.GetArrays(False, xArray, yArray)
         Try
            CurveMathUtil.ZapXRange(xArray, yArray, invertXCut, fromX, toX)
            _bDataCurve.SetArrays(xArray, yArray)
         Catch ex As SolratoMathException
            If ex.Type = SolratoMathExceptionType.NoPointsLeftInCurve Then
               _bDataCurve.Clear()
            Else
               Throw
            End If
         End Try
         CalculateReportPoints()
      End If
   End Sub

   Friend Shadows Sub Transform(ByVal xOffset As Double, ByVal yOffset As Double)
      MyBase.Transform(xOffset, yOffset)
   End Sub

   ''' <summary>
   ''' The y values are rewritten with the expression first. The call to Transform(xOffset, 0.0)
   ''' then resolves to the Double overload, which shifts x only.
   ''' </summary>
   Friend Shadows Sub Transform(ByVal xOffset As Double, ByVal yExpression As String)
      Dim xArray As Single()
      Dim yArray As Single()

      _bDataCurve.GetArrays(False, xArray, yArray)

      CurveMathUtil.CurveTransform(xArray, yArray, yExpression)
      _bDataCurve.SetArrays(xArray, yArray)

      Transform(xOffset, 0.0)
   End Sub

   Friend Shadows Sub GetPointFromX(ByVal fromX As Double, ByRef x As Double, ByRef y As Double)
      _bDataCurve.GetPointFromX(fromX, x, y)
   End Sub

   Friend Shadows Sub InterpolateY(ByVal fromX As Double, ByRef interpolatedY As Double)
      _bDataCurve.InterpolateY(fromX, interpolatedY)
   End Sub

   Friend ReadOnly Property XUnit() As String
      Get
         Return _bDataCurve.XUnit
      End Get
   End Property

   Friend ReadOnly Property YUnit() As String
      Get
         Return _bDataCurve.YUnit
      End Get
   End Property

   Friend ReadOnly Property SensorgramCurveId() As Integer
      Get
         Return _sensorgramCurveId
      End Get
   End Property

   Friend Shadows Sub Subtract(ByVal curve As SensorgramCurveItem)
      Dim subX As Handle = Nothing
      Dim subY As Handle = Nothing
      Dim subY2 As Handle = Nothing
      Dim xArray As Single()
      Dim yArray As Single()
      Dim yArray2 As Single()

      ' Both curves are interpolated onto a shared x axis where they overlap, and the results come
      ' back as native handles.
      _bDataCurve.GetOverlappingInterpolatedArrays(curve._bDataCurve, subX, subY, subY2)
      Try
         xArray = subX.ToSingleArray
         yArray = subY.ToSingleArray
         yArray2 = subY2.ToSingleArray
      Finally
         subX.Free()
         subY.Free()
         subY2.Free()
      End Try

      ' Computes this curve's y minus the other curve's y at each shared x. This curve's points
      ' are then replaced by that result on the returned x values.
      CurveMathUtil.CurveMath(xArray, yArray, yArray2, "Y-Y_Crv2")
      _bDataCurve.SetArrays(xArray, yArray)
   End Sub

   ''' <summary>
   ''' Points of included cycles are drawn with pen style 6 and those of excluded cycles with style
   ''' 2. These are the Win32 GDI values for inside-frame and dotted pens.
   ''' </summary>
   Friend Shadows Function DisplayInChart(ByVal chart As AxBchartLib.AxBchart, ByVal displayReportPointMarkers As Boolean, ByVal displayMarkersAndIds As Boolean) As Integer
      If _cycle.IsIncluded Then
         Me._sensorgramCurveId = MyBase.DisplayInChart(chart.lChart, Name, False, IntegerColor, CShort(0), False, PS_INSIDEFRAME, displayReportPointMarkers, displayMarkersAndIds)
      Else
         Me._sensorgramCurveId = MyBase.DisplayInChart(chart.lChart, Name, False, IntegerColor, CShort(0), False, PS_DOT, displayReportPointMarkers, displayMarkersAndIds)

      End If
      Return _sensorgramCurveId
   End Function

   Private _name As String
   Private _originalName As String
   Private _color As Color
   Private _cycle As CycleItem
   ''' <summary>
   ''' The value -1 means the curve has not been displayed in a chart yet.
   ''' </summary>
   Private _sensorgramCurveId As Integer = -1
   Private Const PS_DOT As Integer = 2
   Private Const PS_INSIDEFRAME As Integer = 6
End Class
