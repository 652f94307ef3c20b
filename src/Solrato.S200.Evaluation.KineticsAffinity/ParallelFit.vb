' Fits a set of models on several background threads and waits for all of them to finish. Run
' starts one thread per queued model, up to the processor count. Each thread takes models from the
' shared locked queue until it is empty or cancellation is requested, and reports each finished
' model to the progress object. A thread that throws cancels the shared token, so the others stop
' after their current fit, and stores the exception in its own argument object. Once every thread
' has been joined, the exceptions are logged and one is rethrown to the caller.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Management
Imports System.Reflection
Imports System.Threading
Imports Solrato.ExceptionManagement
Imports Solrato.LogManagement

''' <exception cref="ArgumentNullException"> <paramref name="parallelFitModels"> is a null reference. </paramref> </exception>

Public Class ParallelFit

    ''' <summary>
    ''' Gets the count of physical processor cores.
    ''' </summary>

    Private Shared ReadOnly Property PhysicalCoreCount() As Integer
        Get
            ' There is no WMI here: the processor count of the runtime plays the core count.
            Return Environment.ProcessorCount
        End Get
    End Property

    Private ReadOnly _queue As ParallelFitQueue

    Private ReadOnly _progress As ParallelFitProgress

    Private ReadOnly _cancellation As ParallelFitCancellation

    Public Sub New(ByVal parallelFitModels As IEnumerable(Of ParallelFitModel), ByVal progress As ParallelFitProgress, ByVal cancellation As ParallelFitCancellation)
        _queue = New ParallelFitQueue(parallelFitModels)
        _progress = progress
        _cancellation = cancellation
    End Sub


    Public Sub Run()
        Dim threads As New List(Of Thread)
        Dim arguments As New List(Of ParallelFitArgument)
        ' Example: 3 models and 8 processors give 3 threads; an empty queue starts none, and Run
        ' returns at once.
        For i = 0 To System.Math.Min(_queue.Count, ParallelFit.PhysicalCoreCount) - 1
            Dim workerThread As New Thread(New ParameterizedThreadStart(AddressOf ThreadMethod))
            Dim argument = New ParallelFitArgument()
            threads.Add(workerThread)
            arguments.Add(argument)
            workerThread.IsBackground = True
            workerThread.Start(argument)
        Next
        For Each workerThread In threads
            workerThread.Join()
        Next
        HandleExceptions(arguments)
    End Sub

    Private Shared ReadOnly _logger As log4net.ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    Private Sub ThreadMethod(ByVal obj As [Object])
        Dim argument = DirectCast(obj, ParallelFitArgument)
        Try
            Do
                ' On an empty queue TryDequeue sets the model to Nothing and the thread ends;
                ' otherwise the model stays in the argument, so HandleExceptions can name its key.
                If Not _queue.TryDequeue(argument.ParallelFitModel) Then
                    Return
                End If
                argument.ParallelFitModel.Fit(_cancellation)
                _progress.Report(argument.ParallelFitModel)
            Loop While Not _cancellation.IsCancellationRequested
        Catch ex As Exception
            _cancellation.Cancel()
            argument.Exception = ex
        End Try

    End Sub

    ''' <summary>
    ''' Logging comes first; the Finally then rethrows the first stored exception, so it reaches
    ''' Run's caller even if logging itself throws.
    ''' </summary>
    Private Shared Sub HandleExceptions(ByVal arguments As List(Of ParallelFitArgument))
        Dim arg As ParallelFitArgument
        Try
            For Each arg In arguments
                If arg.Exception IsNot Nothing Then
                    ExceptionManager.Instance.LogException(arg.Exception)
                    If _logger.IsErrorEnabled Then
                        _logger.[Error]("Exception for curve set with key """ & arg.ParallelFitModel.Key & """" & ControlChars.CrLf & ExceptionManager.Instance.GetMessage(arg.Exception).Message)
                    End If
                End If
            Next
        Finally
            For Each arg In arguments
                If arg.Exception IsNot Nothing Then
                    Throw arg.Exception
                End If
            Next
        End Try
    End Sub

End Class
