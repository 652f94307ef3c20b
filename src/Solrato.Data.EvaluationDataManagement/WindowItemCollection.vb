' Keeps the windows of a cycle and maps each one to a sub-storage named "_Window " plus its
' number. Saving writes each window into its own sub-storage, and both open methods read
' sub-storages numbered from 1 upward until one is missing. Every opened sub-storage is closed in
' a Finally block, even when loading or saving throws.
Imports Solrato.Data.DataManagementBase

Public Class WindowItemCollection
    Inherits WindowItemCollectionBase

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

    Friend Sub OpenResultFile(ByVal cycle As CycleItem, _
                              ByVal resultBlockHandle As Integer, _
                              ByVal runIndex As Integer, _
                              ByVal windowNumber As Integer, _
                              ByVal caption As String, _
                              ByVal title As String)
        ' The new window is loaded before it is added, so a load that throws adds nothing.
        Dim w As New WindowItem(cycle, windowNumber, caption, title)
        w.OpenResultFile(resultBlockHandle, runIndex)
        MyBase._windows.Add(w)

    End Sub


    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        Dim w As WindowItem
        Dim window As Integer

        For Each w In MyBase._windows
            ' A handle of 0 signals failure, and the error code is then read from dGetLastErr.
            window = BData2.dStgOpen(storageHandle, "_Window " & w.WindowNumber.ToString, 3)
            If window = 0 Then
                Throw New BDataException(BData2.dGetLastErr, "dStgOpen")
            End If
            Try
                w.SaveEvaluationFile(window)
            Finally
                BData2.dStgClose(window)
            End Try
        Next
    End Sub

    Friend Sub OpenVersionOneEvaluationFile(ByVal cycle As CycleItem, _
                              ByVal storageHandle As Integer)
        Dim w As WindowItem

        Dim windowNumber As Integer
        Dim window As Integer

        ' Window numbers must run without gaps from 1. If _Window 1 and _Window 2 exist and
        ' _Window 3 does not, two windows load and the loop exits on -42, and a _Window 4 after
        ' the gap is never reached. Any other error throws.
        windowNumber = 1
        Do
            window = BData2.dStgOpen(storageHandle, "_Window " & windowNumber.ToString, 0)
            If window = 0 Then
                If BData2.dGetLastErr = -42 Then
                    Exit Do
                End If
                Throw New BDataException(BData2.dGetLastErr, "dStgOpen")
            End If
            Try
                ' In the old layout each window storage also holds the cycle's injections, which
                ' are loaded before the window itself.
                cycle.Injections.OpenEvaluationOldT100File(cycle, window)

                w = New WindowItem(cycle, windowNumber)
                w.OpenEvaluationOldT100File(window)
                MyBase.Add(w)
            Finally
                BData2.dStgClose(window)
            End Try
            windowNumber += 1
        Loop
    End Sub


    Friend Sub OpenEvaluationFile(ByVal cycle As CycleItem, _
                              ByVal storageHandle As Integer)
        Dim w As WindowItem

        Dim windowNumber As Integer
        Dim window As Integer

        windowNumber = 1
        Do
            window = BData2.dStgOpen(storageHandle, "_Window " & windowNumber.ToString, 0)
            If window = 0 Then
                If BData2.dGetLastErr = -42 Then
                    Exit Do
                End If
                Throw New BDataException(BData2.dGetLastErr, "dStgOpen")
            End If
            Try
                w = New WindowItem(cycle, windowNumber)
                w.OpenEvaluationFile(window)
                MyBase.Add(w)
            Finally
                BData2.dStgClose(window)
            End Try
            windowNumber += 1
        Loop
    End Sub

End Class
