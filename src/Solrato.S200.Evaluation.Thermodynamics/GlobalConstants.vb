''' <summary>
''' Modes the import table control is initialised in. Init receives the item's
''' Thermodynamics.EvaluationMode as an Integer: Affinity is the Edit dialog, where ligand and
''' sample stay as stored, and Manual is the Result form, whose results are fixed.
''' </summary>
Friend NotInheritable Class GlobalConstants
    Friend Enum ResultMode
        Affinity = Thermodynamics.EvaluationMode.Edit
        Manual = Thermodynamics.EvaluationMode.Result
    End Enum
End Class
