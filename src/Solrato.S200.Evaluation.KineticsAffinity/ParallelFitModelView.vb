' Provides a headless view for fits run outside the UI. ParallelFitView offers no chart and no
' parent form and reports itself invisible, and ParallelFitModelView hands the fitting code that
' view together with an abort flag tied to the shared cancellation.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Solrato.Math
Imports Solrato.ChartAdvanced
Imports Solrato.EvaluationFramework

Public Class ParallelFitView
    Implements IFitView

    Public ReadOnly Property Chart() As KinChartControl Implements IFitView.Chart
        Get
            Return Nothing
        End Get
    End Property

    Public Function FindParentForm() As Form Implements IFitView.FindParentForm
        Return Nothing
    End Function

    Public ReadOnly Property IsVisible() As Boolean Implements IFitView.IsVisible
        Get
            Return False
        End Get
    End Property

    Public Property TabControlVisible() As Boolean

End Class

Public Class ParallelFitModelView
    Implements IFitModelView


    Private ReadOnly _cancellation As ParallelFitCancellation

    Private ReadOnly _fitControl As IFitView


    Public Sub New(ByVal cancellation As ParallelFitCancellation)
        ' Each model view gets its own headless fit view; only the cancellation is shared between
        ' threads.
        _fitControl = New ParallelFitView()
        _cancellation = cancellation
    End Sub

    Public Property ProgressLabelText() As String Implements IFitModelView.ProgressLabelText

    Public ReadOnly Property AbortFit() As Boolean Implements IFitModelView.AbortFit
        Get
            ' Follows the shared cancellation, so a cancel from the dialog or from a failing
            ' worker shows up here for every fit in progress.
            Return _cancellation.IsCancellationRequested
        End Get
    End Property

    Public ReadOnly Property AcceptFit() As Boolean Implements IFitModelView.AcceptFit
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FitControl() As IFitView Implements IFitModelView.FitControl
        Get
            Return _fitControl
        End Get
    End Property

End Class
