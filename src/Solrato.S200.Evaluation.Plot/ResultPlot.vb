' Plot variant for result views that keeps cycle inclusion on the ResultPlotCurve entries of the
' plot settings. Including or excluding a cycle sets the local exclusion flag of its curves and
' then refreshes the plot while keeping the variable selection.
Imports System
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.ConfigurationManagement
Imports Solrato.Math
Imports BchartLib


Public Class ResultPlot
    Inherits Plot

    Public Sub New()

        MyBase.New()
        EvaluationPlotType = EvaluationPlotType.ResultPlot

    End Sub

    Protected Overrides Sub OnUpdate(ByVal type As UpdateType)
    End Sub

#Region " Overridden measurement method "

    Friend Overrides Function IsCycleIncluded(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As Boolean

        Return ResultPlotCurve.IsIncluded(Me.PlotSettings.ResultPlotCurves, fileNumber, cycleNumber)

    End Function

    Protected Overrides Sub SetCycleIncludeState(ByVal isIncluded As Boolean, ByVal fileNumber As Integer, ByVal cycleNumber As Integer)
        ' Every curve of the given file and cycle is updated, since one cycle can have several
        ' result curves.
        Dim curves As IEnumerable(Of ResultPlotCurve) = (From c In PlotSettings.ResultPlotCurves Where c.CycleNo = cycleNumber AndAlso c.FileNo = fileNumber)
        For Each cycle As ResultPlotCurve In curves
            cycle.IsLocallyExcluded = Not isIncluded
        Next
    End Sub

    ''' <summary>
    ''' Only refreshes this plot, keeping the current variable selection.
    ''' </summary>
    Protected Overrides Sub TellEvaluationManagerThatCycleIncludeStateIsChanged()
        Me.OnUpdateKeepVariableSelection()
    End Sub

    Protected Overrides Function IncludeGloballyExcludedReportPoints() As Boolean
        Return False
    End Function

#End Region

#Region " Overridden scaling methods "

    Protected Overrides Function DisplayModalPlotEditDialog(ByVal parent As Form) As Boolean

        ' A new result view window is created only when the edit dialog returns OK.
        If ShowPlotWindowModal(parent) <> DialogResult.OK Then

            Return False

        Else
            Me.CreateNewResultViewPlotWindow()
            Return True

        End If

    End Function

#End Region

    Friend Overrides Function GetDefaultSelectedCycleTypes() As CycleASP

        ' Xor toggles the Sensor flag: if the base selection contains it, it is removed, and if
        ' not, it is added.
        Return MyBase.GetDefaultSelectedCycleTypes() Xor CycleASP.Sensor

    End Function

    Protected Overrides Function GetCurvesForDataSelection() As List(Of String)
        Return GetCurvesForSelectedCurves()
    End Function

    Protected Overrides Sub OnShowResults(ByVal MDIParent As MdiParentBaseForm)
        ' Marks the plot as a result view before the base class shows it.
        SetIsResultView()
        MyBase.OnShowResults(MDIParent)
    End Sub

End Class
