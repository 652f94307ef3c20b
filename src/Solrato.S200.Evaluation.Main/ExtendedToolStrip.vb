Public Class ExtendedToolStrip
    Inherits ToolStrip

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Method should be = OnMouseLeave, but that method is protected and I am not able to change the ToolStrip source code
    ''' </summary>
    Public Sub CallOnMouseLeave()
        ' Exposes the protected OnMouseLeave so code outside the class can raise MouseLeave.
        OnMouseLeave(EventArgs.Empty)
    End Sub

End Class
