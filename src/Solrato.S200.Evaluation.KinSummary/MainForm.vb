' Main window that loads kinetics evaluation data into one shared KineticData object and shows it
' in four views: a selection table, a thumbnail gallery with three sizes, and two plot overviews
' named kakd and KD. Only the visible view is refreshed when data changes; each hidden view gets a
' NeedsUpdate flag that is cleared when that view is shown, printed or rebuilt. Events from any
' view are forwarded to the other views so that selection, current row, exclusions and ordering
' stay in step. Opening, appending, saving and closing all go through FileOpen, FileSave and
' FileClose, which keep the Dirty flag, the current file name and the window title consistent.
' Printing builds a report configuration from the printer dialog's check boxes and fills each
' section when the report manager raises PrepareReportSection.
Imports System.IO
Imports System.Collections.Specialized
Imports Solrato.S200.SharedModules
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.S200.Evaluation.KineticsAffinity
Imports Util = Solrato.S200.Evaluation.KineticsAffinity.Util
Imports Solrato.Help
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.Main
Imports Solrato.S200.Evaluation.EvaluationManagement

Public Class MainForm
    Inherits MdiParentBaseForm

#Region "Private members"
    ''' <summary>
    ''' Path of the summary file that the data is saved to. It is Nothing when the data came from
    ''' evaluation files, several files or nothing at all, and FileSave then asks for a name.
    ''' </summary>
    Private _fileName As String
    Private WithEvents _kakdPanel As ToolStripPanel
    Private WithEvents _KDPanel As ToolStripPanel
    Private WithEvents _tablePanel As ToolStripPanel
    Private WithEvents _thumbNailPanel As ToolStripPanel
    Private WithEvents _kakdForm As PlotOverviewControl
    Private WithEvents _kDForm As PlotOverviewControl
    Private WithEvents _tableView As SelectionViewUserControl
    Private WithEvents _thumbNailView As ThumbnailViewUserControl
    Private _recentFileList As RecentFileList
    Private _kinData As KineticData
    ''' <summary>
    ''' Backing field for Dirty. Set it through the property so that the title is recomputed.
    ''' </summary>
    Private _dirty As Boolean
    Private _resultForm As KineticsAffinityResultsForm
    ''' <summary>
    ''' View currently shown. Only the constructor and ChangeViewType assign it, and the
    ''' Handle*Updating methods read it to decide between refreshing now and deferring.
    ''' </summary>
    Private _viewType As Util.ViewType
    ''' <summary>
    ''' Thumbnail size last shown on the thumbnails tab. Selecting that tab again restores this size
    ''' instead of a fixed one.
    ''' </summary>
    Private _thumbsViewType As Util.ViewType
    ''' <summary>
    ''' True means the view's content is stale because data changed while another view was visible.
    ''' Whatever refreshes that view clears its flag.
    ''' </summary>
    Private _tableNeedsUpdate As Boolean
    Private _thumbsNeedsUpdate As Boolean
    Private _kakdNeedsUpdate As Boolean
    Private _KDNeedsUpdate As Boolean

    Private WithEvents _reportManager As ReportManager
    ''' <summary>
    ''' Captured once per print job in PrintClick, so every section's page header shows the same
    ''' time.
    ''' </summary>
    Private _printTime As DateTime

	''' <summary>
	''' Only one details form exists at a time, so an earlier one is closed if visible and disposed
	''' first. When the fit creates no form, Exit Try leaves through Finally, which resets the cursor.
	''' </summary>
	Private Sub OpenResultForm(ByVal fit As ModelFit, ByVal parentForm As Form)
		Cursor.Current = Cursors.WaitCursor
		Try
			If Not _resultForm Is Nothing Then
				If _resultForm.Visible Then
					_resultForm.Close()
				End If
				_resultForm.Dispose()
				_resultForm = Nothing
			End If
			_resultForm = fit.CreateResultForm()
			If _resultForm Is Nothing Then
				Exit Try
			End If

			' The global KD setting is pushed into the affinity model before the form opens and
			' read back after it closes (see below), so a change made in the details form carries
			' over to the next details form.
			Dim modelAff As ModelAffinity = TryCast(fit.ModelBase, ModelAffinity)
			If modelAff IsNot Nothing Then
				modelAff.DisplayResultIndicators = GlobalSettings.DisplayKD
			End If

			_resultForm.UpdateResultsForDialog(fit)
			_resultForm.ButtonsVisible = True
			_resultForm.ShowInTaskbar = False
			_resultForm.StartPosition = FormStartPosition.CenterParent
            _resultForm.Text = "Evaluation Details - Item " + fit.Item
			_resultForm.Size = New Size(800, 609)
			' The cursor is reset before the modal call because ShowDialog returns only after the
			' details form is closed.
			Cursor.Current = Cursors.Default
			_resultForm.ShowDialog(parentForm)

			If modelAff IsNot Nothing Then
				GlobalSettings.DisplayKD = modelAff.DisplayResultIndicators
			End If
		Finally
			Cursor.Current = Cursors.Default
		End Try
	End Sub

#End Region

#Region "General methods for this class"
    ''' <summary>
    ''' Makes newType the shown view and flushes only that view's pending update. For example, going
    ''' from ThumbSmall to List records ThumbSmall in _thumbsViewType and refreshes the table only
    ''' if _tableNeedsUpdate is set. Asking for the view that is already shown does nothing.
    ''' </summary>
    Private Sub ChangeViewType(ByVal newType As Util.ViewType)
        If newType = _viewType Then

            'Do nothing

        ElseIf newType = Util.ViewType.List Then
            ' Leaving any thumbnail size for another view records that size, so returning to the
            ' thumbnails tab shows it again.
            If _viewType = Util.ViewType.ThumbSmall Or _viewType = Util.ViewType.ThumbStandard Or _viewType = Util.ViewType.ThumbExtended Then
                _thumbsViewType = _viewType
            End If
            If _tableNeedsUpdate Then
                _tableView.UpdateView()
                _tableNeedsUpdate = False
            End If
        ElseIf newType = Util.ViewType.kakd Then
            If _viewType = Util.ViewType.ThumbSmall Or _viewType = Util.ViewType.ThumbStandard Or _viewType = Util.ViewType.ThumbExtended Then
                _thumbsViewType = _viewType
            End If
            If _kakdNeedsUpdate Then
                _kakdForm.UpdateView(False)
                _kakdNeedsUpdate = False
            End If
        ElseIf newType = Util.ViewType.KD Then
            If _viewType = Util.ViewType.ThumbSmall Or _viewType = Util.ViewType.ThumbStandard Or _viewType = Util.ViewType.ThumbExtended Then
                _thumbsViewType = _viewType
            End If
            If _KDNeedsUpdate Then
                _kDForm.UpdateView(False)
                _KDNeedsUpdate = False
            End If
        Else
            ' Thumbnails are rebuilt when data changed or when the size differs. For example,
            ' going from ThumbStandard to ThumbExtended rebuilds even with no pending flag, while
            ' returning to the recorded ThumbSmall with the flag clear only switches _viewType.
            If _thumbsNeedsUpdate OrElse Not newType = _thumbsViewType Then
                _thumbNailView.CurrentViewType = newType
                _thumbNailView.UpdateView(Nothing, False)
                _thumbsNeedsUpdate = False
            End If
            _thumbsViewType = newType
        End If
        _viewType = newType
    End Sub

    ''' <summary>
    ''' Table variant of the refresh-now-or-defer pattern that the four Handle*Updating methods
    ''' share. It refreshes only if the table is the visible view; otherwise ChangeViewType or
    ''' PrintClick refreshes it later.
    ''' </summary>
    Private Sub HandleTableUpdating()
        If _viewType = Util.ViewType.List Then
            _tableView.UpdateView()
        Else
            _tableNeedsUpdate = True
        End If
    End Sub

    ''' <summary>
    ''' Any of the three thumbnail sizes counts as the thumbnail view being visible.
    ''' </summary>
    Private Sub HandleThumbsUpdating()
        If _viewType = Util.ViewType.ThumbSmall _
                OrElse _viewType = Util.ViewType.ThumbStandard _
                OrElse _viewType = Util.ViewType.ThumbExtended Then
            _thumbNailView.UpdateView(Nothing, False)
        Else
            _thumbsNeedsUpdate = True
        End If
    End Sub

    Private Sub HandleKakdUpdating()
        If _viewType = Util.ViewType.kakd Then
            _kakdForm.UpdateView(False)
        Else
            _kakdNeedsUpdate = True
        End If
    End Sub

    Private Sub HandleKDUpdating()
        If _viewType = Util.ViewType.KD Then
            _kDForm.UpdateView(False)
        Else
            _KDNeedsUpdate = True
        End If
    End Sub

    Private Sub UpdateTitle()
        Text = GetTitle()
    End Sub

    ''' <summary>
    ''' Builds the window title from the application title. For example, with no current file name:
    ''' zero files gives just the title, one file gives "Title [name.bme]", and two or more give
    ''' "Title [Multiple files]". A current file name always takes precedence over the loaded files.
    ''' </summary>
    Private Function GetTitle() As String
        Dim applicationTitle As String = My.Application.Info.Title

        Dim title As String
        If CurrentFileName Is Nothing Then
            If _kinData.Files = 0 Then
                title = applicationTitle
            ElseIf _kinData.Files = 1 Then
                title = applicationTitle & " [" & System.IO.Path.GetFileName(_kinData.FileData(0).OpenFileName) & "]"
            Else
                title = applicationTitle & " [Multiple files]"
            End If
        Else
            title = applicationTitle & " [" & System.IO.Path.GetFileName(CurrentFileName) & "]"
        End If
        Return title
    End Function

    ''' <summary>
    ''' Fills one report section, called through the report manager's PrepareReportSection event for
    ''' each configured section. The section's internal name selects which view prints, and the same
    ''' common header variables are then set for every section.
    ''' </summary>
    Private Sub PrepareReportSection(ByVal e As PrepareReportSectionEventArgs)
        Dim name As String = e.ReportSection.ReportSectionName
        If name = My.Resources.FILE_PROPERTIES_REPORT_SECTION Then
            FilePropertiesDialog.PrintFileProperties(_kinData, CurrentFileName, e, "FileProperties")
            e.Variables.SetVariable("PageHeader.Title", My.Resources.FILE_PROPERTIES_REPORT_SECTION_DISPLAY)
        ElseIf name = My.Resources.TABLE_REPORT_SECTION Then
            _tableView.PrintTable(e, "Tables.WMF")
            e.Variables.SetVariable("PageHeader.Title", _tableTabPage.Text)
        ElseIf name = My.Resources.THUMBNAILS_REPORT_SECTION Then
            _thumbNailView.PrintThumbnails(e, "OneRowWithFourThumbnails")
            e.Variables.SetVariable("PageHeader.Title", _thumbnailsTabPage.Text)
        ElseIf name = My.Resources.KAKDPLOT_REPORT_SECTION Then
            ' KD sections are added in PrintClick under the kakd internal names, so only the
            ' display name tells them apart. They are printed by _kDForm with False as the third
            ' argument, and the kakd sections by _kakdForm with True.
            If e.ReportSection.DisplayName = My.Resources.KDPLOT_REPORT_SECTION_DISPLAY Then
                _kDForm.PrintPlot(e, "kakdPlot", False)
                e.Variables.SetVariable("PageHeader.Title", My.Resources.KDPLOT_REPORT_SECTION_DISPLAY)
            Else
                _kakdForm.PrintPlot(e, "kakdPlot", True)
                e.Variables.SetVariable("PageHeader.Title", My.Resources.KAKDPLOT_REPORT_SECTION_DISPLAY)
            End If
        ElseIf name = My.Resources.KAKDPLOTTABLE_REPORT_SECTION Then
            If e.ReportSection.DisplayName = My.Resources.KDPLOTTABLE_REPORT_SECTION_DISPLAY Then
                _kDForm.PrintTable(e, "Tables.WMF")
                e.Variables.SetVariable("PageHeader.Title", My.Resources.KDPLOTTABLE_REPORT_SECTION_DISPLAY)
            Else
                _kakdForm.PrintTable(e, "Tables.WMF")
                e.Variables.SetVariable("PageHeader.Title", My.Resources.KAKDPLOTTABLE_REPORT_SECTION_DISPLAY)
            End If
        End If

        e.Variables.SetVariable("Type", "Kinetic Summary")

        ' The layout may not define every header variable, so each one is set only if the
        ' section's variables already contain it.
        If e.Variables.Contains("PageHeader.FileName") Then
            If CurrentFileName Is Nothing Then
                ' An unsaved data set prints an empty file name instead of Nothing.
                e.Variables.SetVariable("PageHeader.FileName", "")
            Else
                e.Variables.SetVariable("PageHeader.FileName", CurrentFileName)
            End If
        End If

        If e.Variables.Contains("PageHeader.FileIsDirty") Then
            If Dirty Then
                e.Variables.SetVariable("PageHeader.FileIsDirty", "True")
            Else
                e.Variables.SetVariable("PageHeader.FileIsDirty", "False")
            End If
        End If

        If e.Variables.Contains("PageHeader.PrintDateAndTime") Then
            e.Variables.SetVariable("PageHeader.PrintDateAndTime", _printTime.ToString())
        End If

        If e.Variables.Contains("PageHeader.SoftwareName") Then
            e.Variables.SetVariable("PageHeader.SoftwareName", "Solrato S200 Kinetics Summary Software")
        End If

        If e.Variables.Contains("PageHeader.SoftwareVer") Then
            e.Variables.SetVariable("PageHeader.SoftwareVer", S200KinSummaryGlobal.APPLICATION_VERSION)
        End If

        If e.Variables.Contains("PageHeader.InstrumentId") Then
            e.Variables.SetVariable("PageHeader.InstrumentId", InstrumentIdForPrint)
        End If
    End Sub


    ''' <summary>
    ''' Splits the raw command line into arguments, one token per call to GetQuotedString until the
    ''' remaining text is empty. For example, the line "a b" c yields the two items a b and c.
    ''' </summary>
    Private Shared Function GetCommandLineArguments() As StringCollection
        Dim cmdString As String, arg As String
        Dim cmdColl As New StringCollection
        cmdString = Command()

        While cmdString.Length > 0
            arg = GetQuotedString(cmdString)
            cmdColl.Add(arg)
        End While

        Return cmdColl

    End Function

    ''' <summary>
    ''' Returns the next token and removes it from sourceString through ByRef, which is what moves
    ''' the loop in GetCommandLineArguments forward. A token in double quotes may contain blanks;
    ''' any other token ends at the first blank.
    ''' </summary>
    Private Shared Function GetQuotedString(ByRef sourceString As String) As String
        Dim quotedString As String, firstBlank As Integer

        sourceString = LTrim(sourceString)
        If sourceString.Substring(0, 1) = """" Then
            'In VB.NET, double quotes must be escaped by two double quotes within quoted strings
            firstBlank = InStr(2, sourceString, """")
            If firstBlank > 0 Then
                sourceString = Mid(sourceString, 2)
                ' For example, with "a b" c the closing quote is found at 5. After the opening
                ' quote is dropped, Substring(0, 3) gives a b and Mid(…, 5) leaves " c", whose
                ' leading blank the next call trims.
                quotedString = sourceString.Substring(0, firstBlank - 2)
                sourceString = Mid(sourceString, firstBlank)
                Return quotedString
            End If
        End If
        ' An unquoted token, or an opening quote with no closing quote, ends at the first blank.
        ' The last token takes the whole rest and empties sourceString, which ends the loop in the
        ' caller.
        firstBlank = InStr(sourceString, " ")
        If firstBlank > 0 Then
            quotedString = sourceString.Substring(0, firstBlank - 1)
            sourceString = Mid(sourceString, firstBlank + 1)
        Else
            quotedString = Trim(sourceString)
            sourceString = ""
        End If
        Return quotedString
    End Function

    ''' <summary>
    ''' Used after changing which fits are checked for display. Every view is affected, so all four
    ''' get refreshed or flagged and the data is marked unsaved.
    ''' </summary>
    Private Sub UpdateAllViews()
        Dirty = True
        HandleTableUpdating()
        HandleThumbsUpdating()
        HandleKakdUpdating()
        HandleKDUpdating()
    End Sub

#End Region

#Region "Opening and closing Kinetic Summary files"

    ''' <summary>
    ''' Setting the name always recomputes the title, because GetTitle depends on it.
    ''' </summary>
    Private Property CurrentFileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
            UpdateTitle()
        End Set
    End Property

    ''' <summary>
    ''' Like CurrentFileName, setting this refreshes the title.
    ''' </summary>
    Private Property Dirty() As Boolean
        Get
            Return _dirty
        End Get
        Set(ByVal value As Boolean)
            _dirty = value
            UpdateTitle()
        End Set
    End Property

    ''' <summary>
    ''' Returns the instrument id shared by all loaded files, or "Multiple" once a later file
    ''' disagrees. For example, ids A, A give A and A, B give Multiple. A Nothing before the first
    ''' id is skipped, so Nothing, A gives A, but A, Nothing gives Multiple. No data or zero files
    ''' give Nothing.
    ''' </summary>
    Private ReadOnly Property InstrumentIdForPrint() As String
        Get
            If _kinData Is Nothing Then
                Return Nothing
            End If
            Dim iid As String = Nothing
            For i As Integer = 0 To _kinData.Files - 1
                Dim iidThis As String = _kinData.FileData(i).InstrumentIdForPrint()
                If iid Is Nothing Then
                    iid = iidThis
                ElseIf iidThis Is Nothing OrElse String.Compare(iid, iidThis) <> 0 Then
                    'More iids between rows in the consolidated file. Shall not be printed.
                    Return "Multiple"
                End If
            Next
            Return iid
        End Get
    End Property

    ''' <summary>
    ''' Loads files into _kinData, either replacing the current data or, with appendFile, adding to
    ''' it. It then pushes the new data and column lists into every view and records the names in
    ''' the recent-file list. An empty fileName shows a multi-select open dialog; a given name is
    ''' read directly.
    ''' </summary>
    Private Sub FileOpen(Optional ByVal fileName As String = "", Optional ByVal appendFile As Boolean = False)
        Dim fileDialog As System.Windows.Forms.OpenFileDialog = Nothing
        Try
            ' Appending keeps the current data, so the save question is asked only when replacing
            ' it. Answering Cancel, or a failed save, abandons the open.
            If Not appendFile And Dirty Then
                If Not SaveFileQuestion() Then
                    Exit Try
                End If
            End If
            Dim index As Integer
            Dim errors As Integer
            Dim fileNames As String()

            If String.IsNullOrEmpty(fileName) Then
                fileDialog = New System.Windows.Forms.OpenFileDialog
                With fileDialog
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .Multiselect = True
                    If appendFile Then
                        .Title = "Append file"
                    End If
                    .Filter = "Files containing evaluations (*.bme; *.bks)|*.bme;*.bks|Solrato S200 Evaluation Files (*.bme)|*.bme|Solrato S200 Kinetics Summary Files (*.bks)|*.bks"
                    .FileName = fileName
                    ' Exit Sub from inside the Try still runs the Finally block, which disposes
                    ' the dialog.
                    If .ShowDialog(Me) <> DialogResult.OK Then
                        Exit Sub
                    End If
                End With
                fileNames = fileDialog.FileNames
                If fileNames.Length = 0 Then
                    Exit Try
                End If
            Else
                ' A given name, such as from the recent-file list or the command line, skips the
                ' dialog.
                fileNames = New String() {fileName}
            End If

            If Not appendFile Then
                ' Quiet because the save question was already asked above. Without quiet it would
                ' be asked twice.
                FileClose(True)
            End If
            ' The file count before reading; subtracting it afterwards gives how many files the
            ' read dialog added.
            index = _kinData.Files

            Using dialog As New KineticsDataReadDialog(_kinData, fileNames, True)
                If (dialog.ShowDialog() = DialogResult.Cancel) Then
                    Exit Try
                End If
            End Using

            ' For example, with 2 files loaded and an append that reads 1 more, the result is 3 -
            ' 2 = 1. Despite its name, this variable counts files added.
            errors = _kinData.Files - index

            If appendFile Then
                If errors > 0 Then
                    Dirty = True
                End If
            Else
                ' Only a single .bks file that actually loaded becomes the current file, with the
                ' data marked clean. Evaluation files or several files form a new unsaved set with
                ' freshly initialized column lists, so Save later asks for a name.
                If fileNames.Length = 1 AndAlso errors > 0 AndAlso String.Compare(System.IO.Path.GetExtension(fileNames(0)), ".bks", True) = 0 Then
                    Me.CurrentFileName = fileNames(0)
                    Me.Dirty = False
                Else
                    Me.CurrentFileName = Nothing
                    If errors > 0 Then
                        Dirty = True
                    End If
                    _kinData.InitializeColumnLists()
                End If
            End If
            ' Table and plot views are rebuilt now and their flags cleared. Thumbnails follow the
            ' deferred path, so they are rebuilt only if visible.
            _tableView.Columns = _kinData.TableColumnList
            _tableView.KineticDataUpdated(appendFile)
            _tableView.UpdateColumnsAndData()
            _tableNeedsUpdate = False

            _thumbNailView.Columns = _kinData.TableColumnList
            _thumbNailView.KineticDataUpdated(appendFile)
            HandleThumbsUpdating()

            _kakdForm.Columns = _kinData.KaKdColumnList
            _kakdForm.KineticDataUpdated(appendFile)
            _kakdForm.UpdateColumnsAndData()
            _kakdNeedsUpdate = False

            _kDForm.Columns = _kinData.KDColumnList
            _kDForm.KineticDataUpdated(appendFile)
            _kDForm.UpdateColumnsAndData()
            _KDNeedsUpdate = False

            ' The Save and Print tool buttons are enabled only once data is present. FileClose
            ' disables them again.
            If (_kinData.Files > 0) Then
                _toolSaveFileButton.Enabled = True
                _toolPrintButton.Enabled = True
            End If

            'Update the FileMenu
            For Each fn As String In fileNames
                _recentFileList.AddFileInEval(fn)
            Next
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            Exit Sub
        Finally
            If fileDialog IsNot Nothing Then
                fileDialog.Dispose()
                fileDialog = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes all loaded data to a summary file and returns True on success. It returns False when
    ''' there is no data, when the user cancels the file dialog or the write dialog, or when an
    ''' exception was reported. Saving is forced to a new name when saveAs is set or when no current
    ''' file exists.
    ''' </summary>
    Private Function FileSave(ByVal saveAs As Boolean) As Boolean
        If _kinData Is Nothing OrElse _kinData.Files = 0 Then
            Return False
        End If

        Dim fileName As String

        Try
            If saveAs OrElse (CurrentFileName Is Nothing) Then
                Dim fd As New System.Windows.Forms.SaveFileDialog
                With fd
                    .CheckPathExists = True
                    .DefaultExt = "*.bks"
                    .Filter = "Solrato S200 Kinetics Summary Files (*.bks)|*.bks"
                    ' When a single evaluation file was loaded and never saved, its name without
                    ' extension is offered as the default.
                    If (CurrentFileName Is Nothing And _kinData.Files = 1) Then
                        .FileName = System.IO.Path.GetFileNameWithoutExtension(_kinData.FileData(0).OpenFileName)
                    End If
                    If .ShowDialog(Me) <> DialogResult.OK Then
                        Return False
                    End If
                    fileName = .FileName
                End With
            Else
                fileName = CurrentFileName
            End If

            ' The same dialog class used for reading, given the target name and False as its third
            ' argument, where FileOpen passes True. Cancelling leaves the file name and Dirty
            ' unchanged.
            Using dialog As New KineticsDataReadDialog(_kinData, New String() {fileName}, False)
                If (dialog.ShowDialog = DialogResult.Cancel) Then
                    Return False
                End If
            End Using

            ' The current name and the clean state are updated only after the write dialog
            ' completes.
            CurrentFileName = fileName
            Dirty = False
            _recentFileList.AddFileInEval(fileName)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Empties the data and resets all views, buttons, name and dirty state. It returns False only
    ''' when the save question is cancelled or the save it triggers fails. With quiet set, unsaved
    ''' changes are discarded without asking.
    ''' </summary>
    Private Function FileClose(ByVal quiet As Boolean) As Boolean
        If Dirty AndAlso Not quiet Then
            If Not SaveFileQuestion() Then
                Return False
            End If
        End If

        ' The data is cleared first so that each view's KineticDataUpdated and refresh see the
        ' empty set.
        _kinData.Clear()
        _tableView.KineticDataUpdated(False)
        HandleTableUpdating()
        _thumbNailView.KineticDataUpdated(False)
        HandleThumbsUpdating()
        _kakdForm.KineticDataUpdated(False)
        HandleKakdUpdating()
        _kDForm.KineticDataUpdated(False)
        HandleKDUpdating()
        _toolSaveFileButton.Enabled = False
        _toolPrintButton.Enabled = False
        Dirty = False
        CurrentFileName = Nothing
        GarbageCollect()
        Return True
    End Function

    ''' <summary>
    ''' Forces a full collection and waits for finalizers, so memory held by the released data is
    ''' reclaimed right after closing.
    ''' </summary>
    Private Shared Sub GarbageCollect()
        'Make the garbage collector work harder to free the memory
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Maps the Yes/No/Cancel answer to whether the caller may go on. No continues without saving,
    ''' Cancel stops, and Yes continues only if the save succeeded.
    ''' </summary>
    Private Function SaveFileQuestion() As Boolean
        Select Case MessageBox.Show(My.Resources.SAVEQUESTION_TEXT, My.Application.Info.Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case DialogResult.Yes
                If FileSave(False) Then
                    Return True
                Else
                    Return False
                End If
            Case DialogResult.No
                Return True
            Case DialogResult.Cancel
                Return False
        End Select
    End Function

#End Region

#Region "Handling events from the parametric plot, the table and the thumbnails"

    ''' <summary>
    ''' A new ordering in the table or the thumbnails is applied to the other one. The sender
    ''' already shows it, so it is skipped.
    ''' </summary>
    Private Sub NewArrangeOrder(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles _thumbNailView.ThumbNailViewNewArrangeOrder, _tableView.NewArrangeOrder
        If Not sender Is _tableView Then
            HandleTableUpdating()
        End If
        If Not sender Is _thumbNailView Then
            HandleThumbsUpdating()
        End If
    End Sub

    ''' <summary>
    ''' Opens the details form for the fit that was double-clicked in any view. _kdForm and _kDForm
    ''' in the Handles lists are the same field, because Visual Basic identifiers ignore case.
    ''' </summary>
    Private Sub FitDoubleClick(ByVal sender As Object, ByVal e As ModelFitEventArgs) _
            Handles _thumbNailView.ThumbNailViewViewDetails, _tableView.RowViewDetails, _kakdForm.KaKdViewFitViewDetails, _kdForm.KaKdViewFitViewDetails
        Dim fit As ModelFit
        ' The fit is looked up in _kinData by the model's ID. If no fit matches, nothing opens.
        fit = _kinData.ModelFitFromId(e.Model.ID)
        If (fit IsNot Nothing) Then
            OpenResultForm(fit, Me)
        End If
    End Sub

    ''' <summary>
    ''' An exclusion in one view changes data that all four views show, so the data is marked
    ''' unsaved and every view except the sender is refreshed or flagged.
    ''' </summary>
    Private Sub ExcludeFit(ByVal sender As Object, ByVal e As ModelFitEventArgs) _
            Handles _thumbNailView.ThumbNailViewFitStatusChanged, _tableView.RowExcluded, _kakdForm.KaKdViewExcludeFit, _kdForm.KaKdViewExcludeFit
        Dirty = True
        If Not sender Is _tableView Then
            HandleTableUpdating()
        End If
        If Not sender Is _thumbNailView Then
            HandleThumbsUpdating()
        End If
        If Not sender Is _kakdForm Then
            HandleKakdUpdating()
        End If
        If Not sender Is _kDForm Then
            HandleKDUpdating()
        End If
    End Sub

    ''' <summary>
    ''' Only the table raises row inclusion, so the table itself is left alone and the other three
    ''' views are updated.
    ''' </summary>
    Private Sub IncludeModelDataRow(ByVal sender As Object, ByVal e As ModelFitEventArgs) _
            Handles _tableView.RowIncluded
        Dirty = True
        HandleThumbsUpdating()
        HandleKakdUpdating()
        HandleKDUpdating()
    End Sub

    ''' <summary>
    ''' The table does not raise this event, so it is always updated. Of the others, the sender is
    ''' skipped.
    ''' </summary>
    Private Sub RestoreExcludedRows(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles _thumbNailView.ThumbNailViewRestoreExcludedThumbs, _kakdForm.KaKdViewRestoreExcludedFits, _kdForm.KaKdViewRestoreExcludedFits
        Dirty = True
        HandleTableUpdating()
        If Not sender Is _thumbNailView Then
            HandleThumbsUpdating()
        End If
        If Not sender Is _kakdForm Then
            HandleKakdUpdating()
        End If
        If Not sender Is _kDForm Then
            HandleKDUpdating()
        End If
    End Sub

    ''' <summary>
    ''' Moves the current fit in every view except the sender. Setting it in another view can raise
    ''' that view's own CurrentRowMoved, which comes back here. The Static inProgress flag drops
    ''' those nested calls, so the views do not bounce the event between them. The flag is reset in
    ''' Finally even after an error.
    ''' </summary>
    Private Sub CurrentRowMoved(ByVal sender As Object, ByVal e As ModelFitEventArgs) _
            Handles _thumbNailView.ThumbNailViewCurrentChanged, _tableView.CurrentRowMoved, _kakdForm.CurrentRowMoved, _kdForm.CurrentRowMoved
        Static inProgress As Boolean
        If inProgress Then
            Exit Sub
        End If
        Try
            inProgress = True
            If Not sender Is _tableView Then
                _tableView.SelectFitRow(e.Model)
            End If
            If Not sender Is _thumbNailView Then
                _thumbNailView.CurrentFit = e.Model
            End If
            If Not sender Is _kakdForm Then
                _kakdForm.SelectFitRow(e.Model)
            End If
            If Not sender Is _kdForm Then
                _kdForm.SelectFitRow(e.Model)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            inProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Same re-entrancy guard and forwarding as CurrentRowMoved, applied to multi-fit selections.
    ''' </summary>
    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) _
        Handles _thumbNailView.ThumbNailViewSelectionChanged, _tableView.SelectionChanged, _kakdForm.SelectionChanged, _kDForm.SelectionChanged
        Static inProgress As Boolean
        If inProgress Then Exit Sub
        Try
            inProgress = True
            If sender IsNot _tableView Then
                _tableView.SelectFitRows(e.Models)
            End If
            If sender IsNot _thumbNailView Then
                _thumbNailView.SelectedFits = e.Models
            End If
            If sender IsNot _kakdForm Then
                _kakdForm.SelectFitRows(e.Models)
            End If
            If sender IsNot _kdForm Then
                _kdForm.SelectFitRows(e.Models)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            inProgress = False
        End Try
    End Sub

#End Region

#Region "Event handlers - menu"
    ''' <summary>
    ''' Open from the menu, the toolbar and the start button. All three share one handler that
    ''' passes no name, so the open dialog is shown.
    ''' </summary>
    Private Sub _fileOpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles _fileOpenToolStripMenuItem.Click, _toolOpenFileButton.Click, _openButton.Click
        Try
            FileOpen()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Open but with appendFile set, so the current data is kept and no save question is
    ''' asked.
    ''' </summary>
    Private Sub AppendEvaluationFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles _appendEvaluationFileToolStripMenuItem.Click, _appendButton.Click
        Try
            FileOpen("", True)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles _toolSaveFileButton.Click, _saveToolStripMenuItem.Click
        Try
            FileSave(False)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles _saveAsToolStripMenuItem.Click
        Try
            FileSave(True)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _closeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeToolStripMenuItem.Click
        Try
            FileClose(False)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _exitToolStripMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Edits the thumbnail scales. Thumbnails are regenerated only if either scale actually
    ''' changed, and the views showing them are refreshed or flagged.
    ''' </summary>
    Private Sub PreferencesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles _thumbNailPanel.SettingsButtonClick, _thumbNailView.ThumbNailViewDisplaySettings
        Dim oldCursor As Cursor = Nothing
        Try
            ' Static, so the dialog reopens on whichever tab was shown last. It is read back
            ' before the OK check, so even a cancelled dialog remembers its tab.
            Static sensorgramTabPageSelected As Boolean
            oldCursor = Cursor.Current

            Dim respVsConcIsEqual As Boolean = True
            Dim sensorgramIsEqual As Boolean = True

            Dim dialog As New ThumbnailSettingsDialog()
            dialog.Icon = FindForm.Icon
            dialog.SensorgramTabPageSelected = sensorgramTabPageSelected
            dialog.InitialRespVsConcScale = GlobalSettings.Thumbnails.RespVsConcScale
            dialog.InitialSensorgramScale = GlobalSettings.Thumbnails.SensorgramScale
            Using dialog
                Dim result = dialog.ShowDialog(FindForm)
                sensorgramTabPageSelected = dialog.SensorgramTabPageSelected
                If result <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If
                ' Comparisons are made before the new scales are assigned; afterwards the global
                ' settings would always equal the dialog.
                respVsConcIsEqual = GlobalSettings.Thumbnails.RespVsConcScale.SettingsEquals(dialog.RespVsConcScale)
                sensorgramIsEqual = GlobalSettings.Thumbnails.SensorgramScale.SettingsEquals(dialog.SensorgramScale)
                GlobalSettings.Thumbnails.RespVsConcScale = dialog.RespVsConcScale
                GlobalSettings.Thumbnails.SensorgramScale = dialog.SensorgramScale
            End Using
            If Not respVsConcIsEqual OrElse Not sensorgramIsEqual Then
                Cursor.Current = Cursors.WaitCursor
                Dim creator As New CurveThumbnailsCreator()
                ' Rebuilds the thumbnail images for every fit with the new scales. The views still
                ' need their own refresh, which the following calls do or defer.
                creator.CreateThumbnails(GlobalSettings.Thumbnails, _kinData.ModelFits, True)
                HandleThumbsUpdating()
                HandleKakdUpdating()
                HandleKDUpdating()
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub

    ''' <summary>
    ''' Exports a thumbnail summary based on the current file name and table columns. When the
    ''' export reports True, the table and both plot views are refreshed or flagged.
    ''' </summary>
    Private Sub _thumbNailView_ThumbNailViewExport(ByVal sender As Object, ByVal e As System.EventArgs) Handles _thumbNailView.ThumbNailViewExport
        Dim oldCursor As Cursor = Nothing
        Try
            oldCursor = Cursor
            Cursor = Cursors.WaitCursor
            Using export As New ScreeningExportControl()
                export.KinData = _kinData
                export.Columns = _kinData.TableColumnList
                If export.ExportThumbnailsSummary(Me, System.IO.Path.GetFileNameWithoutExtension(_fileName), _folderBrowserDialog, GlobalSettings.Thumbnails) Then
                    HandleTableUpdating()
                    HandleKakdUpdating()
                    HandleKDUpdating()
                End If
            End Using
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        Finally
            If Not oldCursor Is Nothing Then
                Cursor = oldCursor
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Column editor shared by the table panel and both plot panels. The sender picks the column
    ''' list, predefined set, table mode and plot flag, so the KD panel passes isKaKd True just like
    ''' the kakd panel.
    ''' </summary>
    Private Sub _tableColumnsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tablePanel.SettingsButtonClick, _kakdPanel.SettingsButtonClick, _KDPanel.SettingsButtonClick
        Try
            Dim [type] As PredefinedColumnsType
            Dim columnDefinitions As ColumnDefinitionList = Nothing
            Dim isKaKd As Boolean
            Dim tableMode As TableMode


            If sender Is _tablePanel Then
                [type] = PredefinedColumnsType.KineticsSummaryTable
                columnDefinitions = _kinData.TableColumnList
                isKaKd = False
                tableMode = TableMode.Selection
            ElseIf sender Is _kakdPanel Then
                [type] = PredefinedColumnsType.KineticsSummaryKaKd
                columnDefinitions = _kinData.KaKdColumnList
                isKaKd = True
                tableMode = TableMode.KaKdPlot

            ElseIf sender Is _KDPanel Then
                [type] = PredefinedColumnsType.KineticsSummaryKD
                columnDefinitions = _kinData.KDColumnList
                isKaKd = True
                tableMode = TableMode.KDplot

            End If

            ' The fits for the chosen table mode are materialized once and reused by all three
            ' column-list builders.
            Dim fits As ICollection(Of ModelFit) = _kinData.FitsQuery(tableMode).ToList()
            'Updated columns are what odl column setups: if the pdf is opened with an older program and there are 
            'new columns they are added, added at the end. 
            Dim updatedColumns As ColumnDefinitionList = columnDefinitions.CreateUpdatedColumns(fits, _kinData.MarkerNames)

            Dim factoryColumns As ColumnDefinitionList = ColumnDefinitionList.CreateFactoryColumns([type], fits, _kinData.MarkerNames)
            Dim templateColumns As ColumnDefinitionList = ColumnDefinitionList.CreateTemplateColumns([type], fits, _kinData.MarkerNames)

            ' The last argument tells the dialog whether the updated list matches the current one
            ' in visibility and order.
            Dim dialog As ColumnDialog = New ColumnDialog(True, updatedColumns, factoryColumns, templateColumns, isKaKd, updatedColumns.VisibilityAndOrderEqual(columnDefinitions))

            dialog.Icon = FindForm.Icon

            Using dialog
                If dialog.ShowDialog(FindForm) = DialogResult.OK Then
                    Dim oldCursor As Cursor = Cursor
                    Cursor = Cursors.WaitCursor
                    Try
                        ' The chosen columns are copied into the list taken from _kinData, after
                        ' which all three column-based views are rebuilt and their flags cleared.
                        ' Thumbnails are not refreshed here.
                        dialog.Columns.CopyAllTo(columnDefinitions)
                        _tableView.UpdateColumnsAndData()
                        _tableNeedsUpdate = False
                        _kakdForm.UpdateColumnsAndData()
                        _kakdNeedsUpdate = False
                        _kDForm.UpdateColumnsAndData()
                        _KDNeedsUpdate = False
                    Finally
                        Cursor = oldCursor
                    End Try
                End If
            End Using
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the table's selected fits as checked for display, then refreshes every view and marks
    ''' the data unsaved.
    ''' </summary>
    Private Sub _tablePanel_ShowSelectedMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tablePanel.ShowSelectedMenuItemClick
        Try
            For Each fit As ModelFit In _tableView.GetSelectedFitRows()
                fit.IsCheckedInKineticsSummary = True
            Next
            UpdateAllViews()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of Show selected: the selected fits are unchecked.
    ''' </summary>
    Private Sub _tablePanel_HideSelectedMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tablePanel.HideSelectedMenuItemClick
        Try
            For Each fit As ModelFit In _tableView.GetSelectedFitRows()
                fit.IsCheckedInKineticsSummary = False
            Next
            UpdateAllViews()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks every fit in the data set, not just the selected ones.
    ''' </summary>
    Private Sub _tablePanel_ShowAllMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tablePanel.ShowAllMenuItemClick
        Try
            For Each fit As ModelFit In _kinData.ModelFits
                fit.IsCheckedInKineticsSummary = True
            Next
            UpdateAllViews()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecks every fit in the data set.
    ''' </summary>
    Private Sub _tablePanel_HideAllMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tablePanel.HideAllMenuItemClick
        Try
            For Each fit As ModelFit In _kinData.ModelFits
                fit.IsCheckedInKineticsSummary = False
            Next
            UpdateAllViews()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Menu and toolbar items each come in pairs that map to one view type. The view is switched
    ''' first and the matching tab is then selected.
    ''' </summary>
    Private Sub ViewType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles _viewTableMenuItem.Click, _viewSmallThumbsMenuItem.Click, _viewStandardThumbsMenuItem.Click, _viewExtendedThumbsMenuItem.Click, _viewKaKdPlotMenuItem.Click, _viewKDPlotMenuItem.Click, _
            _toolViewTableMenuItem.Click, _toolViewSmallThumbsMenuItem.Click, _toolViewStandardThumbsMenuItem.Click, _toolViewExtendedThumbsMenuItem.Click, _toolViewKaKdPlot.Click, _toolViewKDPlot.Click
        Dim newType As Util.ViewType
        Try
            If sender Is _viewTableMenuItem OrElse sender Is _toolViewTableMenuItem Then
                newType = Util.ViewType.List
            ElseIf sender Is _viewSmallThumbsMenuItem OrElse sender Is _toolViewSmallThumbsMenuItem Then
                newType = Util.ViewType.ThumbSmall
            ElseIf sender Is _viewStandardThumbsMenuItem OrElse sender Is _toolViewStandardThumbsMenuItem Then
                newType = Util.ViewType.ThumbStandard
            ElseIf sender Is _viewExtendedThumbsMenuItem OrElse sender Is _toolViewExtendedThumbsMenuItem Then
                newType = Util.ViewType.ThumbExtended
            ElseIf sender Is _viewKaKdPlotMenuItem OrElse sender Is _toolViewKaKdPlot Then
                newType = Util.ViewType.kakd
            ElseIf sender Is _viewKDPlotMenuItem OrElse sender Is _toolViewKDPlot Then
                newType = Util.ViewType.KD
            End If
            ' The switch happens before the tab change. When the tab's Selecting handler runs, it
            ' finds _viewType or _thumbsViewType already set to the choice, so its own
            ' ChangeViewType call has nothing to do instead of first showing the previous
            ' thumbnail size.
            ChangeViewType(newType)
            If newType = Util.ViewType.List Then
                _tabControl.SelectedTab = _tableTabPage
            ElseIf newType = Util.ViewType.kakd Then
                _tabControl.SelectedTab = _kakdTabPage
            ElseIf newType = Util.ViewType.KD Then
                _tabControl.SelectedTab = _KDTabPage
            Else
                _tabControl.SelectedTab = _thumbnailsTabPage
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _propertiesToolStripMenuItem.Click
        Try
            FilePropertiesDialog.DoModal(Me, _kinData, CurrentFileName)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _aboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _aboutToolStripMenuItem.Click
        Try
            Dim softwareRegistration As New SoftwareRegistration
            Dim updates() As String = Nothing
            If SoftwareUpdates.KinSummaryIsAvailable Then
                updates = SoftwareUpdates.KinSummaryUpdates
            End If
            AboutDialogBox.ShowDialog(Me, "Solrato S200 Kinetics Summary Software", S200KinSummaryGlobal.APPLICATION_VERSION, softwareRegistration, updates, False, AboutDialogBox.AboutImage.S200KineticsSummary)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            If _kinData Is Nothing OrElse _kinData.Files = 0 Then
                HelpManager.ShowHelpTopic(Me, HelpTopic.StartView)
            ElseIf _viewType = Util.ViewType.List Then
                HelpManager.ShowHelpTopic(Me, HelpTopic.Table)
            ElseIf _viewType = Util.ViewType.kakd Then
                HelpManager.ShowHelpTopic(Me, HelpTopic.KaKdForm)
            ElseIf _viewType = Util.ViewType.KD Then
                HelpManager.ShowHelpTopic(Me, HelpTopic.KDForm)
            Else
                HelpManager.ShowHelpTopic(Me, HelpTopic.Thumbnails)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _contentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _contentsToolStripMenuItem.Click
        Try
            Help.HelpManager.Instance.ShowHelp(Me, HelpNavigator.TableOfContents)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _indexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _indexToolStripMenuItem.Click
        Try
            Help.HelpManager.Instance.ShowHelpIndex(Me)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a printer and sections, brings every stale view up to date so the report matches
    ''' the data, then starts the report. Section content is filled later by PrepareReportSection.
    ''' </summary>
    Private Sub PrintClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _toolPrintButton.Click, _printToolStripMenuItem.Click
        Try
            Dim reportConfiguration As New ReportConfiguration
            Dim printerName As String = ""
            Dim printerDialog As New PrinterDialog
            If printerDialog.DoModal(Me, printerName) <> DialogResult.OK Then
                printerDialog.Dispose()
                Exit Sub
            End If

            ' The four deferred updates are flushed, because a hidden view may still show data
            ' from before the last change.
            If (_tableNeedsUpdate) Then
                _tableView.UpdateView()
                _tableNeedsUpdate = False
            End If

            If (_thumbsNeedsUpdate) Then
                _thumbNailView.UpdateView(Nothing, False)
                _thumbsNeedsUpdate = False
            End If

            If (_kakdNeedsUpdate) Then
                _kakdForm.UpdateView(False)
                _kakdNeedsUpdate = False
            End If

            If (_KDNeedsUpdate) Then
                _kDForm.UpdateView(False)
                _KDNeedsUpdate = False
            End If

            If (printerDialog._filePropertiesCheckBox.Checked) Then
                reportConfiguration.AddReportSection(My.Resources.FILE_PROPERTIES_REPORT_SECTION, My.Resources.FILE_PROPERTIES_REPORT_SECTION_DISPLAY, Nothing, True)
            End If

            If (printerDialog._dataTableCheckBox.Checked) Then
                reportConfiguration.AddReportSection(My.Resources.TABLE_REPORT_SECTION, My.Resources.TABLE_REPORT_SECTION_DISPLAY, Nothing, True)
            End If

            If (printerDialog._thumbnailsCheckBox.Checked) Then
                reportConfiguration.AddReportSection(My.Resources.THUMBNAILS_REPORT_SECTION, My.Resources.THUMBNAILS_REPORT_SECTION_DISPLAY, Nothing, True)
            End If

            If (printerDialog._kakdPlotCheckBox.Checked) Then
                reportConfiguration.AddReportSection(My.Resources.KAKDPLOT_REPORT_SECTION, My.Resources.KAKDPLOT_REPORT_SECTION_DISPLAY, Nothing, True)
                reportConfiguration.AddReportSection(My.Resources.KAKDPLOTTABLE_REPORT_SECTION, My.Resources.KAKDPLOTTABLE_REPORT_SECTION_DISPLAY, Nothing, True)
            End If

            ' KD sections reuse the kakd internal section names with KD display names.
            ' PrepareReportSection uses the display name to route them to _kDForm.
            If (printerDialog._kdPlotCheckBox.Checked) Then
                reportConfiguration.AddReportSection(My.Resources.KAKDPLOT_REPORT_SECTION, My.Resources.KDPLOT_REPORT_SECTION_DISPLAY, Nothing, True)
                reportConfiguration.AddReportSection(My.Resources.KAKDPLOTTABLE_REPORT_SECTION, My.Resources.KDPLOTTABLE_REPORT_SECTION_DISPLAY, Nothing, True)
            End If
            printerDialog.Dispose()

            ' Taken just before printing, so every section's header shows this single time.
            _printTime = DateTime.Now
            reportConfiguration.ReportLayoutName = "Default"
            _reportManager.PrintReport(Me, printerName, reportConfiguration)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Each of the eight recent-file items opens the entry at its own position, 0 through 7, with
    ''' FileOpen's usual save question.
    ''' </summary>
    Private Sub _recentFileList1MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList1MenuItem.Click
        Try
            FileOpen(_recentFileList.FileName(0))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList2MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList2MenuItem.Click
        Try
            FileOpen(_recentFileList.FileName(1))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList3MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList3MenuItem.Click
        Try
            FileOpen(_recentFileList.FileName(2))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList4MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList4MenuItem.Click
        Try
            FileOpen(_recentFileList.FileName(3))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList5MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList5MenuItem.Click
        Try
            FileOpen(_recentFileList.FileName(4))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList6MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList6MenuItem.Click
        Try
            FileOpen(_recentFileList.FileName(5))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList7MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList7MenuItem.Click
        Try
            FileOpen(_recentFileList.FileName(6))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList8MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList8MenuItem.Click
        Try
            FileOpen(_recentFileList.FileName(7))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Check marks are recomputed each time the drop-down opens, so exactly the item for _viewType
    ''' is checked.
    ''' </summary>
    Private Sub ToolStripDropDownButton1_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles _toolViewButton.DropDownOpening
        Try
            _toolViewTableMenuItem.Checked = _viewType = Util.ViewType.List
            _toolViewSmallThumbsMenuItem.Checked = _viewType = Util.ViewType.ThumbSmall
            _toolViewStandardThumbsMenuItem.Checked = _viewType = Util.ViewType.ThumbStandard
            _toolViewExtendedThumbsMenuItem.Checked = _viewType = Util.ViewType.ThumbExtended
            _toolViewKaKdPlot.Checked = _viewType = Util.ViewType.kakd
            _toolViewKDPlot.Checked = _viewType = Util.ViewType.KD
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub ViewToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles _viewToolStripMenuItem.DropDownOpening
        Try
            _viewTableMenuItem.Checked = _viewType = Util.ViewType.List
            _viewSmallThumbsMenuItem.Checked = _viewType = Util.ViewType.ThumbSmall
            _viewStandardThumbsMenuItem.Checked = _viewType = Util.ViewType.ThumbStandard
            _viewExtendedThumbsMenuItem.Checked = _viewType = Util.ViewType.ThumbExtended
            _viewKaKdPlotMenuItem.Checked = _viewType = Util.ViewType.kakd
            _viewKDPlotMenuItem.Checked = _viewType = Util.ViewType.KD
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switching tabs directly keeps _viewType in step with the visible tab. The thumbnails tab
    ''' reuses the size recorded in _thumbsViewType.
    ''' </summary>
    Private Sub _tabControl_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles _tabControl.Selecting
        Try
            If e.TabPage Is _tableTabPage Then
                ChangeViewType(Util.ViewType.List)
            ElseIf e.TabPage Is _kakdTabPage Then
                ChangeViewType(Util.ViewType.kakd)
            ElseIf e.TabPage Is _KDTabPage Then
                ChangeViewType(Util.ViewType.KD)
            Else
                ChangeViewType(_thumbsViewType)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Properties, Save, Save As and Print are enabled only while data is loaded.
    ''' </summary>
    Private Sub FileToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fileToolStripMenuItem.DropDownOpening
        Try
            Dim enabled As Boolean = _kinData IsNot Nothing AndAlso _kinData.Files > 0
            _propertiesToolStripMenuItem.Enabled = enabled
            _saveToolStripMenuItem.Enabled = enabled
            _saveAsToolStripMenuItem.Enabled = enabled
            _printToolStripMenuItem.Enabled = enabled
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region "Loading and closing MainForm"
    ''' <summary>
    ''' Creates the shared data object and then the four views, each wrapped in a ToolStripPanel on
    ''' its own tab and bound to the same _kinData and its column lists.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        _kinData = New KineticData(Me)
        ' Must follow the creation of _kinData, because both setters call GetTitle, which reads
        ' _kinData.Files.
        CurrentFileName = Nothing
        Dirty = False

        _tableView = New SelectionViewUserControl()
        _tableView.Columns = _kinData.TableColumnList
        _tableView.KinData = _kinData
        _tablePanel = New ToolStripPanel(_tableView) With {.ToolsMenuVisible = True}
        _tableTabPage.Controls.Add(_tablePanel)
        _tablePanel.Dock = DockStyle.Fill

        _thumbNailView = New ThumbnailViewUserControl()
        _thumbNailView.Settings = GlobalSettings.Thumbnails
        _thumbNailView.Columns = _kinData.TableColumnList
        _thumbNailView.KinData = _kinData
        _thumbNailView.SelectionMode = ThumbnailSelectionMode.Click
        _thumbNailPanel = New ToolStripPanel(_thumbNailView)
        _thumbNailPanel.SettingsButtonText = "Display Settings..."
        _thumbnailsTabPage.Controls.Add(_thumbNailPanel)
        _thumbNailPanel.Dock = DockStyle.Fill
        _thumbNailView.DisplayStatusDefault = StatusDisplayMode.Disabled

        _kakdForm = New PlotOverviewControl()
        _kakdForm.Columns = _kinData.KaKdColumnList
        _kakdForm.KinData = _kinData
        _kakdPanel = New ToolStripPanel(_kakdForm)
        _kakdTabPage.Controls.Add(_kakdPanel)
        _kakdPanel.Dock = DockStyle.Fill

        _kDForm = New PlotOverviewControl()
        _kDForm.Columns = _kinData.KDColumnList
        _kDForm.KinData = _kinData
        _KDPanel = New ToolStripPanel(_kDForm)
        _KDTabPage.Controls.Add(_KDPanel)
        _KDPanel.Dock = DockStyle.Fill
        ' The two plot controls are the same type. This flag sets the KD one apart from the kakd
        ' one.
        _kDForm.IsKaKd = False

        ' The window starts on the thumbnails tab at standard size, with nothing pending.
        _viewType = Util.ViewType.ThumbStandard
        _tabControl.SelectedTab = _thumbnailsTabPage
        _tableNeedsUpdate = False
        _thumbsNeedsUpdate = False
        _kakdNeedsUpdate = False
        _KDNeedsUpdate = False
        KineticsAffinity.KineticsAffinity.KineticsSummaryHelp = True
        Me.Icon = My.Resources.kineticsSummaryProduct_256x256
    End Sub

    ''' <summary>
    ''' Closing asks the save question. A cancelled question or a failed save cancels the close, and
    ''' the settings are saved in either case.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not FileClose(False) Then
                e.Cancel = True
            End If
            GlobalSettings.SaveSettings()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Settings are loaded first, so later code and the views see the user's stored values. The
    ''' recent-file list, help file path and report manager are set up here, before any file can be
    ''' opened.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'Load user settings from earlier sessions
            GlobalSettings.LoadSettings()

            Dim softwareRegistration As New SoftwareRegistration
            Dim updates() As String = Nothing
            If SoftwareUpdates.KinSummaryIsAvailable Then
                updates = SoftwareUpdates.KinSummaryUpdates
            End If
            AboutDialogBox.ShowSplashScreen(Me, "Solrato S200 Kinetics Summary Software", S200KinSummaryGlobal.APPLICATION_VERSION, softwareRegistration, updates, False, AboutDialogBox.AboutImage.S200KineticsSummary)

            ' The capacity of 8 matches the eight recent-file menu items registered below.
            _recentFileList = New RecentFileList("Solrato S200 Kinetics Summary Software", 8)
            _recentFileList.AddMenuItem(_recentFileList1MenuItem)
            _recentFileList.AddMenuItem(_recentFileList2MenuItem)
            _recentFileList.AddMenuItem(_recentFileList3MenuItem)
            _recentFileList.AddMenuItem(_recentFileList4MenuItem)
            _recentFileList.AddMenuItem(_recentFileList5MenuItem)
            _recentFileList.AddMenuItem(_recentFileList6MenuItem)
            _recentFileList.AddMenuItem(_recentFileList7MenuItem)
            _recentFileList.AddMenuItem(_recentFileList8MenuItem)

            Help.HelpManager.Instance.HelpFilePath = Path.Combine(Application.StartupPath, "Solrato.S200.KinSummary.chm")
            _reportManager = New ReportManager(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.ReportManagerSource), False)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A file named as the first command-line argument is opened once the window is visible. Any
    ''' further arguments are ignored.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        Dim args As StringCollection = GetCommandLineArguments()
        If (args.Count > 0) Then
            Dim fileName As String = args(0)
            FileOpen(fileName)
        End If
    End Sub

    ''' <summary>
    ''' Errors while preparing a section are reported here, so they do not pass back into the report
    ''' manager.
    ''' </summary>
    Private Sub _reportManager_PrepareReportSection(ByVal sender As Object, ByVal e As PrepareReportSectionEventArgs) Handles _reportManager.PrepareReportSection
        Try
            PrepareReportSection(e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

End Class
