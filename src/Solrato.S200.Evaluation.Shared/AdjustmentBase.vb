' AdjustmentBase gathers, for one report point and one adjustment type, a CurveAdjustmentBase per
' curve name, each holding the points to be adjusted. Initialize fills it in one of two ways: from
' a DataReader selection, or by copying another instance's adjusted points. Either way it first
' builds a table of the highest cycle number in each file, then loads the points, whose X position
' comes from that table, and then calls InitalizeSpecific for subclasses. Each Initialize starts a
' fresh ErrorMessage and adds failure text to it. FileCurveKey and FileCycleKey are immutable keys
' whose equality and hash come from one composed string.
Imports System.Collections.Generic
Imports System.Text
Imports Solrato.Data.EvaluationDataManagement
Imports System.Globalization

Imports SharedApp = Solrato.S200.Evaluation.[Shared]
Imports Solrato.XmlManagement

#Region "AdjustmentBase"
Public Class AdjustmentBase
  ''' <summary>
  ''' Parent object; LoadAdjustmentData uses its ReportpointName to pick the report point and
  ''' GetResponseValue uses its ResponseType to pick the Y value.
  ''' </summary>
  Private _reportPointAdjustment As ReportPointAdjustment
  Private _adjustmentType As AdjustmentType
  ''' <summary>
  ''' Keyed by curve name; cleared and rebuilt by each LoadAdjustmentData call.
  ''' </summary>
  Private _curveAdjustments As Dictionary(Of String, CurveAdjustmentBase)
  ''' <summary>
  ''' Maps file number to the highest cycle number found in that file, with a key for every number
  ''' from 1 to the largest file number; it is Nothing until an UpdateFileCycleTable overload runs.
  ''' </summary>
  Private _FileCyclesTable As Dictionary(Of Integer, Integer)
  Private _isActive As Boolean
  Private _name As String

  Private Const _IS_ACTIVE_NODE As String = "isActive"
  ''' <summary>
  ''' Prefix only; Name is appended to it when no data is found.
  ''' </summary>
  Private Const _NO_DATA_AVAILABLE As String = "No data is available for adjustment in "

  Private _ErrorMessage As StringBuilder

#Region "constructor"
  'creates a new instance of an adjustments
  Public Sub New(ByVal reportPointAdjustment As ReportPointAdjustment, ByVal adjustmentType As AdjustmentType)
    _reportPointAdjustment = reportPointAdjustment
    _adjustmentType = adjustmentType
    _curveAdjustments = New Dictionary(Of String, CurveAdjustmentBase)
    ErrorMessage = New StringBuilder
  End Sub
#End Region

#Region "public properties"
  'parent
  Friend ReadOnly Property ReportPointAdjustment() As ReportPointAdjustment
    Get
      Return _reportPointAdjustment
    End Get
  End Property
  'is the adjustment activated
  Public Property IsActive() As Boolean
    Get
      Return _isActive
    End Get
    Set(ByVal Value As Boolean)
      _isActive = Value
    End Set
  End Property

  'has points that are valid and active adjusted
  Public ReadOnly Property HasValidAdjustment() As Boolean
    Get
      ' False when the dictionary is empty or when no curve adjustment reports IsValid.
      Return (From adj As CurveAdjustmentBase In CurveAdjustments.Values Where adj.IsValid Select adj).Count > 0
    End Get
  End Property

  'type of adjustment
  Public ReadOnly Property AdjustmentType() As AdjustmentType
    Get
      Return _adjustmentType
    End Get
  End Property
  'collection of curve adjustments
  Friend ReadOnly Property CurveAdjustments() As Dictionary(Of String, CurveAdjustmentBase)
    Get
      Return _curveAdjustments
    End Get
  End Property

  'indexer - curve adjustment by curve name
  Default Public ReadOnly Property CurveAdjustment(ByVal curveName As String) As CurveAdjustmentBase
    Get
      ' The Dictionary indexer throws KeyNotFoundException for a curve name that was never loaded.
      Return _curveAdjustments(curveName)
    End Get
  End Property

  Public Property ErrorMessage() As StringBuilder
    Get
      Return _ErrorMessage
    End Get
    Set(ByVal Value As StringBuilder)
      _ErrorMessage = Value
    End Set
  End Property

  'name of adjustment as set in application resp. class
  Public Property Name() As String
    Get
      Return _name
    End Get
    Set(ByVal Value As String)
      _name = Value
    End Set
  End Property

  'file cycle table (number of cycles inside file)
  Friend ReadOnly Property FileCyclesTable() As Dictionary(Of Integer, Integer)
    Get
      Return _FileCyclesTable
    End Get
  End Property

#End Region

#Region "initialization"
  ''' <summary>
  ''' The cycle table must be built before loading, because GetXposition reads it for every point.
  ''' On failure the object is deactivated, nothing is loaded, and the curve adjustments from any
  ''' earlier load stay in place.
  ''' </summary>
  Friend Sub Initialize(ByVal dataReader As DataReader, ByVal dataSelection As DataSelection, ByVal cycleIsIncludedInfoProvider As ICycleIsIncluded)
    ErrorMessage = New StringBuilder
    If UpdateFileCycleTable(dataReader, dataSelection) Then
      LoadAdjustmentData(dataReader, dataSelection, cycleIsIncludedInfoProvider)
      InitalizeSpecific()
    Else
      IsActive = False
    End If
  End Sub

  ''' <summary>
  ''' Copy variant: it rebuilds the table and the points from another adjustment's adjusted points
  ''' instead of reading the data source.
  ''' </summary>
  Friend Sub Initialize(ByVal adjustmentBase As AdjustmentBase)
    ErrorMessage = New StringBuilder
    If UpdateFileCycleTable(adjustmentBase.CurveAdjustments) Then
      LoadAdjustmentData(adjustmentBase.CurveAdjustments)
      InitalizeSpecific()
    Else
      IsActive = False
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Curves that share a name add their points to one CurveAdjustmentBase, so a curve measured in
  ''' several cycles becomes one series with one point per cycle. The concrete subclass is chosen by
  ''' AdjustmentType.
  ''' </summary>
  Private Sub LoadAdjustmentData(ByVal dataReader As DataReader, ByVal dataSelection As DataSelection, ByVal cycleIsIncludedInfoProvider As ICycleIsIncluded)
    Dim adjustment As CurveAdjustmentBase = Nothing
    _curveAdjustments.Clear()
    For Each curve As CurveItem In dataReader.GetCurves(dataSelection)
      If _curveAdjustments.ContainsKey(curve.Name) Then
        adjustment = _curveAdjustments(curve.Name)
      Else

        Select Case AdjustmentType
          Case SharedApp.AdjustmentType.MWAdjustment
            adjustment = New MWCurveAdjustment(Me, curve.Name)
          Case SharedApp.AdjustmentType.CaptureAdjustment
            adjustment = New CaptureCurveAdjustment(Me, curve.Name)
          Case SharedApp.AdjustmentType.BlankSubtraction
            adjustment = New BlankSubtractionCurveAdjustment(Me, curve.Name)
          Case SharedApp.AdjustmentType.AFCAdjustment
            adjustment = New AFCCurveAdjustment(Me, curve.Name)
          Case SharedApp.AdjustmentType.MedianFiltering
            adjustment = New MedianFilteringCurveAdjustment(Me, curve.Name)
        End Select
        _curveAdjustments.Add(curve.Name, adjustment)
      End If

      'add reportpoint
      Dim reportPoint As ReportPointItem = curve.ReportPoints(_reportPointAdjustment.ReportpointName)

      'Support Accessing Curve Items after Cycle Deletion
      If reportPoint IsNot Nothing Then
        Dim adjustmentPoint As New PointItem(cycleIsIncludedInfoProvider, reportPoint)
        adjustmentPoint.YValue = GetResponseValue(reportPoint)
        ' The X value is a running cycle index across files, so points from later files plot after
        ' every cycle of the earlier ones.
        adjustmentPoint.XValue = GetXposition(curve.Cycle.FileNumber, curve.Cycle.CycleNumber)
        adjustmentPoint.ToolTip = dataReader.GetTooltipText(adjustmentPoint.FileNumber, adjustmentPoint.CycleNumber, adjustmentPoint.CurveName)
        ' Equals is needed here because the = operator is always false for NaN, while
        ' Double.Equals treats NaN as equal to NaN. NaN marks a report point with no usable
        ' response, and such points are dropped.
        If Not adjustmentPoint.YValue.Equals(Double.NaN) Then 'XYValue cannot be null so we check for double.nan to filter these data
          'if ASP system and AFC or median filtering adjustment then mark this pointitem as invalid
          If adjustmentPoint.ReportPoint.Curve.Cycle.CycleASP = CycleASP.ASP200Cycle AndAlso (AdjustmentType = SharedApp.AdjustmentType.AFCAdjustment Or AdjustmentType = SharedApp.AdjustmentType.MedianFiltering) Then
            adjustmentPoint.IsValid = False
          End If
          ' Points from ASP200 cycles under AFC or median filtering are still added, but flagged
          ' invalid, so they stay in the series.
          adjustment.PointItems.Add(adjustmentPoint)
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Points come from the source's PointItemsAdjusted through Clone, and the ASP200 invalid flag is
  ''' applied again for this object's AdjustmentType.
  ''' </summary>
  Private Sub LoadAdjustmentData(ByVal curveAdjustments As Dictionary(Of String, CurveAdjustmentBase))
    Dim adjustment As CurveAdjustmentBase = Nothing
    _curveAdjustments.Clear()
    For Each curve As CurveAdjustmentBase In curveAdjustments.Values

      Select Case AdjustmentType
        Case SharedApp.AdjustmentType.MWAdjustment
          adjustment = New MWCurveAdjustment(Me, curve.CurveName)
        Case SharedApp.AdjustmentType.CaptureAdjustment
          adjustment = New CaptureCurveAdjustment(Me, curve.CurveName)
        Case SharedApp.AdjustmentType.BlankSubtraction
          adjustment = New BlankSubtractionCurveAdjustment(Me, curve.CurveName)
        Case SharedApp.AdjustmentType.AFCAdjustment
          adjustment = New AFCCurveAdjustment(Me, curve.CurveName)
        Case SharedApp.AdjustmentType.MedianFiltering
          adjustment = New MedianFilteringCurveAdjustment(Me, curve.CurveName)
      End Select
      _curveAdjustments.Add(curve.CurveName, adjustment)
      For Each sourcePoint As PointItem In curve.PointItemsAdjusted
        Dim apt As PointItem = DirectCast(sourcePoint.Clone, PointItem)
        If apt.ReportPoint.Curve.Cycle.CycleASP = CycleASP.ASP200Cycle AndAlso (AdjustmentType = SharedApp.AdjustmentType.AFCAdjustment Or AdjustmentType = SharedApp.AdjustmentType.MedianFiltering) Then
          apt.IsValid = False
        End If
        adjustment.PointItems.Add(apt)
      Next
    Next
  End Sub

  ''' <summary>
  ''' Adds up the highest cycle numbers of all earlier files, then adds the cycle number. For
  ''' example, with table {1:10, 2:8}, file 3 cycle 4 gives 10 + 8 + 4 = 22, and file 1 cycle 5
  ''' gives 5. A file number missing from the table throws KeyNotFoundException.
  ''' </summary>
  Friend Function GetXposition(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As Integer
    Dim xPos As Integer
    For i As Integer = 1 To fileNumber - 1
      xPos = xPos + FileCyclesTable(i)
    Next
    Return xPos + cycleNumber
  End Function

  ' get the y value determined by result type
  Private Function GetResponseValue(ByVal reportPoint As ReportPointItem) As Double
    If Not reportPoint.IsValid Then
      Return Double.NaN
    End If
    Select Case _reportPointAdjustment.ResponseType
      Case ResponseType.AbsoluteResponse
        Return reportPoint.AbsoluteResponse
      Case ResponseType.RelativeResponse
        If reportPoint.IsRelativeResponseValid Then
          Return reportPoint.RelativeResponse
        End If
        Return Double.NaN
      Case ResponseType.Slope
        Return reportPoint.Slope
    End Select
  End Function

  'update cycle table
  Private Function UpdateFileCycleTable(ByVal dataReader As DataReader, ByVal dataSelection As DataSelection) As Boolean
    'check if there are points in datasel
    Try
      ' An empty selection is reported in ErrorMessage and returns False, so Initialize
      ' deactivates the adjustment.
      If dataReader.GetCurves(dataSelection).Count = 0 Then
        ErrorMessage.Append(_NO_DATA_AVAILABLE & Name)
        Return False
      End If
      _FileCyclesTable = New Dictionary(Of Integer, Integer)
      ' The loop covers every file number up to the largest present, including files that have no
      ' curves in the selection.
      For i As Integer = 1 To (From cu In dataReader.GetCurves(dataSelection) Select cu.Cycle.FileNumber).Max

        Try
          ' Max over an empty sequence throws InvalidOperationException, and the inner Catch
          ' records 0 for that file. For example, if only files 1 and 3 hold curves, the entry for
          ' 2 is 0 and GetXposition adds nothing for it.
          Dim b As Integer = (From cu In dataReader.GetCurves(dataSelection) Where cu.Cycle.FileNumber = i Select cu.Cycle.CycleNumber).Max

          _FileCyclesTable.Add(i, b)
        Catch
          _FileCyclesTable.Add(i, 0)
        End Try
      Next
      Return True
    Catch ex As Exception
      ' Any other exception, such as one thrown by GetCurves, is recorded here and makes
      ' Initialize deactivate the adjustment.
      ErrorMessage.Append(ex.Message)
      Return False
    End Try
  End Function

  Private Function UpdateFileCycleTable(ByVal curveAdjustments As Dictionary(Of String, CurveAdjustmentBase)) As Boolean

    ' Unlike the other overload, this one does not return here. With no points, the Max in the
    ' loop bound throws InvalidOperationException, and the outer Catch turns that into a False
    ' result.
    If (From c As CurveAdjustmentBase In curveAdjustments.Values From p As PointItem In c.PointItemsAdjusted Select c, p).Count = 0 Then
      ErrorMessage.Append(_NO_DATA_AVAILABLE & Name)
    End If

    _FileCyclesTable = New Dictionary(Of Integer, Integer)

    Try
      ' The upper bound counts only curve adjustments whose IsValid is true, while the per-file
      ' maximum below looks at all of them.
      For i As Integer = 1 To (From c As CurveAdjustmentBase In curveAdjustments.Values Where c.IsValid From p As PointItem In c.PointItemsAdjusted Select p.FileNumber).Max
        Try
          ' The cycle number is read through each point's Curve.Cycle, not taken from a stored X
          ' value.
          Dim b As Integer = (From c As CurveAdjustmentBase In curveAdjustments.Values From p As PointItem In c.PointItemsAdjusted Select c, p).Where(Function(a) a.p.FileNumber = i).Select(Function(a) a.p.Curve.Cycle.CycleNumber).Max
          _FileCyclesTable.Add(i, b)
        Catch
          _FileCyclesTable.Add(i, 0)
        End Try
      Next
      Return True
    Catch ex As Exception
      ErrorMessage.Append(ex.Message)
      Return False
    End Try
  End Function

  'get a readable description of settings derived class overrides
  Public Function GetSettingsInfo() As StringBuilder
    ' The base AddSettingsInfo adds nothing, so the result is empty unless a subclass overrides
    ' it.
    Dim settingsInfo As New StringBuilder
    AddSettingsInfo(settingsInfo)
    Return settingsInfo
  End Function

#Region "Methods - perform the adjustment; access by subclasses"
  ''' <summary>
  ''' Runs only after a successful table build and load, so overrides can rely on PointItems and
  ''' FileCyclesTable being filled.
  ''' </summary>
  Friend Overridable Sub InitalizeSpecific()

  End Sub

  'to be implemented by derived class if needed
  Public Overridable Function PerformAdjustment() As Boolean

  End Function

  'to be implemented by derived class - add setting description
  Friend Overridable Sub AddSettingsInfo(ByVal settingsInfo As System.Text.StringBuilder)

  End Sub

  'to be implemented in subclasses
  Public Overridable Function AffectsAdjustment(ByVal currentCycles As IEnumerable(Of CycleItem)) As Boolean

  End Function
#End Region

#Region "Serialization"
  ''' <summary>
  ''' Save and Open must use the same node name; overrides can persist further settings in the same
  ''' section.
  ''' </summary>
  Friend Overridable Sub Save(ByVal section As XmlManagement.XmlSection)
    section.AddChildNode(_IS_ACTIVE_NODE, _isActive)
  End Sub

  Friend Overridable Sub Open(ByVal section As XmlManagement.XmlSection)
    _isActive = section.GetBoolean(_IS_ACTIVE_NODE)
  End Sub
#End Region

End Class
#End Region

''' <summary>
''' The key text is "fileNumber, curveName", for example (3, "A") gives "3, A". Equality compares
''' this text, and the hash is computed once from it, so two keys built from the same values always
''' match.
''' </summary>
Public Class FileCurveKey
  Private Const _SEPARATOR As String = ", "
  Private ReadOnly _fileNumber As Integer
  Private ReadOnly _curveName As String
  Private ReadOnly _key As String
  Private ReadOnly _hashCode As Integer

  Public Sub New(ByVal fileNumber As Integer, ByVal curveName As String)
    _fileNumber = fileNumber
    _curveName = curveName
    ' The invariant culture keeps the text of the number the same whatever the thread culture is.
    _key = _fileNumber.ToString(CultureInfo.InvariantCulture) & _SEPARATOR & _curveName
    _hashCode = _key.GetHashCode
  End Sub

  Public ReadOnly Property Filenumber() As Integer
    Get
      Return _fileNumber
    End Get
  End Property

  Public ReadOnly Property CurveName() As String
    Get
      Return _curveName
    End Get
  End Property

  Public ReadOnly Property Key() As String
    Get
      Return _key
    End Get
  End Property

  ''' <summary>
  ''' Returns False for Nothing and for any other type, including a FileCycleKey whose text happens
  ''' to be the same.
  ''' </summary>
  Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
    Dim otherKey As FileCurveKey = TryCast(obj, FileCurveKey)
    If otherKey IsNot Nothing Then
      Return (otherKey._key.Equals(_key))
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' The cached value is consistent with Equals because both come from _key, which never changes
  ''' after construction.
  ''' </summary>
  Public Overrides Function GetHashCode() As Integer
    Return _hashCode
  End Function

  Public Overrides Function ToString() As String
    Return _key
  End Function
End Class

'key for properties per cycle, may be used for caching
Public Class FileCycleKey
  ''' <summary>
  ''' The key text is "fileNumber, cycleNumber", for example (2, 15) gives "2, 15". Both numbers use
  ''' the invariant culture, and equality and hash follow the same pattern as FileCurveKey.
  ''' </summary>
  Private Const _SEPARATOR As String = ", "
  Private ReadOnly _fileNumber As Integer
  Private ReadOnly _cycleNumber As Integer
  Private ReadOnly _key As String
  Private ReadOnly _hashCode As Integer

  Public Sub New(ByVal fileNumber As Integer, ByVal cycleNumber As Integer)
    _fileNumber = fileNumber
    _cycleNumber = cycleNumber
    _key = _fileNumber.ToString(CultureInfo.InvariantCulture) & _SEPARATOR & _cycleNumber.ToString(CultureInfo.InvariantCulture)
    _hashCode = _key.GetHashCode
  End Sub

  Public ReadOnly Property Filenumber() As Integer
    Get
      Return _fileNumber
    End Get
  End Property

  Public ReadOnly Property CycleNumber() As Integer
    Get
      Return _cycleNumber
    End Get
  End Property

  Public ReadOnly Property Key() As String
    Get
      Return _key
    End Get
  End Property

  ''' <summary>
  ''' Only another FileCycleKey with identical text compares equal.
  ''' </summary>
  Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
    Dim otherKey As FileCycleKey = TryCast(obj, FileCycleKey)
    If otherKey IsNot Nothing Then
      Return (otherKey._key.Equals(_key))
    Else
      Return False
    End If
  End Function

  Public Overrides Function GetHashCode() As Integer
    Return _hashCode
  End Function

  Public Overrides Function ToString() As String
    Return _key
  End Function
End Class
