' Implements the capture adjustment on top of AdjustmentBase. PerformAdjustment runs each
' CaptureCurveAdjustment held in the base's CurveAdjustments. It marks the adjustment active only
' if at least one curve yields a valid point, and it collects the failing curves' messages under
' one shared header. Beyond the base, it has no type-specific initialization or persisted state.
Imports System.Text

''' <summary>
''' Captuer Adjustment.
''' </summary>
Public Class CaptureAdjustment
    Inherits AdjustmentBase

    Private Const _BLANK_SUBTRACTION_XML_SECTION As String = "blankSubtractionXmlSection"

    Public Sub New(ByVal reportPointAdjustment As ReportPointAdjustment)
        MyBase.New(reportPointAdjustment, AdjustmentType.CaptureAdjustment)
        Name = "Capture Adjustment"
    End Sub

    Friend Overrides Sub InitalizeSpecific()
    End Sub

    Public Overrides Function AffectsAdjustment(ByVal currentCycles As System.Collections.Generic.IEnumerable(Of Solrato.Data.EvaluationDataManagement.CycleItem)) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Do nothing if the adjustment is not active.
    ''' </summary>
    ''' <param name="settingsInfo"></param>
    Friend Overrides Sub AddSettingsInfo(ByVal settingsInfo As System.Text.StringBuilder)
        ' The settings summary gets only the name and a blank line, and nothing at all while
        ' inactive.
        If MyBase.IsActive Then
            settingsInfo.Append(Me.Name + Environment.NewLine + Environment.NewLine)
        End If
    End Sub

    Public Overrides Function PerformAdjustment() As Boolean
        ' A fresh builder on each run keeps messages from piling up across repeated runs.
        ErrorMessage = New StringBuilder
        Dim atLeastOneCurveCalculated As Boolean = False
        ' The typed loop variable converts every value, so a curve adjustment of any other type
        ' throws InvalidCastException here.
        For Each curveAdjustment As CaptureCurveAdjustment In CurveAdjustments.Values
            curveAdjustment.PerformCaptureAdjustment()

            If curveAdjustment.IsValid Then
                atLeastOneCurveCalculated = True
            Else
                ' The header is written once, before the first failure; two failing curves A and B
                ' give the header, then A's message, then B's.
                If ErrorMessage.Length = 0 Then
                    ErrorMessage.AppendLine("Failed to calculate Capture Adjustment")
                End If
                ErrorMessage.AppendLine(curveAdjustment.ErrorMessage)
            End If
        Next

        ' With no curves, or with every curve failing, the adjustment switches itself off.
        IsActive = atLeastOneCurveCalculated
        Return atLeastOneCurveCalculated
    End Function

    Friend Overrides Sub Save(section As XmlManagement.XmlSection)
        MyBase.Save(section)
    End Sub

    Friend Overrides Sub Open(section As XmlManagement.XmlSection)
        MyBase.Open(section)
    End Sub

End Class
