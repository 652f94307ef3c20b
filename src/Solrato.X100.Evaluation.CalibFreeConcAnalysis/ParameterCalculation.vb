Imports Solrato.Math
Imports Solrato.UserManagement
Imports Solrato.X100.SharedModules
Imports Solrato.ExceptionManagement
Imports Solrato.XmlManagement

''' <summary>
''' Class for handling parameter calculation or derivation.
''' </summary>
''' <remarks>
''' The following tasks should be handled by this class:
''' 1. Know what parameters the class should be able to derive.
''' 2. Receiving a request for a calculation and carry out the calculation.
''' </remarks>
Public NotInheritable Class ParameterCalculation

#Region "Constants"

    ''' <summary>
    ''' The exponent 1/3 applies to the width × length term, and 2/3 applies to the diffusion
    ''' constant and the height.
    ''' </summary>
    Private Const _DIFFUSION_FACTOR_TC As Double = 0.3333333333333333 ' (1/3)
    Private Const _TEMP_CONVERSION_FACTOR As Double = 273 ' Kelvin
    Private Const _TEMP_BASE_FACTOR As Double = 293 ' Kelvin
    Private Const _DIFFUSION_DENSITY As Double = 1.002 ' (gram/cm3)
    'Diffusion calculation temperature base line
    Private Const _DIFF_DEN As Double = 0.6666666666666666
    'Mol weight calculation conversion constant
    Private Const _MOL_WEIGHT_CONV_CONST As Double = 0.81           'change 1.21 --> 0.81

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Returns False and leaves value unchanged when the series has no flow cell information.
    ''' </summary>
    Private Shared Function Calculatetc(ByVal seriesIndex As Integer, _
        ByVal curveSet As CurveSetItem, ByRef value As Double) As Boolean

        Dim tc As Double
        Dim height, width, length, diffusionConstant, molWt As Double
        Dim serie As SampleSeriesItem
        Dim sampleSeriesInfo As SampleSeriesInformation

        serie = curveSet.GetSeries(seriesIndex)
        sampleSeriesInfo = serie.SampleSeriesInfo

        'If flow cell information not available
        If IsNothing(sampleSeriesInfo.FlowCellInfo) = True Then
            Return False
        End If

        height = sampleSeriesInfo.FlowCellInfo.GetFlowCellHeight(sampleSeriesInfo.FlowCellNumber)             'gets flowcell height
        width = sampleSeriesInfo.FlowCellInfo.GetFlowCellWidth(sampleSeriesInfo.FlowCellNumber)             'gets flowcell width
        length = sampleSeriesInfo.FlowCellInfo.GetFlowCellLength(sampleSeriesInfo.FlowCellNumber)           'gets flowcell length
        diffusionConstant = serie.SampleSeriesInfo.DiffusionConstant                    'gets diffusion at particular temp
        molWt = serie.SampleSeriesInfo.MolecularWeight

        'Mass transport coefficient calculation formula
        tc = (((_MOL_WEIGHT_CONV_CONST * CalibrationFreeConcSettings.TcCalcConst1 * molWt * CalibrationFreeConcSettings.TcCalcConst2 * diffusionConstant ^ _DIFF_DEN) / (height ^ _DIFF_DEN * (CalibrationFreeConcSettings.TcCalcConst3 * width * length) ^ _DIFFUSION_FACTOR_TC)))

        ' tc grows linearly with molecular weight. Doubling the diffusion constant multiplies
        ' tc by 2^(2/3) ≈ 1.587, doubling the height divides it by 1.587, and doubling the
        ' width or length divides it by 2^(1/3) ≈ 1.26.
        value = tc

        Return True
    End Function

#End Region

#Region "Friend Methods"
    ''' <summary>
    ''' Method for initiate parameter calculation.
    ''' </summary>
    ''' <remarks>
    ''' Here the actual work of calculating parameters will be done.
    ''' </remarks>
    Friend Overloads Shared Function CalculateSeriesParameter(ByVal seriesIndex As Integer, ByVal curveSet As CurveSetItem, _
        ByVal parameterName As String, ByRef value As Double) As Boolean

        ' Only the name "tc" is derived. Any other name falls through, returns False and
        ' leaves value unchanged.
        Select Case parameterName
            Case "tc"
                Return Calculatetc(seriesIndex, curveSet, value)
        End Select

        Return False

    End Function

    Friend Shared Sub CalulateDiffusionAtTemperature(ByVal diffusionAt20Deg As Double, _
        ByVal calculateTemp As Double, ByRef value As Double)

        Dim diff, v As Double
        ' The Kelvin offset used here is 273, matching the 293 base, which is 20 °C under the
        ' same offset.
        Dim calcTempKelvin As Double = calculateTemp + _TEMP_CONVERSION_FACTOR
        ' CInt rounds the temperature for the viscosity lookup, for example 24.6 to 25, while
        ' the Kelvin term keeps the exact value.
        v = CalibrationFreeConcSettings.GetViscosityValueAtTemperature(CInt(calculateTemp))                'gets the viscosity temperature graph for particular temperature and viscocity
        ' At 20 °C the temperature ratio is 293/293 = 1, so the result is D20 × 1.002 / v. It
        ' equals D20 only when the lookup returns 1.002.
        diff = _DIFFUSION_DENSITY * calcTempKelvin * diffusionAt20Deg / (v * _TEMP_BASE_FACTOR)
        value = diff

    End Sub

#End Region

#Region "Private Constructors"

    Private Sub New()

    End Sub

#End Region

End Class
