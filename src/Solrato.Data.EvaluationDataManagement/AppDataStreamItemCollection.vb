' Keeps application-data stream items keyed by name and moves them between a result block and an
' "AppData" sub-storage of an evaluation file. Loading from a result block walks indexes from 0
' until an item reports -66. Loading from storage builds one item for each enumerated entry of
' type 2. Handles and enumerators are released in Finally blocks, so an exception does not leave
' them open.
Option Strict On
Option Explicit On 
Imports Solrato.Data.DataManagementBase

Public Class AppDataStreamItemCollection
    Inherits AppDataStreamItemCollectionBase

    ''' <summary>
    ''' Both lookups return Nothing for a missing key rather than calling the base indexer with it.
    ''' </summary>
    Public Overloads Function Item(ByVal stream As AppDataStreams) As AppDataStreamItem
        If Not ContainsKey(stream) Then
            Return Nothing
        End If
        Return CType(MyBase.Item(stream), AppDataStreamItem)
    End Function

    Public Overloads Function Item(ByVal streamName As String) As AppDataStreamItem
        If Not ContainsKey(streamName) Then
            Return Nothing
        End If
        Return CType(MyBase.Item(streamName), AppDataStreamItem)
    End Function

    Friend Sub OpenResultFile(ByVal resultBlockHandle As Integer)
        Dim AppDataIndex As Integer
        Dim AppDataStream As AppDataStreamItem
        AppDataIndex = 0
        ' Each index gets a fresh item. Code 0 adds the item under its loaded name, and -66 ends
        ' the loop; any other failure has already thrown inside the item.
        Do
            AppDataStream = New AppDataStreamItem
            Select Case AppDataStream.OpenResultFile(resultBlockHandle, AppDataIndex)
                Case 0
                    _appDataStreams.Add(AppDataStream.Name, AppDataStream)
                Case -66
                    Exit Do
            End Select
            AppDataIndex = AppDataIndex + 1
        Loop
    End Sub

    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        Dim Handle As Integer
        ' Returns before opening anything, so an empty collection creates no "AppData"
        ' sub-storage.
        If _appDataStreams.Count = 0 Then Return
        Handle = dStgOpen(storageHandle, "AppData", 3)
        If Handle = 0 Then
            Throw New BDataException(dGetLastErr(), "dStgOpen")
        End If
        Try
            Dim AppDataStream As AppDataStreamItem
            For Each AppDataStream In _appDataStreams.Values
                AppDataStream.SaveEvaluationFile(Handle)
            Next
        Finally
            dStgClose(Handle)
        End Try
    End Sub

    Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer)
        Dim AppDataHandle As Integer
        Dim Enumeration As Integer
        Dim Result As Integer
        AppDataHandle = dStgOpen(storageHandle, "AppData", 0)
        If AppDataHandle = 0 Then
            Dim RC As Integer
            RC = dGetLastErr
            ' Error -42 from the open is treated as having no app data and leaves the collection
            ' unchanged, while any other error throws.
            If RC = -42 Then Return
            Throw New BDataException(RC, "dStgOpen")
        End If
        Try
            Enumeration = dStgEnumCreate(AppDataHandle)
            If Enumeration = 0 Then
                Throw New BDataException(dGetLastErr, "dStgEnumCreate")
            End If
            Do
                Dim Name As String = New String(ControlChars.NullChar, 40)
                Dim Type As Integer
                Dim Time As Integer
                ' A positive Result is the name length within the 40-char buffer, 0 ends the
                ' enumeration, and a negative value throws.
                Result = dStgEnumNext(Enumeration, Type, Time, Name, Name.Length)
                If Result = 0 Then
                    Exit Do
                ElseIf Result < 0 Then
                    Throw New BDataException(Result, "dStgEnumNext")
                Else
                    If Type = 2 Then
                        Dim AppDataStream As AppDataStreamItem
                        Name = Name.Substring(0, Result)
                        AppDataStream = New AppDataStreamItem
                        AppDataStream.OpenEvaluationFile(AppDataHandle, Name)
                        _appDataStreams.Add(AppDataStream.Name, AppDataStream)
                    End If
                End If
            Loop
        Finally
            ' Enumeration stays 0 if creation failed, so only a created enumerator is deleted, and
            ' the storage handle is closed in every case.
            If Enumeration <> 0 Then
                Result = dStgEnumDelete(Enumeration)
            End If
            dStgClose(AppDataHandle)
        End Try
    End Sub

End Class
