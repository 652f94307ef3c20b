' Shows one status indicator as a status bar panel and keeps the panel text in step with it. The
' constructor chooses sizing and drawing style from the indicator type and sets the first text.
' After that, each IndicatorUpdated event refreshes the text, and any error during that refresh is
' shown against the parent form.
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports System.Windows.Forms
Imports Solrato.ExceptionManagement
Imports System.Timers

Public Class IndicatorStatusBarPanel
    Inherits StatusBarPanel

    Private WithEvents _statusIndicator As StatusIndicatorItem
    Private _parent As Form

    Friend Sub New(ByVal parent As Form, ByVal indicator As StatusIndicatorItem, ByVal panelSize As StatusBarPanelAutoSize)
        MyBase.New()
        _parent = parent
        _statusIndicator = indicator

        ' Info and OnOff panels size to their text, Progress panels stretch to fill the remaining
        ' width, and OnOff and Progress panels are owner drawn.
        Select Case indicator.Type
            Case StatusIndicatorType.Info
                AutoSize = StatusBarPanelAutoSize.Contents
            Case StatusIndicatorType.OnOff
                AutoSize = StatusBarPanelAutoSize.Contents
                Style = StatusBarPanelStyle.OwnerDraw
            Case StatusIndicatorType.Progress
                Style = StatusBarPanelStyle.OwnerDraw
                AutoSize = StatusBarPanelAutoSize.Spring
        End Select

        UpdateIndicator()

    End Sub

    Friend ReadOnly Property StatusIndicator() As StatusIndicatorItem
        Get
            Return _statusIndicator
        End Get
    End Property

    Private Sub _statusIndicator_IndicatorUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _statusIndicator.IndicatorUpdated
        Try
            UpdateIndicator()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_parent, ex)
        End Try

    End Sub

    ''' <summary>
    ''' A Progress panel shows its number as text, so a progress of 40 becomes "40"; the other types
    ''' copy the indicator text.
    ''' </summary>
    Private Sub UpdateIndicator()

        Select Case _statusIndicator.Type
            Case StatusIndicatorType.Info
                Text = _statusIndicator.Text
            Case StatusIndicatorType.OnOff
                Text = _statusIndicator.Text
            Case StatusIndicatorType.Progress
                Text = _statusIndicator.Progress.ToString()
        End Select

    End Sub
End Class
