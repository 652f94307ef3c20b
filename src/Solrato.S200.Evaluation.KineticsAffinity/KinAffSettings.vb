' Caches the settings a kinetics/affinity evaluation needs, captured in a single Initialize call.
' These are two caller flags, one concentration unit per result file from the data reader, display
' flags from the "Wizard" configuration section, and QC limits from the "QC" section. Everything
' is module-level, so the values are shared by all callers, and a later Initialize replaces them
' all. Initialize must run before the properties are read. Until then the numeric and flag
' properties return default values, and the concentration-unit members hit an unset list. Only
' UserDefinedModelsFile is computed fresh on each read.
Imports System.IO
Imports Solrato.ConfigurationManagement
Imports Solrato.XmlManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.Data.EvaluationDataManagement

Friend Module KinAffSettings

	Private _moreThanOneResultFile As Boolean
	''' <summary>
	''' Index 0 holds the unit of result file 1, so file numbers map to index fileNumber - 1.
	''' </summary>
	Private _concentrationUnits As List(Of String)                      ' One item per result file

	Private Const _NODE_WIZARD As String = "Wizard"
	Private Const _NODE_SHOW_ASSAY_STEP_COLUMN As String = "ShowAssayStepColumn"
	Private Const _NODE_SHOW_LIGAND_COLUMN As String = "ShowLigandColumn"
	Private _showAssayStepColumn As Boolean
	Private _showLigandColumn As Boolean

	Private Const _NODE_QC As String = "QC"
	Private Const _NODE_UVALUE_START As String = "UValueStart"
	Private Const _NODE_UVALUE_INCREMENT As String = "UValueIncrement"
	Private Const _NODE_UVALUE_STOP As String = "UValueStop"
	Private Const _NODE_SQUARED_RESIDUALS_LIMIT As String = "SquaredResidualsLimit"
	''' <summary>
	''' These keys are slash-separated paths below the QC section rather than single node names,
	''' giving separate bound and warning limits for ka and kd.
	''' </summary>
	Private Const _NODE_KA_BOUND_LOWER As String = "KineticsConstants/ka/Bound/Lower"
	Private Const _NODE_KA_BOUND_UPPER As String = "KineticsConstants/ka/Bound/Upper"
	Private Const _NODE_KA_WARNING_LOWER As String = "KineticsConstants/ka/Warning/Lower"
	Private Const _NODE_KA_WARNING_UPPER As String = "KineticsConstants/ka/Warning/Upper"
	Private Const _NODE_KD_BOUND_LOWER As String = "KineticsConstants/kd/Bound/Lower"
	Private Const _NODE_KD_BOUND_UPPER As String = "KineticsConstants/kd/Bound/Upper"
	Private Const _NODE_KD_WARNING_LOWER As String = "KineticsConstants/kd/Warning/Lower"
	Private Const _NODE_KD_WARNING_UPPER As String = "KineticsConstants/kd/Warning/Upper"
	Private _uValueStart As Double
	Private _uValueIncrement As Double
	Private _uValueStop As Double
	Private _squaredResidualsLimit As Double
	Private _ka_bound_lower As Double
	Private _ka_bound_upper As Double
	Private _ka_warning_lower As Double
	Private _ka_warning_upper As Double
	Private _kd_bound_lower As Double
	Private _kd_bound_upper As Double
	Private _kd_warning_lower As Double
	Private _kd_warning_upper As Double


	''' <summary>
	''' Order matters only in that the data reader is queried before configuration. A configuration
	''' failure therefore leaves the unit list already rebuilt while the QC values keep their
	''' previous contents.
	''' </summary>
	Friend Sub Initialize(ByVal dataReader As DataReader, ByVal plusPackage As Boolean, ByVal isKineticSummary As Boolean)

		_plusPackage = plusPackage
		_isKineticSummary = isKineticSummary

		' With zero result files this is False, so OnlyOneResultFile then reports True.
		_moreThanOneResultFile = dataReader.NumberOfResultFiles > 1

		_concentrationUnits = New List(Of String)
		' File numbers passed to the reader are 1-based. With zero files the list stays empty,
		' which OnlyOneConcentrationUnit treats as a single unit.
		For i As Integer = 1 To dataReader.NumberOfResultFiles
			_concentrationUnits.Add(dataReader.GetConcentrationUnit(i, Nothing))
		Next

		' DirectCast throws if the section is not an XmlSection. A missing section comes back as
		' Nothing and fails on the first GetBoolean call.
		Dim wizardSection As XmlSection = DirectCast(ConfigurationManager.Instance.GetSection(_NODE_WIZARD), XmlSection)
		_showAssayStepColumn = wizardSection.GetBoolean(_NODE_SHOW_ASSAY_STEP_COLUMN)
		_showLigandColumn = wizardSection.GetBoolean(_NODE_SHOW_LIGAND_COLUMN)

		Dim qcSection As XmlSection = DirectCast(ConfigurationManager.Instance.GetSection(_NODE_QC), XmlSection)
		_uValueStart = qcSection.GetDouble(_NODE_UVALUE_START)
		_uValueIncrement = qcSection.GetDouble(_NODE_UVALUE_INCREMENT)
		_uValueStop = qcSection.GetDouble(_NODE_UVALUE_STOP)
		_squaredResidualsLimit = qcSection.GetDouble(_NODE_SQUARED_RESIDUALS_LIMIT)
		_ka_bound_lower = qcSection.GetDouble(_NODE_KA_BOUND_LOWER)
		_ka_bound_upper = qcSection.GetDouble(_NODE_KA_BOUND_UPPER)
		_ka_warning_lower = qcSection.GetDouble(_NODE_KA_WARNING_LOWER)
		_ka_warning_upper = qcSection.GetDouble(_NODE_KA_WARNING_UPPER)
		_kd_bound_lower = qcSection.GetDouble(_NODE_KD_BOUND_LOWER)
		_kd_bound_upper = qcSection.GetDouble(_NODE_KD_BOUND_UPPER)
		_kd_warning_lower = qcSection.GetDouble(_NODE_KD_WARNING_LOWER)
		_kd_warning_upper = qcSection.GetDouble(_NODE_KD_WARNING_UPPER)

	End Sub


#Region " General Data Holders "
	''' <summary>
	''' Declared after Initialize but, as module fields, they exist before it runs and default to
	''' False.
	''' </summary>
	Private _plusPackage As Boolean
	Private _isKineticSummary As Boolean

	Friend ReadOnly Property PlusPackage() As Boolean
		Get
			Return _plusPackage
		End Get
	End Property

	Friend ReadOnly Property IsKineticSummary() As Boolean
		Get
			Return _isKineticSummary
		End Get
	End Property

#End Region

	Friend ReadOnly Property MoreThanOneResultFile() As Boolean
		Get
			Return _moreThanOneResultFile
		End Get
	End Property

	''' <summary>
	''' Derived rather than stored, so it can never disagree with MoreThanOneResultFile.
	''' </summary>
	Friend ReadOnly Property OnlyOneResultFile() As Boolean
		Get
			Return Not _moreThanOneResultFile
		End Get
	End Property

	''' <summary>
	''' Compares every unit with the first one. For example, units "nM", "nM", "uM" return False
	''' when i reaches 2. An empty or one-item list returns True without a loop.
	''' </summary>
	Friend ReadOnly Property OnlyOneConcentrationUnit() As Boolean
		Get
			If _concentrationUnits.Count <= 1 Then
				Return True
			Else
				Dim firstUnit As String = _concentrationUnits(0)
				For i As Integer = 1 To _concentrationUnits.Count - 1
					If firstUnit <> _concentrationUnits(i) Then
						Return False
					End If
				Next i
				Return True
			End If
		End Get
	End Property

	''' <summary>
	''' fileNumber is 1-based. Passing 0 or a number above the file count throws
	''' ArgumentOutOfRangeException from the list.
	''' </summary>
	Friend ReadOnly Property ConcentrationUnit(ByVal fileNumber As Integer) As String
		Get
			Return _concentrationUnits(fileNumber - 1)
		End Get
	End Property

	Friend ReadOnly Property ShowAssayStepColumn() As Boolean
		Get
			Return _showAssayStepColumn
		End Get
	End Property

	Friend ReadOnly Property ShowLigandColumn() As Boolean
		Get
			Return _showLigandColumn
		End Get
	End Property

	''' <summary>
	''' Rebuilt on every read from the current models special folder, with the fixed file name
	''' "User.model".
	''' </summary>
	Friend ReadOnly Property UserDefinedModelsFile() As String
		Get
			Return Path.Combine(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.Models), "User.model")
		End Get
	End Property

	Friend ReadOnly Property UValueStart() As Double
		Get
			Return _uValueStart
		End Get
	End Property

	Friend ReadOnly Property UValueIncrement() As Double
		Get
			Return _uValueIncrement
		End Get
	End Property

	Friend ReadOnly Property UValueStop() As Double
		Get
			Return _uValueStop
		End Get
	End Property

	Friend ReadOnly Property SquaredResidualsLimit() As Double
		Get
			Return _squaredResidualsLimit
		End Get
	End Property

	Friend ReadOnly Property kaBoundLower() As Double
		Get
			Return _ka_bound_lower
		End Get
	End Property

	Friend ReadOnly Property kaBoundUpper() As Double
		Get
			Return _ka_bound_upper
		End Get
	End Property

	Friend ReadOnly Property kaWarningLower() As Double
		Get
			Return _ka_warning_lower
		End Get
	End Property

	Friend ReadOnly Property kaWarningUpper() As Double
		Get
			Return _ka_warning_upper
		End Get
	End Property

	Friend ReadOnly Property kdBoundLower() As Double
		Get
			Return _kd_bound_lower
		End Get
	End Property

	Friend ReadOnly Property kdBoundUpper() As Double
		Get
			Return _kd_bound_upper
		End Get
	End Property

	Friend ReadOnly Property kdWarningLower() As Double
		Get
			Return _kd_warning_lower
		End Get
	End Property

	Friend ReadOnly Property kdWarningUpper() As Double
		Get
			Return _kd_warning_upper
		End Get
	End Property

End Module
