Option Strict On
Option Explicit On 

Imports System.IO
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.DatabaseInterface.Enumerations
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.ProjectManagement
Imports Solrato.X100.SharedModules

Friend Class FileItem
    'A FileItem is basically a file in the logic of the software
    'At any time it can be in one of the following states:
    '- A raw data file (actual a specifically named folder) has been opened by the software
    '- An evaluation file has been opened by the software. In this state an actual file name 
    '  might or might not be known to the software
    '- The evaluation file of the above state has also been saved. In this state an actual file (name) is
    '  known to the software.

    Private _applicationName As String
    Private _applicationVersion As String
    Private _applicationMajorVersion As Integer
    Private _applicationMinorVersion As Integer
    Private _evaluationFileName As String
    Private _evaluationProjectName As String
    Private _evaluationProjectFolder As String
    Private WithEvents _dataManager As EvaluationDataManager
    Private WithEvents _evaluationManager As EvaluationManager
    Private _statusIndicatorText As StatusIndicatorItem
    Private _statusIndicatorProgress As StatusIndicatorItem
    Private _dataManagerProgress As Integer
    Private _transactionWriter As TransactedFileWriter
    Private _transactionReader As TransactedFileReader
    Private _evaluationProjectItem As ProjectItem
    Private _blrProjectItem As ProjectItem

    ''' <summary>
    ''' The class is compared case-insensitively on open and is written unchanged on save.
    ''' </summary>
    Private Const _COMPATIBILITY_CLASS As String = "X100 Evaluation File"
    Private Const _COMPATIBILITY_VERSION As Integer = 2


    Private Const _BLRCOMPATIBILITY_CLASS As String = "Result File"
    Private Const _BLRCOMPATIBILITY_VERSION As Integer = 12

    Friend Sub New(ByVal dataMan As EvaluationDataManager, _
                   ByVal evalMan As EvaluationManager, _
                   ByVal applicationName As String, _
                   ByVal applicationVersion As String, _
                   ByVal applicationMajorVersion As Integer, _
                   ByVal applicationMinorVersion As Integer)

        _dataManager = dataMan
        _evaluationManager = evalMan
        _applicationName = applicationName
        _applicationVersion = applicationVersion
        _applicationMajorVersion = applicationMajorVersion
        _applicationMinorVersion = applicationMinorVersion
    End Sub

    Friend Sub OpenResultFile(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem)
        OpenResultFile(fileName, statusIndicatorText, statusIndicatorProgress, Nothing)
    End Sub

    Friend Sub OpenResultFile(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem, ByVal projectItem As ProjectItem)
        _statusIndicatorText = statusIndicatorText
        _statusIndicatorText.Text = "Opening Solrato Result File..."
        _statusIndicatorProgress = statusIndicatorProgress
        _statusIndicatorProgress.Progress = 0
        ' The data manager covers 0-80 of the progress bar and the evaluation manager covers
        ' 80-100.
        _dataManagerProgress = 80

        _blrProjectItem = projectItem

        ' A missing project item or project is passed on as empty strings.
        If projectItem Is Nothing Then
            _dataManager.OpenResultFile(fileName, "", "")
        Else
            If projectItem.Project Is Nothing Then
                _dataManager.OpenResultFile(fileName, projectItem.Name, "")
            Else
                _dataManager.OpenResultFile(fileName, projectItem.Name, projectItem.Project.Name)
            End If
        End If

        ' This clears the evaluation file name, so IsEvaluationFile turns False until the work
        ' is saved. AppendResultFile keeps the current name.
        _evaluationFileName = ""
        _evaluationManager.ResultFileOpened()
        _statusIndicatorProgress.Progress = 100
    End Sub

    Friend Sub AppendResultFile(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem)
        AppendResultFile(fileName, statusIndicatorText, statusIndicatorProgress, Nothing)
    End Sub

    Friend Sub AppendResultFile(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem, ByVal projectItem As ProjectItem)
        _statusIndicatorText = statusIndicatorText
        _statusIndicatorText.Text = "Appending Solrato Result File..."
        _statusIndicatorProgress = statusIndicatorProgress
        _statusIndicatorProgress.Progress = 0
        _dataManagerProgress = 80

        If projectItem Is Nothing Then
            _dataManager.OpenResultFile(fileName, "", "")
        Else
            If projectItem.Project Is Nothing Then
                _dataManager.OpenResultFile(fileName, projectItem.Name, "")
            Else
                _dataManager.OpenResultFile(fileName, projectItem.Name, projectItem.Project.Name)
            End If
        End If

        _evaluationManager.ResultFileOpened()
        _statusIndicatorProgress.Progress = 100
    End Sub

    Friend Function OpenEvaluationFileAs(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem, ByRef errorMessage As String, Optional ByVal projectItem As ProjectItem = Nothing) As Boolean
        'The routine locks the file for write access. In case the file is already locked, a read-only snapshot is
        'opened instead after confirmation by the end-user. 
        'In case the file is saved and it is in write mode, it is the same file name being used. Therefore the client
        'can safely check if the file is IsFileReadOnly and act accordingly
        'In case the file is saved and it is in read mode it is unknown to the client if the same or a 
        'different file name will be used. 
        Try
            ' OpenExisting holds the file for writing while it stays open and copies it into the
            ' temporary file. Only one of _transactionWriter or _transactionReader gets set here,
            ' and OpenEvaluationFile reads whichever one's temporary file that is.
            _transactionWriter = New TransactedFileWriter(fileName, TransactedFileWriterModes.OpenExisting)
        Catch ex As TransactedFileException
            Try
                If Util.EvalMessageBox("The file is in use by another instance of the software." & vbLf & "Do you want to open a read-only snapshot of the file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then
                    ' This abort is raised inside the inner Try, so the handler just below
                    ' catches it and the caller receives FileLocked rather than
                    ' FileOpenAbortedByUser. The IOException path further down rethrows the
                    ' abort directly.
                    Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileOpenAbortedByUser)
                Else
                    _transactionReader = New TransactedFileReader(fileName)
                End If
            Catch ex1 As Exception
                Throw New FileIOException(FileIOExceptionType.FileLocked)
            End Try
            'File can not be opened in write mode. Open in read mode?
        Catch ex As UnauthorizedAccessException
            Try
                ' Without write access the read-only snapshot is opened without asking the
                ' user. IsFileReadOnly then reports True.
                _transactionReader = New TransactedFileReader(fileName)
            Catch ex1 As Exception
                Throw New FileIOException(FileIOExceptionType.UnauthorizedAccess)
            End Try
        Catch ex As DirectoryNotFoundException
            Throw New FileIOException(FileIOExceptionType.DirectoryNotFound)
        Catch ex As FileNotFoundException
            Throw New FileIOException(FileIOExceptionType.FileNotFound)
        Catch ex As IOException
            'File can not be opened in write mode. Open in read mode?
            If Util.EvalMessageBox("The file is in use by another instance of the software." & vbLf & "Do you want to open a read-only snapshot of the file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileOpenAbortedByUser)
            Else
                Try
                    _transactionReader = New TransactedFileReader(fileName)
                Catch ex1 As Exception
                    Throw New FileIOException(FileIOExceptionType.FileLocked)
                End Try
            End If
        Catch ex As Exception
            Throw New FileIOException(FileIOExceptionType.FileNotFound)
        End Try
        OpenEvaluationFile(fileName, statusIndicatorText, statusIndicatorProgress, projectItem)
        Return True
    End Function

    Private Sub OpenEvaluationFile(ByVal fileName As String, _
                                  ByVal statusIndicatorText As StatusIndicatorItem, _
                                  ByVal statusIndicatorProgress As StatusIndicatorItem, _
                                  ByVal projectItem As ProjectItem)

        Dim storageFileHandle As Integer
        Dim tempFileHandle As Integer
        Dim compatibilityClass As String
        Dim version As Integer
        Dim bdeCode As Integer

        _statusIndicatorText = statusIndicatorText
        _statusIndicatorText.Text = "Opening Solrato X100 Evaluation File..."
        _statusIndicatorProgress = statusIndicatorProgress
        _statusIndicatorProgress.Progress = 0
        _dataManagerProgress = 50
        _evaluationProjectItem = projectItem

        'Open the Solrato Storage File
        If _transactionWriter IsNot Nothing Then
            storageFileHandle = Bdata2.dStgFileOpen(_transactionWriter.TempFileName, -1, 0)
        ElseIf _transactionReader IsNot Nothing Then
            storageFileHandle = Bdata2.dStgFileOpen(_transactionReader.TempFileName, -1, 0)
        End If

        'Check for errors
        If storageFileHandle = 0 Then
            bdeCode = Bdata2.dGetLastErr
            If bdeCode = -46 Or bdeCode = -45 Then
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileIsIncompatibleFormat)
            End If
            Throw New Solrato.Data.EvaluationDataManagement.DataManagementException(bdeCode)
        End If

        Try
            'If we arrive here we have an open storage file
            tempFileHandle = storageFileHandle

            'Check for the correct evaluation software and version to make sure we can open the file
            'Start with reading the compatability information
            compatibilityClass = Space(1024)
            bdeCode = Bdata2.dStgFileGetCompability(tempFileHandle, compatibilityClass, Len(compatibilityClass), version)

            ' A non-negative return is taken as the length of the class text in the 1024-space
            ' buffer. A negative return means the file carries no compatibility information.
            If bdeCode < 0 Then
                'If GetCompatability returns a negative number then the compatability information is not available and yet valid
                'This mainly applies to all dplot files created with version 5.0 or lower of the evaluation software
                'These file will in old version still open but instead of checking compatibility information we think of the
                'BdeCode as a bdeCode and assume the file is in lowest possible version.
                compatibilityClass = ""
                ' This large version only matters if the class check passes. With the empty
                ' class set just above, that check never passes.
                version = &HFFFFF
            Else
                'The first (bdeCode) characters of compatibilityClass constitutes the compatibility information
                compatibilityClass = Microsoft.VisualBasic.Left(compatibilityClass, bdeCode)
            End If

            If compatibilityClass.ToUpper <> _COMPATIBILITY_CLASS.ToUpper Then
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileIsIncompatibleFormat)
            End If
            ' The emptied class always fails the check above, so a file without compatibility
            ' information is rejected as incompatible format before this version test runs.
            ' Files saved with a version at or below _COMPATIBILITY_VERSION are accepted.
            If version > _COMPATIBILITY_VERSION Then
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileIsIncompatibleVersion)
            End If

            'Read the datalibrary (if there is one)
            _dataManager.OpenEvaluationFile(tempFileHandle)

            'Read in the evaluation objects
            bdeCode = _evaluationManager.OpenEvaluationManager(tempFileHandle)

            If bdeCode <> 0 Then
                Throw New Solrato.Data.EvaluationDataManagement.DataManagementException(bdeCode)
            End If

            'Reading in evaluation file went fine, so this is now an known evaluation file
            _evaluationFileName = fileName
            If _evaluationProjectItem IsNot Nothing Then
                _evaluationProjectName = _evaluationProjectItem.Name
                If _evaluationProjectItem.Project Is Nothing OrElse _evaluationProjectItem.Project.Name Is Nothing Then
                    _evaluationProjectFolder = ""
                Else
                    _evaluationProjectFolder = _evaluationProjectItem.Project.Name
                End If
            End If

            'Open the first evaluation object
            _evaluationManager.OpenFirstEvalutionItem()

        Finally
            'Now we can close the storage file
            bdeCode = Bdata2.dStgFileClose(storageFileHandle)
        End Try
    End Sub

    Friend Function SaveEvaluationFileAs(ByVal project As Project, ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem, ByRef errorMessage As String) As Boolean
        Dim transactionWriter As TransactedFileWriter
        Try
            'First create a project item if this is a blr file transformation
            If _blrProjectItem IsNot Nothing Then
                _evaluationProjectItem = New ProjectItem(project, Nothing, fileName, _blrProjectItem.MetaDataList, ProjectItemType.ItemGroup)
            End If

            If Not _evaluationProjectItem Is Nothing Then
                ' For a project item the data goes to the item's temporary file rather than to
                ' the name that was passed in. That temporary name also becomes
                ' _evaluationFileName.
                fileName = _evaluationProjectItem.GetData.TempFileName
            End If

            'Open a temporary transacted file
            If _transactionWriter Is Nothing Then
                'New file
                transactionWriter = New TransactedFileWriter(fileName, TransactedFileWriterModes.CreateAlways)
            Else
                ' Full paths are compared case-insensitively, so relative and absolute
                ' spellings of the same file count as a plain Save. That Save reuses the open
                ' writer.
                If String.Compare(System.IO.Path.GetFullPath(fileName), System.IO.Path.GetFullPath(_transactionWriter.DestinationFile), True) = 0 Then
                    'Save file
                    transactionWriter = _transactionWriter
                    ' Clear the field so the release step below does not close the writer that
                    ' is being kept for this save.
                    _transactionWriter = Nothing
                Else
                    'Save As
                    transactionWriter = New TransactedFileWriter(fileName, TransactedFileWriterModes.CreateAlways)
                End If
            End If

            _evaluationFileName = fileName

            'Release the current writer
            If Not _transactionWriter Is Nothing Then
                _transactionWriter.Close()
                _transactionWriter = Nothing
            End If

            'Release the current reader
            If Not _transactionReader Is Nothing Then
                _transactionReader.Close()
                _transactionReader = Nothing
            End If

            ' From here on the item holds exactly one writer and no reader, so a snapshot
            ' opened read-only becomes writable after Save As.
            _transactionWriter = transactionWriter
        Catch ex As UnauthorizedAccessException
            Throw New FileIOException(FileIOExceptionType.UnauthorizedAccess)
        Catch ex As Solrato.X100.DatabaseInterface.DatabaseInterfaceException
            ' Database errors from creating the project item pass through unchanged. Every
            ' other failure apart from access denial is reported as FileLocked.
            Throw
        Catch ex As Exception
            Throw New FileIOException(FileIOExceptionType.FileLocked)
        End Try

        SaveEvaluationFileAs = SaveEvaluationFile(fileName, statusIndicatorText, statusIndicatorProgress, errorMessage)
    End Function


    Public Function SaveEvaluationFile(ByVal fileName As String, _
                                      ByVal statusIndicatorText As StatusIndicatorItem, _
                                      ByVal statusIndicatorProgress As StatusIndicatorItem, _
                                      ByRef errorMessage As String) As Boolean

        'Saving an existing file (the default filename is the current evaluation file name)

        Dim storageFileHandle As Integer

        _statusIndicatorText = statusIndicatorText
        _statusIndicatorText.Text = "Saving Solrato X100 Evaluation File..."
        _statusIndicatorProgress = statusIndicatorProgress
        _statusIndicatorProgress.Progress = 0
        _dataManagerProgress = 50


        If fileName.Trim.Length = 0 Then
            'No filename known so use the current evaluation file name
            fileName = _evaluationFileName
        End If

        ' An empty name with no current evaluation file fails with a fixed code instead of
        ' throwing.
        If fileName.Trim.Length = 0 Then
            'No file name provided/known - not expected path
            errorMessage = "BDE = " & -52
            Return False
        End If

        Try
            'Open the temporary Solrato Storage File
            Dim bdeCode As Integer
            storageFileHandle = 0
            ' This needs _transactionWriter set, which happens in OpenEvaluationFileAs (write
            ' mode) or SaveEvaluationFileAs.
            _transactionWriter.BeginTransaction()

            storageFileHandle = Bdata2.dStgFileCreate(_transactionWriter.TempFileName, -1)
            If storageFileHandle = 0 Then
                errorMessage = "BDE = " & Bdata2.dGetLastErr
                Return False
            End If

            Try
                'We got this far so save the evaloation file to disc
                bdeCode = Bdata2.dStgFileSetAppInfo(storageFileHandle, "X100Eval", _
                                                    _applicationMajorVersion * 256 + _applicationMinorVersion)
                If bdeCode <> 0 Then
                    errorMessage = "FileItem:SaveEvaluationFile dStgFileSetAppInfo returned BDE=" & bdeCode
                    Return False
                End If

                bdeCode = Bdata2.dStgFileSetCompability(storageFileHandle, _COMPATIBILITY_CLASS, _COMPATIBILITY_VERSION)
                If bdeCode <> 0 Then
                    errorMessage = "FileItem:SaveEvaluationFile dStgFileSetCompability returned BDE=" & bdeCode
                    Return False
                End If

                'Save the current datalibrary
                _dataManager.SaveEvaluationFile(storageFileHandle)

                'Save the evaluation data
                bdeCode = _evaluationManager.SaveEvaluationManager(storageFileHandle)

                If bdeCode <> 0 Then
                    errorMessage = "FileItem:SaveEvaluationFile EvaluationManager.SaveEvaluationManager returned BDE = " & bdeCode
                    Return False
                End If

                'Save the storage file
                bdeCode = Bdata2.dStgFileSave(storageFileHandle, 0, "")
                If bdeCode <> 0 Then
                    Bdata2.dStgClose(storageFileHandle)
                    errorMessage = "BDE = " & Bdata2.dGetLastErr
                    Return False
                End If

            Finally
                'Now we can close the storage file
                bdeCode = Bdata2.dStgFileClose(storageFileHandle)
                If bdeCode <> 0 Then
                    errorMessage = "BDE = " & Bdata2.dGetLastErr
                End If
            End Try

            'If everything went OK so far do the final transaction stuff
            _transactionWriter.EndTransaction(TransactionEndTypes.CommitTransaction)
        Catch
            ' Any exception aborts the transaction and is rethrown to the caller.
            _transactionWriter.EndTransaction(TransactionEndTypes.AbortTransaction)
            Throw
        Finally
            ' A Return False above leaves the begun transaction open: it is rolled back here.
            If _transactionWriter.TransactionActive Then
                _transactionWriter.EndTransaction(TransactionEndTypes.AbortTransaction)
            End If
        End Try

        ' This runs only after a committed save.
        If Not _evaluationProjectItem Is Nothing Then
            _evaluationProjectItem.SetData()
            _evaluationProjectItem.Save()
            ' the project of which the _EvaluationProject is part could have changed...
            _evaluationProjectName = _evaluationProjectItem.Name
            _evaluationProjectFolder = If(_evaluationProjectItem.Project Is Nothing, "", _evaluationProjectItem.Project.Name)
        End If

        ' The dirty flag is cleared only when every step succeeded. Any early Return False
        ' leaves it set.
        _evaluationManager.IsDirty = False

        Return True
    End Function


    Friend Sub CloseFile()

        If Not _transactionWriter Is Nothing Then
            _transactionWriter.Close()
            _transactionWriter = Nothing
        End If

        If Not _transactionReader Is Nothing Then
            _transactionReader.Close()
            _transactionReader = Nothing
        End If

        ' Setting the WithEvents fields to Nothing detaches their progress handlers. After
        ' this the item cannot open or save again.
        _dataManager = Nothing
        _evaluationManager = Nothing
        _statusIndicatorText = Nothing
        _statusIndicatorProgress = Nothing

    End Sub

    Friend ReadOnly Property IsFileReadOnly() As Boolean
        Get
            ' True while only a read-only snapshot of the file is held.
            IsFileReadOnly = _transactionReader IsNot Nothing
        End Get
    End Property

    Friend ReadOnly Property IsEvaluationFile() As Boolean
        Get
            IsEvaluationFile = (_evaluationFileName <> "")
        End Get
    End Property

    Friend ReadOnly Property EvaluationFileName() As String
        Get
            EvaluationFileName = _evaluationFileName
        End Get
    End Property

    Friend ReadOnly Property EvaluationProjectName() As String
        Get
            EvaluationProjectName = _evaluationProjectName
        End Get
    End Property

    Friend ReadOnly Property EvaluationProjectFolder() As String
        Get
            EvaluationProjectFolder = _evaluationProjectFolder
        End Get
    End Property

    Friend ReadOnly Property EvaluationProjectItem() As ProjectItem
        Get
            EvaluationProjectItem = _evaluationProjectItem
        End Get
    End Property

    Friend ReadOnly Property ProjectItem() As ProjectItem
        Get
            ProjectItem = _blrProjectItem
        End Get
    End Property

    Private Sub _dataManager_FileIOProgress(ByVal progress As Integer) Handles _dataManager.FileIOProgress
        ' The data manager's 0-100 progress fills the first _dataManagerProgress percent of
        ' the bar. With a share of 50, progress 40 shows 20.
        _statusIndicatorProgress.Progress = CInt(progress / 100 * _dataManagerProgress)
        ' This processes pending window messages so the status bar repaints during long file
        ' operations on the UI thread. User input can also be handled before the operation
        ' finishes.
        Application.DoEvents()
    End Sub

    Private Sub _evaluationManager_FileIOProgress(ByVal progress As Integer) Handles _evaluationManager.FileIOProgress
        ' The evaluation manager fills the rest of the bar. With a share of 50, progress 40
        ' shows 70. With a share of 80, progress 50 shows 90.
        _statusIndicatorProgress.Progress = CInt((100 - _dataManagerProgress) / 100 * progress + _dataManagerProgress)
        Application.DoEvents()
    End Sub

End Class
