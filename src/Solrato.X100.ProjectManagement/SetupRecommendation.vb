' Reads a recommendation from an XML section: each "Chip" node, in document order, becomes a
' RecommendedChip built from its own section. Chips returns the list itself, not a copy, so
' changes a caller makes to it change this recommendation.
Imports System.Xml
Imports Solrato.XmlManagement
Public Class SetupRecommendation

    ' This class holds the setup recommendation
    Private _listOfChips As System.Collections.Generic.List(Of RecommendedChip)

    Public Sub New(ByVal recommendationSection As XmlSection)
        Me._listOfChips = New System.Collections.Generic.List(Of RecommendedChip)

        ' Loop through the Chips and create them

        For Each recommendationNode As XmlNode In recommendationSection.GetNodes("Chip")
            Dim chip As New RecommendedChip(New XmlSection(recommendationNode))

            Me._listOfChips.Add(chip)
        Next

    End Sub

#Region " Properties "

    Public ReadOnly Property Chips() As System.Collections.Generic.List(Of RecommendedChip)
        Get
            Return Me._listOfChips
        End Get
    End Property

#End Region

End Class
