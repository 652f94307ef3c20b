' Holds one chart axis's settings for a window (a label, an optional min/max scale and an optional
' tick size) and writes them out as text lines. Code in the same assembly or in derived classes
' fills the settings through SetLabel, SetScale and SetTickSize. Each setter raises a flag so that
' the getters and GetSaveStream know which values have been set. A tick size counts as usable only
' once a scale is also set, so TickSize, IsTickSizeDefined and GetSaveStream all check both flags.
Option Explicit On

Imports System.Globalization
Imports System.Text

Public MustInherit Class AxisItemBase
	Implements IDisposable

	''' <summary>
	''' xaxis2 and yaxis2 share their values with TopAxis and OverlayAxis, so a Select Case on an
	''' alias takes the same branch as the member it aliases.
	''' </summary>
	Public Enum ChartAxisId
		XAxis = 0
		YAxis = 2
		OverlayAxis = 3
		TopAxis = 1           ' Not currently supported
		xaxis2 = TopAxis
		yaxis2 = OverlayAxis
	End Enum

#Region "Member variables"
	Protected _axisId As ChartAxisId
	Protected _label As String = ""

	''' <summary>
	''' The flags, not the Double values, record whether a value was set, because the values start
	''' at 0 and 0 is also a valid scale bound.
	''' </summary>
	Protected _isTickSizeDefined As Boolean = False
	Protected _tickSize As Double

	Protected _isMethodScaleDefined As Boolean = False
	Protected _scaleMin As Double
	Protected _scaleMax As Double
	Protected _window As WindowItemBase
#End Region

#Region "constructor"

	Protected Sub New(ByVal window As WindowItemBase, ByVal axisId As ChartAxisId)
		_window = window
		_axisId = axisId
	End Sub

#End Region


#Region "Properties"

	Public ReadOnly Property Window() As WindowItemBase
		Get
			Return _window
		End Get
	End Property


	Public ReadOnly Property AxisId() As ChartAxisId
		Get
			Return _axisId
		End Get
	End Property


	Public ReadOnly Property Label() As String
		Get
			Return _label
		End Get
	End Property


	Public ReadOnly Property TickSize() As Double
		Get
			' Throws unless both the tick size and the scale have been set, so a tick set without
			' a scale is still reported as unavailable.
			If _isTickSizeDefined = False OrElse _isMethodScaleDefined = False Then
				Throw New DataManagementBaseException(DataManagementBaseExceptionType.NoTickSizeAvailable)
			End If
			Return _tickSize
		End Get
	End Property


	Public ReadOnly Property ScaleMin() As Double
		Get
			If _isMethodScaleDefined = False Then
				Throw New DataManagementBaseException(DataManagementBaseExceptionType.NoMethodScaleAvailable)
			End If
			Return _scaleMin
		End Get
	End Property


	Public ReadOnly Property ScaleMax() As Double
		Get
			If _isMethodScaleDefined = False Then
				Throw New DataManagementBaseException(DataManagementBaseExceptionType.NoMethodScaleAvailable)
			End If
			Return _scaleMax
		End Get
	End Property


#End Region

#Region "Interface Methods"

	Protected Friend Sub SetLabel(ByVal label As String)
		_label = label
	End Sub

	Protected Friend Sub SetTickSize(ByVal tickSize As Double)
		_tickSize = tickSize
		_isTickSizeDefined = True
	End Sub

	Protected Friend Sub SetScale(ByVal min As Double, ByVal max As Double)
		_scaleMin = min
		_scaleMax = max
		_isMethodScaleDefined = True
	End Sub


#End Region

#Region "read/write methods"

	''' <summary>
	''' Builds one line per value that has been set, each made of the axis letter, a key, "=" and
	''' the value, and each ended by a line feed. For example, a Y axis labelled Resp with a scale
	''' of 0 to 100 and a tick of 10 gives LLabel=Resp, LMin=0, LMax=100 and LTick=10. TopAxis, and
	''' its alias xaxis2, falls to Case Else and yields an empty string.
	''' </summary>
	Protected Friend Function GetSaveStream() As String
		Dim axisChar As Char
		Select Case _axisId
			Case ChartAxisId.XAxis
				axisChar = "B"c
			Case ChartAxisId.YAxis
				axisChar = "L"c
			Case ChartAxisId.OverlayAxis
				axisChar = "R"c
			Case Else
				Return ""
		End Select

		Dim data As New StringBuilder

		' An empty label writes no Label line.
		If _label.Length > 0 Then
			data.Append(axisChar)
			data.Append("Label=")
			data.Append(_label)
			data.Append(ControlChars.Lf)
		End If

		If _isMethodScaleDefined = True Then
			data.Append(axisChar)
			data.Append("Min=")
			' The invariant culture keeps a period as the decimal separator, so 1.5 is written as
			' 1.5 even where the local culture uses a comma.
			data.Append(_scaleMin.ToString(CultureInfo.InvariantCulture.NumberFormat))
			data.Append(ControlChars.Lf)
			data.Append(axisChar)
			data.Append("Max=")
			data.Append(_scaleMax.ToString(CultureInfo.InvariantCulture.NumberFormat))
			data.Append(ControlChars.Lf)
			' The Tick line is nested inside the scale block, so a tick size set without a scale
			' is not saved.
			If _isTickSizeDefined = True Then
				data.Append(axisChar)
				data.Append("Tick=")
				data.Append(_tickSize.ToString(CultureInfo.InvariantCulture.NumberFormat))
				data.Append(ControlChars.Lf)
			End If
		End If

		Return data.ToString
	End Function

#Region "Taken from old HPPW\Business_Objects branch"

	Public Function IsTickSizeDefined() As Boolean
		If _isMethodScaleDefined = False OrElse _isTickSizeDefined = False Then
			Return False
		Else
			Return True
		End If

	End Function

	Public Function IsMethodScaleDefined() As Boolean
		Return _isMethodScaleDefined
	End Function


#End Region

#End Region

#Region "IDisposable Support"
	Private disposedValue As Boolean = False        ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			' Only drops the reference to the window; the window itself is not disposed, because
			' the axis does not own it.
			If disposing AndAlso _window IsNot Nothing Then
				_window = Nothing
			End If
		End If
		Me.disposedValue = True
	End Sub


	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
