' Blank subtraction adjustment: it gathers candidate blank sample names from included points, lets
' the user pick one (or the zero-concentration option) in a settings form, and runs subtraction
' through each per-curve adjustment. InitalizeSpecific clears the selection and rebuilds the
' sample list from CurveAdjustments. OpenSettingsForm derives the blank type from the chosen name,
' inactivates later active adjustments, then calls PerformAdjustment. Mode display strings map to
' the enum through SetBlankSubtractionMode and GetBlankSubtractionDisplayName. Save and Open
' persist sample name, blank type and mode as XML elements.
Imports Solrato.Data
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Environment
Imports Solrato.Framework
Imports Solrato.XmlManagement
Imports System.Text
Imports System.Windows.Forms

Public Class BlankSubtraction
  Inherits AdjustmentBase

  Private _blankSample As String
  Private _samples As List(Of String)
  Private _blankType As BlankType
  Private _blankSubtractionMode As BlankSubtractionMode
  ''' <summary>
  ''' Built lazily on first read of BlankSubtractionModes.
  ''' </summary>
  Private _blankSubtractionModes As List(Of String)

  ''' <summary>
  ''' These display strings are shared by the mode list, SetBlankSubtractionMode and
  ''' GetBlankSubtractionDisplayName, so editing one changes both what is offered and what is
  ''' matched.
  ''' </summary>
  Private Const _NEAREST_BLANK As String = "Nearest Blank"
  Private Const _AVERAGE_NEAREST_BLANK As String = "Average Nearest Blanks"
  Private Const _PRECEDING_BLANK As String = "Preceding Blank"
  Private Const _FOLLOWING_BLANK As String = "Following Blank"

  ''' <summary>
  ''' Pseudo sample name placed in the blank list; choosing it makes OpenSettingsForm switch to
  ''' SubtractOnConc.
  ''' </summary>
  Public Const _CONC_ZERO As String = "Sample Conc=0"
  Public Const _NO_BLANKS As String = "The file does not contain any blanks"

#Region " XML Management Node names "
  Private Const _BLANK_SAMPLE_NAME_NODE As String = "blankSampleName"
  Private Const _BLANK_TYPE_NODE As String = "blankType"
  Private Const _BLANK_SUBTRACTION_MODE_NODE As String = "blankSubtractionMode"
#End Region

  Public Sub New(ByVal reportPointAdjustment As ReportPointAdjustment)
    MyBase.New(reportPointAdjustment, AdjustmentType.BlankSubtraction)
    Name = "Blank Subtraction"
    _blankSample = ""
  End Sub

  ''' <summary>
  ''' Stays Nothing until GetSampleNames has run through InitalizeSpecific.
  ''' </summary>
  Public ReadOnly Property BlankSamples() As List(Of String)
    Get
      Return _samples
    End Get
  End Property

  Public Property BlankSample() As String
    Get
      Return _blankSample
    End Get
    Set(ByVal value As String)
      _blankSample = value
    End Set
  End Property

  Public ReadOnly Property BlankSubtractionMode() As BlankSubtractionMode
    Get
      Return _blankSubtractionMode
    End Get
  End Property

  Public ReadOnly Property BlankSubtractionModes() As List(Of String)
    Get
      ' Built once; the order here (nearest, average, preceding, following) is the order callers
      ' receive.
      If _blankSubtractionModes Is Nothing Then
        _blankSubtractionModes = New List(Of String)
        _blankSubtractionModes.Add(_NEAREST_BLANK)
        _blankSubtractionModes.Add(_AVERAGE_NEAREST_BLANK)
        _blankSubtractionModes.Add(_PRECEDING_BLANK)
        _blankSubtractionModes.Add(_FOLLOWING_BLANK)
      End If
      Return _blankSubtractionModes
    End Get
  End Property

  Public ReadOnly Property BlankType() As BlankType
    Get
      Return _blankType
    End Get
  End Property

  Public ReadOnly Property CurrentBlankSubtractionDisplyName() As String
    Get
      Return GetBlankSubtractionDisplayName(_blankSubtractionMode)
    End Get
  End Property

  ''' <summary>
  ''' method to list SampleNames for SubtractOnSample or Zero Concentrations
  ''' </summary>
  Private Sub GetSampleNames()
    ' Rebuilt from scratch on every call, so names from an earlier run do not survive.
    _samples = New List(Of String)
    Dim sampleKeyWord As KeywordItem = Nothing
    Dim concKeyWord As KeywordItem = Nothing
    For Each curveAdjustment As CurveAdjustmentBase In CurveAdjustments.Values
      For Each currentPoint As PointItem In curveAdjustment.PointItems
        sampleKeyWord = Nothing
        concKeyWord = Nothing
        ' Excluded points add nothing, so a blank whose points are all excluded is not offered.
        If currentPoint.IsIncluded Then
          If currentPoint.Curve.Cycle.CycleASP = CycleASP.Blank Then
            ' only consider those samples that are within blanks
            sampleKeyWord = currentPoint.Curve.GetKeyword(KeywordType.Sample)
            ' Deduplicates: a sample name seen on many points or curves is listed once, in order
            ' of first appearance.
            If Not sampleKeyWord Is Nothing AndAlso Not _samples.Contains(sampleKeyWord.Value) Then
              _samples.Add(sampleKeyWord.Value)
            End If
          ElseIf Not _samples.Contains(_CONC_ZERO) AndAlso currentPoint.Curve.Cycle.CycleASP = CycleASP.Sample Then
            concKeyWord = currentPoint.Curve.GetKeyword(KeywordType.Conc)
            Dim concVal As Double
            ' Invariant culture with Float style: "0" or "0.0" parses to 0 and adds the entry,
            ' "0.5" parses but is not 0, and "abc" fails to parse and is skipped.
            If (Not concKeyWord Is Nothing) AndAlso _
               (concKeyWord.Value <> "") AndAlso _
               Double.TryParse(concKeyWord.Value, System.Globalization.NumberStyles.Float, _
                               System.Globalization.NumberFormatInfo.InvariantInfo, concVal) AndAlso _
               concVal = 0 Then
              _samples.Add(_CONC_ZERO)
            End If

          End If
        End If
      Next
    Next
  End Sub

  Friend Overrides Sub InitalizeSpecific()
    ' Clears the chosen blank because the rebuilt list may no longer contain it.
    _blankSample = ""
    GetSampleNames()
  End Sub

  ''' <summary>
  ''' Returns True as soon as one given cycle touches the current selection. For SubtractOnSample
  ''' that is a blank cycle whose sample keyword equals the chosen blank. Otherwise it is a sample
  ''' cycle whose concentration parses to zero. The keyword is read from one curve of the cycle.
  ''' </summary>
  Public Overloads Overrides Function AffectsAdjustment(ByVal currentCycles As System.Collections.Generic.IEnumerable(Of CycleItem)) As Boolean
    Dim sampleKeyWord As KeywordItem = Nothing
    Dim concKeyWord As KeywordItem = Nothing
    For Each cycle As CycleItem In currentCycles
      If _blankType = [Shared].BlankType.SubtractOnSample Then
        If cycle.CycleASP = CycleASP.Blank Then
          sampleKeyWord = cycle.Curves.AnyCurve.GetKeyword(KeywordType.Sample)
          If (Not sampleKeyWord Is Nothing) AndAlso _
             sampleKeyWord.Value = _blankSample Then
            Return True
          End If
        End If
      Else ' SubtractOnConc
        If Me.BlankType = [Shared].BlankType.SubtractOnConc AndAlso _
           cycle.CycleASP = CycleASP.Sample Then
          concKeyWord = cycle.Curves.AnyCurve.GetKeyword(KeywordType.Conc)
          Dim concVal As Double
          If (Not concKeyWord Is Nothing) AndAlso _
             (concKeyWord.Value <> "") AndAlso _
             Double.TryParse(concKeyWord.Value, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo, concVal) AndAlso _
             concVal = 0 Then
            Return True
          End If
        End If
      End If
    Next
    Return False
  End Function

  Friend Overrides Sub AddSettingsInfo(ByVal settingsInfo As System.Text.StringBuilder)

    ' Inactive adjustments write nothing; the trailing blank line separates this block from the
    ' next section.
    If IsActive Then
      settingsInfo.Append(Name & System.Environment.NewLine)
      settingsInfo.Append("Blank sample: " & BlankSample & System.Environment.NewLine)
      settingsInfo.Append("Subtraction Type: " & GetBlankSubtractionDisplayName(Me.BlankSubtractionMode) & System.Environment.NewLine & System.Environment.NewLine)
    End If

  End Sub

  Public Overloads Overrides Function PerformAdjustment() As Boolean
    ' Replaced on each run, so it holds only this run's failures.
    ErrorMessage = New StringBuilder()
    Dim atLeastOneIsValid As Boolean = False
    ' Each value is cast to BlankSubtractionCurveAdjustment by the loop; any other type would
    ' raise InvalidCastException.
    For Each curveAdjustment As BlankSubtractionCurveAdjustment In CurveAdjustments.Values
      curveAdjustment.PerformBlankSubtraction()
      If curveAdjustment.IsValid Then
        atLeastOneIsValid = True
      Else
        ' The header is written once, before the first failing curve. If two of three curves fail,
        ' the result is the header plus two curve messages.
        If ErrorMessage.Length = 0 Then
          ErrorMessage.AppendLine("Failed to calculate Blank Subtraction")
        End If
        ErrorMessage.AppendLine(curveAdjustment.ErrorMessage)
      End If
    Next
    ' One valid curve is enough to stay active, so the return can be True while ErrorMessage still
    ' lists failures.
    IsActive = atLeastOneIsValid
    Return atLeastOneIsValid
  End Function

#Region " Save / Open "

  ''' <summary>
  ''' Base data is saved first, then three elements whose names Open reads back; enums are stored as
  ''' their member names.
  ''' </summary>
  Friend Overrides Sub Save(ByVal section As XmlSection)
    MyBase.Save(section)
    section.AddChildNode(_BLANK_SAMPLE_NAME_NODE, _blankSample, XmlSectionValueNodeType.Element)
    section.AddChildNode(_BLANK_TYPE_NODE, Me.BlankType.ToString, XmlSectionValueNodeType.Element)
    section.AddChildNode(_BLANK_SUBTRACTION_MODE_NODE, _blankSubtractionMode.ToString, XmlSectionValueNodeType.Element)
  End Sub

  Friend Overrides Sub Open(ByVal section As XmlSection)
    MyBase.Open(section)

    _blankSample = section.GetString(_BLANK_SAMPLE_NAME_NODE)
    ' Enum.Parse throws if the stored text is not a member name of BlankType.
    _blankType = CType(System.Enum.Parse(GetType(BlankType), section.GetString(_BLANK_TYPE_NODE)), BlankType)

    _blankSubtractionMode = CType(System.Enum.Parse(GetType(BlankSubtractionMode), section.GetString(_BLANK_SUBTRACTION_MODE_NODE)), BlankSubtractionMode)
  End Sub

#End Region

  Public Function OpenSettingsForm(ByVal parentForm As System.Windows.Forms.Form, ByVal icon As System.Drawing.Icon, ByVal acceptQuestion As String) As System.Windows.Forms.DialogResult
    ' After DoModal returns, activate and sampleName are read as the user's choices.
    Dim settingsForm As New BlankSubtractionSettingsForm(Me)
    Dim activate As Boolean
    Dim sampleName As String = ""
    Dim result As System.Windows.Forms.DialogResult = settingsForm.DoModal(parentForm, icon, activate, sampleName, acceptQuestion)
    If result = System.Windows.Forms.DialogResult.OK Then
      ' Choosing the zero-concentration entry subtracts using samples whose concentration is zero
      ' instead of a named blank.
      If sampleName = _CONC_ZERO Then
        _blankType = [Shared].BlankType.SubtractOnConc
      Else
        _blankType = [Shared].BlankType.SubtractOnSample
      End If

      ' Later adjustments are those with a larger AdjustmentType value. Only when one of them is
      ' active does it call InactivateAdjustmentsAfter.
      If (From adj In ReportPointAdjustment.AxisAdjustments.Values _
                                Where adj.IsActive = True AndAlso adj.AdjustmentType > AdjustmentType.BlankSubtraction _
                                    Select adj).Count > 0 Then

        ReportPointAdjustment.InactivateAdjustmentsAfter(AdjustmentType.BlankSubtraction)
      End If

      ' IsActive is set before PerformAdjustment, which sets it again and may turn it off when no
      ' curve is valid.
      IsActive = activate
      BlankSample = sampleName
      If IsActive Then
        If Not PerformAdjustment() Then
          ' Failure is only reported; the dialog result is still returned unchanged.
          Util.EvalMessageBox(ErrorMessage.ToString, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
      End If
    End If
    Return result
  End Function

  Public Sub SetBlankSubtractionMode(ByVal blankSubtractionMode As String)
    ' Matching is exact and case-sensitive; an unknown string leaves the current mode unchanged.
    Select Case blankSubtractionMode
      Case _AVERAGE_NEAREST_BLANK
        _blankSubtractionMode = [Shared].BlankSubtractionMode.AverageNearestBlanks
      Case _NEAREST_BLANK
        _blankSubtractionMode = [Shared].BlankSubtractionMode.NearestBlank
      Case _PRECEDING_BLANK
        _blankSubtractionMode = [Shared].BlankSubtractionMode.PrecedingBlank
      Case _FOLLOWING_BLANK
        _blankSubtractionMode = [Shared].BlankSubtractionMode.FollowingBlank
    End Select
  End Sub

#Region " Display name conversion "

  ''' <summary>
  ''' Inverse of SetBlankSubtractionMode; an unmapped enum value yields an empty string.
  ''' </summary>
  Friend Shared Function GetBlankSubtractionDisplayName(ByVal blankSubtractionMode As BlankSubtractionMode) As String
    Select Case blankSubtractionMode
      Case [Shared].BlankSubtractionMode.AverageNearestBlanks
        Return _AVERAGE_NEAREST_BLANK
      Case [Shared].BlankSubtractionMode.NearestBlank
        Return _NEAREST_BLANK
      Case [Shared].BlankSubtractionMode.PrecedingBlank
        Return _PRECEDING_BLANK
      Case [Shared].BlankSubtractionMode.FollowingBlank
        Return _FOLLOWING_BLANK
      Case Else
        Return ""
    End Select
  End Function

#End Region


End Class
