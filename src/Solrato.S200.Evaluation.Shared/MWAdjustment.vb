' Groups the per-curve molecular weight adjustments of one report-point adjustment.
' PerformAdjustment runs each curve, becomes active when any curve succeeds, and collects failures
' into ErrorMessage.
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement

Public Class MWAdjustment
    Inherits AdjustmentBase

    Public Sub New(ByVal reportPointAdjustment As ReportPointAdjustment)
        MyBase.New(reportPointAdjustment, AdjustmentType.MWAdjustment)
        Me.Name = "Molecular Weight Adjustment"
    End Sub

    Friend Overrides Sub InitalizeSpecific()

    End Sub

    ''' <summary>
    ''' Returns False for any cycles, so cycle changes never flag this adjustment.
    ''' </summary>
    Public Overrides Function AffectsAdjustment(ByVal currentCycles As System.Collections.Generic.IEnumerable(Of CycleItem)) As Boolean
        Return False
    End Function

    Friend Overrides Sub AddSettingsInfo(ByVal settingsInfo As System.Text.StringBuilder)
        If Me.IsActive Then
            settingsInfo.Append(Me.Name & Environment.NewLine & Environment.NewLine)
        End If
    End Sub

    Public Overrides Function PerformAdjustment() As Boolean

        Me.ErrorMessage = New Text.StringBuilder
        Dim valid As Boolean = False

        ' Each value is cast to MWCurveAdjustment. Example: with three curves where one succeeds,
        ' the result is True and ErrorMessage holds the header once plus two curve messages.
        For Each curveAdjustment As MWCurveAdjustment In Me.CurveAdjustments.Values
            curveAdjustment.PerformMWAdjustment()

            If curveAdjustment.IsValid Then
                valid = True
            Else
                If Me.ErrorMessage.Length = 0 Then
                    Me.ErrorMessage.AppendLine("Failed to calculate Molecular Weight Adjustment")
                End If
                Me.ErrorMessage.AppendLine(curveAdjustment.ErrorMessage)
            End If
        Next

        ' A run with no successful curve, or no curves at all, deactivates the adjustment.
        Me.IsActive = valid

        Return valid

    End Function

    Friend Overrides Sub Save(ByVal section As XmlManagement.XmlSection)
        MyBase.Save(section)
    End Sub

    Friend Overrides Sub Open(ByVal section As XmlManagement.XmlSection)
        MyBase.Open(section)
    End Sub
End Class
