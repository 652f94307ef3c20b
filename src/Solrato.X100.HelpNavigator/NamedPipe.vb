Imports System.IO
Imports System.IO.Pipes
Imports System.Threading
Imports System.Collections.Concurrent

Namespace Global.Solrato.X100.Net.NamedPipe

    ''' <summary>
    ''' One message on a pipe: its length as four bytes, then its bytes. Pipes on Linux carry a
    ''' byte stream only, so each message says how long it is.
    ''' </summary>
    Friend Module PipeMessage

        Friend Sub Write(ByVal stream As Stream, ByVal bytes As Byte())
            stream.Write(BitConverter.GetBytes(bytes.Length), 0, 4)
            stream.Write(bytes, 0, bytes.Length)
            stream.Flush()
        End Sub

        Friend Function Read(ByVal stream As Stream) As Byte()
            Dim bytes As Byte() = ReadExactly(stream, 4)
            Return ReadExactly(stream, BitConverter.ToInt32(bytes, 0))
        End Function

        Private Function ReadExactly(ByVal stream As Stream, ByVal count As Integer) As Byte()
            Dim bytes(count - 1) As Byte
            Dim offset As Integer = 0
            While offset < count
                Dim read As Integer = stream.Read(bytes, offset, count - offset)
                If read = 0 Then
                    Throw New IOException("The pipe was closed in the middle of a message.")
                End If
                offset += read
            End While
            Return bytes
        End Function

    End Module

    ''' <summary>
    ''' Sending end of a channel. Each message uses its own connection: Connect, WriteBytes,
    ''' ReadBytes (the server's reply), Close.
    ''' </summary>
    Public Class ClientPipe

        ''' <summary>
        ''' The server listens again as soon as it has answered the previous message, so a server
        ''' that is running is reached well within this time.
        ''' </summary>
        Private Const _CONNECT_TIMEOUT As Integer = 5000

        Private _name As String
        Private _stream As NamedPipeClientStream

        Public Sub New(ByVal name As String)
            _name = name
        End Sub

        Public Sub Connect()
            _stream = New NamedPipeClientStream(".", _name, PipeDirection.InOut)
            _stream.Connect(_CONNECT_TIMEOUT)
        End Sub

        Public Sub WriteBytes(ByVal bytes As Byte())
            PipeMessage.Write(_stream, bytes)
        End Sub

        Public Function ReadBytes() As Byte()
            Return PipeMessage.Read(_stream)
        End Function

        Public Sub Close()
            If _stream IsNot Nothing Then
                _stream.Dispose()
                _stream = Nothing
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Receiving end of a channel. A listener thread takes one message per connection and replies
    ''' to it with the same bytes. TextReceived is raised with the message's UTF-8 text on a thread
    ''' of its own, in the order the messages came, after the reply when waitForHandler is False
    ''' (so the listener is free again while a handler runs) and before it when True.
    ''' </summary>
    Public Class ServerPipe
        Implements IDisposable

        Public Event TextReceived(ByVal text As String)

        Private _name As String
        Private _waitForHandler As Boolean
        Private _closed As Boolean
        Private _stream As NamedPipeServerStream
        Private _texts As New BlockingCollection(Of String)

        Public Sub New(ByVal name As String, ByVal waitForHandler As Boolean)
            _name = name
            _waitForHandler = waitForHandler
        End Sub

        Public Sub Start()
            Dim listener As New Thread(AddressOf Listen)
            listener.IsBackground = True
            listener.Start()
            If Not _waitForHandler Then
                Dim dispatcher As New Thread(AddressOf Dispatch)
                dispatcher.IsBackground = True
                dispatcher.Start()
            End If
        End Sub

        ''' <summary>
        ''' Each connection gets a new pipe instance, made before the last one is let go: the pipe
        ''' keeps listening, so a client that connects meanwhile waits for the new instance instead of
        ''' being dropped with the old one.
        ''' </summary>
        Private Sub Listen()
            Dim stream As NamedPipeServerStream = Nothing
            While Not _closed
                Try
                    Dim nextStream As New NamedPipeServerStream(_name, PipeDirection.InOut, 2)
                    If stream IsNot Nothing Then
                        stream.Dispose()
                    End If
                    stream = nextStream
                    _stream = stream
                    If _closed Then Exit While
                    stream.WaitForConnection()
                    Dim bytes As Byte() = PipeMessage.Read(stream)
                    If _waitForHandler Then
                        RaiseEvent TextReceived(System.Text.Encoding.UTF8.GetString(bytes))
                    Else
                        _texts.Add(System.Text.Encoding.UTF8.GetString(bytes))
                    End If
                    PipeMessage.Write(stream, bytes)
                Catch ex As Exception
                    If Not _closed Then
                        Solrato.ExceptionManagement.ExceptionManager.Instance.LogException(ex)
                    End If
                End Try
            End While
            If stream IsNot Nothing Then
                stream.Dispose()
            End If
        End Sub

        Private Sub Dispatch()
            Dim text As String = Nothing
            While _texts.TryTake(text, Timeout.Infinite)
                RaiseEvent TextReceived(text)
            End While
        End Sub

        ''' <summary>
        ''' Stops listening. Messages already taken are still handed on. May be called from a
        ''' TextReceived handler.
        ''' </summary>
        Public Sub Close()
            If Not _closed Then
                _closed = True
                _texts.CompleteAdding()
                If _stream IsNot Nothing Then
                    _stream.Dispose()
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

End Namespace
