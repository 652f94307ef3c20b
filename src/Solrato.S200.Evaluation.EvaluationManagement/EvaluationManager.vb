' Coordinates one open evaluation session. It opens result files or saved evaluation files through
' a FileItem and an EvaluationDataManager, owns the evaluation items that creators build by class
' name, and writes everything back to compound storage or to evaluation method XML files. Opening
' result data leads to ResultFileOpened, which applies either the published method or a default
' method chosen by run type id; the private OpenMethod replaces all items. Session state is reset
' by CloseFile, which every failed open calls: the dirty flag, published mode and its audit trail,
' immobilized ligands, instrument ids and notebook text. Item changes reach the audit trail only
' in published mode, and long operations report through the two FILE_IO status indicators, which
' are added at the start and removed in a Finally.
Imports Solrato.Analysis.CurveFitting
Imports Solrato.ConfigurationManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.EvaluationDataManagement.UI
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.S200.SharedModules.AccessLevels
Imports Solrato.S200.SharedModules.ExportToExcel
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.XmlManagement
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Util = Solrato.S200.Evaluation.[Shared].Util

Public Class EvaluationManager

    Private _mainForm As MdiParentBaseForm
    Private _applicationName As String
    Private _applicationVersion As String
    Private _applicationMajorVersion As Integer
    Private _applicationMinorVersion As Integer
    Private ReadOnly _preferences As Preferences

    ''' <summary>
    ''' Creators are looked up by class name. Each creator builds instances and says whether its
    ''' class is Permissible here, allows several instances, merges methods, or can always be
    ''' created.
    ''' </summary>
    Private _evaluationItemCreators As EvaluationItemCreatorCollection
    ''' <summary>
    ''' Kept in display order between operations. Save, method save and Update switch it to update
    ''' order for their pass and restore display order at the end.
    ''' </summary>
    Private _evaluationItems As EvaluationItemCollection
    ''' <summary>
    ''' A new one is created by each open call and set back to Nothing by CloseFile. IsFileOpen and
    ''' IsDirty test it, and GetDataReader and the other data helpers need it set. WithEvents lets
    ''' cycle include changes reach the audit trail.
    ''' </summary>
    Private WithEvents _dataManager As EvaluationDataManager
    Private WithEvents _statusIndicators As New StatusIndicatorCollection

    ''' <summary>
    ''' Saved as the "Notebook" stream only when non-empty, so reading a file without that stream
    ''' restores it as an empty string.
    ''' </summary>
    Private _noteBook As String = ""
    ''' <summary>
    ''' Covers session-level changes only (items, names, notebook); the IsDirty property ORs it with
    ''' the data manager's own Dirty flag.
    ''' </summary>
    Private _isDirty As Boolean
    Private _file As FileItem

    Private _environmentVariables As EnvironmentVariableCollection
    Private _immobilizedLigands As List(Of ImmobilizedLigand)
    Private _instrumentIdHandler As InstrumentIdHandler

    Private _auditTrail As AuditTrail
    ''' <summary>
    ''' Decides whether audit trail entries are written and whether the published method is
    ''' reapplied after keyword table or report point edits. It is reset to False by CloseFile.
    ''' </summary>
    Private _publishedMode As Boolean
    Private _isGxPPackageInstalled As Boolean
    Private _isImmunogenicityPackageInstalled As Boolean
    ''' <summary>
    ''' Maps a report section display name to the item that prints it.
    ''' DefineEvaluationItemPrintSections fills it, PrepareReportSection reads it, and
    ''' PrintingFinished replaces it with an empty table.
    ''' </summary>
    Private _printMap As New Hashtable()
    Private _padLockIcon As Icon
    ''' <summary>
    ''' These two values are Shared, so every constructed manager overwrites them for all instances.
    ''' SetFitStatistics and SetQualityControl then push a change to the items of the instance they
    ''' are called on.
    ''' </summary>
    Private Shared _fitStatistics As FitStatistics
    Private Shared _showQualityControl As Boolean
    ''' <summary>
    ''' When set, OpenEvaluationManager creates only the items whose class name matches an entry,
    ''' compared case-insensitively; Nothing lets every class through.
    ''' </summary>
    Private _validClassNames As String()
    Private _openFilesAsReadOnly As Boolean

    ''' <summary>
    ''' True only while the private OpenMethod runs. During that time the ShowEvaluationItem paths
    ''' show no views, and preset items may write to the progress form's label.
    ''' </summary>
    Private _applyingEvaluationMethod As Boolean = False
    Private _applyMethodProgressForm As ApplyMethodProgressForm

    ''' <summary>
    ''' These are stream names inside the "Evaluation" storage. Items are stored as EvaluationItem0,
    ''' EvaluationItem1, … with optional companions such as EvaluationItem0Binary. Reading stops at
    ''' the first missing index, so saved indices must stay contiguous from 0.
    ''' </summary>
    Private Const _STORAGE_EVAL_ITEM As String = "EvaluationItem"
    Private Const _STORAGE_INSTRUMENT_IDS As String = "InstrumentIds"
    Private Const _STORAGE_ANNOTATIONS As String = "Annotations"
    Private Const _STORAGE_IMMOBILIZED_LIGANDS As String = "Ligands"
    Private Const _STORAGE_BINARY As String = "Binary"
    Private Const _STORAGE_AUDIT_TRAIL As String = "AuditTrail"

    ''' <summary>
    ''' Element and attribute names for evaluation method XML. EvaluationMethod/EvaluationItems
    ''' holds one child per saved item group, and EvaluationMethod/Properties holds the header,
    ''' including the Software and HtmlPreview elements read back when a method is checked or
    ''' previewed.
    ''' </summary>
    Private Const _NODE_EVALUATION_ITEMS As String = "EvaluationItems"
    Private Const _NODE_EVAL_ITEM As String = "EvaluationItem"
    Private Const _ATTRIBUTE_CLASS_NAME As String = "ClassName"
    Private Const _ATTRIBUTE_ASSEMBLY_NAME As String = "AssemblyName"
    Private Const _NODE_EVALUATION_METHOD As String = "EvaluationMethod"
    Private Const _NODE_PROPERTIES As String = "Properties"
    Private Const _NODE_PREVIEW As String = "HtmlPreview"
    Private Const _SOFTWARE_TAG As String = "Software"

    ''' <summary>
    ''' Upper bound on the trimmed length of an item name, enforced by VerifyEvaluationItemName.
    ''' </summary>
    Private Const EVALUATION_NAME_MAX_LENGTH As Integer = 30

    ''' <summary>
    ''' Keys of the two status indicators that every file, create, edit and show operation adds and
    ''' then removes in a Finally.
    ''' </summary>
    Private Const _STATUS_FILE_IO_TEXT As String = "FileIOText"
    Private Const _STATUS_FILE_IO_PROGRESS As String = "FileIOProgress"

    ''' <summary>
    ''' Names in the configuration section that maps run type ids to method file names. The Default
    ''' entry names the file used when a result file carries no run type id or no mapping matches.
    ''' </summary>
    Private Const _SECTION_RUNTYPEIDS_TO_METHODS As String = "RunTypeIdsToMethods"
    Private Const _SECTION_RUNTYPEID_TO_METHOD As String = "RunTypeIdToMethod"
    Private Const _NODE_DEFAULT_METHOD As String = "Default"
    Private Const _NODE_RUN_TYPE_ID As String = "RunTypeId"
    Private Const _NODE_METHOD As String = "Method"

    'Constants to handle names 
    Private Const _AUDIT_TRAIL_REPORT_SECTION As String = "AuditTrail"
    Private Const _AUDIT_TRAIL_REPORT_SECTION_DISPLAY As String = "Audit Trail"
    Private Const _FILE_PROPERTIES_REPORT_SECTION As String = "File Properties"
    Private Const _FILE_PROPERTIES_REPORT_SECTION_DISPLAY As String = "File Properties"
    Private Const _KEYWORD_TABLE_REPORT_SECTION As String = "KeywordTable"
    Private Const _KEYWORD_TABLE_REPORT_SECTION_DISPLAY As String = "Keyword Table"
    Private Const _IMMOBILIZEDLIGAND_TABLE_REPORT_SECTION As String = "KeywordTable"
    Private Const _IMMOBILIZEDLIGAND_TABLE_REPORT_SECTION_DISPLAY As String = "Immobilized Ligand Table"

    ''' <summary>
    ''' Processing units that support the keyword table, compared case-insensitively against the
    ''' ProcessingUnit variable of each result file.
    ''' </summary>
    Private Const _PROCESSING_UNIT_S200 As String = "SolratoS200"
    Private Const _PROCESSING_UNIT_T200 As String = "SolratoT200"
    Private Const _PROCESSING_UNIT_T100 As String = "SolratoT100"

    Private Const _STATUS_CREATING_TEXT As String = "Creating new evaluation item"
    Private Const _STATUS_EDITING_TEXT As String = "Editing evaluation item"

    ''' <summary>
    ''' Sentinel code for item classes that are not permissible in this installation.
    ''' OpenEvaluationManager returns it, the private OpenMethod sets it as its error code, and
    ''' ResultFileOpened turns it into a MissingAdditionalPackage exception.
    ''' </summary>
    Friend Const MISSING_ADDITIONAL_PACKAGE As Integer = -101

    Const _INCOMPATIBLE_EVALUATION_METHOD_FORMAT As String = "This file is not a Solrato S200 Evaluation evaluation method."

    ''' <summary>
    ''' Relays of the _statusIndicators events, so the main form can show, update and hide progress
    ''' without holding the collection itself.
    ''' </summary>
    Public Event StatusIndicatorAdded(ByVal indicator As StatusIndicatorItem)
    Public Event StatusIndicatorChanged(ByVal indicator As StatusIndicatorItem)
    Public Event StatusIndicatorRemoved(ByVal indicator As StatusIndicatorItem)

    ''' <summary>
    ''' Raised after the item list is rebuilt by a file open or an applied method, so item lists in
    ''' the UI can refresh in one pass.
    ''' </summary>
    Public Event OnUpdateAllEvaluationItems()
    Public Event OnNewEvaluationItem(ByVal evaluationItemName As String)
    Public Event OnEditEvaluationItem(ByVal oldEvaluationItemName As String, ByVal newEvaluationItemName As String)
    Public Event OnRemoveEvaluationItem(ByVal evaluationItemName As String)
    ''' <summary>
    ''' Percentage from 0 to 100, reported while items are saved to storage, read from storage or
    ''' created from a method.
    ''' </summary>
    Friend Event FileIOProgress(ByVal progress As Integer)

    ''' <summary>
    ''' Raised around item creation and deferred showing; the Finally blocks raise EnableMainGUI on
    ''' every exit path.
    ''' </summary>
    Public Event DisableMainGUI()

    Public Event EnableMainGUI()

    ''' <summary>
    ''' ShowResults keeps this many of the newest item windows open and closes the older ones.
    ''' </summary>
    Const _MAX_NUMBER_OF_WINDOWS As Integer = 9

    ''' <summary>
    ''' Only AppData, System and Current have distinct values; every other member is an alias with
    ''' the same value as AppData, so GetSpecialFolder resolves each alias to the application data
    ''' folder.
    ''' </summary>
    Public Enum SpecialFolder
        AppData
        System
        Current
        ''' <summary>
        ''' The folders other parts ask for: the report store, Annotations.ini, the preference
        ''' files, user models and column templates all live in AppData.
        ''' </summary>
        ReportLayouts = AppData
        PrintSection = AppData
        ReportManagerSource = AppData
        EvaluationFiles = AppData
        Runs = AppData
        Data = AppData
        Main = AppData
        UserSettings = AppData
        CommonCodes = AppData
        CommonSettings = AppData
        UserApplicationDataFolder = AppData
        Models = AppData
        Templates = AppData
        Template = AppData
    End Enum

    ''' <summary>
    ''' Builds empty collections, loads the padlock icon and registers this manager with
    ''' EvaluationItemBase so items can call back into it. No file is open afterwards: _dataManager
    ''' and _file stay Nothing until OpenFile, OpenOrAppendFiles or OpenEvaluationFileFromStorage
    ''' runs.
    ''' </summary>
    Sub New(mainForm As MdiParentBaseForm, applicationName As String, applicationVersion As String, _
            applicationMajorVersion As Integer, applicationMinorVersion As Integer, _
            isGxPPackageInstalled As Boolean, fitStatistics As FitStatistics, showQualityControl As Boolean, _
            Optional resultFileDir As String = "", Optional forceEvaluationToDirectory As Boolean = False)

        _mainForm = mainForm

        _applicationName = applicationName
        _applicationVersion = applicationVersion
        _applicationMajorVersion = applicationMajorVersion
        _applicationMinorVersion = applicationMinorVersion
        _environmentVariables = New EnvironmentVariableCollection()
        _immobilizedLigands = New List(Of ImmobilizedLigand)
        _instrumentIdHandler = New InstrumentIdHandler()

        _isGxPPackageInstalled = isGxPPackageInstalled
        _fitStatistics = fitStatistics
        _showQualityControl = showQualityControl

        ' Creators are discovered from the application startup folder, so item classes available
        ' at run time depend on what is installed there.
        _evaluationItemCreators = New EvaluationItemCreatorCollection(Application.StartupPath)
        _evaluationItems = New EvaluationItemCollection()
        _publishedMode = False
        Dim assembly As System.Reflection.Assembly
        assembly = Me.GetType().Assembly
        ' The icon comes from an embedded resource named relative to this type's namespace;
        ' renaming or moving the resource breaks this lookup.
        Dim resourceStream As Stream = assembly.GetManifestResourceStream(Me.GetType(), "lock_16x16.png")
        Dim bmp As New Bitmap(resourceStream)
        _padLockIcon = System.Drawing.Icon.FromHandle(bmp.GetHicon())

        ' Items reach the manager through this shared registration, so the most recently
        ' constructed manager is the one they call.
        EvaluationItemBase.SetEvaluationManager(Me)
        _openFilesAsReadOnly = False

        _preferences = New Preferences(resultFileDir, forceEvaluationToDirectory)
    End Sub

    'Handle opening a file
    Public Sub OpenFile(ByVal mainForm As Form, ByVal fileName As String, Optional ByVal showProgressForm As Boolean = False)
        ' Tries fileName as a result file first, unless IsKineticSummary is set, and reads it as
        ' an evaluation file when OpenResultFile reports no data. Known file, format and access
        ' errors become a message box followed by CloseFile. Any other exception, including the
        ' rethrown ones, reaches the outer Catch, which shows the exception dialog and also closes
        ' the session.
        Dim errorMsg As String = ""
        Try
            ' A fresh data manager and FileItem are created on every call, replacing whatever was
            ' open before.
            _dataManager = New EvaluationDataManager()
            _file = New FileItem(_dataManager, Me, _applicationName, _applicationVersion, _applicationMajorVersion, _applicationMinorVersion)

            Dim withData As Boolean

            Dim applyMethodProgressForm As ApplyMethodProgressForm = Nothing
            ' The optional progress form is shown and DoEvents is called so it paints before the
            ' blocking load starts.
            If showProgressForm Then
                applyMethodProgressForm = New ApplyMethodProgressForm(mainForm)
                applyMethodProgressForm.Text = "Opening"
                applyMethodProgressForm.Show(mainForm)
                Application.DoEvents()
            End If
            Try
                Dim textIndicator As StatusIndicatorItem = _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
                Dim progressIndicator As StatusIndicatorItem = _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)
                If Not IsKineticSummary Then
                    withData = _file.OpenResultFile(fileName, textIndicator, progressIndicator)
                Else
                    withData = False
                End If

                ' Result data starts with a local annotation list rebuilt from the global list
                ' through CloneAnnotaionList, before the ligands and instrument ids of the file
                ' are read.
                If withData Then
                    AnnotationHandler.LocalAnnotations.Clear()
                    AnnotationHandler.LocalAnnotations.AddRange(AnnotationHandler.CloneAnnotaionList(AnnotationHandler.GlobalAnnotations))
                    ' NumberOfResultFiles is passed as the file number, so the ligands read here
                    ' belong to the last result file in the reader.
                    If KeywordTableAvailable Then
                        Dim dataReader As DataReader = GetDataReader()
                        _immobilizedLigands.AddRange(ImmobilizedLigandsHandler.GetImmobilizedLigandsFromRun(dataReader, dataReader.NumberOfResultFiles))
                    End If
                    _instrumentIdHandler.Open(GetDataReader())
                End If

                ' When OpenResultFile returned False, or IsKineticSummary skipped it, the file is
                ' read as an evaluation file, honoring _openFilesAsReadOnly.
                If Not withData Then
                    _file.OpenEvaluationFileAs(fileName, textIndicator, progressIndicator, _openFilesAsReadOnly, Me.IsKineticSummary, errorMsg)

                End If
            Catch fileIOError As FileIOException
                ' Only the not-found and locked cases get a message; other FileIOException types
                ' are rethrown to the outer Catch.
                Select Case fileIOError.Type
                    Case FileIOExceptionType.FileNotFound
                        errorMsg = "File not found"
                    Case FileIOExceptionType.FileLocked
                        errorMsg = "The file is exclusively locked by another software and cannot be opened."
                    Case Else
                        Throw
                End Select
                Util.EvalMessageBox(_mainForm, errorMsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CloseFile()
                Return
            Catch eme As EvaluationManagementException
                Select Case eme.Type
                    Case EvaluationManagementExceptionType.FileIsIncompatibleFormat
                        errorMsg = "This file is not a Solrato S200 Evaluation file."
                    Case EvaluationManagementExceptionType.FileIsIncompatibleVersion
                        errorMsg = "Incompatible Solrato S200 Evaluation file version."
                    ' A user abort maps to an empty message, so no box is shown, but the session
                    ' is still closed.
                    Case EvaluationManagementExceptionType.FileOpenAbortedByUser
                        errorMsg = ""
                    Case EvaluationManagementExceptionType.BiaUserHasInsufficientRights
                        errorMsg = "Your access level is BIAuser. You are not authorized to open this file."
                    Case EvaluationManagementExceptionType.MissingAdditionalPackage
                        errorMsg = "This evaluation file includes items created with the Immunogenicity Package." _
                            & Environment.NewLine _
                            & "The Immunogenicity Package must be installed in order to open the file."
                    Case Else
                        Throw
                End Select
                If errorMsg = "" Then
                Else
                    Util.EvalMessageBox(_mainForm, errorMsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                CloseFile()
                Return
            Catch commentFileIOError As DataManagementException
                Select Case commentFileIOError.Type
                    Case DataManagementExceptionType.FileCannotBeAccessed
                        errorMsg = "File cannot be accessed. Check accesses and connections."
                    Case DataManagementExceptionType.FileContainsNoSensorgramData
                        errorMsg = "The result file does not contain any sensorgrams."
                    Case DataManagementExceptionType.FileIsNotExperimentFile
                        errorMsg = "This is not a Solrato result file."
                    Case DataManagementExceptionType.FileIsIncompatibleVersion
                        errorMsg = "Incompatible Solrato result file version."
                    Case DataManagementExceptionType.FileIsNotSolratoFile
                        errorMsg = "File is not a Solrato result file."
                    Case DataManagementExceptionType.FileIsIncompatibleFormat
                        errorMsg = "Cannot open this Solrato file, unrecognized format."
                    Case DataManagementExceptionType.FileNotFound
                        errorMsg = "File not found."
                    Case Else
                        Throw
                End Select
                Util.EvalMessageBox(_mainForm, errorMsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                CloseFile()
                Return
            Finally
                _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
                _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
                If applyMethodProgressForm IsNot Nothing Then
                    applyMethodProgressForm.Close()
                    applyMethodProgressForm.Dispose()
                End If
            End Try
            ' Reached only when no exception escaped, so listeners refresh only after a successful
            ' open.
            RaiseEvent OnUpdateAllEvaluationItems()
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, eme)
            CloseFile()
        End Try

    End Sub

    ''' <summary>
    ''' Reads an evaluation file from an already open storage handle, using the same error mapping
    ''' as OpenFile. It has no outer Catch: exceptions of other types propagate to the caller after
    ''' the indicators are removed.
    ''' </summary>
    Public Sub OpenEvaluationFileFromStorage(ByVal storageHandle As Integer)

        _dataManager = New EvaluationDataManager()
        _file = New FileItem(_dataManager, Me, _applicationName, _applicationVersion, _applicationMajorVersion, _applicationMinorVersion)

        Dim errorMsg As String

        Dim textIndicator As StatusIndicatorItem = _
            _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
        Dim progressIndicator As StatusIndicatorItem = _
            _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)
        Try
            _file.OpenEvaluationFileFromStorage(storageHandle, textIndicator, progressIndicator, Me.IsKineticSummary)
        Catch eme As EvaluationManagementException
            Select Case eme.Type
                Case EvaluationManagementExceptionType.FileIsIncompatibleFormat
                    errorMsg = "This file is not a Solrato S200 Evaluation file."
                Case EvaluationManagementExceptionType.FileIsIncompatibleVersion
                    errorMsg = "Incompatible Solrato S200 Evaluation file version."
                Case EvaluationManagementExceptionType.FileOpenAbortedByUser
                    errorMsg = ""
                Case EvaluationManagementExceptionType.BiaUserHasInsufficientRights
                    errorMsg = "Your access level is BIAuser. You are not authorized to open this file."
                Case EvaluationManagementExceptionType.MissingAdditionalPackage
                    errorMsg = "This evaluation file includes items created with the Immunogenicity Package." _
                    & Environment.NewLine _
                    & "The Immunogenicity Package must be installed in order to open the file."
                Case Else
                    Throw
            End Select
            ' An empty message comes only from a user abort; no box is shown, but CloseFile still
            ' runs.
            If errorMsg = "" Then
            Else
                Util.EvalMessageBox(_mainForm, errorMsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            CloseFile()
        Catch cde As DataManagementException
            Select Case cde.Type
                Case DataManagementExceptionType.FileCannotBeAccessed
                    errorMsg = "File cannot be accessed. Check accesses and connections."
                Case DataManagementExceptionType.FileContainsNoSensorgramData
                    errorMsg = "The result file does not contain any sensorgrams."
                Case DataManagementExceptionType.FileIsNotExperimentFile
                    errorMsg = "This is not a Solrato result file."
                Case DataManagementExceptionType.FileIsIncompatibleVersion
                    errorMsg = "Incompatible Solrato result file version."
                Case DataManagementExceptionType.FileIsNotSolratoFile
                    errorMsg = "File is not a Solrato result file."
                Case DataManagementExceptionType.FileIsIncompatibleFormat
                    errorMsg = "Cannot open this Solrato file, unrecognized format."
                Case DataManagementExceptionType.FileNotFound
                    errorMsg = "File not found."
                Case Else
                    Throw
            End Select
            Util.EvalMessageBox(_mainForm, errorMsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            CloseFile()

        Finally
            _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
            _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
        End Try

    End Sub

    ''' <summary>
    ''' Opens several result files as one session when none is open, or appends them to the open
    ''' one. For an append the user must first confirm that evaluation items will be replaced. Files
    ''' are read in order, and the first data error stops the loop.
    ''' </summary>
    Public Sub OpenOrAppendFiles(ByVal mainForm As Form, ByVal fileNames() As String, Optional ByVal showProgressForm As Boolean = False)
        Dim progressIndicator As StatusIndicatorItem
        Dim textIndicator As StatusIndicatorItem
        Dim msg As New StringBuilder()
        Dim error_msg As String = Nothing

        Try

            Dim opening As Boolean
            ' Whether a data manager exists decides between opening and appending; the mode word
            ' also selects the progress form title and the texts of the error message.
            If _dataManager Is Nothing Then
                opening = True
                _dataManager = New EvaluationDataManager()
                _file = New FileItem(_dataManager, Me, _applicationName, _applicationVersion, _applicationMajorVersion, _applicationMinorVersion)
            Else
                opening = False
                ' Passing False for the dirty flag means the confirmation is always shown when
                ' appending, even on an unchanged session.
                If Not RemoveAllEvalItemsQuestion(False, HelpTopicToString(HelpTopic.AppendFileQueryDelete)) Then
                    Return
                End If
            End If
            textIndicator = _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
            progressIndicator = _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)
            Dim noOfOpendfiles As Integer = 0
            Dim applyMethodProgressForm As ApplyMethodProgressForm = Nothing
            If showProgressForm Then
                applyMethodProgressForm = New ApplyMethodProgressForm(mainForm)
                applyMethodProgressForm.Text = If(opening, "Opening", "Appending")
                applyMethodProgressForm.Show(mainForm)
                Application.DoEvents()
            End If

            Try
                ' After each file the ligands of the newest file are added, so ligands of all
                ' files accumulate in order.
                For Each fname As String In fileNames
                    _file.AppendResultFile(fname, textIndicator, progressIndicator)
                    noOfOpendfiles += 1
                    If KeywordTableAvailable Then
                        Dim dataReader As DataReader = GetDataReader()
                        _immobilizedLigands.AddRange(ImmobilizedLigandsHandler.GetImmobilizedLigandsFromRun(dataReader, dataReader.NumberOfResultFiles))
                    End If
                Next
                ' Instrument ids are read once from all files, after the loop ends.
                _instrumentIdHandler.Open(GetDataReader())

            Catch cde As DataManagementException
                Select Case cde.Type
                    Case DataManagementExceptionType.FileCannotBeAccessed
                        error_msg = "File cannot be accessed"
                    Case DataManagementExceptionType.FileContainsNoSensorgramData
                        error_msg = "The result file does not contain any sensorgrams"
                    Case DataManagementExceptionType.FileIsNotExperimentFile
                        error_msg = "This is not a Solrato result file"
                    Case DataManagementExceptionType.FileIsIncompatibleVersion
                        error_msg = "Incompatible Solrato result file version"
                    Case DataManagementExceptionType.FileIsNotSolratoFile
                        error_msg = "File is not a Solrato result file"
                    Case DataManagementExceptionType.FileIsIncompatibleFormat
                        error_msg = "File is not a Solrato result file"
                    Case DataManagementExceptionType.FileNotFound
                        error_msg = "File not found"
                    Case Else
                        Throw
                End Select
                ' The message reports how far the loop got. For example, 3 files where the second
                ' fails gives "When opening multiple files, …", then "1 out of 3 files have been
                ' opened.", then the reason and the second file name.
                If opening Then
                    msg.Append("When opening multiple files, ")
                Else
                    msg.Append("When appending files, ")
                End If
                msg.AppendLine("all files must be Solrato result files (*.blr).")
                msg.AppendLine()
                If noOfOpendfiles = 0 Then
                    msg.Append("No")
                Else
                    msg.Append(String.Format("{0} out of {1}", noOfOpendfiles, fileNames.Length))
                End If
                msg.Append(" files have been ")
                If opening Then
                    msg.AppendLine("opened.")
                Else
                    msg.AppendLine("appended.")
                End If
                msg.AppendLine()
                With msg
                    .Append(error_msg)
                    .Append(": ")
                    ' noOfOpendfiles equals the index of the file that failed, because the counter
                    ' is only incremented after a successful append.
                    .AppendLine(fileNames(noOfOpendfiles))
                End With

                Util.EvalMessageBox(_mainForm, msg.ToString(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                ' Files read before a failure are kept, and ResultFileOpened still applies a
                ' method to them. An exception thrown from it reaches the outer Catch, which
                ' closes the whole session.
                If noOfOpendfiles > 0 Then
                    ResultFileOpened()
                End If
                _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
                _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
                If applyMethodProgressForm IsNot Nothing Then
                    applyMethodProgressForm.Close()
                    applyMethodProgressForm.Dispose()
                End If
            End Try
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, eme)
            CloseFile()
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when the GxP package is installed, published mode is on, and the audit
    ''' trail's save query returns False; otherwise saving may proceed.
    ''' </summary>
    Public Function DisplayAuditTrailOnSaveQuery(ByVal parent As Form) As Boolean
        If _isGxPPackageInstalled AndAlso _publishedMode AndAlso Not _auditTrail.OnSaveFile(parent) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the evaluation file through FileItem. On failure the message text filled in by
    ''' FileItem is shown and the dirty flag is left set, so the session still counts as unsaved.
    ''' </summary>
    Public Function SaveFileAs(ByVal fileName As String) As Boolean
        Dim errorMsg As String = ""
        Try
            Dim textIndicator As StatusIndicatorItem = _
                _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
            Dim progressIndicator As StatusIndicatorItem = _
                _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)

            If Not _file.SaveEvaluationFileAs(fileName, textIndicator, progressIndicator, errorMsg) Then
                Util.EvalMessageBox(_mainForm, errorMsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            _isDirty = False
        Finally
            _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
            _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Saves into an existing storage handle; errors are shown from the message FileItem fills in.
    ''' The dirty flag is cleared inside SaveEvaluationManager when that runs to the end.
    ''' </summary>
    Public Function SaveFileInStorage(ByVal storageHandle As Integer) As Boolean
        Dim errorMsg As String = ""
        If Not _file.SaveEvaluationFileInStorage(storageHandle, errorMsg) Then
            Util.EvalMessageBox(_mainForm, errorMsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs after result data is loaded and decides which method builds the items. It throws
    ''' BiaUserHasInsufficientRights when the GxP package is installed, the data is not published
    ''' and the current user is exactly at the BiaUser level. It throws MissingAdditionalPackage
    ''' when the published method needs an item class that is not permissible.
    ''' </summary>
    Friend Sub ResultFileOpened()

        _publishedMode = ResultFileIsPublished

        If _isGxPPackageInstalled And Not _publishedMode _
               And CurrentUserAccessLevel.CurrentUserLevel = SolratoUserAccessLevels.BiaUser Then
            Throw New EvaluationManagementException(EvaluationManagementExceptionType.BiaUserHasInsufficientRights)
        End If

        ' The environment variables are rebuilt from the running application rather than kept from
        ' an earlier session.
        _environmentVariables = New EnvironmentVariableCollection()
        UpdateEnvironmentVariables()

        ' The PublishedMode marker set here is what OpenEvaluationManager later looks for to
        ' restore published mode from a saved file.
        If _publishedMode And _isGxPPackageInstalled Then
            _environmentVariables.UpdateValue(EnvironmentVariableKey.PublishedMode, EnvironmentVariableKey.PublishedMode.ToString)
            _auditTrail = New AuditTrail()

            Dim missingPackage As Integer
            OpenPublishedMethod(missingPackage)

            If missingPackage = MISSING_ADDITIONAL_PACKAGE Then _
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.MissingAdditionalPackage)
        Else
            ' This also covers the case of a published file opened without the GxP package
            ' installed: published mode stays off and the default method for the run type is
            ' applied instead.
            _publishedMode = False
            OpenMethodForResultFile()
        End If
    End Sub

    ''' <summary>
    ''' Applies the evaluation method embedded in the first result file and records the outcome in
    ''' the audit trail. On failure each collected message becomes an additional entry. errorCode
    ''' receives MISSING_ADDITIONAL_PACKAGE when OpenMethod refuses a class that is not permissible.
    ''' </summary>
    Private Sub OpenPublishedMethod(Optional ByRef errorCode As Integer = 0)
        Dim dtInfo As String = ""
        Dim dtName As String = ""
        Dim dMethod As String = ""

        Dim messages As Specialized.StringCollection = Nothing

        GetPublishedProcedureInformation(dtName, dtInfo)
        dMethod = GetPublishedEvaluationMethod()

        ' Clearing XmlResolver stops the document from fetching external DTDs or entities named in
        ' the method text.
        Dim document As New XmlDocument()
        document.XmlResolver = Nothing
        document.LoadXml(dMethod)

        ' OpenMethod returns True only when no item failed, so a partly applied method is logged
        ' as a failure together with its messages.
        If OpenMethod(document, False, messages, errorCode) Then
            _auditTrail.AddAuditTrailEntry("Published procedure '" + dtName + "', version " + dtInfo + " applied.", "")
        Else
            _auditTrail.AddAuditTrailEntry("Failed to apply published procedure '" + dtName + "', version " + dtInfo + ".", "")
            For Each message As String In messages
                _auditTrail.AddAuditTrailEntry(message, "")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Chooses a method file by the run type id of the first result file and applies it as a
    ''' default method. Without an id, or without a matching mapping entry, the Default file name is
    ''' used. If the resolved file does not exist in the System folder, no method is applied and no
    ''' message is shown.
    ''' </summary>
    Private Sub OpenMethodForResultFile()
        Dim dataReader As DataReader = GetDataReader()
        Dim section As XmlSection = DirectCast(ConfigurationManager.Instance.GetSection(_SECTION_RUNTYPEIDS_TO_METHODS), XmlSection)
        Dim runTypeSection As XmlSection
        Dim runTypeId As String
        Dim defaultFileName As String = section.GetString(_NODE_DEFAULT_METHOD)

        runTypeId = dataReader.GetEnvironmentVariableValue(1, EnvironmentVariableKeys.s200_RunTypeID)
        If runTypeId Is Nothing Then

            Dim fileInfo As FileInfo = _
                New FileInfo(GetSpecialFolder(SpecialFolder.System) + defaultFileName)
            If fileInfo.Exists Then
                Dim defaultMethodDocument As XmlDocument = New XmlDocument()
                defaultMethodDocument.Load(fileInfo.FullName)
                OpenMethod(defaultMethodDocument, True, Nothing, Nothing)
            End If
        Else

            ' Only RunTypeIdToMethod children are compared, and the first one whose RunTypeId
            ' equals the file's id wins.
            For Each node As XmlNode In section.GetChildNodes()
                If node.Name = _SECTION_RUNTYPEID_TO_METHOD Then
                    runTypeSection = New XmlSection(node)
                    If runTypeSection.GetString(_NODE_RUN_TYPE_ID) = runTypeId Then
                        defaultFileName = runTypeSection.GetString(_NODE_METHOD)
                        Exit For
                    End If
                End If
            Next

            Dim fileInfo As FileInfo = _
                New FileInfo(GetSpecialFolder(SpecialFolder.System) + defaultFileName)
            If fileInfo.Exists Then
                Dim defaultMethodDocument As XmlDocument = New XmlDocument()
                defaultMethodDocument.Load(fileInfo.FullName)
                OpenMethod(defaultMethodDocument, True, Nothing, Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes and disposes every item and releases the file and data manager, then clears all
    ''' session collections, so IsFileOpen becomes False. It always returns True and can be called
    ''' when nothing is open, because each reference is tested before use.
    ''' </summary>
    Public Function CloseFile() As Boolean
        For Each item As EvaluationItemBase In _evaluationItems
            item.Close()
            item.Dispose()
        Next

        _evaluationItems.Clear()
        If _file IsNot Nothing Then
            _file.CloseFile()
        End If
        _file = Nothing
        If _dataManager IsNot Nothing Then
            _dataManager.Dispose()
            _dataManager = Nothing
        End If
        _environmentVariables.Clear()
        _immobilizedLigands.Clear()
        _instrumentIdHandler.Clear()

        _noteBook = ""
        _publishedMode = False
        _statusIndicators.Clear()

        _isDirty = False
        ' A full collection is forced so memory held by the released data manager and items is
        ' reclaimed before the next file is opened.
        System.GC.Collect()
        Return True
    End Function

    ''' <summary>
    ''' Saves to the store the evaluation item details
    ''' </summary>
    ''' <param name="rootStoragehandle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SaveEvaluationManager(ByVal rootStoragehandle As Integer) As Integer
        ' Writes the notebook, environment variables and the Evaluation storage, which holds one
        ' stream per item, optional binary streams, the audit trail, instrument ids, annotations
        ' and ligands. It returns the first storage result that is not RES_SUCCESS, and the
        ' Finally closes the evaluation storage on every path.
        Dim res As Integer
        Dim evalStorageHandle As Integer

        Try
            ' An empty notebook writes no stream; OpenEvaluationManager treats a missing stream as
            ' empty text.
            If _noteBook.Length > 0 Then
                res = Bdata2.dStmSave(rootStoragehandle, _
                 "Notebook", _noteBook, _noteBook.Length)
                If res <> Bdata.RES_SUCCESS Then
                    Return res
                End If
            End If

            ' Application, user, machine and package values are refreshed so the saved file
            ' records the software that saved it.
            UpdateEnvironmentVariables()
            _environmentVariables.Save(rootStoragehandle)

            evalStorageHandle = Bdata2.dStgOpen(rootStoragehandle, "Evaluation", Bdata.FILEMODE_RECREATE)

            If evalStorageHandle = Bdata.GLE_NONE Then
                Return Bdata2.dGetLastErr()
            End If

            ' Items are written in update order, so stream indices follow update order;
            ' OpenEvaluationManager restores display order after reading them.
            _evaluationItems.SortByUpdateOrder()
            Dim counter As Integer = 0
            Dim evalItem As EvaluationItemBase
            For Each evalItem In _evaluationItems
                ' Items that received an Update while their view did not exist are opened here so
                ' the pending change is applied before their settings are saved.
                If evalItem.HasPendingUpdate Then
                    evalItem.TriggerOpenItemSpecific()
                End If
                ' Items with a created view get freshly serialized settings here; items never
                ' opened keep the settings they were loaded with and are written back unchanged.
                SyncTheSectionPropertyOfTheItemWithTheView(counter, evalItem)
                Dim section As String = evalItem.ItemSettings.Section.ToString()
                res = Bdata2.dStmSave(evalStorageHandle, _
                   _STORAGE_EVAL_ITEM & counter, section, section.Length)
                If res <> Bdata.RES_SUCCESS Then
                    Return res
                End If

                ' The companion stream name is the item stream name plus "Binary", for example
                ' EvaluationItem2Binary for the third item.
                If evalItem.ItemSettings.HasBinaryData Then
                    res = Bdata2.dStmCopyFile2Stream(evalStorageHandle, _
                       evalItem.ItemSettings.FileName, _STORAGE_EVAL_ITEM & counter & _STORAGE_BINARY, 0)
                    If res <> Bdata.RES_SUCCESS Then
                        Return res
                    End If
                End If
                counter += 1
                ' VB "/" is floating division, so with 4 items the steps are 25, 50, 75 and 100;
                ' with 3 items the first step is CInt(33.33…) = 33.
                RaiseEvent FileIOProgress(CInt(counter / _evaluationItems.Count * 100))
            Next

            _evaluationItems.SortByDisplayOrder()

            ' The audit trail is committed before it is serialized, so the stream holds the
            ' entries of this session.
            If _publishedMode Then
                _auditTrail.CommitChanges()
                Dim ch As String = _auditTrail.SaveAsStream()
                res = Bdata2.dStmSave(evalStorageHandle, _STORAGE_AUDIT_TRAIL, ch, ch.Length)
                If res <> Bdata.RES_SUCCESS Then
                    Return res
                End If
            End If

            Dim instrumentIdStream As String = _instrumentIdHandler.ToStream
            res = Bdata2.dStmSave(evalStorageHandle, _STORAGE_INSTRUMENT_IDS, instrumentIdStream, instrumentIdStream.Length)
            If res <> Bdata.RES_SUCCESS Then
                Return res
            End If

            Dim annotationStream As String = AnnotationHandler.SaveAnnotations(AnnotationHandler.LocalAnnotations, Nothing).ToString()
            res = Bdata2.dStmSave(evalStorageHandle, _STORAGE_ANNOTATIONS, annotationStream, annotationStream.Length)
            If res <> Bdata.RES_SUCCESS Then
                Return res
            End If

            Dim ImmobilizedLigandsStream As String = ImmobilizedLigandsHandler.SaveImmobilizedLigands(_immobilizedLigands).ToString
            res = Bdata2.dStmSave(evalStorageHandle, _STORAGE_IMMOBILIZED_LIGANDS, ImmobilizedLigandsStream, ImmobilizedLigandsStream.Length)
            If res <> Bdata.RES_SUCCESS Then
                Return res
            End If
            _isDirty = False
        Finally
            Bdata2.dStgClose(evalStorageHandle)
        End Try
        Return Bdata.RES_SUCCESS
    End Function

    ''' <summary>
    ''' Rebuilds an item's settings from its live state, using the element name EvaluationItem plus
    ''' the index and the ClassName and AssemblyName attributes that OpenEvaluationManager reads
    ''' back. Items whose view was never created are skipped and keep their current ItemSettings.
    ''' </summary>
    Public Shared Sub SyncTheSectionPropertyOfTheItemWithTheView(ByVal evalItemIndex As Integer, ByVal evaluationItem As EvaluationItemBase)
        If evaluationItem.IsViewCreated Then
            Dim section As XmlSection = New XmlSection("<" & _STORAGE_EVAL_ITEM & evalItemIndex & ">" & _
                "</" & _STORAGE_EVAL_ITEM & evalItemIndex & ">")
            section.AddAttribute(String.Empty, _ATTRIBUTE_CLASS_NAME, evaluationItem.ClassName)
            section.AddAttribute(String.Empty, _ATTRIBUTE_ASSEMBLY_NAME, evaluationItem.GetType().Assembly.FullName)
            Dim settings As EvaluationItemSettings = New EvaluationItemSettings(section)
            evaluationItem.Save(settings)
            ' The settings file is closed when Save wrote no binary data; otherwise it stays open
            ' so SaveEvaluationManager can copy it into the binary stream.
            If settings.HasBinaryData = False Then
                settings.CloseFile()
            End If
            evaluationItem.ItemSettings = settings
        End If
    End Sub

    ''' <summary>
    ''' Position of the item in the current order of the collection, found by reference equality.
    ''' When the item is not present the result equals the number of items.
    ''' </summary>
    Public Function GetEvalItemIndex(ByVal evaluationItem As EvaluationItemBase) As Integer
        Dim index As Integer = 0
        For Each item As EvaluationItemBase In _evaluationItems
            If System.Object.Equals(item, evaluationItem) = True Then
                Return index
            End If
            index += 1
        Next
        Return index
    End Function


    ''' <summary>
    ''' Responsible for creating the evaluation items and showing in the UI 
    ''' </summary>
    ''' <param name="rootStorageHandle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function OpenEvaluationManager(ByVal rootStorageHandle As Integer) As Integer
        ' Reads a saved session in three passes over the item streams: count them for progress,
        ' refuse the file with MISSING_ADDITIONAL_PACKAGE if any known class is not permissible,
        ' then create the items. Afterwards it restores published mode, instrument ids,
        ' annotations and ligands, and finally enforces the BiaUser rule. Errors come back as
        ' storage result codes, and the Finally closes the Evaluation storage.
        Dim iSize As Integer
        Dim res As Integer
        Dim evalRoot As Integer
        Dim evalId As Integer

        'Notebook
        res = Bdata2.dStmGetSize(rootStorageHandle, "Notebook", iSize)
        If res = Bdata.GLE_STREAM_NOT_EXIST Then
            _noteBook = ""
        ElseIf res = Bdata.RES_SUCCESS Then
            ' The buffer has one extra character for the load call, and Substring keeps exactly
            ' iSize characters of text.
            Dim notebook As String = Space(iSize + 1)
            res = Bdata2.dStmLoad(rootStorageHandle, "Notebook", notebook, notebook.Length, iSize)
            If res <> Bdata.RES_SUCCESS Then
                Return res
            End If
            _noteBook = notebook.Substring(0, iSize)
        Else
            Return res
        End If

        _environmentVariables = New EnvironmentVariableCollection()
        _environmentVariables.Open(rootStorageHandle)

        evalRoot = Bdata2.dStgOpen(rootStorageHandle, "Evaluation", Bdata.FILEMODE_READONLY)
        If evalRoot = Bdata.GLE_NONE Then
            Return Bdata2.dGetLastErr()
        End If
        Try

        ' Counting first gives the denominator for the progress events of the creation pass.
        Dim evalItemsCount As Integer = 0
        evalId = 0
        Do
            res = Bdata2.dStmGetSize(evalRoot, _STORAGE_EVAL_ITEM & evalId, iSize)
            If res = Bdata.GLE_STREAM_NOT_EXIST Then
                Exit Do
            End If
            evalItemsCount += 1
            evalId += 1
        Loop

        evalId = 0
        Do
            res = Bdata2.dStmGetSize(evalRoot, _STORAGE_EVAL_ITEM & evalId, iSize)
            If res = Bdata.GLE_STREAM_NOT_EXIST Then
                Exit Do
            ElseIf res <> Bdata.RES_SUCCESS Then
                Return res
            End If
            Dim buffer As String = Space(iSize + 1)
            res = Bdata2.dStmLoad(evalRoot, _STORAGE_EVAL_ITEM & evalId, buffer, buffer.Length, iSize)
            If res <> Bdata.RES_SUCCESS Then
                Return res
            End If
            Dim itemSection As XmlSection = New XmlSection(buffer)
            Dim className As String = itemSection.GetAttribute(_ATTRIBUTE_CLASS_NAME).Value
            Dim creator As EvaluationItemCreator = _evaluationItemCreators.Item(className)
            ' A class with no creator is not an error here; the creation pass simply skips it.
            If (creator IsNot Nothing) AndAlso (Not creator.Permissible) Then
                Return MISSING_ADDITIONAL_PACKAGE
            End If
            evalId += 1
        Loop


        ' Only classes that pass the _validClassNames filter, have a creator and are permissible
        ' become items; their binary stream, if any, is copied to the settings file before Open.
        evalId = 0
        Do
            res = Bdata2.dStmGetSize(evalRoot, _STORAGE_EVAL_ITEM & evalId, iSize)
            If res = Bdata.GLE_STREAM_NOT_EXIST Then
                Exit Do
            ElseIf res <> Bdata.RES_SUCCESS Then
                Return res
            End If

            Dim buffer As String = Space(iSize + 1)
            res = Bdata2.dStmLoad(evalRoot, _STORAGE_EVAL_ITEM & evalId, buffer, buffer.Length, iSize)
            If res <> Bdata.RES_SUCCESS Then
                Return res
            End If
            Dim itemSection As XmlSection = New XmlSection(buffer)

            Dim itemSettings As New EvaluationItemSettings(itemSection)
            Dim className As String = itemSection.GetAttribute(_ATTRIBUTE_CLASS_NAME).Value

            Dim showFile As Boolean = True 'authorization rights
            If _validClassNames IsNot Nothing Then
                showFile = False
                For Each validClassname As String In _validClassNames
                    If String.Compare(className, validClassname, True) = 0 Then
                        showFile = True
                        Exit For
                    End If
                Next
            End If

            Dim evaluationItemCreated As Boolean = False
            If showFile Then
                Dim creator As EvaluationItemCreator = _evaluationItemCreators.Item(className)
                If (creator IsNot Nothing) AndAlso (creator.Permissible) Then
                    Dim evaluationItem As EvaluationItemBase = creator.CreateInstance()
                    evaluationItem.Initialize(creator)

                    res = Bdata2.dStmCopyStream2File(evalRoot, _STORAGE_EVAL_ITEM & evalId & _STORAGE_BINARY, _
                        itemSettings.FileName, 0)
                    ' A missing binary stream is accepted, because only some items store one.
                    If (res <> Bdata.RES_SUCCESS) _
                        And (res <> Bdata.GLE_STREAM_NOT_EXIST) Then
                        Return res
                    End If
                    If Not itemSettings.HasBinaryData() Then
                        itemSettings.CloseFile()
                    End If
                    evaluationItem.Open(itemSettings)
                    _evaluationItems.Add(evaluationItem)
                    evaluationItemCreated = True
                End If
            End If
            ' Settings of skipped items are disposed here because no item took ownership of them.
            If Not evaluationItemCreated Then
                itemSettings.Dispose()
            End If
            evalId += 1
            RaiseEvent FileIOProgress(CInt(evalId / evalItemsCount * 100))
        Loop

        ' Streams were saved in update order, so display order is restored before the list is
        ' used.
        _evaluationItems.SortByDisplayOrder()

        ' Published mode is restored only when the saved environment variables carry the
        ' PublishedMode marker and the GxP package is installed here.
        If _environmentVariables.Contains(EnvironmentVariableKey.PublishedMode) _
            And _isGxPPackageInstalled Then
            _publishedMode = True
            _auditTrail = New AuditTrail()
            res = Bdata2.dStmGetSize(evalRoot, _STORAGE_AUDIT_TRAIL, iSize)
            ' A missing audit trail stream on a published file is recorded as a new entry instead
            ' of failing the open.
            If (res = Bdata.GLE_STREAM_NOT_EXIST) Then
                _auditTrail.AddAuditTrailEntry("The file has been modified outside the GxP environment. Previously logged changes have been lost.", "")
            ElseIf res = Bdata.RES_SUCCESS Then
                Dim auditTrail As String = Space(iSize + 1)
                res = Bdata2.dStmLoad(evalRoot, _STORAGE_AUDIT_TRAIL, auditTrail, auditTrail.Length, iSize)
                If res <> Bdata.RES_SUCCESS Then
                    Return res
                End If
                _auditTrail.OpenFromStream(auditTrail)
            Else
                Return res
            End If
        Else
            _publishedMode = False
        End If

        res = Bdata2.dStmGetSize(evalRoot, _STORAGE_INSTRUMENT_IDS, iSize)
        ' Without a saved instrument id stream, the ids are read again from the result data.
        If (res = Bdata.GLE_STREAM_NOT_EXIST) Then
            _instrumentIdHandler.Open(GetDataReader())
        ElseIf res = Bdata.RES_SUCCESS Then
            Dim instrumentIdBuffer As String = Space(iSize + 1)
            res = Bdata2.dStmLoad(evalRoot, _STORAGE_INSTRUMENT_IDS, instrumentIdBuffer, _
                            instrumentIdBuffer.Length, iSize)
            If res <> Bdata.RES_SUCCESS Then
                Return res
            End If
            _instrumentIdHandler.Open(instrumentIdBuffer)
        Else
            Return res
        End If

        res = Bdata2.dStmGetSize(evalRoot, _STORAGE_ANNOTATIONS, iSize)
        ' A missing annotation stream leaves the current local annotations as they are.
        If res <> Bdata.GLE_STREAM_NOT_EXIST Then
            If res = Bdata.RES_SUCCESS Then
                Dim annotationBuffer As String = Space(iSize + 1)
                res = Bdata2.dStmLoad(evalRoot, _STORAGE_ANNOTATIONS, annotationBuffer, annotationBuffer.Length, iSize)
                If res <> Bdata.RES_SUCCESS Then
                    Return res
                End If
                AnnotationHandler.LocalAnnotations.Clear()
                AnnotationHandler.LocalAnnotations.AddRange(AnnotationHandler.CreateAnnotationsList(New XmlSection(annotationBuffer)))
            Else
                Return res
            End If
        End If

        res = Bdata2.dStmGetSize(evalRoot, _STORAGE_IMMOBILIZED_LIGANDS, iSize)
        ' Without a saved ligand stream, the list is rebuilt from every result file 1..N, but only
        ' when the keyword table applies to all of them.
        If (res = Bdata.GLE_STREAM_NOT_EXIST) Then
            _immobilizedLigands.Clear()
            If KeywordTableAvailable Then
                Dim dataReader As DataReader = GetDataReader()
                For fileNumber As Integer = 1 To dataReader.NumberOfResultFiles
                    _immobilizedLigands.AddRange(ImmobilizedLigandsHandler.GetImmobilizedLigandsFromRun(dataReader, fileNumber))
                Next
            End If
        ElseIf res = Bdata.RES_SUCCESS Then
            Dim buffer As String = Space(iSize + 1)
            res = Bdata2.dStmLoad(evalRoot, _STORAGE_IMMOBILIZED_LIGANDS, buffer, buffer.Length, iSize)
            If res <> Bdata.RES_SUCCESS Then
                Return res
            End If
            _immobilizedLigands.Clear()
            _immobilizedLigands.AddRange(ImmobilizedLigandsHandler.CreateImmobilizedLigandList(New XmlSection(buffer)))
        Else
            Return res
        End If
        _isDirty = False

        ' This check runs after everything is loaded and throws inside the Try, so the Finally
        ' still closes the storage before the exception reaches the caller.
        If _isGxPPackageInstalled And Not _publishedMode _
           And CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.BiaUser) Then
            Throw New EvaluationManagementException(EvaluationManagementExceptionType.BiaUserHasInsufficientRights)
        End If
        Return Bdata.RES_SUCCESS
        Finally
            Bdata2.dStgClose(evalRoot)
        End Try
    End Function

    ''' <summary>
    ''' Accepts a method file whose Properties/Software element is absent or equals
    ''' Application.ProductName; any other value shows a message and returns False. A file that
    ''' cannot be loaded as XML throws to the caller.
    ''' </summary>
    Public Function CheckEvaluationMethodCompatibility(ByVal templateFileName As String) As Boolean
        Dim document As XmlDocument = New XmlDocument()
        document.XmlResolver = Nothing
        document.Load(templateFileName)
        Dim productNameTypeNode As XmlNode = document.SelectSingleNode(_NODE_EVALUATION_METHOD & "/" & _
           _NODE_PROPERTIES & "/" & _SOFTWARE_TAG)
        If productNameTypeNode Is Nothing OrElse _
           New XmlSection(productNameTypeNode).GetString() = Application.ProductName Then
            Return True
        Else
            Util.EvalMessageBox(_mainForm, _INCOMPATIBLE_EVALUATION_METHOD_FORMAT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the HTML preview stored in the method's properties, or "" when there is none. Load
    ''' errors are shown in a dialog and also close the open session.
    ''' </summary>
    Public Function GetPreviewTextHTML(ByVal mainForm As Form, ByVal templateFileName As String) As String
        Try
            Dim document As XmlDocument = New XmlDocument()
            document.XmlResolver = Nothing
            document.Load(templateFileName)
            Dim HtmlPreviewNode As XmlNode = document.SelectSingleNode(_NODE_EVALUATION_METHOD & "/" & _
             _NODE_PROPERTIES & "/" & _NODE_PREVIEW)

            If HtmlPreviewNode Is Nothing Then
                Return ""
            Else
                Return HtmlPreviewNode.InnerText
            End If

        Catch GetPreviewException As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, GetPreviewException)
            CloseFile()
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Open Method for to be applied 
    ''' </summary>
    ''' <param name="mainForm"></param>
    ''' <param name="templateFileName"></param>
    ''' <param name="defaultMethod"></param>
    ''' <remarks></remarks>
    Public Sub OpenMethod(ByVal mainForm As Form, ByVal templateFileName As String, ByVal defaultMethod As Boolean)
        ' Applies a method file chosen by the user. For a non-default method the user may cancel
        ' when there are unsaved changes, and existing items are removed before the file is
        ' loaded. Any exception is shown and closes the whole session.
        Try
            If Not defaultMethod Then
                If RemoveAllEvalItemsQuestion(True, _
                    HelpTopicToString(HelpTopic.ApplyMethodQueryDelete), True) = False Then
                    Return
                Else
                    RemoveEvaluation(False)
                End If
            End If

            Dim document As XmlDocument = New XmlDocument()
            document.XmlResolver = Nothing
            document.Load(templateFileName)

            OpenMethod(document, defaultMethod, Nothing, Nothing)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, ex)
            CloseFile()
        End Try
    End Sub

    ''' <summary>
    ''' Apply the selected Method for to the file or the Procedure
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="defaultMethod"></param>
    ''' <remarks></remarks>
    Private Function OpenMethod(ByVal document As XmlDocument, ByVal defaultMethod As Boolean, ByRef errorMessages As System.Collections.Specialized.StringCollection, ByRef errorCode As Integer) As Boolean

        ' Replaces all items with those described in the method document and returns True only
        ' when no item failed. In published mode every class is checked first, so a class that is
        ' not permissible stops the apply before any item exists. Failure messages are shown
        ' afterwards only for non-default methods; naming messages are always shown.
        Dim section As XmlSection
        Dim specSection As XmlSection

        Dim evaluationItemCreator As EvaluationItemCreator
        Dim evaluationItem As EvaluationItemBase = Nothing

        Dim className As String
        Dim suffix As Integer
        Dim name As String

        Dim message As String
        Dim tempname As String

        Dim methodFailed As Boolean
        Dim notPermittedReported As Boolean = False

        Dim methodMessages As New List(Of String)

        Dim packageError As Boolean

        message = ""
        tempname = ""

        ' Existing items are always removed here, so every path that applies a method starts from
        ' an empty list.
        RemoveEvaluation(False)
        errorMessages = New Specialized.StringCollection()
        ' The progress form lives in a field so OpenEvaluationItemFromPresets can update its label
        ' while items are created.
        _applyMethodProgressForm = New ApplyMethodProgressForm(_mainForm)

        Try
            _applyingEvaluationMethod = True
            _applyMethodProgressForm.Show()
            Application.DoEvents()

            Dim evaluationItemsNode As XmlNode = document.SelectSingleNode(_NODE_EVALUATION_METHOD & "/" & _
                _NODE_EVALUATION_ITEMS)
            section = New XmlSection(evaluationItemsNode)
            Dim progressMaxValue As Integer = section.GetChildNodes().Count
            Dim progressCurrentValue As Integer = 0

            packageError = True
            Dim evaluationItemNode As XmlNode

            ' This pre-check returns False with errorCode set before any item is created, so a
            ' published method is applied completely or not at all.
            If _publishedMode Then
                For Each evaluationItemNode In section.GetChildNodes()
                    specSection = New XmlSection(evaluationItemNode)
                    className = specSection.GetAttribute(_ATTRIBUTE_CLASS_NAME).Value
                    evaluationItemCreator = _evaluationItemCreators.Item(className)
                    If Not evaluationItemCreator.Permissible Then
                        errorCode = MISSING_ADDITIONAL_PACKAGE
                        Return False
                    End If
                Next
            End If
            For Each evaluationItemNode In section.GetChildNodes()
                methodFailed = False
                message = ""
                tempname = ""

                specSection = New XmlSection(evaluationItemNode)
                className = specSection.GetAttribute(_ATTRIBUTE_CLASS_NAME).Value
                evaluationItemCreator = _evaluationItemCreators.Item(className)

                evaluationItem = Nothing
                ' Non-permissible classes are skipped with one message for the first of them;
                ' later ones add nothing, so the user sees a single notice.
                If evaluationItemCreator.Permissible Then
                    evaluationItem = evaluationItemCreator.CreateInstance()
                    evaluationItem.Initialize(evaluationItemCreator)
                    Application.DoEvents()
                    evaluationItem.OpenFromMethod(specSection, defaultMethod, methodFailed, message, tempname)

                    Application.DoEvents()
                Else  'need to raise error meaning some specific package is missing.
                    methodFailed = True
                    If notPermittedReported Then
                        message = ""
                    Else
                        notPermittedReported = True
                        message = "The evaluation method includes " + evaluationItemCreator.DisplayItemName + " items that cannot be created in your current software version. These items will be ignored."
                    End If
                End If

                If methodFailed Then
                    If Not String.IsNullOrEmpty(message) Then
                        errorMessages.Add(message)
                    End If
                Else
                    ' Items that merge methods and whose creator disposes after merge are not
                    ' kept; they stay in evaluationItem and are disposed below.
                    If Not evaluationItem.MergeMethods OrElse Not evaluationItemCreator.DisposeAfterMerge Then
                        name = evaluationItem.Name
                        suffix = 1
                        tempname = name
                        ' The name gets a numeric suffix until it is unique and valid. For
                        ' example, if "Kinetics" and "Kinetics 2" exist, the new item becomes
                        ' "Kinetics 3".
                        While Not VerifyEvaluationItemName(evaluationItem, tempname, "", True)
                            suffix += 1
                            tempname = name & " " & suffix
                        End While
                        evaluationItem.Name = tempname
                        _evaluationItems.Add(evaluationItem)
                        evaluationItem = Nothing
                    End If
                End If

                ' tempname may also be set by OpenFromMethod as a message, so it is collected
                ' whether or not the item was renamed.
                If Not String.IsNullOrEmpty(tempname) Then
                    methodMessages.Add(tempname)
                End If

                If (evaluationItem IsNot Nothing) Then
                    evaluationItem.Dispose()
                    evaluationItem = Nothing
                End If
                ' Stays True only while no item has failed; one failed item makes the whole result
                ' False.
                packageError = packageError And Not methodFailed
                progressCurrentValue += 1

                ' Creators that merge methods may have changed the progress label, so it is reset
                ' before the next item.
                If evaluationItemCreator.MergeMethods Then
                    _applyMethodProgressForm.ResetProgressLabelText()
                End If
                RaiseEvent FileIOProgress(CInt(progressCurrentValue / progressMaxValue * 100))
            Next
            _evaluationItems.SortByDisplayOrder()

            RaiseEvent OnUpdateAllEvaluationItems()

        Finally
            ' The Finally clears the flag and disposes the progress form even when an item throws,
            ' so the show methods work again afterwards.
            _applyingEvaluationMethod = False
            If _applyMethodProgressForm IsNot Nothing Then
                _applyMethodProgressForm.Hide()
                _applyMethodProgressForm.Close()
                _applyMethodProgressForm.Dispose()
                _applyMethodProgressForm = Nothing
            End If
        End Try
        If Not packageError And Not defaultMethod Then
            If errorMessages.Count > 0 Then
                Dim resultBox As New TextBoxDialog()
                Dim str As String = ""

                For Each s As String In errorMessages
                    str = str & s & vbCrLf & vbCrLf
                Next
                ' Dropping the last two characters removes the final CRLF. For messages "A" and
                ' "B" the text "A␍␊␍␊B␍␊␍␊" becomes "A␍␊␍␊B␍␊".
                str = str.Substring(0, str.Length - 2)
                resultBox.DoModal(_mainForm, "Evaluation Method Failure", str)
            End If
        End If
        If methodMessages.Count > 0 Then
            Using resultBox As New TextBoxDialog()
                resultBox.DoModal(_mainForm, "Evaluation Method Messages", String.Join(vbCrLf & vbCrLf, methodMessages.ToArray) & vbCrLf)
            End Using
        End If
        Return packageError
    End Function

    ''' <summary>
    ''' Writes the current items as an evaluation method file. Items are grouped so that each group
    ''' yields one EvaluationItem child; the Properties header with the HTML preview is built from
    ''' the items actually saved. The file is written only when no exception occurred and after the
    ''' progress form is closed.
    ''' </summary>
    Public Sub SaveMethod(ByVal templateFileName As String)
        Dim applyMethodProgressForm As ApplyMethodProgressForm
        Dim sectioni As XmlSection
        Dim section As XmlSection
        Dim itemCounter As Integer
        Dim canceled As Boolean
        Dim itemCollection As EvaluationItemCollection
        Dim name As String
        Dim evaluationItem As EvaluationItemBase
        Dim item As EvaluationItemBase = Nothing
        Dim itemIndex As Integer
        Dim evaluationItems As EvaluationItemCollection
        Dim subItemIndices As Dictionary(Of String, Integer)
        Dim document As XmlDocument


        applyMethodProgressForm = New ApplyMethodProgressForm(_mainForm)

        Try
            applyMethodProgressForm.Text = "Saving evaluation method"
            applyMethodProgressForm.Show(_mainForm)

            Application.DoEvents()

            document = New XmlDocument()
            ' The declaration is inserted in front of the root at the end; the encoding named here
            ' is the one Save uses for the file.
            Dim declaration As XmlDeclaration = document.CreateXmlDeclaration("1.0", "iso8859-1", String.Empty)
            Dim methodNode As XmlElement = document.CreateElement(_NODE_EVALUATION_METHOD)

            itemCounter = 0

            sectioni = New XmlSection("<" & _NODE_EVALUATION_ITEMS & ">" & _
               "</" & _NODE_EVALUATION_ITEMS & ">")
            ' TriggerOpenItemSpecific runs on every item so items that were never opened can
            ' serialize their method settings.
            _evaluationItems.SortByUpdateOrder()
            Dim nameListItems As New List(Of String)
            Dim itemCollectionItems As New List(Of EvaluationItemCollection)
            For Each item In _evaluationItems
                item.TriggerOpenItemSpecific()
                ' Merging items share one group per class; any other item gets a key with its name
                ' and the running group count. For example, two merging items of one class form
                ' one group, and two non-merging items of another class form two.
                If item.MergeMethods Then
                    name = item.ClassName
                Else
                    name = item.ClassName & "@" & item.Name & "@" & nameListItems.Count.ToString
                End If
                If Not nameListItems.Contains(name) Then
                    itemCollection = New EvaluationItemCollection
                    nameListItems.Add(name)
                    itemCollectionItems.Add(itemCollection)
                Else
                    itemCollection = itemCollectionItems.Item(nameListItems.IndexOf(name))
                End If
                itemCollection.Add(item)
                Application.DoEvents()
            Next

            evaluationItems = New EvaluationItemCollection
            subItemIndices = New Dictionary(Of String, Integer)
            For Each itemCollection In itemCollectionItems
                itemCollection.SortByDisplayOrder()
                evaluationItem = itemCollection.FirstItem()

                section = New XmlSection("<" & _NODE_EVAL_ITEM & itemCounter & ">" & _
                                       "</" & _NODE_EVAL_ITEM & itemCounter & ">")
                section.AddAttribute(String.Empty, _ATTRIBUTE_CLASS_NAME, evaluationItem.ClassName)
                section.AddAttribute(String.Empty, _ATTRIBUTE_ASSEMBLY_NAME, evaluationItem.GetType().Assembly.FullName)

                canceled = False
                ' For merging groups, SaveMergedMethod chooses which item and sub-item supply the
                ' saved section and may ask the user to pick one.
                If evaluationItem.MergeMethods Then
                    item = Nothing
                    itemIndex = -1
                    ' The progress form is hidden while the merge dialog is up, so it cannot cover
                    ' the dialog, and shown again afterwards.
                    evaluationItem.SaveMergedMethod(Function(dialogForm As Form) As DialogResult
                                                        applyMethodProgressForm.Visible = False
                                                        Dim result As DialogResult = dialogForm.ShowDialog(_mainForm)
                                                        applyMethodProgressForm.Visible = True
                                                        Return result
                                                    End Function, section, itemCollection, item, itemIndex, canceled)
                Else
                    item = evaluationItem
                    itemIndex = 0
                    item.SaveToMethod(section, canceled)
                End If

                ' Cancelled groups add no section and no preview entry, and itemCounter advances
                ' only for saved groups, so element names stay contiguous.
                If Not canceled Then
                    sectioni.AddChildSection(section)
                    evaluationItems.Add(item)
                    ' Sub-item indices are keyed by item name, which CreateMethodPreview uses to
                    ' preview the chosen sub-item.
                    subItemIndices.Add(item.Name, itemIndex)
                    itemCounter += 1
                End If
                Application.DoEvents()
            Next
            _evaluationItems.SortByDisplayOrder()

            methodNode.AppendChild(CreateMethodPropertiesXMLNode(document, evaluationItems, subItemIndices))

            ' The items XML is parsed into this same document so its root element can be moved
            ' under methodNode without an import; methodNode then becomes the document's root
            ' element.
            document.LoadXml(sectioni.ToXml())
            methodNode.AppendChild(document.DocumentElement)

            document.AppendChild(methodNode)
            document.InsertBefore(declaration, methodNode)

        Catch saveException As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, saveException)
            Return
        Finally
            If applyMethodProgressForm IsNot Nothing Then
                applyMethodProgressForm.Close()
                applyMethodProgressForm.Dispose()
            End If
        End Try
        document.Save(templateFileName)

    End Sub

    ''' <summary>
    ''' Serializes every sub-item of every item in the group and compares each result with the
    ''' previous one. If all match, the last section is used with the first item and sub-item 0. On
    ''' the first difference the merge dialog lets the user pick the item and sub-item to save. A
    ''' cancel from SaveToMethod or from the dialog sets cancel and leaves section unchanged.
    ''' </summary>
    Friend Sub SaveMergedMethod(ByVal showDialogDelegate As Func(Of Form, DialogResult), _
                                ByRef section As XmlSection, ByVal itemList As EvaluationItemCollection, _
                                ByRef evaluationItem As EvaluationItemBase, ByRef subItemIndex As Integer, _
                                ByRef cancel As Boolean)
        Dim check As Boolean
        Dim userResponse As DialogResult
        Dim section2 As XmlSection = Nothing
        Dim section3 As XmlSection = Nothing

        evaluationItem = itemList.FirstItem()
        subItemIndex = 0
        For Each evaluationItemi As EvaluationItemBase In itemList

            For i As Integer = 0 To evaluationItemi.SubItemNames.Count - 1

                ' Each sub-item is written into a clone, so the caller's section stays untouched
                ' until the end.
                section3 = section.Clone()
                evaluationItemi.SaveToMethod(section3, i, check)

                If check Then
                    cancel = True
                    Return
                End If
                If section2 IsNot Nothing AndAlso _
                    Not section3.Equals(section2) Then

                    Using mergeForm As MergeMethodForm = _
                        New MergeMethodForm(itemList)
                        userResponse = showDialogDelegate.Invoke(mergeForm)
                        If userResponse = DialogResult.OK Then
                            section3 = section.Clone()
                            evaluationItem = mergeForm.SelectedItem()
                            subItemIndex = mergeForm.SelectedSubItemIndex()
                            evaluationItem.SaveToMethod(section3, subItemIndex, check)
                            Exit For
                        Else
                            cancel = True
                            Return
                        End If
                    End Using

                End If
                section2 = section3.Clone()
            Next
            ' After the dialog has answered, the outer loop stops too, because the chosen section
            ' is final.
            If userResponse <> DialogResult.None Then
                Exit For
            End If
        Next
        ' section receives the last serialized clone, which is either the common result or the one
        ' the user chose.
        section = section3
        cancel = False
    End Sub

    ''' <summary>
    ''' Builds the Properties header of a method file: type, publish flag, user, timestamp, product
    ''' name, version, extension and the HTML preview of the saved items.
    ''' </summary>
    Private Function CreateMethodPropertiesXMLNode(ByVal xmlDocument As XmlDocument, ByVal includedEvaluationItems As EvaluationItemCollection, _
        ByVal subItemIndexDictionary As Dictionary(Of String, Integer)) As XmlNode
        Dim currentNode As XmlElement = xmlDocument.CreateElement(_NODE_PROPERTIES)
        Dim headerNode As XmlElement

        headerNode = xmlDocument.CreateElement("TypeName")
        headerNode.InnerText = "Evaluation Method"
        currentNode.AppendChild(headerNode)

        headerNode = xmlDocument.CreateElement("AllowPublish")
        headerNode.InnerText = "True"
        currentNode.AppendChild(headerNode)

        headerNode = xmlDocument.CreateElement("User")
        headerNode.InnerText = Environment.UserName
        currentNode.AppendChild(headerNode)

        headerNode = xmlDocument.CreateElement("Timestamp")
        ' The timestamp uses the invariant culture, so method files read the same whatever the
        ' regional settings of the machine that saved them.
        headerNode.InnerText = DateTime.Now.ToString(Globalization.DateTimeFormatInfo.InvariantInfo)
        currentNode.AppendChild(headerNode)

        ' CheckEvaluationMethodCompatibility compares this element with Application.ProductName
        ' when the method is opened later.
        headerNode = xmlDocument.CreateElement(_SOFTWARE_TAG)
        headerNode.InnerText = Application.ProductName
        currentNode.AppendChild(headerNode)

        headerNode = xmlDocument.CreateElement("SoftwareVersion")
        headerNode.InnerText = _applicationVersion
        currentNode.AppendChild(headerNode)

        headerNode = xmlDocument.CreateElement("TemplateExtension")
        headerNode.InnerText = "evalmethod"
        currentNode.AppendChild(headerNode)

        headerNode = xmlDocument.CreateElement(_NODE_PREVIEW)
        headerNode.InnerText = CreateMethodPreview(includedEvaluationItems, subItemIndexDictionary)
        currentNode.AppendChild(headerNode)

        Return currentNode
    End Function

    ''' <summary>
    ''' Concatenates the HTML preview of each saved item in display order. A separator follows each
    ''' item that produced a preview except the last item in the collection; items that return False
    ''' add nothing.
    ''' </summary>
    Private Shared Function CreateMethodPreview(ByVal includedEvaluationItems As EvaluationItemCollection, _
        ByVal subItemIndexDictionary As Dictionary(Of String, Integer)) As String
        Dim htmlText As String = ""

        Dim evaluationItemPreviewText As String

        includedEvaluationItems.SortByDisplayOrder()
        Dim idx As Integer = 0

        For Each item As EvaluationItemBase In includedEvaluationItems
            idx += 1
            evaluationItemPreviewText = ""
            If item.SaveToMethodPreview(evaluationItemPreviewText, subItemIndexDictionary(item.Name)) Then
                htmlText = htmlText + evaluationItemPreviewText
                If idx < includedEvaluationItems.Count Then
                    htmlText = htmlText & EvalItemPreviewGenerator.EvalItemSeparator()
                End If
            End If
        Next
        Return htmlText
    End Function

    ''' <summary>
    ''' Lets the user edit custom report points. On OK the new settings are stored; if the editor
    ''' asked for items to be removed, the items are rebuilt from the published or default method.
    ''' All items then receive a ReportPoints update.
    ''' </summary>
    Public Sub CustomReportPoints()
        Dim customRptPointHdlr As New CustomReportPointsHandler()
        Dim customRptpnts As UI.CustomReportPoints
        Dim removeEvaluationItems As Boolean
        Try
            customRptpnts = _
                customRptPointHdlr.EditCustomReportPoints(GetDataReader(), _
                                                          GetCustomRptDataModifier(), _
                                                          _dataManager.CustomReportPoints)
            If customRptPointHdlr.ShowCustomReportPoints(_mainForm, removeEvaluationItems) Then
                _dataManager.CustomReportPoints = customRptpnts.GetSettings()

                ' Rebuilding reapplies the same method the file was opened with, which replaces
                ' any user-defined items.
                If removeEvaluationItems Then
                    RemoveEvaluation(False)
                    If _publishedMode And _isGxPPackageInstalled Then
                        Dim packageError As Integer
                        OpenPublishedMethod(packageError)
                    Else
                        OpenMethodForResultFile()
                    End If
                End If
                If _publishedMode Then
                    _auditTrail.AddAuditTrailEntry("Edited Custom Report Points", "")
                End If
                Update(UpdateType.ReportPoints)
            End If

        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
        End Try
    End Sub

    Private Sub PrintImmobilizedLigandTable(ByVal e As PrepareReportSectionEventArgs)
        ImmobilizedLigandsHandler.PrintImmobilizedLigandsTable(_immobilizedLigands, e)
    End Sub

    ''' <summary>
    ''' Returns the ligand molecular weight for a file and flow cell only when exactly one ligand
    ''' matches; zero or several matches return Nothing, and -1 is returned only when the list
    ''' itself is Nothing.
    ''' </summary>
    Public Function GetLigandMolecularWeight(ByVal fileNumber As Integer, ByVal flowCell As Integer) As Integer?
        If _immobilizedLigands Is Nothing Then
            Return -1
        End If

        Dim result = (From s In _immobilizedLigands _
                    Where s.FileNumber = fileNumber _
                        AndAlso s.FlowCell = flowCell _
                    Select s.MW).ToList()

        If result.Count = 1 Then
            Return result.First
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Edits the keyword table, but only when every result file comes from one of the three
    ''' supported processing units; otherwise an information box is shown. Accepting the edit
    ''' removes all items and reapplies the published or default method.
    ''' </summary>
    Public Sub KeywordTable(ByVal mainForm As Form)
        Dim editMsg As String
        Dim defaultDataReader As DataReader
        Dim defaultKeywordTableDataModifier As KeywordTableDataModifier
        Dim keywordTableAdmin As KeywordTableHandler = Nothing
        Dim processingUnit As String = ""

        defaultDataReader = GetDataReader()
        defaultKeywordTableDataModifier = GetKeywordTableDataModifier()

        For fnumber As Integer = 1 To defaultDataReader.NumberOfResultFiles
            processingUnit = defaultDataReader.GetEnvironmentVariableValue(fnumber, EnvironmentVariableKeys.ProcessingUnit)
            If (String.Compare(processingUnit, _PROCESSING_UNIT_S200, True) <> 0) _
                AndAlso (String.Compare(processingUnit, _PROCESSING_UNIT_T200, True) <> 0) _
                 AndAlso (String.Compare(processingUnit, _PROCESSING_UNIT_T100, True) <> 0) Then
                Util.EvalMessageBox("Keyword Table is not available.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
        Next
        editMsg = "Editing the keyword table will delete any user-defined evaluation items." & vbNewLine & _
           vbNewLine & _
           "Click OK if you want to do this. Otherwise click Cancel."

        Try
            If keywordTableAdmin Is Nothing Then
                keywordTableAdmin = New KeywordTableHandler()
            End If
            keywordTableAdmin.EditKeywordTable(editMsg, defaultDataReader, defaultKeywordTableDataModifier, _immobilizedLigands)
            If keywordTableAdmin.ShowKeywordTable(mainForm) = DialogResult.OK Then
                RemoveEvaluation(False)
                If _publishedMode Then
                    _auditTrail.AddAuditTrailEntry("Edited Keyword Table", "")
                    Dim packageError As Integer
                    OpenPublishedMethod(packageError)
                Else
                    OpenMethodForResultFile()
                End If
            End If

        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, eme)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the keyword table from the current data reader and modifier; a new KeywordTable is
    ''' built for each print.
    ''' </summary>
    Private Sub PrintKeywordTable(ByVal e As PrepareReportSectionEventArgs)
        Dim defaultDataReader As DataReader = GetDataReader()
        Dim defaultKeywordTableDataModifier As KeywordTableDataModifier = GetKeywordTableDataModifier()
        Dim keywordTableAdmin As New KeywordTable("", defaultDataReader, defaultKeywordTableDataModifier, _
                                 Me.PublishedMode, Nothing)
        keywordTableAdmin.Print(e)
    End Sub

    ''' <summary>
    ''' Resolves folder roots ending with a backslash. AppData is computed once per process and
    ''' cached in a Static variable, so a configuration change takes effect only after a restart.
    ''' </summary>
    Public Shared Function GetSpecialFolder(ByVal folder As SpecialFolder) As String
        Select Case folder
            Case SpecialFolder.AppData
                Static appDataFolder As String = Nothing

                If appDataFolder Is Nothing Then
                    Dim usePrivateAppData As XmlSection = DirectCast(ConfigurationManager.Instance.GetSection("UsePrivateAppData"), XmlSection)

                    ' With UsePrivateAppData set to True the folder lies under the user's
                    ' application data and is created if missing; otherwise it is the AppData
                    ' folder beside the executable.
                    If (usePrivateAppData IsNot Nothing) AndAlso (usePrivateAppData.GetBoolean()) Then

                        appDataFolder = Path.Combine(Environment.GetFolderPath( _
                            Environment.SpecialFolder.ApplicationData), "Solrato\S200\Evaluation")

                        Directory.CreateDirectory(appDataFolder)
                        appDataFolder += "\"
                    Else
                        appDataFolder = Application.StartupPath + "\AppData\"
                    End If
                End If
                Return appDataFolder
            Case SpecialFolder.System
                Return Application.StartupPath + "\System\"
            Case SpecialFolder.Current
                Return Application.StartupPath + "\"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Creates a new item of the given class through its editor and shows it. For single-instance
    ''' classes an existing item of that type is edited instead and returned. A cancelled creation
    ''' returns Nothing; an invalid name throws and is shown as an exception dialog. The new item is
    ''' inserted in display order, audited in published mode, and marks the session dirty.
    ''' </summary>
    Public Function CreateEvaluationItem(ByVal parent As MdiParentBaseForm, ByVal className As String) As EvaluationItemBase
        Dim evaluationItemCreator As EvaluationItemCreator
        Try
            evaluationItemCreator = _evaluationItemCreators.Item(className)

            Dim evaluationItem As EvaluationItemBase

            If Not evaluationItemCreator.AllowMultipleInstances Then
                For Each evalItem As EvaluationItemBase In _evaluationItems
                    ' Classes are matched by the runtime type name of existing items, so className
                    ' must equal the item class's type name.
                    If evalItem.GetType.Name = className Then
                        If Not evalItem.OnEdit(parent) Then
                            Return Nothing
                        Else
                            Return evalItem
                        End If
                    End If
                Next
            End If

            Dim textIndicator As StatusIndicatorItem
            Dim progressIndicator As StatusIndicatorItem
            textIndicator = _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
            progressIndicator = _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)

            Dim canceled As Boolean

            RaiseEvent DisableMainGUI()

            textIndicator.Text = _STATUS_CREATING_TEXT
            progressIndicator.Progress = 10
            Application.DoEvents()

            evaluationItem = evaluationItemCreator.CreateInstance()
            progressIndicator.Progress = 30
            Application.DoEvents()

            evaluationItem.Initialize(evaluationItemCreator)
            progressIndicator.Progress = 50
            Application.DoEvents()

            ' Text and progress are cleared while OnCreate shows its own UI, then set again for
            ' the remaining steps.
            textIndicator.Text = ""
            progressIndicator.Progress = 0
            Application.DoEvents()
            evaluationItem.OnCreate(parent, canceled)

            textIndicator.Text = _STATUS_CREATING_TEXT
            progressIndicator.Progress = 70
            Application.DoEvents()
            If canceled Then
                evaluationItem.Dispose()
                Return Nothing
            End If
            ' Marking the view as created makes SyncTheSectionPropertyOfTheItemWithTheView and
            ' Update treat the item as live.
            evaluationItem.IsViewCreated = True
            ShowResults(parent, evaluationItem)
            progressIndicator.Progress = 90
            Application.DoEvents()

            ' The name check runs after the window is shown; a failure throws into the Catch,
            ' which shows the dialog and returns Nothing.
            If Not VerifyEvaluationItemName(evaluationItem, evaluationItem.Name, "", True) Then
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
            End If

            _evaluationItems.Add(evaluationItem)
            _evaluationItems.SortByDisplayOrder()
            If _publishedMode Then
                _auditTrail.AddAuditTrailEntry("Created " + evaluationItem.Name, "")
            End If
            _isDirty = True

            RaiseEvent OnNewEvaluationItem(evaluationItem.Name)

            Return evaluationItem

        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(parent, eme)
            Return Nothing
        Finally
            ' Indicators are removed and EnableMainGUI raised on every exit path, including the
            ' single-instance and cancel returns.
            If _statusIndicators IsNot Nothing Then
                _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
                _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
                RaiseEvent EnableMainGUI()
            End If
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Shows the item's results, reapplies the maximized state of the newest child window, then
    ''' closes every child beyond the newest nine. For example, with 11 windows open, the 2 oldest
    ''' are closed.
    ''' </summary>
    Private Shared Sub ShowResults(ByVal parent As MdiParentBaseForm, ByVal item As EvaluationItemBase)
        item.OnShowResults(parent)
        MaximizationWorkaround(parent, parent.ItemFormsNewestFirst.FirstOrDefault)
        For Each chForm As MDIChildBaseForm In parent.ItemFormsNewestFirst.Skip(_MAX_NUMBER_OF_WINDOWS)
            chForm.Close()
        Next

    End Sub

    ''' <summary>
    ''' Creates an item from preset settings, much like CreateEvaluationItem but with no dialog.
    ''' When fromEvalMethod is True the item is neither shown nor announced, because the method run
    ''' raises one refresh at its end.
    ''' </summary>
    Public Function OpenEvaluationItemFromPresets(ByVal className As String, ByVal section As XmlSection, ByVal progressLabelText As String, ByVal arguments() As Object, ByRef cancel As Boolean, ByRef message As String, ByVal fromEvalMethod As Boolean) As EvaluationItemBase

        Dim evaluationItemCreator As EvaluationItemCreator
        Dim parent As MdiParentBaseForm = _mainForm

        Try
            ' The progress label is only touched while a method is being applied, because the
            ' progress form exists only then.
            If _applyingEvaluationMethod AndAlso Not String.IsNullOrEmpty(progressLabelText) Then
                _applyMethodProgressForm.ProgressLabelText = progressLabelText
            End If

            evaluationItemCreator = _evaluationItemCreators.Item(className)
            If Not evaluationItemCreator.AllowMultipleInstances Then
                For Each evalItem As EvaluationItemBase In _evaluationItems
                    If evalItem.GetType.Name = className Then
                        If evalItem.OnEdit(parent) Then
                            Return evalItem
                        Else
                            Return Nothing
                        End If
                    End If
                Next
            End If

            Dim item As EvaluationItemBase = evaluationItemCreator.CreateInstance()
            item.Initialize(evaluationItemCreator)
            item.OpenFromPresets(section, arguments, cancel, message)

            If cancel Then
                item.Dispose()
                Return Nothing
            End If

            If Not VerifyEvaluationItemName(item, item.Name, "", True) Then
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
            End If

            _evaluationItems.Add(item)
            _evaluationItems.SortByDisplayOrder()
            If _publishedMode Then
                _auditTrail.AddAuditTrailEntry("Created " + item.Name, "")
            End If
            _isDirty = True
            If Not fromEvalMethod Then
                ShowResults(parent, item)
                RaiseEvent OnNewEvaluationItem(item.Name)
            End If

            Return item

        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(parent, eme)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Opens the item's editor and, when accepted, revalidates the possibly changed name and
    ''' re-sorts the list. Listeners receive both the old and the new name; a cancelled edit returns
    ''' False without marking the session dirty.
    ''' </summary>
    Public Function EditEvaluationItem(ByVal parent As MdiParentBaseForm, ByVal evaluationItemName As String) As Boolean

        Dim evaluationItem As EvaluationItemBase
        Dim actionEdit As String

        actionEdit = "Edit"
        Try
            Dim textIndicator As StatusIndicatorItem = _
                _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
            Dim progressIndicator As StatusIndicatorItem = _
                _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)

            textIndicator.Text = _STATUS_EDITING_TEXT
            progressIndicator.Progress = 10
            Application.DoEvents()

            evaluationItem = _evaluationItems.Item(evaluationItemName)
            progressIndicator.Progress = 20

            ' Items with deferred views are opened first so the editor works on loaded data.
            If evaluationItem.DeferredViewCreation Then
                evaluationItem.TriggerOpenItemSpecific()
            End If

            textIndicator.Text = ""
            progressIndicator.Progress = 0

            If Not evaluationItem.OnEdit(parent) Then
                Return False
            End If

            textIndicator.Text = _STATUS_EDITING_TEXT
            progressIndicator.Progress = 90

            If Not VerifyEvaluationItemName(evaluationItem, evaluationItem.Name, "", True) Then
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
            End If

            _evaluationItems.SortByDisplayOrder()

            If _publishedMode Then
                ' The audit entry uses the name the item had before the edit.
                _auditTrail.AddAuditTrailEntry(actionEdit + " " + evaluationItemName, "")
            End If
            _isDirty = True

            RaiseEvent OnEditEvaluationItem(evaluationItemName, evaluationItem.Name)

            Return True

        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(parent, eme)
            Return False
        Finally
            If _statusIndicators IsNot Nothing Then
                _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
                _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
                RaiseEvent EnableMainGUI()
            End If
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Deletes one item unless a published method created it or OnRemove vetoes it. On success the
    ''' item is closed, disposed and removed by name, the session becomes dirty, and listeners are
    ''' told.
    ''' </summary>
    Public Function DeleteEvaluationItem(ByVal parent As Form, ByVal evaluationItemName As String, ByVal silent As Boolean) As Boolean

        Try
            Dim evaluationItem As EvaluationItemBase = _evaluationItems.Item(evaluationItemName)

            If evaluationItem.CreatedByPublishedMethod Then
                Util.EvalMessageBox("This " + evaluationItem.ClassDisplayName + " is created by a Published Method and cannot be deleted.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            If Not evaluationItem.OnRemove(False) Then
                Return False
            End If

            evaluationItem.Close()
            evaluationItem.Dispose()

            _evaluationItems.Remove(evaluationItemName)

            If _publishedMode Then
                _auditTrail.AddAuditTrailEntry("Deleted " + evaluationItemName, "")
            End If
            _isDirty = True

            RaiseEvent OnRemoveEvaluationItem(evaluationItemName)
            Return True

        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(parent, eme)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Change the name of the evaluation item name and automatically updates views corresponding to the evluation item
    ''' </summary>
    ''' <param name="oldName"></param>
    ''' <param name="newName"></param>
    ''' <remarks></remarks>
    Public Sub ChangeEvaluationItemName(ByVal oldName As String, ByVal newName As String, Optional ByVal silent As Boolean = True)
        ' Renames the first item whose name matches oldName exactly, case-sensitive. Items locked
        ' by a published or default method, and invalid new names, produce an
        ' InvalidEvaluationItemName exception, after a message box for the locked cases.
        For Each item As EvaluationItemBase In _evaluationItems
            If item.Name.Equals(oldName) Then
                If item.CreatedByPublishedMethod Then
                    Util.EvalMessageBox("This " + item.ClassDisplayName + " is created by a Published Method and cannot be renamed.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
                End If

                If item.LockedFromDefaultMethod And item.CreatedByDefaultMethod Then
                    Util.EvalMessageBox("This " + item.ClassDisplayName + " is created by a Default Method and cannot be renamed.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
                End If

                If Not VerifyEvaluationItemName(item, newName, "", silent) Then
                    Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
                End If
                ' Deferred items are opened before the rename so updateName can refresh their
                ' view.
                If item.DeferredViewCreation AndAlso Not item.IsViewCreated Then
                    item.TriggerOpenItemSpecific()
                End If
                item.Name = newName
                item.updateName()
                Exit For
            End If
        Next

        If _publishedMode Then
            _auditTrail.AddAuditTrailEntry("Renamed " + oldName + " to " + newName, "")
        End If
        _isDirty = True
    End Sub

    ''' <summary>
    ''' Lets an item delete itself by name through the same checks as DeleteEvaluationItem.
    ''' </summary>
    Public Sub RemoveMe(ByVal parent As Form, ByVal evalItem As EvaluationItemBase)
        Dim evalItemName As String = evalItem.Name
        DeleteEvaluationItem(parent, evalItemName, True)
    End Sub

    ''' <summary>
    ''' A creator that can always create wins first. Otherwise a single-instance class that already
    ''' exists blocks creation, and the remaining cases ask a temporary instance, disposed by Using,
    ''' whether the current data allows the item.
    ''' </summary>
    Public Function CanEvaluationItemBeCreated(ByVal className As String) As Boolean
        Dim evaluationItemCreator As EvaluationItemCreator = _evaluationItemCreators.Item(className)

        If evaluationItemCreator.CanAlwaysBeCreated Then
            Return True
        End If
        If Not evaluationItemCreator.AllowMultipleInstances Then
            For Each evaluationItem As EvaluationItemBase In _evaluationItems
                If evaluationItem.GetType.Name = className Then
                    Return False
                End If
            Next
        End If

        Using evaluationItem As EvaluationItemBase = evaluationItemCreator.CreateInstance()
            Return evaluationItem.CanBeCreated(GetDataReader())
        End Using
    End Function

    ''' <summary>
    ''' Proposes a save file name and whether the Save As dialog must be shown. A result file
    ''' "run.blr" becomes "run.bme" with the dialog forced. With the GxP package, evaluation files
    ''' get a version suffix and the dialog is forced; without it, the current name is reused
    ''' directly.
    ''' </summary>
    Public Function CreateDefaultFileName(ByRef forceSaveAsDialog As Boolean) As String

        Dim fileName As String
        Dim dataReader As DataReader

        If Not _file.IsEvaluationFile Then
            dataReader = GetDataReader()
            fileName = dataReader.ResultFileName(1)
            ' ".blr" and ".bme" both have four characters, so the subtraction removes exactly the
            ' old extension.
            If (fileName.ToUpper.EndsWith(".blr".ToUpper())) Then
                fileName = fileName.Substring(0, fileName.Length - ".bme".Length) + ".bme"
            Else
                fileName = fileName + ".bme"
            End If
            forceSaveAsDialog = True
        Else
            If _isGxPPackageInstalled Then
                forceSaveAsDialog = True
                If _file.EvaluationFileName.ToUpper.EndsWith(".bme".ToUpper) Then
                    fileName = _file.EvaluationFileName.Substring(0, _file.EvaluationFileName.Length - 4)
                Else
                    fileName = _file.EvaluationFileName
                End If
                If _publishedMode Then
                    ' Published files take the audit trail's version. For example, "assay_V3.bme"
                    ' becomes "assay_V5.bme" when CurrentVersion is 5.
                    fileName = Regex.Replace(fileName, "_V\d+\z", "", RegexOptions.IgnoreCase)
                    fileName = fileName + "_V" + CStr(_auditTrail.CurrentVersion)
                    fileName = fileName + ".bme"
                Else
                    Dim version As String = ""
                    ' Otherwise the trailing version is incremented: "assay_V3.bme" gives
                    ' "assay_V4.bme". A name without a suffix makes CInt("") throw, and the Catch
                    ' gives "assay_V2.bme".
                    Dim re As New Regex("_V(?<version>\d+)\z", RegexOptions.IgnoreCase)
                    version = re.Match(fileName).Groups("version").Value

                    Try
                        Dim versionnumber As Integer = CInt(version)
                        fileName = re.Replace(fileName, "")
                        fileName = fileName + "_V" + (versionnumber + 1).ToString()
                    Catch
                        fileName = fileName + "_V2"
                    End Try
                    fileName = fileName + ".bme"
                End If
            Else
                fileName = _file.EvaluationFileName
                forceSaveAsDialog = False
            End If
        End If

        Return fileName
    End Function

    ''' <summary>
    ''' Directory of the open evaluation file, or the folder of the first result file when only
    ''' result data is open.
    ''' </summary>
    Public Function GetDefaultFilePath() As String

        Dim filePath As String
        Dim dataReader As DataReader

        If Not _file.IsEvaluationFile Then
            dataReader = GetDataReader()
            filePath = dataReader.ResultFilePath(1)
        Else
            filePath = Path.GetDirectoryName(_file.EvaluationFileName)
        End If

        Return filePath

    End Function

    ''' <summary>
    ''' Fills environment variables describing this installation: application, version, user,
    ''' machine, OS, installed packages and software updates. Module and update entries are indexed
    ''' from 1. For example, with only the GxP package, ModuleCnt is "1" and ModuleInx 1 is "GxP
    ''' Package".
    ''' </summary>
    Private Sub UpdateEnvironmentVariables()
        _environmentVariables.UpdateValue(EnvironmentVariableKey.Application, _applicationName)
        _environmentVariables.UpdateValue(EnvironmentVariableKey.Version, _applicationVersion)
        _environmentVariables.UpdateValue(EnvironmentVariableKey.UserName, Environment.UserName)
        _environmentVariables.UpdateValue(EnvironmentVariableKey.SystemControllerId, Environment.MachineName)
        _environmentVariables.UpdateValue(EnvironmentVariableKey.OSType, Environment.OSVersion.Platform.ToString)
        _environmentVariables.UpdateValue(EnvironmentVariableKey.OSVersion, Environment.OSVersion.Version.ToString)
        If _isGxPPackageInstalled AndAlso _isImmunogenicityPackageInstalled Then
            _environmentVariables.UpdateValue(EnvironmentVariableKey.ModuleCnt, "2")
            _environmentVariables.UpdateValue(EnvironmentVariableKey.ModuleInx, 1, "GxP Package")
            _environmentVariables.UpdateValue(EnvironmentVariableKey.ModuleInx, 2, "Immunogenicity Package")
        ElseIf _isGxPPackageInstalled Or _isImmunogenicityPackageInstalled Then
            _environmentVariables.UpdateValue(EnvironmentVariableKey.ModuleCnt, "1")
            If _isGxPPackageInstalled Then
                _environmentVariables.UpdateValue(EnvironmentVariableKey.ModuleInx, 1, "GxP Package")
            Else
                _environmentVariables.UpdateValue(EnvironmentVariableKey.ModuleInx, 1, "Immunogenicity Package")
            End If
        End If

        Dim updates As String() = SoftwareUpdates.Updates
        If updates IsNot Nothing Then
            _environmentVariables.UpdateValue(EnvironmentVariableKey.UpdateCnt, updates.Length.ToString)
            For i As Integer = 1 To updates.Length
                _environmentVariables.UpdateValue(EnvironmentVariableKey.UpdateInx, i, updates(i - 1))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Exports to one XML file: the audit trail (published mode only), file properties, then every
    ''' item that opts in, with deferred items opened first. IO and access errors show their
    ''' message; other exceptions use the exception dialog. The cursor is restored on every path.
    ''' </summary>
    Public Sub ExportToXML(ByVal fileName As String)
        Dim savedCursor As Cursor = _mainForm.Cursor
        _mainForm.Cursor = Cursors.WaitCursor
        Try
            Dim documentSection As XmlSection = New XmlSection("<EvaluationFile></EvaluationFile>")

            documentSection.XmlDeclaration.Encoding = System.Text.Encoding.UTF8.HeaderName()
            If _publishedMode Then
                documentSection.AddChildSection(_auditTrail.ExportToXML())
            End If

            documentSection.AddChildSection(ExportResultFilePropertiesToXml())
            For Each item As EvaluationItemBase In _evaluationItems
                If item.IncludeInExportToXML() Then
                    item.TriggerOpenItemSpecific()
                    documentSection.AddChildSection(item.ExportToXML())
                End If
            Next

            Dim document As XmlDocument = New XmlDocument()
            ' The section text is parsed into an XmlDocument and saved through it.
            document.LoadXml(documentSection.ToXml(True))
            document.Save(fileName)

        Catch ioe As System.IO.IOException
            Util.EvalMessageBox(ioe.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch uae As UnauthorizedAccessException
            Util.EvalMessageBox(uae.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
        Finally
            _mainForm.Cursor = savedCursor
        End Try
    End Sub

    ''' <summary>
    ''' Builds a workbook with the audit trail sheet (published mode only), a file properties sheet,
    ''' and one sheet per exported item. If any item stops the export, nothing is saved. An item
    ''' whose data is too large but may continue gets only a short note in its sheet.
    ''' </summary>
    Public Sub ExportToExcel(ByVal fileName As String)
        Dim savedCursor As Cursor = _mainForm.Cursor
        _mainForm.Cursor = Cursors.WaitCursor

        Try
            Dim excelApplication As New ExcelWorkBook()
            Dim worksheet As ExcelWorkSheet
            ' Sheet names are item names with '/' and ':' replaced by spaces; for example "Run
            ' 1/2" becomes "Run 1 2".
            Dim invalidCharacters() As Char = New Char() {"/"c, ":"c}
            If _publishedMode Then
                worksheet = excelApplication.CreateWorkSheet(_AUDIT_TRAIL_REPORT_SECTION_DISPLAY)
                _auditTrail.ExportToExcel(worksheet)
            End If

            worksheet = excelApplication.CreateWorkSheet(_FILE_PROPERTIES_REPORT_SECTION_DISPLAY)
            ExportResultFilePropertiesToExcel(worksheet)
            Dim exportOkToContinue As Boolean = True

            For Each item As EvaluationItemBase In _evaluationItems
                If item.IncludeInExportToExcel Then
                    Dim workSheetName As String = item.Name
                    Dim excelDataValidation As ExcelExportValidationResult

                    For Each invalidChar As Char In invalidCharacters
                        workSheetName = workSheetName.Replace(invalidChar, " ")
                    Next

                    worksheet = excelApplication.CreateWorkSheet(workSheetName)
                    item.TriggerOpenItemSpecific()

                    excelDataValidation = item.ValidateExcelExportDataLimit()
                    If Not excelDataValidation.IsContinueExport Then
                        exportOkToContinue = False
                        Exit For
                    Else
                        If Not excelDataValidation.IsDataSmallEnoughToExportInExcel AndAlso excelDataValidation.IsContinueExport Then
                            worksheet.InsertTextRow("Evaluation:", item.ClassDisplayName)
                            worksheet.InsertTextRow("Name:", item.Name)
                            worksheet.GotoNextRow()
                            worksheet.InsertText("The Report Point Table is not exported since it contains too many rows.")

                        ElseIf excelDataValidation.IsDataSmallEnoughToExportInExcel Then
                            item.ExportToExcel(worksheet)

                        End If
                    End If
                End If
            Next

            If exportOkToContinue Then
                excelApplication.Save(fileName)
            End If

        Catch ioe As System.IO.IOException
            Util.EvalMessageBox(ioe.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch uae As UnauthorizedAccessException
            Util.EvalMessageBox(uae.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
        Finally
            _mainForm.Cursor = savedCursor
        End Try
    End Sub

    ''' <summary>
    ''' Deferred items that have no view yet take the path that shows progress while they load;
    ''' others are shown directly.
    ''' </summary>
    Public Sub ShowEvaluationItem(ByVal MdiParent As MdiParentBaseForm, ByVal evaluationItemName As String)
        Dim evaluationItem As EvaluationItemBase = _evaluationItems.Item(evaluationItemName)
        If evaluationItem.DeferredViewCreation _
               AndAlso Not evaluationItem.IsViewCreated Then
            ShowEvaluationItemDeferred(MdiParent, evaluationItem)
        Else
            ShowEvaluationItemNotDeferred(MdiParent, evaluationItem)
        End If
    End Sub

    Private Sub ShowEvaluationItemDeferred(ByVal MdiParent As MdiParentBaseForm, ByVal evaluationItem As EvaluationItemBase)
        Dim textIndicator As StatusIndicatorItem = _
                _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
        Dim progressIndicator As StatusIndicatorItem = _
             _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)
        RaiseEvent DisableMainGUI()
        Application.DoEvents()

        Try
            ' Nothing is shown while a method is being applied, although the indicators and GUI
            ' events still run.
            If Not _applyingEvaluationMethod Then
                textIndicator.Text = "Showing " & evaluationItem.Name
                progressIndicator.Progress = 10
                Application.DoEvents()

                If evaluationItem.DeferredViewCreation Then
                    evaluationItem.TriggerOpenItemSpecific()
                    progressIndicator.Progress = 50
                    Application.DoEvents()
                End If

                ShowResults(MdiParent, evaluationItem)
                progressIndicator.Progress = 90
                Application.DoEvents()
            End If
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
        Finally
            _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
            _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
            RaiseEvent EnableMainGUI()
        End Try
    End Sub

    Private Sub ShowEvaluationItemNotDeferred(ByVal MdiParent As MdiParentBaseForm, ByVal evaluationItem As EvaluationItemBase)
        Try
            If Not _applyingEvaluationMethod Then
                ShowResults(MdiParent, evaluationItem)
            End If
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
        End Try
    End Sub

    ''' <summary>
    ''' For a maximized child, toggles to Normal and back to Maximized inside suspended parent
    ''' layout to reapply the maximized state. Null forms and non-maximized forms are left alone.
    ''' </summary>
    Public Shared Sub MaximizationWorkaround(ByVal parent As Form, ByVal form As Form)
        If (parent Is Nothing) OrElse (form Is Nothing) OrElse (form.WindowState <> FormWindowState.Maximized) Then
            Return
        End If

        parent.SuspendLayout()
        Try
            form.WindowState = FormWindowState.Normal
            form.WindowState = FormWindowState.Maximized
        Finally
            parent.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' These helpers forward to the current data manager and need an open file, because
    ''' _dataManager is Nothing otherwise.
    ''' </summary>
    Friend Function GetDataReader() As DataReader
        Return _dataManager.GetDataReader()
    End Function

    Friend Function GetCustomRptDataModifier() As CustomRptDataModifier
        Return _dataManager.GetCustomRptDataModifier()
    End Function

    Friend Function GetKeywordTableDataModifier() As KeywordTableDataModifier
        Return _dataManager.GetKeywordTableDataModifier()
    End Function
    Friend Function GetDataModifier() As DataModifier
        Return _dataManager.GetDataModifier()
    End Function

    ''' <summary>
    ''' Overload with an entry name; it forwards to the three-argument check.
    ''' </summary>
    Public Function VerifyEvaluationItemName(ByVal evaluationItem As EvaluationItemBase, ByVal name As String, _
                                        ByVal entryName As String, Optional ByVal silent As Boolean = False) As Boolean
        Return VerifyEvaluationItemName(evaluationItem, name, silent)
    End Function

    ''' <summary>
    ''' Validates a name for the given item. It must not be blank after trimming, must be at most 30
    ''' trimmed characters, must not belong to another item, and must contain none of '!', '@', ';',
    ''' tab, LF or CR. When silent is False a message explains the first rule broken. Passing the
    ''' item itself lets it keep its own name.
    ''' </summary>
    Public Function VerifyEvaluationItemName(ByVal evaluationItem As EvaluationItemBase, ByVal name As String, ByVal silent As Boolean) As Boolean

        Dim invalidchars As String = "!@;" & vbTab & vbLf & vbCr

        If name.Trim().Length = 0 Then
            If Not silent Then
                Util.EvalMessageBox("Name can not be empty.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return False
        ElseIf name.Trim().Length > EVALUATION_NAME_MAX_LENGTH Then
            If Not silent Then
                Util.EvalMessageBox("Name too long. Enter a name using 1-" & EVALUATION_NAME_MAX_LENGTH & " characters.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return False
        Else
            ' The item passed in is excluded, so renaming an item to its current name is allowed.
            Dim evalItemAlreadyWithSameName As EvaluationItemBase = Me._evaluationItems.Item(name)
            If (evalItemAlreadyWithSameName IsNot Nothing) AndAlso (evalItemAlreadyWithSameName IsNot evaluationItem) Then
                If Not silent Then
                    Util.EvalMessageBox("Name already in use. Enter a unique name.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Return False
            End If
        End If

        If (name.IndexOfAny(invalidchars.ToCharArray()) >= 0) Then
            If Not silent Then
                Util.DisplayInvalidCharactersErrorMessage("Name", invalidchars)
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns baseName, or baseName followed by the first free number from 2 upward; for example
    ''' "Affinity", then "Affinity 2", "Affinity 3" as names get taken.
    ''' </summary>
    Public Function DefaultItemName(ByVal item As EvaluationItemBase, ByVal baseName As String) As String
        Dim itemNumber As Integer = 1
        Dim itemName As String

        Do
            itemName = baseName
            If itemNumber > 1 Then
                itemName = itemName & " " & itemNumber

            End If
            If VerifyEvaluationItemName(item, itemName, "", True) Then
                Exit Do
            End If
            itemNumber += 1
        Loop
        Return itemName
    End Function

    ''' <summary>
    ''' Needs an audit trail, which is created only when published mode was set up for the session.
    ''' </summary>
    Public Sub ShowAuditTrail(ByVal mainForm As System.Windows.Forms.Form)
        _auditTrail.ShowAuditTrail(mainForm)
    End Sub

    Friend Sub DisableMainUI()
        RaiseEvent DisableMainGUI()
    End Sub

    Friend Sub EnableMainUI()
        RaiseEvent EnableMainGUI()
    End Sub

    ''' <summary>
    ''' Writes the report point table as text to fileName. The file is created first so access
    ''' errors are reported before any data is read, and it is overwritten even when the table is
    ''' empty. A table too large to build in memory gives a message instead of a crash.
    ''' </summary>
    Public Sub ExportReportTable(ByVal fileName As String)

        Dim reportTable As String = String.Empty
        Dim outFile As StreamWriter
        Dim message As String = "The Report Point Table is too large, hence it cannot be exported." _
            & vbCrLf _
            & "Select Table columns and filters to export relevant data only in excel."

        Try
            outFile = New StreamWriter(fileName, False)
        Catch ioe As System.IO.IOException
            Util.EvalMessageBox(ioe.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        Catch uae As UnauthorizedAccessException
            Util.EvalMessageBox(uae.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
            Return
        End Try

        Try
            reportTable = GetDataReader.GetReportPointTable(Globalization.NumberFormatInfo.CurrentInfo)

            If reportTable IsNot Nothing AndAlso _
                reportTable <> String.Empty Then

                outFile.Write(reportTable)
            End If
        Catch oom As OutOfMemoryException
            ' OutOfMemoryException while building the table is shown as a message suggesting to
            ' narrow the export; the Finally still closes the writer.
            If Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                Return
            End If
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
        Finally
            ' The writer is closed on every path that got past its creation.
            outFile.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True without asking when dirty-flag checking is on and nothing has changed;
    ''' otherwise it shows a 420×150 confirmation naming either applying a method or appending a
    ''' file, and returns True only for OK.
    ''' </summary>
    Private Function RemoveAllEvalItemsQuestion(ByVal concsiderDirtyFlag As Boolean, _
       ByVal helpTopic As String, _
       Optional ByVal applyMethod As Boolean = False) As Boolean
        Dim shortmsg As String
        Dim dialog As New MessageBoxDialog()

        If Not _isDirty And concsiderDirtyFlag Then
            Return True
        Else
            If applyMethod Then
                shortmsg = "Applying an evaluation method"
            Else
                shortmsg = "Appending a file"
            End If
            shortmsg = shortmsg & " will delete any user-defined evaluation items." & vbNewLine & _
            vbNewLine & _
            "Click OK if you want to do this. Otherwise click Cancel."
            Return dialog.DoModal(_mainForm, "Solrato S200 Evaluation", helpTopic, _
               shortmsg, 420, 150) = DialogResult.OK
        End If
    End Function

    ''' <summary>
    ''' Removes every item with a forced OnRemove, then closes and disposes it. When removeRpts is
    ''' True all custom report points are also deleted through a fresh editor.
    ''' </summary>
    Private Sub RemoveEvaluation(ByVal removeRpts As Boolean)
        Dim customRptPointHdlr As New CustomReportPointsHandler()
        Dim customRptpnts As UI.CustomReportPoints

        For Each evalItem As EvaluationItemBase In _evaluationItems
            evalItem.OnRemove(True)
            evalItem.Close()
            evalItem.Dispose()
        Next
        _evaluationItems.Clear()
        If removeRpts Then
            customRptpnts = _
              customRptPointHdlr.EditCustomReportPoints(GetDataReader(), _
                                                        GetCustomRptDataModifier(), _
                                                        _dataManager.CustomReportPoints)
            customRptpnts.DeleteAllCustomReportPoints()
            _dataManager.CustomReportPoints = customRptpnts.GetSettings()
        End If
    End Sub

    Public ReadOnly Property StatusIndicators() As StatusIndicatorCollection
        Get
            Return _statusIndicators
        End Get
    End Property

    ''' <summary>
    ''' Exceptions from subscribers are shown as dialogs instead of propagating into the status
    ''' collection.
    ''' </summary>
    Private Sub _statusIndicators_NewIndicator(ByVal indicator As StatusIndicatorItem) Handles _statusIndicators.NewIndicator
        Try
            RaiseEvent StatusIndicatorAdded(indicator)
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
        End Try
    End Sub

    Private Sub _statusIndicators_IndicatorUpdated(ByVal indicator As StatusIndicatorItem) Handles _statusIndicators.IndicatorUpdated
        Try
            RaiseEvent StatusIndicatorChanged(indicator)
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
        End Try
    End Sub

    Private Sub _statusIndicators_RemoveIndicator(ByVal indicator As StatusIndicatorItem) Handles _statusIndicators.RemoveIndicator
        Try
            RaiseEvent StatusIndicatorRemoved(indicator)
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, eme)
        End Try
    End Sub

    ''' <summary>
    ''' Lets every data-sharing item add its data to itemData, opening deferred items first so their
    ''' data is loaded.
    ''' </summary>
    Public Sub GetSharedData(ByVal itemData As EvaluationItemData)
        For Each evalItem As EvaluationItemBase In _evaluationItems
            If evalItem.SharesData Then
                If evalItem.DeferredViewCreation Then
                    evalItem.TriggerOpenItemSpecific()
                End If
                evalItem.ShareData(itemData)
            End If
        Next
    End Sub

    Public ReadOnly Property PublishedMode() As Boolean
        Get
            Return _publishedMode
        End Get
    End Property

    Public ReadOnly Property EvaluationNameMaxLength() As Integer
        Get
            Return EVALUATION_NAME_MAX_LENGTH
        End Get
    End Property

    Public ReadOnly Property EvaluationItems() As EvaluationItemCollection
        Get
            Return _evaluationItems
        End Get
    End Property

    Public ReadOnly Property EvaluationItemCreators() As EvaluationItemCreatorCollection
        Get
            Return _evaluationItemCreators
        End Get
    End Property

    ''' <summary>
    ''' False when no file is open; otherwise True if either the data manager or the session has
    ''' unsaved changes.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            If _dataManager Is Nothing Then
                Return False
            Else
                Return (_dataManager.Dirty Or _isDirty)
            End If
        End Get
    End Property

    ''' <summary>
    ''' If the file is evaluation file, evaluation file returned otherwise result file must be returned
    ''' </summary>
    Public ReadOnly Property OpenFileName() As String
        Get
            ' Name shown for the open session: the evaluation file name, the single result file
            ' name, or "Multiple result files" for several result files.
            If _file.IsEvaluationFile Then
                Return _file.EvaluationFileName
            ElseIf _dataManager.NumberOfResultFiles = 1 Then
                Return GetDataReader.ResultFileName(1)
            End If
            Return "Multiple result files"
        End Get
    End Property

    Public ReadOnly Property OpenEvaluationFileName() As String
        Get
            If _file.IsEvaluationFile Then
                Return _file.EvaluationFileName
            End If
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property IsEvaluationFileOpenedAsReadOnly() As Boolean
        Get
            Return _file.IsFileReadOnly
        End Get
    End Property

    Public ReadOnly Property IsFileOpen() As Boolean
        Get
            Return Not (_dataManager Is Nothing)
        End Get
    End Property

    Friend ReadOnly Property PadLockIcon() As Icon
        Get
            Return _padLockIcon
        End Get
    End Property

    ''' <summary>
    ''' True only when every data manager's processing unit is one of the three supported ones; with
    ''' no data managers the loop does not run and the result is True.
    ''' </summary>
    Public ReadOnly Property KeywordTableAvailable() As Boolean
        Get
            Dim processingUnit As String = ""
            For Each dataManager As DataManagerItem In _dataManager.DataManagers
                processingUnit = dataManager.GetEnvironmentVariableValue(EnvironmentVariableKeys.ProcessingUnit)
                If (String.Compare(processingUnit, _PROCESSING_UNIT_S200, True) <> 0) _
                AndAlso (String.Compare(processingUnit, _PROCESSING_UNIT_T200, True) <> 0) _
                AndAlso (String.Compare(processingUnit, _PROCESSING_UNIT_T100, True) <> 0) Then
                    Return False
                End If
            Next
            Return True
        End Get
    End Property

    Public Property ValidClassNames() As String()
        Get
            Return _validClassNames
        End Get
        Set(ByVal value As String())
            _validClassNames = value
        End Set
    End Property

    Public Property MainForm() As MdiParentBaseForm
        Get
            Return _mainForm
        End Get
        Set(ByVal value As MdiParentBaseForm)
            _mainForm = value
        End Set
    End Property


    Public Property OpenFilesAsReadOnly() As Boolean
        Get
            Return _openFilesAsReadOnly
        End Get
        Set(ByVal value As Boolean)
            _openFilesAsReadOnly = value

        End Set
    End Property

    ''' <summary>
    ''' When True, OpenFile skips the result-file attempt and passes the flag to the evaluation-file
    ''' open.
    ''' </summary>
    Public Property IsKineticSummary() As Boolean = False

    Public ReadOnly Property Preferences() As Preferences
        Get
            Return _preferences
        End Get
    End Property

    ''' <summary>
    ''' Audits cycle inclusion changes in published mode. With several result files the entry names
    ''' the file, for example "Excluded cycle 5 in file 2"; otherwise it reads "Excluded cycle 5".
    ''' </summary>
    Private Sub _dataManager_CycleIncludeStateChanged(ByVal fileIndex As Integer, _
                                                 ByVal cycleNumber As Integer, _
                                                 ByVal newIncludeState As Boolean) _
                                             Handles _dataManager.CycleIncludeStateChanged

        Dim text As String = If(newIncludeState, "Included", "Excluded")
        Dim Auditentry As String = If(_dataManager.NumberOfResultFiles > 1, _
                    text & " cycle " & cycleNumber.ToString() & " in file " & fileIndex.ToString, _
                    text & " cycle " & cycleNumber.ToString())
        If _publishedMode Then _auditTrail.AddAuditTrailEntry(Auditentry, "")
    End Sub

    ''' <summary>
    ''' Items with a live view update now, in update order; the others are flagged and catch up when
    ''' SaveEvaluationManager or another opening path triggers them.
    ''' </summary>
    Public Sub Update(ByVal type As UpdateType)
        _evaluationItems.SortByUpdateOrder()
        For Each item As EvaluationItemBase In _evaluationItems
            If item.IsViewCreated Then
                item.OnUpdate(type)
            Else
                item.HasPendingUpdate = True
            End If
        Next
        _evaluationItems.SortByDisplayOrder()
    End Sub

    ''' <summary>
    ''' These overloads build text, RTF, workbook or XML property views from the current file,
    ''' environment variables and data reader.
    ''' </summary>
    Public Function GetEvaluationFileProperties() As String
        Dim fileProperties As New FileProperties()
        Return fileProperties.EvaluationFileProperties(_file, _environmentVariables)
    End Function

    Public Sub GetEvaluationFileProperties(ByVal rtf As RTFGenerator)
        Dim fileProperties As New FileProperties()
        fileProperties.EvaluationFileProperties(_file, _environmentVariables, rtf)
    End Sub

    Public Function GetResultFileProperties() As Specialized.StringCollection
        Dim fileProperties As New FileProperties
        Return fileProperties.ResultFileProperties(GetDataReader())
    End Function

    Public Sub GetResultFileProperties(ByVal rtfGen As RTFGenerator)
        Dim fileProperties As New FileProperties()
        fileProperties.ResultFileProperties(GetDataReader(), rtfGen)
    End Sub

    Public Sub ExportResultFilePropertiesToExcel(ByVal worksheet As ExcelWorkSheet)
        Dim fileProperties As New FileProperties()
        fileProperties.FilePropertiesToExcel(GetDataReader(), _file, _environmentVariables, _noteBook, worksheet, _publishedMode)
    End Sub

    Public Function ExportResultFilePropertiesToXml() As XmlSection
        Dim fileProperties As New FileProperties()
        Return fileProperties.FilePropertiesToXML(GetDataReader(), _publishedMode, _file, _environmentVariables, _noteBook)
    End Function

    Public Property EvaluationFileNotebook() As String
        Get
            Return _noteBook
        End Get
        Set(ByVal value As String)
            ' Only a real change marks the session dirty.
            If _noteBook <> value Then
                _noteBook = value
                _isDirty = True
            End If
        End Set
    End Property

    Public Sub DefineFilePropertiesPrintSections(ByVal report As ReportConfiguration)
        report.AddReportSection(_FILE_PROPERTIES_REPORT_SECTION, _FILE_PROPERTIES_REPORT_SECTION_DISPLAY, Nothing, True)
    End Sub

    Public Sub DefineAuditTrailPrintSections(ByVal report As ReportConfiguration)
        report.AddReportSection(_AUDIT_TRAIL_REPORT_SECTION, _AUDIT_TRAIL_REPORT_SECTION_DISPLAY, Nothing, True)
    End Sub

    Public Sub DefineKeywordTablePrintSections(ByVal report As ReportConfiguration)
        report.AddReportSection(_KEYWORD_TABLE_REPORT_SECTION, _KEYWORD_TABLE_REPORT_SECTION_DISPLAY, Nothing, True)
    End Sub

    Public Sub DefineImmobilizedLigandsTablePrintSections(ByVal report As ReportConfiguration)
        report.AddReportSection(_IMMOBILIZEDLIGAND_TABLE_REPORT_SECTION, _IMMOBILIZEDLIGAND_TABLE_REPORT_SECTION_DISPLAY, Nothing, True)
    End Sub

    Public Sub DefineEvaluationItemPrintSections(ByVal evaluationItemName As String, ByVal report As ReportConfiguration)
        DefineEvaluationItemPrintSections(_evaluationItems.Item(evaluationItemName), report)
    End Sub

    ''' <summary>
    ''' Registers each print section whose inclusion is Yes or InvisibleAndYes and maps its display
    ''' name to the item. Hashtable.Add rejects a duplicate key, so each display name may be
    ''' registered once between calls to PrintingFinished.
    ''' </summary>
    Public Sub DefineEvaluationItemPrintSections(ByVal evaluationItem As EvaluationItemBase, ByVal report As ReportConfiguration)
        Dim printSections As ArrayList = evaluationItem.PrintSections
        If printSections Is Nothing Then
            Return
        End If
        For Each printSection As PrintSection In printSections
            If (printSection.Inclusion = PrintInclusionStatus.Yes) Or (printSection.Inclusion = PrintInclusionStatus.InvisibleAndYes) Then
                report.AddReportSection(printSection.SectionName, printSection.SectionDisplayName, Nothing, True)
                _printMap.Add(printSection.SectionDisplayName, evaluationItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The keyword table flag adds both the keyword table section and the immobilized ligand table
    ''' section.
    ''' </summary>
    Public Sub DefineDefaultPrintSections(ByVal report As ReportConfiguration, ByVal containsFileProperties As Boolean, ByVal containsAuditTrail As Boolean, ByVal containsKeywordTable As Boolean)
        If containsFileProperties Then
            DefineFilePropertiesPrintSections(report)
        End If
        If containsAuditTrail Then
            DefineAuditTrailPrintSections(report)
        End If
        If containsKeywordTable Then
            DefineKeywordTablePrintSections(report)
        End If
        If containsKeywordTable Then
            DefineImmobilizedLigandsTablePrintSections(report)
        End If
    End Sub

    ''' <summary>
    ''' Prints the section whose display name matches, using the fixed sections first and otherwise
    ''' the item recorded in _printMap, opening deferred items first. With onlyDefaultSections, item
    ''' sections and header variables are skipped.
    ''' </summary>
    Public Sub PrepareReportSection(ByVal e As PrepareReportSectionEventArgs, ByVal printTime As DateTime, Optional ByVal onlyDefaultSections As Boolean = False)
        Dim title As String = ""
        Dim item As EvaluationItemBase
        Select Case e.ReportSection.DisplayName
            Case _AUDIT_TRAIL_REPORT_SECTION_DISPLAY
                _auditTrail.Print(e)
                title = _AUDIT_TRAIL_REPORT_SECTION_DISPLAY
            Case _FILE_PROPERTIES_REPORT_SECTION_DISPLAY
                PrintFileProperties(e)
                title = _FILE_PROPERTIES_REPORT_SECTION_DISPLAY
            Case _KEYWORD_TABLE_REPORT_SECTION_DISPLAY
                PrintKeywordTable(e)
                title = _KEYWORD_TABLE_REPORT_SECTION_DISPLAY
            Case _IMMOBILIZEDLIGAND_TABLE_REPORT_SECTION_DISPLAY
                PrintImmobilizedLigandTable(e)
                title = "Immobilized Ligands"
            Case Else
                If Not onlyDefaultSections Then
                    item = DirectCast(_printMap.Item(e.ReportSection.DisplayName), EvaluationItemBase)
                    title = item.Name
                    If (item.DeferredViewCreation) Then
                        item.TriggerOpenItemSpecific()
                    End If
                    item.Print(e)
                End If
        End Select
        If Not onlyDefaultSections Then
            PrintGlobalVariables(e, title, printTime)
        End If
    End Sub

    ''' <summary>
    ''' The title is always set; every other header variable is set only when the report template
    ''' declares it. The file name is blank for result-only sessions.
    ''' </summary>
    Public Sub PrintGlobalVariables(ByVal e As PrepareReportSectionEventArgs, ByVal title As String, ByVal printTime As DateTime)
        e.Variables.SetVariable("PageHeader.Title", title)
        If e.Variables.Contains("PageHeader.FileName") Then
            If _file.IsEvaluationFile Then
                e.Variables.SetVariable("PageHeader.FileName", _file.EvaluationFileName)
            Else
                e.Variables.SetVariable("PageHeader.FileName", "")
            End If
        End If
        If e.Variables.Contains("PageHeader.FileIsDirty") Then
            If IsDirty Then
                e.Variables.SetVariable("PageHeader.FileIsDirty", "True")
            Else
                e.Variables.SetVariable("PageHeader.FileIsDirty", "False")
            End If
        End If
        If e.Variables.Contains("PageHeader.PrintDateAndTime") Then
            e.Variables.SetVariable("PageHeader.PrintDateAndTime", printTime.ToString)
        End If
        If e.Variables.Contains("PageHeader.SoftwareName") Then
            e.Variables.SetVariable("PageHeader.SoftwareName", _applicationName)
        End If
        If e.Variables.Contains("PageHeader.SoftwareVer") Then
            e.Variables.SetVariable("PageHeader.SoftwareVer", _applicationVersion)
        End If
        If e.Variables.Contains("PageHeader.InstrumentId") Then
            e.Variables.SetVariable("PageHeader.InstrumentId", InstrumentIdForPrint())
        End If
    End Sub

    ''' <summary>
    ''' Starts a new map so the next print run can register the same display names again.
    ''' </summary>
    Public Sub PrintingFinished()
        _printMap = Nothing
        _printMap = New Hashtable()
    End Sub

    ''' <summary>
    ''' Combines evaluation file properties, the notebook and result file properties into one RTF
    ''' block for the EvalFileProperties variable.
    ''' </summary>
    Private Sub PrintFileProperties(ByVal e As PrepareReportSectionEventArgs)
        Dim rtfFileProp As New RTFGenerator()
        GetEvaluationFileProperties(rtfFileProp)
        rtfFileProp.AddText("Notebook", _noteBook)
        GetResultFileProperties(rtfFileProp)
        e.Variables.SetVariable("EvalFileProperties", rtfFileProp.GetRTF())
    End Sub

    ''' <summary>
    ''' Returns "" when the first id is missing, the id itself when all result files share it, and
    ''' "Multiple" as soon as one file differs.
    ''' </summary>
    Public Function InstrumentIdForPrint() As String
        Dim instrumentId As String

        instrumentId = _instrumentIdHandler.Item(1)
        If instrumentId Is Nothing Then
            Return ""
        End If

        If _instrumentIdHandler.NumberOfResultFiles = 1 Then
            Return instrumentId
        End If
        For count As Integer = 2 To _instrumentIdHandler.NumberOfResultFiles
            If (_instrumentIdHandler.Item(count) <> instrumentId) Then
                Return "Multiple"
            End If
        Next
        Return instrumentId
    End Function

    Friend Enum HelpTopic
        AuditTrail
        AuditTrail_QuerySave
        AppendFileQueryDelete
        ApplyMethodQueryDelete
    End Enum

    Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic)
        Try
            Help.HelpManager.Instance.ShowHelp(owner, HelpNavigator.Topic, HelpTopicToString(topic))
        Catch eme As Exception
            ExceptionManager.Instance.ShowDialog(owner, eme)
        End Try
    End Sub

    ''' <summary>
    ''' Help keys take the form "EvaluationManagement_" plus the enum name, for example
    ''' "EvaluationManagement_AppendFileQueryDelete".
    ''' </summary>
    Friend Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
        Return "EvaluationManagement" + "_" + topic.ToString()
    End Function

    Public Shared ReadOnly Property FitStatistics() As FitStatistics
        Get
            Return _fitStatistics
        End Get
    End Property

    ''' <summary>
    ''' Items are updated only when the value actually changes.
    ''' </summary>
    Public Sub SetFitStatistics(ByVal newFitStatistics As FitStatistics)
        If newFitStatistics <> _fitStatistics Then
            _fitStatistics = newFitStatistics
            Update(UpdateType.FitStatistics)
        End If
    End Sub

    Public Shared ReadOnly Property ShowQualityControl() As Boolean
        Get
            Return _showQualityControl
        End Get
    End Property

    Public Sub SetQualityControl(ByVal newQualityControl As Boolean)
        If newQualityControl <> _showQualityControl Then
            _showQualityControl = newQualityControl
            Update(UpdateType.QualityControl)
        End If
    End Sub

    ''' <summary>
    ''' Published means the first result file carries a procedure name, a version and a non-empty
    ''' evaluation method stream; any of the three missing gives False.
    ''' </summary>
    Public ReadOnly Property ResultFileIsPublished() As Boolean
        Get
            Dim ppName As String
            Dim pVersion As String
            Dim dMethod As String

            ppName = GetDataReader.GetEnvironmentVariableValue(1, EnvironmentVariableKeys.PublishedProcedureName)
            pVersion = GetDataReader.GetEnvironmentVariableValue(1, EnvironmentVariableKeys.PublishedProcedureVersion)
            dMethod = GetDataReader.GetAppDataStream(1, AppDataStreams.PublishedEvaluationMethod)

            If (ppName Is Nothing) Or (pVersion Is Nothing) Or (dMethod Is Nothing) Then
                Return False
            ElseIf dMethod = "" Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public Sub GetPublishedProcedureInformation(ByRef ppName As String, ByRef ppVersion As String)
        ppName = GetDataReader.GetEnvironmentVariableValue(1, EnvironmentVariableKeys.PublishedProcedureName)
        ppVersion = GetDataReader.GetEnvironmentVariableValue(1, EnvironmentVariableKeys.PublishedProcedureVersion)
    End Sub

    ''' <summary>
    ''' Reads the method stream of the first data manager by its stream name; ResultFileIsPublished
    ''' should be True before this is called.
    ''' </summary>
    Public Function GetPublishedEvaluationMethod() As String
        Return _dataManager.DataManagers.Item(1).AppDataStreams.Item("PublishedEvaluationMethod").StreamData
    End Function

End Class
