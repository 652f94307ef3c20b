' Runs one calibration-free concentration evaluation item: it builds a curve set from the data
' reader, drives the wizard where curves and a model are chosen, keeps one fitted model per fit,
' and shows them in a results window. Items are created through the wizard, reopened from a saved
' section, or rebuilt from an evaluation method without the wizard, where the fits are recomputed
' from the stored settings. Two curve sets are held, and the CurveSet property picks between them,
' so editing can work on fresh data while the last results stay untouched until the wizard ends
' with OK. The same state (settings, current model, fits) is written back for saving, printing and
' export.
Imports System.Windows.Forms
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules.ExportToExcel
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.XmlManagement
Imports Syncfusion.Windows.Forms.Grid

Public Class CalibrationFreeConc

    Inherits EvaluationItemBase

#Region "Members"

    ''' <summary>
    ''' Shared by every instance and created on first use through ModelCreators, so all items
    ''' resolve model names against one collection.
    ''' </summary>
    Private Shared _modelCreators As ModelCreatorCollection

    Private Const _SECTION_NAME As String = "Name"
    Private Const _SECTION_FITS As String = "Fits"
    Private Const _SECTION_FIT As String = "Fit"
    Private Const _ATTRIBUTE_MODEL_NAME As String = "ModelName"
    Private Const _ATTRIBUTE_MODEL_CLASS_NAME As String = "ClassName"
    Private Const _SECTION_SERIES_ITEMS As String = "SeriesItems"
    Private Const _NODE_MODEL_NAME As String = "EvaluationModelName"
    Private Const _NODE_REFERENCE_SUBTRACTED_DATA As String = "ReferenceSubtractedData"
    Private Const _NODE_CONCENTRATION_UNIT As String = "ConcentrationUnit"
    Private Const _PRINT_CALIBRATION_FREE_CONC As String = "Calibration-free Conc"
    ''' <summary>
    ''' Class used to rebuild every stored fit when an item is reopened, whatever model produced it.
    ''' </summary>
    Private Const DEFAULT_MODEL_CLASS_NAME As String = "CalibFreeConcOneToOne"

    Private WithEvents _wizard As WizardForm
    ''' <summary>
    ''' Working curve set used only while an edit is in progress; CurveSet returns it while
    ''' _useResultCurveSet is False.
    ''' </summary>
    Private _curveSet As CurveSetItem
    ''' <summary>
    ''' Curve set behind the displayed results; after an edit ends with OK, the working set is
    ''' promoted into this field.
    ''' </summary>
    Private _resultCurveSet As CurveSetItem
    Private WithEvents _currentModel As ModelBase
    ''' <summary>
    ''' Display name of the current model; CreateModelFromDisplayName and
    ''' CreateModelFromModelSection also set it, even when no model is found, so error messages can
    ''' quote it.
    ''' </summary>
    Private _currentModelName As String
    Private _wizardSettings As WizardSettingsItem
    Private _resultsWindow As ResultsForm
    ''' <summary>
    ''' Holds ModelBase objects; a series' FitIndex is a position in this list, and the list order
    ''' matches the Fit0, Fit1, ... sections written on save.
    ''' </summary>
    Private _fits As ArrayList
    ''' <summary>
    ''' Selects which of the two curve sets CurveSet returns; every creation or opening path sets it
    ''' to True before using CurveSet.
    ''' </summary>
    Private _useResultCurveSet As Boolean

#End Region

#Region "Properties"

    ''' <summary>
    ''' Every helper below that reads CurveSet goes through this switch, so the same calls serve
    ''' both the wizard during an edit and the results window.
    ''' </summary>
    Friend ReadOnly Property CurveSet() As CurveSetItem
        Get
            If _useResultCurveSet Then
                Return _resultCurveSet
            Else
                Return _curveSet
            End If
        End Get
    End Property

    Friend ReadOnly Property Model() As ModelBase
        Get
            Return _currentModel
        End Get
    End Property

    Friend ReadOnly Property ModelName() As String
        Get
            Return _currentModelName
        End Get
    End Property

#End Region

#Region "Overrides"

    Protected Overrides Sub Initialize()
        CalibrationFreeConcSettings.Initialize(_dataReader)
    End Sub

    Protected Overrides Sub OnClose()
        ' Both curve sets are disposed and cleared so nothing keeps their data after the item is
        ' closed.
        _resultsWindow.Close()
        If Not (_curveSet Is Nothing) Then
            _curveSet.Dispose()
            _curveSet = Nothing
        End If
        If Not (_resultCurveSet Is Nothing) Then
            _resultCurveSet.Dispose()
            _resultCurveSet = Nothing
        End If
        _wizardSettings = Nothing
        _resultsWindow = Nothing
        _currentModel = Nothing
    End Sub

    'Create a new CFCA item
    Protected Overrides Sub OnCreate(ByVal parent As System.Windows.Forms.Form, ByRef cancel As Boolean)

        Dim message As String = ""

        Dim openedFromPublishedMethod As Boolean = CreatedByPublishedMethod
        ' A new item has no earlier results, so the wizard works directly on the result curve set.
        _useResultCurveSet = True
        SetValidName()

        'the list of fits created pr. model
        _fits = New ArrayList
        _currentModelName = String.Empty

        'The curveSet is the set of all curves displayed/handled on this window
        _resultCurveSet = New CurveSetItem

        ' The value True is passed both as the reference-subtracted flag and as the blank flag to
        ' the wizard below.
        Dim includeBlankSubtractedData As Boolean = True
        If Not (_resultCurveSet.Init(includeBlankSubtractedData, _dataReader, message)) Then
            If Not (message = "") Then
                [Shared].Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            cancel = True
            Return
        End If

        ' Init can succeed and still return a message, which is shown as a warning before the
        ' wizard opens.
        If Not (message = "") Then
            [Shared].Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If

        _wizard = New WizardForm
        _wizardSettings = New WizardSettingsItem
        ' Resets to defaults so the item starts with no settings left over.
        _wizardSettings.ClearAndReInit()
        'Get the wizard initialized
        If Not _wizard.Init(Me, openedFromPublishedMethod,
                            _dataReader, parent.Size,
                            False,
                            includeBlankSubtractedData,
                            includeBlankSubtractedData) Then
            'It was not possible to initialize the wizard
            cancel = True
            Return
        End If

        ShowHelpTopic(parent, EnumsAndHelp.HelpTopic.SelectCurves)

        'Get the wizard to display itself modally, and only respond if a "OK" dialogResult is returned
        If _wizard.ShowDialog(parent) = DialogResult.OK Then
            cancel = False
            ' Settings and fits are copied out of the wizard only after OK; any other result sets
            ' cancel and creates no results window.
            _wizard.GetWizardSettings(_wizardSettings)
            _wizard.GetFitResult(_fits)

            'Open the results window (which displays a ConcentrationFitControl)
            _resultsWindow = New ResultsForm(Me, openedFromPublishedMethod)
            _resultsWindow.UpdateResults(True, _wizardSettings)
            Return
        End If

        cancel = True

    End Sub

    Protected Overrides Function OnEdit(ByVal parent As System.Windows.Forms.Form) As Boolean

        Dim resultCancel As Boolean

        Dim message As String = String.Empty
        Dim openedFromPublishedMethod As Boolean = CreatedByPublishedMethod

        ' From here CurveSet returns _curveSet, so the wizard edits a fresh copy while the results
        ' window keeps _resultCurveSet.
        _useResultCurveSet = False

        'Setup the complete curveSet based on current data in the datastore
        _curveSet = New CurveSetItem
        ' The data type and blank inclusion follow the settings from the last run, so the new set
        ' is built from the same kind of curves.
        Dim referenceSubtractedData As Boolean = _wizardSettings.ReferenceSubtractedData
        Dim blankIncluded As Boolean = referenceSubtractedData
        If Not _curveSet.Init(blankIncluded, _dataReader, message) Then
            If Not (message = "") Then
                [Shared].Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            resultCancel = False
            Return resultCancel
        End If

        If Not (message = "") Then
            [Shared].Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If

        _wizard = New WizardForm
        'Get the wizard initialized
        If Not _wizard.Init(Me, openedFromPublishedMethod,
                        _dataReader, parent.Size, True,
                        referenceSubtractedData,
                        blankIncluded) Then
            'It was not possible to initialize the wizard
            resultCancel = False
            Return resultCancel
        End If

        ' Transfer settings from resulting curveSet to the newly created curveSet
        For Each seriesItem As SampleSeriesItem In _curveSet.SeriesList
            For Each resultSeriesItem As SampleSeriesItem In _resultCurveSet.SeriesList
                If (seriesItem.SampleSeriesInfo.Key = resultSeriesItem.SampleSeriesInfo.Key) Then
                    seriesItem.FitStartAdjusted = resultSeriesItem.FitStartAdjusted
                    seriesItem.FitStopAdjusted = resultSeriesItem.FitStopAdjusted
                End If
            Next
        Next

        ShowHelpTopic(parent, EnumsAndHelp.HelpTopic.SelectCurves)

        ' Snapshot of the model before the wizard runs, because the wizard can replace
        ' _currentModel through CreateModel; a cancel restores this snapshot.
        Dim modelClone As ModelBase = _currentModel.Clone

        'Get the wizard to display itself modally, and only respond if a "OK" dialogResult is returned
        If _wizard.ShowDialog(parent) = DialogResult.OK Then
            _wizard.GetWizardSettings(_wizardSettings)
            ' After an edit the settings no longer count as loaded from an evaluation method.
            _wizardSettings.OpenFromEvalMethod = False
            _wizard.GetFitResult(_fits)
            ' The check on identity keeps the set about to become the result set from being
            ' disposed.
            If Not (_resultCurveSet Is Nothing) AndAlso Not (_resultCurveSet Is _curveSet) Then
                _resultCurveSet.Dispose()
            End If
            ' _useResultCurveSet is still False here, so CurveSet yields the working set, which
            ' becomes the result set before the flag is set back to True.
            _resultCurveSet = CurveSet
            _useResultCurveSet = True
            _resultsWindow.UpdateResults(True, _wizardSettings)
        Else
            ' Cancel: the working set is discarded and the earlier result set and model stay in
            ' use.
            _curveSet.Dispose()
            _currentModel = modelClone
            modelClone = Nothing
            _useResultCurveSet = True
            resultCancel = False
            Return resultCancel
        End If

        resultCancel = True
        Return resultCancel

    End Function

    Protected Overrides Sub OnShowResults(ByVal MDIParent As System.Windows.Forms.Form)

        If Not (IsNothing(_resultsWindow)) Then
            _resultsWindow.Show(MDIParent)
        End If

    End Sub

    Protected Overrides Sub OpenItemSpecific(ByVal section As Solrato.XmlManagement.XmlSection)

        Dim openedFromPublishedMethod As Boolean = CreatedByPublishedMethod
        _useResultCurveSet = True
        'Read the result curveSet
        _resultCurveSet = New CurveSetItem
        CurveSet.Open(section, _dataReader)

        'Get last model
        Dim modelSection As XmlSection = section.GetSection("Model")
        ' The Model section is optional; when present but naming an unknown model, opening fails
        ' with an exception that carries the stored name.
        If Not modelSection Is Nothing Then
            _currentModel = CreateModelFromModelSection(modelSection)
            If _currentModel Is Nothing Then Throw New Solrato.ExceptionManagement.SolratoException("Model '" & _currentModelName & "' not found.")
            _currentModel.OpenFromMethod(modelSection)
        End If

        'Open calculated fits
        _fits = New ArrayList
        Dim fitsSections As XmlSection = section.GetSection(_SECTION_FITS)
        Dim i As Integer = 0
        Dim fitSection As XmlSection
        Dim newModel As ModelBase
        ' Reads sections Fit0, Fit1, ... until the first missing number, so numbering must be
        ' continuous, as SaveItemSpecific writes it; a gap stops reading there.
        Do
            fitSection = fitsSections.GetSection(_SECTION_FIT & i.ToString)
            If (fitSection Is Nothing) Then Exit Do
            newModel = ModelCreators.CreateModelFromClassName(DEFAULT_MODEL_CLASS_NAME)
            newModel.Open(fitSection, CurveSet)
            _fits.Add(newModel)
            i += 1
        Loop

        'Get the last used wizard settings
        _wizardSettings = New WizardSettingsItem
        _wizardSettings.Open(section)

        'Open the results window
        _resultsWindow = New ResultsForm(Me, openedFromPublishedMethod)
        _resultsWindow.UpdateResults(True, _wizardSettings)

    End Sub

    ''' <summary>
    ''' Writes the curve set, the current model, the fits and the wizard settings; OpenItemSpecific
    ''' reads them back.
    ''' </summary>
    Protected Overrides Sub SaveItemSpecific(ByRef section As Solrato.XmlManagement.XmlSection)

        'Save the resultCurveSet
        CurveSet.Save(section)

        'Save the last used model
        If Not (_currentModel Is Nothing) Then
            Dim modelSection As XmlSection = GetModelSection(_currentModel)
            section.AddChildSection(modelSection)
        End If

        'Save calculated fits
        Dim fitsSection As XmlSection = New XmlSection("<" & _SECTION_FITS & "></" & _SECTION_FITS & ">")
        Dim fitSection As XmlSection
        Dim fitName As String
        Dim i As Integer = 0
        For Each model As ModelBase In _fits
            ' Fits are numbered from 0 in list order, e.g. three fits give Fit0, Fit1 and Fit2,
            ' which keeps the FitIndex positions valid on reopening.
            fitName = _SECTION_FIT & i.ToString
            fitSection = New XmlSection("<" & fitName & "></" & fitName & ">")
            model.Save(fitSection)
            fitsSection.AddChildSection(fitSection)
            i += 1
        Next
        section.AddChildSection(fitsSection)

        'Save used wizard settings
        _wizardSettings.Save(section)

    End Sub

    ''' <summary>
    ''' A method stores only the data type, the unit and a model; OpenFromMethodItemSpecific
    ''' rebuilds the curves and fits from the current data.
    ''' </summary>
    Protected Overrides Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)

        section.AddChildNode("Version", 1)

        section.AddChildNode(_NODE_REFERENCE_SUBTRACTED_DATA, _wizardSettings.ReferenceSubtractedData)
        section.AddChildNode(_NODE_CONCENTRATION_UNIT, _wizardSettings.ConcentrationDisplayUnit, XmlSectionValueNodeType.nodeTypeValue)

        'Save the last used model
        Dim modelSection As XmlSection = GetModelSection(CType(_fits(0), ModelBase))
        section.AddChildSection(modelSection)

        cancel = False

    End Sub

    ''' <summary>
    ''' The Name attribute carries the model's display name, which CreateModelFromModelSection later
    ''' resolves; the model then adds its own settings.
    ''' </summary>
    Private Shared Function GetModelSection(ByVal model As ModelBase) As XmlSection
        Dim modelSection As XmlSection = New XmlSection("<Model></Model>")
        modelSection.AddAttribute(_SECTION_NAME, model.ModelName)
        modelSection.AddAttribute("Definition", "PreDefined")
        model.SaveToMethod(modelSection)
        Return modelSection
    End Function

    ''' <summary>
    ''' The Name attribute read here is the one GetModelSection writes from model.ModelName. It is
    ''' looked up by display name, and Nothing is returned when no model has that name.
    ''' </summary>
    Friend Function CreateModelFromModelSection(ByVal modelSection As XmlSection) As ModelBase

        Dim modelName As String = modelSection.GetAttribute(CalibrationFreeConc._SECTION_NAME).Value

        Dim model As ModelBase = ModelCreators.CreateModelFromDisplayName(modelName)
        If model IsNot Nothing Then model.OpenFromMethod(modelSection)
        _currentModelName = modelName

        Return model
    End Function

    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean

        Dim rowBuilder As Solrato.X100.Evaluation.Shared.EvalItemPreviewGenerator = New Solrato.X100.Evaluation.Shared.EvalItemPreviewGenerator

        ' Builds a plain-text summary of the item name, whether reference-subtracted data is used,
        ' and the concentration unit, ending with an empty row.
        rowBuilder.AddUnderlinedRow(_className)
        rowBuilder.AddRow(My.Resources.MESSAGE_EVAL_METHOD_REF_SUBTRACTED_DATA & ":", CType(IIf(_wizardSettings.ReferenceSubtractedData, My.Resources.MESSAGE_YES, My.Resources.MESSAGE_NO), String))
        rowBuilder.AddRow(My.Resources.MESSAGE_EVAL_METHOD_CONC_UNIT & ":", _wizardSettings.ConcentrationDisplayUnit)
        rowBuilder.AddEmptyRow()
        evalItemPreview = rowBuilder.ToString()

        Return True

    End Function

    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As Solrato.XmlManagement.XmlSection, ByRef cancel As Boolean, ByRef message As String)

        Try

            Dim openedFromPublishedMethod As Boolean = CreatedByPublishedMethod

            Dim name As String
            Dim referenceSubtractedData As Boolean
            Dim concentrationDisplayUnit As String

            name = section.GetString(CalibrationFreeConc._NODE_MODEL_NAME)
            ' Converts the stored text to Boolean; text that cannot be converted raises an
            ' exception, handled by the outer Catch as an unspecified error.
            referenceSubtractedData = CType(section.GetString(CalibrationFreeConc._NODE_REFERENCE_SUBTRACTED_DATA), Boolean)
            concentrationDisplayUnit = section.GetString(CalibrationFreeConc._NODE_CONCENTRATION_UNIT)

            'check if data curves exist
            Dim dataSelection As Solrato.Data.EvaluationDataManagement.DataSelection = New Solrato.Data.EvaluationDataManagement.DataSelection
            dataSelection.AddCycleASP(Solrato.Data.EvaluationDataManagement.CycleASP.SAMPLE)
            If referenceSubtractedData Then
                dataSelection.AddCurveType(Solrato.Data.EvaluationDataManagement.CurveType.RefSubSensorGramm)
            Else
                dataSelection.AddCurveType(Solrato.Data.EvaluationDataManagement.CurveType.ActiveSensorgramm)
            End If
            Dim dataCurves As ICollection = _dataReader.GetCurves(dataSelection)
            If (dataCurves.Count = 0) Then
                If referenceSubtractedData Then
                    message = My.Resources.MESSAGE_EVAL_METHOD_FAILED_TO_CREATE & vbCrLf & My.Resources.MESSAGE_EVAL_METHOD_FAILED_REASON_NO_REF_SUBTRACTED_DATA
                Else
                    message = My.Resources.MESSAGE_EVAL_METHOD_FAILED_TO_CREATE & vbCrLf & My.Resources.MESSAGE_EVAL_METHOD_FAILED_REASON_NO_ACTIVE_DATA
                End If
                cancel = True
                Return
            End If

            'Create the wizardSettings
            _wizardSettings = New WizardSettingsItem
            _wizardSettings.ClearAndReInit()
            _wizardSettings.ReferenceSubtractedData = referenceSubtractedData
            _wizardSettings.ConcentrationDisplayUnit = concentrationDisplayUnit
            _wizardSettings.SettingsExist = True
            _wizardSettings.OpenFromEvalMethod = True
            _wizardSettings.ShowBlankSubtractedData = True

            'The curveSet is the set of all curves displayed/handled on this window
            _useResultCurveSet = True
            _resultCurveSet = New CurveSetItem

            If Not (_resultCurveSet.Init(referenceSubtractedData, _dataReader, message)) Then
                message = My.Resources.MESSAGE_EVAL_METHOD_FAILED_TO_CREATE & vbCrLf & message
                cancel = True
                Return
            End If

            ' Series not valid for these settings are excluded before fitting, since no user
            ' selects curves on this path.
            CurveSet.ExcludeNonValidSeries(_wizardSettings)

            'Create the model
            Dim modelSection As XmlSection = Nothing
            modelSection = section.GetSection("Model")
            ' When the stored name matches no model, creation stops with a message naming it.
            _currentModel = CreateModelFromModelSection(modelSection)
            If _currentModel Is Nothing Then
                message = My.Resources.MESSAGE_EVAL_METHOD_FAILED_TO_CREATE & vbCrLf & "Model '" & _currentModelName & "' not found."
                cancel = True
                Return
            End If
            _wizardSettings.SetModel(modelSection)

            'Find the result values (fits) for the model and associated curveSet 
            Dim concFitControl As ConcentrationFitControl = New ConcentrationFitControl
            If Not (concFitControl.Init(Me, openedFromPublishedMethod)) Then
                message = My.Resources.MESSAGE_EVAL_METHOD_FAILED_TO_CREATE & vbCrLf & My.Resources.MESSAGE_EVAL_METHOD_FAILED_REASON_FIT_INIT
                cancel = True
                Return
            End If

            ' A failure during fitting is reported as a fit failure instead of the generic
            ' message.
            Try
                concFitControl.Fit(True, True)
            Catch ex As Exception
                message = My.Resources.MESSAGE_EVAL_METHOD_FAILED_TO_CREATE & vbCrLf & My.Resources.MESSAGE_EVAL_METHOD_FAILED_REASON_FIT
                cancel = True
                Return
            End Try

            _fits = New ArrayList
            concFitControl.GetFitResult(_fits)

            ' Naming is done only after all steps have succeeded.
            SetValidName()

            _resultsWindow = New ResultsForm(Me, openedFromPublishedMethod)
            _resultsWindow.UpdateResults(True, _wizardSettings)
            cancel = False

        Catch
            ' Any exception not handled above cancels creation with a generic message.
            message = My.Resources.MESSAGE_EVAL_METHOD_FAILED_TO_CREATE & vbCrLf & "Unspecified error."
            cancel = True
        End Try

    End Sub

    Public Overloads Overrides Sub UpdatePrintSections()

        MyBase.ClearAllPrintSections()
        ' Registers one print section; Print recognises it by the same constant name.
        AddPrintSection(_PRINT_CALIBRATION_FREE_CONC, _classDisplayName & ": " & _name, PrintInclusionStatus.defaultOnByUser)

    End Sub

    Protected Overrides Sub Print(ByVal e As PrepareReportSectionEventArgs)

        If e.ReportSection.ReportSectionName = _PRINT_CALIBRATION_FREE_CONC Then

            'create and fill grid.
            Dim printGrid As GridControl = New GridControl()
            Dim printGridW As GridWrapper = New GridWrapper(printGrid, Nothing)
            _resultsWindow._concentrationFitControl._grid.CopyTo(printGrid)

            FillReportWithGrid("Tables.WMF", e, printGrid, printGridW)

            printGrid.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Frozen columns are unfrozen and frozen rows cut to one before the grid is rendered, then
    ''' both are restored. Example: with 2 frozen columns and 3 frozen rows, printing uses 0 and 1,
    ''' then resets them to 2 and 3. Each metafile produced for the report variable's width and
    ''' height becomes its own table row.
    ''' </summary>
    Private Shared Sub FillReportWithGrid(ByVal variableName As String, ByRef e As PrepareReportSectionEventArgs, ByVal grid As GridControl, ByVal gridW As GridWrapper)
        'Hide frozen rows and columns before grid is printed. Restore them afterwards
        Dim previousColWithFreeze As Integer
        If grid.Model.Cols.FrozenCount > 0 Then
            previousColWithFreeze = grid.Model.Cols.FrozenCount
            grid.Model.Cols.FrozenCount = 0
        End If
        Dim previousRowWithFreeze As Integer
        ' One frozen row is kept when more than one is frozen.
        If grid.Model.Rows.FrozenCount > 1 Then
            previousRowWithFreeze = grid.Model.Rows.FrozenCount
            grid.Model.Rows.FrozenCount = 1
        End If

        Dim width As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.width)
        Dim height As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.height)

        Dim metaFiles As ArrayList = gridW.CreateMetafiles(width, height)

        Dim current As Integer = 0

        For Each metafile As System.Drawing.Imaging.Metafile In metaFiles
            e.TableRows.AddTableRow.SetColumnVariable(variableName, metafile)

            current += 1
        Next

        'Restore frozen rows and columns
        If previousColWithFreeze > 0 Then
            grid.Model.Cols.FrozenCount = previousColWithFreeze
        End If
        If previousRowWithFreeze > 1 Then
            grid.Model.Rows.FrozenCount = previousRowWithFreeze
        End If
    End Sub

    ''' <summary>
    ''' Keeps the results window caption in step with the item name.
    ''' </summary>
    Protected Overrides Sub updateName()
        _resultsWindow.Text = _name
    End Sub

    Protected Overrides Function IncludeInExportToExcel() As Boolean
        Return True
    End Function

    Protected Overrides Sub ExportToExcelItem(ByVal workSheet As ExcelWorkSheet)
        _resultsWindow.ExportToExcel(workSheet)
    End Sub

    Protected Overrides Function IncludeInExportToXML() As Boolean
        Return True
    End Function

    Protected Overrides Sub ExportToXMLItem(ByRef section As Solrato.XmlManagement.XmlSection)
        ' Results are wrapped in a Series element before joining the export section.
        Dim seriesSection As XmlSection = New Solrato.XmlManagement.XmlSection("<Series></Series>")
        _resultsWindow.ExportToXML(seriesSection)
        section.AddChildSection(seriesSection)
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Stepping back in the wizard recomputes the QC ratio on the active curve set.
    ''' </summary>
    Private Sub _wizard_OnBackButton() Handles _wizard.OnBackButton
        CurveSet.CalculateQCRatio()
    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Keeps the current name if the manager accepts it; otherwise tries "CalibrationFreeConc 1",
    ''' "CalibrationFreeConc 2", and so on until one is accepted, e.g. with 1 taken the item becomes
    ''' "CalibrationFreeConc 2".
    ''' </summary>
    Private Sub SetValidName()
        Dim nameTypeId As Integer = 1
        Dim name As String = "CalibrationFreeConc"
        Do Until _evaluationManager.VerifyEvaluationItemName(Me, _name, "", True)
            _name = name & " " & CStr(nameTypeId)
            nameTypeId = nameTypeId + 1
        Loop
    End Sub

    ''' <summary>
    ''' The index is a position in _fits, normally taken from a series' FitIndex.
    ''' </summary>
    Friend Function GetFit(ByVal index As Integer) As ModelBase
        Return CType(_fits(index), ModelBase)
    End Function

    Friend Sub DisplayResults(ByVal fitControl As ConcentrationFitControl, ByVal seriesIndex As Integer)
        DisplayResultsInChart(fitControl, seriesIndex)
        DisplayResultsInGrid(fitControl)
    End Sub

    ''' <summary>
    ''' The series' FitIndex picks which fit draws that series.
    ''' </summary>
    Friend Sub DisplayResultsInChart(ByVal fitControl As ConcentrationFitControl, ByVal seriesIndex As Integer)
        Dim fitIndex As Integer = CurveSet.GetSeries(seriesIndex).FitIndex
        GetFit(fitIndex).DisplayInChart(fitControl, seriesIndex)
    End Sub

    ''' <summary>
    ''' Only included series are written, each by the fit its FitIndex points to; BeginUpdate and
    ''' EndUpdate group the writes into one redraw.
    ''' </summary>
    Friend Sub DisplayResultsInGrid(ByVal fitControl As ConcentrationFitControl)
        fitControl._grid.Grid.BeginUpdate()

        fitControl._expandAllCyclesCheckBox.Checked = _wizardSettings.CyclesExpanded
        For Each seriesItem As SampleSeriesItem In CurveSet.SeriesList
            If seriesItem.Included Then
                GetFit(seriesItem.FitIndex).DisplayInGrid(fitControl, seriesItem.SampleSeriesInfo.Index)
            End If
        Next
        fitControl._grid.LockConcentrationUnit()
        fitControl.ResizeColumns()
        fitControl._grid.Grid.EndUpdate()
        fitControl._grid.Grid.Refresh()
    End Sub

    Friend Function GetClonedWizardSettings() As WizardSettingsItem
        Return _wizardSettings.Clone
    End Function

    ''' <summary>
    ''' Rebuilds the active curve set from the data reader. When reference-subtracted data is asked
    ''' for but absent, the ByRef flag is cleared and False is returned without touching the data,
    ''' so the caller can change its setting. Only the curve set that CurveSet currently returns is
    ''' disposed and replaced.
    ''' </summary>
    Friend Function DisposeAndReInitData(ByRef useReferenceSubtractedData As Boolean) As Boolean

        Dim message As String = String.Empty
        If (useReferenceSubtractedData AndAlso Not CurveSetItem.ReferenceSubtractedDataExist(_dataReader)) Then
            useReferenceSubtractedData = False
            Return False
        End If

        If Not (IsNothing(CurveSet)) Then
            CurveSet.Dispose()
        End If


        If (_useResultCurveSet) Then
            'The curveSet is the set of all curves displayed/handled on this window
            _resultCurveSet = New CurveSetItem
        Else
            _curveSet = New CurveSetItem
        End If

        'Initialize the curveSet with the new data and settings
        If Not CurveSet.Init(useReferenceSubtractedData, _dataReader, message) Then
            [Shared].Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If

        If Not (message = "") Then
            [Shared].Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If

        Return True

    End Function

    Friend Function GetSampleSeriesInfoList() As ArrayList
        Return CurveSet.GetSampleSeriesInfoList
    End Function

    Friend Function GetSampleSeriesInfo(ByVal seriesKey As String) As SampleSeriesInformation
        Return CurveSet.GetSampleSeriesInfo(seriesKey)
    End Function

    Friend Sub DisplayInChart(ByVal chart As ConcChartControl, ByVal seriesIndex As Integer, ByVal afterCut As Boolean, ByVal showBlanks As Boolean)
        CurveSet.DisplayInChart(chart, seriesIndex, afterCut, showBlanks)
    End Sub

    Friend Sub DisplayAllInChart(ByVal chart As ConcChartControl, ByVal afterCut As Boolean, ByVal showBlanks As Boolean)
        CurveSet.DisplayAllInChart(chart, afterCut, showBlanks)
    End Sub

    Friend Sub DisplayInGrid(ByVal mode As EnumsAndHelp.WizardGridMode, ByVal grid As WizardGridControl, ByVal resizeGrid As Boolean, ByVal cyclesExpanded As Boolean)
        CurveSet.DisplayInGrid(mode, grid, resizeGrid, cyclesExpanded)
    End Sub

    Friend Sub GetExludedBlankCycles(ByRef blankCurveList As System.Collections.Generic.List(Of ConcCurveItem))
        CurveSet.GetExludedBlankCycles(blankCurveList)
    End Sub

    Friend Sub DisplayBlankInChart(ByVal chart As ConcChartControl)
        CurveSet.DisplayBlankInChart(chart)
    End Sub

    Friend Sub DisplayBlankInGrid(ByVal grid As GridControl)
        CurveSet.DisplayBlankInGrid(grid)
    End Sub

    Friend Sub SetSampleSeriesIncludedState(ByVal seriesIndex As Integer, ByVal includeState As Boolean, ByVal includeCurves As Boolean)
        CurveSet.SetSampleSeriesIncludedState(seriesIndex, includeState, includeCurves)
    End Sub

    Friend Sub SetSampleSubSeriesIncludedState(ByVal seriesIndex As Integer, ByVal subSeriesIndex As Integer, ByVal includeState As Boolean)
        CurveSet.SetSampleSubSeriesIncludedState(seriesIndex, subSeriesIndex, includeState)
    End Sub

    Friend Sub SetBlankCurveIncludedState(ByVal index As Integer, ByVal includeState As Boolean)
        CurveSet.SetBlankCurveIncludedState(index, includeState)
    End Sub

    Friend Sub SetBlankCurveIncludedState(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal includeState As Boolean)
        CurveSet.SetBlankCurveIncludedState(fileNumber, cycleNumber, curveName, includeState)
    End Sub

    Friend Sub SetBlankCurveDisplayState(ByVal index As Integer, ByVal displayState As Boolean)
        CurveSet.SetBlankCurveDisplayState(index, displayState)
    End Sub

    Friend Sub BlankCurveDisplayChanged(ByVal curveIndex As Integer, ByVal includeState As Boolean)
        CurveSet.BlankCurveDisplayChanged(curveIndex, includeState)
    End Sub

    Friend Sub UpdateBlankCurvesDisplay()
        CurveSet.UpdateBlankCurvesDisplay()
    End Sub

    ''' <summary>
    ''' The QC ratio is recalculated after the subtraction so it uses the updated curves.
    ''' </summary>
    Friend Sub PerformBlankSubtraction()
        CurveSet.PerformBlankSubtraction()
        CurveSet.CalculateQCRatio()
    End Sub

    ''' <summary>
    ''' The model is only rebuilt when the name changes or none exists, so repeated calls with the
    ''' same name keep the current model. DoEvents lets pending window messages run first. When the
    ''' curve set cannot be added, the error is shown but the new model stays current.
    ''' </summary>
    Friend Sub CreateModel(ByVal modelName As String)
        Dim errorText As String = String.Empty
        Application.DoEvents()
        If (_currentModelName <> modelName) Or (_currentModel Is Nothing) Then
            _currentModelName = modelName
            _currentModel = CreateModelFromDisplayName(_currentModelName)
            If Not _currentModel.AddCurveSet(CurveSet, errorText) Then
                [Shared].Util.EvalMessageBox(errorText, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    Friend Shared Function GetSampleSeriesName(ByVal sampleSeries As SampleSeriesInformation) As String
        Return My.Resources.HEADER_COL_SAMPLE & ": " & sampleSeries.Sample & "     " & My.Resources.HEADER_COL_CURVE & ": " & sampleSeries.Curve
    End Function

    ''' <summary>
    ''' Errors while opening help are shown in a dialog and not passed to the caller.
    ''' </summary>
    Friend Shared Sub ShowHelpTopic(ByVal owner As System.Windows.Forms.Form, ByVal topic As EnumsAndHelp.HelpTopic, Optional ByVal openIfClosed As Boolean = False)

        Try
            EvaluationItemBase.ShowHelpNavigator(owner, HelpTopicToString(topic), HelpTopicToString(topic), openIfClosed)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prefixes the enum name, e.g. SelectCurves gives "CFCA_SelectCurves".
    ''' </summary>
    Friend Shared Function HelpTopicToString(ByVal topic As EnumsAndHelp.HelpTopic) As String
        Return "CFCA_" & topic.ToString
    End Function

    ''' <summary>
    ''' Cycles through 18 colors by remainder, so index 20 gives 20 mod 18 = 2, which is Blue;
    ''' indexes 0 and 18 both give Red.
    ''' </summary>
    Friend Shared Function GetColor(ByVal index As Integer) As Color
        Dim colors As Color() = New Color() {Color.Red, Color.DarkGreen, Color.Blue, Color.Magenta, Color.DarkTurquoise, Color.Goldenrod, Color.DarkMagenta, Color.LimeGreen,
        Color.Tomato, Color.BlueViolet, Color.Firebrick, Color.Violet, Color.Chocolate, Color.MediumOrchid, Color.Maroon, Color.CornflowerBlue, Color.MediumVioletRed,
        Color.YellowGreen}
        Dim intIndex As Integer
        System.Math.DivRem(index, colors.Length, intIndex)
        Return colors(intIndex)
    End Function

    Friend Shared Function GetBlankColor() As Color
        Return Color.LightGray
    End Function

    Friend Shared ReadOnly Property ModelCreators() As ModelCreatorCollection
        Get
            If _modelCreators Is Nothing Then
                _modelCreators = New ModelCreatorCollection
            End If
            Return _modelCreators
        End Get
    End Property

    ''' <summary>
    ''' Also records the name as the current model name, whether or not a model is found.
    ''' </summary>
    Friend Function CreateModelFromDisplayName(ByVal modelName As String) As ModelBase
        _currentModelName = modelName
        Return ModelCreators.CreateModelFromDisplayName(modelName)
    End Function

#End Region

End Class
