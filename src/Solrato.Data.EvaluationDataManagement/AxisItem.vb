' Wraps one axis of a chart window, exposing the base class's label, scale and tick setters to
' this assembly and loading those settings from one run of a result block.
Option Strict On
Option Explicit On 
Imports Solrato.Data.DataManagementBase

Public Class AxisItem
    Inherits AxisItemBase

    Sub New(ByVal window As WindowItem, ByVal axisId As ChartAxisId)
        MyBase.New(window, axisId)
    End Sub

    Friend Overloads Sub SetLabel(ByVal label As String)
        MyBase.SetLabel(label)
    End Sub

    Friend Overloads Sub SetScale(ByVal min As Double, ByVal max As Double)
        MyBase.SetScale(min, max)
    End Sub

    Friend Overloads Sub SetTickSize(ByVal tickSize As Double)
        MyBase.SetTickSize(tickSize)
    End Sub

    ''' <summary>
    ''' A value of -1 from dRFGetRunAxis means unset. Tick size is applied only when it is not -1,
    ''' and scale only when both min and max differ from -1, so min 0 with max -1 leaves the earlier
    ''' scale state. A non-zero return clears the label and both defined flags without throwing.
    ''' </summary>
    Friend Sub LoadFromResultFile(ByVal resultBlockHandle As Integer, ByVal runIndex As Integer)
        Dim Name As String
        Dim TickSize As Double
        Dim MethodMin As Double
        Dim MethodMax As Double
        Dim RC As Integer
        Name = New String(ControlChars.NullChar, 33)
        RC = dRFGetRunAxis(resultBlockHandle, runIndex, CInt(_axisId), Name, Name.Length, MethodMin, MethodMax, TickSize)
        If RC = 0 Then
            _label = Trim(DataManagementBase.Util.Convert2BasicString(Name))
            If Not TickSize = -1 Then
                SetTickSize(TickSize)
            End If
            If Not MethodMin = -1 AndAlso Not MethodMax = -1 Then
                SetScale(MethodMin, MethodMax)
            End If
        Else
            _label = ""
            _isTickSizeDefined = False
            _isMethodScaleDefined = False
        End If
    End Sub

End Class
