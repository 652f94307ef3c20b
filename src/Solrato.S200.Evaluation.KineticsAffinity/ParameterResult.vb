' Holds one parameter result in exactly one of three forms, each built by its own constructor: a
' finite number with a display format, a text, or a status other than None and OK. The number and
' text forms set the status to OK, so a non-OK status never carries a value or a text. Sorting
' compares two numbers numerically and two texts as strings, and otherwise falls back to the
' status.
Imports Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp

Public Class ParameterResult
  Implements IComparable(Of ParameterResult)

  Private ReadOnly _status As ParameterResultStatus
  Private ReadOnly _nullableValue As Double?
  Private ReadOnly _text As String
  Private ReadOnly _format As PrmFormat

  Public ReadOnly Property Status() As ParameterResultStatus
    Get
      Return _status
    End Get
  End Property

  Public ReadOnly Property HasValue() As Boolean
    Get
      Return _nullableValue.HasValue
    End Get
  End Property

  ''' <summary>
  ''' Reading this when HasValue is False throws InvalidOperationException, so check HasValue first.
  ''' </summary>
  Public ReadOnly Property Value() As Double
    Get
      Return _nullableValue.Value
    End Get
  End Property

  Public ReadOnly Property HasText() As Boolean
    Get
      Return _text IsNot Nothing
    End Get
  End Property

  Public ReadOnly Property Text() As String
    Get
      If _text Is Nothing Then Throw New InvalidOperationException("Text is Nothing.")
      Return _text
    End Get
  End Property

  Public ReadOnly Property [Format]() As PrmFormat
    Get
      Return _format
    End Get
  End Property

  Public Sub New(ByVal value As Double, ByVal format As PrmFormat)
    ' Rejecting NaN and infinities means that HasValue always implies a finite number.
    If Double.IsNaN(value) OrElse Double.IsInfinity(value) Then Throw New ArgumentException("Invalid value.", "value")

    _status = ParameterResultStatus.OK
    _nullableValue = New Double?(value)
    _text = Nothing
    _format = format
  End Sub

  Public Sub New(ByVal value As Double)
    Me.New(value, PrmFormat.Fitted)
  End Sub

  Public Sub New(ByVal text As String)
    If text Is Nothing Then Throw New ArgumentNullException("text")

    _status = ParameterResultStatus.OK
    _nullableValue = Nothing
    _text = text
    _format = PrmFormat.Unknown
  End Sub

  Public Sub New(ByVal status As ParameterResultStatus)
    ' None and OK are refused here because the other constructors own OK.
    If status = ParameterResultStatus.None OrElse status = ParameterResultStatus.OK Then Throw New ArgumentException("Invalid status.", "status")

    _status = status
    _nullableValue = Nothing
    _text = Nothing
    _format = PrmFormat.Unknown
  End Sub

  Public Function CompareTo(ByVal other As ParameterResult) As Integer Implements IComparable(Of ParameterResult).CompareTo
    ' A missing other compares as equal rather than sorting first or last.
    If other Is Nothing Then Return 0

    If HasValue AndAlso other.HasValue Then
      Return Value.CompareTo(other.Value)
    ElseIf HasText AndAlso other.HasText Then
      Return Text.CompareTo(other.Text)
    Else
      ' A number against a text falls through to here, and both have status OK, so the comparison
      ' returns 0.
      Return Status.CompareTo(other.Status)
    End If
  End Function

End Class
