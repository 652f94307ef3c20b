''' <summary>
''' Event data that carries one class name, set in the constructor and read-only afterwards.
''' </summary>
Friend Class ItemEventArgs
    Inherits System.EventArgs

    Private ReadOnly _className As String

    Public ReadOnly Property ClassName() As String
        Get
            Return _className
        End Get
    End Property

    Public Sub New(ByVal className As String)

        _className = className

    End Sub
End Class
