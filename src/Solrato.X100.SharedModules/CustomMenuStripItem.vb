Namespace Global.Solrato.S200.SharedModules

    ''' <summary>
    ''' A menu item with its text, image and click handler given at once.
    ''' </summary>
    Public Class CustomMenuStripItem
        Inherits ToolStripMenuItem

        Public Sub New(ByVal text As String, ByVal image As Image, ByVal onClick As EventHandler)
            MyBase.New(text, image, onClick)
        End Sub

    End Class

End Namespace
