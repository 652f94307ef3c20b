' Modal progress dialog that runs a ParallelFit on a BackgroundWorker the first time it is
' activated and closes itself when the fits end. A private state tracks Running,
' CancellationRequested and Completed. Closing while running asks whether to abort, and closing
' after an abort is refused until the workers have stopped. Each finished model is posted back to
' the UI thread, appends its message to the caller's StringBuilder and advances the progress bar.
' After a normal finish a second worker waits one second before closing; after an abort a notice
' is placed at the start of the message text.
Imports System.ComponentModel
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.EvaluationFramework
Imports System

''' <exception cref="ArgumentNullException"> <paramref name="parallelFitModels"> is a null reference. </paramref> </exception>

Friend Class ParallelFitDialog

    Private Enum FitState
        None = 0
        Running = 1
        CancellationRequested = 2
        Completed = 3
    End Enum

    Private ReadOnly _messageBuilder As StringBuilder

    Private ReadOnly _cancellation As ParallelFitCancellation

    Private ReadOnly _parallelFit As ParallelFit

    Private ReadOnly _progressFormat As String

    Private _fitState As FitState

    Public Sub New(ByVal parallelFitModels As ICollection(Of ParallelFitModel), ByVal messageBuilder As StringBuilder)
        InitializeComponent()
        _messageBuilder = messageBuilder
        _cancellation = New ParallelFitCancellation()
        ' Built after InitializeComponent on the UI thread, so the progress object captures this
        ' thread's context and the callback can update controls.
        Dim progress As New ParallelFitProgress(Sub(m) ParallelFitProgressCallback(m, _messageBuilder))
        _parallelFit = New ParallelFit(parallelFitModels, progress, _cancellation)
        ' The label's designer text is kept as the format string; it receives the finished count
        ' and the remaining count.
        _progressFormat = _progressLabel.Text
        _progressBar.Maximum = parallelFitModels.Count
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        Try
            ' The check starts the fit only on the first activation; later activations, such as
            ' returning from a message box, start nothing.
            If _fitState = FitState.None Then
                _backgroundWorker.RunWorkerAsync()
                _fitState = FitState.Running
            End If
        Catch ex As Exception
            If Me.Visible Then
                ExceptionManager.Instance.ShowDialog(Me, ex)
            ElseIf Owner IsNot Nothing AndAlso Owner.Visible Then
                ExceptionManager.Instance.ShowDialog(Owner, ex)
            Else
                ExceptionManager.Instance.ShowDialog(Nothing, ex)
            End If
        End Try
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        MyBase.OnClosing(e)
        Try
            Select Case _fitState
                Case FitState.Running
                    Dim result = Util.EvalMessageBox("Do you want to abort remaining fits?", _
                                                     MessageBoxButtons.YesNo, _
                                                     MessageBoxIcon.Question)
                    ' The message box keeps processing messages, so the fit can finish while it is
                    ' open; in that case e.Cancel is left unset and the dialog closes.
                    If _fitState = FitState.Completed Then
                        Return
                    End If
                    If result = DialogResult.Yes Then
                        _cancellation.Cancel()
                        _fitState = FitState.CancellationRequested
                    End If
                    ' The dialog stays open until the workers finish; RunWorkerCompleted then
                    ' closes it.
                    e.Cancel = True
                Case FitState.CancellationRequested
                    e.Cancel = True
            End Select
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub ParallelFitProgressCallback(ByVal parallelFitModel As ParallelFitModel, ByVal messageBuilder As StringBuilder)
        Try
            parallelFitModel.AppendMessage(messageBuilder)
            _progressBar.Style = ProgressBarStyle.Blocks
            _progressBar.Value += 1
            ' Example: with Maximum 10, the third report shows 3 finished and 7 remaining.
            _progressLabel.Text = String.Format(_progressFormat, _progressBar.Value, _progressBar.Maximum - _progressBar.Value)
            _progressLabel.Visible = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _helpButton.Click
        Try
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.BatchFitting)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
        Try
            Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _backgroundWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _backgroundWorker.DoWork
        _parallelFit.Run()
    End Sub

    Private Sub _backgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles _backgroundWorker.RunWorkerCompleted
        Try
            ' Setting Completed first lets Close pass OnClosing; an exception from Run is then
            ' shown through the catch below.
            _fitState = FitState.Completed
            If e.[Error] IsNot Nothing Then
                Close()
                Throw e.[Error]
            End If
            If Not _cancellation.IsCancellationRequested Then
                _closingWorker.RunWorkerAsync()
            Else
                ' Two inserts at position 0 leave "Remaining fits aborted." followed by a line
                ' break at the very start of the text.
                _messageBuilder.Insert(0, ControlChars.CrLf)
                _messageBuilder.Insert(0, "Remaining fits aborted.")
                Close()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Shared Sub _closingWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _closingWorker.DoWork
        ' The one-second pause keeps the full progress bar visible before the dialog closes.
        Thread.Sleep(1000)
    End Sub

    Private Sub _closingWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles _closingWorker.RunWorkerCompleted
        Try
            Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
