''' ----------------------------------------------------------------------------
''' Project	: DataManager
''' Class	: FileTagItemBase
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Represents the datafile tag information.
''' </summary>
''' ----------------------------------------------------------------------------
Public MustInherit Class FileTagItemBase
    Implements System.IDisposable

#Region "Private Members"

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new FileTagItem instance.
    ''' </summary>
    ''' <param name="value">Value.</param>
    Protected Sub New(ByVal value As String)
        ' The value is stored as given and may be Nothing.
        _value = value
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Protected, so derived classes can change the value after construction while callers only
    ''' read it.
    ''' </summary>
    Protected _value As String
    ''' <summary>
    ''' String value.
    ''' </summary>
    Public ReadOnly Property Value() As String
        Get
            Return _value
        End Get
    End Property

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False		' To detect redundant calls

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
