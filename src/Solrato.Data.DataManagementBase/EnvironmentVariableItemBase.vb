''' ----------------------------------------------------------------------------
''' Project	: DataManager
''' Class	: EnvironmentVariableItemBase
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Represents an environment variable as a key-value pair.
''' </summary>
''' ----------------------------------------------------------------------------
Public MustInherit Class EnvironmentVariableItemBase
    Implements System.IDisposable

#Region "Private Members"
    ''' <summary>Key.</summary>
    Protected _key As String

    ''' <summary>Value.</summary>
    Protected _value As String
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new EnvironmentVariableItem instance.
    ''' </summary>
    Protected Sub New()
        ' Starts with empty strings, not Nothing, so GetSaveStream yields "=" instead of throwing.
        _key = ""
        _value = ""
    End Sub

    ''' <summary>
    ''' Creates a new EnvironmentVariableItem instance.
    ''' </summary>
    ''' <param name="key">Key string.</param>
    Protected Sub New(ByVal key As String)
        Me.New(key, "")
    End Sub

    ''' <summary>
    ''' Creates a new EnvironmentVariableItem instance.
    ''' </summary>
    ''' <param name="key">Key string.</param>
    ''' <param name="value">Value string.</param>
    Protected Sub New(ByVal key As String, ByVal value As String)
        _key = key
        _value = value
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Key.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property

    ''' <summary>
    ''' Value.
    ''' </summary>
    Public ReadOnly Property Value() As String
        Get
            Return _value
        End Get
    End Property

    ''' <summary>
    ''' Gets the environment variable item as a string. 
    ''' </summary>
    ''' <returns>string.</returns>
    Public Function GetSaveStream() As String
        ' For example, key "Temp" and value "25" give "Temp=25". A key containing "=" would not
        ' read back the same through ParseSaveStream.
        Return _key & "=" & _value
    End Function
#End Region

#Region "Protected Methods, Properties & Members"
    ''' <summary>
    ''' Parses the environment variable item from a string.
    ''' </summary>
    ''' <param name="stream">string to extract environment variable from.</param>
    Protected Sub ParseSaveStream(ByVal stream As String)
        ' Splits at the first "=", so "a=b=c" gives key "a" and value "b=c", and "Temp=" gives an
        ' empty value. Nothing throws NullReferenceException.
        Dim index As Integer = stream.IndexOf("=")
        ' -1 means there is no "=" and 0 means an empty key. Both are rejected.
        If index <= 0 Then
            Throw New ArgumentException("Stream is invalid format.")
        End If
        _key = stream.Substring(0, index)
        _value = stream.Substring(index + 1)
    End Sub
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False		' Detects redundant calls

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    ''' <param name="disposing">Indicates whether the object is being disposed.</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' There is nothing to release here. Derived classes override this for their own cleanup.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean)
        ' above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
