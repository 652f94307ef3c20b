Imports Solrato.S200.Evaluation.KineticsAffinity

Public Class ModelAdministrationTests

    ' New with a template, as the Model Administration does: the predefined model's definition becomes a user model,
    ' is saved to a User.model file, read back and made into a model by its creator.
    <Fact>
    Public Sub UserModelSavedAndLoaded()
        Dim fileName As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".model")
        Try
            Dim section = New ModelCreatorCollection(True).First(Function(m) m.DisplayName = "Steady State Affinity").GetModelDefinition()
            section.GetAttribute("Name").Value = "My Affinity"
            section.AddAttribute("Type", "Affinity")
            Dim models As New UserDefinedModels
            models.Add(section)
            models.SaveToFile(fileName)

            Dim loaded As New UserDefinedModels
            Assert.True(loaded.OpenFromFile(fileName))
            Dim creator As New ModelCreatorItem
            Assert.True(creator.Create(loaded.Item("MY AFFINITY", EnumsAndHelp.KineticsAffinityMode.Affinity)))
            Assert.Equal("Equation", loaded.Item("My Affinity", EnumsAndHelp.KineticsAffinityMode.Affinity).GetAttribute("EditMode").Value)
            Assert.Equal("My Affinity", creator.CreateInstance().ModelName)
        Finally
            If File.Exists(fileName) Then File.Delete(fileName)
        End Try
    End Sub

End Class
