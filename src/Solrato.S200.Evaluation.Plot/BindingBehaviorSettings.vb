' Holds three Double settings that are either seeded from PlotConfigSettings defaults or read from
' an XmlSection, and writes them back to a section. Reading and saving use the same node-name
' constants, so a section filled by Save can be read back by the section constructor.
Imports Solrato.XmlManagement

Friend Class BindingBehaviorSettings

#Region " Fields "

    ''' <summary>
    ''' Node names shared by the reading constructor and Save; renaming one breaks reading of
    ''' previously saved sections.
    ''' </summary>
    Private Const _SLOPE_NODE As String = "Slope"
    Private Const _SLOW_DISS_NODE As String = "SlowDiss"
    Private Const _R_LARGER_THAN_RMAX_NODE As String = "RLargerThanRmax"

#End Region


#Region " Fields "

    Private _Slope As Double
    Private _SlowDiss As Double
    Private _RLargerThanRmax As Double

#End Region

#Region " Properties "


    Public Property Slope() As Double
        Get
            Return _Slope
        End Get
        Set(ByVal value As Double)
            _Slope = value
        End Set
    End Property

    Public Property SlowDiss() As Double
        Get
            Return _SlowDiss
        End Get
        Set(ByVal value As Double)
            _SlowDiss = value
        End Set
    End Property

    Public Property RLargerThanRmax() As Double
        Get
            Return _RLargerThanRmax
        End Get
        Set(ByVal value As Double)
            _RLargerThanRmax = value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        Slope = PlotConfigSettings.SlopeDefault
        SlowDiss = PlotConfigSettings.SlowDissDefault
        RLargerThanRmax = PlotConfigSettings.RLargerThanRmaxDefault
    End Sub

    ''' <summary>
    ''' Reads each value by node name through GetDouble; this constructor substitutes no
    ''' PlotConfigSettings default, so a missing node is handled only by GetDouble.
    ''' </summary>
    Public Sub New(ByVal section As XmlSection)
        Slope = section.GetDouble(_SLOPE_NODE)
        SlowDiss = section.GetDouble(_SLOW_DISS_NODE)
        RLargerThanRmax = section.GetDouble(_R_LARGER_THAN_RMAX_NODE)
    End Sub

#End Region

#Region " Public Methods "
    Public Sub Save(ByVal section As XmlSection)
        section.AddChildNode(_SLOPE_NODE, Slope)
        section.AddChildNode(_SLOW_DISS_NODE, SlowDiss)
        section.AddChildNode(_R_LARGER_THAN_RMAX_NODE, RLargerThanRmax)
    End Sub

#End Region

End Class
