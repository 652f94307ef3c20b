' Holds one data curve for model fitting: copies of the x and y arrays, their ranges, named
' parameters with start values, and a list of restart points. The constructor checks that the
' arrays have equal length and that x never decreases, then records the ranges and copies the
' data. Parameters are looked up by name, ignoring case.
Namespace ModelFit
  Public Class FitCurve
    Private _index As Integer
    Private _xArray() As Double
    Private _yArray() As Double
    Private _xMin As Double
    Private _xMax As Double
    Private _yMin As Double
    Private _yMax As Double

    Private _parameters As List(Of FitCurveParameter)
    Private _restartPoints As List(Of Double)

    Public Sub New(ByVal xArray() As Double, ByVal yArray() As Double)
      If xArray.Length <> yArray.Length Then
        Throw New ArgumentException("Arrays have different length.")
      End If

      Dim i As Integer
      Dim j As Integer

      'Find Xmax and Xmin
      _xMin = Double.MaxValue
      ' Min and max start at opposite extremes so the first element replaces both. For empty
      ' arrays they stay at Double.MaxValue and Double.MinValue.
      _xMax = Double.MinValue
      For i = 0 To xArray.Length - 1
        _xMin = System.Math.Min(xArray(i), _xMin)
        _xMax = System.Math.Max(xArray(i), _xMax)

        ' Equal neighbours pass, so x only has to be non-decreasing; x={1,3,2} throws when i is 1.
        If i < xArray.Length - 1 AndAlso xArray(i) > xArray(i + 1) Then
          Throw New ArgumentException("The x-array must be sorted.")
        End If
      Next i

      'Find Ymax and Ymin (Only values corresponding to X-values) 
      _yMin = Double.MaxValue
      _yMax = Double.MinValue
      For j = 0 To yArray.Length - 2 '******* ATTENTION!!!2007-03-20 ******* The SNB input value of the method MollyCalculateEstimatesFromScriptEx (fitquad) is wrong. Last value (that respond to a value in X array) is lost. The YMax value is wrong in some cases. So in order to get always the right value of Ymax we substract 1 from sizeof V
        ' For y={1,5,9} only indices 0 and 1 are scanned, giving YMin 1 and YMax 5.
        _yMin = System.Math.Min(yArray(j), _yMin)
        _yMax = System.Math.Max(yArray(j), _yMax)
      Next j

      ReDim _xArray(xArray.Length - 1)
      ' The curve keeps its own copies, so later changes to the caller's arrays do not reach it,
      ' but XArray and YArray hand out these stored arrays themselves.
      System.Array.Copy(xArray, _xArray, xArray.Length)

      ReDim _yArray(yArray.Length - 1)
      System.Array.Copy(yArray, _yArray, yArray.Length)

      _parameters = New List(Of FitCurveParameter)
      _restartPoints = New List(Of Double)
    End Sub

#Region "Data"
      Public Sub AddParameter(ByVal name As String, ByVal startValue As Double)
        _parameters.Add(New FitCurveParameter(name, startValue))
      End Sub

      Friend ReadOnly Property NoPoints() As Integer
        Get
          Return _xArray.Length
        End Get
      End Property

      Friend ReadOnly Property XArray() As Double()
        Get
          Return _xArray
        End Get
      End Property

      Friend ReadOnly Property YArray() As Double()
        Get
          Return _yArray
        End Get
      End Property

      Default Friend ReadOnly Property ParameterStartValue(ByVal parameterName As String) As Double
        Get
          ' This delegates to Parameter, so an unknown name throws ArgumentException.
          Return Me.Parameter(parameterName).StartValue
        End Get
      End Property

      Public Sub AddRestartPoint(ByVal newPoint As Double)
        _restartPoints.Add(newPoint)
      End Sub

      Friend ReadOnly Property NoRestartPoints() As Integer
        Get
          Return _restartPoints.Count
        End Get
      End Property

      Friend ReadOnly Property RestartPoints() As List(Of Double)
        Get
          ' A new list is returned, so callers cannot alter the stored restart points. Parameters,
          ' by contrast, returns the stored list.
          Return New List(Of Double)(_restartPoints.ToArray)
        End Get
      End Property

      Friend ReadOnly Property Parameter(ByVal parameterName As String) As FitCurveParameter
        Get
          For Each p As FitCurveParameter In _parameters
            ' A1 and a1 find the same entry, and with duplicate names the first one added wins.
            If p.Name.Equals(parameterName, StringComparison.InvariantCultureIgnoreCase) Then
              Return p
            End If
          Next

          Throw New ArgumentException("Parameter '" & parameterName & "' not found.")
        End Get
      End Property

      Friend ReadOnly Property Parameters() As List(Of FitCurveParameter)
        Get
          Return _parameters
        End Get
      End Property

      Public ReadOnly Property XMin() As Double
        Get
          Return _xMin
        End Get
      End Property

      Public ReadOnly Property XMax() As Double
        Get
          Return _xMax
        End Get
      End Property

      Public ReadOnly Property YMin() As Double
        Get
          Return _yMin
        End Get
      End Property

      Public ReadOnly Property YMax() As Double
        Get
          Return _yMax
        End Get
      End Property

#End Region

    Public Overrides Function ToString() As String
      Dim ret As String

      ret = "Class: FitCurve" & ControlChars.Lf
      ret = ret & "Number of points: " & Me.NoPoints & ControlChars.Lf

      ret = ret & "Parameters:" & ControlChars.Lf
      Dim p As FitCurveParameter
      Dim d As Double
      For Each p In _parameters
        ' Values here use G4 in the current culture, not the invariant culture used for
        ' expressions.
        ret = ret & " " & p.Name & "=" & p.Value.ToString("G4") & ControlChars.Lf
      Next

      ret = ret & "Restart points:" & ControlChars.Lf
      For Each d In _restartPoints
        ret = ret & " " & d.ToString & ControlChars.Lf
      Next

      Return ret
    End Function

  End Class
End Namespace
