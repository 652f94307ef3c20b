' Holds a title and a method text, both set once through the protected constructor and exposed
' read-only; the method counts as available only when its text is not empty.
Option Strict On
Option Explicit On

Public MustInherit Class MethodBase
    Implements IDisposable

#Region " Member variables "

    Protected _title As String = ""
    Protected _method As String = ""

#End Region

#Region " Constructor "
    Protected Sub New()
        ' Nothing to do.
    End Sub

    Protected Sub New(ByVal title As String, ByVal method As String)
        _title = title
        _method = method
    End Sub
#End Region

#Region " Public properties "

    Public ReadOnly Property Title() As String
        Get
            Return _title
        End Get
    End Property

    Public ReadOnly Property Method() As String
        Get
            Return _method
        End Get
    End Property

    Public ReadOnly Property IsAvailable() As Boolean
        Get
            ' An empty method string means unavailable, so the parameterless constructor always
            ' yields an unavailable method. The two-argument constructor must not receive Nothing
            ' for method, because Length is read here.
            Return (_method.Length > 0)
        End Get
    End Property

#End Region

#Region " IDisposable "
Private disposedValue As Boolean = False        ' To detect redundant calls
''' <summary>
''' No resources are released here. The flag only marks the object as disposed, so subclasses that
''' override this method can follow the standard pattern.
''' </summary>
Protected Overridable Sub Dispose(ByVal disposing As Boolean)
If Not Me.disposedValue Then
If disposing Then
End If
End If
Me.disposedValue = True
End Sub

Public Sub Dispose() Implements IDisposable.Dispose
Dispose(True)
GC.SuppressFinalize(Me)
End Sub
#End Region

End Class
