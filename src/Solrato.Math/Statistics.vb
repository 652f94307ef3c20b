' Descriptive statistics over Double arrays. Each function rejects a null or empty array and any
' NaN or infinite element with BadInData. All but Median also turn a NaN or infinite result into
' CalculationFailed. SD and CV are built on Sum, Average and SquareSum, so they inherit those
' checks.
Option Strict On
Imports System.Math

' Math functions

Public Module Statistics
	
	Public Function Average(ByVal values() As Double) As Double
		Dim answer As Double = 0
		If ((values Is Nothing) _
					OrElse (values.Length = 0)) Then
			Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
		Else
			Dim d As Double
			For Each d In values
				If ((Double.IsInfinity(d) Or Double.IsNaN(d))) Then
					Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
				Else
					answer = (answer + d)
				End If
			Next d
			' The sum can overflow to infinity even from finite inputs, e.g. two values of
			' Double.MaxValue, which ends as CalculationFailed.
			answer = (answer / values.Length)
			If ((Double.IsInfinity(answer) Or Double.IsNaN(answer))) Then
				Throw New SolratoMathException(SolratoMathExceptionType.CalculationFailed)
			End If
			Return answer
		End If
	End Function
	
	Public Function Median(ByVal values() As Double) As Double
		If ((values Is Nothing) _
					OrElse (values.Length = 0)) Then
			Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
		Else
			Dim d As Double
			For Each d In values
				If ((Double.IsInfinity(d) Or Double.IsNaN(d))) Then
					Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
				End If
			Next d
			If (values.Length = 1) Then
				Return values(0)
			ElseIf (values.Length = 2) Then
				Return ((values(0) _
							+ values(1)) / 2)
			Else
				' A copy is sorted, so the caller's array keeps its order. {3,1,4,2} sorts to
				' {1,2,3,4}, giving i = 1 and (2+3)/2 = 2.5, while {5,1,3} gives the middle
				' element 3.
				Dim newArray(values.Length - 1) As Double
				Array.Copy(values, newArray, newArray.Length)
				Array.Sort(newArray)
				Dim i As Integer
				If ((newArray.Length Mod 2) = 0) Then
					i = ((newArray.Length _
								\ 2) - 1)
					Return ((newArray(i) _
								+ newArray((i + 1))) / 2)
				Else
					i = (newArray.Length \ 2)
					Return newArray(i)
				End If
			End If
		End If
	End Function
	
	Public Function Sum(ByVal values() As Double) As Double
		Dim answer As Double = 0
		If ((values Is Nothing) _
					OrElse (values.Length = 0)) Then
			Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
		Else
			Dim d As Double
			For Each d In values
				If ((Double.IsInfinity(d) Or Double.IsNaN(d))) Then
					Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
				Else
					answer = (answer + d)
				End If
			Next d
			If ((Double.IsInfinity(answer) Or Double.IsNaN(answer))) Then
				Throw New SolratoMathException(SolratoMathExceptionType.CalculationFailed)
			End If
			Return answer
		End If
	End Function
	
	Public Function SquareSum(ByVal values() As Double) As Double
		Dim answer As Double = 0
		If ((values Is Nothing) _
					OrElse (values.Length = 0)) Then
			Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
		Else
			Dim d As Double
			For Each d In values
				If ((Double.IsInfinity(d) Or Double.IsNaN(d))) Then
					Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
				Else
					answer = (answer + (d * d))
				End If
			Next d
			If ((Double.IsInfinity(answer) Or Double.IsNaN(answer))) Then
				Throw New SolratoMathException(SolratoMathExceptionType.CalculationFailed)
			End If
			Return answer
		End If
	End Function
	
	''' <summary>
	''' Sample standard deviation from sqrt((N·Σx² − (Σx)²) / (N(N−1))). For {2,4}: 2·20 − 36 = 4,
	''' 4/2 = 2, result ≈ 1.414. At least two values are required.
	''' </summary>
	Public Function SD(ByVal values() As Double) As Double
		Dim averageValue As Double
		Dim N As Integer = 0
		averageValue = 0
		Dim sumSquare As Double
		Dim sumValue As Double = 0
		Dim squareSumValue As Double = 0
		sumSquare = 0
		Dim answer As Double = 0
		' Enough data?
		If ((values Is Nothing) _
					OrElse (values.Length = 0)) Then
			Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
		End If
		If (values.Length < 2) Then
			Throw New SolratoMathException(SolratoMathExceptionType.BadInData)
		End If
		N = values.Length
		sumValue = Sum(values)
		averageValue = Average(values)
		squareSumValue = SquareSum(values)
		sumSquare = (((N * squareSumValue) _
					- ((sumValue _
					^ 2))))
		' Identical values such as {3,3} give 0 here and so raise CalculationFailed instead of
		' returning 0.
		If (sumSquare <= 0) Then
			Throw New SolratoMathException(SolratoMathExceptionType.CalculationFailed)
		End If
		answer = Sqrt((sumSquare / (N * (N - 1))))
		If ((Double.IsInfinity(answer) Or Double.IsNaN(answer))) Then
			Throw New SolratoMathException(SolratoMathExceptionType.CalculationFailed)
		End If
		Return answer
	End Function
	
	''' <summary>
	''' Coefficient of variation as a percentage, |SD/mean|·100; {2,4} gives 1.414/3·100 ≈ 47.1. A
	''' mean of 0 yields an infinite or NaN result, which raises CalculationFailed.
	''' </summary>
	Public Function CV(ByVal values() As Double) As Double
		Dim averageValue As Double = 0
		Dim stdDev As Double = 0
		Dim answer As Double = 0
		averageValue = Average(values)
		stdDev = SD(values)
		answer = Abs(((stdDev / averageValue) _
						* 100))
		If ((Double.IsInfinity(answer) Or Double.IsNaN(answer))) Then
			Throw New SolratoMathException(SolratoMathExceptionType.CalculationFailed)
		End If
		Return answer
	End Function
End Module
