''' <summary>
''' The rest of the analyte reactant (031 ReactantItem.vb): the number of ligand sites one analyte
''' molecule blocks, an expression as text; "" means none. The interaction editor multiplies the
''' analyte's response by it.
''' </summary>
Partial Friend Class AnalyteItem

    Private _noOfBlockedSites As String

    Friend Property NoOfBlockedSites() As String
        Get
            Return _noOfBlockedSites
        End Get
        Set(ByVal Value As String)
            _noOfBlockedSites = Value
        End Set
    End Property

End Class
