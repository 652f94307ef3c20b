''' <summary>
''' Turns the slope and intercept of a linear fit into enthalpy and entropy, then combines them into
''' free energy, T·S and activation energy. The vantHoffCalculations flag chooses between a van 't
''' Hoff sign convention and an Eyring-style form.
''' </summary>
Friend Class ThermodynamicEquations

    'by definition
    Private Const BOLTZMANN_CONSTANT As Double = 1.38E-23 'j/k
    Private Const PLACK_CONSTANT As Double = 0.000000000000000000000000000000000663 'j*s 
    Private Const GAS_CONSTANT As Double = 8.314 'j / (mol * k)   'r

    'enthalpie
    Friend Function EntalpyH( _
                    ByVal slope As Double, _
                    ByVal vantHoffCalculations As Boolean _
                    ) As Double
        If vantHoffCalculations Then
            Return slope * (GAS_CONSTANT)
        Else
            ' The two branches differ only in sign: slope 1000 gives 8314 here and -8314 when the
            ' flag is set.
            Return -slope * (GAS_CONSTANT)
        End If
    End Function

    'entropie
    Friend Function EntropyS( _
                    ByVal intercept As Double, _
                    ByVal vantHoffCalculations As Boolean _
                    ) As Double
        If vantHoffCalculations Then
            Return -intercept * GAS_CONSTANT
        Else
            ' The Eyring intercept contains ln(kB/h), which is removed before scaling by R.
            Return GAS_CONSTANT * (intercept - System.Math.Log((BOLTZMANN_CONSTANT / PLACK_CONSTANT)))
        End If
    End Function

    'free energy
    Friend Function FreeEnergyG( _
                    ByVal temperature As Double, _
                    ByVal H As Double, _
                    ByVal S As Double _
                    ) As Double
        ' With H = -50000, T = 298 and S = -100, the result is -50000 + 29800 = -20200.
        Return H - (temperature * S)
    End Function

    'tds
    Friend Function TdS( _
            ByVal temperature As Double, _
            ByVal s As Double _
            ) As Double
        Return temperature * s
    End Function

    'activation energy
    Friend Function ActivationEnergy( _
                    ByVal temperature As Double, _
                    ByVal H As Double _
                    ) As Double
        ' At 298 K, R·T adds about 2478 to H.
        Return H + (GAS_CONSTANT * temperature)
    End Function

    'kd
    Friend Function KD( _
            ByVal ka As Double, _
            ByVal kdLowerCase As Double _
            ) As Double
        ' A zero ka yields infinity or NaN under Double division rather than throwing.
        Return kdLowerCase / ka
    End Function
End Class
