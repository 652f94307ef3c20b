' Wraps one model fit so it can be fitted off the UI thread and its outcome gathered into a shared
' message text.
Imports System.Text
Imports Solrato.EvaluationFramework

Public Class ParallelFitModel

    Private ReadOnly _modelFit As ModelFit

#Region "Construction"

    Public Sub New(ByVal modelFit As ModelFit)
        _modelFit = modelFit
    End Sub

#End Region

    Public ReadOnly Property Key As String
        Get
            Return _modelFit.Key.ToString()
        End Get
    End Property

    Public Sub Fit(ByVal cancellation As ParallelFitCancellation)
        Dim model = _modelFit.ModelBase
        model.ResetParameters()
        Dim message As String = String.Empty
        ' AndAlso skips Fit when Prepare fails, so HasResults is true only if both succeed; the
        ' view lets the shared cancellation reach the fit.
        _modelFit.HasResults = model.Prepare(False, Nothing, message) AndAlso model.Fit(New ParallelFitModelView(cancellation), message)
        ' An aborted fit is not recorded as a failure, so cancelled series leave no message.
        If Not String.IsNullOrEmpty(message) AndAlso message <> "Fit aborted." Then
            _modelFit.AssignMessage("Fitting failed: " & message)
        Else
            _modelFit.ClearMessage()
        End If
    End Sub

    Public Sub AppendMessage(ByVal messageBuilder As StringBuilder)
        If Not String.IsNullOrEmpty(_modelFit.Message) Then
            With messageBuilder
                ' Entries after the first are separated by a line break.
                If .Length > 0 Then .Append(ControlChars.CrLf)
                .Append("Series:")
                .Append(ControlChars.CrLf)
                .Append(_modelFit.Key.ToScreeningMessage())
                .Append(_modelFit.Message)
                .Append(ControlChars.CrLf)
            End With
        End If
    End Sub

End Class
