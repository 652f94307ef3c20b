' Pairs a name with a color; both are set once by the constructor and only read afterward.
Imports System.Drawing

Friend Class LegendItem
    Private ReadOnly _name As String
    Private ReadOnly _color As Color

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Color() As Color
        Get
            Return _color
        End Get
    End Property

    ''' <summary>
    ''' Stores both arguments without checks, so a Nothing name is kept as given.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal color As Color)
        _name = name
        _color = color
    End Sub

End Class
