' Base for curve-fitting models driven through the native Bmath2 fitter; subclasses supply how a
' fitted curve is evaluated and exported. Parameters and curves are collected while no fit runs.
' BeginFit hands the model text, the parameter list and each curve's points and start values to
' mFitBegin and mFitAdd, then switches to fit mode. The caller then calls DoIteration repeatedly,
' where True means converged. UpdateParameterValues can copy interim results into the FitCurve
' objects, and EndFit copies the final values and leaves fit mode. Positions in the parameter and
' curve lists are the indexes the native side uses.
Imports System.Collections.Generic
Imports Solrato.Math.ModelFit

Namespace ModelFit
	
	Public MustInherit Class ModelBase
		
		''' <summary>
		''' Passed to mFitBegin, and decides whether CreateParameterDescription puts the variable
		''' first.
		''' </summary>
		Private _type As ModelType
		
		Protected _expression As String
		
		Protected _variable As String
		
		Protected _parameters As List(Of ModelParameter)
		
		Protected _curves As List(Of FitCurve)
		
		''' <summary>
		''' Set by UpdateParameterValues: the name, new value and size of the largest relative
		''' parameter change over all curves in that update.
		''' </summary>
		Private _maxRelativeChangeParameter As String
		
		Private _maxRelativeChangeValue As Double
		
		Private _maxRelativeChangeParameterValue As Double
		
		''' <summary>
		''' Refreshed from mFitGetChi2 at the end of every UpdateParameterValues.
		''' </summary>
		Private _chi2 As Double
		
		Private _noIterations As Integer
		
		Private _fittingSuccessful As Boolean
		
		''' <summary>
		''' Fit from a successful mFitBegin until EndFit. AddParameter, AddCurve and BeginFit refuse
		''' to run in Fit, and the fit-reading methods refuse to run outside it.
		''' </summary>
		Private _mode As Mode
		
		Private Const _ACCEPT As Double = 0.005
		
		Private Const _STEP_LENGTH As Integer = 1
		
		Private Const _MAX_TIME As Integer = -1
		
		Public MustOverride Function BChart5Expression(ByVal curveIndex As Integer) As String
		
		Public MustOverride Function Calculate(ByVal curveIndex As Integer, ByVal xArray() As Double) As Double()
		
		Protected Sub New(ByVal type As ModelType, ByVal expression As String, ByVal variable As String)
			MyBase.New
			_type = type
			_expression = expression
			_variable = variable
			_parameters = New List(Of ModelParameter)
			_curves = New List(Of FitCurve)
			_mode = Mode.NoFit
		End Sub
		
		''' <summary>
		''' Names must be unique ignoring case, so adding "KA" after "ka" throws
		''' ParameterAlreadyExists. The order of adding sets each parameter's index for the native
		''' calls.
		''' </summary>
		Public Sub AddParameter(ByVal name As String, ByVal fit As ParameterFit, ByVal positive As Boolean)
			' Verify state.
			If (_mode = Mode.Fit) Then
				Throw New SolratoMathException(SolratoMathExceptionType.FitInProgress)
			End If
			' Verify name not already in use.
			Dim parameter As ModelParameter
			For Each parameter In _parameters
				If name.Equals(parameter.Name, StringComparison.InvariantCultureIgnoreCase) Then
					Throw New SolratoMathException(SolratoMathExceptionType.ParameterAlreadyExists)
				End If
			Next parameter
			_parameters.Add(New ModelParameter(name, fit, positive))
		End Sub
		
		Public Sub AddCurve(ByVal curve As FitCurve)
			If (_mode = Mode.Fit) Then
				Throw New SolratoMathException(SolratoMathExceptionType.FitInProgress)
			End If
			_curves.Add(curve)
		End Sub
		
		Public Sub BeginFit()
			If (_mode = Mode.Fit) Then
				Throw New SolratoMathException(SolratoMathExceptionType.FitInProgress)
			End If
			Dim noCurves As Integer = _curves.Count
			Dim noRestartPoints As Integer
			Dim restartPoints() As Double
			' Perform the BMM function
			Dim parameterDescription As String
			Dim retValue As Integer
			' Holds one fit code per parameter. typeArray(0) is passed as the start of the array,
			' so the model needs at least one parameter.
			Dim typeArray(_parameters.Count - 1) As Integer
			Dim i, j As Integer
			For i = 0 To (_parameters.Count - 1)
				typeArray(i) = _parameters(i).Fit
			Next i
			parameterDescription = CreateParameterDescription
			retValue = Bmath2.mFitBegin(_type, _expression, parameterDescription, noCurves, _parameters.Count, typeArray(0))
			' The mode is still NoFit when mFitBegin fails, so parameters and curves can still be
			' added and BeginFit called again.
			If (retValue <> 0) Then
				Select Case retValue
					Case Bmath2.BME_2MANYPRMS
						Throw New SolratoMathException(SolratoMathExceptionType.TooManyParameters)
					Case Bmath2.BME_2MANYCRVS
						Throw New SolratoMathException(SolratoMathExceptionType.TooManyCurves)
					Case Else
						Throw New BMath2Exception("mFitBegin", retValue)
				End Select
			End If
			_mode = Mode.Fit
			Dim curve As FitCurve
			For Each curve In _curves
				' Create start parameterArray.
				Dim parameterArray(_parameters.Count - 1) As Double
				For i = 0 To (_parameters.Count - 1)
					' Start values come from the curve's own parameter values, looked up by name
					' in model parameter order.
					parameterArray(i) = curve(_parameters(i).Name)
				Next i
				' With no restart points a one-element zero array is still built, so
				' restartPoints(0) can be passed along with a count of 0.
				If (curve.NoRestartPoints = 0) Then
					noRestartPoints = 0
					ReDim restartPoints(0)
					restartPoints(0) = 0
				Else
					noRestartPoints = curve.NoRestartPoints
					ReDim restartPoints(noRestartPoints - 1)
					For j = 0 To (noRestartPoints - 1)
						restartPoints(j) = curve.RestartPoints(j)
					Next j
				End If
				Dim xArray As Handle = New Handle(curve.XArray)
				Dim yArray As Handle
				' If wrapping the y values fails, the x handle already created is freed before
				' rethrowing. After this point, the Finally frees both handles whether mFitAdd
				' succeeds or not.
				Try
					yArray = New Handle(curve.YArray)
				Catch
					xArray.Free()
					Throw
				End Try
				Try
					' The x handle's point count is given for both arrays, so the y array is read
					' for the same number of points.
					retValue = Bmath2.mFitAdd(xArray.NoPoints, xArray.HandleValue, yArray.HandleValue, noRestartPoints, restartPoints(0), _
							_parameters.Count, parameterArray(0))
					If (retValue <> 0) Then
						Throw New BMath2Exception("mFitAdd", retValue)
					End If
				Finally
					xArray.Free()
					yArray.Free()
				End Try
			Next curve
		End Sub
		
		''' <summary>
		''' Runs one native iteration. Code 0 means not yet converged and returns False; 1 means
		''' converged, marks the fit successful and returns True. Both copy the iteration count to
		''' noInterations, and any other code throws.
		''' </summary>
		Public Function DoIteration(ByRef noInterations As Integer) As Boolean
			If (_mode <> Mode.Fit) Then
				Throw New SolratoMathException(SolratoMathExceptionType.NoFitInProgress)
			End If
			Dim retValue As Integer = Bmath2.mFitDoIteration(_noIterations)
			Select Case retValue
				Case 0
					noInterations = _noIterations
					Return False
				Case 1
					noInterations = _noIterations
					_fittingSuccessful = True
					Return True
				Case Bmath2.BME_FPE
					Throw New SolratoMathException(SolratoMathExceptionType.FloatingPointException)
				Case Else
					Throw New BMath2Exception("mFitDoIteration", retValue)
			End Select
		End Function
		
		''' <summary>
		''' Results are read through UpdateParameterValues before mFitEnd, while the mode is still
		''' Fit, which that method requires. Only negative mFitEnd codes count as errors.
		''' </summary>
		Public Sub EndFit()
			If (_mode <> Mode.Fit) Then
				Throw New SolratoMathException(SolratoMathExceptionType.NoFitInProgress)
			End If
			' Update parameterValues.
			UpdateParameterValues
			' Perform the BMM function.
			Dim i As Integer
			Dim retValue As Integer = Bmath2.mFitEnd(i)
			If (retValue < 0) Then
				Throw New BMath2Exception("mFitEnd", retValue)
			End If
			_mode = Mode.NoFit
		End Sub
		
		Public Sub UpdateParameterValues()
			Dim i As Integer
			Dim parameter As FitCurveParameter
			Dim value As Double
			Dim relativeChange As Double
			Dim curve As FitCurve
			' Verify state.
			If (_mode <> Mode.Fit) Then
				Throw New SolratoMathException(SolratoMathExceptionType.NoFitInProgress)
			End If
			' Reset values.
			_maxRelativeChangeParameter = ""
			' The empty name and NaN value remain if no parameter changed, or if every previous
			' value was 0.
			_maxRelativeChangeParameterValue = Double.NaN
			_maxRelativeChangeValue = 0
			' Update parameters.
			For i = 0 To (_curves.Count - 1)
				Dim j As Integer
				curve = _curves.Item(i)
				' Get current value of parameters and standard error for curve.
				Dim prmArray(_parameters.Count - 1) As Double
				' The native curve index i matches the order in which BeginFit added the curves.
				Dim retValue As Integer = Bmath2.mFitGetPrms(i, _parameters.Count, prmArray(0))
				If (retValue <> 0) Then
					Throw New BMath2Exception("mFitGetPrms", retValue)
				End If
				Dim stdErrArray(_parameters.Count - 1) As Double
				retValue = Bmath2.mFitGetStdErr(i, _parameters.Count, stdErrArray(0))
				If (retValue <> 0) Then
					Throw New BMath2Exception("mFitGetStdErr", retValue)
				End If
				For j = 0 To (_parameters.Count - 1)
					parameter = curve.Parameter(_parameters(j).Name)
					value = parameter.Value
					parameter.Value = prmArray(j)
					' Relative change is skipped when the old value is 0 to avoid dividing by
					' zero; e.g. 2.0 changing to 2.5 gives 0.25.
					If (value <> 0) Then
						relativeChange = System.Math.Abs(((parameter.Value - value) / value))
						If (relativeChange > _maxRelativeChangeValue) Then
							_maxRelativeChangeParameter = _parameters(j).Name
							_maxRelativeChangeParameterValue = parameter.Value
							_maxRelativeChangeValue = relativeChange
						End If
					End If
					parameter.StandardError = stdErrArray(j)
				Next j
			Next i
			Dim retValue0 As Integer = 0
			retValue0 = Bmath2.mFitGetChi2(_chi2)
			If (retValue0 <> 0) Then
				Throw New BMath2Exception("mFitGetChi2", retValue0)
			End If
		End Sub
		
		''' <summary>
		''' Default property, so Me(i) yields curve i's parameter list. Unlike the Get methods, it
		''' does not call VerifyCurveIndex.
		''' </summary>
		Default Public ReadOnly Property Parameters(ByVal curveIndex As Integer) As List(Of FitCurveParameter)
			Get
				Return _curves.Item(curveIndex).Parameters
			End Get
		End Property
		
		Public ReadOnly Property Chi2() As Double
			Get
				Return _chi2
			End Get
		End Property
		
		Protected Sub VerifyCurveIndex(ByVal curveIndex As Integer)
			If ((curveIndex < 0) _
						Or (curveIndex > (_curves.Count - 1))) Then
				Throw New ArgumentException("Invalid curve index.")
			End If
		End Sub
		
		''' <summary>
		''' Joins parameter names with ';' and, for Expression and ODE models, puts the variable
		''' first. Variable "t" with "ka" and "kd" gives "t;ka;kd", while a RIODE model gets
		''' "ka;kd".
		''' </summary>
		Protected Overridable Function CreateParameterDescription() As String
			Dim answer As String = ""
			Dim i As Integer
			For i = 0 To (_parameters.Count - 1)
				If (i > 0) Then
					answer = (answer & ";")
				End If
				answer = (answer & _parameters.Item(i).Name)
			Next i
			If ((_type = ModelType.Expression) _
						Or (_type = ModelType.ODE)) Then
				answer = (_variable & (";" & answer))
			End If
			Return answer
		End Function
		
		''' <summary>
		''' Linear search by name through the curve's parameters; an unknown name throws
		''' ArgumentException.
		''' </summary>
		Public Function GetParameterValue(ByVal curveIndex As Integer, ByVal parameterName As String) As Double
			Me.VerifyCurveIndex(curveIndex)
			Dim parameter As FitCurveParameter
			For Each parameter In Me(curveIndex)
				If (parameter.Name = parameterName) Then
					Return parameter.Value
				End If
			Next parameter
			Throw New ArgumentException(("No parameter with name '" _
							+ (parameterName + "' exists.")))
		End Function
		
		Public Function GetParameterStandardError(ByVal curveIndex As Integer, ByVal parameterName As String) As Double
			Me.VerifyCurveIndex(curveIndex)
			Dim parameter As FitCurveParameter
			For Each parameter In Me(curveIndex)
				If (parameter.Name = parameterName) Then
					Return parameter.StandardError
				End If
			Next parameter
			Throw New ArgumentException(("No parameter with name '" _
							+ (parameterName + "' exists.")))
		End Function
		
		''' <summary>
		''' A curve's start and end times are its XMin and XMax.
		''' </summary>
		Public Function GetCurveStartTime(ByVal curveIndex As Integer) As Double
			Me.VerifyCurveIndex(curveIndex)
			Return _curves.Item(curveIndex).XMin
		End Function
		
		Public Function GetCurveEndTime(ByVal curveIndex As Integer) As Double
			Me.VerifyCurveIndex(curveIndex)
			Return _curves.Item(curveIndex).XMax
		End Function
		
		''' <summary>
		''' Scans every parameter of every curve for the largest absolute RelativeChange. The name
		''' and value arguments keep their incoming contents if no change exceeds 0.
		''' </summary>
		Public Sub MaxRelativeChange(ByRef parameterName As String, ByRef parameterValue As Double, ByRef parameterRelativeChange As Double)
			parameterRelativeChange = 0
			Dim i As Integer
			For i = 0 To (_curves.Count - 1)
				Dim parameter As FitCurveParameter
				For Each parameter In Me(i)
					If (System.Math.Abs(parameter.RelativeChange) > parameterRelativeChange) Then
						parameterName = parameter.Name
						parameterValue = parameter.Value
						parameterRelativeChange = System.Math.Abs(parameter.RelativeChange)
					End If
				Next parameter
			Next i
		End Sub
		
		Public ReadOnly Property NoCurves() As Integer
			Get
				Return _curves.Count
			End Get
		End Property
		
		Private Enum Mode
			
			NoFit
			
			Fit
		End Enum
	End Class
	
End Namespace
