' Wraps the BData2 stream save and load calls and turns nonzero result codes into a
' BDataException. The exception is -42 on load, which LoadStream returns as False.
Option Explicit On

Module Util
    Friend Sub SaveStream(ByVal storageHandle As Integer, _
                          ByVal streamName As String, _
                          ByVal stream As String)
        Dim num As Integer

        num = DataManagementBase.BData2.dStmSave(storageHandle, streamName, stream, stream.Length)
        If num <> 0 Then
            Throw New DataManagementBase.BDataException(num, "dStmSave")
        End If
    End Sub

    Friend Function LoadStream(ByVal storageHandle As Integer, _
                               ByVal streamName As String, _
                               ByRef stream As String) As Boolean
        Dim num As Integer
        Dim size As Integer

        ' On -42 the stream argument is left as the caller passed it, which is why the callers
        ' preset it to an empty string.
        num = DataManagementBase.BData2.dStmGetSize(storageHandle, streamName, size)
        If num <> 0 Then
            If num = -42 Then
                Return False
            Else
                Throw New DataManagementBase.BDataException(num, "dStmGetSize")
            End If
        End If

        ' The buffer is one character longer than size and is cut back to size, so a 5-character
        ' stream uses a 6-character buffer and returns 5 characters.
        stream = New String(Chr(0), size + 1)
        num = DataManagementBase.BData2.dStmLoad(storageHandle, streamName, stream, stream.Length, size)
        If num <> 0 Then
            Throw New DataManagementBase.BDataException(num, "dStmLoad")
        End If

        stream = stream.Substring(0, size)
        Return True
    End Function
End Module
