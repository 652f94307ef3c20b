' Loads one numbered data file into four parts: application data streams, environment variables,
' result-file information and cycles. It can load either from a raw result file or from evaluation
' storage, and it saves back to storage. Every load and save visits the parts in the same order.
' Reading cycles is the long step, so its progress events are relayed outward only while that step
' runs. A raw result file is also checked for compatibility, trimmed of an empty cycle and passed
' to Mapping.
Imports Solrato.Data.DataManagementBase

Public Class DataManagerItem
    Inherits DataManagerBase

#Region "Declarations"

    Private _fileNumber As Integer

    ''' <summary>
    ''' Relayed from Cycles while a raw result file is read; FileProgressCycleReady is relayed while
    ''' evaluation storage is read or written.
    ''' </summary>
    Friend Event FileProgressPercentage(ByVal percentage As Double)
    Friend Event FileProgressCycleReady()

#End Region

#Region "Constructors"

    Public Sub New(ByVal fileNumber As Integer)
        _fileNumber = fileNumber

        ' The inherited fields must be created here because the properties and every load and save
        ' method use them without null checks.
        _resultFileInformation = New ResultFileInformationItem
        _environmentVariables = New EnvironmentVariableItemCollection
        _appDataStreams = New AppDataStreamItemCollection
        _cycles = New CycleItemCollection
    End Sub

#End Region

#Region "Methods"

    Public Sub OpenResultFile(ByVal fileName As String, ByVal projectFileName As String, ByVal projectFilePath As String)
        Dim capacity As Integer
        Dim resultBlockHandle As Integer
        Dim ret As Integer

        ' Any nonzero return is a failure. A few known codes map to specific exception types and
        ' the rest become BDataException. No handle needs closing on these failures because the
        ' Try begins only after this check.
        ret = bdata2.dRFOpen(resultBlockHandle, fileName, 1)

        Select Case ret
            Case -46
                Throw New DataManagementException(DataManagementExceptionType.ResultFileIsNotASolratoResultFile)
            Case -45
                Throw New DataManagementException(DataManagementExceptionType.ResultFileIsIncompatibleFormat)
            Case -42
                Throw New DataManagementException(DataManagementExceptionType.ResultFileNotFound)
            Case -48
                Throw New DataManagementException(DataManagementExceptionType.ResultFileCannotBeAccessed)
            Case -73
                Throw New DataManagementException(DataManagementExceptionType.ResultFileIsUnknownFileType)
            Case Is <> 0
                Throw New BDataException(ret, "dRFOpen")
        End Select

        Try
            ' Get file compatibility
            Dim buffer As New String(Chr(0), 100)
            ' The call returns the text length or a negative error, and also fills capacity. For
            ' example, a return of 11 keeps the first 11 characters of the 100-character buffer.
            ret = bdata2.dRFFileGetCompability(resultBlockHandle, buffer, buffer.Length, capacity)
            If ret >= 0 Then
                buffer = buffer.Substring(0, ret)
            Else
                Throw New BDataException(ret, "dRFFileGetCompability")
            End If
            If String.Compare(buffer, "Result File", True) <> 0 Then
                Throw New DataManagementException(DataManagementExceptionType.ResultFileIsIncompatibleFormat)
            End If

            ' Open result file if compatible
            If capacity > 12 Then
                ' Capacities above 12 are refused as an incompatible version; 12 itself is
                ' accepted.
                Throw New DataManagementException(DataManagementExceptionType.ResultFileIsIncompatibleVersion)
            End If
            ' The private overload does the reading with the same handle. The Finally closes that
            ' handle whether reading succeeds or throws.
            OpenResultFile(resultBlockHandle, fileName, projectFileName, projectFilePath)
        Finally
            ' Close handle which was opened to get capacity
            ret = bdata2.dRFClose(resultBlockHandle)
        End Try
    End Sub

    Private Sub OpenResultFile(ByVal resultBlockHandle As Integer, ByVal fileName As String, ByVal projectFileName As String, ByVal projectFilePath As String)
        AppDataStreams.OpenResultFile(resultBlockHandle)
        EnvironmentVariables.OpenResultFile(resultBlockHandle)
        ResultFileInformation.OpenResultFile(resultBlockHandle, fileName, projectFileName, projectFilePath)
        ' The handler is attached only for the cycle read and removed in Finally. Repeated opens
        ' therefore never stack duplicate handlers, and an exception does not leave the handler
        ' attached.
        AddHandler Cycles.FileProgressPercentage, AddressOf FileProgressPercentageHandler
        Try
            Cycles.OpenResultFile(Me, resultBlockHandle)
        Finally
            RemoveHandler Cycles.FileProgressPercentage, AddressOf FileProgressPercentageHandler
        End Try

        ' Look for a cycle with curves, broken T200 file might include empty cycle
        Dim cycleNumber As Integer = 1
        Dim cycle As CycleItem
        Dim curveCount As Integer
        ' Walks the cycles from number 1, summing curves over all windows. An empty first cycle
        ' aborts the load, while the first empty later cycle is removed and the scan stops there.
        ' With three cycles where only cycle 3 has no curves, cycle 3 is removed and two remain.
        Do
            cycle = Cycles.Item(cycleNumber)
            curveCount = 0
            For Each wnd As WindowItem In cycle.Windows
                curveCount += wnd.Curves.Count
            Next
            If curveCount = 0 Then
                If cycleNumber = 1 Then
                    Throw New DataManagementException(DataManagementExceptionType.ResultFileDoesNotContainAnySensorgrams)
                Else
                    Cycles.Remove(cycleNumber)
                End If
                Exit Do
            ElseIf cycleNumber >= Cycles.Count Then
                Exit Do
            End If
            cycleNumber += 1
        Loop

        ' Runs after the empty-cycle trim, so mapping sees the final cycle list.
        Mapping.DoMapping(Me)
    End Sub

    ''' <summary>
    ''' Writes the parts in the order OpenEvaluationFile reads them, with cycle progress relayed
    ''' only during the cycle write.
    ''' </summary>
    Public Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        AppDataStreams.SaveEvaluationFile(storageHandle)
        EnvironmentVariables.SaveResultFile(storageHandle)
        ResultFileInformation.SaveEvaluationFile(storageHandle)
        AddHandler Cycles.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
        Try
            Cycles.SaveEvaluationFile(storageHandle)
        Finally
            RemoveHandler Cycles.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
        End Try
    End Sub

    ''' <summary>
    ''' Environment variables and file information also read from the separate file storage handle,
    ''' while data streams and cycles use storageHandle.
    ''' </summary>
    Public Sub OpenEvaluationOldT100File(ByVal storageHandle As Integer, _
                                         ByVal fileStorageHandle As Integer)
        AppDataStreams.OpenEvaluationFile(storageHandle)
        EnvironmentVariables.OpenEvaluationOldT100File(storageHandle, fileStorageHandle)
        ResultFileInformation.OpenEvaluationOldT100File(storageHandle, fileStorageHandle, EnvironmentVariables)
        AddHandler Cycles.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
        Try
            Cycles.OpenEvaluationOldT100File(Me, storageHandle)
        Finally
            RemoveHandler Cycles.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
        End Try
    End Sub

    Public Sub OpenEvaluationFile(ByVal storageHandle As Integer)
        AppDataStreams.OpenEvaluationFile(storageHandle)
        EnvironmentVariables.OpenEvaluationFile(storageHandle)
        ' Environment variables must already be loaded, because file information is read with that
        ' collection.
        ResultFileInformation.OpenEvaluationFile(storageHandle, EnvironmentVariables)
        AddHandler Cycles.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
        Try
            Cycles.OpenEvaluationFile(Me, storageHandle)
        Finally
            RemoveHandler Cycles.FileProgressCycleReady, AddressOf FileProgressCycleReadyHandler
        End Try
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property ResultFileInformation() As ResultFileInformationItem
        Get
            Return _resultFileInformation
        End Get
    End Property

    Public ReadOnly Property EnvironmentVariables() As EnvironmentVariableItemCollection
        Get
            Return _environmentVariables
        End Get
    End Property

    Public ReadOnly Property AppDataStreams() As AppDataStreamItemCollection
        Get
            Return _appDataStreams
        End Get
    End Property

    Public ReadOnly Property Cycles() As CycleItemCollection
        Get
            Return _cycles
        End Get
    End Property

    Public ReadOnly Property FileTags() As FileTagItemCollection
        Get
            Return _resultFileInformation.FileTags
        End Get
    End Property

    Public ReadOnly Property NumberOfCycles() As Integer
        Get
            Return _cycles.Count
        End Get
    End Property

    Public ReadOnly Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
    End Property

#End Region

#Region "Private methods"

    Private Sub FileProgressPercentageHandler(ByVal percentage As Double)
        RaiseEvent FileProgressPercentage(percentage)
    End Sub

    Private Sub FileProgressCycleReadyHandler()
        RaiseEvent FileProgressCycleReady()
    End Sub

#End Region

    Public Function GetEnvironmentVariableValue(ByVal key As EnvironmentVariableKeys) As String
        ' A missing key yields an empty string rather than Nothing.
        Dim item As EnvironmentVariableItemBase = EnvironmentVariables.Item(key)
        If item Is Nothing Then
            Return ""
        Else
            Return item.Value
        End If
    End Function

End Class
