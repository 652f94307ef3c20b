''' <summary>
''' A plain holder with no validation. Until set, the strings are Nothing and Color is
''' Color.Empty.
''' </summary>
Public Class ColumnItem
    ''' <summary>
    ''' _index and _response stay 0 until set, and the setters check nothing, so negative indexes
    ''' and NaN or infinite responses are stored as given.
    ''' </summary>
    Private _index As Integer
    Private _groupDisplaytext As String
    Private _response As Double
    Private _toolTip As String
    Private _columnLabel As String
    Private _color As System.Drawing.Color

    ''' <summary>
    ''' Every property here is Friend, so only code in the same assembly can read or write it, even
    ''' though the class itself is Public.
    ''' </summary>
    Friend Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Friend Property GroupDisplayText() As String
        Get
            Return _groupDisplaytext
        End Get
        Set(ByVal value As String)
            _groupDisplaytext = value
        End Set
    End Property

    Friend Property Response() As Double
        Get
            Return _response
        End Get
        Set(ByVal value As Double)
            _response = value
        End Set
    End Property

    Friend Property ToolTip() As String
        Get
            Return _toolTip
        End Get
        Set(ByVal value As String)
            _toolTip = value
        End Set
    End Property

    Friend Property ColumnLabel() As String
        Get
            Return _columnLabel
        End Get
        Set(ByVal value As String)
            _columnLabel = value
        End Set
    End Property

    ''' <summary>
    ''' Color is a structure, so the getter hands back a copy, and the stored value changes only
    ''' when a new Color is assigned.
    ''' </summary>
    Friend Property Color() As System.Drawing.Color
        Get
            Return _color
        End Get
        Set(ByVal value As System.Drawing.Color)
            _color = value
        End Set
    End Property
End Class
