' Holds the corrected timing window and blank flag of one sample injection. The constructor that
' takes an injection and a curve shifts the injection times by the curve's time correction,
' decides from the curve's keywords whether the injection is a blank, and sets the status. The
' read-only properties expose the result. Clone copies every field, and xTransform moves all times
' by one offset.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports System.Globalization

Friend Class SampleInjectionItem

    ''' <summary>
    ''' Times on the curve's corrected time axis; _dissociationEndTime is NaN when the injection has
    ''' no valid dissociation end.
    ''' </summary>
    Protected _startTime, _stopTime, _dissociationEndTime As Double
    Protected _dissociationValid As Boolean
    Protected _status As EnumsAndHelp.CurveStatus
    Protected _blank As Boolean

    Friend Const BLANK_KEYWORD As String = "_BLANK"
    Friend Const FIRST_INJECTION_INDEX As Integer = 0

#Region "general interface with code editor region"

#Region " Constructors "
    ''' <summary>
    ''' Used by Clone, which sets every field itself.
    ''' </summary>
    Private Sub New()
        ' No default
    End Sub

    Friend Sub New(ByVal startTime As Double, ByVal stopTime As Double)
        _startTime = startTime
        _stopTime = stopTime
    End Sub

    Friend Sub New(ByVal injection As InjectionItem, ByVal curve As CurveItem)
        ' Both times must be invalid to mark the injection incomplete; then all times stay zero
        ' and _blank stays False.
        If (False = injection.IsStopTimeValid And False = injection.IsDissociationEndTimeValid) Then
            _status = EnumsAndHelp.CurveStatus.IncompleteSampleInjection
        Else
            ' Start and stop each get the correction at their own time and are rounded to one
            ' decimal, so 12.34 plus 0.08 gives 12.4; the dissociation end is not rounded.
            _startTime = System.Math.Round(CType(injection.StartTime + CSng(curve.TimeCorrectionDeltaTime(injection.StartTime)), Double), 1)
            _stopTime = System.Math.Round(CType(injection.StopTime + CSng(curve.TimeCorrectionDeltaTime(injection.StopTime)), Double), 1)
            _dissociationValid = injection.IsDissociationEndTimeValid
            If _dissociationValid Then
                _dissociationEndTime = injection.DissociationEndTime + CSng(curve.TimeCorrectionDeltaTime(injection.DissociationEndTime))
            Else
                _dissociationEndTime = Double.NaN
            End If
            Dim blankkw As KeywordItem = curve.GetKeyword(Global.Solrato.Data.EvaluationDataManagement.KeywordType.SampleConc, injection.Name)
            Me._blank = False
            Dim blankmarked As Boolean = False
            For Each kw As KeywordItem In curve.KeyWords
                ' A key containing _BLANK in any case decides blankness: a value starting with Y
                ' makes the injection blank and ends the search, while any other value only
                ' records an explicit marking.
                If (Not IsNothing(kw)) AndAlso kw.Key.Trim.ToUpper.Contains(BLANK_KEYWORD) Then
                    If kw.Value.Trim.ToUpper.StartsWith("Y") Then
                        Me._blank = True
                        Exit For
                    Else
                        blankmarked = True
                    End If
                End If
            Next

            ' Without a blank marking, a concentration that parses with invariant culture below
            ' Double.Epsilon, such as 0 or -1, means blank; 1E-9 or unparseable text does not.
            If blankmarked = False AndAlso Me._blank = False AndAlso Not IsNothing(blankkw) Then
                Dim blankconc As Double
                If Double.TryParse(blankkw.Value.Trim(), NumberStyles.Float, NumberFormatInfo.InvariantInfo, blankconc) Then
                    If blankconc < Double.Epsilon Then
                        Me._blank = True
                    End If
                End If

            End If
            _status = EnumsAndHelp.CurveStatus.Ok
        End If
    End Sub

    Friend Function Clone() As SampleInjectionItem
        Dim obj As New SampleInjectionItem
        obj._startTime = _startTime
        obj._stopTime = _stopTime
        obj._dissociationEndTime = _dissociationEndTime
        obj._dissociationValid = _dissociationValid
        obj._status = _status
        obj._blank = _blank
        Return obj
    End Function

#End Region

    ''' <summary>
    ''' A NaN dissociation end stays NaN after the shift.
    ''' </summary>
    Friend Sub xTransform(ByVal xOffset As Double)
        _startTime += xOffset
        _stopTime += xOffset
        _dissociationEndTime += xOffset
    End Sub

#End Region

#Region " Public properties "
    Friend ReadOnly Property StartTime() As Double
        Get
            Return _startTime
        End Get
    End Property

    Friend ReadOnly Property StopTime() As Double
        Get
            Return _stopTime
        End Get
    End Property

    Friend ReadOnly Property IsDissociationValid() As Boolean
        Get
            Return _dissociationValid
        End Get
    End Property

    Friend ReadOnly Property DissociationEndTime() As Double
        Get
            Return _dissociationEndTime
        End Get
    End Property

    Friend ReadOnly Property Status() As EnumsAndHelp.CurveStatus
        Get
            Return _status
        End Get
    End Property

    Friend ReadOnly Property IsBlank() As Boolean
        Get
            Return _blank
        End Get
    End Property

#End Region

End Class
