''' <summary>
''' 1:1 binding under partial mass transport limitation: the analyte reaches the surface at the rate
''' kt (C - Cs), kt = tc * flow^(1/3), and binds the ligand at ka Cs (Rmax - AB) - kd AB. The
''' concentration Conc, present only during the injection, is fitted from curves at two or more
''' flow rates. All behaviour comes from CalibFreeConcOneToOne.xml.
''' </summary>
Public Class CalibFreeConcOneToOne
    Inherits ModelCalibrationFreeConcPreDefined

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
        MyBase.ReadFromXML(MyBase.GetType(), MyBase.GetType().Name & ".xml")
    End Sub

#End Region

#Region " Protected Methods "

    Protected Overrides Function Clone() As ModelBase
        Dim result As New CalibFreeConcOneToOne
        MyBase.Clone(result)
        Return result
    End Function

#End Region

End Class
