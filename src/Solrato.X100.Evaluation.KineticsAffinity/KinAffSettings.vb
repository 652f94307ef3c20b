' Holds the settings of the kinetics/affinity evaluation as module-level state that Initialize
' fills. It takes per-file concentration units from the data reader, wizard column flags from the
' Wizard configuration section, and quality-check limits from the QC section. Every property
' except UserDefinedModelsFile only returns what Initialize stored, so Initialize must run before
' any read. Until then the unit list is Nothing, the flags are False and the numeric values are
' zero. Calling Initialize again replaces every stored value.
Option Strict On

Imports Solrato.ConfigurationManagement
Imports Solrato.XmlManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Data.EvaluationDataManagement
Imports System.IO

Friend Module KinAffSettings

    ''' <summary>
    ''' True when the reader reported more than one result file; OnlyOneResultFile returns its
    ''' negation.
    ''' </summary>
    Private _moreThanOneResultFile As Boolean
    ''' <summary>
    ''' Holds one unit per result file in file order, so index 0 belongs to file number 1.
    ''' </summary>
    Private _concentrationUnits As List(Of String)
    Private _showAssayStepColumn As Boolean
    Private _showLigandColumn As Boolean
    Private _plusPackage As Boolean

    Private Const _NODE_WIZARD As String = "Wizard"
    Private Const _NODE_SHOW_ASSAY_STEP_COLUMN As String = "ShowAssayStepColumn"
    Private Const _NODE_SHOW_LIGAND_COLUMN As String = "ShowLigandColumn"

    Friend Sub Initialize(ByVal dataReader As DataReader, ByVal plusPackage As Boolean)
        _plusPackage = plusPackage

        _moreThanOneResultFile = dataReader.NumberOfResultFiles > 1

        _concentrationUnits = New List(Of String)
        ' File numbers run from 1 to NumberOfResultFiles. With zero files the loop body does not
        ' run and the list stays empty.
        For fileNumber As Integer = 1 To dataReader.NumberOfResultFiles
            _concentrationUnits.Add(dataReader.GetConcentrationUnit(fileNumber, Nothing))
        Next

        ' DirectCast throws if the returned section is not an XmlSection.
        Dim section As XmlSection = DirectCast(ConfigurationManager.Instance.GetSection(_NODE_WIZARD), XmlSection)
        _showAssayStepColumn = section.GetBoolean(_NODE_SHOW_ASSAY_STEP_COLUMN)
        _showLigandColumn = section.GetBoolean(_NODE_SHOW_LIGAND_COLUMN)

        ' The QC node names are constants declared further down. The ka and kd entries are
        ' slash-separated paths inside the QC section.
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


    Friend ReadOnly Property PlusPackage() As Boolean
        Get
            Return _plusPackage
        End Get
    End Property


    Friend ReadOnly Property MoreThanOneResultFile() As Boolean
        Get
            Return _moreThanOneResultFile
        End Get
    End Property

    Friend ReadOnly Property OnlyOneResultFile() As Boolean
        Get
            Return Not _moreThanOneResultFile
        End Get
    End Property

    ''' <summary>
    ''' Compares each unit with the first and stops at the first difference. For example, units nM,
    ''' nM, µM return False when f reaches 3. Zero files or one file count as a single unit.
    ''' </summary>
    Friend ReadOnly Property OnlyOneConcentrationUnit() As Boolean
        Get
            If _concentrationUnits.Count <= 1 Then Return True
            Dim unit As String = _concentrationUnits(0)
            For f As Integer = 2 To _concentrationUnits.Count
                If unit <> _concentrationUnits(f - 1) Then Return False
            Next
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Takes a 1-based file number, matching the loop in Initialize. A value of 0, or a number
    ''' above the file count, throws ArgumentOutOfRangeException from the list.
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
    ''' Built on each read from the user-defined data folder, so it follows whatever path
    ''' EvaluationManager returns at that moment.
    ''' </summary>
    Friend ReadOnly Property UserDefinedModelsFile() As String
        Get
            Return Path.Combine(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.UserDefinedData), "User.model")
        End Get
    End Property

    Private Const _NODE_QC As String = "QC"
    Private Const _NODE_UVALUE_START As String = "UValueStart"
    Private Const _NODE_UVALUE_INCREMENT As String = "UValueIncrement"
    Private Const _NODE_UVALUE_STOP As String = "UValueStop"
    Private Const _NODE_SQUARED_RESIDUALS_LIMIT As String = "SquaredResidualsLimit"
    Private Const _NODE_KA_BOUND_LOWER As String = "KineticsConstants/ka/Bound/Lower"
    Private Const _NODE_KA_BOUND_UPPER As String = "KineticsConstants/ka/Bound/Upper"
    Private Const _NODE_KA_WARNING_LOWER As String = "KineticsConstants/ka/Warning/Lower"
    Private Const _NODE_KA_WARNING_UPPER As String = "KineticsConstants/ka/Warning/Upper"
    Private Const _NODE_KD_BOUND_LOWER As String = "KineticsConstants/kd/Bound/Lower"
    Private Const _NODE_KD_BOUND_UPPER As String = "KineticsConstants/kd/Bound/Upper"
    Private Const _NODE_KD_WARNING_LOWER As String = "KineticsConstants/kd/Warning/Lower"
    Private Const _NODE_KD_WARNING_UPPER As String = "KineticsConstants/kd/Warning/Upper"

    ''' <summary>
    ''' The start, increment and stop values are stored exactly as read from the QC section.
    ''' </summary>
    Private _uValueStart As Double
    Friend ReadOnly Property UValueStart() As Double
        Get
            Return _uValueStart
        End Get
    End Property

    Private _uValueIncrement As Double
    Friend ReadOnly Property UValueIncrement() As Double
        Get
            Return _uValueIncrement
        End Get
    End Property

    Private _uValueStop As Double
    Friend ReadOnly Property UValueStop() As Double
        Get
            Return _uValueStop
        End Get
    End Property

    Private _squaredResidualsLimit As Double
    Friend ReadOnly Property SquaredResidualsLimit() As Double
        Get
            Return _squaredResidualsLimit
        End Get
    End Property


    ''' <summary>
    ''' ka and kd each carry a Bound pair and a Warning pair, each pair holding a lower and an upper
    ''' value. Initialize reads all eight from the KineticsConstants paths and stores them
    ''' unchanged.
    ''' </summary>
    Private _ka_bound_lower As Double
    Friend ReadOnly Property kaBoundLower() As Double
        Get
            Return _ka_bound_lower
        End Get
    End Property

    Private _ka_bound_upper As Double
    Friend ReadOnly Property kaBoundUpper() As Double
        Get
            Return _ka_bound_upper
        End Get
    End Property

    Private _ka_warning_lower As Double
    Friend ReadOnly Property kaWarningLower() As Double
        Get
            Return _ka_warning_lower
        End Get
    End Property

    Private _ka_warning_upper As Double
    Friend ReadOnly Property kaWarningUpper() As Double
        Get
            Return _ka_warning_upper
        End Get
    End Property


    Private _kd_bound_lower As Double
    Friend ReadOnly Property kdBoundLower() As Double
        Get
            Return _kd_bound_lower
        End Get
    End Property

    Private _kd_bound_upper As Double
    Friend ReadOnly Property kdBoundUpper() As Double
        Get
            Return _kd_bound_upper
        End Get
    End Property

    Private _kd_warning_lower As Double
    Friend ReadOnly Property kdWarningLower() As Double
        Get
            Return _kd_warning_lower
        End Get
    End Property

    Private _kd_warning_upper As Double
    Friend ReadOnly Property kdWarningUpper() As Double
        Get
            Return _kd_warning_upper
        End Get
    End Property
End Module
