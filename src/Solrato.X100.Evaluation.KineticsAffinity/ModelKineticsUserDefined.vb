Option Strict On
Option Explicit On
Option Infer Off

Imports Solrato.XmlManagement
Imports Solrato.X100.Evaluation.EvaluationManagement

''' <summary>
''' Model whose definition is entered by the user; IsPreDefined returns False.
''' </summary>
Public Class ModelKineticsUserDefined
    Inherits ModelKinetics

    ''' <summary>
    ''' Constructor for user defined model.
    ''' </summary>
    Public Sub New(ByVal modelName As String)
        _modelName = modelName
    End Sub

    ''' <summary>
    ''' This constructor is only used to deserialize a model from xml.
    ''' </summary>
    Public Sub New(ByVal modelSection As XmlSection)
        Me.ReadModelFromXML(modelSection)
    End Sub

    ''' <summary>
    ''' Makes a complete copy of this object.
    ''' </summary>
    Protected Friend Overrides Function Clone() As ModelBase
        ' The name goes to the constructor; the rest of the state is passed on through the
        ' Clone overload that takes the new object.
        Dim userDefinedModel As New ModelKineticsUserDefined(_modelName)
        Clone(userDefinedModel)
        Return userDefinedModel
    End Function

    ''' <summary>
    ''' See base class documentation.
    ''' </summary>
    ''' <remarks> This class adds model specifix processing after adding the curve set. </remarks>
    Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean

        If Not MyBase.AddCurveSet(curveSet, message) Then
            Return False
        End If

        ' Parameters are initialized once the curve set is attached. Prepare in this class
        ' does not call InitParameters, so it relies on this step having run.
        InitParameters()

        Return True

    End Function

    ''' <summary>
    ''' See base class documentation.
    ''' </summary>
    ''' <remarks> Ensures that the model parameters are initialized </remarks>
    Friend Overrides Function Prepare(ByVal allowParametersDialog As Boolean, ByVal parametersDialogOwner As Form, ByRef message As String) As Boolean

        ' See if there are parameters missing start values
        If Not AtLeastOneParameterIsMissingStartValue() Then
            Return True
        End If

        ' Display parameters dialog if allowed
        If allowParametersDialog Then
            Dim parametersDlg As ParametersDialog = New ParametersDialog(Me)
            ' When the dialog is not confirmed, the function returns the default False without
            ' setting message.
            If parametersDlg.DoModal(parametersDialogOwner) = DialogResult.OK Then
                Return True
            End If
        Else
            message = "At least one parameter is missing start value"
            Return False
        End If

    End Function

    ''' <summary>
    ''' See base class documentation.
    ''' </summary>
    ''' <remarks> This class is never pre-defined. </remarks>
    Friend Overrides Function IsPreDefined() As Boolean
        Return False
    End Function

End Class
