' Kinetics model whose definition is built either from just a name or from a saved XML section.
' Parameters are rebuilt each time a curve set is attached, and Prepare checks that the model can
' be fitted before use.
Imports Solrato.XmlManagement

Public Class ModelKineticsUserDefined
	Inherits ModelKinetics

#Region "Constructors"
	Public Sub New(ByVal modelName As String)
		_modelName = modelName
	End Sub

	Public Sub New(ByVal modelSection As XmlSection)
		ReadModelFromXML(modelSection)
	End Sub
#End Region

	Protected Friend Overloads Overrides Function Clone() As ModelBase
		' Creates the copy by name and lets the inherited Clone overload fill in the rest.
		Dim newModel As New ModelKineticsUserDefined(_modelName)
		Clone(newModel)
		Return newModel
	End Function

	Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean
		If Not MyBase.AddCurveSet(curveSet, message) Then
			Return False
		End If

		InitParameters()

		Return True
	End Function

	Protected Friend Overrides Function Prepare(ByVal allowParametersDialog As Boolean, ByVal parametersDialogOwner As System.Windows.Forms.Form, ByRef message As String) As Boolean
		If _curveSet.NoIncludedCurves = 0 Then
			message = "No curves with non-zero conc are included."
			Return False
		End If

		' Parameters are created only if none exist, so values set since AddCurveSet are kept.
		If _parameters.Count = 0 Then
			InitParameters()
		End If

		If _modelType = Solrato.Math.MathModelType.Kinetics_single_cycle_model Then
			For Each curve As KinCurveItem In _curveSet.IncludedCurves
				' Single-cycle models reject any included curve with more than one injection.
				If curve.NoInjections > 1 Then
					message = "The model does not support single-cycle kinetics."
					Return False
				End If
			Next
		End If

		If _parameters.Count = 0 Then
			message = "The model contains no parameters."
			Return False
		ElseIf GetNumberOfFittedParameters() = 0 Then
			message = "The model contains only constant parameters."
			Return False
		ElseIf AtLeastOneParameterIsMissingStartValue() Then
			If allowParametersDialog Then
				Dim dialog As New ParametersDialog(Me)
				Return dialog.DoModal(parametersDialogOwner) = DialogResult.OK
			End If

			message = "At least one parameter is missing start value"
			Return False
		End If

		Return True
	End Function

	Protected Friend Overrides Function IsPreDefined() As Boolean
		Return False
	End Function

End Class
