' Holds one named application-data string, filled from a result block by index or from a named
' stream in evaluation storage, and written back to storage under that name. The collection
' creates one item per entry and uses OpenResultFile's return code to know when the indexes run
' out.
Option Strict On
Option Explicit On 
Imports Solrato.Data.DataManagementBase

Public Class AppDataStreamItem
    Inherits AppDataStreamItemBase

    Friend Sub New()
        MyBase.New("")
        _stream = ""
    End Sub

    ''' <summary>
    ''' Uses a two-call pattern: the first call passes a zero-length data buffer and returns the
    ''' data length, and the second fills a buffer one char longer. For example, a first result of
    ''' 12 gives a 13-char buffer, and Substring keeps 12. The code -66 is returned rather than
    ''' thrown so the caller can stop, and any other negative throws.
    ''' </summary>
    Friend Function OpenResultFile(ByVal resultBlockHandle As Integer, ByVal appDataIndex As Integer) As Integer
        Dim RC As Integer
        Dim StreamName As String
        Dim Data As String
        StreamName = New String(ControlChars.NullChar, 128) 'Max name = 128 chars
        Data = ""
        RC = dRFLoadAppData(resultBlockHandle, appDataIndex, StreamName, StreamName.Length, Data, 0)
        If RC < 0 Then
            If RC = -66 Then
                Return RC
            End If
            Throw New BDataException(RC, "dRFLoadAppData")
        End If
        Data = Space(RC + 1)
        Data = New String(ControlChars.NullChar, RC + 1)
        RC = dRFLoadAppData(resultBlockHandle, appDataIndex, StreamName, StreamName.Length, Data, Data.Length)
        If RC < 0 Then
            Throw New BDataException(RC, "dRFLoadAppData")
        End If
        _name = Solrato.Data.DataManagementBase.Util.Convert2BasicString(StreamName)
        _stream = Data.Substring(0, RC) 'remove end of string.
        Return 0
    End Function

    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        SaveStream(storageHandle, _name, _stream)
    End Sub

    Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer, ByVal streamName As String)
        Dim Stream As String = ""
        If LoadStream(storageHandle, streamName, Stream) Then
            _stream = Stream
            _name = streamName
        Else
            _stream = ""
            _name = ""
        End If
    End Sub
End Class
