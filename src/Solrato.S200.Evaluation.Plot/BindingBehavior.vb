' Runs three binding-behavior checks on the curve of each report point once, when the object is
' built, and stores the results by a tag made from the file number, cycle name and curve name. The
' three checks are the slope between early and late binding, the slow-dissociation stability
' response, and a response above the theoretical maximum. The query methods look up that tag and
' count how many checks returned Yes. No Yes, or an unknown tag, gives the None text and color.
' One Yes gives that marker's text and color, and two or more give "Multiple". Error and
' not-applicable statuses never count as Yes.
Option Strict On

Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared

''' <summary>
''' Class for checking binding behavior for a cycle and setting the corresponding BC marker.
''' </summary>
Friend Class BindingBehavior

  ''' <summary>
  ''' Holds one check's outcome as an unchangeable pair of marker and status, so cached results
  ''' cannot change after construction.
  ''' </summary>
  Private Class MarkerEntry

    Private ReadOnly _marker As BindingBehaviorMarker
    Private ReadOnly _status As Status

    Public ReadOnly Property Marker() As BindingBehaviorMarker
      Get
        Return _marker
      End Get
    End Property

    Public ReadOnly Property Status() As Status
      Get
        Return _status
      End Get
    End Property

    Public Sub New(ByVal marker As BindingBehaviorMarker, ByVal status As Status)
      _marker = marker
      _status = status
    End Sub

  End Class

  Public Const BINDING_BEHAVIOR_TEXT As String = "Binding Behavior"
  Private Const _NONE_TEXT As String = "None"
  Private Const _SLOPE_TEXT As String = "Slope"
  Private Const _SLOW_DISS_TEXT As String = "Slow diss"
  Private Const _R_LARGER_THAN_RMAX_TEXT As String = "R > RMax"
  Private Const _MULTIPLE_TEXT As String = "Multiple"
  Private Const _STATUS_NONE_TEXT As String = "NA"
  Private Const _STATUS_YES_TEXT As String = "Yes"
  Private Const _STATUS_NO_TEXT As String = "No"
  Private Const _STATUS_ERROR_BINDING_EARLY_TEXT As String = "Err: binding_early"
  Private Const _STATUS_ERROR_BINDING_TEXT As String = "Err: binding"
  Private Const _STATUS_ERROR_STABILITY_TEXT As String = "Err: stability"
  Private Const _STATUS_ERROR_DELTA_X_TEXT As String = "Err: Time"
  Private Const _STATUS_ERROR_SAMPLE_MOLECULAR_WEIGHT_TEXT As String = "Err: MW"
  Private Const _STATUS_ERROR_LIGAND_LEVEL_TEXT As String = "Err: Ligand level"
  Private Const _STATUS_ERROR_LIGAND_MOLECULAR_WEIGHT_TEXT As String = "Err: Ligand MW"
  Private Shared ReadOnly _noneColor As Color = Color.ForestGreen
  Private Shared ReadOnly _slopeColor As Color = Color.Blue
  Private Shared ReadOnly _slowDissColor As Color = Color.Chocolate
  Private Shared ReadOnly _rLargerThanRmaxColor As Color = Color.DarkSlateGray
  Private Shared ReadOnly _multipleColor As Color = Color.Red

  ''' <summary>
  ''' Keyed by CreateTag. Each list always holds three entries in this order: Slope, SlowDiss,
  ''' RLargerThanRMax. GetJoinedMarkerText keeps that order.
  ''' </summary>
  Private ReadOnly _bindingBehaviorMarkers As Dictionary(Of String, List(Of MarkerEntry))

  ''' <summary>
  ''' Supplies the ligand molecular weight for a file number and a numeric flow cell. Nothing, or a
  ''' value below 1, makes the R &gt; RMax check return ErrorLigandMolecularWeight.
  ''' </summary>
  Public Delegate Function GetLigandMolecularWeight(ByVal fileNumber As Integer, ByVal flowCell As Integer) As Integer?

  Public Sub New(ByVal dataReader As DataReader, ByVal getLigandMolecularWeight As GetLigandMolecularWeight, ByVal reportPoints As IEnumerable(Of ReportPointItem), ByVal settings As BindingBehaviorSettings)
    ' ToDictionary throws on a duplicate key, so the given report points must belong to curves
    ' with distinct tags. Two report points from the same curve would make construction fail.
    _bindingBehaviorMarkers = reportPoints.Select(Function(r) r.Curve).ToDictionary(Function(c) CreateTag(c), Function(c) New List(Of MarkerEntry) From {
                                               New MarkerEntry(BindingBehaviorMarker.Slope, CheckSlope(c, settings.Slope)),
                                               New MarkerEntry(BindingBehaviorMarker.SlowDiss, CheckSlowDissociation(c, settings.SlowDiss)),
                                               New MarkerEntry(BindingBehaviorMarker.RLargerThanRMax, CheckRLargerThanRmax(dataReader, getLigandMolecularWeight, c, settings.RLargerThanRmax))
                                               })
  End Sub

  Public Function GetMarkerText(ByVal pointTag As String) As String
    Dim markers As List(Of MarkerEntry) = Nothing
    If Not _bindingBehaviorMarkers.TryGetValue(pointTag, markers) Then
      Return GetText(BindingBehaviorMarker.None)
    End If
    ' Only Yes entries are counted. For example, Slope Yes and RLargerThanRMax Yes gives
    ' "Multiple", while only SlowDiss Yes gives "Slow diss".
    Select Case markers.Where(Function(m) m.Status = Status.Yes).Count()
      Case 0 : Return GetText(BindingBehaviorMarker.None)
      Case 1 : Return GetText(markers.First(Function(m) m.Status = Status.Yes).Marker)
      Case Else : Return _MULTIPLE_TEXT
    End Select
  End Function

  Public Function GetMarkerColor(ByVal pointTag As String) As Color
    Dim markers As List(Of MarkerEntry) = Nothing
    If Not _bindingBehaviorMarkers.TryGetValue(pointTag, markers) Then
      Return GetColor(BindingBehaviorMarker.None)
    End If
    ' Uses the same counting rule as GetMarkerText, so the color always matches the text shown for
    ' the same tag.
    Select Case markers.Where(Function(m) m.Status = Status.Yes).Count()
      Case 0 : Return GetColor(BindingBehaviorMarker.None)
      Case 1 : Return GetColor(markers.First(Function(m) m.Status = Status.Yes).Marker)
      Case Else : Return _multipleColor
    End Select
  End Function

  Public Function HasMarker(ByVal pointTag As String) As Boolean
    Dim markers As List(Of MarkerEntry) = Nothing
    If Not _bindingBehaviorMarkers.TryGetValue(pointTag, markers) Then
      Return False
    End If
    ' True exactly when GetMarkerText would return something other than the None text.
    Return markers.Any(Function(m) m.Status = Status.Yes)
  End Function

  Public Function GetJoinedMarkerText(ByVal pointTag As String) As String
    Dim markers As List(Of MarkerEntry) = Nothing
    If Not _bindingBehaviorMarkers.TryGetValue(pointTag, markers) Then
      Return String.Empty
    End If
    ' With Slope and RLargerThanRMax both Yes this gives "Slope, R > RMax". The result is an empty
    ' string when the tag is unknown or no check said Yes.
    Return String.Join(", ", markers.Where(Function(m) m.Status = Status.Yes).Select(Function(m) GetText(m.Marker)).ToArray())
  End Function

  ''' <summary>
  ''' Unlike the other queries, this uses the dictionary indexer, so an unknown tag throws
  ''' KeyNotFoundException instead of falling back. The result is the status text, such as "No" or
  ''' "Err: MW".
  ''' </summary>
  Public Function GetMarkerText(ByVal pointTag As String, ByVal marker As BindingBehaviorMarker) As String
    Return GetText(_bindingBehaviorMarkers(pointTag).First(Function(m) m.Marker = marker).Status)
  End Function

  Private Shared Function CreateTag(ByVal curve As CurveItem) As String
    ' File 3, cycle "Cycle 5" and curve "Fc2-1" give "3-Cycle 5:Fc2-1". Callers must build
    ' pointTag in exactly this format, or every lookup misses.
    Return CStr(curve.Cycle.FileNumber) & "-" & curve.Cycle.Name & ":" & curve.Name
  End Function

  Private Shared Function GetText(ByVal markerIn As BindingBehaviorMarker) As String
    Select Case markerIn
      Case BindingBehaviorMarker.Slope : Return _SLOPE_TEXT
      Case BindingBehaviorMarker.SlowDiss : Return _SLOW_DISS_TEXT
      Case BindingBehaviorMarker.RLargerThanRMax : Return _R_LARGER_THAN_RMAX_TEXT
      Case Else : Return _NONE_TEXT
    End Select
  End Function

  Private Shared Function GetColor(ByVal markerIn As BindingBehaviorMarker) As Color
    Select Case markerIn
      Case BindingBehaviorMarker.Slope : Return _slopeColor
      Case BindingBehaviorMarker.SlowDiss : Return _slowDissColor
      Case BindingBehaviorMarker.RLargerThanRMax : Return _rLargerThanRmaxColor
      Case Else : Return _noneColor
    End Select
  End Function

  ''' <summary>
  ''' Status.None, used for sensorgram cycles, and any unlisted value map to "NA".
  ''' </summary>
  Private Shared Function GetText(ByVal statusIn As Status) As String
    Select Case statusIn
      Case Status.Yes : Return _STATUS_YES_TEXT
      Case Status.No : Return _STATUS_NO_TEXT
      Case Status.ErrorBindingEarly : Return _STATUS_ERROR_BINDING_EARLY_TEXT
      Case Status.ErrorBinding : Return _STATUS_ERROR_BINDING_TEXT
      Case Status.ErrorStability : Return _STATUS_ERROR_STABILITY_TEXT
      Case Status.ErrorDeltaX : Return _STATUS_ERROR_DELTA_X_TEXT
      Case Status.ErrorSampleMolecularWeight : Return _STATUS_ERROR_SAMPLE_MOLECULAR_WEIGHT_TEXT
      Case Status.ErrorLigandLevel : Return _STATUS_ERROR_LIGAND_LEVEL_TEXT
      Case Status.ErrorLigandMolecularWeight : Return _STATUS_ERROR_LIGAND_MOLECULAR_WEIGHT_TEXT
      Case Else : Return _STATUS_NONE_TEXT
    End Select
  End Function

  Private Shared Function CheckSlope(ByVal curve As CurveItem, ByVal slopeSetting As Double) As Status
    ' The check does not apply to sensorgram cycles, so they get None rather than an error.
    If curve.Cycle.CycleASP = CycleASP.Sensorgram Then
      Return Status.None
    End If
    ' A missing report point comes back as Nothing and is reported as its own error status, as is
    ' an invalid point or one with an invalid relative response.
    Dim bindingEarly As ReportPointItem = curve.ReportPoints("binding_early")
    If bindingEarly Is Nothing OrElse Not bindingEarly.IsValid OrElse Not bindingEarly.IsRelativeResponseValid Then
      Return Status.ErrorBindingEarly
    End If
    ' Prefers "binding_late" and falls back to "binding" only when the late point is absent.
    Dim binding As ReportPointItem = curve.ReportPoints("binding_late")
    If binding Is Nothing Then
      binding = curve.ReportPoints("binding")
    End If
    If binding Is Nothing OrElse Not binding.IsValid OrElse Not binding.IsRelativeResponseValid Then
      Return Status.ErrorBinding
    End If
    Dim deltaX As Double = binding.Time - bindingEarly.Time
    ' The comparison against Double.Epsilon catches a zero or negative time interval before the
    ' division below.
    If deltaX < Double.Epsilon Then
      Return Status.ErrorDeltaX
    End If
    ' Slope is the response change per time unit. Early 10 at t=5 and late 40 at t=15 gives 30/10
    ' = 3, which is Yes for a setting of 2. A slope exactly equal to the setting is No.
    Return If((binding.RelativeResponse - bindingEarly.RelativeResponse) / deltaX > slopeSetting, Status.Yes, Status.No)
  End Function

  Private Shared Function CheckSlowDissociation(ByVal curve As CurveItem, ByVal slowDissSetting As Double) As Status
    If curve.Cycle.CycleASP = CycleASP.Sensorgram Then
      Return Status.None
    End If
    ' Prefers "stability_early" and falls back to "stability".
    Dim stability As ReportPointItem = curve.ReportPoints("stability_early")
    If stability Is Nothing Then
      stability = curve.ReportPoints("stability")
    End If
    If stability Is Nothing OrElse Not stability.IsValid OrElse Not stability.IsRelativeResponseValid Then
      Return Status.ErrorStability
    End If
    ' A stability response strictly above the setting counts as slow dissociation.
    Return If(stability.RelativeResponse > slowDissSetting, Status.Yes, Status.No)
  End Function

  Private Shared Function CheckRLargerThanRmax(ByVal dataReader As DataReader, ByVal getLigandMolecularWeight As GetLigandMolecularWeight, ByVal curve As CurveItem, ByVal rLargerThanRmaxSetting As Double) As Status
    If curve.Cycle.CycleASP = CycleASP.Sensorgram Then
      Return Status.None
    End If
    Dim bindingEarly As ReportPointItem = curve.ReportPoints("binding_early")
    If bindingEarly Is Nothing OrElse Not bindingEarly.IsValid OrElse Not bindingEarly.IsRelativeResponseValid Then
      Return Status.ErrorBindingEarly
    End If
    Dim r As Double = bindingEarly.RelativeResponse
    Dim keyword As KeywordItem = curve.GetKeyword(KeywordType.SampleMolecularWeight, curve.FirstSampleInjectionName)
    Dim sampleMolecularWeight As Double
    ' Parsing with the invariant culture reads "150.5" the same way on any machine locale. A
    ' missing keyword or unparsable text both give ErrorSampleMolecularWeight.
    If keyword Is Nothing OrElse Not Double.TryParse(keyword.Value, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, sampleMolecularWeight) Then
      Return Status.ErrorSampleMolecularWeight
    End If
    Dim isMixedTypeHet As Boolean
    ' The helper also reports through isMixedTypeHet. A mixed result is rejected just like a
    ' missing ligand level.
    Dim ligandLevel As Double? = [Shared].Util.GetLigandLevel(dataReader, curve, isMixedTypeHet)
    If Not ligandLevel.HasValue OrElse isMixedTypeHet Then
      Return Status.ErrorLigandLevel
    End If
    ' Takes the number before the first dash, so "2-1" gives flow cell 2. Integer.Parse throws if
    ' that part is not an integer.
    Dim flowCell As Integer = Integer.Parse(curve.FlowCell.Split("-"c)(0), Globalization.NumberStyles.Integer, Globalization.NumberFormatInfo.InvariantInfo)
    Dim ligandMolecularWeight As Integer? = getLigandMolecularWeight(curve.Cycle.FileNumber, flowCell)
    If Not ligandMolecularWeight.HasValue OrElse ligandMolecularWeight.Value < 1 Then
      Return Status.ErrorLigandMolecularWeight
    End If
    ' The setting is added as a tolerance to the theoretical maximum. Ligand level 1000, sample MW
    ' 50 and ligand MW 100 give 500, plus a setting of 10 gives 510, so an r of 520 is Yes. Both
    ' nullables have values at this point, so rMax has a value.
    Dim rMax As Double? = ligandLevel * sampleMolecularWeight / ligandMolecularWeight + rLargerThanRmaxSetting
    Return If(r > rMax, Status.Yes, Status.No)
  End Function

  ''' <summary>
  ''' None means the check does not apply. Yes and No are real outcomes, and each Error value names
  ''' the first missing or invalid input the check ran into.
  ''' </summary>
  Private Enum Status
    None
    Yes
    No
    ErrorBindingEarly
    ErrorBinding
    ErrorStability
    ErrorDeltaX
    ErrorSampleMolecularWeight
    ErrorLigandLevel
    ErrorLigandMolecularWeight
  End Enum

End Class
