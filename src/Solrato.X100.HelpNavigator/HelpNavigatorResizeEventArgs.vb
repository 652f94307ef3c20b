''' <summary>
''' The navigator window's new place and size after the user moved or sized it.
''' </summary>
Public Class HelpNavigatorResizeEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Values are stored as passed to the constructor. Nothing here checks or limits them.
    ''' </summary>
    Private _x As Integer
    Private _y As Integer
    Private _width As Integer
    Private _height As Integer

    Public ReadOnly Property X() As Integer
        Get
            Return _x
        End Get
    End Property
    Public ReadOnly Property Y() As Integer
        Get
            Return _y
        End Get
    End Property
    Public ReadOnly Property Width() As Integer
        Get
            Return _width
        End Get
    End Property
    Public ReadOnly Property Height() As Integer
        Get
            Return _height
        End Get
    End Property

    ''' <summary>
    ''' Fixed at construction. The four read-only properties only hand the values back, so a handler
    ''' cannot change the reported place or size.
    ''' </summary>
    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        _x = x
        _y = y
        _width = width
        _height = height
    End Sub

End Class
