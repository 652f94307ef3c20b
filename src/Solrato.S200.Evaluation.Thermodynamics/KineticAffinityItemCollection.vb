' Wraps a SortedCollection of KineticAffinityItem objects keyed by evaluation item name. Items are
' added one at a time, and SortCalibrationItems sorts the collection's Items. Clone gives a new
' instance that holds the SortedCollection's own Clone result instead of the same set.
Option Strict On
Option Explicit On 

Imports Solrato.S200.Evaluation.Shared

Friend Class KineticAffinityItemCollection
    Implements ICloneable

    Public Sub New()
        MyBase.New()
    End Sub

    Friend ReadOnly Property KineticAffinityItemSet() As SortedCollection
        Get
            Return _kineticAffinityItemSet
        End Get
    End Property

    Friend Sub AddKineticAffinityItem(ByVal evaluationItemName As String, _
                                 ByVal theKineticAffinityItem As KineticAffinityItem)
        _kineticAffinityItemSet.Add(evaluationItemName, theKineticAffinityItem)
    End Sub


    Friend Sub SortCalibrationItems()
        ' Items added through AddKineticAffinityItem implement IComparable by model number, so a
        ' default Sort on them orders them by that number.
        _kineticAffinityItemSet.Items.Sort()
    End Sub

    Friend Function Clone() As Object Implements ICloneable.Clone
        Dim theClonedInstance As New KineticAffinityItemCollection

        theClonedInstance._kineticAffinityItemSet = DirectCast(_kineticAffinityItemSet.Clone, SortedCollection)

        Return theClonedInstance
    End Function

    Private _kineticAffinityItemSet As New SortedCollection

End Class
