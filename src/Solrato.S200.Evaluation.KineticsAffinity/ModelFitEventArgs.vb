''' <summary>
''' Event data that carries one ModelFit, set by the constructor and replaceable afterwards through
''' the Model property.
''' </summary>
Public Class ModelFitEventArgs
    Inherits EventArgs


    Private _Model As ModelFit
    Public Property Model() As ModelFit
        Get
            Return _Model
        End Get
        Set(ByVal value As ModelFit)
            _Model = value
        End Set
    End Property

    Public Sub New(ByVal model As ModelFit)
        Me.Model = model
    End Sub

End Class
