' Holds the settings of a median-filtering adjustment, which are a sliding window width plus a
' lower and an upper range limit, and applies them to every curve adjustment of the report point.
' PerformAdjustment hands the shared window and both limits to each
' MedianFilteringCurveAdjustment, which does the actual filtering. Save and Open keep the three
' settings in an XML section under fixed node names. InitalizeSpecific restores the defaults.
Imports System.Linq
Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.XmlManagement

Public Class MedianFiltering
  Inherits AdjustmentBase

  Private _window As Window

  Private _upperLimit As RangeLimit
  Private _lowerLimit As RangeLimit

  ''' <summary>
  ''' Save and Open both use these node names, so renaming one breaks reading files that were saved
  ''' earlier.
  ''' </summary>
  Private Const _LOWER_RANGE_LIMIT_NODE As String = "lowerRangeLimit"
  Private Const _UPPER_RANGE_LIMIT_NODE As String = "upperRangeLimit"
  Private Const _WINDOW_WIDTH_NODE As String = "windowWidth"

  ''' <summary>
  ''' Each limit gets its side here. Its level stays at the default Double value until
  ''' InitalizeSpecific or Open sets it.
  ''' </summary>
  Public Sub New(ByVal reportPointAdjustment As ReportPointAdjustment)
    MyBase.New(reportPointAdjustment, AdjustmentType.MedianFiltering)

    Name = "Median Filtering"
    _window = New Window

    _lowerLimit = New RangeLimit
    _lowerLimit.TypeOfRange = RangeLimit.RangeType.Lower
    _upperLimit = New RangeLimit
    _upperLimit.TypeOfRange = RangeLimit.RangeType.Upper
  End Sub

  Public ReadOnly Property Window() As Window
    Get
      Return _window
    End Get
  End Property

  Public ReadOnly Property LowerLimit() As RangeLimit
    Get
      Return _lowerLimit
    End Get
  End Property

  Public ReadOnly Property UpperLimit() As RangeLimit
    Get
      Return _upperLimit
    End Get
  End Property

  Friend ReadOnly Property NumericalFormat() As String
    Get
      Return ReportPointAdjustment.NumericalFormat
    End Get
  End Property

  ''' <summary>
  ''' Shows the settings dialog modally for this adjustment and passes on the current active state
  ''' and the report point's names. It returns whatever DialogResult the form gives back.
  ''' </summary>
  Friend Function OpenSettingsForm(ByVal parentForm As Form, _
                                   ByVal icon As Icon, _
                                   ByVal visibleCurves As List(Of String), _
                                   ByVal yAxisLabel As String, _
                                   ByVal yAxisUnit As String, _
                                   ByVal rankingAcceptQuestion As String, Optional ByVal openReadonly As Boolean = False) As DialogResult

    With New MedianFilteringSettingsForm(Me)
      Return .DoModal(parentForm, icon, IsActive, ReportPointAdjustment.ReportpointName, ReportPointAdjustment.ResponseTypeDisplayName, visibleCurves, _
                      yAxisLabel, yAxisUnit, rankingAcceptQuestion, openReadonly)
    End With
  End Function

  Friend Overrides Sub InitalizeSpecific()
    ' Default limits are -5 and 10, and the window returns to its default width of 10. Setting
    ' each level raises that limit's UpdateLevel event.
    Me._lowerLimit.Level = -5
    Me._upperLimit.Level = 10
    Me._window.Reset()

    For Each curveAdjustment As MedianFilteringCurveAdjustment In CurveAdjustments.Values
      ' Ensures that the list is sorted, but to be safe we do it again.
      curveAdjustment.PointItems.Sort(Function(p1, p2) p1.XValue.CompareTo(p2.XValue))
    Next
  End Sub

  ''' <summary>
  ''' Returns True as soon as any point of any curve belongs to one of the given cycles, matched by
  ''' both cycle number and file number, and has a Y value strictly inside the lower and upper
  ''' levels. A point exactly on a limit does not count. An empty cycle list or no curves gives
  ''' False.
  ''' </summary>
  Overrides Function AffectsAdjustment(ByVal currentCycles As IEnumerable(Of CycleItem)) As Boolean
    For Each curveAdjustment As MedianFilteringCurveAdjustment In CurveAdjustments.Values
      For Each currentCycle As CycleItem In currentCycles
        If curveAdjustment.PointItems.Where( _
            Function(point) point.CycleNumber = currentCycle.CycleNumber _
            AndAlso point.FileNumber = currentCycle.FileNumber _
            AndAlso point.YValue < _upperLimit.Level _
            AndAlso point.YValue > _lowerLimit.Level).Select(Function(point) point).FirstOrDefault IsNot Nothing Then
          Return True
        End If
      Next
    Next
    Return False
  End Function

  Friend Overrides Sub AddSettingsInfo(ByVal settingsInfo As StringBuilder)
    If Not IsActive Then
      Return
    End If
    ' Levels use the report's numeric format and the current culture, while the width uses the
    ' invariant culture. The trailing blank line separates this block from the next adjustment's
    ' text.
    settingsInfo.Append(Name & Environment.NewLine)
    settingsInfo.Append("Upper range limit: " & _upperLimit.Level.ToString(ReportPointAdjustment.NumericalFormat, System.Globalization.CultureInfo.CurrentCulture) & Environment.NewLine)
    settingsInfo.Append("Lower range limit: " & _lowerLimit.Level.ToString(ReportPointAdjustment.NumericalFormat, System.Globalization.CultureInfo.CurrentCulture) & Environment.NewLine)
    settingsInfo.Append("Window width: " & _window.Width.ToString(System.Globalization.CultureInfo.InvariantCulture) & Environment.NewLine & Environment.NewLine)

  End Sub

  Public Overrides Function PerformAdjustment() As Boolean
    ' The error text starts empty on each run, so messages from an earlier run never carry over.
    ErrorMessage = New System.Text.StringBuilder

    Dim successful As Boolean

    successful = False
    For Each curveAdjustment As MedianFilteringCurveAdjustment In CurveAdjustments.Values
      curveAdjustment.PerformMedianFiltering(_window, LowerLimit, UpperLimit)

      If curveAdjustment.IsValid Then
        successful = True
      Else
        ' The header line is added only once, before the first curve's error.
        If ErrorMessage.Length = 0 Then
          ErrorMessage.AppendLine("Failed to calculate Median Filtering.")
        End If
        ErrorMessage.AppendLine(curveAdjustment.ErrorMessage)
      End If
    Next

    ' The adjustment counts as successful and stays active if at least one curve is valid. If
    ' every curve fails, or if there are no curves, it becomes inactive and returns False.
    IsActive = successful

    Return successful
  End Function

  Friend Overrides Sub Save(ByVal section As XmlSection)
    MyBase.Save(section)
    section.AddChildNode(_LOWER_RANGE_LIMIT_NODE, LowerLimit.Level)
    section.AddChildNode(_UPPER_RANGE_LIMIT_NODE, _upperLimit.Level)
    section.AddChildNode(_WINDOW_WIDTH_NODE, _window.Width)
  End Sub

  Friend Overrides Sub Open(ByVal section As XmlSection)
    MyBase.Open(section)

    ' Setting Level raises UpdateLevel, and setting Width recomputes the window's median index, so
    ' listeners and the window stay consistent after loading.
    _lowerLimit.Level = section.GetDouble(_LOWER_RANGE_LIMIT_NODE)
    _upperLimit.Level = section.GetDouble(_UPPER_RANGE_LIMIT_NODE)
    _window.Width = section.GetInteger(_WINDOW_WIDTH_NODE)
  End Sub

End Class
