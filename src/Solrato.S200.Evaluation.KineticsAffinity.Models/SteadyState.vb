' Steady-state affinity models: SteadyState loads an XML definition named after the runtime type,
' so the two fixed-Rmax subclasses, whose constructors only chain to it, each load their own file.
' DisplayChart first draws the base chart, then adds vertical KD markers: one shared marker when
' there is a single subset or KD is global, otherwise one per subset. Each marker is labelled with
' its value to four significant digits, and DisplayKDLine colours it red when quality indicators
' are enabled and KD exceeds half the level passed to it.
Imports Solrato.Math
Imports Solrato.Framework
Imports Solrato.S200.SharedModules
Imports System.Drawing
Imports System.Globalization
Imports System.Math
Imports System.Resources
Imports System.Xml.XPath


Public Class SteadyStateFixedRmaxMulti
    Inherits SteadyState

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Protected Methods "

    Protected Overrides Function Clone() As ModelBase
        Dim result As New SteadyStateFixedRmaxMulti
        MyBase.Clone(result)
        Return result
    End Function

#End Region

End Class


Public Class SteadyStateFixedRmax
    Inherits SteadyState

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Protected Methods "

    Protected Overrides Function Clone() As ModelBase
        Dim result As New SteadyStateFixedRmax
        MyBase.Clone(result)
        Return result
    End Function

#End Region

End Class


Public Class SteadyState
    Inherits ModelAffinityPreDefined

#Region " Public Methods "

    Public Sub New()
        ' GetType gives the runtime type, so a SteadyStateFixedRmax instance reads
        ' SteadyStateFixedRmax.xml here.
        MyBase.ReadFromXML(MyBase.GetType(), MyBase.GetType().Name & ".xml")
    End Sub

#End Region

#Region " Protected Methods "

    Protected Overrides Function Clone() As ModelBase
        Dim result As New SteadyState
        MyBase.Clone(result)
        Return result
    End Function

    Public Overrides Sub DisplayChart(ByVal kinChartControl As KinChartControl)
        Dim concArray() As Double = Nothing
        Dim ResponseArray() As Double = Nothing
        Dim i As Integer

        Dim YValue As Double
        Dim SteadyState As Double

        Dim lblBase As String
        Dim lbl As String

        MyBase.DisplayChart(kinChartControl)
        kinChartControl.BeginUpdate()

        ' analyte identifiers
        lblBase = "KD"
        Dim tPItem As TemplateParameterItem = GetTemplateParameter(lblBase, False)
        If tPItem Is Nothing Then 'try with "KD1" e.g. for steadystate fixed Rmax
            lblBase = "KD1"
            tPItem = GetTemplateParameter(lblBase, False)
        End If

        ' Or evaluates both operands, so IsGlobal is read even when there is only one subset.
        If _curveSet.NoSubsets = 1 Or tPItem.IsGlobal Then

            ' The shared level is the largest last response over all subsets; for example, last
            ' values of 80 and 120 give 120.
            SteadyState = Double.MinValue

            Dim sItem As SampleSubSetItem
            For Each sItem In _curveSet
                sItem.GetResponseVsMolarConcentration(concArray, ResponseArray)
                SteadyState = Max(SteadyState, ResponseArray(ResponseArray.Length - 1))
            Next

            If _parameters.Count > 0 Then

                ' A single or global KD is taken from parameter set 0.
                YValue = GetParameterValue(0, lblBase)
                lbl = lblBase & "=" & NumberFormatter.FormatToSignificantDigits(YValue, 4, NumberFormatInfo.CurrentInfo) + " M"

                DisplayKDLine(kinChartControl, YValue, SteadyState, lbl)
            End If
        Else
            i = 0
            Dim sItem As SampleSubSetItem
            For Each sItem In _curveSet
                sItem.GetResponseVsMolarConcentration(concArray, ResponseArray)
                ' In the per-subset branch, each marker uses that subset's own last response
                ' instead of the maximum.
                SteadyState = ResponseArray(ResponseArray.Length - 1)

                If _parameters.Count > 0 Then

                    YValue = GetParameterValue(i, lblBase)
                    lbl = "Curve " & (i + 1).ToString & ": " & lblBase & "=" & NumberFormatter.FormatToSignificantDigits(YValue, 4, NumberFormatInfo.CurrentInfo) + " M"
                    DisplayKDLine(kinChartControl, YValue, SteadyState, lbl)
                    ' i advances only when parameters exist, so parameter set i lines up with the
                    ' i-th subset in enumeration order.
                    i += 1
                End If
            Next
        End If

        ' The legend is shown only for more than one subset.
        kinChartControl.DisplayLegend = (_curveSet.NoSubsets > 1)
        kinChartControl.EndUpdate()
    End Sub

#End Region

#Region " Private Methods "

    Private Sub DisplayKDLine(ByVal kinChartControl As KinChartControl, ByVal KD As Double, ByVal maxConc As Double, ByVal toolTip As String)

        Dim c As Color = Color.Black
        ' A marker turns red only when quality indicators are on and KD is above half of maxConc;
        ' with maxConc 100, KD 60 is red and KD 40 stays black.
        If KD > (maxConc / 2) AndAlso DisplayQualityIndicators Then
            c = Color.Red
        End If

        ' Nothing is drawn unless result indicators are enabled, whatever colour was chosen.
        If DisplayResultIndicators Then
            kinChartControl.CreateFixedVerticalCursor(KD, c, False, toolTip)
        End If

    End Sub

#End Region

End Class
