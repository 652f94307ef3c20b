''' <summary>
''' Holds two Boolean switches for concentration analysis that only code within the same assembly
''' can read or set, alongside enums for help topics and chart flag values.
''' </summary>
Public Class ConcentrationConfigSettings
#Region " Fields "
    Private _useControlSamples As Boolean
    Private _assayStepValid As Boolean
#End Region

#Region " Constructors "
#End Region

#Region " Properties "
    ''' <summary>
    ''' Both flags read False until a caller sets them, because Boolean fields default to False.
    ''' </summary>
    Friend Property UseControlSamples() As Boolean
        Get
            Return _useControlSamples
        End Get
        Set(ByVal value As Boolean)
            _useControlSamples = value
        End Set
    End Property
    Friend Property AssayStepValid() As Boolean
        Get
            Return _assayStepValid
        End Get
        Set(ByVal value As Boolean)
            _assayStepValid = value
        End Set
    End Property
#End Region

#Region " Methods "
#End Region
End Class
''' <summary>
''' The explicit values keep each topic's number fixed even if members are reordered or new ones are
''' inserted.
''' </summary>
Friend Enum HelpTopic
    Results = 0
    ResultsSamples = 1
    Calibration = 2
    Control = 3
    Sample = 4
    ShowSensorgram = 5
End Enum

''' <summary>
''' BChart5 flag arguments (bShow of cCrvShowInLegend, ...): 1 is true.
''' </summary>
Friend Enum BChartBoolean
    bcTrue = 1
End Enum
