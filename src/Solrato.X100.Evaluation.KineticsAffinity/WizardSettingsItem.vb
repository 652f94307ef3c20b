' Keeps the wizard's settings in one XML section tree and exposes typed getters and setters that
' read and write fixed child paths such as Subsets/Subset3/Cuts. ClearAndReInit fills the tree
' with a default layout stamped with version 2, Open adopts the WizardSettings child of a larger
' document, and Save appends the tree back into one. Per-subset sections are built on demand by
' SetCurveName or SetAdjustment, while the cycle, cut and report setters do not create theirs.
' Values are stored as text and turned back into numbers or enums by parsing, so what a setter
' writes is the format its getter expects.
Imports Solrato.XmlManagement

Friend Class WizardSettingsItem

#Region "Private Fields"

	''' <summary>
	''' Root of every path used below; Open and Clone replace it wholesale rather than copying into
	''' it.
	''' </summary>
	Private _wizardSettings As XmlSection

	'
	' Xml elements names.
	'

	Private Const _SECTION_WIZARD_SETTINGS As String = "WizardSettings"

	' Version.
	Private Const _NODE_VERSION As String = "Version"

	' Kinetics affinity mode.
	Private Const _SECTION_MODE As String = "Mode"

	' Sample name.
	Private Const _SECTION_SAMPLE_NAME As String = "Sample"

	' Temperature.
	Private Const _SECTION_TEMPERATURE As String = "Temperature"

	' Affinity report.
	Private Const _SECTION_AFFINITY_RPT As String = "AffinityRpt"

	' Selected curves for each subset.
	Private Const _SECTION_SUBSETS As String = "Subsets"
	Private Const _SECTION_SUBSET As String = "Subset"
	Private Const _SECTION_CURVE_NAME As String = "CurveName"
	Private Const _NODE_ADJUSTMENT As String = "Adjustment"
	Private Const _SECTION_SAMPLE_CYCLES As String = "SampleCycles"
	Private Const _SECTION_BLANK_CYCLES As String = "BlankCycles"
	Private Const _SECTION_CUTS As String = "Cuts"
	Private Const _SECTION_CUT As String = "Cut"

	' Affinity Report Points.
	Private Const _SECTION_WINDOW As String = "Window"
	Private Const _SECTION_POSITION As String = "Position"
	Private Const _SECTION_RELATIVE As String = "Relative"

	' Kinetics fitting
	Private Const _NODE_MODEL_NAME As String = "ModelName"
	Private Const _SECTION_MODEL_PARAMETERS As String = "ModelParameters"

	''' <summary>
	''' Marker read back as an empty string by SampleName, GetSampleCycles and GetBlankCycles;
	''' Temperature and the other getters return stored text unchanged.
	''' </summary>
	Private Const _EMPTY As String = "[Empty]"

	' Current version number. Each time you change the structure using in the outer document (WizardSettings)
	' increase the version number here. In case an old version is open, the version
	' check in SampleNameForm's save method will determine if a warning should be given.
	Private Const _CURRENT_VERSION As Integer = 2

#End Region

	''' <summary>
	''' Creates a new object.
	''' </summary>
	''' <remarks></remarks>
	Friend Sub New()
		' The root starts with no children; ClearAndReInit adds the default layout and Open
		' replaces the root altogether.
		_wizardSettings = New XmlSection("<WizardSettings></WizardSettings>")
	End Sub

#Region "Support methods"

	''' <summary>
	''' Any existing content is removed from the internal _wizardSettings. 
	''' Then default values is stored in the  _wizardSettings.
	''' </summary>
	''' <remarks></remarks>
	Friend Sub ClearAndReInit()

		Dim wizardSettings = _wizardSettings
		'
		' Empty existing settings.
		'
		wizardSettings.RemoveAll("")
		'
		' Insert default settings.
		'
		wizardSettings.AddChildNode(_NODE_VERSION, _CURRENT_VERSION)

		' Mode is stored as the enum member name, here Undefined, because the Mode getter turns it
		' back with Enum.Parse.
		wizardSettings.AddChildNode(_SECTION_MODE, EnumsAndHelp.KineticsAffinityMode.Undefined.ToString, XmlSectionValueNodeType.Text)
		wizardSettings.AddChildNode(_SECTION_SAMPLE_NAME, "", XmlSectionValueNodeType.Text)
		wizardSettings.AddChildNode(_SECTION_TEMPERATURE, "", XmlSectionValueNodeType.Text)
		wizardSettings.AddChildNode(_SECTION_AFFINITY_RPT, "", XmlSectionValueNodeType.Text)
		' Subsets starts empty; a SubsetN child is added only when SetCurveName or SetAdjustment
		' first touches that index.
		wizardSettings.AddChildNode(_SECTION_SUBSETS, "", XmlSectionValueNodeType.Text)

		wizardSettings.AddChildNode(_NODE_MODEL_NAME, "", XmlSectionValueNodeType.Text)
		wizardSettings.AddChildNode(_SECTION_MODEL_PARAMETERS, "", XmlSectionValueNodeType.Text)

	End Sub

	''' <summary>
	''' Puts the section value of internal settings.
	''' </summary>
	''' <param name="section"></param>
	''' <remarks></remarks>
	Friend Sub Open(ByVal section As XmlSection)
		' Takes the WizardSettings child of the given document as the new root; the previous root
		' is dropped, not merged.
		_wizardSettings = section.GetSection(_SECTION_WIZARD_SETTINGS)
	End Sub

	''' <summary>
	''' Puts the internal settings into the section value
	''' </summary>
	''' <param name="section"></param>
	''' <remarks></remarks>
	Friend Sub Save(ByVal section As XmlSection)
		section.AddChildSection(_wizardSettings)
	End Sub

	''' <summary>
	''' Returns a copy of self
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Friend Function Clone() As WizardSettingsItem
		Dim clonedInstance As New WizardSettingsItem
		' New gives an empty root, which is then replaced by the XmlSection's own Clone of this
		' root.
		clonedInstance._wizardSettings = _wizardSettings.Clone
		Return clonedInstance
	End Function


#End Region

#Region "Support methods for Subset and and Cuts"

	''' <summary>
	''' Builds an element named SubsetN, e.g. Subset2 for index 2, with five empty text children and
	''' hangs it under Subsets, the layout every Subsets/SubsetN/... path below reads.
	''' </summary>
	Private Sub CreateSubsetSection(ByVal subsetIndex As Integer)

		Dim xmlSection As XmlSection
		Dim subsetName = _SECTION_SUBSET & subsetIndex.ToString

		xmlSection = New XmlSection("<" + subsetName + "></" + subsetName + ">")
		xmlSection.AddChildNode(_SECTION_CURVE_NAME, "", XmlSectionValueNodeType.Text)
		xmlSection.AddChildNode(_NODE_ADJUSTMENT, "", XmlSectionValueNodeType.Text)
		xmlSection.AddChildNode(_SECTION_SAMPLE_CYCLES, "", XmlSectionValueNodeType.Text)
		xmlSection.AddChildNode(_SECTION_BLANK_CYCLES, "", XmlSectionValueNodeType.Text)
		xmlSection.AddChildNode(_SECTION_CUTS, "", XmlSectionValueNodeType.Text)
		_wizardSettings.AddChildSection(_SECTION_SUBSETS, xmlSection)

	End Sub

	Friend Function DoSubsetSectionExist(ByVal subsetIndex As Integer) As Boolean

		Dim section = _wizardSettings.GetSection("Subsets/Subset" & subsetIndex.ToString)
		If section Is Nothing Then
			Return False
		End If
		Return True

	End Function

	Friend Function GetCurveName(ByVal subsetIndex As Integer) As String

		Return _wizardSettings.GetString("Subsets/Subset" & subsetIndex.ToString & "/CurveName")

	End Function

	Friend Sub SetCurveName(ByVal subsetIndex As Integer, ByVal curveName As String)

		If Not DoSubsetSectionExist(subsetIndex) Then
			CreateSubsetSection(subsetIndex)
		End If
		_wizardSettings.UpdateNodeValue("Subsets/Subset" & subsetIndex.ToString & "/CurveName", curveName)

	End Sub

	Friend Function GetAdjustment(ByVal subsetIndex As Integer) As Double

		Dim adjustment = _wizardSettings.GetString("Subsets/Subset" & subsetIndex.ToString & "/Adjustment")
		' A missing value reads as 0.
		If adjustment Is Nothing Then Return 0
		' Invariant parsing matches the invariant formatting in SetAdjustment, so the decimal
		' point survives a locale that uses a decimal comma.
		Return Double.Parse(adjustment, Globalization.NumberFormatInfo.InvariantInfo)

	End Function

	Friend Sub SetAdjustment(ByVal subsetIndex As Integer, ByVal adjustment As Double)

		If Not DoSubsetSectionExist(subsetIndex) Then
			CreateSubsetSection(subsetIndex)
		End If
		' F1 keeps one decimal, so 12.34 is stored as "12.3" and GetAdjustment later returns 12.3,
		' not the value passed in.
		_wizardSettings.UpdateNodeValue("Subsets/Subset" & subsetIndex.ToString & "/Adjustment", adjustment.ToString("F1", Globalization.NumberFormatInfo.InvariantInfo))

	End Sub

#End Region

#Region "Support methods for affinity report settings"

	Friend Function DoRptSettingsExist() As Boolean

		' ClearAndReInit leaves AffinityRpt empty and SetAffinityRpt adds Window, so finding
		' Window means report settings have been saved at least once.
		Dim section = _wizardSettings.GetSection("AffinityRpt/Window")
		If section Is Nothing Then
			Return False
		End If
		Return True

	End Function


	Friend Sub GetAffinityRpt(ByRef window As Integer, ByRef position As Integer, ByRef relative As EnumsAndHelp.RelativeToInjection)
		Dim rpt = _wizardSettings.GetSection(_SECTION_AFFINITY_RPT)
		window = rpt.GetInteger(_SECTION_WINDOW)
		position = rpt.GetInteger(_SECTION_POSITION)
		' Relative is stored as the enum member name by SetAffinityRpt and parsed back here, so
		' the saved text must match a current RelativeToInjection member name.
		relative = CType([Enum].Parse(GetType(EnumsAndHelp.RelativeToInjection), rpt.GetString(_SECTION_RELATIVE)), EnumsAndHelp.RelativeToInjection)
	End Sub

	Friend Sub SetAffinityRpt(ByVal window As Integer, _
																   ByVal position As Integer, _
																   ByVal relative As EnumsAndHelp.RelativeToInjection)
		Dim rpt = _wizardSettings.GetSection(_SECTION_AFFINITY_RPT)
		' Clearing first keeps exactly one Window, Position and Relative node however often this
		' is called.
		rpt.RemoveAll("")
		rpt.AddChildNode(_SECTION_WINDOW, window)
		rpt.AddChildNode(_SECTION_POSITION, position)
		rpt.AddChildNode(_SECTION_RELATIVE, relative.ToString, XmlSectionValueNodeType.Text)
	End Sub

#End Region

#Region "Support methods for Cycles and Cuts"

	Friend Function GetSampleCycles(ByVal subsetIndex As Integer) As String

		Dim cycles = _wizardSettings.GetString("Subsets/Subset" & subsetIndex.ToString & "/SampleCycles")
		If cycles = _EMPTY Then Return ""
		Return cycles

	End Function

	Friend Sub SetSampleCycles(ByVal subsetIndex As Integer, ByVal sampleCycles As String)

		' This does not create the subset section; only SetCurveName and SetAdjustment do.
		_wizardSettings.UpdateNodeValue("Subsets/Subset" & subsetIndex.ToString & "/SampleCycles", sampleCycles)

	End Sub

	Friend Function GetBlankCycles(ByVal subsetIndex As Integer) As String

		Dim cycles = _wizardSettings.GetString("Subsets/Subset" & subsetIndex.ToString & "/BlankCycles")
		If cycles = _EMPTY Then Return ""
		Return cycles

	End Function

	Friend Sub SetBlankCycles(ByVal subsetIndex As Integer, ByVal blankCycles As String)

		_wizardSettings.UpdateNodeValue("Subsets/Subset" & subsetIndex.ToString & "/BlankCycles", blankCycles)

	End Sub

	Friend Function GetCuts(ByVal subsetIndex As Integer) As String()

		Dim cutsSection As XmlSection
		Dim i As Integer
		Dim cuts As String() = Nothing

		cutsSection = _wizardSettings.GetSection("Subsets/Subset" & subsetIndex.ToString & "/Cuts")
		i = 0
		' Reads Cut0, Cut1, ... and stops at the first missing index, so nodes Cut0 and Cut1 give
		' a two-element array, and with no Cut0 the result stays Nothing rather than an empty
		' array.
		While Not cutsSection.GetNode(_SECTION_CUT + i.ToString) Is Nothing
			If cuts Is Nothing Then
				ReDim cuts(0)
			Else
				' With n the current length, ReDim Preserve cuts(n) keeps the old entries and adds
				' one slot, which the next line fills.
				ReDim Preserve cuts(cuts.Length())
			End If
			cuts(cuts.Length() - 1) = cutsSection.GetString(_SECTION_CUT + i.ToString)
			i = i + 1
		End While
		Return cuts

	End Function

	Friend Sub SetCuts(ByVal subsetIndex As Integer, ByVal cuts As String())

		Dim cutsSection As XmlSection
		Dim i As Integer

		cutsSection = _wizardSettings.GetSection("Subsets/Subset" & subsetIndex.ToString & "/Cuts")
		' Old nodes are removed first so a shorter list leaves no higher-numbered Cut nodes behind
		' for GetCuts to read.
		cutsSection.RemoveAll("")
		For i = 0 To cuts.Length - 1
			cutsSection.AddChildNode(_SECTION_CUT & i.ToString, cuts(i), XmlSectionValueNodeType.Text)
		Next

	End Sub

	Friend Sub ClearCuts(ByVal subsetIndex As Integer)
		_wizardSettings.GetSection("Subsets/Subset" & subsetIndex.ToString & "/Cuts").RemoveAll("")
	End Sub

#End Region

#Region "Kinetics fitting support"

	Friend Sub SetModel(ByVal modelSection As XmlSection)

		_wizardSettings.UpdateChildSection(modelSection)

	End Sub

	Friend Sub GetModel(ByRef modelName As String, ByRef modelParameters As XmlSection)

		modelName = _wizardSettings.GetString(_NODE_MODEL_NAME)
		Dim parameters = _wizardSettings.GetSection(_SECTION_MODEL_PARAMETERS)
		' Each child overwrites modelParameters, so with several children the last one is
		' returned, and with none the caller's value is left unchanged.
		For Each node As Xml.XmlNode In parameters.GetChildNodes
			modelParameters = New XmlSection(node)
		Next

	End Sub

#End Region

#Region "Model version 2"

	Friend Function GetModel() As XmlSection

		' This version 2 Model section is also what HasModel checks when Version is 2.
		Return _wizardSettings.GetSection("Model")

	End Function

#End Region

#Region "Properties that will always contain the same values independently of version"

	Friend ReadOnly Property Version() As Integer
		Get
			Dim versionNumber As Integer = _wizardSettings.GetInteger(_NODE_VERSION)
			' Any stored value under 2, including 0, is reported as 1; a stored 2 stays 2 and
			' higher numbers pass through unchanged.
			If versionNumber = 0 OrElse versionNumber < 2 Then Return 1
			Return versionNumber
		End Get
	End Property

	Friend Property [Mode]() As EnumsAndHelp.KineticsAffinityMode
		Get
			Return [Enum].Parse(GetType(EnumsAndHelp.KineticsAffinityMode), _wizardSettings.GetString(_SECTION_MODE))
		End Get
		Set(ByVal value As EnumsAndHelp.KineticsAffinityMode)
			_wizardSettings.UpdateNodeValue(_SECTION_MODE, value.ToString)
		End Set
	End Property

	Friend Property SampleName() As String
		Get
			Dim sample = _wizardSettings.GetString(_SECTION_SAMPLE_NAME)
			If sample = _EMPTY Then Return ""
			Return sample
		End Get
		Set(ByVal value As String)
			_wizardSettings.UpdateNodeValue(_SECTION_SAMPLE_NAME, value)
		End Set
	End Property

	Friend Property Temperature() As String
		Get
			Return _wizardSettings.GetString(_SECTION_TEMPERATURE)
		End Get
		Set(ByVal value As String)
			_wizardSettings.UpdateNodeValue(_SECTION_TEMPERATURE, value)
		End Set
	End Property

	Friend ReadOnly Property HasModel() As Boolean
		Get
			' Version 1 settings signal a model by a non-empty ModelName node and version 2 by a
			' Model section; a version above 2 matches neither case, and the property returns
			' False, the Boolean default.
			Select Case Version
				Case 1
					Return _wizardSettings.GetString(_NODE_MODEL_NAME) <> ""
				Case 2
					Return Not _wizardSettings.GetSection("Model") Is Nothing
			End Select
		End Get
	End Property

#End Region

#Region "Object handling"

	Public Overrides Function ToString() As String
		Return _wizardSettings.ToString
	End Function

	''' <summary>
	''' Compares only the underlying sections; any other argument type falls through to the Boolean
	''' default, False.
	''' </summary>
	Public Overloads Function Equals(ByVal obj As Object) As Boolean
		If TypeOf obj Is WizardSettingsItem Then
			Dim other = CType(obj, WizardSettingsItem)
			Return _wizardSettings.Equals(other._wizardSettings)
		End If
	End Function

#End Region


End Class
