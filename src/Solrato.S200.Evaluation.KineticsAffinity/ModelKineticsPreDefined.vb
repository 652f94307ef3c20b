' Holds a predefined kinetics model read from XML and rewrites it when a curve set has several
' sample subsets. The single Rmax term, Rmax parameter and Rmax report entry are each split into
' one per subset, each weighted by a constant indicator parameter i1, i2 and so on. AddCurveSet
' drives this, first snapshotting the unsplit definition into the _original fields or restoring it
' from them, so each rewrite starts from the same base. Save and Open persist that snapshot and
' the subset count. CalculateSquaredResidualSum evaluates the fit at the current parameter values,
' and the CalculateUValue overloads perturb chosen parameters in place around it.
Imports System.IO
Imports Solrato.XmlManagement
Imports Solrato.Math

Public MustInherit Class ModelKineticsPreDefined
	Inherits ModelKinetics
	'Names for variables started with "_" coincides with xml-tags and are used when accessing them via drop-down-lists and when saving 
	Private Const _NODE_NO_SUBSETS As String = "noSubsets"
	''' <summary>
	''' Subset count that the current expression, template and report list were built for.
	''' AddCurveSet compares against it to skip rebuilding, and it starts at 1 to match an unsplit
	''' definition.
	''' </summary>
	Private _noSubsets As Integer = 1

	'Names for variables started with "_Original..." should only be used when saving model information to experiment file
	Private Const _SECTION_ORIGINAL As String = "Original"
	Private Const _NODE_BASE_EXPRESSION As String = "BaseExpression"
	Private Const _SECTION_PARAMETERS_TEMPLATE As String = "ParametersTemplate"
	'The "_Original..." variables should only be used when trend data is calculated
	Private _originalBaseExpression As String
	Private _originalParametersTemplate As TemplateParameterListItem
	Private _originalReportParameters As ReportParameterListItem

#Region "Helpful Methods"
	'Usually used in constructors
	Protected Sub ReadFromXML(ByVal model As Type, ByVal embeddedResourceXMLName As String)
		' The resource name is scoped by the namespace of the given type, so it is the bare
		' resource name next to that type.
		Dim stream As Stream = model.Assembly.GetManifestResourceStream(model, embeddedResourceXMLName)
		Dim modelData As String
		Using reader As New StreamReader(stream)
			modelData = reader.ReadToEnd
		End Using
		Dim modelSection As New XmlSection(modelData, New System.Xml.XmlDocument)
		ReadModelFromXML(modelSection)
	End Sub

	''' <summary>
	''' The first call snapshots the current definition and later calls put the snapshot back.
	''' Clones are used in both directions, so later edits to the working copies never reach the
	''' snapshot.
	''' </summary>
	Private Sub RestoreOriginalValues()
		If _originalBaseExpression Is Nothing Then
			_originalBaseExpression = _baseExpression
		Else
			_baseExpression = _originalBaseExpression
		End If
		If _originalParametersTemplate Is Nothing Then
			_originalParametersTemplate = _parametersTemplate.Clone
		Else
			_parametersTemplate = _originalParametersTemplate.Clone
		End If
		If _originalReportParameters Is Nothing Then
			_originalReportParameters = _reportParameters.Clone
		Else
			_reportParameters = _originalReportParameters.Clone
		End If
	End Sub

	Protected Overridable Sub UpdateModelDefinitionForMultipleSubsets()
		' Builds one weighted term per subset, e.g. 3 subsets give Rmax_1*i1+Rmax_2*i2+Rmax_3*i3.
		' Every occurrence of the text Rmax in the expression is then replaced by that sum as
		' plain text.
		Dim tmp As String = "Rmax_1*i1"
		'Add more Rmax
		For index As Integer = 2 To _curveSet.NoSubsets
			tmp += "+Rmax_" & index.ToString & "*i" & index.ToString
		Next

		_baseExpression = _baseExpression.Replace("Rmax", tmp)
	End Sub

	Protected Overridable Sub UpdateParametersTemplateForMultipleSubsets()
		Dim index As Integer = 0

		' Swaps the first Rmax entry for Rmax_1..Rmax_n at the same position, each built from the
		' original entry. The loop is left right after the change because the collection was
		' modified while being enumerated.
		For Each param As TemplateParameterItem In _parametersTemplate
			If param.Name = "Rmax" Then
				'Remove Rmax
				_parametersTemplate.Remove(param)
				'Add more Rmax
				For i As Integer = 1 To _curveSet.NoSubsets
					_parametersTemplate.Insert(index, New TemplateParameterItem(param, "Rmax_" & i.ToString))
					index += 1
				Next
				Exit For
			End If
			index += 1
		Next
		'Add more i-parameters
		For i As Integer = 1 To _curveSet.NoSubsets
			_parametersTemplate.Add(
			 New TemplateParameterItem("i" & i.ToString, ParameterFit.Constant, False, "0", EnumsAndHelp.PrmFormat.User, "", _
			  EnumsAndHelp.PrmInjection.Always, True))
		Next
	End Sub

	''' <summary>
	''' Inserting before removing keeps IndexOf valid: [A, Rmax (RU), B] with two subsets becomes
	''' [A, Rmax_1 (RU), Rmax_2 (RU), Rmax (RU), B] and then [A, Rmax_1 (RU), Rmax_2 (RU), B].
	''' </summary>
	Protected Overridable Sub UpdateReportParametersForMultipleSubsets()
		Dim newReportParameters As List(Of ReportParameterItem) = Nothing
		Dim rMaxReportParameterItem As ReportParameterItem = Nothing

		'Need to find Rmax parameter and replace with one Rmax_x per subset
		For Each param As ReportParameterItem In _reportParameters
			If param.Name = "Rmax (RU)" Then
				newReportParameters = New List(Of ReportParameterItem)
				' Each replacement entry reports its subset's weighted term, e.g. Rmax_2 (RU) is
				' computed as Rmax_2*i2 and formatted as a response.
				For i As Integer = 1 To _curveSet.NoSubsets
					newReportParameters.Add( _
					 New ReportParameterItem("Rmax_" & i.ToString & " (RU)", _
					  "Rmax_" & i & "*i" & i, EnumsAndHelp.PrmFormat.Response))
				Next
				rMaxReportParameterItem = param
				Exit For
			End If
		Next

		'Do the replace
		_reportParameters.InsertRange(_reportParameters.IndexOf(rMaxReportParameterItem), _
		 newReportParameters)
		'Remove Rmax param
		_reportParameters.Remove(rMaxReportParameterItem)
	End Sub
#End Region

#Region "U Values"
	''' <summary>
	''' Calculate U value for parameters indicated by parameterNames1 and 2 all combinations of is tested to 
	''' see if it has impact on the squared residual sum
	''' </summary>
	''' <param name="parameterNames1"></param>
	''' <param name="parameterNames2"></param>
	''' <param name="uValue"></param>
	''' <returns> Return true if U value is calculated OK else return false </returns>
	Friend Function CalculateUValue(ByVal parameterNames1 As List(Of String), ByVal parameterNames2 As List(Of String), ByRef uValue As Double) As Boolean
		' Reference residual at the unperturbed values; each trial is judged by its ratio to this.
		Dim referenceSquaredResidualSum As Double = CalculateSquaredResidualSum()
		Dim squaredResidualSum As Double
		Dim parameters1 As New List(Of FittedParameterItem)
		Dim parameters2 As New List(Of FittedParameterItem)
		'First add the parameters that should be checked
		For Each param As FittedParameterItem In _parameters.Values
			' A name in both lists joins only the first group because of the ElseIf.
			If parameterNames1.Contains(param.Name) Then
				parameters1.Add(param)
			ElseIf parameterNames2.Contains(param.Name) Then
				parameters2.Add(param)
			End If
		Next

		Dim done As New List(Of String)
		Dim tmpU As Double = uValue
		Dim combination As String
		Dim index1 As Integer
		Dim index2 As Integer

		' Each round tries the sign pairs (-1,-1), (-1,1), (1,-1) and (1,1), scaling group one by
		' 1+index1*U and group two by 1+index2*U. A pair is marked done once its residual ratio
		' exceeds SquaredResidualsLimit and is not retried. The loop ends only when all four pairs
		' are done or U reaches UValueStop. U grows geometrically between rounds, e.g. from 0.01
		' with an increment of 2 it tries 0.01, 0.02, 0.04.
		While True
			'Find value for U
			index1 = -1
			While index1 <= 1
				index2 = -1
				While index2 <= 1
					combination = index1 & "_" & index2
					Dim cont As Boolean = done.Contains(combination)

					If cont = False Then
						'Increase / decrease parameters value with Uvalue
						For Each param As FittedParameterItem In parameters1
							param.Value *= (1 + index1 * tmpU)
						Next
						For Each param As FittedParameterItem In parameters2
							param.Value *= (1 + index2 * tmpU)
						Next
						'Calculate new Squared residual
						Try
							squaredResidualSum = CalculateSquaredResidualSum()
						Catch ex As SolratoMathException
							' On a floating-point failure the scaling is undone, the method
							' returns False and uValue keeps its input value; any other math error
							' propagates.
							If ex.Type = SolratoMathExceptionType.FloatingPointException Then
								For Each param As FittedParameterItem In parameters1
									param.Value /= (1 + index1 * tmpU)
								Next
								For Each param As FittedParameterItem In parameters2
									param.Value /= (1 + index2 * tmpU)
								Next
								Return False
							Else
								Throw
							End If
						End Try
						'Reset parameters value
						For Each param As FittedParameterItem In parameters1
							' Dividing by the same factor returns each value to its start, up to
							' rounding, so later trials and the caller see the fitted values.
							param.Value /= (1 + index1 * tmpU)
						Next
						For Each param As FittedParameterItem In parameters2
							param.Value /= (1 + index2 * tmpU)
						Next

						If squaredResidualSum / referenceSquaredResidualSum > KinAffSettings.SquaredResidualsLimit Then
							done.Add(combination)
						End If
						' Checked after each evaluated pair, so once U is at or above UValueStop
						' the method returns after a single trial and reports that U.
						If tmpU >= KinAffSettings.UValueStop Then
							GoTo Finished
						End If
					End If
					index2 += 2
				End While
				index1 += 2
			End While
			If done.Count = 4 Then
				Exit While
			End If
			tmpU *= KinAffSettings.UValueIncrement
			' Lets the Windows Forms message loop run between rounds, since the search can take
			' many residual evaluations.
			Application.DoEvents()
		End While

Finished:
		' The reported U is the first tried value at which every pair exceeded the limit, or the
		' value that reached UValueStop.
		uValue = tmpU

		Return True
	End Function
	''' <summary>
	''' Calculate U value for parameters indicated by parameterNames all combinations of is tested to 
	''' see if it has impact on the squared residual sum
	''' </summary>
	''' <param name="parameterNames"></param>
	''' <param name="uValue"></param>
	''' <returns> Return true if U value is calculated OK else return false </returns>
	Friend Function CalculateUValue(ByVal parameterNames As List(Of String), ByRef uValue As Double) As Boolean
		'First calculate the reference squared residual
		Dim referenceSquaredResidualSum As Double = CalculateSquaredResidualSum()
		Dim squaredResidualSum As Double
		Dim parameters As New List(Of FittedParameterItem)
		'First add the parameters that should be checked
		For Each param As FittedParameterItem In _parameters.Values
			If parameterNames.Contains(param.Name) Then
				parameters.Add(param)
			End If
		Next

		' Same search as the two-group overload, with only the directions -1 and +1. U is the
		' first tried value at which both shrinking and growing all chosen parameters by that
		' fraction push the residual ratio past the limit.
		Dim done As New List(Of Integer)
		Dim tmpU As Double = uValue
		Dim index As Integer

		'Find value for U
		While True
			index = -1
			While index <= 1
				Dim cont As Boolean = done.Contains(index)

				If cont = False Then
					'Increase / decrease parameters value with Uvalue
					For Each param As FittedParameterItem In parameters
						param.Value *= (1 + index * tmpU)
					Next
					'Calculate new Squared residual
					Try
						squaredResidualSum = CalculateSquaredResidualSum()
					Catch ex As SolratoMathException
						If ex.Type = SolratoMathExceptionType.FloatingPointException Then
							For Each param As FittedParameterItem In parameters
								param.Value /= (1 + index * tmpU)
							Next
							Return False
						Else
							Throw
						End If
					End Try

					'Reset parameters value
					For Each param As FittedParameterItem In parameters
						param.Value /= (1 + index * tmpU)
					Next

					If squaredResidualSum / referenceSquaredResidualSum > KinAffSettings.SquaredResidualsLimit Then
						done.Add(index)
					End If
					If tmpU >= KinAffSettings.UValueStop Then
						GoTo Finished
					End If
				End If
				index += 2
			End While
			If done.Count = 2 Then
				Exit While
			End If

			tmpU *= KinAffSettings.UValueIncrement
			Application.DoEvents()
		End While

Finished:
		uValue = tmpU

		Return True
	End Function
#End Region

	''' <summary>
	''' Sums the squared differences between the measured response and the curve computed from each
	''' cycle's RIODE expression. It covers every included cycle of every subset and uses the
	''' parameter values current at the call.
	''' </summary>
	Protected Friend Function CalculateSquaredResidualSum() As Double
		Dim subSet As SampleSubSetItem
		Dim t() As Double = Nothing
		Dim RU() As Double = Nothing
		Dim ruTemplate() As Double
		Dim result As Double = 0

		'Calculate initial fit
		For subSetIndex As Integer = 0 To _curveSet.NoSubsets - 1
			subSet = _curveSet.GetSubset(subSetIndex)
			For Each cycleName As String In subSet.SortedIncludedCycleNames
				' t and RU are refilled for each curve through their ByRef arguments. The model
				' curve is computed on exactly these times, so both arrays share one index.
				subSet.GetCurve(cycleName).GetDoubleArrays(True, t, RU)
				ruTemplate = Solrato.Math.CurveMathUtil.CurveCalculateRIODE(GetRIODEExpression(subSetIndex, cycleName), t)
				For i As Integer = 0 To t.Length - 1
					result += (RU(i) - ruTemplate(i)) ^ 2
				Next
			Next
		Next

		Return result
	End Function

	Protected Friend Overrides Function IsPreDefined() As Boolean
		Return True
	End Function


	#Region "Load / Save"
	''' <summary>
	''' The Original section is always written, possibly empty. The base expression goes in as CDATA
	''' and only when non-empty, and the report list saves its own nodes directly into that section.
	''' </summary>
	Protected Friend Overrides Sub Save(ByVal modelSection As XmlSection)
		MyBase.Save(modelSection)

		Dim xmlDoc As System.Xml.XmlDocument = modelSection.Document
		modelSection.AddChildNode(_NODE_NO_SUBSETS, _noSubsets)

		Dim section As XmlSection = Util.CreateSection(_SECTION_ORIGINAL, xmlDoc)
		If String.IsNullOrEmpty(_originalBaseExpression) = False Then
			section.AddChildNode(_NODE_BASE_EXPRESSION, _originalBaseExpression, XmlSectionValueNodeType.CData)
		End If
		If _originalParametersTemplate IsNot Nothing Then
			Dim paramSection As XmlSection = Util.CreateSection(_SECTION_PARAMETERS_TEMPLATE, xmlDoc)
			_originalParametersTemplate.Save(paramSection)
			section.AddChildSection(paramSection)
		End If
		If _originalReportParameters IsNot Nothing Then
			_originalReportParameters.Save(section)
		End If

		modelSection.AddChildSection(section)
	End Sub

	Protected Friend Overrides Sub Open(ByVal modelSection As XmlSection, ByVal curveSet As CurveSetItem)
		MyBase.Open(modelSection, curveSet)

		_noSubsets = modelSection.GetInteger(_NODE_NO_SUBSETS)

		' Each snapshot part is optional. The report list is detected by the ReportParameters key
		' but read from the whole Original section, mirroring Save.
		Dim section As XmlSection = modelSection.GetSection(_SECTION_ORIGINAL)
		If section.ContainsSetting(_NODE_BASE_EXPRESSION) Then
			_originalBaseExpression = section.GetString(_NODE_BASE_EXPRESSION)
		End If
		If section.ContainsSetting(_SECTION_PARAMETERS_TEMPLATE) Then
			Dim templateSection As XmlSection = section.GetSection(_SECTION_PARAMETERS_TEMPLATE)
			_originalParametersTemplate = New TemplateParameterListItem(templateSection)
		End If
		If section.ContainsSetting("ReportParameters") Then
			_originalReportParameters = New ReportParameterListItem(section)
		End If
	End Sub
	#End Region


	''' <summary>
	''' Values flow from this instance into the argument, which is the receiving model. The snapshot
	''' lists are cloned so the two models never share them.
	''' </summary>
	Protected Overloads Sub Clone(ByVal source As ModelKineticsPreDefined)
		source._noSubsets = _noSubsets
		source._originalBaseExpression = _originalBaseExpression
		source._originalParametersTemplate = If(_originalParametersTemplate Is Nothing, Nothing, _originalParametersTemplate.Clone)
		source._originalReportParameters = If(_originalReportParameters Is Nothing, Nothing, _originalReportParameters.Clone)

		MyBase.Clone(source)
	End Sub

	Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean
		If Not MyBase.AddCurveSet(curveSet, message) Then
			Return False
		End If
		' An unchanged subset count means the definition already fits. After 3 subsets, adding a
		' 2-subset set restores the snapshot and splits Rmax into two, and a later 1-subset set
		' restores it and leaves it unsplit. A first set with 1 subset returns here, so no
		' snapshot is taken.
		If _curveSet.NoSubsets = _noSubsets Then
			Return True
		End If

		RestoreOriginalValues()

		If _curveSet.NoSubsets > 1 Then
			UpdateModelDefinitionForMultipleSubsets()
			UpdateParametersTemplateForMultipleSubsets()
			UpdateReportParametersForMultipleSubsets()
		End If

		_noSubsets = _curveSet.NoSubsets

		Return True
	End Function

#Region "Preparation"
	Protected Friend Overrides Function Prepare(ByVal allowParametersDialog As Boolean, ByVal parametersDialogOwner As Form, ByRef message As String) As Boolean
		If _curveSet.NoIncludedCurves = 0 Then
			message = "No curves with non-zero conc are included."
			Return False
		End If

		InitParameters()
		If _curveSet.NoSubsets > 1 Then
			Dim subSet As SampleSubSetItem
			Dim temp As String

			' Each included cycle of subset k gets its indicator i(k+1) set to 1, so that cycle's
			' Rmax_(k+1)*i(k+1) term contributes. AllIncludedCycleNames is a semicolon-separated
			' list.
			For subSetIndex As Integer = 0 To _curveSet.NoSubsets - 1
				subSet = _curveSet.GetSubset(subSetIndex)
				'Set i-value
				temp = "i" & (subSetIndex + 1).ToString
				For Each cycleName As String In subSet.AllIncludedCycleNames.Split(";"c)
					GetParameter(subSetIndex, cycleName, temp).Value = 1
				Next
			Next
		End If
		' The dialog is shown only when some start value is missing, and the result is True only
		' if the user confirms it.
		If Not AtLeastOneParameterIsMissingStartValue() Then
			Return True
		End If
		If allowParametersDialog Then
			Dim dialog As New ParametersDialog(Me)
			If dialog.DoModal(parametersDialogOwner) = DialogResult.OK Then
				Return True
			Else
				Return False
			End If
		Else
			message = "At least one parameter is missing start value"
			Return False
		End If
	End Function
#End Region

End Class
