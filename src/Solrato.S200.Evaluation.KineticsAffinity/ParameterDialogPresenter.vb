' Chooses and shows the parameter dialog for a model, based on whether the model is predefined or
' user-defined and which dialog mode is configured for each kind. Shared helpers fill an
' ImageComboBox with the models allowed for a mode, mark some of them with images, and select an
' item by name. LoadPicturesUsedToMarkModels adds the red dot first and the read-only image
' second. This order produces image indices 0 and 1, which FillComboboxWithAvailableModels relies
' on.
Imports System.Windows.Forms
Imports System.IO
Imports System.ComponentModel

Imports Solrato.S200.Evaluation.KineticsAffinity.Extensions.CurveSetItemExtension
Imports Solrato.Math

Friend Class ParameterDialogPresenter
    Public Property Mode As EnumsAndHelp.KineticsAffinityMode
    Public Property PreDefinedMode As ParameterDialogMode
    Public Property UserDefinedMode As ParameterDialogMode

    Public Sub New(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal preDefinedMode As ParameterDialogMode, ByVal userDefinedMode As ParameterDialogMode)
        Me.Mode = mode
        Me.PreDefinedMode = preDefinedMode
        Me.UserDefinedMode = userDefinedMode
    End Sub

    Public Sub ShowParametersDialog(ByVal parentForm As Form, ByVal currentModel As ModelBase, Optional ByVal readOnlyMode As Boolean = False)

        ' Stays None for a model that is neither predefined nor user-defined, and then no dialog
        ' is shown.
        Dim parameterMode As ParameterDialogMode = ParameterDialogMode.None

        If (currentModel.IsPreDefined()) Then
            parameterMode = Me.PreDefinedMode
        ElseIf (currentModel.IsUserDefined()) Then
            parameterMode = Me.UserDefinedMode
        End If

        Select Case parameterMode
            Case ParameterDialogMode.Simple
                ' The Simple mode gets the fitting dialog with the analysis mode and readOnlyMode.
                ' The Full mode below gets ParametersDialog, which is not given readOnlyMode.
                Using dlg As New ParameterFitDialog
                    dlg.DoModal(parentForm, Me.Mode, currentModel, readOnlyMode)
                End Using
            Case ParameterDialogMode.Full
                Using dlg As New ParametersDialog(currentModel)
                    dlg.DoModal(parentForm)
                End Using
        End Select

    End Sub

    Public Shared Sub FillComboboxWithAvailableModels(ByVal fitCb As ImageComboBox, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal supportConstRmax As Boolean)
        ' Only models whose ModelType is in this list are offered.
        Dim modes() As EnumsAndHelp.KineticsAffinityMode = ModelCreatorCollection.GetModelModes(mode)
        fitCb.Items.Clear()

        For Each modelInfo As ModelCreatorItem In KineticsAffinity.ModelCreators
            If Array.IndexOf(modes, modelInfo.ModelType) > -1 Then
                ' When supportConstRmax is False, models with a constant Rmax are left out. An
                ' instance is created for each candidate model just to test this.
                If supportConstRmax OrElse Not (modelInfo.CreateInstance.HasConstRmax) Then
                    If (modelInfo.IsPreDefined()) Then
                        fitCb.Items.Add(New ImageComboBoxItem(modelInfo.DisplayName, 0)) '0 - index of red dot in image list
                    ElseIf modelInfo.MathModelType = MathModelType.BuildYourOwn Then
                        fitCb.Items.Add(New ImageComboBoxItem(modelInfo.DisplayName, 1)) '1 - index of read-only model image in image list
                    Else
                        ' Added as a plain string, so no image is drawn for it.
                        fitCb.Items.Add(modelInfo.DisplayName)
                    End If
                End If
            End If
        Next

        SelectDefaultModel(fitCb)
    End Sub

    Public Shared Sub SelectDefaultModel(ByVal fitCb As ImageComboBox)
        For Each value As Object In fitCb.Items
            ' Picks the first item, in list order, whose text is one of the two default names. If
            ' no item matches, the current selection is left as it is.
            If value.ToString() = "Steady State Affinity" Or value.ToString() = "1:1 Binding" Or value.ToString() = "1:1 Binding" Or value.ToString() = "Steady State Affinity" Then
                fitCb.SelectedItem = value
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Ordinal, case-sensitive comparison of the item text. The first match wins, and no match
    ''' leaves the selection unchanged.
    ''' </summary>
    Public Shared Sub SelectModel(ByVal fitCb As ImageComboBox, ByVal modelName As String)
        For Each value As Object In fitCb.Items
            If value.ToString() = modelName Then
                fitCb.SelectedItem = value
                Exit For
            End If
        Next
    End Sub

    Public Shared Sub LoadPicturesUsedToMarkModels(ByVal fitCb As ImageComboBox, ByVal meType As Type)
        ' The resource name is the namespace of meType plus the file name, so meType must come
        ' from the assembly and namespace that embed the bitmaps.
        Dim stream As System.IO.Stream = meType.Assembly.GetManifestResourceStream(meType.Namespace + ".LittleRedDot.bmp")
        Dim littleRedDot As New Bitmap(stream)
        stream = meType.Assembly.GetManifestResourceStream(meType.Namespace + ".ReadOnlyModel.bmp")
        Dim readOnlyModel As New Bitmap(stream)
        ' Any existing image list on the combo box is replaced, not appended to.
        fitCb.ImageList = New ImageList
        fitCb.ImageList.Images.Add(littleRedDot)
        fitCb.ImageList.Images.Add(readOnlyModel)
    End Sub

End Class
