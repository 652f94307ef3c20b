' Loads, holds and saves the application's preference values, and reads registration details from
' the machine registry. The settings module keeps each preference in a module-level field. Its
' constructor picks an INI file and then calls LoadSettings at once, so the properties hold file
' values or defaults from their first use. With the GxP package installed it uses the GxP file in
' the common folder; otherwise it uses the ordinary file in the main folder. Callers change values
' through the properties and must call SaveSettings to persist them. SaveSettings writes only what
' the installed package and the user's access level permit. Failures are shown in the shared
' exception dialog, owned by the main form, instead of being thrown.
Imports Microsoft.Win32
Imports System.IO
Imports Solrato.IO
Imports Solrato.S200.Evaluation.Main.Util
Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports System.Text

''' <summary>
''' Represents the data that are set and exposed as a result of SoftwareRegistration dialog.
''' </summary>
''' <remarks></remarks>
Public Class SoftwareRegistration
    ''' <summary>
    ''' "#NA" is what each registration field keeps when the registry key or one of its values is
    ''' absent, because the current field value is also passed as the GetValue default.
    ''' </summary>
    Private _organisation As String = "#NA"
    Private _department As String = "#NA"
    Private _serialNumber As String = "#NA"

    Public ReadOnly Property Organisation() As String
        Get
            Return _organisation
        End Get
    End Property

    Public ReadOnly Property Department() As String
        Get
            Return _department
        End Get
    End Property

    Public ReadOnly Property SerialNumber() As String
        Get
            Return _serialNumber
        End Get
    End Property

    Private ReadOnly _registrationRegistryKeyName As String = "Software\Solrato\Solrato S200 Evaluation Software"

    ''' <summary>
    ''' Reads the three registration values once, at construction. They are read-only afterwards, so
    ''' picking up changed registry values needs a new instance.
    ''' </summary>
    Public Sub New()
        ' OpenSubKey with one argument opens the key read-only and returns Nothing when the key
        ' does not exist, which both Nothing checks below rely on.
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(_registrationRegistryKeyName)
        Try
            If key IsNot Nothing Then
                Me._organisation = key.GetValue("Organisation", _organisation).ToString
                Me._department = key.GetValue("Department", _department).ToString
                ' The registry value name here differs from the property name, so it must be kept
                ' as it is to match existing registrations.
                Me._serialNumber = key.GetValue("SerialNo", Me._serialNumber).ToString
            End If
        Catch ex As Exception
            ' On a read failure the fields already read keep their new values and the rest stay
            ' "#NA"; the object is still constructed.
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(S200EvalGlobal.MainForm, ex)
        Finally
            ' The Finally block releases the registry handle on both the success path and the
            ' error path.
            If key IsNot Nothing Then
                key.Close()
            End If
        End Try
    End Sub

End Class

' S200EvalSettings handles persistent application configuration settings

Friend Module S200EvalSettings

#Region "Configuration file definitions"

    ''' <summary>
    ''' Assigned once by the module constructor. If that assignment fails it stays Nothing, and each
    ''' later load or save then fails into its own exception handler.
    ''' </summary>
    Private _configuration As IniFile
    ''' <summary>
    ''' Every preference is stored under this one section, and the key-name constants below must
    ''' match the names already present in existing files.
    ''' </summary>
    Private Const _CONFIG_SECTION As String = "Preferences"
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
    Private Const _SHOW_QUALITY_CONTROL As String = "ShowQualityControl"

    ''' <summary>
    ''' The GxP file name below is used instead of this one when the GxP package is installed, and
    ''' the two files live in different special folders.
    ''' </summary>
    Private Const _CONFIG As String = "Preferences.ini"
    Private Const _GXP_CONFIG As String = "GxPPreferences.ini"

#End Region

#Region "Declarations and properties of internal variables"

    ''' <summary>
    ''' Fallback used for both the forced evaluation-file directory and the forced methods directory
    ''' when their keys are missing.
    ''' </summary>
    Private Const _DEFAULT_DIRECTORY As String = "C:\Bia Users"
    Private Const _DEFAULT_DIRECTORY_PUBLISHED_PROCEDURES As String = "C:\Bia Users\Published Procedures"

    Private _evaluationMethodsDirectory As String = Nothing
    Private _publishedProceduresDirectory As String = Nothing
    Private _forceEvaluationFilesToDirectory As Boolean
    Private _forcedEvaluationFilesDirectory As String = Nothing
    Private _forceEvaluationMethodsToDirectory As Boolean
    Private _forcedEvaluationMethodsDirectory As String = Nothing
    Private _evaluationFileBackupEnabled As Boolean
    Private _evaluationFileBackupDirectory As String = Nothing

    Private _exportEnabled As Boolean
    Private _exportFormat As Util.Export
    Private _startExportProgramOnDataExport As Boolean
    Private _exportProgram As String

    ''' <summary>
    ''' These initialisers matter only until LoadSettings runs, and it supplies the same fallbacks
    ''' for missing keys.
    ''' </summary>
    Private _fitStatistics As FitStatistics = FitStatistics.Sevcik
    Private _showQualityControl As Boolean = True

    Public Property ForceEvaluationFilesToDirectory() As Boolean
        Get
            Return _forceEvaluationFilesToDirectory
        End Get
        Set(ByVal value As Boolean)
            _forceEvaluationFilesToDirectory = value
        End Set
    End Property
    Public Property ForcedEvaluationFilesDirectory() As String
        Get
            Return _forcedEvaluationFilesDirectory
        End Get
        Set(ByVal value As String)
            _forcedEvaluationFilesDirectory = value
        End Set
    End Property

    Public Property ForceEvaluationMethodsToDirectory() As Boolean
        Get
            Return _forceEvaluationMethodsToDirectory
        End Get

        Set(ByVal value As Boolean)
            _forceEvaluationMethodsToDirectory = value
        End Set
    End Property

    Public Property ForcedEvaluationMethodsDirectory() As String
        Get
            Return _forcedEvaluationMethodsDirectory
        End Get

        Set(ByVal value As String)
            _forcedEvaluationMethodsDirectory = value
        End Set
    End Property

    Public Property EvaluationFileBackupEnabled() As Boolean
        Get
            Return _evaluationFileBackupEnabled
        End Get

        Set(ByVal value As Boolean)
            _evaluationFileBackupEnabled = value
        End Set
    End Property
    Public Property EvaluationFileBackupDirectory() As String
        Get
            Return _evaluationFileBackupDirectory
        End Get
        Set(ByVal Value As String)
            _evaluationFileBackupDirectory = Value
        End Set
    End Property

    Public Property EvaluationMethodsDirectory() As String
        Get
            Return _evaluationMethodsDirectory
        End Get

        Set(ByVal value As String)
            _evaluationMethodsDirectory = value
        End Set
    End Property

    Public Property PublishedProceduresDirectory() As String
        Get
            Return _publishedProceduresDirectory
        End Get

        Set(ByVal value As String)
            _publishedProceduresDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Queried on each access rather than cached; it decides both which file the constructor opens
    ''' and what SaveSettings may write.
    ''' </summary>
    Public ReadOnly Property GxpPackageInstalled() As Boolean
        Get
            Return InstalledAddonPackages.GxpPackagedInstalled
        End Get
    End Property

    Public ReadOnly Property InternalToolsPackageInstalled() As Boolean
        Get
            Return InstalledAddonPackages.InternalToolsPackagedInstalled
        End Get
    End Property

    Public Property ExportEnabled() As Boolean
        Get
            Return _exportEnabled
        End Get
        Set(ByVal Value As Boolean)
            _exportEnabled = Value
        End Set
    End Property
    Public Property ExportFormat() As Util.Export
        Get
            Return _exportFormat
        End Get
        Set(ByVal Value As Util.Export)
            _exportFormat = Value
        End Set
    End Property
    Public Property StartExportProgramOnDataExport() As Boolean
        Get
            Return _startExportProgramOnDataExport
        End Get
        Set(ByVal Value As Boolean)
            _startExportProgramOnDataExport = Value
        End Set
    End Property
    Public Property ExportProgram() As String
        Get
            Return _exportProgram
        End Get
        Set(ByVal Value As String)
            _exportProgram = Value
        End Set
    End Property

    Friend Property FitStatistics() As FitStatistics
        Get
            Return _fitStatistics
        End Get
        Set(ByVal value As FitStatistics)
            _fitStatistics = value
        End Set
    End Property

    Public Property ShowQualityControl() As Boolean
        Get
            Return _showQualityControl
        End Get
        Set(ByVal value As Boolean)
            _showQualityControl = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The module constructor runs once, before the module is first used. The file object must be
    ''' assigned before LoadSettings, since every read goes through it.
    ''' </summary>
    Sub New()
        Try
            Dim path As String

            If GxpPackageInstalled Then
                path = System.IO.Path.Combine(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.CommonCodes), _GXP_CONFIG)
            Else
                path = System.IO.Path.Combine(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.Main), _CONFIG)
            End If

            _configuration = New IniFile(path, True)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(S200EvalGlobal.MainForm, ex)
        End Try

        ' Called outside the Try, so loading is still attempted when opening the file failed;
        ' LoadSettings then reports the failure itself and the fields keep their declared
        ' defaults.
        LoadSettings()
    End Sub

    ''' <summary>
    ''' Each read supplies its own default for a missing key. Calling this again rereads the file
    ''' and overwrites any property changes not yet saved.
    ''' </summary>
    Public Sub LoadSettings()
        Try
            _forceEvaluationFilesToDirectory = _configuration.GetBoolean(_CONFIG_SECTION, _FORCEEVALUATIONFILETODIRECTORY, False)
            _forcedEvaluationFilesDirectory = _configuration.GetString(_CONFIG_SECTION, _FORCEDEVALUATIONFILE_DIRECTORY, _DEFAULT_DIRECTORY)
            _forceEvaluationMethodsToDirectory = _configuration.GetBoolean(_CONFIG_SECTION, _FORCE_EVALUATION_METHODS_TO_DIRECTORY, False)
            _forcedEvaluationMethodsDirectory = _configuration.GetString(_CONFIG_SECTION, _FORCED_EVALUATION_METHODS_DIRECTORY, _DEFAULT_DIRECTORY)
            _evaluationFileBackupEnabled = _configuration.GetBoolean(_CONFIG_SECTION, _EVALUATIONFILEBACKUP_ENABLED, False)
            _evaluationFileBackupDirectory = _configuration.GetString(_CONFIG_SECTION, _EVALUATIONFILEBACKUP_DIRECTORY, "")
            _publishedProceduresDirectory = _configuration.GetString(_CONFIG_SECTION, _PUBLISHEDPROCEDURES_DIRECTORY, _DEFAULT_DIRECTORY_PUBLISHED_PROCEDURES)
            _exportEnabled = _configuration.GetBoolean(_CONFIG_SECTION, _EXPORT_ENABLED, False)

            ' The export format is stored by enum member name and mapped back here. "Excel" gives
            ' Excel; "RptTable" or any unrecognised text falls to XML, so RptTable is never
            ' restored from the file.
            Select Case _configuration.GetString(_CONFIG_SECTION, _EXPORT_FORMAT, Util.Export.XML.ToString)
                Case Util.Export.Excel.ToString
                    _exportFormat = Util.Export.Excel
                Case Util.Export.XML.ToString
                    _exportFormat = Util.Export.XML
                Case Else
                    _exportFormat = Util.Export.XML
            End Select
            _startExportProgramOnDataExport = _configuration.GetBoolean(_CONFIG_SECTION, _EXPORT_STARTPROGRAM, False)
            _exportProgram = _configuration.GetString(_CONFIG_SECTION, _EXPORT_EXPORTPROGRAMPATH, "")

            ' Same name-based mapping for the fit statistics: an unrecognised or missing value
            ' falls back to the default member.
            Select Case _configuration.GetString(_CONFIG_SECTION, _FIT_STATISTICS, FitStatistics.Sevcik.ToString)
                Case FitStatistics.Sevcik.ToString
                    _fitStatistics = FitStatistics.Sevcik
                Case FitStatistics.Shukla.ToString
                    _fitStatistics = FitStatistics.Shukla
                Case Else
                    _fitStatistics = FitStatistics.Sevcik
            End Select

            _showQualityControl = _configuration.GetBoolean(_CONFIG_SECTION, _SHOW_QUALITY_CONTROL, True)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(S200EvalGlobal.MainForm, ex)
        End Try
    End Sub

    Public Sub SaveSettings()
        Try
            ' Evaluated once and used by both blocks below, so the user's access level is checked
            ' only a single time per save.
            Dim accessLevelOK As Boolean = CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.Supervisor)

            ' The directory, backup and export keys are written only when the GxP package is
            ' installed and the access check passes; without the GxP package this method never
            ' writes them.
            If GxpPackageInstalled Then
                If accessLevelOK Then
                    _configuration.SetBoolean(_CONFIG_SECTION, _FORCEEVALUATIONFILETODIRECTORY, _forceEvaluationFilesToDirectory)
                    _configuration.SetString(_CONFIG_SECTION, _FORCEDEVALUATIONFILE_DIRECTORY, _forcedEvaluationFilesDirectory)
                    _configuration.SetBoolean(_CONFIG_SECTION, _FORCE_EVALUATION_METHODS_TO_DIRECTORY, _forceEvaluationMethodsToDirectory)
                    _configuration.SetString(_CONFIG_SECTION, _FORCED_EVALUATION_METHODS_DIRECTORY, _forcedEvaluationMethodsDirectory)
                    _configuration.SetString(_CONFIG_SECTION, _PUBLISHEDPROCEDURES_DIRECTORY, _publishedProceduresDirectory)
                    _configuration.SetBoolean(_CONFIG_SECTION, _EVALUATIONFILEBACKUP_ENABLED, _evaluationFileBackupEnabled)
                    _configuration.SetString(_CONFIG_SECTION, _EVALUATIONFILEBACKUP_DIRECTORY, _evaluationFileBackupDirectory)

                    '  set export properties
                    _configuration.SetBoolean(_CONFIG_SECTION, _EXPORT_ENABLED, _exportEnabled)
                    _configuration.SetString(_CONFIG_SECTION, _EXPORT_FORMAT, _exportFormat.ToString)
                    _configuration.SetBoolean(_CONFIG_SECTION, _EXPORT_STARTPROGRAM, _startExportProgramOnDataExport)
                    _configuration.SetString(_CONFIG_SECTION, _EXPORT_EXPORTPROGRAMPATH, _exportProgram)
                End If
            End If

            ' Without the GxP package these two keys are always written. With it, they are written
            ' only after the access check passes, so a GxP user who fails the check saves nothing.
            If (Not GxpPackageInstalled OrElse accessLevelOK) Then
                _configuration.SetString(_CONFIG_SECTION, _FIT_STATISTICS, _fitStatistics.ToString)
                _configuration.SetBoolean(_CONFIG_SECTION, _SHOW_QUALITY_CONTROL, _showQualityControl)
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(S200EvalGlobal.MainForm, ex)
        End Try
    End Sub

End Module
