''' <summary>
''' One bar of the chart: the response of one report point of one curve in one cycle, with the
''' cycle's keywords (sample name, concentration, titration concentrations, purpose) and the bar's
''' color. Filled by BindingAnalysis.CreateBarItems.
''' </summary>
Public Class BarItem
    ''' <summary>
    ''' Until it is set, the response is 0.0, the default for Double.
    ''' </summary>
    Private _response As Double
    Private _curve As String
    ''' <summary>
    ''' BarItemCollection.Add copies File, Cycle, ReportPoint, SampleName or Curve into the group
    ''' key, depending on GroupBy. So changing any of these after Add does not move the bar to
    ''' another group.
    ''' </summary>
    Private _file As Integer
    Private _cycle As Integer
    Private _sampleName As String
    Private _reportPoint As String
    ''' <summary>
    ''' The concentration is held as text and never parsed here, so any formatting in the source
    ''' value is kept.
    ''' </summary>
    Private _concentration As String
    Private _purpose As String
    ''' <summary>
    ''' Until it is set, the color is the structure default, which equals Color.Empty.
    ''' </summary>
    Private _color As System.Drawing.Color
    ''' <summary>
    ''' The dictionary is created with the item, so TitrationConc is never Nothing. Its default
    ''' comparer makes column names case-sensitive.
    ''' </summary>
    Private _titrationConc As New Dictionary(Of String, String)

    Friend Property Response() As Double
        Get
            Return _response
        End Get
        Set(ByVal value As Double)
            _response = value
        End Set
    End Property

    Friend Property Curve() As String
        Get
            Return _curve
        End Get
        Set(ByVal value As String)
            _curve = value
        End Set
    End Property

    Friend Property File() As Integer
        Get
            Return _file
        End Get
        Set(ByVal value As Integer)
            _file = value
        End Set
    End Property

    Friend Property Cycle() As Integer
        Get
            Return _cycle
        End Get
        Set(ByVal value As Integer)
            _cycle = value
        End Set
    End Property

    Friend Property SampleName() As String
        Get
            Return _sampleName
        End Get
        Set(ByVal value As String)
            _sampleName = value
        End Set
    End Property

    Friend Property ReportPoint() As String
        Get
            Return _reportPoint
        End Get
        Set(ByVal value As String)
            _reportPoint = value
        End Set
    End Property

    Friend Property Concentration() As String
        Get
            Return _concentration
        End Get
        Set(ByVal value As String)
            _concentration = value
        End Set
    End Property

    Friend Property Purpose() As String
        Get
            Return _purpose
        End Get
        Set(ByVal value As String)
            _purpose = value
        End Set
    End Property

    Friend Property Color() As System.Drawing.Color
        Get
            Return _color
        End Get
        Set(ByVal value As System.Drawing.Color)
            _color = value
        End Set
    End Property

    ''' <summary>
    ''' Titration concentration values by column (display) name.
    ''' </summary>
    Friend ReadOnly Property TitrationConc() As Dictionary(Of String, String)
        Get
            ' This returns the live dictionary, so a caller's changes affect this bar.
            Return _titrationConc
        End Get
    End Property

    Friend Sub AddTitrationConcentration(ByVal columnName As String, ByVal value As String)
        ' The indexer adds or overwrites, so a repeated column name keeps the last value and never
        ' throws, unlike Dictionary.Add.
        _titrationConc(columnName) = value
    End Sub
End Class
