' Constructing this class runs a complete model-editing session. The mode is derived from text,
' predefined model creators and user-defined models stored in a file are loaded, and a modal
' dialog edits them. The user models are saved only after the dialog returns. Any failure is shown
' in a dialog, and the loaded collections are released either way.
Option Explicit On
Option Strict On

Imports System.IO

Public Class ModelAdministration

    Private _mode As EnumsAndHelp.KineticsAffinityMode
    Private _preDefinedModelCreators As ModelCreatorCollection
    Private _userDefindedModels As UserDefinedModels

    ''' <summary>
    ''' Blocks until the modal dialog closes.
    ''' </summary>
    Public Sub New(ByVal mainForm As Form, ByVal modeText As String)
        MyBase.New()

        Try
            _mode = GetMode(modeText)

            _preDefinedModelCreators = New ModelCreatorCollection(True)

            _userDefindedModels = New UserDefinedModels
            _userDefindedModels.OpenFromFile()

            Dim modelAdministrationDialog As New ModelAdministrationDialog
            modelAdministrationDialog.DoModal(mainForm, ModelAdministration.GetIcon(_mode), _mode, _preDefinedModelCreators, _userDefindedModels)
            ' Reached only when loading and the dialog completed without an exception, so a failed
            ' session writes nothing.
            _userDefindedModels.SaveToFile()

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(mainForm, ex)

        Finally
            _preDefinedModelCreators = Nothing
            _userDefindedModels = Nothing
        End Try
    End Sub

    Public Shared Function GetIcon(ByVal modeText As String) As System.Drawing.Icon
        Return GetIcon(GetMode(modeText))
    End Function

    ''' <summary>
    ''' Matching is exact and case-sensitive. Any other text, such as "affinity", yields Undefined.
    ''' </summary>
    Private Shared Function GetMode(ByVal modeText As String) As EnumsAndHelp.KineticsAffinityMode
        If modeText = "Affinity" Then
            Return EnumsAndHelp.KineticsAffinityMode.Affinity
        ElseIf modeText = "Kinetics" Then
            Return EnumsAndHelp.KineticsAffinityMode.Kinetics
        Else
            Return EnumsAndHelp.KineticsAffinityMode.Undefined
        End If
    End Function

    Private Shared Function GetIcon(ByVal mode As EnumsAndHelp.KineticsAffinityMode) As System.Drawing.Icon
        Dim manifestResourceName As String
        Dim resourceType As Type = GetType(ModelAdministration)
        Dim stream As Stream

        ' Undefined and Kinetics both fall through to the kinetics icon.
        If mode = EnumsAndHelp.KineticsAffinityMode.Affinity OrElse mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            manifestResourceName = "affinity_48x48.ico"
        Else
            manifestResourceName = "kinetics_48x48.ico"
        End If

        ' The name is resolved relative to the namespace of ModelAdministration.
        stream = resourceType.Assembly.GetManifestResourceStream(resourceType, manifestResourceName)
        ' Disposes the resource stream once the Icon has been built from it.
        Using stream
            Return New Icon(stream)
        End Using
    End Function
End Class
