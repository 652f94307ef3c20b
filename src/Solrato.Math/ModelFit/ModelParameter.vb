' Holds one fit parameter's name and a Short fit code for the native fitter: the ParameterFit
' value, with 16 added by bitwise Or when the parameter must stay positive.
Namespace ModelFit
    
    Public Class ModelParameter
        
        Private _name As String
        
        Private _fit As Short
        
        Friend Sub New(ByVal name As String, ByVal fit As ParameterFit, ByVal positive As Boolean)
            _name = name
            _fit = CType(fit, Short)
            If positive Then
                ' E.g. FitGlobal (2) for a positive parameter gives 18.
                _fit = _fit Or 16S
            End If
        End Sub
        
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property
        
        Public ReadOnly Property Fit() As Short
            Get
                Return _fit
            End Get
        End Property
    End Class
    
End Namespace
