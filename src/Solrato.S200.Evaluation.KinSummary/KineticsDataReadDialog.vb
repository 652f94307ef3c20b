' Runs a read or a save of kinetics summary data on a background worker while a small modal dialog
' shows progress. The constructor picks the mode, Shown starts the worker, and DoWork calls
' ProcessFiles, which dispatches to OpenFileProcess or SaveFileProcess. Those report through
' WorkerStatus and ReportProgress, and UpdateStatus repaints the labels, icons and bar on the UI
' thread. In open mode, RunWorkerCompleted then builds the curve thumbnails on the UI thread and
' lists any files that gave no fits. It then sets DialogResult and closes the form, so the caller
' sees OK only when the worker was neither cancelled nor failed.
Option Strict
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.ConfigurationManagement
Imports System.ComponentModel
Imports System.Text
Imports Solrato.S200.Evaluation.KineticsAffinity
Imports Util = Solrato.S200.Evaluation.KineticsAffinity.Util
Imports System.Xml
Imports Solrato.XmlManagement
Imports Solrato.S200.SharedModules
Imports Solrato.ExceptionManagement
Imports System.Collections.Generic
Imports Solrato.S200.Evaluation.Shared
Imports System.Globalization

''' <summary>
''' Modal progress dialog. Its result is OK after a completed read or save, and Cancel after a user
''' cancellation, a failed save or an exception in the worker.
''' </summary>
Friend Class KineticsDataReadDialog
    Inherits Form

    ''' <summary>
    ''' Progress payload carried in ReportProgress's UserState. done/total count top-level files,
    ''' saved files or thumbnails. subDone/subTotal count the eval files inside the bks file being
    ''' read.
    ''' </summary>
    Private Class ProgressStatus

        ''' <summary>
        ''' Chooses the branch of UpdateStatus, and with it which half of the progress bar is filled
        ''' and which icons are shown.
        ''' </summary>
        Public Enum CurrentWork
            ReadingFiles = 0
            CreatingGraphs = 1
            SavingFiles = 2
            Done = 3
        End Enum

        ''' <summary>
        ''' Phase that UpdateStatus uses to choose which labels, icons and progress formula to show.
        ''' </summary>
        Friend work As CurrentWork
        Friend done As Integer
        Friend total As Integer
        ''' <summary>
        ''' Only set while reading eval files from a bks storage; it stays zero for every other
        ''' phase.
        ''' </summary>
        Friend subDone As Integer
        Friend subTotal As Integer
    End Class

    ''' <summary>
    ''' In open mode, files holds every path to read. In save mode, only files(0) is used, as the
    ''' target bks path.
    ''' </summary>
    Friend Sub New(ByVal kinData As KineticData, ByVal files() As String, ByVal openFile As Boolean)
        InitializeComponent()

        _kinData = kinData
        _files = files
        _openFile = openFile

        'Initialize status pictures for bar
        _checkBmp = My.Resources.checkMark
        _arrowBmp = My.Resources.arrow
        ' White pixels of the status icons are made transparent so they blend with the picture
        ' boxes' background.
        _checkBmp.MakeTransparent(Color.White)
        _arrowBmp.MakeTransparent(Color.White)

        _filesWithoutFits = New System.Collections.Generic.List(Of String)

        'Set Form Title
        Dim title As String
        ' A save cannot be cancelled, because FormClosing never requests cancellation in save
        ' mode, so the Cancel button is hidden there.
        If Not openFile Then
            title = My.Resources.SAVINGFILE_TEXT
            _cancelButton.Visible = False
        ElseIf files.Length = 1 Then
            title = My.Resources.OPENINGFILE_TEXT
        Else
            title = My.Resources.OPENINGFILES_TEXT
        End If

        Me.Text = title

    End Sub

    ''' <summary>
    ''' The worker starts only after the form is visible, so the first progress reports have a
    ''' window to paint into.
    ''' </summary>
    Private Sub KineticsDataReadDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            _backgroundWorker.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' While the worker runs, closing is always vetoed. In open mode a cancellation is requested,
    ''' and the worker notices it at its next check. RunWorkerCompleted then calls Close again,
    ''' which succeeds because the worker is no longer busy by then.
    ''' </summary>
    Private Sub KineticsDataReadDialog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If _backgroundWorker.IsBusy Then
                'If background thread is busy and the X button is pressed
                'We are asking for cancellation
                e.Cancel = True
                If _openFile Then _backgroundWorker.CancelAsync()
                'If Save process don't cancell (dialog because Do not respond)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub


    ''' <summary>
    ''' ProgressChanged is raised on the thread that started the worker (the UI thread here), so the
    ''' controls can be touched directly.
    ''' </summary>
    Private Sub backgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles _backgroundWorker.ProgressChanged
        Try
            UpdateStatus(CType(e.UserState, ProgressStatus))
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' e.Cancelled is true both after a user cancel and after any failure, because DoWork sets
    ''' e.Cancel in those cases too.
    ''' </summary>
    Private Sub backgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles _backgroundWorker.RunWorkerCompleted
        Try
            If Not e.Cancelled Then
                If _openFile Then
                    'We are waiting user response
                    _cancelButton.Enabled = False
                    ' Thumbnails are built synchronously on the UI thread. Their progress arrives
                    ' through ThumbnailsCreateUpdateHandler, and Me.Update in UpdateStatus
                    ' repaints the form while this call blocks the message loop.
                    CreateGraphs()
                    ' The Done state is forced after graph creation, so the check marks and 100%
                    ' appear whatever the last thumbnail update reported.
                    Dim doneStatus As New ProgressStatus()
                    doneStatus.work = ProgressStatus.CurrentWork.Done
                    UpdateStatus(doneStatus)

                    If _filesWithoutFits.Count > 0 Then
                        'Show dialog, waiting user response
                        Dim filesMessage As String
                        If (_filesWithoutFits.Count = 1) Then
                            ' One file replaces "%" in the message with its bare name. Several
                            ' files append one "- name" line each, for example "- a.bks" and "-
                            ' b.bme" under the header text.
                            filesMessage = My.Resources.FILEWITHOUTDATA_TEXT.Replace("%", System.IO.Path.GetFileName(_filesWithoutFits(0)))
                        Else
                            Dim fileList As New System.Text.StringBuilder()
                            For Each fileName As String In _filesWithoutFits
                                fileList.AppendLine("- " + System.IO.Path.GetFileName(fileName))
                            Next
                            filesMessage = My.Resources.FILESWITHOUTDATA_TEXT + vbCrLf + fileList.ToString()
                        End If
                        MessageBox.Show(filesMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Else
                    ' In save mode this shows done = total = 1, which is 100%, and the "file
                    ' saved" label.
                    Dim savedStatus As New ProgressStatus()
                    savedStatus.work = ProgressStatus.CurrentWork.SavingFiles
                    savedStatus.done = 1
                    savedStatus.total = 1
                    UpdateStatus(savedStatus)
                End If
                ' Files listed as without fits, including bks files that failed to open, do not
                ' prevent an OK result.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.ToString())

        End Try
    End Sub

    ''' <summary>
    ''' Converts thumbnail creator progress into a status. When the created count reaches the total,
    ''' the phase switches to Done, so the last update already shows both check marks.
    ''' </summary>
    Private Sub ThumbnailsCreateUpdateHandler(ByVal sender As Object, ByVal e As CTCUpdateEventArgs)
        Try
            Dim ps As New ProgressStatus()
            With ps
                If e.ThumbnailsCreated = e.ThumbnailsTotal Then
                    .work = ProgressStatus.CurrentWork.Done
                Else
                    .work = ProgressStatus.CurrentWork.CreatingGraphs
                End If
                .done = e.ThumbnailsCreated
                .total = e.ThumbnailsTotal
            End With

            UpdateStatus(ps)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)

        End Try
    End Sub

    ''' <summary>
    ''' The bar is split into halves: reading fills 0–50 and graph creation fills 50–100. Saving
    ''' uses the full bar on its own. The labels and arrow/check icons mark which step is current.
    ''' </summary>
    Private Sub UpdateStatus(ByVal status As ProgressStatus)
        Dim progressPercentage As Double

        Select Case status.work
            Case ProgressStatus.CurrentWork.ReadingFiles
                If _files.Length = 1 Then
                    _readFileLabel.Text = My.Resources.PROGRESS_READING1FILE_TEXT
                Else
                    ' done is zero-based, so done + 1 gives the one-based "file n of m" text. For
                    ' example, done 1 of 4 shows file 2 of 4.
                    _readFileLabel.Text = FixUpdateString(My.Resources.PROGRESS_READINGFILE_TEXT, status.done + 1, status.total)
                End If

                _creatingGraphLabel.Text = My.Resources.PROGRESS_CREATEGRAPHS_TEXT

                _readFilesCheckPicture.Image = _arrowBmp
                _createGraphsCheckPicture.Image = Nothing

                ' Example: 4 files, done 1, and 3 of 6 eval files read in the current bks. This
                ' gives 50*1/4 = 12.5, plus 50*(3/6/4) = 6.25, so 18.75, which CInt rounds to 19.
                progressPercentage = 50 * CDbl(status.done) / status.total
                ' The sub-term is skipped until the first eval file has been reported, so bme
                ' files and the start of a bks add nothing and never divide by a zero subTotal.
                If status.subDone <> 0 Then
                    progressPercentage += 50 * (CDbl(status.subDone) / CDbl(status.subTotal) / status.total)
                End If
            Case ProgressStatus.CurrentWork.CreatingGraphs
                If _files.Length = 1 Then
                    _readFileLabel.Text = My.Resources.PROGRESS_1FILEREAD_TEXT
                Else
                    _readFileLabel.Text = FixUpdateString(My.Resources.PROGRESS_FILEREAD_TEXT, _files.Length)
                End If

                ' Example: done 2 of 8 thumbnails gives 50 + 12.5 = 62.5. CInt rounds half to
                ' even, so the bar shows 62.
                _creatingGraphLabel.Text = FixUpdateString(My.Resources.PROGRESS_CREATINGGRAPH_TEXT, status.done + 1, status.total)

                _readFilesCheckPicture.Image = _checkBmp
                _createGraphsCheckPicture.Image = _arrowBmp

                progressPercentage = 50 + (50 * CDbl(status.done) / status.total)
            Case ProgressStatus.CurrentWork.Done
                If _files.Length = 1 Then
                    _readFileLabel.Text = My.Resources.PROGRESS_1FILEREAD_TEXT
                Else
                    _readFileLabel.Text = FixUpdateString(My.Resources.PROGRESS_FILEREAD_TEXT, _files.Length)
                End If

                ' _fits is the number of model fits added by this read, set at the end of
                ' OpenFileProcess.
                _creatingGraphLabel.Text = FixUpdateString(My.Resources.PROGRESS_GRAPHSCREATED_TEXT, _fits)

                _readFilesCheckPicture.Image = _checkBmp
                _createGraphsCheckPicture.Image = _checkBmp

                progressPercentage = 100
            Case ProgressStatus.CurrentWork.SavingFiles
                If status.done = status.total Then
                    _readFilesCheckPicture.Image = _checkBmp
                    _readFileLabel.Text = My.Resources.PROGRESS_FILESAVED_TEXT
                Else
                    _readFilesCheckPicture.Image = _arrowBmp
                    _readFileLabel.Text = My.Resources.PROGRESS_SAVINGFILE_TEXT
                End If
                _creatingGraphLabel.Text = ""
                _createGraphsCheckPicture.Image = Nothing
                ' Example: 3 of 4 files saved gives 75.
                progressPercentage = 100 * status.done / status.total
        End Select

        _progressBar.Value = CInt(progressPercentage)

        ' Forces an immediate repaint. This is needed while CreateGraphs runs on the UI thread and
        ' no paint messages are processed.
        Me.Update()
    End Sub

    ''' <summary>
    ''' A secondReplace of -1 selects the single-placeholder form, which replaces every "%".
    ''' Otherwise "%1" and "%2" are replaced. For example, "File %1 of %2" with 2 and 5 gives "File
    ''' 2 of 5". A real second value of -1 would be treated as absent.
    ''' </summary>
    Private Shared Function FixUpdateString(ByVal infoString As String, ByVal firstReplace As Integer, Optional ByVal secondReplace As Integer = -1) As String
        If secondReplace = -1 Then
            Return infoString.Replace("%", firstReplace.ToString())
        Else
            Return infoString.Replace("%1", firstReplace.ToString()).Replace("%2", secondReplace.ToString())
        End If
    End Function

    ''' <summary>
    ''' The update handler is attached only for this one call and detached afterwards, so later
    ''' events from this creator no longer reach the dialog.
    ''' </summary>
    Private Sub CreateGraphs()
        Dim ctc As New CurveThumbnailsCreator()
        AddHandler ctc.UpdateEvent, AddressOf ThumbnailsCreateUpdateHandler
        ctc.CreateThumbnails(GlobalSettings.Thumbnails, _kinData.ModelFits, False)
        RemoveHandler ctc.UpdateEvent, AddressOf ThumbnailsCreateUpdateHandler
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Both a False result (cancelled or failed) and an exception end as
    ''' a cancelled run, which gives the Cancel dialog result.
    ''' </summary>
    Private Sub backgroundWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _backgroundWorker.DoWork
        Try
            'Checks if the processFile was cancelled
            If Not ProcessFiles(CType(sender, BackgroundWorker)) Then
                e.Cancel = True
            End If

        Catch ex As Exception
            e.Cancel = True
            MessageBox.Show(ex.ToString())

        End Try
    End Sub

    ''' <summary>
    ''' For the length of the job, the data's ParentForm is replaced by a new top-most
    ''' MdiParentBaseForm. The Finally block restores the original on every path, including
    ''' exceptions.
    ''' </summary>
    Private Function ProcessFiles(ByVal worker As BackgroundWorker) As Boolean
        Dim parentForm As New MdiParentBaseForm()
        parentForm.TopMost = True
        Dim ownerSave As MdiParentBaseForm = _kinData.ParentForm
        _kinData.ParentForm = parentForm
        Try
            If _openFile Then
                Return OpenFileProcess(worker)

            Else
                Return SaveFileProcess(worker)

            End If
        Catch When _openFile
            ' A read that fails is undone as a cancelled one is (OpenFileProcess marks first), since
            ' the dialog then ends with Cancel and the caller shows the data as before.
            _kinData.Sweep()
            Throw
        Finally
            _kinData.ParentForm = ownerSave
        End Try

    End Function

    ''' <summary>
    ''' Mark comes before any change, so each Sweep here or in ProcessFiles can roll back the whole
    ''' read. Files are chosen by extension, ignoring case, so ".BKS" also matches. Extensions other
    ''' than bme and bks are only listed as files without fits.
    ''' </summary>
    Private Function OpenFileProcess(ByVal worker As BackgroundWorker) As Boolean
        _kinData.Mark()
        _kinData.Environment = Nothing
        ' Fit count before the read. For example, starting at 5 fits, a bme adding 2 and a bks
        ' adding 3 end at 10, so _fits is 5.
        Dim firstFit As Integer = _kinData.ModelFitCount
        'The order of reading is presented so that tables come before files
        'This is because buildin the table column list from scratch might be
        'Different from the one in the bks and we want to keep compability
        'with good files

        Dim totalFiles = _files.Length
        Dim filesProcessed As Integer = 0
        ' Cancellation is checked before each file here, and before each eval file inside a bks
        ' via WorkerStatus.
        For Each fileName As String In _files
            'Check for cancel reasons
            If worker.CancellationPending Then
                _kinData.Sweep()
                Return False
            End If

            If String.Compare(System.IO.Path.GetExtension(fileName), ".bme", True) = 0 Then
                If Not _kinData.AppendFile(fileName) Then _filesWithoutFits.Add(fileName)
            ElseIf String.Compare(System.IO.Path.GetExtension(fileName), ".bks", True) = 0 Then
                Dim userCanceled As Boolean = False
                ' A False result with userCanceled rolls back and ends the read. Any other False
                ' only lists the file and continues with the next one.
                If Not OpenBksFileProcess(fileName, worker, filesProcessed, totalFiles, userCanceled) Then
                    If userCanceled Then
                        _kinData.Sweep()
                        Return False
                    Else
                        _filesWithoutFits.Add(fileName)
                    End If
                End If
            Else
                _filesWithoutFits.Add(fileName)
            End If
            ' Every file counts toward progress, including ones that failed or were skipped.
            filesProcessed += 1
        Next

        _fits = _kinData.ModelFitCount - firstFit

        Return True
    End Function
    ''' <summary>
    ''' Opens a bks storage, checks its compatibility class and version, and optionally reads the
    ''' environment and notebook. It then appends each embedded eval file with its properties,
    ''' applies the excluded-fit list and reads the three column lists. It returns False on any
    ''' failure, and userCanceled separates a cancellation from an error. The Finally block closes
    ''' the storage before showing any message, so every early return still gets its warning or
    ''' error box.
    ''' </summary>
    Private Function OpenBksFileProcess(ByVal fileName As String, ByVal worker As BackgroundWorker, ByVal filesRead As Integer _
    , ByVal filesTotal As Integer, ByRef userCanceled As Boolean) As Boolean
        Dim openError As Boolean = False
        Dim storageHandle, evalStorageHandle As Integer
        ' File and fit counts are taken before appending. Indexes stored in the bks are zero-based
        ' within that file, so they are offset by these counts to reach the appended items.
        Dim fileCount As Integer = _kinData.Files
        Dim fitCount As Integer = _kinData.ModelFitCount
        Dim errMessage As String = Nothing
        userCanceled = False
        Try

            'Open bks file
            storageHandle = Bdata2.dStgFileOpen(fileName, -1, 0)
            If storageHandle = 0 Then
                'Couldn't open bks file
                openError = True
                Return False
            End If

            'Check compatibility
            Dim compClass As String = Space(1024)
            Dim compVersion As Integer
            Dim dStgFileGetCompability_result = Bdata2.dStgFileGetCompability(storageHandle, compClass, Len(compClass), compVersion)
            ' On failure, fixed fallback values replace the class and version, and the checks
            ' below then decide on those values.
            If dStgFileGetCompability_result < 0 Then
                compClass = ""
                compVersion = &HFFFFF

            Else
                compClass = Strings.Left(compClass, dStgFileGetCompability_result)
            End If

            ' The class check is case-insensitive and runs only when the
            ' "verifyCompatibilityClass" setting, which defaults to True, is enabled.
            If ConfigurationManager.Instance.GetDefaultBooleanSetting("verifyCompatibilityClass", True) AndAlso compClass.ToUpper <> My.Resources.COMPATIBILITY_CLASS.ToUpper Then
                errMessage = My.Resources.FILEISINCOMPATIBLEFORMAT_TEXT
                Return False
            End If

            ' Files with a newer compatibility version than this build's resource value are
            ' rejected. Equal or older versions are accepted.
            If compVersion > Integer.Parse(My.Resources.COMPATIBILITY_VERSION, NumberStyles.Any, NumberFormatInfo.InvariantInfo) Then
                'Compatibility version
                errMessage = My.Resources.FILEISINCOMPATIBLEVERSION_TEXT
                Return False
            End If


            'Read Environmental Information
            If _kinData.Files = 0 AndAlso _files.Length = 1 Then
                Dim env As String = ""
                ' A missing stream returns True with Nothing, which keeps the current value. Only
                ' a real read error aborts.
                If Not GetStorageString(env, storageHandle, My.Resources.STORAGE_ENVIRONMENT_ITEM) Then
                    openError = True
                    Return False
                End If
                If env IsNot Nothing Then _kinData.Environment = env
                Dim notebook As String = ""
                If Not GetStorageString(notebook, storageHandle, My.Resources.STORAGE_NOTEBOOK_ITEM) Then
                    openError = True
                    Return False
                End If
                If notebook IsNot Nothing Then _kinData.Notebook = notebook
            End If


            'Read the eval files and its properties and append it to the model fit datagrids
            Dim totalEvaleFiles As Integer = 0
            ' Counts the eval storages by opening index 0, 1, 2… until an open returns 0. For
            ' example, if items 0–2 exist, the open of 3 fails and the count is 3. This count is
            ' the subTotal for progress, and each probed handle is closed again in the Finally
            ' block.
            Do
                Try
                    evalStorageHandle = Bdata2.dStgOpen(storageHandle, My.Resources.STORAGE_EVALFILE_ITEM & CStr(totalEvaleFiles), 0)
                    If evalStorageHandle = 0 Then Exit Do

                    'Next file
                    totalEvaleFiles += 1

                Finally
                    If evalStorageHandle <> 0 Then Bdata2.dStgClose(evalStorageHandle)
                End Try
            Loop

            For i As Integer = 0 To totalEvaleFiles - 1
                Try
                    ' Reset so that an early return before dStgOpen does not make the Finally
                    ' block close the previous iteration's handle again.
                    evalStorageHandle = 0
                    'Check if user ask for cancellation
                    If Not WorkerStatus(worker, ProgressStatus.CurrentWork.ReadingFiles, filesRead, filesTotal, i, totalEvaleFiles) Then
                        userCanceled = True
                        Return False
                    End If

                    ' The index must match the order SaveFileProcess uses, which writes
                    ' consecutive indexes starting at 0.
                    evalStorageHandle = Bdata2.dStgOpen(storageHandle, My.Resources.STORAGE_EVALFILE_ITEM & CStr(i), 0)

                    'Open the eval file
                    Dim name As String = Nothing
                    Dim fileProp As String = ""
                    ' The property stream sits in the parent storage, beside the eval storage,
                    ' under the same index. When it is missing, name stays Nothing and no
                    ' properties are set.
                    If GetStorageString(fileProp, storageHandle, My.Resources.STORAGE_FILEPROPERTY_ITEM & i) Then
                        If fileProp IsNot Nothing Then
                            Dim outInfo As New XmlSection(fileProp)
                            name = outInfo.GetString("/FileProperties/EvalFileProperties/EvaluationFile/Name")
                        End If
                    End If

                    'append information to datagrids
                    _kinData.AppendFile(evalStorageHandle, name)

                    'Set properties
                    If fileProp IsNot Nothing Then _kinData.SetFileProperties(fileCount + i, fileProp)

                Finally
                    If (evalStorageHandle <> 0) Then Bdata2.dStgClose(evalStorageHandle)

                End Try

            Next

            'Read unchecked fits
            Dim fitsString As String = ""
            ' Excluded fits are stored as semicolon-separated ids, for example "0;3". With
            ' fitCount 5 these become ids 5 and 8. Ids that match no fit are ignored.
            If Not GetStorageString(fitsString, storageHandle, My.Resources.STORAGE_EXCLUDEDFITS_ITEM) Then
                openError = True
                Return False
            End If
            If fitsString IsNot Nothing Then
                Dim fits() As String = fitsString.Split(New Char() {";"c})
                Dim fits2(fits.Length - 1) As Integer
                For i As Integer = 0 To fits.Length - 1
                    fits2(i) = CInt(fits(i))
                Next
                For Each fit As Integer In fits2
                    Dim modelFit As ModelFit = _kinData.ModelFitFromId(fit + fitCount)
                    If modelFit IsNot Nothing Then modelFit.IsCheckedInKineticsSummary = False
                Next
            End If

            'Read Table Column List
            _kinData.TableColumnList = OpenColumnList(storageHandle, My.Resources.STORAGE_TABLE_COLUMNS, PredefinedColumnsType.KineticsSummaryTable, _kinData)

            'Read Table Info (Ka Kd Rmax groups)
            _kinData.KaKdColumnList = OpenColumnList(storageHandle, My.Resources.STORAGE_ON_OFF_COLUMNS, PredefinedColumnsType.KineticsSummaryKaKd, _kinData)

            'Read Kd Info (Kd + Niceness)
            _kinData.KDColumnList = OpenColumnList(storageHandle, My.Resources.STORAGE_KD_COLUMNS, PredefinedColumnsType.KineticsSummaryKD, _kinData)

        Finally
            ' The storage is closed first, then the messages are shown: a warning for
            ' compatibility problems, and an error with the library's last error text for storage
            ' failures.
            If storageHandle <> 0 Then Bdata2.dStgFileClose(storageHandle)

            If Not String.IsNullOrEmpty(errMessage) Then
                MessageBox.Show(errMessage, My.Resources.ERROROPENINGFILE_TEXT, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            If openError Then
                MessageBox.Show(My.Resources.ERROROPENINGFILE_TEXT & " " & System.IO.Path.GetFileName(fileName) & ":" & vbCrLf & GetBDEErrorMessage(Bdata2.dGetLastErr()) _
                 , My.Resources.ERROROPENINGFILE_TEXT, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

        ' Also reached when the storage contained no eval files, so such a file is not listed as
        ' without fits.
        Return True
    End Function
    ''' <summary>
    ''' Writes a new bks to files(0) in the layout OpenBksFileProcess reads: app and compatibility
    ''' info, environment, optional notebook and excluded-fit list, each eval file with its
    ''' properties, then the three column lists. The file is written by the final save call. Any
    ''' non-zero status returns False, which makes the dialog end with Cancel.
    ''' </summary>
    Private Function SaveFileProcess(ByVal worker As BackgroundWorker) As Boolean
        Dim storageHandle As Integer
        Dim evalStorageHandle As Integer
        Dim openError As Boolean = False
        Try
            'Create bks file
            storageHandle = Bdata2.dStgFileCreate(_files(0), -1)
            If storageHandle = 0 Then
                openError = True
                Return False
            End If

            'Save application information
            If Bdata2.dStgFileSetAppInfo(storageHandle, "S200KinSummary", 256 * My.Application.Info.Version.Major + My.Application.Info.Version.Minor) <> 0 Then
                openError = True
                Return False
            End If

            'Save compatibility information
            If Bdata2.dStgFileSetCompability(storageHandle, My.Resources.COMPATIBILITY_CLASS, Integer.Parse(My.Resources.COMPATIBILITY_VERSION, NumberStyles.Any, NumberFormatInfo.InvariantInfo)) <> 0 Then
                openError = True
                Return False
            End If

            'Save environment information 
            Dim envInfo As System.Text.StringBuilder = GetEnvironmentInformation()
            If Bdata2.dStmSave(storageHandle, My.Resources.STORAGE_ENVIRONMENT_ITEM, envInfo.ToString(), envInfo.Length) <> 0 Then
                openError = True
                Return False
            Else
                ' Environment in memory is updated only after the stream was written successfully.
                _kinData.Environment = envInfo.ToString()
            End If

            'Store notebook information
            If Not String.IsNullOrEmpty(_kinData.Notebook) Then
                If Bdata2.dStmSave(storageHandle, My.Resources.STORAGE_NOTEBOOK_ITEM, _kinData.Notebook, _kinData.Notebook.Length) <> 0 Then
                    openError = True
                    Return False
                End If
            End If

            'Save excluded fits
            If _kinData.ModelFits.Any(Function(m) Not m.IsCheckedInKineticsSummary) Then
                Dim sb As New StringBuilder()
                For i As Integer = 0 To _kinData.ModelFitCount
                    Dim fit As ModelFit = _kinData.ModelFitFromId(i)
                    If fit IsNot Nothing AndAlso Not fit.IsCheckedInKineticsSummary Then
                        If sb.Length > 0 Then sb.Append(";")
                        sb.Append(i)
                    End If
                Next
                If Bdata2.dStmSave(storageHandle, My.Resources.STORAGE_EXCLUDEDFITS_ITEM, sb.ToString(), sb.Length) <> 0 Then
                    openError = True
                    Return False
                End If
            End If


            'Save files found in the DataGridViews
            For s As Integer = 0 To _kinData.Files - 1
                Dim evalFile As EvaluationManager = _kinData.FileData(s)   'We know which files come from a evalstorage by its EvaluationManager.PeristentId 
                'Update status
                If Not WorkerStatus(worker, ProgressStatus.CurrentWork.SavingFiles, s, _kinData.Files) Then
                    Return False
                End If
                Try
                    evalStorageHandle = Bdata2.dStgOpen(storageHandle, My.Resources.STORAGE_EVALFILE_ITEM & CStr(s), 3)
                    If evalStorageHandle = 0 Then
                        openError = True
                        Return False
                    End If
                    ' When the evaluation manager reports failure, the save ends without setting
                    ' openError, so the storage error box below is not shown.
                    If Not evalFile.SaveFileInStorage(evalStorageHandle) Then  'Saves the actual File.
                        Return False
                    End If
                    If Bdata2.dStmSave(storageHandle, My.Resources.STORAGE_FILEPROPERTY_ITEM & s, _kinData.FileProperties(s), _kinData.FileProperties(s).Length) <> 0 Then
                        openError = True
                        Return False
                    End If

                Finally
                    If evalStorageHandle <> 0 Then Bdata2.dStgClose(evalStorageHandle)
                End Try
            Next
            'Save Column list
            If SaveColumnList(storageHandle, My.Resources.STORAGE_TABLE_COLUMNS, _kinData.TableColumnList) <> 0 Then
                openError = True
                Return False
            End If

            'Save Column list of Ka Kd Rmax Group
            If SaveColumnList(storageHandle, My.Resources.STORAGE_ON_OFF_COLUMNS, _kinData.KaKdColumnList) <> 0 Then
                openError = True
                Return False
            End If

            'Save Column list of Kd data
            If SaveColumnList(storageHandle, My.Resources.STORAGE_KD_COLUMNS, _kinData.KDColumnList) <> 0 Then
                openError = True
                Return False
            End If
            'Save the whole file
            If Bdata2.dStgFileSave(storageHandle, 0, "") <> 0 Then
                openError = True
                Return False
            End If

        Finally
            ' Runs on every exit, so the last progress report is always Files of Files. The
            ' dialog's result, not this report, tells whether the save failed.
            WorkerStatus(worker, ProgressStatus.CurrentWork.SavingFiles, _kinData.Files, _kinData.Files)
            'Close the BKS and BME files if needed
            If storageHandle <> 0 Then Bdata2.dStgFileClose(storageHandle)

            If openError Then
                MessageBox.Show(My.Resources.ERRORSAVINGFILE_TEXT & " " & System.IO.Path.GetFileName(_files(0)) & ":" & vbCrLf & GetBDEErrorMessage(Bdata2.dGetLastErr()) _
                 , My.Resources.ERRORSAVINGFILE_TEXT, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End Try

        Return True
    End Function
    ''' <summary>
    ''' Serializes the list into a new XML section and stores its text as a stream. It returns the
    ''' storage status, where 0 means success.
    ''' </summary>
    Private Shared Function SaveColumnList(ByVal storageHandle As Integer, ByVal streamName As String, ByVal columnList As ColumnDefinitionList) As Integer
        Dim section As XmlSection = Util.CreateSection(New XmlDocument())
        columnList.Save(section)
        Dim xmlString As String = section.ToString()
        Return Bdata2.dStmSave(storageHandle, streamName, xmlString, xmlString.Length)
    End Function
    ''' <summary>
    ''' Uses the stored XML when the stream exists and is not empty. Otherwise it builds the
    ''' predefined default columns from the current fits and marker names. This way bks files
    ''' without these streams still open.
    ''' </summary>
    Private Shared Function OpenColumnList(ByVal storageHandle As Integer, ByVal streamName As String _
    , ByVal predefinedType As PredefinedColumnsType, ByVal kinData As IKineticData) As ColumnDefinitionList
        Dim xmlString As String = String.Empty
        If GetStorageString(xmlString, storageHandle, streamName) AndAlso Not String.IsNullOrEmpty(xmlString) Then
            Return New ColumnDefinitionList(New XmlSection(xmlString), predefinedType)

        Else
            Return New ColumnDefinitionList(predefinedType, kinData.ModelFits, kinData.MarkerNames)
        End If
    End Function
    ''' <summary>
    ''' Three outcomes: True with Nothing when the stream does not exist, True with the text when it
    ''' loaded, and False on any other storage error. The buffer is one character larger than the
    ''' reported size, and the result is cut back to streamSize characters.
    ''' </summary>
    Private Shared Function GetStorageString(ByRef storageString As String, ByVal storageHandle As Integer, ByVal storageItemName As String) As Boolean
        storageString = Nothing
        Dim streamSize As Integer
        Const bdeCouldntOpenStream As Integer = -42
        Const bdeOkCode As Integer = 0
        Select Case Bdata2.dStmGetSize(storageHandle, storageItemName, streamSize)
            Case bdeCouldntOpenStream
                Return True
            Case bdeOkCode
                Dim xmlString As String = Space(streamSize + 1)
                If Bdata2.dStmLoad(storageHandle, storageItemName, xmlString, xmlString.Length, streamSize) <> bdeOkCode Then
                    Return False
                Else
                    storageString = xmlString.Substring(0, streamSize)
                    Return True
                End If
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Builds "key=value" lines joined by line feeds, covering the application, version, user,
    ''' machine and OS. Update entries are numbered from 1, so two updates give UpdateCnt=2,
    ''' UpdateInx1 and UpdateInx2.
    ''' </summary>
    Private Shared Function GetEnvironmentInformation() As System.Text.StringBuilder
        Dim parameters As New Dictionary(Of String, String)
        parameters("Application") = "Solrato S200 Kinetics Summary Software"
        parameters("Version") = Global.Solrato.S200.Evaluation.KinSummary.S200KinSummaryGlobal.APPLICATION_VERSION
        parameters("UserName") = Environment.UserName
        parameters("SystemControllerId") = Environment.MachineName
        parameters("OSType") = Environment.OSVersion.Platform.ToString()
        parameters("OSVersion") = Environment.OSVersion.Version.ToString()

        'Available software updates
        If SoftwareUpdates.KinSummaryIsAvailable Then
            Dim updateStrings() As String = SoftwareUpdates.KinSummaryUpdates
            parameters("UpdateCnt") = SoftwareUpdates.KinSummaryCount.ToString()
            For i As Integer = 1 To SoftwareUpdates.KinSummaryCount
                parameters("UpdateInx" & i) = updateStrings(i - 1)
            Next
        End If

        Dim envText As New System.Text.StringBuilder
        For Each param As KeyValuePair(Of String, String) In parameters
            If envText.Length > 0 Then envText.Append(ControlChars.Lf)
            envText.Append(param.Key & "=" & param.Value)
        Next

        Return envText
    End Function

    ''' <summary>
    ''' The buffer holds one character more than the 100 passed as the maximum. The text is returned
    ''' as filled, including any unused padding.
    ''' </summary>
    Private Shared Function GetBDEErrorMessage(ByVal BDEErrorCode As Integer) As String
        Const SOLRATO_ERR_MSG_SIZE As Integer = 100
        Dim errmsg As String = Space(SOLRATO_ERR_MSG_SIZE + 1)
        Bdata2.dGetErrMsg(BDEErrorCode, errmsg, SOLRATO_ERR_MSG_SIZE)
        Return errmsg
    End Function


    ''' <summary>
    ''' Returns False without reporting when cancellation is pending. The percentage argument of
    ''' ReportProgress is passed as 0, because UpdateStatus computes the bar value from the status
    ''' itself.
    ''' </summary>
    Private Shared Function WorkerStatus(ByVal worker As BackgroundWorker, ByVal currentWork As ProgressStatus.CurrentWork, ByVal done As Integer _
    , ByVal total As Integer, Optional ByVal subDone As Integer = 0, Optional ByVal subTotal As Integer = 0) As Boolean
        If worker.CancellationPending Then
            Return False
        Else
            Dim status As New ProgressStatus()
            status.work = currentWork
            status.done = done
            status.total = total
            status.subDone = subDone
            status.subTotal = subTotal
            worker.ReportProgress(0, status)
            Return True
        End If

    End Function


#Region "Private Fields"
    Private _kinData As KineticData
    Private _files As String()
    Private _openFile As Boolean
    ''' <summary>
    ''' Set by OpenFileProcess on the worker thread and read for the Done label after the worker has
    ''' finished.
    ''' </summary>
    Private _fits As Integer
    Private _checkBmp As Bitmap
    Private _arrowBmp As Bitmap
    ''' <summary>
    ''' Filled on the worker thread during a read, and read only in RunWorkerCompleted once the
    ''' worker has ended.
    ''' </summary>
    Private _filesWithoutFits As System.Collections.Generic.List(Of String)
#End Region
End Class
