' Coordinates one evaluation session. It opens result or evaluation files through a FileItem and
' an EvaluationDataManager, keeps the evaluation items built by creators found under the startup
' folder, and routes user actions (create, edit, rename, delete, method load and save, export,
' print) through that item collection. Opening a result file leads, through ResultFileOpened, to a
' method chosen by run type id being applied, after which the first item is shown. Serialization
' writes and reads the notebook, environment variables and one XML stream per item into storage
' handles that the file layer passes in. The item collection stays in display order and is
' switched to update order only while saving, writing methods or updating, then switched back.
Imports System.IO
Imports System.Collections.Specialized
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Evaluation.Shared.SoftwareUpdates
Imports Solrato.X100.SharedModules
Imports Solrato.ConfigurationManagement
Imports Solrato.XmlManagement
Imports Solrato.ExceptionManagement
Imports Solrato.X100.ProjectManagement
Imports Solrato.X100.SecurityManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.EvaluationDataManagement.UI
Imports Solrato.Data.DataManagementBase
Imports Solrato.X100.HelpNavigator
Imports Solrato.X100.SharedModules.ExportToExcel
Imports Solrato.Windows.Forms.ReportControl
' Util of the X100 evaluation (the data management base has a module of the same name)
Imports Util = Solrato.X100.Evaluation.[Shared].Util

''' <summary>
''' Each new instance registers itself with EvaluationItemBase and overwrites the Shared fit
''' statistics and plus-package flag. Most members reach through _file or _dataManager, and
''' CloseFile sets both to Nothing, so they assume a file is open.
''' </summary>
Public Class EvaluationManager
    ''' <summary>
    ''' Every alias below has the value of AppData, so GetSpecialFolder resolves ApplicationData,
    ''' CommonApplicationData, WorkingDirectory and UserDefinedData exactly like AppData; only
    ''' System and Current resolve to other folders.
    ''' </summary>
    Public Enum SpecialFolder
        AppData
        System
        Current
        ''' <summary>
        ''' The folders the main program and the items ask for: Preferences.ini, Eula.ini, the
        ''' report store (*.brp) and the user models all live in AppData.
        ''' </summary>
        ApplicationData = AppData
        CommonApplicationData = AppData
        WorkingDirectory = AppData
        UserDefinedData = AppData
    End Enum

    ''' <summary>
    ''' Stream name prefix for item sections in the Evaluation storage. OpenEvaluationManager
    ''' appends a 0-based index (EvaluationItem0, EvaluationItem1, …), which matches the names
    ''' SaveEvaluationManager writes.
    ''' </summary>
    Private Const _STORAGE_EVAL_ITEM As String = "EvaluationItem"

    Private Const _STORAGE_AUDIT_TRAIL As String = "AuditTrail"

    ''' <summary>
    ''' Element and attribute names of the method XML. SaveMethod writes EvaluationMethod/Properties
    ''' and EvaluationMethod/EvaluationItems, and OpenMethod and GetPreviewTextHTML read them back
    ''' by the same paths, so changing one breaks existing method files.
    ''' </summary>
    Private Const _NODE_EVALUATION_ITEMS As String = "EvaluationItems"
    Private Const _NODE_EVAL_ITEM As String = "EvaluationItem"
    Private Const _ATTRIBUTE_CLASS_NAME As String = "ClassName"
    Private Const _ATTRIBUTE_ASSEMBLY_NAME As String = "AssemblyName"
    Private Const _NODE_EVALUATION_METHOD As String = "EvaluationMethod"
    Private Const _NODE_PROPERTIES As String = "Properties"
    Private Const _NODE_PREVIEW As String = "HtmlPreview"

    Private Const _COMPATIBILITY_CLASS As String = "X100 Evaluation File"
    Private Const _COMPATIBILITY_VERSION As Integer = 1
    Private Const _BLRCOMPATIBILITY_VERSION As Integer = 12

    ''' <summary>
    ''' Names in the RunTypeIdsToMethods configuration section: a Default child holds the fallback
    ''' method file name, and each RunTypeIdToMethod child pairs a RunTypeId with a Method file name
    ''' that is looked up in the System folder.
    ''' </summary>
    Private Const _SECTION_RUNTYPEIDS_TO_METHODS As String = "RunTypeIdsToMethods"
    Private Const _SECTION_RUNTYPEID_TO_METHOD As String = "RunTypeIdToMethod"
    Private Const _NODE_DEFAULT_METHOD As String = "Default"
    Private Const _NODE_RUN_TYPE_ID As String = "RunTypeId"
    Private Const _NODE_METHOD As String = "Method"

    ''' <summary>
    ''' PrepareReportSection dispatches on the display names, so an item print section whose display
    ''' name equals one of these would be routed to the fixed section instead of the item.
    ''' </summary>
    Private Const _AUDIT_TRAIL_REPORT_SECTION As String = "AuditTrail"
    Private Const _AUDIT_TRAIL_REPORT_SECTION_DISPLAY As String = "Audit Trail"
    Private Const _FILE_PROPERTIES_REPORT_SECTION As String = "File Properties"
    Private Const _FILE_PROPERTIES_REPORT_SECTION_DISPLAY As String = "File Properties"
    Private Const _KEYWORD_TABLE_REPORT_SECTION As String = "KeywordTable"
    Private Const _KEYWORD_TABLE_REPORT_SECTION_DISPLAY As String = "Keyword Table"

    Private _mainForm As Form
    Private _applicationName As String
    Private _applicationVersion As String
    Private _applicationMajorVersion As Integer
    Private _applicationMinorVersion As Integer
    ''' <summary>
    ''' Keyed by class name. When the plus package is absent the constructor strips the plus-only
    ''' creators, so their items can then be neither created nor loaded from files or methods.
    ''' </summary>
    Private _evaluationItemCreators As EvaluationItemCreatorCollection
    'eval items contains all evaluation items.
    Private _evaluationItems As EvaluationItemCollection
    Private WithEvents _dataManager As EvaluationDataManager
    Private WithEvents _statusIndicators As New StatusIndicatorCollection
    Private _noteBook As String = ""
    ''' <summary>
    ''' Tracks only evaluation-level changes (items, notebook, report points, renames); the IsDirty
    ''' property also ORs in the data manager's own flag.
    ''' </summary>
    Private _isDirty As Boolean
    ''' <summary>
    ''' Nothing after CloseFile; properties such as ProjectItemExist, ProjectItem and OpenFileName
    ''' dereference it directly.
    ''' </summary>
    Private _file As FileItem

    Private _environmentVariables As EnvironmentVariableCollection

    'Printing
    Private _printMap As New Hashtable

    Private _padLockIcon As Icon

    ''' <summary>
    ''' Shared by all instances: the constructor and SetFitStatistics overwrite it, and the Shared
    ''' FitStatistics property exposes it.
    ''' </summary>
    Private Shared _fitStatistics As FitStatistics

    ''' <summary>
    ''' Shared and set by each constructor, so with several instances the one constructed last
    ''' decides what PlusPackage and UpdateEnvironmentVariables see.
    ''' </summary>
    Private Shared _isPlusPackage As Boolean

    Public Event OnUpdateAllEvaluationItems()
    Public Event OnNewEvaluationItem(ByVal evaluationItemName As String)
    Public Event OnEditEvaluationItem(ByVal oldEvaluationItemName As String, ByVal newEvaluationItemName As String)
    Public Event OnRemoveEvaluationItem(ByVal evaluationItemName As String)
    Public Event ShowHelpNavigatorWindow(ByVal sender As Object, ByVal args As HelpNavigatorEventArgs)

    ''' <summary>
    ''' Stores the application identity and loads item creators from the startup folder. Without the
    ''' plus package it drops every creator flagged OnlyInPlusPackage. It then loads the padlock
    ''' icon from an embedded resource and registers this instance with EvaluationItemBase, after
    ''' creators, items and icon exist.
    ''' </summary>
    Public Sub New(ByVal mainForm As Form, ByVal applicationName As String, ByVal applicationVersion As String, ByVal applicationMajorVersion As Integer _
    , ByVal applicationMinorVersion As Integer, ByVal isPlusPackageInstalled As Boolean, fitStatistics As FitStatistics)

        ' Class names are gathered here and removed after the loop, because removing entries
        ' inside the For Each would change the collection being enumerated.
        Dim keyCollector As New System.Collections.Generic.List(Of String)

        _mainForm = mainForm
        _applicationName = applicationName
        _applicationVersion = applicationVersion
        _applicationMajorVersion = applicationMajorVersion
        _applicationMinorVersion = applicationMinorVersion
        _environmentVariables = New EnvironmentVariableCollection
        _fitStatistics = fitStatistics
        _evaluationItemCreators = New EvaluationItemCreatorCollection(Application.StartupPath)
        _isPlusPackage = isPlusPackageInstalled
        If _isPlusPackage = False Then
            'remove plus package dll's if present
            For Each e As EvaluationItemCreator In _evaluationItemCreators
                If e.OnlyInPlusPackage Then
                    keyCollector.Add(e.className)
                End If
            Next
        End If
        For Each k As String In keyCollector
            _evaluationItemCreators.Remove(k)
        Next

        _evaluationItems = New EvaluationItemCollection
        ' The Type overload scopes the resource name to that type's namespace, so the icon must be
        ' embedded next to this class.
        Using stream As System.IO.Stream = Me.GetType().Assembly.GetManifestResourceStream(Me.GetType(), "PadLock.ico")
            _padLockIcon = New Icon(stream)
        End Using
        EvaluationItemBase.SetEvaluationManager(Me)
    End Sub

    ''' <summary>
    ''' A project item is opened through the temporary file name in its data. It then follows the
    ''' same path as a disk file, with the project item passed along.
    ''' </summary>
    Public Overloads Sub OpenFileFromDB(ByVal mainform As Form, ByVal projectItem As ProjectItem)
        OpenFile(mainform, projectItem.GetData.TempFileName, projectItem)
    End Sub

    Public Overloads Sub OpenFile(ByVal mainForm As Form, ByVal fileName As String)
        OpenFile(mainForm, fileName, Nothing)
    End Sub

    ''' <summary>
    ''' Creates a fresh data manager and FileItem and tries the name as a result file. If that
    ''' format is not recognised, it retries the name as an evaluation file. Known failures from
    ''' either attempt become a message box followed by CloseFile; anything else is rethrown to the
    ''' outermost handler, which shows the exception dialog and also closes. The file I/O indicators
    ''' exist only for the duration of the attempt, and on success OnUpdateAllEvaluationItems lets
    ''' listeners rebuild their views.
    ''' </summary>
    Private Overloads Sub OpenFile(ByVal mainForm As Form, ByVal fileName As String, ByVal projectItem As ProjectItem)
        Dim errStr As String = ""

        Try
            'Create a new file object
            _dataManager = New EvaluationDataManager()
            _file = New FileItem(_dataManager, Me, _applicationName, _applicationVersion, _applicationMajorVersion, _applicationMinorVersion)

            'Open the file
            Try
                Dim progress As StatusIndicatorItem
                Dim status As StatusIndicatorItem = _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
                progress = _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)
                Try
                    If projectItem Is Nothing Then
                        _file.OpenResultFile(fileName, status, progress)
                    Else
                        _file.OpenResultFile(fileName, status, progress, projectItem)
                    End If
                Catch e As DataManagementException
                    ' Only an unrecognised format leads to the evaluation-file attempt, and any
                    ' other data error is rethrown. Exceptions thrown by OpenEvaluationFileAs
                    ' itself leave this Catch and are handled by the Catch clauses below, which
                    ' belong to the enclosing Try.
                    If e.Type = DataManagementExceptionType.FileFormatNotRecognised Then
                        If projectItem Is Nothing Then
                            _file.OpenEvaluationFileAs(fileName, status, progress, errStr, Nothing)
                        Else
                            _file.OpenEvaluationFileAs(fileName, status, progress, errStr, projectItem)
                        End If
                    Else 'Not an evaluation file
                        Throw
                    End If
                End Try
            Catch e As FileIOException
                ' A Throw inside any of these Catch blocks is not caught by the sibling clauses;
                ' it reaches the outermost Catch, which shows the generic exception dialog and
                ' closes the file.
                Select Case e.Type
                    Case FileIOExceptionType.FileNotFound
                        errStr = "File not found"
                    Case FileIOExceptionType.FileLocked
                        errStr = "The file is exclusively locked by another software and cannot be opened."
                    Case Else 'Not a file exception
                        Throw
                End Select
                'Show error message
                Util.EvalMessageBox(_mainForm, errStr, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                'Close file
                CloseFile()
                Exit Sub
            Catch e As EvaluationManagementException
                Select Case e.Type
                    Case EvaluationManagementExceptionType.FileIsIncompatibleFormat
                        errStr = "This file is not a Solrato X100 Evaluation file."
                    Case EvaluationManagementExceptionType.FileIsIncompatibleVersion
                        errStr = "Incompatible Solrato X100 Evaluation file version."
                    Case EvaluationManagementExceptionType.FileOpenAbortedByUser
                        ' An aborted open leaves errStr empty, which skips the message box below
                        ' but still closes the file.
                        errStr = ""
                    Case EvaluationManagementExceptionType.BiaUserHasInsufficientRights
                        errStr = "Your access level is BIAuser. You are not authorized to open this file."
                    Case Else ' Not an Evaluation manager exception
                        Throw
                End Select
                'Show error message
                If errStr <> "" Then
                    Util.EvalMessageBox(_mainForm, errStr, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                'Close file
                CloseFile()
                Exit Sub
            Catch e As DataManagementException
                Select Case e.Type
                    Case DataManagementExceptionType.FileLocked
                        errStr = "File cannot be accessed."
                    Case DataManagementExceptionType.NoResultRecords
                        errStr = "The result file does not contain any sensorgrams."
                    Case DataManagementExceptionType.NotAResultFile
                        errStr = "This is not a Solrato result file."
                    Case DataManagementExceptionType.InvalidVersion
                        errStr = "Incompatible Solrato result file version."
                    Case DataManagementExceptionType.OpenFileFailed
                        errStr = "File is not a Solrato result file."
                    Case DataManagementExceptionType.FileFormatNotRecognised
                        errStr = "Cannot open this Solrato file, unrecognized format."
                    Case DataManagementExceptionType.FileNotFound
                        errStr = "File not found."
                    Case Else 'Not a data management exception
                        Throw
                End Select
                'Show error message
                Util.EvalMessageBox(_mainForm, errStr, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                CloseFile()
                Exit Sub
            Finally
                'Remove status indicators
                _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
                _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
            End Try

            'Result file opened
            RaiseEvent OnUpdateAllEvaluationItems()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, ex)
            CloseFile()
        End Try

    End Sub

    Public Overloads Sub AppendFileFromDB(ByVal mainform As Form, ByVal projectItem As ProjectItem)
        AppendFile(mainform, projectItem.GetData.TempFileName, projectItem)
    End Sub

    Public Overloads Sub AppendFile(ByVal mainForm As Form, ByVal fileName As String)
        AppendFile(mainForm, fileName, Nothing)
    End Sub

    ''' <summary>
    ''' Adds another result file to the open session after confirming, when the evaluation is dirty,
    ''' that existing work may be lost. Known data errors show a message but keep the current file
    ''' open; any other exception shows the dialog and closes the whole file. It relies on _file
    ''' from an earlier OpenFile.
    ''' </summary>
    Public Overloads Sub AppendFile(ByVal mainForm As Form, ByVal fileName As String, ByVal projectItem As ProjectItem)
        Dim errStr As String

        Try
            If RemoveAllEvalItemsQuestion() = False Then
                Exit Sub
            End If

            Dim status As StatusIndicatorItem = _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
            Dim progress As StatusIndicatorItem = _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)

            'Open the file
            Try
                If projectItem Is Nothing Then
                    _file.AppendResultFile(fileName, status, progress)
                Else
                    _file.AppendResultFile(fileName, status, progress, projectItem)
                End If
            Catch e As DataManagementException
                Select Case e.Type
                    Case DataManagementExceptionType.FileLocked
                        errStr = "File cannot be accessed."
                    Case DataManagementExceptionType.NoResultRecords
                        errStr = "The result file does not contain any sensorgrams."
                    Case DataManagementExceptionType.NotAResultFile
                        errStr = "This is not a Solrato result file."
                    Case DataManagementExceptionType.InvalidVersion
                        errStr = "Incompatible Solrato result file version."
                    Case DataManagementExceptionType.OpenFileFailed
                        errStr = "File is not a Solrato result file."
                    Case DataManagementExceptionType.FileFormatNotRecognised
                        errStr = "Cannot open this Solrato file, unrecognized format."
                    Case DataManagementExceptionType.FileNotFound
                        errStr = "File not found."
                    Case Else 'Not a data management exception
                        Throw
                End Select
                'Show error message
                Util.EvalMessageBox(_mainForm, errStr, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            Finally
                'Remove status indicators
                _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
                _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
            End Try

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, ex)
            CloseFile()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the file layer's error text and returns False on failure. On success only the
    ''' evaluation-level dirty flag is cleared. The indicators are removed in Finally, also on the
    ''' early return.
    ''' </summary>
    Public Function SaveFileAs(ByVal project As Project, ByVal fileName As String) As Boolean
        Dim errorText As String = ""

        Try
            Dim status As StatusIndicatorItem = _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
            Dim progress As StatusIndicatorItem = _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)

            If Not _file.SaveEvaluationFileAs(project, fileName, status, progress, errorText) Then
                Util.EvalMessageBox(_mainForm, errorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            Else
                _isDirty = False
            End If
        Finally
            'Remove status indicators
            _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
            _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Saves under the name of the evaluation project item and returns the file layer's result.
    ''' When no such item exists it returns False without any message.
    ''' </summary>
    Public Function SaveFile() As Boolean
        Dim errorText As String = ""

        Try
            Dim status As StatusIndicatorItem = _statusIndicators.Add(_STATUS_FILE_IO_TEXT, StatusIndicatorType.Info)
            Dim progress As StatusIndicatorItem = _statusIndicators.Add(_STATUS_FILE_IO_PROGRESS, StatusIndicatorType.Progress)

            If Not _file.EvaluationProjectItem Is Nothing Then

                Dim name As String = _file.EvaluationProjectItem.Name
                Return _file.SaveEvaluationFile(name, status, progress, errorText)

            Else
                Return False
            End If

        Finally
            'Remove status indicators
            _statusIndicators.Remove(_STATUS_FILE_IO_TEXT)
            _statusIndicators.Remove(_STATUS_FILE_IO_PROGRESS)
        End Try

    End Function

    ''' <summary>
    ''' Applies the method chosen by run type id, then shows the first item. KeywordTable also calls
    ''' it after clearing the items, so the evaluation is rebuilt the same way as on open.
    ''' </summary>
    Friend Sub ResultFileOpened()
        'Open method for the result file
        OpenMethodForResultFile()

        OpenFirstEvalutionItem()
    End Sub

    ''' <summary>
    ''' Uses the collection's current order, which is display order outside saving and updating;
    ''' with no items nothing is shown.
    ''' </summary>
    Friend Sub OpenFirstEvalutionItem()
        If _evaluationItems.Count > 0 Then
            _evaluationItems.FirstItem().OnShowResults(_mainForm)
        End If
    End Sub

    Private Sub OpenMethodForResultFile()
        'The method is decided by the run type id of the result file(s), 
        'except when there are mixed On-Capture Buffer and blank injection 
        'files, in such case the default method is applied.
        'The run type ids and their deciding methods are listed in the 
        'configuration section RunTypeIdsToMethods.

        Dim reader As DataReader = GetDataReader()
        ' The Default value is the starting method name, and it is kept whenever no
        ' RunTypeIdToMethod entry matches the file's id.
        Dim runTypeIdsToMethods As XmlSection = CType(ConfigurationManager.Instance.GetSection(_SECTION_RUNTYPEIDS_TO_METHODS), XmlSection)
        Dim method As String = runTypeIdsToMethods.GetString(_NODE_DEFAULT_METHOD)

        ' Only result file 1 is read; a Nothing value is taken as the mixed case described above.
        Dim runTypeId As String = reader.GetEnvironmentVariableValue(1, EnvironmentVariableKeys.RunTypeID)

        If runTypeId Is Nothing Then
            'Mixed On-Capture Buffer and blank injection files were opened
            'Open the default method
            Dim mtdFile As New FileInfo(GetSpecialFolder(SpecialFolder.System) & method)
            ' A missing method file is skipped without a message, so the session opens with no
            ' items instead of failing.
            If mtdFile.Exists Then
                Dim doc As New Xml.XmlDocument
                ' Clearing XmlResolver keeps XmlDocument from fetching external DTDs or entities
                ' referenced by the method file.
                doc.XmlResolver = Nothing
                doc.Load(mtdFile.FullName)
                ' defaultMethod True suppresses the failure dialog in OpenMethod and is passed on
                ' to each item's OpenFromMethod.
                OpenMethod(doc, True, Nothing)
            End If
        Else
            'Lookup the decided method
            For Each entry As Xml.XmlNode In runTypeIdsToMethods.GetChildNodes("")
                If entry.Name = _SECTION_RUNTYPEID_TO_METHOD Then
                    Dim runTypeIdToMethod As New XmlSection(entry)

                    If runTypeIdToMethod.GetString(_NODE_RUN_TYPE_ID) = runTypeId Then
                        method = runTypeIdToMethod.GetString(_NODE_METHOD)
                        Exit For
                    End If
                End If
            Next

            'Open the method
            Dim mtdFile As New FileInfo(GetSpecialFolder(SpecialFolder.System) & method)
            If mtdFile.Exists Then
                Dim doc As New Xml.XmlDocument
                doc.XmlResolver = Nothing
                doc.Load(mtdFile.FullName)
                OpenMethod(doc, True, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releases everything tied to the open file, in dependency order: items are closed before the
    ''' file and data manager they read from. Each step checks for Nothing, so the method also works
    ''' with no file open, as the error paths of OpenFile and AppendFile require. It always returns
    ''' True. GC.Collect forces a collection once the file data has been released.
    ''' </summary>
    Public Function CloseFile() As Boolean
        'Notify evaluation items about the file closing
        For Each item As EvaluationItemBase In _evaluationItems
            item.Close()
        Next item

        _evaluationItems.Clear()

        If Not _file Is Nothing Then
            _file.CloseFile()
        End If
        _file = Nothing
        If Not _dataManager Is Nothing Then
            _dataManager.Dispose()
            _dataManager = Nothing
        End If
        _environmentVariables.Clear()
        _noteBook = ""

        _statusIndicators.Clear()
        _isDirty = False
        GC.Collect()

        Return True
    End Function

#Region "Serialization"

    ''' <summary>
    ''' Writes into the root storage opened by the file layer and returns 0, or the first non-zero
    ''' storage code. Items are written in update order as EvaluationItem0 to n-1, each an XML
    ''' section tagged with class and assembly name so OpenEvaluationManager can find the creator
    ''' again. FileIOProgress reports after each item; for example, item 2 of 3 gives CInt(2 / 3 *
    ''' 100) = 67.
    ''' </summary>
    Friend Function SaveEvaluationManager(ByVal rootStoragehandle As Integer) As Integer
        'Saves evaluation manager related items to the result file. 
        'This includes: Notebook, environmnet variables, and all evaluation items.

        Dim returnCode As Integer
        Dim evaluationStorageHandle As Integer

        Try
            'Save the notebook if necessary
            If _noteBook.Length > 0 Then
                returnCode = Bdata2.dStmSave(rootStoragehandle, "Notebook", _noteBook, _noteBook.Length)
                If returnCode <> 0 Then
                    Return returnCode
                End If
            End If

            'Save the Environment variables
            UpdateEnvironmentVariables()
            _environmentVariables.Save(rootStoragehandle)

            'Save all the evaluation items
            evaluationStorageHandle = Bdata2.dStgOpen(rootStoragehandle, "Evaluation", 3)
            ' A zero handle means the open failed, and the library's last error code is returned
            ' instead.
            If evaluationStorageHandle = 0 Then
                Return Bdata2.dGetLastErr()
            End If

            'Sort the evaluation items according to the update order 
            _evaluationItems.SortByUpdateOrder()

            'Save the evaluation items one by one
            Dim i As Integer = 0
            For Each item As EvaluationItemBase In _evaluationItems
                'Create the evaluation item section
                Dim evaluationItemSection As New XmlSection("<EvaluationItem" & i & "></EvaluationItem" & i & ">")
                evaluationItemSection.AddAttribute("", _ATTRIBUTE_CLASS_NAME, item.ClassName)
                evaluationItemSection.AddAttribute("", _ATTRIBUTE_ASSEMBLY_NAME, item.GetType().Assembly.FullName)

                'Save the evaluation item info in the section
                item.Save(evaluationItemSection)

                'Write the section data to the result file
                Dim sectionData As String = evaluationItemSection.ToString()
                returnCode = Bdata2.dStmSave(evaluationStorageHandle, "EvaluationItem" & i, sectionData, sectionData.Length)
                If returnCode <> 0 Then
                    Return returnCode
                End If

                i += 1

                'Refresh progress bar
                RaiseEvent FileIOProgress(CInt(i / _evaluationItems.Count * 100))
            Next

            'Restore to sort by display order
            _evaluationItems.SortByDisplayOrder()

        Finally
            ' Closes the Evaluation storage on every exit, including early returns with an error
            ' code.
            Bdata2.dStgClose(evaluationStorageHandle)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Reverse of SaveEvaluationManager: reads the optional notebook, replaces the environment
    ''' variables, then recreates items from consecutive EvaluationItem streams up to the first
    ''' index whose size query returns -42. Items whose class name has no registered creator are
    ''' skipped without a message. It returns 0 or the first storage error, and clears the
    ''' evaluation dirty flag only on success.
    ''' </summary>
    Friend Function OpenEvaluationManager(ByVal rootStorageHandle As Integer) As Integer
        'Opens evaluation manager related items from the result file.
        'This includes: Notebook, environmnet variables, and all evaluation items.

        Dim returnCode As Integer
        Dim readBufferSize As Integer

        'Notebook
        Dim readBuffer As String
        returnCode = Bdata2.dStmGetSize(rootStorageHandle, "Notebook", readBufferSize)
        ' -42 takes the branch marked as no notebook stream, 0 loads the stream, and any other
        ' code aborts the whole open with that code.
        If returnCode = -42 Then
            'No notebook stream is saved.
            _noteBook = ""
        ElseIf returnCode = 0 Then
            'notebook  was saved
            readBuffer = Space(readBufferSize + 1)
            returnCode = Bdata2.dStmLoad(rootStorageHandle, "Notebook", readBuffer, readBuffer.Length, readBufferSize)
            If returnCode <> 0 Then
                Return returnCode
            End If
            _noteBook = readBuffer.Substring(0, readBufferSize)
        Else
            'Error has occurred in dStmGetSize
            Return returnCode
        End If

        'Environment variables
        _environmentVariables = New EnvironmentVariableCollection
        ' The new collection replaces whatever variables the previous file or the constructor left
        ' behind before the stored ones are read.
        _environmentVariables.Open(rootStorageHandle)

        'Evaluation items
        Dim fStgHandle As Integer
        fStgHandle = Bdata2.dStgOpen(rootStorageHandle, "Evaluation", 0)
        If fStgHandle = 0 Then
            Return Bdata2.dGetLastErr()
        End If
        Try
        ' The first pass only counts streams, to give the progress percentage a denominator. With
        ' no items both loops exit at once, so no division by zero occurs.
        Dim numberOfSections As Integer = 0
        Dim sectionIndex As Integer = 0
        While True
            returnCode = Bdata2.dStmGetSize(fStgHandle, _STORAGE_EVAL_ITEM & sectionIndex, readBufferSize)
            If returnCode = -42 Then
                Exit While
            Else
                numberOfSections += 1
                sectionIndex += 1
            End If
        End While

        sectionIndex = 0
        While True
            returnCode = Bdata2.dStmGetSize(fStgHandle, _STORAGE_EVAL_ITEM & sectionIndex, readBufferSize)
            If returnCode = -42 Then
                Exit While
            Else
                ' Unlike the counting pass, this pass stops the open on any size code other than
                ' -42 and 0.
                If returnCode <> 0 Then
                    Return returnCode
                End If
                readBuffer = Space(readBufferSize + 1)
                returnCode = Bdata2.dStmLoad(fStgHandle, _STORAGE_EVAL_ITEM & sectionIndex, readBuffer, readBuffer.Length, readBufferSize)
                If returnCode <> 0 Then
                    Return returnCode
                End If

                'Create the evaluation item section
                Dim evalItemSection As New XmlSection(readBuffer)
                Dim name As String = evalItemSection.GetAttribute(_ATTRIBUTE_CLASS_NAME).Value
                ' Lookup is by the saved ClassName. An unknown class creates no item but still
                ' advances the index, so later sections load normally.
                Dim evalCreator As EvaluationItemCreator = _evaluationItemCreators.Item(name)
                If Not evalCreator Is Nothing Then
                    Dim evalItem As EvaluationItemBase = evalCreator.CreateInstance
                    evalItem.Initialize(evalCreator)
                    evalItem.Open(evalItemSection)
                    _evaluationItems.Add(evalItem)
                End If
                sectionIndex += 1

                'Refresh progress bar
                RaiseEvent FileIOProgress(CInt(sectionIndex / numberOfSections * 100))
            End If
        End While
        Finally
            Bdata2.dStgClose(fStgHandle)
        End Try

        'Ordering of the eval items
        _evaluationItems.SortByDisplayOrder()

        'Set file status to not dirty, needed to avoid a dialog popup when after OpenFile
        _isDirty = False

        Return 0 ' success
    End Function
#End Region

    ''' <summary>
    ''' Reads the HtmlPreview text of a method file without applying it. A file without
    ''' EvaluationMethod/Properties/HtmlPreview gives an empty string. On any error it shows the
    ''' dialog, closes the open file and returns an empty string.
    ''' </summary>
    Public Function GetPreviewTextHTML(ByVal mainForm As Form, ByVal templateFileName As String) As String
        Try
            Dim doc As New Xml.XmlDocument
            doc.XmlResolver = Nothing
            doc.Load(templateFileName)
            Dim node As Xml.XmlNode
            node = doc.SelectSingleNode(_NODE_EVALUATION_METHOD & "/" & _NODE_PROPERTIES & "/" & _NODE_PREVIEW)

            If node Is Nothing Then
                Return ""
            Else
                Return node.InnerText
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, ex)
            CloseFile()

            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Method load started by the user. Unless it is the default method, it asks before discarding
    ''' a dirty evaluation, then clears all items and custom report points. Exceptions from loading
    ''' or applying show the dialog and close the whole file.
    ''' </summary>
    Public Sub OpenMethod(ByVal mainForm As Form, ByVal templateFileName As String, ByVal defaultMethod As Boolean)
        Try
            If defaultMethod = False Then
                If RemoveAllEvalItemsQuestion() = False Then
                    Exit Sub
                End If
                RemoveEvaluation(True)
            End If

            Dim doc As New Xml.XmlDocument
            doc.XmlResolver = Nothing
            doc.Load(templateFileName)
            OpenMethod(doc, defaultMethod, Nothing)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, ex)
            CloseFile()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the evaluation (including custom report points), then creates one item per child of
    ''' EvaluationMethod/EvaluationItems through the matching creator and OpenFromMethod. Missing
    ''' creators and item errors are collected in errorMessages instead of stopping the loop.
    ''' Returns True only if every child produced an item; the failure dialog lists the messages
    ''' unless defaultMethod is set.
    ''' </summary>
    Private Function OpenMethod(ByVal document As Xml.XmlDocument, ByVal defaultMethod As Boolean, ByRef errorMessages As StringCollection) As Boolean
        Dim errorString As String = ""

        RemoveEvaluation(True)
        errorMessages = New StringCollection

        Dim progressForm As ApplyMethodProgressForm
        progressForm = New ApplyMethodProgressForm(_mainForm)
        Dim methodApplied As Boolean = True
        Try
            progressForm.Show()
            ' DoEvents lets the progress form paint before the item loop blocks the UI thread; the
            ' calls around OpenFromMethod do the same between items.
            Application.DoEvents()
            Dim node As Xml.XmlNode
            node = document.SelectSingleNode(_NODE_EVALUATION_METHOD & "/" & _NODE_EVALUATION_ITEMS)
            Dim itemsSection As New XmlSection(node)
            'Loop through the list of items in the method
            Dim totalNumberOfItems As Integer = itemsSection.GetChildNodes.Count
            Dim itemCount As Integer = 0
            For Each item As Xml.XmlNode In itemsSection.GetChildNodes
                Dim error_flg As Boolean = False

                'Open the evaluation item section
                Dim evaluationItemSection As New XmlSection(item)
                Dim name As String = evaluationItemSection.GetAttribute(_ATTRIBUTE_CLASS_NAME).Value

                'Create the evaluation item object
                Dim evalCreator As EvaluationItemCreator = _evaluationItemCreators.Item(name)
                If evalCreator Is Nothing Then
                    errorMessages.Add("Evaluation item type " & name & " is not available.")
                    methodApplied = False
                    ' A skipped child still counts toward progress, so the bar reaches 100 percent
                    ' at the last child.
                    itemCount += 1
                    Continue For
                End If
                Dim evalItem As EvaluationItemBase = evalCreator.CreateInstance
                evalItem.Initialize(evalCreator)

                Application.DoEvents()
                evalItem.OpenFromMethod(evaluationItemSection, defaultMethod, error_flg, errorString)
                Application.DoEvents()
                If error_flg Then
                    errorMessages.Add(errorString)
                Else
                    Dim originalName As String = evalItem.Name
                    Dim index As Integer = 1
                    Dim newName As String = originalName
                    ' Repeats until the name passes the silent check. Example: an item named Fit
                    ' while Fit already exists is tried as Fit, then Fit 2, then Fit 3, and the
                    ' first accepted name is kept.
                    Do While Not VerifyEvaluationItemName(evalItem, newName, "", True)
                        index += 1
                        newName = originalName & " " & index
                    Loop
                    evalItem.Name = newName
                    _evaluationItems.Add(evalItem)
                End If
                ' Once False, methodApplied stays False; an item with error_flg set is never added
                ' to the collection.
                methodApplied = methodApplied And Not error_flg
                itemCount += 1
                ' 100.0 makes the division Double; for example, 1 of 4 children gives 25.
                RaiseEvent FileIOProgress(CInt(itemCount / totalNumberOfItems * 100.0))
            Next
            'set the items display order according to their order in the method layout
            _evaluationItems.SortByDisplayOrder()
            'Result file opened
            RaiseEvent OnUpdateAllEvaluationItems()
        Finally
            If Not progressForm Is Nothing Then
                progressForm.Hide()
                progressForm.Close()
            End If
        End Try

        ' Default methods fail without a dialog; for methods the user chose, all messages are
        ' shown together in one text box.
        If Not methodApplied And Not defaultMethod Then
            Dim dlg As New TextBoxDialog
            Dim text As String = ""
            For Each error_msg As String In errorMessages
                text &= error_msg & vbNewLine & vbNewLine
            Next
            ' Each message is followed by two CR LF pairs. Dropping the last two characters
            ' removes the final pair, so the text ends with one line break.
            text = text.Substring(0, text.Length - 2)
            dlg.DoModal(_mainForm, "Evaluation Method Failure", text)
        End If

        Return methodApplied
    End Function

    ''' <summary>
    ''' Writes the current items as a method file: an XML declaration, then an EvaluationMethod root
    ''' holding Properties and EvaluationItems. Items go out in update order. An item that sets
    ''' excluded in SaveToMethod is left out without using up an index, so element names stay
    ''' consecutive. Errors while building show the dialog and nothing is written; errors from the
    ''' final Save reach the caller.
    ''' </summary>
    Public Sub SaveMethod(ByVal templateFileName As String)
        Dim doc As Xml.XmlDocument
        Try
            'Create the document root element
            doc = New Xml.XmlDocument
            Dim dec As Xml.XmlDeclaration = doc.CreateXmlDeclaration("1.0", "iso8859-1", String.Empty)
            Dim methodRoot As Xml.XmlElement
            methodRoot = doc.CreateElement(_NODE_EVALUATION_METHOD)

            'Store method related properties
            methodRoot.AppendChild(CreateMethodPropertiesXMLNode(doc))

            'Stores the layout
            Dim index As Integer = 0
            Dim itemsSection As New XmlSection("<EvaluationItems></EvaluationItems>")
            'Sort the evaluation items according to the update order 
            _evaluationItems.SortByUpdateOrder()

            For Each item As EvaluationItemBase In _evaluationItems
                'Create the evaluation item section
                Dim evaluationItemSection As New XmlSection("<EvaluationItem" & index & "></EvaluationItem" & index & ">")
                evaluationItemSection.AddAttribute("", _ATTRIBUTE_CLASS_NAME, item.ClassName)
                evaluationItemSection.AddAttribute("", _ATTRIBUTE_ASSEMBLY_NAME, item.GetType().Assembly.FullName)

                'Save the evaluation item info in the section
                Dim excluded As Boolean = False
                item.SaveToMethod(evaluationItemSection, excluded)
                If Not excluded Then
                    itemsSection.AddChildSection(evaluationItemSection)
                    index += 1
                End If
            Next

            'Restore to sort by display order
            _evaluationItems.SortByDisplayOrder()

            ' LoadXml replaces the document content with the items section. Appending
            ' doc.DocumentElement to methodRoot then moves it out of the document root, which
            ' leaves the document empty so methodRoot can become its single root.
            doc.LoadXml(itemsSection.ToXml())
            methodRoot.AppendChild(doc.DocumentElement)
            doc.AppendChild(methodRoot)
            ' The declaration can only be inserted once methodRoot is a child of the document,
            ' because InsertBefore needs that reference node in place.
            doc.InsertBefore(dec, methodRoot)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, ex)
            Exit Sub
        End Try

        'Write to template file
        doc.Save(templateFileName)
    End Sub

    ''' <summary>
    ''' Builds the Properties element. It marks the file as an evaluation method, records the user,
    ''' time, software name and version, and holds the HTML preview that GetPreviewTextHTML reads
    ''' back.
    ''' </summary>
    Private Function CreateMethodPropertiesXMLNode(ByVal xmlDocument As Xml.XmlDocument) As Xml.XmlNode
        Dim methodProperties As Xml.XmlElement
        methodProperties = xmlDocument.CreateElement(_NODE_PROPERTIES)

        Dim node As Xml.XmlElement
        node = xmlDocument.CreateElement("TypeName")
        node.InnerText = "Evaluation Method"
        methodProperties.AppendChild(node)

        node = xmlDocument.CreateElement("AllowPublish")
        node.InnerText = "True"
        methodProperties.AppendChild(node)

        node = xmlDocument.CreateElement("User")
        node.InnerText = Environment.UserName
        methodProperties.AppendChild(node)

        node = xmlDocument.CreateElement("Timestamp")
        ' Invariant culture keeps the timestamp format independent of the saving machine's
        ' regional settings.
        node.InnerText = DateTime.Now.ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo())
        methodProperties.AppendChild(node)

        node = xmlDocument.CreateElement("Software")
        node.InnerText = Application.ProductName
        methodProperties.AppendChild(node)

        node = xmlDocument.CreateElement("SoftwareVersion")
        node.InnerText = _applicationVersion
        methodProperties.AppendChild(node)

        node = xmlDocument.CreateElement("TemplateExtension")
        node.InnerText = "evalmethod"
        methodProperties.AppendChild(node)

        node = xmlDocument.CreateElement(_NODE_PREVIEW)
        node.InnerText = CreateMethodPreview()
        methodProperties.AppendChild(node)

        Return methodProperties
    End Function

    ''' <summary>
    ''' Joins each item's preview in display order. A separator follows an item that produced a
    ''' preview, unless that item is last in the collection. Items whose SaveToMethodPreview returns
    ''' False add nothing. It runs before SaveMethod switches to update order, so its own sort does
    ''' not affect the saved layout.
    ''' </summary>
    Private Function CreateMethodPreview() As String
        'Creates the text for "HtmlPreview" xml node in method xml file.

        Dim preview As String = ""

        _evaluationItems.SortByDisplayOrder()
        Dim n As Integer = 0
        Dim subPreview As String
        For Each item As EvaluationItemBase In _evaluationItems
            n += 1
            subPreview = ""
            If item.SaveToMethodPreview(subPreview) Then
                preview = preview & subPreview
                If n < _evaluationItems.Count Then
                    preview = preview & EvalItemPreviewGenerator.EvalItemSeparator
                End If
            End If
        Next

        Return preview
    End Function

    ''' <summary>
    ''' Opens the custom report points dialog, seeded with the data reader, modifier and current
    ''' settings; when the evaluation is dirty, the dialog shows a warning. If the user accepts, the
    ''' new settings are stored on the data manager, every item is updated with
    ''' UpdateType.ReportPoints and the evaluation is marked dirty. Cancelling changes nothing.
    ''' </summary>
    Public Sub CustomReportPoints()
        Try
            'Create the custom report points.
            Dim reportPointsHandler As New CustomReportPointsHandler

            Dim showingString As String
            If _isDirty Then
                showingString = "This action will change all evaluation using the edited custom report point(s)." + vbCrLf + vbCrLf + _
                                "Click Cancel to close the dialog and cancel the changes."
            Else
                showingString = ""
            End If

            'Set the initial settings for the custom report points dialog
            Dim reportPoints As CustomReportPoints = _
                reportPointsHandler.EditCustomReportPoints( _
                    GetDataReader, _
                    GetCustomRptDataModifier, _
                    _dataManager.CustomReportPoints)

            If reportPointsHandler.ShowCustomReportPoints(_mainForm, showingString) Then
                'Save the custom report points settings that changed be the user
                _dataManager.CustomReportPoints = reportPoints.GetSettings

                'Update evaluation items
                Update(UpdateType.ReportPoints)
                _isDirty = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, ex)
        End Try

    End Sub

    Public Sub KeywordTable(ByVal mainForm As Form)
        Dim showingString As String
        Dim reader As DataReader = GetDataReader()
        Dim modifier As KeywordTableDataModifier = GetKeywordTableDataModifier()

        Dim tableHandler As KeywordTableHandler = Nothing

        ' Every result file must report one of the two accepted processing units; the first one
        ' that does not stops the dialog from opening.
        For i As Integer = 1 To reader.NumberOfResultFiles
            If reader.GetEnvironmentVariableValue(i, EnvironmentVariableKeys.ProcessingUnit) <> _PROCESSING_UNIT_X100 And reader.GetEnvironmentVariableValue(i, EnvironmentVariableKeys.ProcessingUnit) <> _PROCESSING_UNIT_T100 Then
                Util.EvalMessageBox("Keyword Table is only available for Solrato X100 and Solrato T100 files.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Next

        'Inform the user if a new keyword will affect evaluation result
        If _isDirty Then
            showingString = "This action will delete all user-defined evaluation." + vbCrLf + vbCrLf + _
                "Click Cancel to close the Keyword Table dialog and save the evaluation session if you do not want to lose your work."
        Else
            showingString = ""
        End If

        Try
            ' tableHandler is always Nothing at this point, so each call creates a new handler.
            If (tableHandler Is Nothing) Then
                tableHandler = New KeywordTableHandler()
            End If
            tableHandler.EditKeywordTable(mainForm.Icon, showingString, reader, modifier)
            ' On OK, all items are removed but custom report points are kept (False).
            ' ResultFileOpened then reapplies the run-type method and shows the first item.
            If tableHandler.ShowKeywordTable(mainForm) = DialogResult.OK Then
                'Defer eval creation to first presentation of eval in client
                RemoveEvaluation(False)
                ResultFileOpened()
            End If
        Catch e As Exception
            ExceptionManager.Instance.ShowDialog(mainForm, e)
        End Try
    End Sub

    ''' <summary>
    ''' Prints with a keyword table built without an owner or a message; PublishedMode is always
    ''' False here.
    ''' </summary>
    Private Sub PrintKeywordTable(ByVal e As PrepareReportSectionEventArgs)
        Dim reader As DataReader = GetDataReader()
        Dim modifier As KeywordTableDataModifier = GetKeywordTableDataModifier()

        Dim table As New UI.KeywordTable(Nothing, "", reader, modifier, PublishedMode())
        table.Print(e)
    End Sub

#Region "Evaluation Item Management"

    ''' <summary>
    ''' Creates an item of the given class through its creator. If the class allows only one
    ''' instance and an item of that type already exists, that item is edited and returned instead
    ''' (Nothing if the edit is cancelled). A new item is shown before its name is checked; an
    ''' invalid name throws, and the Catch turns that into a dialog and Nothing, so the item is
    ''' never added. Only accepted items are added, sorted and announced.
    ''' </summary>
    Public Function CreateEvaluationItem(ByVal parent As Form, ByVal className As String) As EvaluationItemBase
        'try to create a new evaluation item
        Try
            Dim evalCreator As EvaluationItemCreator = _evaluationItemCreators.Item(className)
            If Not evalCreator.AllowMultipleInstances Then
                'Must implement a single instance case
                For Each item As EvaluationItemBase In _evaluationItems
                    ' Compares the runtime type name with the creator key, so the single-instance
                    ' rule relies on both being the same string.
                    If item.GetType().Name = className Then
                        'Edit only case
                        If Not item.OnEdit(parent) Then
                            Return Nothing
                        End If
                        Return item
                    End If
                Next item
            End If

            'create a instance of the evaluation item class
            Dim evalItem As EvaluationItemBase

            evalItem = evalCreator.CreateInstance
            evalItem.Initialize(evalCreator)

            'tell this item to create itself
            Dim creationCanceled As Boolean

            evalItem.OnCreate(parent, creationCanceled)
            If creationCanceled Then
                Return Nothing
            Else
                evalItem.OnShowResults(parent)
                If VerifyEvaluationItemName(evalItem, evalItem.Name, "", True) = False Then
                    Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
                End If

                'Add the created evaluation item to the items collections
                _evaluationItems.Add(evalItem)
                _evaluationItems.SortByDisplayOrder()
                _isDirty = True
                RaiseEvent OnNewEvaluationItem(evalItem.Name)
                Return evalItem
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(parent, ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the item's edit dialog. On confirmation it re-checks the possibly changed name,
    ''' re-sorts, and raises OnEditEvaluationItem with both old and new names. The item itself is
    ''' excluded from the duplicate check by identity, so keeping its name passes.
    ''' </summary>
    Public Function EditEvaluationItem(ByVal parent As Form, ByVal evaluationItemName As String) As Boolean
        'shows the edit dialog of an evaluation item
        Try
            Dim evalItem As EvaluationItemBase

            evalItem = _evaluationItems.Item(evaluationItemName)
            If Not evalItem.OnEdit(parent) Then
                Return False
            Else
                If VerifyEvaluationItemName(evalItem, evalItem.Name, "", True) = False Then
                    Throw New EvaluationManagementException( _
                            EvaluationManagementExceptionType.InvalidEvaluationItemName)
                End If

                _evaluationItems.SortByDisplayOrder()
                _isDirty = True
                RaiseEvent OnEditEvaluationItem(evaluationItemName, evalItem.Name)
                Return True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(parent, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Items created by a published method cannot be deleted, and any other item may refuse through
    ''' OnRemove(False). An accepted delete closes the item, removes it by name, marks the
    ''' evaluation dirty and announces the name.
    ''' </summary>
    Public Function DeleteEvaluationItem(ByVal parent As Form, ByVal evaluationItemName As String, ByVal silent As Boolean) As Boolean

        Try
            Dim evalItem As EvaluationItemBase = _evaluationItems.Item(evaluationItemName)

            If evalItem.CreatedByPublishedMethod Then
                Util.EvalMessageBox("This " & evalItem.ClassDisplayName & " is created by a Published Method and cannot be deleted.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            If Not evalItem.OnRemove(False) Then
                Return False
            Else
                evalItem.Close()
                _evaluationItems.Remove(evaluationItemName)
                _isDirty = True
                RaiseEvent OnRemoveEvaluationItem(evaluationItemName)
                Return True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(parent, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Renames the first item whose name equals oldName exactly (case-sensitive). Published-method
    ''' items, and locked items from a default method, are refused with a warning and an
    ''' InvalidEvaluationItemName exception, as is a new name that fails verification. The dirty
    ''' flag is set after the loop even when no item matched.
    ''' </summary>
    Public Sub ChangeEvaluationItemName(ByVal oldName As String, ByVal newName As String, _
                                        Optional ByVal silent As Boolean = True)
        For Each evalItem As EvaluationItemBase In _evaluationItems
            If evalItem.Name.Equals(oldName) Then

                If evalItem.CreatedByPublishedMethod Then
                    Util.EvalMessageBox("This " & evalItem.ClassDisplayName & " is created by a Published Method and cannot be renamed.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
                End If

                If evalItem.LockedFromDefaultMethod And evalItem.CreatedByDefaultMethod Then
                    Util.EvalMessageBox("This " & evalItem.ClassDisplayName & " is created by a Default Method and cannot be renamed.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
                End If

                If Not VerifyEvaluationItemName(evalItem, newName, "", silent) Then
                    Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
                End If

                evalItem.Name = newName
                evalItem.updateName()
                Exit For
            End If

        Next
        _isDirty = True
    End Sub

    ''' <summary>
    ''' Lets an item request its own removal; the request passes the same published-method and
    ''' OnRemove checks as a user delete.
    ''' </summary>
    Public Sub RemoveMe(ByVal parent As Form, ByVal evalItem As EvaluationItemBase)
        Dim name As String = evalItem.Name

        DeleteEvaluationItem(parent, name, True)
    End Sub

    ''' <summary>
    ''' An unsaved evaluation takes result file 1's name with the evaluation extension and forces
    ''' the save-as dialog. A .blr suffix, in any case, is replaced, so run1.BLR loses .BLR before
    ''' the extension is added, while run1.res keeps .res and gets the extension appended. A saved
    ''' evaluation reuses its own file name and skips the dialog.
    ''' </summary>
    Public Function CreateDefaultFileName(ByRef forceSaveAsDialog As Boolean) As String
        Dim fileName As String

        If Not _file.IsEvaluationFile Then
            fileName = GetDataReader().ResultFileName(1)
            If fileName.ToUpper.EndsWith(".blr".ToUpper) Then
                fileName = fileName.Substring(0, fileName.Length - ".blr".Length) + ".x100Eval"
            Else
                fileName += ".x100Eval"
            End If
            forceSaveAsDialog = True
        Else
            fileName = _file.EvaluationFileName
            forceSaveAsDialog = False
        End If
        Return fileName
    End Function

    ''' <summary>
    ''' Refreshes the environment variables written on save: application name and version, the
    ''' current user's full name, machine name, and OS platform and version. A plus-package install
    ''' adds a module count of 1 with its entry at index 1.
    ''' </summary>
    Private Sub UpdateEnvironmentVariables()
        _environmentVariables.UpdateValue(EnvironmentVariableKey.Application, _applicationName)
        _environmentVariables.UpdateValue(EnvironmentVariableKey.Version, _applicationVersion)
        _environmentVariables.UpdateValue(EnvironmentVariableKey.UserName, SecurityManager.Instance.CurrentUser.FullName)
        _environmentVariables.UpdateValue(EnvironmentVariableKey.SystemControllerId, Environment.MachineName)
        _environmentVariables.UpdateValue(EnvironmentVariableKey.OSType, Environment.OSVersion.Platform.ToString())
        _environmentVariables.UpdateValue(EnvironmentVariableKey.OSVersion, Environment.OSVersion.Version.ToString())

        If _isPlusPackage Then
            _environmentVariables.UpdateValue(EnvironmentVariableKey.ModuleCnt, "1")
            _environmentVariables.UpdateValue(EnvironmentVariableKey.ModuleInx, 1, "Plus Package")
        End If

        'Update the Updates
        Dim updates() As String = [Shared].SoftwareUpdates.Updates
        If Not updates Is Nothing Then
            _environmentVariables.UpdateValue(EnvironmentVariableKey.UpdateCnt, updates.Length.ToString)
            ' Updates are stored 1-based: updates(0) goes to index 1, and UpdateCnt holds the
            ' total.
            For i As Integer = 1 To updates.Length
                _environmentVariables.UpdateValue(EnvironmentVariableKey.UpdateInx, i, updates(i - 1))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes an EvaluationFile XML root holding the export section of each item that opts in, in
    ''' the collection's current order. Any error shows the dialog, and the file may then not be
    ''' written.
    ''' </summary>
    Public Sub ExportToXML(ByVal fileName As String)
        Try
            Dim root As XmlSection
            root = New XmlSection("<EvaluationFile></EvaluationFile>")

            'Iterate through all evaluation items and ask them to save themselfs
            For Each item As EvaluationItemBase In _evaluationItems
                If item.IncludeInExportToXML Then
                    root.AddChildSection(item.ExportToXML)
                End If
            Next

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(root.ToXml(True))
            doc.Save(fileName)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The first sheet holds file properties and the notebook, followed by one sheet per item that
    ''' opts in. Sheet names are item names with / and : replaced by spaces; for example, Fit 1/2
    ''' becomes Fit 1 2.
    ''' </summary>
    Public Sub ExportToExcel(ByVal fileName As String)
        'Iterate through all evaluation items and ask them to save themselfs
        Try
            Dim book As New ExcelWorkBook()
            Dim replaceChar() As Char = {"/"c, ":"c}
            Dim sheet As ExcelWorkSheet


            sheet = book.CreateWorkSheet(_FILE_PROPERTIES_REPORT_SECTION)

            ExportResultFileProperties(sheet)

            For Each item As EvaluationItemBase In _evaluationItems
                If item.IncludeInExportToExcel Then
                    Dim workSheetName As String = item.Name
                    For Each entry As Char In replaceChar
                        workSheetName = workSheetName.Replace(entry, " "c)
                    Next
                    sheet = book.CreateWorkSheet(workSheetName)
                    item.ExportToExcel(sheet)
                End If
            Next
            book.Save(fileName)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Help requests are only forwarded as the ShowHelpNavigatorWindow event, with the pages and
    ''' openIfClosed packed into the arguments.
    ''' </summary>
    Public Sub ShowHelpNavigator(ByVal owner As Form, ByVal contentPage As String, ByVal tutorialPage As String, ByVal openIfClosed As Boolean)
        RaiseEvent ShowHelpNavigatorWindow(owner, New HelpNavigatorEventArgs(contentPage, tutorialPage, openIfClosed))
    End Sub

    ''' <summary>
    ''' Errors from the lookup or from showing the results go to the exception dialog instead of the
    ''' caller.
    ''' </summary>
    Public Sub ShowEvaluationItem(ByVal MdiParent As Form, ByVal evaluationItemName As String)
        Try
            Dim evalItem As EvaluationItemBase

            evalItem = _evaluationItems.Item(evaluationItemName)
            evalItem.OnShowResults(MdiParent)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' These accessors delegate to the data manager, so they need an open file; after CloseFile
    ''' _dataManager is Nothing.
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
    ''' entryName is not used; the call forwards to the overload below, with silent defaulting to
    ''' False.
    ''' </summary>
    Public Function VerifyEvaluationItemName(ByVal evaluationItem As EvaluationItemBase, ByVal name As String, ByVal entryName As String, _
                                             Optional ByVal silent As Boolean = False) As Boolean
        Return VerifyEvaluationItemName(evaluationItem, name, silent)
    End Function

    ''' <summary>
    ''' Checks, in order, that the trimmed name is not empty, has at most EVALUATION_NAME_MAX_LENGTH
    ''' (30) characters, is not used by another item, and has no ! @ ; tab, line feed or carriage
    ''' return. The first failure returns False, with a message unless silent. Example: a
    ''' 31-character name fails the length check; renaming an item to its current name passes
    ''' because the found item is the same instance.
    ''' </summary>
    Public Function VerifyEvaluationItemName(ByVal evaluationItem As EvaluationItemBase, ByVal name As String, ByVal silent As Boolean) As Boolean
        Const INVALID_CHARACTERS As String = "!@;" + vbTab + vbLf + vbCr
        If name.Trim.Length = 0 Then
            If Not silent Then
                Util.EvalMessageBox("Name can not be empty.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return False
        End If

        ' Length is measured after trimming, but the uniqueness and character checks below use the
        ' untrimmed name.
        If name.Trim.Length > EVALUATION_NAME_MAX_LENGTH Then
            If Not silent Then
                Util.EvalMessageBox("Name too long. Enter a name using 1-" & EVALUATION_NAME_MAX_LENGTH & " characters.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return False
        End If

        'Name must be unique within within the evaluation
        Dim itemWithSameName As EvaluationItemBase = _evaluationItems.Item(name)
        If (Not itemWithSameName Is Nothing) AndAlso (itemWithSameName IsNot evaluationItem) Then
            If Not silent Then
                Util.EvalMessageBox("Name already in use. Enter a unique name.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return False
        End If

        'Name cannot contain any invalid characters
        Dim index As Integer = name.IndexOfAny(INVALID_CHARACTERS.ToCharArray())
        If index >= 0 Then
            If Not silent Then
                Util.DisplayInvalidCharactersErrorMessage("Name", INVALID_CHARACTERS)
            End If
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns baseName if it is accepted, otherwise the first of baseName 2, baseName 3, and so on
    ''' that passes the silent check; for example, with Report and Report 2 taken it returns Report
    ''' 3.
    ''' </summary>
    Public Function DefaultItemName(ByVal item As EvaluationItemBase, ByVal baseName As String) As String
        Dim n As Integer = 1
        Dim name As String
        While True
            name = baseName
            If n > 1 Then
                name = name & " " & n
            End If
            If VerifyEvaluationItemName(item, name, "", True) Then
                Exit While
            Else
                n += 1
            End If
        End While
        DefaultItemName = name
    End Function

#End Region


#Region "Report Table"
    ''' <summary>
    ''' Overwrites fileName with the report-table text of each item that opts in, in the
    ''' collection's current order. If the file cannot be created, the dialog is shown and nothing
    ''' is written. Write errors also show the dialog, and Finally closes the writer either way.
    ''' </summary>
    Public Sub ExportReportTable(ByVal fileName As String)
        Dim sw As StreamWriter
        Dim text As String = ""
        Try
            sw = New StreamWriter(fileName, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, ex)
            Exit Sub
        End Try

        Try
            For Each item As EvaluationItemBase In _evaluationItems
                If item.IncludeInExportRptTable() Then
                    ' The item fills text through the ByRef argument, and that text is written
                    ' unchanged.
                    item.ExportRptTable(text)
                    sw.Write(text)
                End If
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_mainForm, ex)
            Exit Sub
        Finally
            sw.Close()
        End Try
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Asks only when evaluation-level changes exist; a dirty data manager alone does not trigger
    ''' the question. Returns False only when the user chooses Cancel.
    ''' </summary>
    Private Function RemoveAllEvalItemsQuestion() As Boolean
        If Not _isDirty Then
            Return True
        End If

        If Util.EvalMessageBox("This action will delete all user-defined evaluation." + vbCrLf + _
        "Click Cancel and save the evaluation session if you do not want to lose your work.", _
        MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Gives each item OnRemove(True), closes it, then discards them all. With removeRpts, all
    ''' custom report points are also deleted: the current settings go through a report points
    ''' editor and the emptied settings are stored back on the data manager. Needs an open file for
    ''' the reader and modifier.
    ''' </summary>
    Private Sub RemoveEvaluation(ByVal removeRpts As Boolean)
        Dim reportPointsHandler As New CustomReportPointsHandler

        'Delete all evaluation items except keyword table and custom report points.
        For Each item As EvaluationItemBase In _evaluationItems
            item.OnRemove(True)
            item.Close()
        Next item

        _evaluationItems.Clear()

        If removeRpts Then
            Dim reportPoints As CustomReportPoints = _
                reportPointsHandler.EditCustomReportPoints( _
                    GetDataReader, _
                    GetCustomRptDataModifier, _
                    _dataManager.CustomReportPoints)


            reportPoints.DeleteAllCustomReportPoints()
            'Save the custom report points settings that changed be the user
            _dataManager.CustomReportPoints = reportPoints.GetSettings
        End If
    End Sub

#End Region


#Region "Status indication"

    ''' <summary>
    ''' Keys used by every file operation: each adds both indicators before the work and removes
    ''' them by key in a Finally block.
    ''' </summary>
    Private Const _STATUS_FILE_IO_TEXT As String = "FileIOText"
    Private Const _STATUS_FILE_IO_PROGRESS As String = "FileIOProgress"

    Public ReadOnly Property StatusIndicators() As StatusIndicatorCollection
        Get
            Return _statusIndicators
        End Get
    End Property

    Public Event StatusIndicatorAdded(ByVal indicator As StatusIndicatorItem)
    ''' <summary>
    ''' The three handlers forward collection events unchanged, so callers can subscribe to the
    ''' manager instead of the collection.
    ''' </summary>
    Private Sub _statusIndicators_NewIndicator(ByVal indicator As StatusIndicatorItem) Handles _statusIndicators.NewIndicator
        RaiseEvent StatusIndicatorAdded(indicator)
    End Sub

    Public Event StatusIndicatorChanged(ByVal indicator As StatusIndicatorItem)
    Private Sub _statusIndicators_IndicatorUpdated(ByVal indicator As StatusIndicatorItem) Handles _statusIndicators.IndicatorUpdated
        RaiseEvent StatusIndicatorChanged(indicator)
    End Sub

    Public Event StatusIndicatorRemoved(ByVal indicator As StatusIndicatorItem)
    Private Sub _statusIndicators_RemoveIndicator(ByVal indicator As StatusIndicatorItem) Handles _statusIndicators.RemoveIndicator
        RaiseEvent StatusIndicatorRemoved(indicator)
    End Sub

    ''' <summary>
    ''' Progress in percent, raised while saving, loading and applying methods.
    ''' </summary>
    Friend Event FileIOProgress(ByVal progress As Integer)

#End Region


#Region "Inter Evaluation Item communications"

    ''' <summary>
    ''' Passes the same itemData to ShareData of each item in turn, in the collection's current
    ''' order.
    ''' </summary>
    Public Sub GetSharedData(ByVal itemData As EvaluationItemData)
        For Each evaluationItem As EvaluationItemBase In _evaluationItems
            evaluationItem.ShareData(itemData)
        Next
    End Sub

#End Region


#Region "Properties"

    ''' <summary>
    ''' Upper bound on trimmed item names, used by VerifyEvaluationItemName and shown in its
    ''' message.
    ''' </summary>
    Private Const EVALUATION_NAME_MAX_LENGTH As Integer = 30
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
    ''' False while no file is open; otherwise True if either the data manager or the evaluation has
    ''' changes. The setter changes only the evaluation-level flag.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            If _dataManager Is Nothing Then
                'No result file is open.
                Return False
            Else
                Return _dataManager.Dirty Or _isDirty
            End If
        End Get
        Set(ByVal Value As Boolean)
            _isDirty = Value
        End Set
    End Property

    ''' <summary>
    ''' Picks the display name by source, in this priority: saved evaluation project item, project
    ''' item (its name, or Multiple results), evaluation file on disk, then the result file name or
    ''' Multiple result files. Example: two result files opened from disk with no evaluation file
    ''' give Multiple result files.
    ''' </summary>
    Public ReadOnly Property OpenFileName() As String
        Get
            If EvaluationProjectItemExist Then 'Only open from project or eval file saved in project
                Return _file.EvaluationProjectItem.Name
            ElseIf ProjectItemExist Then 'Only open from project
                If _dataManager.NumberOfResultFiles = 1 Then
                    Return _file.ProjectItem.Name
                Else
                    Return "Multiple results"
                End If
            ElseIf _file.IsEvaluationFile Then  'Opened directly from disk
                Return _file.EvaluationFileName
            ElseIf _dataManager.NumberOfResultFiles = 1 Then
                Return GetDataReader().ResultFileName(1)
            Else
                Return "Multiple result files"
            End If
        End Get
    End Property

    Public ReadOnly Property IsEvaluationFileOpenedAsReadOnly() As Boolean
        Get
            ' Reads the open file's flag, so a file must be open.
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

    Private Const _PROCESSING_UNIT_X100 As String = "SolratoX100"
    Private Const _PROCESSING_UNIT_T100 As String = "SolratoT100"

    ''' <summary>
    ''' True only if every loaded data manager reports one of the two accepted processing units, and
    ''' True when none is loaded; it is the same rule KeywordTable checks before opening its dialog.
    ''' </summary>
    Public ReadOnly Property KeywordTableAvailable() As Boolean
        Get
            For Each item As DataManagerItem In _dataManager.DataManagers
                If item.GetEnvironmentVariableValue(EnvironmentVariableKeys.ProcessingUnit) <> _PROCESSING_UNIT_X100 And item.GetEnvironmentVariableValue(EnvironmentVariableKeys.ProcessingUnit) <> _PROCESSING_UNIT_T100 Then
                    Return False
                End If
            Next
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Always False here; the value is passed on to keyword table printing.
    ''' </summary>
    Public ReadOnly Property PublishedMode() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property ProjectItemExist() As Boolean
        Get
            Dim existFlag As Boolean = False
            ' This and the project properties below read _file directly, so they need an open
            ' file.
            If Not _file.ProjectItem Is Nothing Then
                existFlag = True
            End If
            Return existFlag
        End Get
    End Property

    Public ReadOnly Property ProjectItem() As ProjectItem
        Get
            If Not _file.ProjectItem Is Nothing Then
                Return _file.ProjectItem
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property EvaluationProjectItemExist() As Boolean
        Get
            Dim existFlag As Boolean = False
            If Not _file.EvaluationProjectItem Is Nothing Then
                existFlag = True
            End If
            Return existFlag
        End Get
    End Property

    Public ReadOnly Property EvaluationProjectItem() As ProjectItem
        Get
            If Not _file.EvaluationProjectItem Is Nothing Then
                Return _file.EvaluationProjectItem
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Notifies items in update order, then restores display order, which the rest of the class
    ''' expects between calls.
    ''' </summary>
    Public Sub Update(ByVal type As UpdateType)
        _evaluationItems.SortByUpdateOrder()

        For Each item As EvaluationItemBase In _evaluationItems
            item.OnUpdate(type)
        Next

        _evaluationItems.SortByDisplayOrder()
    End Sub

#End Region

#Region "Print"
    Public Sub DefineFilePropertiesPrintSections(ByVal report As Solrato.Windows.Forms.ReportControl.ReportConfiguration)
        ' The three fixed sections are registered under their constant names; PrepareReportSection
        ' later recognises file properties and keyword table by display name.
        report.AddReportSection(_FILE_PROPERTIES_REPORT_SECTION, _FILE_PROPERTIES_REPORT_SECTION_DISPLAY, Nothing, True)
    End Sub

    Public Sub DefineAuditTrailPrintSections(ByVal report As Solrato.Windows.Forms.ReportControl.ReportConfiguration)
        report.AddReportSection(_STORAGE_AUDIT_TRAIL, _AUDIT_TRAIL_REPORT_SECTION_DISPLAY, Nothing, True)
    End Sub

    Public Sub DefineKeywordTablePrintSections(ByVal report As Solrato.Windows.Forms.ReportControl.ReportConfiguration)
        report.AddReportSection(_KEYWORD_TABLE_REPORT_SECTION, _KEYWORD_TABLE_REPORT_SECTION_DISPLAY, Nothing, True)
    End Sub

    Public Sub DefineEvaluationItemPrintSections(ByVal evaluationItemName As String, ByVal report As Solrato.Windows.Forms.ReportControl.ReportConfiguration)
        DefineEvaluationItemPrintSections(_evaluationItems.Item(evaluationItemName), report)
    End Sub

    ''' <summary>
    ''' Adds each print section marked Yes or InvisibleAndYes, and maps its display name to the item
    ''' in _printMap for PrepareReportSection. Hashtable.Add throws on a repeated key, so a display
    ''' name can be registered only once until PrintingFinished clears the map.
    ''' </summary>
    Public Sub DefineEvaluationItemPrintSections(ByVal evaluationItem As EvaluationItemBase, ByVal report As Solrato.Windows.Forms.ReportControl.ReportConfiguration)
        Dim printSections As ArrayList

        printSections = evaluationItem.PrintSections
        If Not printSections Is Nothing Then
            For Each printSection As PrintSection In printSections
                If printSection.Inclusion = PrintInclusionStatus.Yes Or printSection.Inclusion = PrintInclusionStatus.InvisibleAndYes Then
                    report.AddReportSection(printSection.SectionName, printSection.SectionDisplayName, Nothing, True)
                    _printMap.Add(printSection.SectionDisplayName, evaluationItem)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills one report section. File properties and keyword table are handled here; any other
    ''' display name is looked up in _printMap and printed by its item, with the item name as page
    ''' title. Header variables that the template contains are then filled: name and folder, print
    ''' time, software name and version, and instrument id.
    ''' </summary>
    Public Sub PrepareReportSection(ByVal e As PrepareReportSectionEventArgs, ByVal printTime As DateTime)
        Const gap As String = "      "

        Select Case e.ReportSection.DisplayName()
            Case _FILE_PROPERTIES_REPORT_SECTION_DISPLAY
                PrintFileProperties(e)
                e.Variables.SetVariable("PageHeader.Title", _FILE_PROPERTIES_REPORT_SECTION_DISPLAY)

            Case _KEYWORD_TABLE_REPORT_SECTION_DISPLAY
                PrintKeywordTable(e)
                e.Variables.SetVariable("PageHeader.Title", _KEYWORD_TABLE_REPORT_SECTION_DISPLAY)

            Case Else
                Dim evalItem As EvaluationItemBase
                evalItem = CType(_printMap.Item(e.ReportSection.DisplayName), EvaluationItemBase)
                e.Variables.SetVariable("PageHeader.Title", evalItem.Name)
                evalItem.Print(e)

        End Select

        'Common to all print sections
        If e.Variables.Contains("PageHeader.NameAndFolder") Then
            ' Only a saved evaluation has a name to show: a project-stored one shows project name
            ' and folder separated by the six-space gap, and a disk file shows its file name.
            If _file.IsEvaluationFile Then
                If EvaluationProjectItemExist Then
                    e.Variables.SetVariable("PageHeader.NameAndFolder", "Name: " & _file.EvaluationProjectName & gap & "Folder: " & _file.EvaluationProjectFolder)
                Else
                    e.Variables.SetVariable("PageHeader.NameAndFolder", _file.EvaluationFileName)
                End If
            Else
                e.Variables.SetVariable("PageHeader.NameAndFolder", "Unsaved evaluation")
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
    ''' Replaces the map, so the next print job can register the same display names again.
    ''' </summary>
    Public Sub PrintingFinished()
        _printMap = Nothing
        _printMap = New Hashtable
    End Sub

    ''' <summary>
    ''' Builds one RTF block from the evaluation file properties, then the notebook, then the result
    ''' file properties, and stores it in the EvalFileProperties variable.
    ''' </summary>
    Private Overloads Sub PrintFileProperties(ByVal e As PrepareReportSectionEventArgs)
        Dim rtfGen As New RTFGenerator()

        GetEvaluationFileProperties(rtfGen)
        rtfGen.AddText("Notebook", _noteBook)

        GetResultFileProperties(rtfGen)
        e.Variables.SetVariable("EvalFileProperties", rtfGen.GetRTF)

    End Sub

    ''' <summary>
    ''' Returns result file 1's instrument name, or an empty string if it has none. With several
    ''' files it returns Multiple as soon as a later file differs: names A, A, B give Multiple,
    ''' while A, A give A.
    ''' </summary>
    Private Function InstrumentIdForPrint() As String
        'To be sure that it is a result file and not a evaluation file
        Dim reader As DataReader = _dataManager.GetDataReader()
        Dim instrumentId As String = reader.GetEnvironmentVariableValue(1, EnvironmentVariableKeys.InstrumentName)

        If instrumentId Is Nothing Then
            Return ""
        End If

        If _dataManager.NumberOfResultFiles = 1 Then
            Return instrumentId
        Else
            For i As Integer = 2 To _dataManager.NumberOfResultFiles
                If reader.GetEnvironmentVariableValue(i, EnvironmentVariableKeys.InstrumentName) <> instrumentId Then
                    Return "Multiple"
                End If
            Next
            Return instrumentId
        End If

    End Function

#End Region

#Region "File properties"

    ''' <summary>
    ''' Both overloads choose the project or disk form of the evaluation properties, depending on
    ''' whether the evaluation is stored as a project item.
    ''' </summary>
    Public Function GetEvaluationFileProperties() As String
        Dim FileProperties As New FileProperties()
        If EvaluationProjectItemExist Then
            Return FileProperties.EvaluationFileProperties(_file, _environmentVariables, True, _file.EvaluationProjectItem)
        Else
            Return FileProperties.EvaluationFileProperties(_file, _environmentVariables, False, Nothing)
        End If
    End Function

    Public Sub GetEvaluationFileProperties(ByVal rtf As RTFGenerator)
        Dim FileProperties As New FileProperties()

        If EvaluationProjectItemExist Then
            FileProperties.EvaluationFileProperties(_file, _environmentVariables, rtf, True, _file.EvaluationProjectItem)
        Else
            FileProperties.EvaluationFileProperties(_file, _environmentVariables, rtf, False, Nothing)
        End If
    End Sub

    Public Function GetResultFileProperties() As StringCollection
        Dim FileProperties As New FileProperties()
        ' Result file properties differ depending on whether the results came from a project.
        Return FileProperties.ResultFileProperties(GetDataReader(), ProjectItemExist)
    End Function

    Public Sub GetResultFileProperties(ByVal rtfGen As RTFGenerator)
        Dim FileProperties As New FileProperties()
        FileProperties.ResultFileProperties(GetDataReader(), rtfGen, ProjectItemExist)
    End Sub

    ''' <summary>
    ''' Writes evaluation properties, the notebook and the result file properties into the given
    ''' sheet, and passes the evaluation project item when there is one.
    ''' </summary>
    Public Sub ExportResultFileProperties(ByVal worksheet As ExportToExcel.ExcelWorkSheet)
        Dim FileProperties As New FileProperties()
        If EvaluationProjectItemExist Then
            FileProperties.FilePropertiesToExcel( _
                GetDataReader(), _
                _file, _
                _environmentVariables, _
                _noteBook, _
                worksheet, _
                ProjectItemExist, _
                True, _
                Nothing, _
                _file.EvaluationProjectItem)
        Else
            FileProperties.FilePropertiesToExcel( _
                GetDataReader(), _
                _file, _
                _environmentVariables, _
                _noteBook, _
                worksheet, _
                ProjectItemExist, _
                False, _
                Nothing, _
                Nothing)
        End If
    End Sub

#End Region


#Region "Notebook properties"
    Public Property EvaluationFileNotebook() As String
        Get
            Return _noteBook
        End Get
        Set(ByVal Value As String)
            ' Assigning an equal value does not mark the evaluation dirty.
            If _noteBook <> Value Then
                _noteBook = Value
                _isDirty = True
            End If
        End Set
    End Property
#End Region

#Region "Help"
    Friend Enum HelpTopic
        AuditTrail
        AuditTrail_QuerySave
    End Enum

    Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic)
    End Sub
#End Region

#Region "Advanced result evaluation"

    ''' <summary>
    ''' Get number of statisics parameters you have access to.
    ''' </summary>
    Public Shared ReadOnly Property FitStatistics() As FitStatistics
        Get
            ' Holds the value from the latest constructor or SetFitStatistics call of any
            ' instance.
            Return _fitStatistics
        End Get
    End Property

    ''' <summary>
    ''' Renew instance of statistics parameters.
    ''' </summary>
    Public Sub SetFitStatistics( _
            newFitStatistics As FitStatistics)

        ' Passing the current value again does not trigger an update. The field is Shared, so
        ' the new statistics apply to every manager.
        If Not newFitStatistics = _fitStatistics Then
            'Load new settings
            _fitStatistics = newFitStatistics

            'Update evaluation items
            Update(UpdateType.FitStatistics)
        End If

    End Sub

#End Region

#Region "Plus/basic package"
    ''' <summary>
    ''' Plus or basic package installed?
    ''' </summary>
    Public Shared ReadOnly Property PlusPackage() As Boolean
        Get
            ' Set by the constructor; with several instances, the one constructed last decides.
            Return _isPlusPackage
        End Get
    End Property

#End Region
    ''' <summary>
    ''' Returns folder paths that end in a backslash. AppData is resolved once per process and kept
    ''' in the Static variable: with UsePrivateAppData set, it is a subfolder of the user's
    ''' application data folder; otherwise it is AppData under the startup folder. Because of that
    ''' cache, a changed setting only takes effect in a new process. System and Current are under
    ''' the startup folder, and any other value gives an empty string.
    ''' </summary>
    Public Shared Function GetSpecialFolder(ByVal folder As SpecialFolder) As String
        Select Case folder
            Case SpecialFolder.AppData
                Static AppPath As String = Nothing

                'Use users AppData folder instead of software installation folder
                If AppPath Is Nothing Then
                    Dim ConfigSection As XmlSection
                    ConfigSection = CType(ConfigurationManager.Instance.GetSection("UsePrivateAppData"), XmlSection)

                    If ConfigSection.GetBoolean() Then 'Should we store in AppData?
                        AppPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Solrato\X100\Evaluation")

                        ' CreateDirectory creates the folder and any missing parents, and does
                        ' nothing if they already exist.
                        Directory.CreateDirectory(AppPath)
                        AppPath += "\"

                    Else 'If not, use installation folder
                        AppPath = Application.StartupPath & "\AppData\"
                    End If

                End If

                Return AppPath

            Case SpecialFolder.System
                Return Application.StartupPath & "\System\"

            Case SpecialFolder.Current
                Return Application.StartupPath & "\"

        End Select

        Return ""
    End Function

#Region "Message from LayoutItem"

    ''' <summary>
    ''' Handles cycle include changes from the data manager. It builds a description such as
    ''' Excluded cycle 3 in file 2 when several result files are open, or Included cycle 3 when
    ''' there is only one.
    ''' </summary>
    Private Sub _dataManager_CycleIncludeStateChanged(ByVal fileNumber As Integer, _
                                                      ByVal cycleNumber As Integer, _
                                                      ByVal newIncludeState As Boolean) Handles _dataManager.CycleIncludeStateChanged
        Dim command As String
        If newIncludeState Then
            command = "Included"
        Else
            command = "Excluded"
        End If

        If _dataManager.NumberOfResultFiles > 1 Then
            Dim description As String = command & " cycle " & cycleNumber.ToString & " in file " & fileNumber.ToString
        Else
            Dim description As String = command & " cycle " & cycleNumber.ToString
        End If
    End Sub


#End Region

End Class
