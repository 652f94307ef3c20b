Imports Solrato.Data.DataManagementBase

#Region "Class AnalyteConcPoint"
Public Class AnalyteConcPoint
    Inherits AnalyteConcPointBase

    '***************************************************************************
    'METHODE NAME:      Clone
    'METHODE PURPOSE:   Create an identical copy of the current class
    'ARGUMENTS:         See below
    'RETURN VALUES:     See below
    '***************************************************************************
    Public Overloads Function Clone() As AnalyteConcPoint

        ' Only _concentration is copied, so any field added to this class must also be copied
        ' here or the copy silently loses it.
        Dim co As AnalyteConcPoint = New AnalyteConcPoint()

        co._concentration = Me._concentration
        Return co

    End Function

End Class
#End Region
