' Implements one kinetics or affinity evaluation: it creates the evaluation through a wizard or
' rebuilds it from a saved method, holds its mode, curve set, fitted models and wizard settings,
' and drives persistence, thermodynamic data sharing, Excel export and report printing. The wizard
' or the method loader fills the mode, curve set, fits and wizard settings first, and only then is
' the results window built and refreshed. Most other members read that state, so it must be in
' place before saving, printing or exporting. A shared, lazily built model-creator collection
' turns saved model names or class names back into model objects.
Imports System.Drawing.Imaging
Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.[Shared]
Imports Solrato.X100.SharedModules.ExportToExcel
Imports Solrato.X100.SharedModules
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.SharedModules.BChart5
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.XmlManagement
Imports Solrato.Data.DataManagementBase

''' <summary>
''' Evaluation item whose state is the mode, a curve set, a list of fitted models and the wizard
''' settings, all shown in one results window that this item creates and closes.
''' </summary>
Public Class KineticsAffinity
	Inherits EvaluationItemBase

#Region " Constants "
	Private Const _SECTION_NAME As String = "Name"
	Private Const _SECTION_MODE As String = "Mode"
	Private Const _SECTION_FITS As String = "Fits"
	Private Const _SECTION_FIT As String = "Fit"
	Private Const _ATTRIBUTE_MODEL_NAME As String = "ModelName"
	Private Const _ATTRIBUTE_MODEL_CLASS_NAME As String = "ClassName"
	Private Const _NODE_SAMPLE_NAME As String = "SampleName"
	Private Const _NODE_TEMPERATURE As String = "Temperature"
	Private Const _NODE_CURVE_TYPE As String = "CurveType"
	Private Const _NODE_CURVE_INDEX As String = "CurveIndex"
	Private Const _NODE_MODE As String = "Mode"
	''' <summary>
	''' Section holding the affinity report-point window, position and injection reference; it is
	''' written and read only when the mode is Affinity.
	''' </summary>
	Private Const _SECTION_AFFINITY_RPT As String = "AffinityRpt"
	Private Const _NODE_AFFINITY_RPT_WINDOW As String = "Window"
	Private Const _NODE_AFFINITY_RPT_POSITION As String = "Position"
	Private Const _NODE_AFFINITY_RPT_RELATIVE As String = "Relative"
	Private Const _NODE_MODEL As String = "Model"
	Private Const _SECTION_TEMPLATE_PARAMETERS As String = "TemplateParameters"
	''' <summary>
	''' Report section names; the Print method picks which pages to render by matching these exact
	''' strings.
	''' </summary>
	Private Const _PRINT_KINETICS_PAGE_1 As String = "Kinetics-Page1"
	Private Const _PRINT_KINETICS_PAGE_2 As String = "Kinetics-Page2"
	Private Const _PRINT_KINETICS_PAGE_3 As String = "Kinetics-Page3"
	Private Const _PRINT_AFFINITY As String = "Affinity"
#End Region

#Region " Member variables "
	Private _mode As EnumsAndHelp.KineticsAffinityMode
	Private _curveSet As CurveSetItem
	''' <summary>
	''' Holds ModelBase instances in fit order; a fit's position here is the number that appears in
	''' the print section name and the Fit section name.
	''' </summary>
	Private _fits As ArrayList
	Private _wizardSettings As WizardSettingsItem
	Private _resultsWindow As KineticsAffinityResultsForm
	''' <summary>
	''' Shared by all instances and built on first use of ModelCreators; ClearModelCreators sets it
	''' back to Nothing so the next access rebuilds it.
	''' </summary>
	Private Shared _modelCreators As ModelCreatorCollection
#End Region

#Region " Static initalisation"
	Friend Shared ReadOnly Property ModelCreators As ModelCreatorCollection
		Get
			If _modelCreators Is Nothing Then
				_modelCreators = New ModelCreatorCollection(False)
			End If
			Return _modelCreators
		End Get
	End Property
#End Region

#Region " Shared servises "
	''' <summary>
	''' Picks a plot color by cycling through a fixed palette of 18 entries. For example, index 20
	''' gives 20 mod 18 = 2, which is Blue. The index must not be negative, because a negative
	''' remainder is not a valid array position.
	''' </summary>
	Friend Shared Function GetColor(index As Int32) As Color
		Dim _kineticsAffinityColorArray As Color()
		_kineticsAffinityColorArray = New Color() {Color.Red, Color.DarkGreen, Color.Blue, Color.Magenta, Color.DarkTurquoise, Color.Goldenrod, Color.DarkMagenta, Color.LimeGreen, _
			Color.Tomato, Color.BlueViolet, Color.Firebrick, Color.Violet, Color.Chocolate, Color.MediumOrchid, Color.Maroon, Color.CornflowerBlue, _
			Color.MediumVioletRed, Color.YellowGreen}

		Dim quot As Integer
		' DivRem places the remainder, not the quotient, in its last argument, so quot ends up as
		' index mod the palette length.
		System.Math.DivRem(index, _kineticsAffinityColorArray.Length, quot)
		Return _kineticsAffinityColorArray(quot)
	End Function

	Friend Shared Function BlankColor() As Color
		Return Color.LightGray
	End Function

	Friend Shared Function AverageBlankColor() As Color
		Return Color.DarkGray
	End Function

	Friend Shared Sub ClearModelCreators()
		_modelCreators = Nothing
	End Sub

	''' <summary>
	''' Converts a display name into a model object through the shared creator collection.
	''' </summary>
	Friend Shared Function CreateModelFromDisplayName(modelName As String) As ModelBase
		Return ModelCreators.CreateModelFromDisplayName(modelName)
	End Function

	''' <summary>
	''' Rebuilds a model from a method section written by GetModelSection, using its Name, Type and
	''' Definition attributes. A PreDefined model is looked up by display name. A UserDefined model
	''' is built directly, with Type matched against the mode names. Any other combination returns
	''' Nothing, and callers treat that as "model not found".
	''' </summary>
	Friend Shared Function CreateModelFromModelSection(modelSection As XmlSection) As ModelBase
		Dim model As ModelBase = Nothing
		Dim modelName As String
		Dim modelType As String
		Dim modelDefinition As String

		modelName = modelSection.GetAttribute(_SECTION_NAME).Value
		modelType = modelSection.GetAttribute("Type").Value
		modelDefinition = modelSection.GetAttribute("Definition").Value

		Select Case modelDefinition
			Case "PreDefined"
				model = ModelCreators.CreateModelFromDisplayName(modelName)

			Case "UserDefined"
				Select Case modelType
					Case EnumsAndHelp.KineticsAffinityMode.Affinity.ToString
						model = New ModelAffinityUserDefined(modelName)

					Case EnumsAndHelp.KineticsAffinityMode.Kinetics.ToString
						model = New ModelKineticsUserDefined(modelName)
				End Select
		End Select

		' Model-specific settings are read only after a model was actually created; otherwise
		' Nothing is returned untouched.
		If model IsNot Nothing Then model.OpenFromMethod(modelSection)
		Return model
	End Function
#End Region

#Region " Overridden methods "
	Protected Overrides Sub Initialize()
		KinAffSettings.Initialize(_dataReader, EvaluationManager.PlusPackage)
	End Sub

	''' <summary>
	''' Runs the wizard to create a new evaluation. cancel is set when wizard initialisation fails
	''' or the dialog is not confirmed. Only on OK are the results copied out, a unique name chosen
	''' from the sample name and the results window built.
	''' </summary>
	Protected Overrides Sub OnCreate(parent As Form, ByRef cancel As Boolean)
		Dim wizardForm As New WizardForm

		_wizardSettings = New WizardSettingsItem
		' The fields are reset before the wizard runs because GetWizardResults writes its output
		' back into them by reference.
		_wizardSettings.ClearAndReInit()
		_fits = New ArrayList()
		If Not wizardForm.Init(Me, False, _dataReader, parent.Size, False) Then
			cancel = True
		Else
			If wizardForm.ShowDialog(parent) = DialogResult.OK Then
				cancel = False
				wizardForm.GetWizardResults(_mode, _curveSet, _fits, _wizardSettings)
				SetValidName()
				_resultsWindow = New KineticsAffinityResultsForm(Me)
				_resultsWindow.UpdateResults(True)
			Else
				cancel = True
			End If
		End If
	End Sub

	''' <summary>
	''' Reopens the wizard in edit mode over the existing state and refreshes the results window
	''' already created by OnCreate or an open method. It returns False and leaves the state
	''' untouched when the dialog is cancelled.
	''' </summary>
	Protected Overrides Function OnEdit(parent As System.Windows.Forms.Form) As Boolean
		Dim retVal As Boolean
		Dim wizardForm As New WizardForm

		wizardForm.Init(Me, _evaluationManager.PublishedMode, _dataReader, parent.Size, True)
		If wizardForm.ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then
			wizardForm.GetWizardResults(_mode, _curveSet, _fits, _wizardSettings)
			_resultsWindow.UpdateResults(True)
			retVal = True
		Else
			retVal = False
		End If
		Return retVal
	End Function

	''' <summary>
	''' The results window is closed first, then the curve set is disposed and all references are
	''' dropped so that nothing keeps the released data alive.
	''' </summary>
	Protected Overrides Sub OnClose()
		_resultsWindow.Close()
		If _curveSet IsNot Nothing Then
			_curveSet.Dispose()
			_curveSet = Nothing
		End If
		_fits = Nothing
		_wizardSettings = Nothing
		_resultsWindow = Nothing
	End Sub

	Protected Overrides Sub OnShowResults(MDIParent As Form)
		_resultsWindow.Show(MDIParent)
	End Sub

	''' <summary>
	''' Restores the item from a saved section. The curve set is opened before the fits because
	''' every fit is opened against it. Fits are read as Fit0, Fit1 and so on, stopping at the first
	''' missing index, so a gap ends the list.
	''' </summary>
	Protected Overrides Sub OpenItemSpecific(section As XmlSection)
		Dim fitsSection As XmlSection
		Dim iSection As XmlSection
		Dim modelName As String
		Dim className As String
		Dim fit As ModelBase
		Dim i As Int32

		_mode = CType([Enum].Parse(GetType(EnumsAndHelp.KineticsAffinityMode), section.GetString(_NODE_MODE)), EnumsAndHelp.KineticsAffinityMode)
		_curveSet = New CurveSetItem
		_curveSet.Open(_mode, section)

		_fits = New ArrayList
		fitsSection = section.GetSection(_SECTION_FITS)
		i = 0
		Do
			iSection = fitsSection.GetSection(_SECTION_FIT & i.ToString)
			If iSection Is Nothing Then Exit Do
			modelName = iSection.GetAttribute(_ATTRIBUTE_MODEL_NAME).Value
			className = iSection.GetAttribute(_ATTRIBUTE_MODEL_CLASS_NAME).Value
			' The two user-defined classes are constructed by name here. Every other class name
			' goes to the creator collection, which must recognise it for fit.Open to succeed.
			Select Case className
				Case "ModelAffinityUserDefined"
					fit = New ModelAffinityUserDefined(modelName)

				Case "ModelKineticsUserDefined"
					fit = New ModelKineticsUserDefined(modelName)

				Case Else
					fit = ModelCreators.CreateModelFromClassName(className)
			End Select
			fit.Open(iSection, _curveSet)
			_fits.Add(fit)
			i += 1
		Loop

		_wizardSettings = New WizardSettingsItem
		_wizardSettings.Open(section)

		_resultsWindow = New KineticsAffinityResultsForm(Me)
		_resultsWindow.UpdateResults(True)
	End Sub

	''' <summary>
	''' Writes the layout that OpenItemSpecific reads: the mode node, the curve set, then a Fits
	''' section with numbered Fit sections in list order. Each Fit section carries the model name
	''' and runtime class name, so it can be rebuilt the same way on open.
	''' </summary>
	Protected Overrides Sub SaveItemSpecific(ByRef section As XmlSection)
		Dim iSection As XmlSection
		Dim fitsSection As XmlSection
		Dim fit As ModelBase
		Dim c As Int32
		Dim name As String

		section.AddChildNode(_NODE_MODE, _mode.ToString, XmlSectionValueNodeType.XmlSectionValueNodeString)
		_curveSet.Save(_mode, section)
		fitsSection = New XmlSection("<Fits></Fits>")
		c = 0
		For Each fit In _fits
			name = _SECTION_FIT & c.ToString
			iSection = New XmlSection("<" & name & "></" & name & ">")
			iSection.AddAttribute(_ATTRIBUTE_MODEL_NAME, fit.ModelName)
			iSection.AddAttribute(_ATTRIBUTE_MODEL_CLASS_NAME, fit.GetType.Name)
			fit.Save(iSection)
			fitsSection.AddChildSection(iSection)
			c += 1
		Next fit
		section.AddChildSection(fitsSection)
		_wizardSettings.Save(section)
	End Sub

	Protected Overrides Sub updateName()
		_resultsWindow.Text = _name
	End Sub
#End Region

#Region " Internal methods "
	''' <summary>
	''' Hands out copies, so that changes made by a caller such as the wizard do not reach the
	''' stored settings or fits until they are written back.
	''' </summary>
	Friend Function GetClonedWizardSettings() As WizardSettingsItem
		Return _wizardSettings.Clone
	End Function

	Friend Function GetClonedFits() As ArrayList
		Dim fits As New ArrayList
		For Each model As ModelBase In _fits
			fits.Add(model.Clone)
		Next
		Return fits
	End Function

	Friend ReadOnly Property CurveSet As CurveSetItem
		Get
			Return _curveSet
		End Get
	End Property

	Friend ReadOnly Property Fits As ArrayList
		Get
			Return _fits
		End Get
	End Property

	Friend ReadOnly Property Mode As EnumsAndHelp.KineticsAffinityMode
		Get
			Return _mode
		End Get
	End Property
#End Region

#Region " ShareData method for communication between evaluation items "
	''' <summary>
	''' ShareData method for communication between evaluation items
	''' </summary>
	Protected Overrides Sub ShareData(itemData As EvaluationItemData)
		Dim itemSection As XmlSection

		If itemData.ThermodynamicQuery Then
			Dim configSections As XmlSection
			Dim configSection As XmlSection
			Dim i As Int32
			Dim configName As String
			Dim model As ModelBase

			itemSection = itemData.CreateNewEvaluationItemSection
			itemSection.AddChildNode(_ATTRIBUTE_MODEL_CLASS_NAME, _className, XmlSectionValueNodeType.XmlSectionValueNodeString)
			itemSection.AddChildNode(_SECTION_NAME, _name, XmlSectionValueNodeType.XmlSectionValueNodeString)
			itemSection.AddChildNode(_SECTION_MODE, _mode.ToString(), XmlSectionValueNodeType.XmlSectionValueNodeString)
			itemSection.AddChildNode(_NODE_SAMPLE_NAME, _wizardSettings.SampleName, XmlSectionValueNodeType.XmlSectionValueNodeString)
			itemSection.AddChildNode(_NODE_TEMPERATURE, _wizardSettings.Temperature, XmlSectionValueNodeType.XmlSectionValueNodeString)
			configSections = New XmlSection("<Fits></Fits>")
			i = 0
			For Each model In _fits
				configName = _SECTION_FIT & i.ToString
				configSection = New XmlSection("<" & configName & "></" & configName & ">")
				model.ShareThermodynamicData(configSection)
				configSections.AddChildSection(configSection)
				i += 1
			Next
			itemSection.AddChildSection(configSections)
		End If
	End Sub
#End Region

#Region " Public methods "
	''' <summary>
	''' Help topic identifiers are formed as KineticsAffinity_ followed by the enum name. Any
	''' exception is shown in an error dialog instead of being propagated.
	''' </summary>
	Friend Overloads Shared Sub ShowHelpTopic(owner As Form, topic As EnumsAndHelp.HelpTopic, Optional openIfClosed As Boolean = False)
		Try
			' The topic notation for Kinetics/affinity evaluations is: KineticsAffinity_<TOPIC>
			EvaluationItemBase.ShowHelpNavigator(owner, "KineticsAffinity_" & topic.ToString, "KineticsAffinity_" & topic.ToString, openIfClosed)
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(owner, ex)
		End Try
	End Sub

	''' <summary>
	''' Exports the evaluation as a reusable method entry, which requires exactly one subset and one
	''' fit. With more of either, it shows an error and sets cancel. Otherwise it writes version 2,
	''' the sample, the temperature, the curve as type plus index, the mode, the affinity report
	''' point (Affinity mode only) and the single model section.
	''' </summary>
	Protected Overrides Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)
		If _curveSet.NoSubsets > 1 Or _fits.Count > 1 Then
			[Shared].Util.EvalMessageBox("KineticsAffinity '" & _name & "' cannot be included in the evaluation method." & vbCrLf & _
				"Only evaluations containing one subset and one fit can be included.", MessageBoxButtons.OK, MessageBoxIcon.Error)
			cancel = True
		Else
			Dim model As ModelBase
			section.AddChildNode("Version", 2) 'Vers 2.0
			section.AddChildNode(_NODE_SAMPLE_NAME, _wizardSettings.SampleName, XmlSectionValueNodeType.XmlSectionValueNodeString)
			section.AddChildNode(_NODE_TEMPERATURE, _wizardSettings.Temperature, XmlSectionValueNodeType.XmlSectionValueNodeString)
			Dim curveType As CurveType
			Dim curveIndex As Int32
			' The curve is stored as a type and index rather than by name, so that
			' OpenFromMethodItemSpecific can resolve it against a different data file through
			' GetCurveName.
			_dataReader.GetCurveTypeAndIndex(_wizardSettings.GetCurveName(0), curveType, curveIndex)
			section.AddChildNode(_NODE_CURVE_TYPE, curveType.ToString, XmlSectionValueNodeType.XmlSectionValueNodeString)
			section.AddChildNode(_NODE_CURVE_INDEX, curveIndex)
			section.AddChildNode(_SECTION_MODE, _mode.ToString, XmlSectionValueNodeType.XmlSectionValueNodeString)
			If _mode = EnumsAndHelp.KineticsAffinityMode.Affinity Then
				Dim window As Integer
				Dim position As Integer
				Dim relative As EnumsAndHelp.RelativeToInjection
				Dim aSection As XmlSection

				_wizardSettings.GetAffinityRpt(window, position, relative)
				aSection = New XmlSection("<" & _SECTION_AFFINITY_RPT & "></" & _SECTION_AFFINITY_RPT & ">")
				aSection.AddChildNode(_NODE_AFFINITY_RPT_WINDOW, window)
				aSection.AddChildNode(_NODE_AFFINITY_RPT_POSITION, position)
				aSection.AddChildNode(_NODE_AFFINITY_RPT_RELATIVE, relative.ToString, XmlSectionValueNodeType.XmlSectionValueNodeString)
				section.AddChildSection(aSection)
			End If
			model = DirectCast(_fits(0), ModelBase)
			Dim modelSection As XmlSection = GetModelSection(model)
			section.AddChildSection(modelSection)
			cancel = False
		End If
	End Sub

	''' <summary>
	''' Builds the text preview of the method entry. It reads _fits(0), so it relies on the
	''' single-fit condition that SaveToMethod enforces.
	''' </summary>
	Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
		Dim epg As New EvalItemPreviewGenerator
		epg.AddUnderlinedRow(_mode.ToString)
		epg.AddRow("Sample:", _curveSet.SampleName)
		epg.AddRow("Temperature:", _curveSet.Temperature.ToString)
		epg.AddRow("Curve:", _dataReader.GetDescriptiveCurveName(_wizardSettings.GetCurveName(0)))
		If _mode = EnumsAndHelp.KineticsAffinityMode.Affinity Then
			Dim window As Integer
			Dim position As Integer
			Dim relative As EnumsAndHelp.RelativeToInjection

			epg.AddEmptyRow()
			epg.AddRow("Report point")
			_wizardSettings.GetAffinityRpt(window, position, relative)
			Select Case relative
				Case EnumsAndHelp.RelativeToInjection.AfterInjectionStart
					epg.AddIndentedRow("Position:", position.ToString & " (s) after injection start")
				Case EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
					epg.AddIndentedRow("Position:", position.ToString & " (s) before injection stop")
				Case EnumsAndHelp.RelativeToInjection.AfterInjectionStop
					epg.AddIndentedRow("Position:", position.ToString & " (s) after injection stop")
			End Select
			epg.AddIndentedRow("Window:", window.ToString & " (s)")
		End If

		epg.AddEmptyRow()
		Dim model As ModelBase = DirectCast(_fits(0), ModelBase)
		epg.AddRow("Model:", model.ModelName)

		epg.AddEmptyRow()
		evalItemPreview = epg.ToString
		Return True
	End Function

	''' <summary>
	''' Rebuilds a complete evaluation from a method entry against the current data. It resolves the
	''' curve, chooses the closest available sample and temperature, builds and blank-subtracts a
	''' subset, applies the affinity report point, creates the model and runs the fit. Each failure
	''' sets message and cancel and returns at once, so partial state may remain on the fields.
	''' </summary>
	Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, ByRef cancel As Boolean, ByRef message As String)
		Dim sampleCycleList As ArrayList
		Dim selection As DataSelection
		Dim curveList As List(Of CurveItem)
		Dim kw As KeywordItem
		Dim curve As CurveItem
		Dim sampleName As String
		Dim temperature As Integer
		Dim curveName As String = ""
		Dim validTemperature As Integer
		Dim validSampleName As String
		Dim includingBlankSubset As SampleSubSetItem
		Dim messageSub As String
		Dim modelName As String
		Dim fit As ModelBase
		Dim configSection As XmlSection
		Dim tempForm As Form
		Dim fitMessage As String = ""
		Dim typeOfCurve As CurveType
		Dim curveIndex As Integer
		Dim fitModelControl As FitModelControl
		Dim bcxVersion As Int32

		bcxVersion = section.GetInteger("Version")
		_mode = CType([Enum].Parse(GetType(EnumsAndHelp.KineticsAffinityMode), section.GetString(_SECTION_MODE)), EnumsAndHelp.KineticsAffinityMode)
		sampleName = section.GetString(_NODE_SAMPLE_NAME)
		temperature = section.GetInteger(_NODE_TEMPERATURE)
		typeOfCurve = CType([Enum].Parse(GetType(CurveType), section.GetString(_NODE_CURVE_TYPE)), CurveType)
		curveIndex = section.GetInteger(_NODE_CURVE_INDEX)
		' A curve type and index that do not exist in the current data stop the load before any
		' subset is built.
		If Not _dataReader.GetCurveName(typeOfCurve, curveIndex, curveName) Then
			message = ("Failed to create <VAR> evaluation." & vbCrLf & "The specified curve could not be found.").Replace("<VAR>", _mode.ToString)
			cancel = True
			Exit Sub
		End If

		' Create sample cycle list 
		sampleCycleList = New ArrayList
		selection = New DataSelection
		selection.AddCurve(curveName)
		selection.AddCycleASP(CycleASP.SampleAspirate)
		curveList = _dataReader.GetCurves(selection)
		If curveList.Count = 0 Then
			message = ("Failed to create <VAR> evaluation." & vbCrLf & "No sample cycles found.").Replace("<VAR>", _mode.ToString)
			cancel = True
			Exit Sub
		End If
		' Collects distinct "sample@temperature" keys from sample-aspirate cycles that have a
		' non-empty sample name. For example, two cycles of sample A at 25 and one at 37 give the
		' keys "A@25" and "A@37".
		For Each curve In curveList
			kw = curve.GetKeyword(KeywordType.SampleName)
			If Not kw Is Nothing Then
				If kw.Value <> "" Then
					validSampleName = kw.Value
					validTemperature = curve.Temperature
					If sampleCycleList.IndexOf(validSampleName & "@" & validTemperature) < 0 Then
						sampleCycleList.Add(validSampleName & "@" & validTemperature)
					End If
				End If
			End If
		Next
		If sampleCycleList.Count = 0 Then
			message = ("Failed to create <VAR> evaluation." & vbCrLf & "No concentration series could be found.").Replace("<VAR>", _mode.ToString)
			cancel = True
			Exit Sub
		End If

		' Find sample name
		validSampleName = ""
		' The saved sample name is kept when any key carries it. Otherwise the sample of the first
		' collected key is used.
		For Each sc As String In sampleCycleList
			If sampleName = sc.Substring(0, sc.IndexOf("@")) Then
				validSampleName = sampleName
				Exit For
			End If
		Next
		If validSampleName = "" Then
			validSampleName = CStr(sampleCycleList(0))
			validSampleName = validSampleName.Substring(0, validSampleName.IndexOf("@"))
		End If

		' Find temperature
		validTemperature = 0
		For Each sc As String In sampleCycleList
			If validSampleName = sc.Substring(0, sc.IndexOf("@")) Then
				If temperature.ToString = sc.Substring(sc.IndexOf("@") + 1) Then
					validTemperature = temperature
					Exit For
				End If
			End If
		Next
		If validTemperature = 0 Then
			For Each sc As String In sampleCycleList
				If validSampleName = sc.Substring(0, sc.IndexOf("@")) Then
					validTemperature = CInt(sc.Substring(sc.IndexOf("@") + 1))
					Exit For
				End If
			Next
		End If

		' Create sample substance item
		includingBlankSubset = New SampleSubSetItem
		' A subset with no cycles means the chosen sample and temperature gave no concentration
		' series on this curve, so the load stops.
		includingBlankSubset.Init(validSampleName, validTemperature, curveName, _dataReader, message)
		If includingBlankSubset.Count = 0 Then
			message = ("Failed to create <VAR> evaluation." & vbCrLf & "No concentration series could be found.").Replace("<VAR>", _mode.ToString)
			cancel = True
			Exit Sub
		End If

		' Init WizardSettings
		_wizardSettings = New WizardSettingsItem
		_wizardSettings.ClearAndReInit()
		_wizardSettings.SampleName = validSampleName
		_wizardSettings.Temperature = validTemperature.ToString
		_wizardSettings.SetCurveName(0, curveName)
		_wizardSettings.SetAdjustment(0, includingBlankSubset.InjectionStartAdjustment)
		_wizardSettings.SetSampleCycles(0, includingBlankSubset.AllIncludedCycleNames)
		_wizardSettings.SetBlankCycles(0, includingBlankSubset.AllIncludedBlankCycleNames)
		_wizardSettings.Mode = _mode

		messageSub = ""
		' Blank subtraction reports problems by appending curve names to messageSub. Any text
		' there aborts the load and is appended to the message.
		includingBlankSubset.PerformBlankSubtraction(messageSub)
		If messageSub <> "" Then
			message = ("Failed to create <VAR> evaluation." & vbCrLf & "Blank subtraction failed for the following curves:" & vbCrLf).Replace("<VAR>", _mode.ToString) & _
				messageSub
			cancel = True
			Exit Sub
		End If

		If _mode = EnumsAndHelp.KineticsAffinityMode.Affinity Then
			Dim window As Integer
			Dim position As Integer
			Dim relative As EnumsAndHelp.RelativeToInjection
			Dim aSection As XmlSection

			aSection = section.GetSection(_SECTION_AFFINITY_RPT)
			window = aSection.GetInteger(_NODE_AFFINITY_RPT_WINDOW)
			position = aSection.GetInteger(_NODE_AFFINITY_RPT_POSITION)
			relative = CType([Enum].Parse(GetType(EnumsAndHelp.RelativeToInjection), aSection.GetString(_NODE_AFFINITY_RPT_RELATIVE)), EnumsAndHelp.RelativeToInjection)
			' The report point is applied to the subset before counting valid points. If no cycle
			' yields a report point inside the given window and position, the load fails.
			includingBlankSubset.UpdateReportPoint(window, position, relative)
			_wizardSettings.SetAffinityRpt(window, position, relative)
			If includingBlankSubset.NumberOfValidReportPoints = 0 Then
				message = ("Failed to create <VAR> evaluation." & vbCrLf & "No valid report points could be found.").Replace("<VAR>", _mode.ToString)
				cancel = True
				Exit Sub
			End If
		End If

		' Init curve set  
		_curveSet = New CurveSetItem
		_curveSet.SetSampleName(validSampleName)
		_curveSet.SetTemperature(validTemperature)
		_curveSet.AddSampleSubSet(includingBlankSubset)

		' Init the fit 
		configSection = Nothing
		fit = Nothing
		' Version 1 entries store only a model display name plus template parameters. That model
		' is converted into a version 2 model section, so the wizard settings always receive the
		' version 2 form. Version 2 entries carry the full model section.
		Select Case bcxVersion
			Case 1
				'Version 1.0
				modelName = section.GetString(_NODE_MODEL)
				fit = ModelCreators.CreateModelFromDisplayName(modelName)
				If fit Is Nothing Then
					message = ("Failed to create <VAR> evaluation." & vbCrLf & "Model '<VAR1>' not found").Replace("<VAR>", _mode.ToString)
					message = message.Replace("<VAR1>", modelName)
					cancel = True
					Exit Sub
				Else
					configSection = section.GetSection(_SECTION_TEMPLATE_PARAMETERS)
					fit.ParametersTemplate.Open(configSection)
					configSection = GetModelSection(fit)
				End If
			Case 2
				'Version 2.0
				configSection = section.GetSection(_NODE_MODEL)
				fit = CreateModelFromModelSection(configSection)
				If fit Is Nothing Then
					message = ("Failed to create <VAR> evaluation." & vbCrLf & "Model '<VAR1>' not found").Replace("<VAR>", _mode.ToString)
					message = message.Replace("<VAR1>", configSection.GetAttribute(_SECTION_NAME).Value)
					cancel = True
					Exit Sub
				End If
		End Select
		_wizardSettings.SetModel(configSection)

		' Fit 
		tempForm = New Form
		fitModelControl = New FitModelControl
		tempForm.SuspendLayout()
		fitModelControl.Init(False)
		fitModelControl.FitControl.TabControlVisible = False

		tempForm.Controls.Add(fitModelControl)
		tempForm.Width = 800
		tempForm.Height = 600
		tempForm.StartPosition = FormStartPosition.CenterScreen

		tempForm.ResumeLayout()
		' The fit runs in three stages, each of which must succeed before the next: attach the
		' curve set, prepare, then fit into the control. The first stage that fails supplies
		' fitMessage for the error.
		If Not fit.AddCurveSet(_curveSet, fitMessage) Then
			message = ("Failed to create <VAR> evaluation." & vbCrLf & "Fitting failed: ").Replace("<VAR>", _mode.ToString) & fitMessage
			cancel = True
			tempForm.Close()
			Exit Sub
		End If

		If Not fit.Prepare(False, Nothing, fitMessage) Then
			message = ("Failed to create <VAR> evaluation." & vbCrLf & "Fitting failed: ").Replace("<VAR>", _mode.ToString) & fitMessage
			cancel = True
			tempForm.Close()
			Exit Sub
		End If
		If Not fit.Fit(fitModelControl, fitMessage) Then
			message = ("Failed to create <VAR> evaluation." & vbCrLf & "Fitting failed: ").Replace("<VAR>", _mode.ToString) & fitMessage
			cancel = True
			tempForm.Close()
			Exit Sub
		End If
		' The form is closed here after a successful fit. Each failure path above closes it
		' before returning.
		tempForm.Close()

		' Init fits and wizardsettings for result form
		_fits = New ArrayList
		_fits.Add(fit)
		SetValidName()
		_resultsWindow = New KineticsAffinityResultsForm(Me)
		_resultsWindow.UpdateResults(True)

		' No errors
		cancel = False
	End Sub
#End Region

	''' <summary>
	''' Chooses the first free name by trying the sample name, then the sample name with " 2", " 3"
	''' and so on. For example, if "A" and "A 2" are taken, the name becomes "A 3".
	''' </summary>
	Private Sub SetValidName()
		Dim counter As Int32

		_name = _curveSet.SampleName
		counter = 2
		Do
			If _evaluationManager.VerifyEvaluationItemName(Me, _name, "", True) Then Exit Do
			_name = _curveSet.SampleName & " " & counter
			counter += 1
		Loop
	End Sub

	''' <summary>
	''' Writes the Name, Type and Definition attributes that CreateModelFromModelSection reads back,
	''' then lets the model add its own method data.
	''' </summary>
	Private Function GetModelSection(model As ModelBase) As XmlSection
		Dim section As XmlSection

		section = New XmlSection("<Model></Model>")
		section.AddAttribute(_SECTION_NAME, model.ModelName)
		section.AddAttribute("Type", model.ModelType.ToString)

		If model.IsPreDefined Then
			section.AddAttribute("Definition", "PreDefined")
		Else
			section.AddAttribute("Definition", "UserDefined")
		End If

		model.SaveToMethod(section)
		Return section

	End Function

#Region "Export to excel"
	Protected Overrides Function IncludeInExportToExcel() As Boolean
		Return True
	End Function

	''' <summary>
	''' Writes the sample, temperature and curve rows, then lets each fit append its own export in
	''' list order.
	''' </summary>
	Protected Overrides Sub ExportToExcelItem(ByVal workSheet As ExcelWorkSheet)
		' Print sample and temperature
		workSheet.InsertText("Sample:")
		workSheet.InsertText(_curveSet.SampleName)
		workSheet.GotoNextRow()
		workSheet.InsertText("Temperature:")
		workSheet.InsertText(_curveSet.Temperature.ToString())
		workSheet.GotoNextRow()
		workSheet.InsertText("Curve:")
		workSheet.InsertText(_curveSet.CurveNameForUI())

		For Each fit As ModelBase In _fits
			fit.Export2Excel(workSheet)
		Next fit
	End Sub
#End Region

#Region " Print "
	''' <summary>
	''' Rebuilds the print section list. Each display name ends in "Fit" followed by the fit's list
	''' index, which Print parses back. A kinetics fit gets pages 1 and 3 plus page 2 only when it
	''' has QC results. An affinity fit gets one section.
	''' </summary>
	Public Overrides Sub UpdatePrintSections()
		Dim counter As Int32

		ClearAllPrintSections()
		counter = 0
		Select Case _mode
			Case EnumsAndHelp.KineticsAffinityMode.Kinetics
				' The loop variable is typed to the mode's model class, so every fit in the list
				' must be of that class for the mode.
				For Each fit As ModelKinetics In _fits
					AddPrintSection(_PRINT_KINETICS_PAGE_1, _classDisplayName & ": " & _name & " Page1 Fit" & counter, PrintInclusionStatus.Included)
					If fit.HasQC Then
						AddPrintSection(_PRINT_KINETICS_PAGE_2, _classDisplayName & ": " & _name & " Page2 Fit" & counter, PrintInclusionStatus.Included)
					End If
					AddPrintSection(_PRINT_KINETICS_PAGE_3, _classDisplayName & ": " & _name & " Page3 Fit" & counter, PrintInclusionStatus.Included)
					counter += 1
				Next

			Case EnumsAndHelp.KineticsAffinityMode.Affinity
				For Each fit As ModelAffinity In _fits
					AddPrintSection(_PRINT_AFFINITY, _classDisplayName & ": " & _name & " Fit" & counter, PrintInclusionStatus.Included)
					counter += 1
				Next
		End Select
	End Sub

	''' <summary>
	''' Renders one report section. The fit is found from the number after the last "Fit" in the
	''' display name, shown in the fit control, and the report variables are filled for the matching
	''' page layout. An affinity section uses both the page 1 and page 3 content.
	''' </summary>
	Protected Overrides Sub Print(e As PrepareReportSectionEventArgs)
		' The fit control is a Static local, so it is created and initialised once and then reused
		' for every section printed by this item.
		Static printFitControl As FitControl
		Dim model As ModelBase
		Dim fitName As String
		Dim fitNumber As Int32
		Dim reportSectionName As String

		If printFitControl Is Nothing Then
			printFitControl = New FitControl
			printFitControl.Init()
		End If
		fitName = e.ReportSection.DisplayName
		' "Fit" is three characters, so the number starts three places after its last occurrence.
		' For example, "Kinetics: A Page3 Fit2" selects _fits(2).
		fitNumber = CInt(fitName.Substring(fitName.LastIndexOf(_SECTION_FIT) + 3))
		model = DirectCast(_fits(fitNumber), ModelBase)
		model.DisplayResults(printFitControl)

		fitName = ""
		fitName &= (fitNumber + 1).ToString() & ". " & model.ModelName
		If model.FitDescription <> "" Then
			fitName &= " - " & model.FitDescription
		End If
		e.Variables.SetVariable("Evaluation.FitName", fitName)
		reportSectionName = e.ReportSection.ReportSectionName
		Select Case reportSectionName
			Case _PRINT_KINETICS_PAGE_1
				PrintPage1(model, printFitControl, e)

			Case _PRINT_KINETICS_PAGE_2
				PrintPage2(printFitControl, e)

			Case _PRINT_KINETICS_PAGE_3
				PrintPage3(printFitControl, e)

			Case _PRINT_AFFINITY
				PrintPage1(model, printFitControl, e)
				PrintPage3(printFitControl, e)
		End Select
	End Sub

	Private Sub PrintPage1(fit As ModelBase, _
			fitCtrl As FitControl, e As PrepareReportSectionEventArgs)
		Dim rDC As ReferenceDC
		Dim metafileHeader As Integer

		rDC = e.GetReferenceDC()
		' The chart is drawn into an in-memory enhanced metafile sized to the report variable. The
		' returned handle is wrapped with deleteEmf set to True, so the Metafile owns and later
		' frees it.
		metafileHeader = cChartCreateMemEMF(fitCtrl.Chart.ChartId, rDC.DC, e.GetVariableProperty("Evaluation.Chart", VariableProperties.Width), e.GetVariableProperty("Evaluation.Chart", VariableProperties.Height))
		rDC.Dispose()
		e.Variables.SetVariable("Evaluation.Chart", New Metafile(New IntPtr(metafileHeader), True))

		e.Variables.SetVariable("Evaluation.SampleName", _curveSet.SampleName)
		e.Variables.SetVariable("Evaluation.Curve", _curveSet.CurveNameForUI())

		If _mode = EnumsAndHelp.KineticsAffinityMode.Kinetics AndAlso _mode = EnumsAndHelp.KineticsAffinityMode.Kinetics Then
			rDC = e.GetReferenceDC()
			metafileHeader = cChartCreateMemEMF(fitCtrl.ResidualsChart.ChartId, rDC.DC, e.GetVariableProperty("Evaluation.ChartResiduals", VariableProperties.Width), e.GetVariableProperty("Evaluation.ChartResiduals", VariableProperties.Height))
			rDC.Dispose()
			e.Variables.SetVariable("Evaluation.ChartResiduals", New Metafile(New IntPtr(metafileHeader), True))
		End If
		e.Variables.SetVariable("Evaluation.Temperature", _curveSet.Temperature.ToString)
	End Sub

	''' <summary>
	''' Adds five table rows, one per QC check of the fit control, each with its QC icon as a
	''' metafile and its description text.
	''' </summary>
	Private Sub PrintPage2(fitCtrl As FitControl, e As PrepareReportSectionEventArgs)
		Const _IMAGE_OFFSET As Int32 = 2
		Dim tableRowItem As TableRowItem
		Dim qcImage As Icon
		Dim imageGraphics As Graphics
		Dim metafile As Metafile
		Dim hdc As IntPtr
		Dim i As Int32

		For i = 0 To 4
			tableRowItem = e.TableRows.AddTableRow()
			qcImage = fitCtrl(i).QCImage

			' The control's device context serves only as the reference for creating the metafile.
			' It is released before anything is drawn into the metafile.
			imageGraphics = fitCtrl.CreateGraphics
			hdc = imageGraphics.GetHdc
			metafile = New Metafile(hdc, New Rectangle(0, 0, qcImage.Width + _IMAGE_OFFSET, qcImage.Height + _IMAGE_OFFSET), MetafileFrameUnit.Pixel)
			imageGraphics.ReleaseHdc(hdc)
			imageGraphics.Dispose()

			imageGraphics = Graphics.FromImage(metafile)
			imageGraphics.PageUnit = GraphicsUnit.Pixel
			' The metafile is two pixels larger than the icon in each direction, and the icon is
			' drawn at offset 1, which leaves a one-pixel border on every side.
			imageGraphics.DrawIcon(qcImage, _IMAGE_OFFSET \ 2, _IMAGE_OFFSET \ 2)
			imageGraphics.Dispose()

			tableRowItem.SetColumnVariable("Tables.Image", metafile)
			tableRowItem.SetColumnVariable("Tables.Description", fitCtrl(i).QCText)
		Next
	End Sub

	Private Sub PrintPage3(fitCtrl As FitControl, e As PrepareReportSectionEventArgs)
		FillReportWithGrid("Tables.WMF", "Report table", fitCtrl.ReportGridWrapper, e)
		FillReportWithGrid("Tables.WMF", "Parameters table", fitCtrl.ParametersGridWrapper, e)
	End Sub

	''' <summary>
	''' Splits a grid into as many metafiles as the report cell size requires and adds one table row
	''' per part. When there is more than one part, the header is numbered, as in "Report table,
	''' part 2".
	''' </summary>
	Private Sub FillReportWithGrid(variableName As String, tableHeader As String, gridW As Solrato.X100.SharedModules.Grid.GridWrapper, ByRef e As PrepareReportSectionEventArgs)
		Dim width, height As Int32
		Dim row As TableRowItem
		Dim splitMetafiles As ArrayList
		Dim file As Metafile
		Dim fileNumber As Int32
		Dim frozenCols As Integer
		Dim frozenRows As Integer
		Dim grid As GridControl = gridW.Grid

		' The frozen column and rows are kept at the left and top 
		' edge of the grid when splitting it in parts. Freeze 
		' lines between header rows and body rows are lost, but as 
		' this information can not be identified before the last two  
		' body rows are drawn, the loss can not be avoided.
		If grid.Model.Cols.FrozenCount > 0 Then
			frozenCols = grid.Model.Cols.FrozenCount
			grid.Model.Cols.FrozenCount = 0
		End If
		If grid.Model.Rows.FrozenCount > 1 Then
			frozenRows = grid.Model.Rows.FrozenCount
			grid.Model.Rows.FrozenCount = 1
		End If

		width = e.GetColumnVariableProperty(variableName, VariableProperties.Width)
		height = e.GetColumnVariableProperty(variableName, VariableProperties.Height)
		' Frozen columns are cleared and frozen rows reduced to one before splitting, and the
		' original counts are restored afterwards.
		splitMetafiles = gridW.CreateMetafiles(width, height)

		fileNumber = 0
		For Each file In splitMetafiles
			row = e.TableRows.AddTableRow()
			row.SetColumnVariable(variableName, file)
			fileNumber += 1
			If splitMetafiles.Count > 1 Then
				row.SetColumnVariable("Tables.PartHeader", tableHeader & ", part " & fileNumber.ToString())
			Else
				row.SetColumnVariable("Tables.PartHeader", tableHeader)
			End If
		Next file

		' The original counts are restored only when they were changed above.
		If frozenCols > 0 Then
			grid.Model.Cols.FrozenCount = frozenCols
		End If
		If frozenRows > 1 Then
			grid.Model.Rows.FrozenCount = frozenRows
		End If
	End Sub
#End Region

#Region " UpdateResults "
	''' <summary>
	''' Handles kinetics/affinity specific updates
	''' </summary>
	''' <param name="type">The type of update</param>
	Protected Overrides Sub OnUpdate(type As UpdateType)
		' Only updates that include the Results flag refresh the results window; other update
		' types are ignored here.
		If (type And UpdateType.Results) = UpdateType.Results Then
			_resultsWindow.UpdateResults(False)
		End If
	End Sub
#End Region
End Class
