' Holds the application's preference settings for the rest of the program. On first use the
' module's constructor checks the local-machine registry for a package flag, opens Preferences.ini
' in the application data folder, and loads the fit statistics choice from it. FitStatistics can
' then be changed in memory, but the change reaches the file only when SaveSettings is called.
' Errors while opening, loading or saving are shown in a dialog owned by the main form instead of
' being thrown to the caller.
Imports System.IO
Friend Module X100EvalSettings

	Private Const _EVALUATIONFILE_DIRECTORY As String = "EvaluationFileDirectory"
	Private Const _FORCEEVALUATIONFILETODIRECTORY As String = "ForceEvaluationFileToDirectory"
	Private Const _FORCEDEVALUATIONFILE_DIRECTORY As String = "ForcedEvaluationFileDirectory"
	Private Const _FORCE_EVALUATION_METHODS_TO_DIRECTORY As String = "ForceEvaluationMethodsToDirectory"
	Private Const _FORCED_EVALUATION_METHODS_DIRECTORY As String = "ForcedEvaluationMethodsDirectory"
	Private Const _EVALUATIONFILEBACKUP_ENABLED As String = "EvaluationFileBackupEnabled"
	Private Const _EVALUATIONFILEBACKUP_DIRECTORY As String = "EvaluationFileBackupDirectory"
	Private Const _PUBLISHEDPROCEDURES_DIRECTORY As String = "PublishedProceduresDirectory"
	Private Const _EXPORT_ENABLED As String = "ExportEnabled"
	Private Const _EXPORT_FORMAT As String = "ExportFormat"
	Private Const _EXPORT_STARTPROGRAM As String = "ExportStartsProgram"
	Private Const _EXPORT_EXPORTPROGRAMPATH As String = "ExportProgramPath"
	Private Const _FIT_STATISTICS As String = "FitStatistics"

	Private Const _CONFIG As String = "Preferences.ini"
	Private Const _DEFAULT_DIRECTORY As String = "C" + ":\Bia Users"
	Private Const _DEFAULT_DIRECTORY_PUBLISHED_PROCEDURES As String = _DEFAULT_DIRECTORY + "\Published Procedures"

	Private _configuration As MyIniFile
	''' <summary>
	''' Default until LoadSettings replaces it, and also the fallback when the stored text matches
	''' no known option.
	''' </summary>
	Private _fitStatistics As Evaluation.EvaluationManagement.FitStatistics = Evaluation.EvaluationManagement.FitStatistics.NoWeighting

	Private _isPlusPackageInstalled As Boolean = False
	Public ReadOnly Property PlusPackageInstalled As Boolean
		Get
			Return _isPlusPackageInstalled
		End Get
	End Property

	Friend Property FitStatistics As Evaluation.EvaluationManagement.FitStatistics
		Get
			Return _fitStatistics
		End Get
		Set
			_fitStatistics = Value
		End Set
	End Property

	''' <summary>
	''' A module's Sub New runs once, before its first member is used, so the registry check and the
	''' settings load happen lazily on first access.
	''' </summary>
	Sub New()

		Dim RegKey As Microsoft.Win32.RegistryKey
		'Check if the pluspackage is installed
		RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Solrato\Solrato X100 Plus Package")
		If RegKey IsNot Nothing Then
			' GetValue returns "0" when the value name is missing, so a key that exists without
			' this value counts as not installed. Only the exact text "9" sets the flag: for
			' example, "09" or "0" gives False.
			Dim value As String = RegKey.GetValue("PlusPackage 2.0", "0")
			'9 documents are SENTINEL
			If String.IsNullOrEmpty(value) = False Then
				_isPlusPackageInstalled = value.Equals("9")
			Else
				_isPlusPackageInstalled = False
			End If
			RegKey.Close()
		Else
			_isPlusPackageInstalled = False
		End If

		Try
			Dim strIniFilePath As String = Path.Combine(Evaluation.EvaluationManagement.EvaluationManager.GetSpecialFolder(Evaluation.EvaluationManagement.EvaluationManager.SpecialFolder.ApplicationData), _CONFIG)
			_configuration = New MyIniFile(strIniFilePath, True)
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(X100EvalGlobal.MainForm, ex)
		End Try

		LoadSettings()
	End Sub

	Public Sub LoadSettings()
		Try
			' The stored text is compared with the enum names, and NoWeighting's name is the
			' default when the key is absent. For example, "InverseMeasurementVariance" selects
			' that member, while any other text falls to Case Else and gives NoWeighting.
			Select Case _configuration.GetString(ConfigSections.Preferences, _FIT_STATISTICS, Evaluation.EvaluationManagement.FitStatistics.NoWeighting.ToString)
				Case Evaluation.EvaluationManagement.FitStatistics.NoWeighting.ToString
					_fitStatistics = Evaluation.EvaluationManagement.FitStatistics.NoWeighting
				Case Evaluation.EvaluationManagement.FitStatistics.InverseMeasurementVariance.ToString
					_fitStatistics = Evaluation.EvaluationManagement.FitStatistics.InverseMeasurementVariance
				Case Else
					_fitStatistics = Evaluation.EvaluationManagement.FitStatistics.NoWeighting
			End Select

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(X100EvalGlobal.MainForm, ex)
		End Try
	End Sub

	Public Sub SaveSettings()
		Try
			' Writes the enum name, which is the same text LoadSettings matches, so saving and
			' then loading restores the value.
			_configuration.SetString(ConfigSections.Preferences, _FIT_STATISTICS, _fitStatistics.ToString)
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(X100EvalGlobal.MainForm, ex)
		End Try
	End Sub

End Module
