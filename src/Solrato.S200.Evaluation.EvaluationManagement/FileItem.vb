' Opens and saves the program's result files and evaluation files by combining Bdata2 storage
' calls with an EvaluationDataManager and an EvaluationManager. A result file is opened through a
' Bdata2 handle and checked for compatibility, then loaded by the data manager using its file
' name. An evaluation file is held either by a TransactedFileWriter (editable) or by a
' TransactedFileReader (read-only snapshot); its temp file is opened as storage and read by the
' data manager first, then the evaluation manager. Saving writes a fresh storage into the writer's
' temp file inside a transaction that is committed only when every step succeeds. Each operation
' stores its status items, and the progress events from both managers are blended into one bar
' split by _dataManagerProgress.
#Region "imports"
Imports Solrato.Data.EvaluationDataManagement.UI
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.[Shared]
Imports Solrato.Framework
Imports Solrato.IO
Imports System.IO
Imports System.Windows.Forms

#End Region

''' <summary>
''' Holds two flags for an Excel export check; both default to True, so a new instance allows the
''' export and allows it to continue.
''' </summary>
Public Class ExcelExportValidationResult

    Public Property IsDataSmallEnoughToExportInExcel As Boolean = True
    Public Property IsContinueExport As Boolean = True

End Class

''' <summary>
''' Exception whose base class keeps the type as the enum member's name string; the shadowing Type
''' property parses that name back into the enum.
''' </summary>
Public Class FileIOException
    Inherits Solrato.ExceptionManagement.SolratoException

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal type As FileIOExceptionType)
        MyBase.New(type.ToString)
    End Sub

    Public Sub New(ByVal type As FileIOExceptionType, ByVal exception As Exception)
        MyBase.New(type.ToString, exception)
    End Sub

    Public Sub New(ByVal type As FileIOExceptionType, ByVal arguments As String())
        MyBase.New(type.ToString, arguments)
    End Sub


#End Region

#Region "Public overloads/hides"

    ''' <summary>
    ''' Hides the base string Type with the enum value, parsed case-insensitively, so it reverses
    ''' the type.ToString stored by the typed constructors.
    ''' </summary>
    Public Shadows ReadOnly Property Type() As FileIOExceptionType
        Get
            Dim retVal As FileIOExceptionType
            ' retVal is used only for GetType; a default-valued enum variable still reports the
            ' enum type to Parse.
            retVal = [Enum].Parse(retVal.GetType, MyBase.Type, True)
            Return retVal
        End Get
    End Property

#End Region

End Class


''' <summary>
''' Owns the file handles and transactions for one evaluation session and sends loading and saving
''' to the two managers given at construction.
''' </summary>
Friend Class FileItem

#Region "Private Fields"

    Private _applicationName As String
    Private _applicationVersion As String
    Private _applicationMajorVersion As Integer
    Private _applicationMinorVersion As Integer
    Private _evaluationFileName As String

#End Region


#Region "Private Properties"

    ''' <summary>
    ''' Declared WithEvents so the FileIOProgress handlers at the end receive events from the
    ''' assigned instances; CloseFile sets both to Nothing, which detaches the handlers.
    ''' </summary>
    WithEvents _dataManager As EvaluationDataManager
    WithEvents _evaluationManager As EvaluationManager

#End Region

#Region "Private Fields"
    Private _statusIndicatorText As StatusIndicatorItem
    Private _statusIndicatorProgress As StatusIndicatorItem
    ''' <summary>
    ''' Share of the progress bar, out of 100, given to the data manager phase; each open or save
    ''' sets it before any progress events arrive.
    ''' </summary>
    Private _dataManagerProgress As Integer
#End Region

#Region "Constructors"
    Friend Sub New(ByVal dataMan As EvaluationDataManager, ByVal evalMan As EvaluationManager, ByVal applicationName As String, ByVal applicationVersion As String, ByVal applicationMajorVersion As Integer, ByVal applicationMinorVersion As Integer)
        _dataManager = dataMan
        _evaluationManager = evalMan

        _applicationName = applicationName
        _applicationVersion = applicationVersion
        _applicationMajorVersion = applicationMajorVersion
        _applicationMinorVersion = applicationMinorVersion
    End Sub
#End Region

#Region "Constants"
    'update this version whenever we create a file that is not compatible with earlier versions of the software
    Private Const _COMPATIBILITY_CLASS As String = "S200 Evaluation File"
    ''' <summary>
    ''' Written by save; on open, a file whose stored maximum version is above this value is
    ''' rejected.
    ''' </summary>
    Private Const _COMPATIBILITY_VERSION As Integer = 5

    ''' <summary>
    ''' Result files must carry this class (compared case-insensitively) and a maximum version no
    ''' greater than 12.
    ''' </summary>
    Private Const _BLRCOMPATIBILITY_CLASS As String = "Result File"
    Private Const _BLRCOMPATIBILITY_VERSION As Integer = 12

#End Region

#Region "Friend Methods - Open/Save"

#Region "Result File"

    ''' <summary>
    ''' Validates the file through the private overload, which leaves a handle open, loads it
    ''' through the data manager by name, and then closes the handle. Returns False only when the
    ''' overload yields no value; every other failure throws. Clearing _evaluationFileName makes
    ''' IsEvaluationFile False.
    ''' </summary>
    Friend Function OpenResultFile(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem) As Boolean
        _statusIndicatorText = statusIndicatorText
        _statusIndicatorText.Text = "Opening Solrato Result File..."
        _statusIndicatorProgress = statusIndicatorProgress
        _statusIndicatorProgress.Progress = 0

        ' With 80, data manager events fill 0–80 and evaluation manager events fill 80–100.
        _dataManagerProgress = 80

        Dim RFHandle As Integer
        Dim openedHandle As Integer? = OpenResultFile(fileName)

        If Not openedHandle.HasValue Then
            Return False
        End If

        RFHandle = openedHandle.Value
        ' The handle stays open while the data manager loads; Finally closes it even when that
        ' load throws.
        Try
            _dataManager.OpenResultFile(fileName, "", "")
            _evaluationFileName = ""
        Finally
            Bdata2.dRFClose(RFHandle)
        End Try

        ' Reached only after a successful load, so the evaluation manager is notified only of
        ' result files that opened.
        _evaluationManager.ResultFileOpened()
        _statusIndicatorProgress.Progress = 100
        Return True
    End Function

    ''' <summary>
    ''' Unlike OpenResultFile, this does no compatibility check, opens no handle and sends no
    ''' ResultFileOpened notification; the data manager gets the whole progress bar.
    ''' </summary>
    Friend Sub AppendResultFile(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem)
        _statusIndicatorText = statusIndicatorText
        _statusIndicatorText.Text = "Appending Solrato Result File..."
        _statusIndicatorProgress = statusIndicatorProgress
        _statusIndicatorProgress.Progress = 0

        _dataManagerProgress = 100

        'will throw exception if unable to import the result file, note this exception should be caught by the caller
        _dataManager.OpenResultFile(fileName, "", "")
    End Sub

    ''' <summary>
    ''' On success returns an open handle that the caller must close. On a class or version mismatch
    ''' it closes the handle itself before throwing.
    ''' </summary>
    Private Function OpenResultFile(ByVal fileName As String) As Integer?
        Dim maxCompVersion As Integer
        Dim compclassString As String
        Dim RFHandle As Integer
        Dim result As Integer

        result = Bdata2.dRFOpen(RFHandle, fileName, 1)

        _statusIndicatorProgress.Progress = 1

        If result = 0 Then

            ' Space(1024) makes a buffer for the call; a non-negative result is the character
            ' count and is used to trim the buffer.
            compclassString = Space(1024)
            result = Bdata2.dRFFileGetCompability(RFHandle, compclassString, Len(compclassString), maxCompVersion)
            ' If the query fails the class becomes empty, so the class check below rejects the
            ' file before the version is looked at.
            If result < 0 Then
                compclassString = ""
                maxCompVersion = 1048575
            Else
                compclassString = Left(compclassString, result)
            End If

            If compclassString.ToUpper <> _BLRCOMPATIBILITY_CLASS.ToUpper Then
                Bdata2.dRFClose(RFHandle)
                Throw New DataManagementException(DataManagementExceptionType.IncompatibleResultFile)
            End If

            If maxCompVersion > _BLRCOMPATIBILITY_VERSION Then
                Bdata2.dRFClose(RFHandle)
                Throw New DataManagementException(DataManagementExceptionType.ResultfileUpdateNeeded)
            End If

            Return RFHandle

        ElseIf result = -73 Then
            ' Nothing in an Integer? function returns no value, so the public OpenResultFile
            ' returns False for this code instead of throwing.
            Return Nothing

        ElseIf result = -52 Or result = -48 Then
            Throw New DataManagementException(DataManagementExceptionType.FileLockedByOtherProcess)
        ElseIf result = -46 Or result = -45 Then
            Throw New DataManagementException(DataManagementExceptionType.IncompatibleSoftwareVersion)
        ElseIf result = -42 Then
            Throw New DataManagementException(DataManagementExceptionType.DirectoryNotFound)
        Else
            ' Any other code is passed unchanged into DataManagementException.
            Throw New DataManagementException(result)
        End If

    End Function

#End Region

#Region "Evaluation File"

#Region "Open"
    ''' <summary>
    ''' The writer means the file is held open for editing; the reader means a read-only snapshot.
    ''' IsFileReadOnly tests only the reader.
    ''' </summary>
    Private _transactionWriter As TransactedFileWriter
    Private _transactionReader As TransactedFileReader

    ''' <summary>
    ''' Gets a writer, or falls back to a reader, and then loads from the temp file. Always returns
    ''' True; failures surface as exceptions.
    ''' </summary>
    Friend Function OpenEvaluationFileAs(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem, ByVal openFileAsReadOnly As Boolean, ByVal isKineticSummary As Boolean, ByRef errorMessage As String) As Boolean
        Try
            If openFileAsReadOnly Then
                _transactionReader = New TransactedFileReader(fileName)
            Else
                _transactionWriter = New TransactedFileWriter(fileName, TransactedFileWriterModes.OpenExisting)
            End If
        Catch ex As TransactedFileException
            If Util.EvalMessageBox("The file is in use by another instance of the software." & vbLf & "Do you want to open a read-only snapshot of the file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Try
                    _transactionReader = New TransactedFileReader(fileName)
                Catch e As Exception
                    Throw New FileIOException(FileIOExceptionType.FileLocked)
                End Try
            Else
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileOpenAbortedByUser)
            End If
        Catch ex As UnauthorizedAccessException
            Try
                _transactionReader = New TransactedFileReader(fileName)
            Catch e As Exception
                Throw New FileIOException(FileIOExceptionType.UnauthorizedAccess)
            End Try
        Catch ex As DirectoryNotFoundException
            Throw New FileIOException(FileIOExceptionType.DirectoryNotFound)
        Catch ex As FileNotFoundException
            Throw New FileIOException(FileIOExceptionType.FileNotFound)
        Catch ex As IOException
            If Util.EvalMessageBox("The file is in use by another instance of the software." & vbLf & "Do you want to open a read-only snapshot of the file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Try
                    _transactionReader = New TransactedFileReader(fileName)
                Catch e As Exception
                    Throw New FileIOException(FileIOExceptionType.FileLocked)
                End Try
            Else
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileOpenAbortedByUser)
            End If
        Catch ex As Exception
            Throw New FileIOException(FileIOExceptionType.FileNotFound)
        End Try

        OpenEvaluationFile(fileName, statusIndicatorText, statusIndicatorProgress, isKineticSummary)
        Return True

    End Function

    ''' <summary>
    ''' Reads the compatibility stamp from an already open storage, checks it, and then loads both
    ''' managers from the same handle. The caller keeps ownership of the handle and must close it.
    ''' </summary>
    Friend Sub OpenEvaluationFileFromStorage(ByVal storageHandle As Integer, ByVal statusIndicatorText As StatusIndicatorItem, _
        ByVal statusIndicatorProgress As StatusIndicatorItem, ByVal isKineticSummary As Boolean)

        Dim iIsDataOK As Integer
        Dim iMaxAllowVersion As Integer

        _statusIndicatorText = statusIndicatorText
        _statusIndicatorText.Text = "Opening Solrato Evaluation File..."
        _statusIndicatorProgress = statusIndicatorProgress
        _statusIndicatorProgress.Progress = 0
        _dataManagerProgress = 50

        Dim compclassString As String = Space(1024) 'This will contain the complete compatibility class
        Dim result = Bdata2.dStgFileGetCompability(storageHandle, compclassString, Len(compclassString), iMaxAllowVersion)

        If result < 0 Then
            compclassString = ""
            iMaxAllowVersion = 1048575 'Is equivalent to "not defined"
        Else
            compclassString = Left(compclassString, result)
        End If

        ' The setting defaults to True. When it is off, a failed query still fails below because
        ' 1048575 is above _COMPATIBILITY_VERSION.
        If Solrato.ConfigurationManagement.ConfigurationManager.Instance.GetDefaultBooleanSetting("verifyCompatibilityClass", True) Then
            If compclassString.ToUpper <> _COMPATIBILITY_CLASS.ToUpper Then
                Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileIsIncompatibleFormat)
            End If
        End If

        If iMaxAllowVersion > _COMPATIBILITY_VERSION Then
            Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileIsIncompatibleVersion)
        End If

        ' Versions 1 and 2 use the old loader and 3 always uses the current one. Any other value
        ' up to 5 skips the data manager for a kinetic summary, leaving only the evaluation
        ' manager to read.
        Select Case iMaxAllowVersion
            Case 1, 2
                _dataManager.OpenEvaluationOldT100File(storageHandle)
            Case 3
                _dataManager.OpenEvaluationFile(storageHandle)
            Case Else
                If Not isKineticSummary Then
                    _dataManager.OpenEvaluationFile(storageHandle)
                End If
        End Select

        ' -101 maps to MissingAdditionalPackage; any other nonzero code becomes a
        ' DataManagementException.
        iIsDataOK = _evaluationManager.OpenEvaluationManager(storageHandle)

        If iIsDataOK = -101 Then
            Throw New EvaluationManagementException(EvaluationManagementExceptionType.MissingAdditionalPackage)
        ElseIf iIsDataOK <> 0 Then
            Throw New DataManagementException(iIsDataOK)
        End If

    End Sub

    ''' <summary>
    ''' Opens the temp copy held by the writer or reader, not fileName itself; a zero handle means
    ''' failure, and the code comes from dGetLastErr.
    ''' </summary>
    Private Sub OpenEvaluationFile(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem, ByVal isKineticSummary As Boolean)
        Dim Handle As Integer
        Dim file As String
        If _transactionWriter IsNot Nothing Then
            file = _transactionWriter.TempFileName
            Handle = Bdata2.dStgFileOpen(file, -1, 0)
        ElseIf _transactionReader IsNot Nothing Then
            file = _transactionReader.TempFileName
            Handle = Bdata2.dStgFileOpen(file, -1, 0)
        End If
        If Handle = 0 Then
            Handle = Bdata2.dGetLastErr
            Select Case Handle
                Case -46, -45
                    Throw New EvaluationManagementException(EvaluationManagementExceptionType.FileIsIncompatibleFormat)
                Case Else
                    Throw New DataManagementException(Handle)
            End Select
        End If
        ' _evaluationFileName is set only after a successful load, and the storage is closed
        ' either way.
        Try
            OpenEvaluationFileFromStorage(Handle, statusIndicatorText, statusIndicatorProgress, isKineticSummary)
            _evaluationFileName = fileName
        Finally
            Handle = Bdata2.dStgFileClose(Handle)
        End Try
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Points the transactional writer at fileName and then saves. A path equal to the current
    ''' writer's destination (full path, case-insensitive) reuses that writer; otherwise a new
    ''' CreateNew writer is made. The old writer or reader is closed only after the new one exists,
    ''' so a failure here leaves the current file still held.
    ''' </summary>
    Friend Function SaveEvaluationFileAs(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem, ByRef errorMessage As String) As Boolean
        Dim writer As TransactedFileWriter
        Try
            If _transactionWriter Is Nothing Then
                writer = New TransactedFileWriter(fileName, TransactedFileWriterModes.CreateNew)
            Else
                If String.Compare(System.IO.Path.GetFullPath(fileName), System.IO.Path.GetFullPath(_transactionWriter.DestinationFile), True) = 0 Then
                    writer = _transactionWriter
                    ' Clearing the field first keeps the reused writer from being closed by the
                    ' cleanup below.
                    _transactionWriter = Nothing
                Else
                    writer = New TransactedFileWriter(fileName, TransactedFileWriterModes.CreateNew)
                End If
            End If
            _evaluationFileName = fileName
            If _transactionWriter IsNot Nothing Then
                _transactionWriter.Close()
                _transactionWriter = Nothing
            End If
            If _transactionReader IsNot Nothing Then
                _transactionReader.Close()
                _transactionReader = Nothing
            End If
            _transactionWriter = writer
        Catch ex As UnauthorizedAccessException
            Throw New FileIOException(FileIOExceptionType.UnauthorizedAccess)
        Catch ex As Exception
            ' Any failure other than access denial is reported as FileLocked.
            Throw New FileIOException(FileIOExceptionType.FileLocked)
        End Try
        Return SaveEvaluationFile(fileName, statusIndicatorText, statusIndicatorProgress, errorMessage)

    End Function

    ''' <summary>
    ''' Writes the app info, the compatibility stamp, the data manager's data and the evaluation
    ''' manager's data, then saves the storage. Stops with False and errorMessage at the first
    ''' nonzero code.
    ''' </summary>
    Public Function SaveEvaluationFileInStorage(ByVal storageHandle As Integer, ByRef errorMessage As String) As Boolean

        Dim ireturnValue As Integer

        Dim sAppName As String = "S200Eval"
        ' The version is packed as 256 * major + minor; for example, 2.3 gives 515.
        ireturnValue = Bdata2.dStgFileSetAppInfo(storageHandle, sAppName, 256 * _applicationMajorVersion + _applicationMinorVersion)
        If ireturnValue <> 0 Then
            errorMessage = "FileItem:SaveEvaluationFile dStgFileSetAppInfo returned BDE=" & ireturnValue
            Return False
        End If

        ' Writes the same class and version that OpenEvaluationFileFromStorage checks.
        ireturnValue = Bdata2.dStgFileSetCompability(storageHandle, _COMPATIBILITY_CLASS, _COMPATIBILITY_VERSION)
        If ireturnValue <> 0 Then
            errorMessage = "FileItem:SaveEvaluationFile dStgFileSetCompability returned BDE=" & ireturnValue
            Return False
        End If

        _dataManager.SaveEvaluationFile(storageHandle)
        ireturnValue = _evaluationManager.SaveEvaluationManager(storageHandle)

        If ireturnValue <> 0 Then
            errorMessage = "FileItem:SaveEvaluationFile EvaluationManager.SaveEvaluationManager returned BDE = " & ireturnValue
            Return False
        End If
        ireturnValue = Bdata2.dStgFileSave(storageHandle, 0, "")
        If ireturnValue <> 0 Then
            Bdata2.dStgClose(storageHandle)
            errorMessage = "BDE = " & Bdata2.dGetLastErr
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Needs _transactionWriter to be set, either by a writable OpenEvaluationFileAs or by
    ''' SaveEvaluationFileAs. Data goes to the writer's temp file; fileName is used here only to
    ''' check that some name is known, and an empty name falls back to the current one.
    ''' </summary>
    Public Function SaveEvaluationFile(ByVal fileName As String, ByVal statusIndicatorText As StatusIndicatorItem, ByVal statusIndicatorProgress As StatusIndicatorItem, ByRef errorMessage As String) As Boolean
        Dim iHandle As Integer
        _statusIndicatorText = statusIndicatorText
        _statusIndicatorText.Text = "Saving Solrato S200 Evaluation File..."
        _statusIndicatorProgress = statusIndicatorProgress
        _statusIndicatorProgress.Progress = 0
        _dataManagerProgress = 50

        If fileName.Trim.Length = 0 Then
            fileName = _evaluationFileName
        End If
        If fileName.Trim.Length = 0 Then
            errorMessage = "BDE = " & -52
            Return False
        End If

        Try
            Dim iReturnValue As Integer
            Dim iStorageHandle As Integer = 0
            Dim storageSaved As Boolean = False

            ' From here on, every failure path rolls the transaction back, and only a fully saved
            ' storage is committed.
            _transactionWriter.BeginTransaction()

            iStorageHandle = Bdata2.dStgFileCreate(_transactionWriter.TempFileName, -1)
            If iStorageHandle = 0 Then
                errorMessage = "BDE = " & Bdata2.dGetLastErr
                _transactionWriter.EndTransaction(TransactionEndTypes.Rollback)
                Return False
            Else
                iHandle = iStorageHandle
                ' The storage is closed even when saving throws; a close failure overwrites
                ' errorMessage but does not change the returned result.
                Try
                    storageSaved = SaveEvaluationFileInStorage(iHandle, errorMessage)
                Finally
                    iReturnValue = Bdata2.dStgFileClose(iHandle)
                    If iReturnValue <> 0 Then
                        errorMessage = "BDE = " & Bdata2.dGetLastErr
                    End If
                End Try
            End If
            If Not storageSaved Then
                _transactionWriter.EndTransaction(TransactionEndTypes.Rollback)
                Return False
            End If
            _transactionWriter.EndTransaction(TransactionEndTypes.Commit)
        Catch ex As Exception
            ' Rolls back and then rethrows the original exception unchanged.
            _transactionWriter.EndTransaction(TransactionEndTypes.Rollback)
            Throw
        End Try

        Return True

    End Function
#End Region

    ''' <summary>
    ''' Releases the writer and reader, then drops the managers (detaching the handlers) and the
    ''' status items. The open and save methods dereference these fields, so they cannot run after
    ''' this.
    ''' </summary>
    Friend Sub CloseFile()
        If _transactionWriter IsNot Nothing Then
            _transactionWriter.Close()
            _transactionWriter = Nothing
        End If
        If _transactionReader IsNot Nothing Then
            _transactionReader.Close()
            _transactionReader = Nothing
        End If
        _dataManager = Nothing
        _evaluationManager = Nothing
        _statusIndicatorText = Nothing
        _statusIndicatorProgress = Nothing
    End Sub

    Friend ReadOnly Property IsFileReadOnly As Boolean
        Get
            Return _transactionReader IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' True after an evaluation file is opened or saved; opening a result file clears it.
    ''' </summary>
    Friend ReadOnly Property IsEvaluationFile() As Boolean
        Get
            Return _evaluationFileName <> ""
        End Get
    End Property

    Friend ReadOnly Property EvaluationFileName() As String
        Get
            Return _evaluationFileName
        End Get
    End Property

#End Region

#End Region

#Region "Event handlers"

    Private Sub _dataManager_FileIOProgress(ByVal progress As Integer) Handles _dataManager.FileIOProgress
        ' Scales the 0–100 value into 0.._dataManagerProgress; for example, with 50 a progress of
        ' 40 shows 20. DoEvents lets the UI repaint during the synchronous load.
        _statusIndicatorProgress.Progress = CInt(progress / 100 * _dataManagerProgress)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub _evaluationManager_FileIOProgress(ByVal progress As Integer) Handles _evaluationManager.FileIOProgress
        ' Maps onto the remaining range; with 50, a progress of 40 gives 0.5 * 40 + 50 = 70, and
        ' 100 reaches 100.
        _statusIndicatorProgress.Progress = CInt((100 - _dataManagerProgress) / 100 * progress + _dataManagerProgress)
        System.Windows.Forms.Application.DoEvents()
    End Sub

#End Region

End Class
