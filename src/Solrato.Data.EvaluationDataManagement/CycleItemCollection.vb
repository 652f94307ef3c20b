Imports Solrato.Data.DataManagementBase

''' <summary>
''' Collection of Cycle objects.
''' </summary>
Public Class CycleItemCollection
    Inherits CycleItemCollectionBase

    Friend Event FileProgressPercentage(ByVal percentage As Double)
    Friend Event FileProgressCycleReady()


    Friend Sub New()
        MyBase.New()
    End Sub


#Region " ELUTION File Open and Save Routines"

    ''' <summary>
    ''' Opens an ELUTION file.
    ''' </summary>
    Friend Sub OpenResultFile(ByVal dataManager As DataManagerItem, ByVal resultBlockHandle As Integer)
        Dim CycleName As String
        Dim cycle As CycleItem
        Dim cycleNumber As Integer

        ' runCount is filled by the call below. Several runs can share one cycle number, one
        ' run per window.
        Dim runCount, runIndex, windowNumber As Integer
        'Make sure there is at least one run in the ELUTION file
        Dim result As Integer = dRFGetInfo(resultBlockHandle, 7, runCount)

        'if the data manager block contains no sensorgrams, it is not an error,
        'but none of its cycles will contain sprgrams, and it can not be opened and
        'displayed in Elution or TraceDrawer.
        If result = -74 Or runCount = 0 Then
            ' -74 is tested before the general negative check, so it gets its own exception
            ' type. A zero run count is treated the same way.
            Throw New DataManagementException(DataManagementExceptionType.ResultFileDoesNotContainAnySensorgrams)
        End If

        If result < 0 Then
            Throw New BDataException(result, "dRFGetInfo")
        End If

        For runIndex = 0 To runCount - 1
            ' Buffers of 81 NUL characters receive the native strings, and Convert2BasicString
            ' strips the NULs afterwards.
            CycleName = New String(ChrW(0), 81)
            Dim Title As String = New String(ChrW(0), 81)

            result = dRFGetRun(resultBlockHandle, runIndex, cycleNumber, windowNumber, CycleName, CycleName.Length, Title, (Title.Length))
            If result < 0 Then Throw New BDataException(result, "dRFGetRun")
            'Strip the NULL characters from Title and CycleName
            CycleName = DataManagementBase.Util.Convert2BasicString(CycleName)
            Title = DataManagementBase.Util.Convert2BasicString(Title)

            'Check if the runs Cycle Number already exists
            If ContainsKey(cycleNumber.ToString) Then
                cycle = Item(cycleNumber)
                cycle.OpenResultFile(resultBlockHandle, runIndex, windowNumber, CycleName, Title)
            Else
                cycle = New CycleItem(dataManager, cycleNumber)
                cycle.OpenResultFile(resultBlockHandle, runIndex, windowNumber, CycleName, Title)
                MyBase.Add(cycle)
            End If
            ' Values go from 0 up to less than 100; with 4 runs they are 0, 25, 50 and 75. "/"
            ' makes this a Double, so there is no integer truncation.
            RaiseEvent FileProgressPercentage((runIndex * 100) / runCount)
        Next
    End Sub


    ''' <summary>
    ''' Saves an EVALUATION file.
    ''' </summary>
    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        Dim cycleNumber As Integer
        For Each cycle As CycleItem In _cyclesList
            ' This holds the storage handle, not a cycle number; 0 means failure, with details
            ' from dGetLastErr.
            cycleNumber = dStgOpen(storageHandle, "_Cycle " & cycle.Name, 3)
            If cycleNumber = 0 Then
                Throw New BDataException(dGetLastErr, "dStgOpen")
            End If

            ' The storage is closed even if saving the cycle throws, and the progress event
            ' fires only after a successful save.
            Try
                cycle.SaveEvaluationFile(cycleNumber)
                RaiseEvent FileProgressCycleReady()
            Finally
                dStgClose(cycleNumber)
            End Try
        Next
    End Sub


    ''' <summary>
    ''' Opens an old T100/Prototype EVALUATION file.
    ''' </summary>
    Friend Sub OpenEvaluationOldT100File(ByVal dataManager As DataManagerItem, ByVal storageHandle As Integer)
        ' Numbers are tried from 1 upward, with names like "_Cycle 2-1" for file 2, cycle 1.
        ' Loading stops at the first number that cannot be opened, so cycles after a gap are
        ' not read.
        Dim cycleNumber As Integer = 1
        Dim cycleStorageHandle As Integer
        Dim cycle As CycleItem

        'For each cycle in storage with name of the form "_Cycle fileNumber-cycleNumber"
        While True
            'Open the stream
            cycleStorageHandle = dStgOpen(storageHandle, "_Cycle " & CStr(dataManager.FileNumber) & "-" & cycleNumber.ToString, 0)

            If cycleStorageHandle = 0 Then
                ' -42 is the only error code taken as the end of the cycles; any other failure
                ' throws.
                If dGetLastErr() = -42 Then
                    Exit While
                Else
                    Throw New BDataException(dGetLastErr(), "dStgOpen")
                End If
            End If

            Try
                cycle = New CycleItem(dataManager, cycleNumber)
                cycle.OpenEvaluationOldT100File(cycleStorageHandle)
                MyBase.Add(cycle)
                RaiseEvent FileProgressCycleReady()
            Finally
                dStgClose(cycleStorageHandle)
            End Try
            cycleNumber += 1
        End While
    End Sub


    ''' <summary>
    ''' Opens an EVALUATION file.
    ''' </summary>
    Friend Sub OpenEvaluationFile(ByVal dataManager As DataManagerItem, ByVal storageHandle As Integer)
        ' As above, but names carry no file number, e.g. "_Cycle 3". Cycle numbers must run
        ' without gaps from 1.
        Dim cycleNumber As Integer = 1
        Dim cycleStorageHandle As Integer
        Dim cycle As CycleItem

        'For each cycle in storage with name of the form "_Cycle cycleNumber"
        While True
            cycleStorageHandle = dStgOpen(storageHandle, "_Cycle " & cycleNumber.ToString, 0)

            If cycleStorageHandle = 0 Then
                If dGetLastErr() = -42 Then
                    Exit While
                Else
                    Throw New BDataException(dGetLastErr(), "dStgOpen")
                End If
            End If

            Try
                cycle = New CycleItem(dataManager, cycleNumber)
                cycle.OpenEvaluationFile(cycleStorageHandle)
                ' The cycle is added only after it opens fully, and the storage is closed
                ' either way.
                MyBase.Add(cycle)
                RaiseEvent FileProgressCycleReady()
            Finally
                dStgClose(cycleStorageHandle)
            End Try
            cycleNumber += 1
        End While
    End Sub

#End Region

#Region "New Properties and Methods"

    ''' <summary>
    ''' Cycle information will be indexed by cycle number
    ''' </summary>
    Public Function Item(ByVal cycleNumber As Integer) As CycleItem
        ' The key is the cycle number as text, e.g. cycle 3 is stored under "3".
        Return CType(MyBase.Item(cycleNumber.ToString), CycleItem)
    End Function

    Friend Overloads Sub Remove(ByVal cycleNumber As Integer)
        MyBase.Remove(cycleNumber.ToString)
    End Sub

#End Region

End Class
