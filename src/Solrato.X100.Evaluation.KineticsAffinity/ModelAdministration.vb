''' <summary>
''' The Models menu of the main program creates this by name with (main form, "Kinetics" or
''' "Affinity"): it loads the user models, shows the model administration dialog and saves the
''' user models when the dialog closes. If loading or the dialog throws, nothing is saved.
''' </summary>
Public Class ModelAdministration

    Public Sub New(ByVal mainForm As Form, ByVal modeText As String)
        MyBase.New()

        Try
            Dim mode As EnumsAndHelp.KineticsAffinityMode
            If modeText = "Affinity" Then
                mode = EnumsAndHelp.KineticsAffinityMode.Affinity
            ElseIf modeText = "Kinetics" Then
                mode = EnumsAndHelp.KineticsAffinityMode.Kinetics
            Else
                mode = EnumsAndHelp.KineticsAffinityMode.Undefined
            End If

            Dim userDefinedModels As New UserDefinedModels
            userDefinedModels.OpenFromFile()

            Dim modelAdministrationDialog As New ModelAdministrationDialog
            modelAdministrationDialog.DoModal(mainForm, mode, New ModelCreatorCollection(True), userDefinedModels)
            userDefinedModels.SaveToFile()

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(mainForm, ex)
        End Try
    End Sub

End Class
