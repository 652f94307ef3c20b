' Manages one screening evaluation item: it owns a single ScreeningSettings object, which holds
' the model fits, thumbnail, adjustment and column settings, and it owns the results window built
' from those settings. A new item is built in OnCreate, which runs a setup dialog, the curve-set
' keys, the model fits and a modal MainScreeningForm. An existing item is rebuilt from a method
' section or from a saved section plus a binary stream. Create and edit fill a local settings
' object and adopt it only when the user accepts; otherwise a Finally block disposes it. Export,
' save, print and data sharing all hand the work to the current settings, and DisposeItem is the
' one teardown path for both the settings and the results window.
Imports Solrato.SolratoMathNameSpace
Imports Solrato.Controls.PlotLib.Plot2D
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp
Imports Solrato.X100.SharedModules.ExportToExcel
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.XmlManagement
Imports System.ComponentModel

''' <summary>
''' Each derived class must be named exactly like a KineticsAffinityMode member, because the mode is
''' parsed from the runtime type name.
''' </summary>
Public MustInherit Class ScreeningItemBase
    Inherits EvaluationItemBase

    ''' <summary>
    ''' Created lazily by OnShowResults and then reused; DisposeItem unhooks, closes and disposes
    ''' it.
    ''' </summary>
    Private _resultsForm As ScreeningResultsForm
    ''' <summary>
    ''' Stays Nothing until OnCreate, OpenFromMethodItemSpecific or OpenItemSpecific fills it, and
    ''' again after DisposeItem. Most members throw InvalidOperationException while it is Nothing.
    ''' </summary>
    Private _settings As ScreeningSettings
    ''' <summary>
    ''' Built once in the constructor; its lambdas read _name and the open file name each time they
    ''' are called, so later renames are seen.
    ''' </summary>
    Private ReadOnly _names As ItemAndEvaluationName
    ''' <summary>
    ''' Makes Dispose(Boolean) do its cleanup only on the first call.
    ''' </summary>
    Private _disposedValue As Boolean

    Protected Sub New()
        _names = New ItemAndEvaluationName(Function() _name,
                                           Function() System.IO.Path.GetFileNameWithoutExtension(_evaluationManager.OpenEvaluationFileName))
    End Sub

    Public ReadOnly Property Fits As List(Of ModelFit)
        Get
            ' Falls back to an empty list when there are no settings or fits. Otherwise ToList
            ' builds a new list on each call, so adding to or removing from it does not change the
            ' collection.
            If _settings Is Nothing OrElse _settings.ModelFits Is Nothing Then
                Return New List(Of ModelFit)
            End If
            Return _settings.ModelFits.ToList()
        End Get
    End Property

    Public ReadOnly Property MarkerNames As String()
        Get
            ' Unlike Fits, this has no empty fallback, so settings must already be initialized.
            Return _settings.ModelFits.MarkerNames
        End Get
    End Property

    Public ReadOnly Property Names As ItemAndEvaluationName
        Get
            Return _names
        End Get
    End Property

    Public ReadOnly Property ResponseUnit As String
        Get
            Return "RU"
        End Get
    End Property

    Friend ReadOnly Property ModelFits As ModelFitCollection
        Get
            Return _settings.ModelFits
        End Get
    End Property

    Private ReadOnly Property KineticsAffinityMode As KineticsAffinityMode
        Get
            ' Parsed on every access. For example, a subclass named KineticScreen yields
            ' KineticsAffinityMode.KineticScreen, while a type name that matches no member makes
            ' Enum.Parse throw ArgumentException.
            Return DirectCast([Enum].Parse(GetType(KineticsAffinityMode), Me.GetType().Name), KineticsAffinityMode)
        End Get
    End Property

    Public Overrides Sub DisconnectFromView()
        ' Remove eventhandlers
        MyBase.DisconnectFromView()
        ' Disconnecting also closes the results window and disposes the settings.
        DisposeItem()
    End Sub

    Protected Overrides Sub ExportToExcelItem(ByVal workSheet As ExcelWorkSheet)
        ' Exporting requires initialized settings; the export control only borrows them and is
        ' disposed when the Using block ends.
        If _settings Is Nothing Then
            Throw New InvalidOperationException("Settings not initialized.")
        End If
        Using exportControl = New ScreeningExportControl() With {.Settings = _settings}
            exportControl.ExportToExcel(workSheet)
        End Using
    End Sub

    Protected Overrides Sub ExportToXMLItem(ByRef section As XmlSection)
        If _settings Is Nothing Then
            Throw New InvalidOperationException("Settings not initialized.")
        End If
        Using exportControl = New ScreeningExportControl() With {.Settings = _settings}
            exportControl.ExportToXML(section)
        End Using
    End Sub

    Protected Overrides Function IncludeInExportToExcel() As Boolean
        Return True
    End Function

    Protected Overrides Function IncludeInExportToXML() As Boolean
        Return True
    End Function

    Protected Overrides Sub Initialize()
        KinAffSettings.Initialize(_dataReader, False, Me.IsKineticSummary)
        ' Gives PrintHandler a delegate to the evaluation manager's global-variable printing, so
        ' it can call it later.
        PrintHandler.PrintGlobal = New PrintGlobalVariables(AddressOf _evaluationManager.PrintGlobalVariables)
    End Sub

    Protected Overrides Sub OnClose()
        ' Closing the item runs the same teardown as disconnecting the view.
        DisconnectFromView()
    End Sub

    Protected Overrides Sub OnCreate(ByVal parent As Form, ByRef cancel As Boolean)
        ' The counter starts at 2, so if the default name is taken the loop tries "Name 2", then
        ' "Name 3", and so on, until the manager accepts one.
        Dim nameCounter As Integer = 2
        Name = ChildDisplayName
        Do While Not _evaluationManager.VerifyEvaluationItemName(Me, _name, String.Empty, True)
            Name = ChildDisplayName & " " & nameCounter.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
            nameCounter += 1
        Loop
        ' The setup starts with the unique name, and the user may change it in the dialog.
        Dim setup = New ScreeningSetup() With {.Name = Name}
        Using dlg As New CreateScreeningForm() With {.Icon = Icon, .ScreeningSetup = setup, .Text = "Create " & ChildDisplayName, .ScreeningDataProviderFacade = New ScreeningDataProviderFacade(New SampleDictionaryInfo(_dataReader), Me)}
            ' Cancelling here leaves the item without settings, because none exist yet.
            If dlg.ShowDialog(parent) <> DialogResult.OK Then
                cancel = True
                Exit Sub
            End If
        End Using
        Using progressForm As New ApplyMethodProgressForm(parent)
            progressForm.Text = "Create " & setup.Name
            progressForm.Show(parent)
            ' DoEvents lets the progress form paint before the long work that follows.
            Application.DoEvents()

            Name = setup.Name
            ' Stays local until the user accepts it. The Finally block disposes it unless
            ' ownership has moved to _settings and the variable has been set to Nothing.
            Dim settings As New ScreeningSettings(KineticsAffinityMode)
            ' Only affinity screens get adjustment settings here; kinetic screens leave the
            ' property as the constructor set it.
            If KineticsAffinityMode = KineticsAffinityMode.AffinityScreen Then
                settings.AdjustmentSettings = New AdjustmentSettings()
            End If
            Try
                ' Check amount of data sets
                settings.SampleMultipleRmaxKeys = SampleDictionaryInfo.CreateKeys(setup.CurveType, setup.Temperature, setup.SamplesIncluded)
                ' Flattens the curve-name combinations of all keys into one distinct list, which
                ' adjustment initialization needs.
                Dim curveNameCombinations = (From key In settings.SampleMultipleRmaxKeys From combination In key.CurveNameCombination.Value Select combination).Distinct().ToList()
                ' When there are more keys than MAX_CURVE_SETS, the progress form is hidden so the
                ' question is visible. Answering No cancels, and the Finally block disposes the
                ' settings.
                If settings.SampleMultipleRmaxKeys.Count > MAX_CURVE_SETS Then
                    progressForm.Visible = False
                    If EvalMessageBox(
                                    String.Format("The number of curve sets may exceed {0}." & vbCrLf & vbCrLf & "Evaluation of a large number of curve sets can cause performance deterioration and out-of-memory error messages." & vbCrLf & vbCrLf & "Do you want to continue anyway?", MAX_CURVE_SETS), MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Question) = DialogResult.No Then
                        cancel = True
                        Exit Sub
                    End If
                    progressForm.Visible = True
                End If
                If KineticsAffinityMode = KineticsAffinityMode.AffinityScreen Then
                    settings.AdjustmentSettings.InitializeAdjustmentForControls(_dataReader, curveNameCombinations)
                End If
                settings.ThumbnailSettings = New ThumbnailSettings()
                If KineticsAffinityMode = KineticsAffinityMode.KineticScreen Then
                    settings.ThumbnailSettings.ThumbnailPlotType = ThumbnailPlotType.Sensorgram
                End If
                ' The last argument is Nothing because no method section applies when creating
                ' from scratch, unlike OpenFromMethodItemSpecific.
                settings.ModelFits = New ModelFitCollection(_dataReader, KineticsAffinityMode, _names, settings.AdjustmentSettings, settings.ThumbnailSettings.ThumbnailPlotType, settings.SampleMultipleRmaxKeys, Nothing)
                ' The progress form is closed before any message or the modal screening form
                ' appears.
                progressForm.Hide()
                progressForm.Close()
                ' Messages collected while building the fits are shown together in one text
                ' dialog; creation then continues.
                If Not String.IsNullOrEmpty(settings.ModelFits.AllMessages) Then
                    Using dialog = New TextBoxDialog()
                        dialog.DoModal(parent, _name, settings.ModelFits.AllMessages)
                    End Using
                End If
                ' With no fits left there is nothing to screen, so creation is cancelled and the
                ' Finally block disposes the settings.
                If settings.ModelFits.Count = 0 Then
                    EvalMessageBox("There are no data sets available for the selected settings.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    cancel = True
                    Exit Sub
                End If
                settings.ColumnDefinitions = ColumnDefinitionList.CreateForMode(KineticsAffinityMode, settings.ModelFits, settings.ModelFits.MarkerNames)
                _name = setup.Name
                ' On OK the settings become the item's own, and clearing the local stops the
                ' Finally block from disposing them. Any other result cancels creation.
                If ShowScreeningForm(parent, settings, False) = DialogResult.OK Then
                    _settings = settings
                    settings = Nothing
                Else
                    cancel = True
                End If
            Finally
                ' Runs on every exit path, including the early Exit Sub and any exception.
                If settings IsNot Nothing Then
                    settings.Dispose()
                End If
            End Try
        End Using
    End Sub

    Protected Overrides Function OnEdit(ByVal parent As MdiParentBaseForm) As Boolean
        If parent Is Nothing Then
            Throw New ArgumentNullException("parent")
        End If
        Using progressForm As New ApplyMethodProgressForm(parent)
            progressForm.Text = "Edit " & Name
            progressForm.Show(parent)
            Application.DoEvents()
            Dim oldCursor = parent.Cursor
            parent.Cursor = Cursors.WaitCursor
            ' The edit works on a copy, so cancelling or failing leaves the current settings
            ' untouched.
            Dim settings = _settings.Copy(KineticsAffinityMode, _dataReader)
            Try
                ' Refreshes the copy against the current data; curves that were excluded or
                ' removed since can leave it with no fits.
                settings.UpdateForEdit(_dataReader, KineticsAffinityMode, _names)
                progressForm.Hide()
                progressForm.Close()

                ' The copy is disposed by the Finally block when the method returns False.
                If settings.ModelFits.Count = 0 Then
                    EvalMessageBox("The evaluation cannot be edited since all curves used in the evaluation have been excluded or removed.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
                If ShowScreeningForm(parent, settings, True) = DialogResult.OK Then
                    ' Accepting closes the open results window and disposes the old settings
                    ' before swapping in the copy, so the next OnShowResults rebuilds the window
                    ' from the new settings.
                    DisposeItem()
                    _settings = settings
                    settings = Nothing
                    Return True
                Else
                    Return False
                End If
            Finally
                If settings IsNot Nothing Then
                    settings.Dispose()
                End If
                ' The cursor is restored on every path, including exceptions.
                parent.Cursor = oldCursor
            End Try
        End Using
    End Function

    Protected Overrides Function OnRemove(ByVal silent As Boolean) As Boolean
        Return MyBase.OnRemove(silent)
    End Function

    Protected Overrides Sub OnShowResults(ByVal MDIParent As MdiParentBaseForm)
        If MDIParent Is Nothing Then
            Throw New ArgumentNullException("MDIParent")
        End If
        Dim oldCursor = MDIParent.Cursor
        MDIParent.Cursor = Cursors.WaitCursor
        Try
            ' The results form is built and wired only once; later calls just show the existing
            ' form again.
            If _resultsForm Is Nothing Then
                _resultsForm = New ScreeningResultsForm() With {.Text = Name, .ShowIcon = True, .Icon = Icon, .Mode = KineticsAffinityMode, .Settings = _settings.ThumbnailSettings, .MainScreeningFormSettings = _settings.MainScreeningFormSettings, .AdjustmentSettings = _settings.AdjustmentSettings, .KinData = _settings.ModelFits, .Columns = _settings.ColumnDefinitions, .ItemClassDisplayName = ChildDisplayName, .CreatedByPublishedMethod = CreatedByPublishedMethod, .ScreeningSettings = _settings}
                MDIParent.SetChildWindowState(_resultsForm, FormWindowState.Maximized)
                ' These handlers are removed again in DisposeItem.
                AddHandler _resultsForm.Closing, AddressOf ClosingHandler
                AddHandler _resultsForm.ShowResultsDialog, AddressOf ShowResultsDialogHandler
                AddHandler _resultsForm.PrintRequested, AddressOf HandleScreeningResultsFormPrintRequest
                _resultsForm.Show(MDIParent)
                ' The splitter is set after Show, once the form has its maximized size.
                _resultsForm.SetSplitter()
            Else
                _resultsForm.Show(MDIParent)
            End If
        Finally
            MDIParent.Cursor = oldCursor
        End Try
    End Sub

    Protected Overrides Sub OnUpdate(ByVal type As UpdateType)
        MyBase.OnUpdate(type)
        ' Updates are forwarded only while a results window exists.
        If _resultsForm IsNot Nothing Then
            _resultsForm.UpdateItem(type)
        End If
    End Sub

    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, ByRef cancel As Boolean, ByRef cancelMessage As String, ByRef infoMessage As String)
        ' Loading from a method is allowed only on an item that has no settings yet.
        If _settings IsNot Nothing Then
            Throw New InvalidOperationException("Settings already initialized.")
        End If
        Name = ChildDisplayName
        ' A model that this computer does not have fails this item alone, as no samples do.
        Dim modelSection As XmlSection = section.GetSection("Model")
        ' The model is checked before any settings are built, so a failure here needs no cleanup.
        If KineticsAffinity.CreateModelFromModelSection(modelSection) Is Nothing Then
            cancel = True
            cancelMessage = String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, "Failed to create {0} evaluation." & vbCrLf & "Model '{1}' not found.", ChildDisplayName, modelSection.GetAttribute("Name").Value)
            Exit Sub
        End If
        Dim settings As New ScreeningSettings(KineticsAffinityMode)
        Try
            ' Keys come from the data reader's method samples rather than from a setup dialog.
            settings.SampleMultipleRmaxKeys = SampleDictionaryInfo.CreateKeysForMethod(_dataReader)
            settings.ThumbnailSettings = New ThumbnailSettings()
            If KineticsAffinityMode = KineticsAffinityMode.AffinityScreen Then
                settings.AdjustmentSettings = New AdjustmentSettings()
                ' As in OnCreate, adjustment initialization needs the distinct curve-name
                ' combinations of all keys; kinetic screens get sensorgram thumbnails instead.
                Dim curveNameCombinations = (From key In settings.SampleMultipleRmaxKeys From combination In key.CurveNameCombination.Value Select combination).Distinct().ToList()
                settings.AdjustmentSettings.InitializeAdjustmentForControls(_dataReader, curveNameCombinations)
            Else
                settings.ThumbnailSettings.ThumbnailPlotType = ThumbnailPlotType.Sensorgram
            End If
            ' Unlike OnCreate, the method section is passed to the fit collection.
            settings.ModelFits = New ModelFitCollection(_dataReader, KineticsAffinityMode, _names, settings.AdjustmentSettings, settings.ThumbnailSettings.ThumbnailPlotType, settings.SampleMultipleRmaxKeys, section)
            ' Ownership moves to _settings before the remaining steps, so the Finally block does
            ' not dispose the adopted settings.
            If settings.ModelFits.Count > 0 Then
                cancel = False
                _settings = settings
                settings = Nothing
                ' Only the first fit's model is checked. An unavailable model still creates the
                ' item and only sets an info message.
                If Not KineticsAffinity.ModelCreators.VerifyModelAvailable(_settings.ModelFits.First().ModelBase, KineticsAffinityMode) Then
                    infoMessage = String.Format("The '{0}' evaluation was created but the fitting model included in the method is not available on this computer. Parameter settings cannot be displayed or modified for the model.", Name)
                End If
                _settings.ColumnDefinitions = ColumnDefinitionList.CreateForMode(KineticsAffinityMode, _settings.ModelFits, _settings.ModelFits.MarkerNames)
            Else
                ' Zero fits cancels with a message, and the Finally block disposes the unused
                ' settings.
                cancel = True
                cancelMessage = String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, "Failed to create {0} evaluation." & vbCrLf & "No samples found.", ChildDisplayName)
            End If
        Finally
            If settings IsNot Nothing Then
                settings.Dispose()
                settings = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The XML-only overload loads nothing; state is restored by the overload that also takes a
    ''' binary reader.
    ''' </summary>
    Protected Overrides Sub OpenItemSpecific(ByVal section As XmlSection)
    End Sub

    Protected Overrides Sub OpenItemSpecific(ByVal section As XmlSection, ByVal reader As System.IO.BinaryReader)
        If _settings IsNot Nothing Then
            Throw New InvalidOperationException("Settings already initialized.")
        End If
        ' The settings are rebuilt from the section and the binary stream together, so they must
        ' be read in the same form SaveItemSpecific writes them.
        _settings = New ScreeningSettings(section, reader, KineticsAffinityMode, _names, _dataReader, _evaluationManager.Preferences)
    End Sub

    Protected Overrides Sub SaveMergedMethod(ByVal showDialogDelegate As Func(Of Form, DialogResult), ByRef section As XmlSection, ByVal itemList As EvaluationItemCollection, ByRef evaluationItem As EvaluationItemBase, ByRef subItemIndex As Integer, ByRef cancel As Boolean)
        ' Candidates are gathered from every screening item in the list, not only this one. An
        ' empty array shows a warning and cancels the merge.
        Dim fitsAndScreenings = ScreeningModelBaseFlat.CreateArray(itemList.OfType(Of ScreeningItemBase)())
        If fitsAndScreenings.Length = 0 Then
            EvalMessageBox(ChildDisplayName & " will not be included in the evaluation method." & vbCrLf & "All curve sets contain multiple Rmax.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cancel = True
            Exit Sub
        End If
        Dim fitAndScreening As ScreeningModelBaseFlat = Nothing
        ' The user picks exactly one fit-and-screening pair in the dialog; any result other than
        ' OK cancels.
        Using methodForm As New ScreeningMethodForm() With {.Icon = Icon, .DisplayName = ChildDisplayName, .Mode = KineticsAffinityMode, .FitsAndScreenings = fitsAndScreenings}
            If showDialogDelegate(methodForm) <> DialogResult.OK Then
                cancel = True
                Exit Sub
            End If
            fitAndScreening = methodForm.CurrentFitAndScreening
        End Using
        ' The chosen screening may be a different item than this one; it is returned ByRef, and
        ' that item writes the method section.
        evaluationItem = fitAndScreening.Screening
        ' ToIndex encodes the choice as an index that SaveToMethod and SaveToMethodPreview turn
        ' back into a fit and model through FromIndex.
        subItemIndex = fitAndScreening.ToIndex()
        fitAndScreening.Screening.SaveToMethod(section, subItemIndex, cancel)
    End Sub

    Protected Overrides Sub Print(ByVal e As PrepareReportSectionEventArgs)
        ' Printing does nothing when there are no settings, unlike export and save, which throw.
        If _settings Is Nothing Then
            Return
        End If
        PrintHandler.Print(e, _name, _settings, KineticsAffinityMode)
    End Sub

    Protected Overrides Sub SaveItemSpecific(ByRef section As XmlSection)
    End Sub

    Protected Overrides Sub SaveItemSpecific(ByVal section As XmlSection, ByVal writer As System.IO.BinaryWriter)
        If _settings Is Nothing Then
            Throw New InvalidOperationException("Settings not initialized.")
        End If
        ' Writes both the section and the binary stream that OpenItemSpecific reads back.
        _settings.Save(section, writer)
    End Sub

    Protected Overrides Sub SaveToMethod(ByRef section As XmlSection, ByVal subItemIndex As Integer, ByRef cancel As Boolean)
        If _settings Is Nothing Then
            Throw New InvalidOperationException("Settings not initialized.")
        End If
        ' Resolves the sub-item index made by ToIndex back to one model fit and its model.
        Dim modelFitAndModelBase = ScreeningModelBaseFlat.FromIndex(Me, subItemIndex)
        Dim modelfit = modelFitAndModelBase.ModelFit
        Dim modelBase = modelFitAndModelBase.ModelBase
        ' The fit writes its own data first; then the collection's cut settings and annotations
        ' are appended as child sections.
        modelfit.SaveToMethod(section, modelBase)
        Dim cutSettingsSection As XmlSection = Util.CreateSection("cutSettings", section.Document)
        _settings.ModelFits.CutSettings.Save(cutSettingsSection)
        section.AddChildSection(cutSettingsSection)
        section.AddChildSection(AnnotationHandler.SaveAnnotations(_settings.ModelFits.Annotations, section.Document))
    End Sub

    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String, ByVal subItemIndex As Integer) As Boolean
        If _settings Is Nothing Then
            Throw New InvalidOperationException("Settings not initialized.")
        End If
        Dim modelFitAndModelBase = ScreeningModelBaseFlat.FromIndex(Me, subItemIndex)
        Dim modelfit = modelFitAndModelBase.ModelFit
        Dim modelBase = modelFitAndModelBase.ModelBase
        ' The preview uses the same fit, model, cut settings and annotations that SaveToMethod
        ' writes.
        evalItemPreview = modelfit.ToPreview(_settings.ModelFits.CutSettings, _settings.ModelFits.Annotations, modelBase, ChildDisplayName)
        Return True
    End Function

    Protected Overrides Sub updateName()
        ' A rename reaches only a results window that is already open; a later one takes its
        ' caption from Name.
        If _resultsForm IsNot Nothing Then
            _resultsForm.Text = _name
            _resultsForm.UpdateItem(UpdateType.Name)
        End If
    End Sub

    Protected Overrides Sub ShareData(ByVal itemData As EvaluationItemData)
        If _settings Is Nothing Then
            Throw New InvalidOperationException("Settings not initialized.")
        End If
        ' Sharing requires initialized settings and passes the class name along with the item
        ' data.
        _settings.ShareData(itemData, _className)
    End Sub

    Public Overrides Sub UpdatePrintSections()
        ' PrintHandler gets the clear and add operations as callbacks, so it can rebuild this
        ' item's print sections.
        PrintHandler.UpdatePrintSections(AddressOf ClearAllPrintSections, AddressOf AddPrintSection, _classDisplayName, _name, KineticsAffinityMode)
    End Sub

#Region "Dispose"

    ''' <summary>
    '''     Disposes the object, can be overridden to add additional clean up actions
    ''' </summary>
    ''' <param name="disposing">Is called while disposing</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Cleanup runs once. Windows and settings are released only when disposing is True,
            ' but the fields are cleared in both cases.
            If Not Me._disposedValue Then
                If disposing Then
                    Me.DisposeItem()
                End If
                _resultsForm = Nothing
                _settings = Nothing
            End If
            Me._disposedValue = True
        Finally
            ' The base class is disposed even if DisposeItem throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

#Region "Private methods"

    Private Function ShowScreeningForm(ByVal parent As Form, ByVal settings As ScreeningSettings, ByVal isEdit As Boolean) As DialogResult
        Using initializationForm = New MainScreeningForm() With {.Mode = KineticsAffinityMode, .IsEdit = isEdit, .Text = Name, .ShowIcon = True, .Icon = Icon, .Settings = settings.ThumbnailSettings, .MainScreeningFormSettings = settings.MainScreeningFormSettings, .AdjustmentSettings = settings.AdjustmentSettings, .KinData = settings.ModelFits, .Columns = settings.ColumnDefinitions, .CreatedByPublishedMethod = CreatedByPublishedMethod, .ScreeningSettings = settings}
            Dim captionHeight = SystemInformation.CaptionHeight
            Dim workingArea = Screen.FromControl(parent).WorkingArea
            ' The dialog fills the working area below one caption height. For example, a 1920x1040
            ' working area with a 23-pixel caption gives bounds (0, 23, 1920, 1017).
            initializationForm.SetDesktopBounds(0, captionHeight, workingArea.Width, workingArea.Height - captionHeight)
            initializationForm.SetSplitter()
            ' Handlers are attached only for the modal session and removed right after ShowDialog
            ' returns, before the form is disposed.
            AddHandler initializationForm.ShowResultsDialog, AddressOf ShowResultsDialogHandler
            AddHandler initializationForm.PrintRequested, AddressOf HandleMainScreeningFormPrintRequest
            Dim result = initializationForm.ShowDialog(parent)
            RemoveHandler initializationForm.ShowResultsDialog, AddressOf ShowResultsDialogHandler
            RemoveHandler initializationForm.PrintRequested, AddressOf HandleMainScreeningFormPrintRequest
            Return result
        End Using
    End Function

    Friend Sub HandleMainScreeningFormPrintRequest(ByVal sender As Object, ByVal e As ActiveMainScreeningFormEventArgs)
        Try
            ' The label is "Affinity" by default and "Kinetics" for kinetic screens; it is passed
            ' to the printed details.
            Dim affinity As String = "Affinity"

            If KineticsAffinityMode = KineticsAffinityMode.KineticScreen Then
                affinity = "Kinetics"
            End If

            PrintHandler.PrintScreeningDetails(e.Form, e.Form.Mode, affinity, Name, e.Form.ScreeningSettings, _evaluationManager)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(e.Form, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as HandleMainScreeningFormPrintRequest, but for a request raised by the
    ''' results window.
    ''' </summary>
    Friend Sub HandleScreeningResultsFormPrintRequest(ByVal sender As Object, ByVal e As ActiveScreeningResultsFormEventArgs)
        Try
            Dim affinity As String = "Affinity"

            If KineticsAffinityMode = KineticsAffinityMode.KineticScreen Then
                affinity = "Kinetics"
            End If

            PrintHandler.PrintScreeningDetails(e.Form, e.Form.Mode, affinity, Name, e.Form.ScreeningSettings, _evaluationManager)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(e.Form, ex)
        End Try
    End Sub


    Private Sub DisposeItem()
        ' Handlers are removed before Close, so the Closing event that Close raises does not reach
        ' ClosingHandler and call CloseView during teardown.
        If Not _resultsForm Is Nothing Then
            RemoveHandler _resultsForm.Closing, AddressOf ClosingHandler
            RemoveHandler _resultsForm.ShowResultsDialog, AddressOf ShowResultsDialogHandler
            RemoveHandler _resultsForm.PrintRequested, AddressOf HandleScreeningResultsFormPrintRequest
            _resultsForm.Close()
            _resultsForm.Dispose()
            _resultsForm = Nothing
        End If
        ' After this, members that need settings throw until new settings are loaded.
        If _settings IsNot Nothing Then
            _settings.Dispose()
            _settings = Nothing
        End If
    End Sub

    Private Sub ClosingHandler(ByVal sender As Object, ByVal e As CancelEventArgs)
        Try
            ' A user closing the results window closes the view; errors are reported against the
            ' main form.
            CloseView()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_evaluationManager.MainForm, ex)
        End Try
    End Sub

    Private Sub ShowResultsDialogHandler(ByVal sender As Object, ByVal e As ModelFitEventArgs)
        Try
            ' The adapter ties this item to the model chosen in the event, for the details dialog.
            Dim adapter = New ScreeningResultsAdapter(Me, e.Model)
            Using dialog = New KineticsAffinityResultsForm(adapter, _names) With {.ButtonsVisible = True, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent}
                dialog.Size = New Size(800, 609)
                dialog.UpdateResultsForDialog(e.Model)
                dialog.Text = "Evaluation Details - Item " & e.Model.Item
                ' The form that raised the event owns the modal details dialog.
                dialog.ShowDialog(CType(sender, Form))
            End Using
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_evaluationManager.MainForm, ex)
        End Try
    End Sub

#End Region

End Class
