' Tracks one fitting parameter: its start value, current value, standard error, and the relative
' change made by the latest value update.
Namespace ModelFit
  Public Class FitCurveParameter
    Private _name As String


    Private _startValue As Double
    Private _value As Double

    Private _standardError As Double

    Private _relativeChange As Double

    Public Sub New(ByVal name As String, ByVal startValue As Double)
      _name = name
      _startValue = startValue
      ' Assigning the field directly skips the setter, so the relative change starts at 0.
      _value = _startValue
    End Sub

    Public ReadOnly Property Name() As String
      Get
        Return _name
      End Get
    End Property

    Friend ReadOnly Property StartValue() As Double
      Get
        Return _startValue
      End Get
    End Property

    Public Property Value() As Double
      Get
        Return _value
      End Get
      Set(ByVal value As Double)
        ' Relative change is (new - old)/old, so going from 2 to 2.5 gives 0.25. When the old
        ' value is 0 it is recorded as 0 rather than dividing by zero.
        If (_value = 0) Then
          _relativeChange = 0
        Else
          _relativeChange = (value - Me._value) / _value
        End If

        _value = value
      End Set
    End Property

    Public Property StandardError() As Double
      Get
        Return _standardError
      End Get
      Set(ByVal value As Double)
        _standardError = value
      End Set
    End Property

    Friend ReadOnly Property RelativeChange() As Double
      Get
        Return _relativeChange
      End Get
    End Property
  End Class
End Namespace
