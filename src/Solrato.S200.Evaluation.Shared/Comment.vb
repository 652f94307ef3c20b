''' <summary>
''' Immutable-style holder pairing a Guid identifier with a text value.
''' </summary>
Public Class Comment

    Public Sub New(ByVal id As Guid, ByVal value As String)
        Me.Id = id
        Me.Value = value
    End Sub

    Public Property Id() As Guid

    Public Property Value() As String

End Class
