''' <summary>
''' Event data carrying only a settable Cancel flag; the Friend constructor limits creation to this
''' assembly.
''' </summary>
Public Class ShowHelpEventArgs
    Inherits EventArgs
    Friend Sub New()
    End Sub

#Region "New 5.0"
    Public Property Cancel() As Boolean
#End Region

End Class
