' Modal dialog that edits a sensorgram adjustment settings object: X zeroing, Y zeroing, an
' optional second Y reference for normalization, and blank subtraction. DoModal stores the data
' reader and the settings in fields and calls InitializeDialog, which fills the combo boxes from
' the reader and copies the stored settings into the controls; then it shows the form. While the
' form is open, the click handlers keep the radio buttons, combo boxes and check boxes consistent,
' and the OK handler closes the form only after Verify passes. On OK, DoModal writes the controls
' back into the settings through SaveAdjustmentData and the parsing helpers. Those helpers rely on
' the display-string formats built from the suffix and prefix constants.
Partial Public Class AdjustSensorgramDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm



    ''' <summary>
    ''' Settings object read when the dialog opens and written back when it closes with OK.
    ''' UpdateBlankStateForControls also clears its blank fields whenever blank subtraction is
    ''' switched off, even before the dialog closes.
    ''' </summary>
    Private _adjustmentSettings As IAdjustmentSettings

    ''' <summary>
    ''' Source of report point names, injections and curves. DoModal sets it before any combo box is
    ''' filled, so the fill methods cannot run earlier.
    ''' </summary>
    Private _dataReader As Solrato.Data.EvaluationDataManagement.DataReader
    Private _displayedSelection As Solrato.Data.EvaluationDataManagement.DataSelection
    ''' <summary>
    ''' Replaced by FillComboBoxes with the reader's report point names. It may hold repeats, which
    ''' are filtered out when the names are copied into the combo boxes.
    ''' </summary>
    Private _reportPointNames As New List(Of String)
    ''' <summary>
    ''' Display strings such as "Inj1 start", built by GetFullInjectionNames and replaced on each
    ''' FillComboBoxes call.
    ''' </summary>
    Private _injectionNames As New List(Of String)
    ''' <summary>
    ''' Chosen by DoModal from the settings mode and passed to the help viewer by the help button.
    ''' </summary>
    Private _helpTopic As HelpTopic


    Const INDEX_NONE As Integer = 0
    Const INDEX_REPORTPOINT As Integer = 1
    Const INDEX_INJECTION As Integer = 2

    ''' <summary>
    ''' Suffixes appended to an injection name to form the injection combo box entries.
    ''' GetInjectionNameAndType strips them again, so building and parsing must use the same
    ''' constants. For example, "Inj1" with a valid stop time yields "Inj1 start" and "Inj1 stop".
    ''' </summary>
    Const INJECTIONSUFFIX_START As String = " start"
    Const INJECTIONSUFFIX_END As String = " stop"
    Const INJECTIONSUFFIX_DISSOCIATIONEND As String = ", dissociation end"

    ''' <summary>
    ''' Prefixes of blank curve entries in the form "Cycle:&lt;cycle&gt;   Curve:&lt;curve&gt;".
    ''' ParseBlankSubtractedSelection splits on them, so the three leading spaces of the curve
    ''' prefix are part of the format.
    ''' </summary>
    Const _CYCLE_NAME As String = "Cycle:"
    Const _CURVE_NAME As String = "   Curve:"
#Region "Class Initialization"

#Region "Dialog InitializeComponent"

    ''' <summary>
    ''' Designer controls are created here; DoModal relies on them existing before it fills and
    ''' reads them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region "Overloads for Dialog Managing"

    ''' <summary>
    ''' Loads the combo box lists, then copies the stored X and Y settings into the controls, and in
    ''' full mode the Y2 and blank settings as well. The lists are filled first so the stored names
    ''' are written into boxes that already hold their items.
    ''' </summary>
    Private Sub InitializeDialog(ByVal settingsMode As SettingsMode)


        Dim displayedSelection As New Solrato.Data.EvaluationDataManagement.DataSelection
        Dim dataSelectionForBlankInfo As New Solrato.Data.EvaluationDataManagement.DataSelection
        FillComboBoxes()
        'Set state for X-Adjustment ------------------------------------
        SetStateForAdjustmentControls(_adjustmentSettings.XAdjustmentType, _
        _xAdjustOffRadioButton, _
        _xAdjustReportPointRadioButton, _
        _xAdjustInjectionEventRadioButton, _
        _xAdjustReportPointComboBox, _
        _xAdjustInjectionEventComboBox, _
        _adjustmentSettings.XInjectionEvent, _
        _adjustmentSettings.XInjectionName, _
        _adjustmentSettings.XReportPointName)
        'Set state for Y-Adjustment ------------------------------------
        SetStateForAdjustmentControls(_adjustmentSettings.YAdjustmentType, _
        _yAdjustOffRadioButton, _
        _yAdjustReportPointRadioButton, _
        _yAdjustInjectionEventRadioButton, _
        _yAdjustReportPointComboBox, _
        _yAdjustInjectionEventComboBox, _
        _adjustmentSettings.YInjectionEvent, _
        _adjustmentSettings.YInjectionName, _
        _adjustmentSettings.YReportPointName)
        'Set state for Y2-Adjustment ------------------------------------
        If settingsMode = SettingsMode.AllSettings Then
            ' The Y2 group has no off button. The normalize check box acts as its on/off switch
            ' instead, so it is passed as the optional last argument.
            SetStateForAdjustmentControls(_adjustmentSettings.Y2AdjustmentType, _
            Nothing, _
            _y2AdjustReportPointRadioButton, _
            _y2AdjustInjectionEventRadioButton, _
            _y2AdjustReportPointComboBox, _
            _y2AdjustInjectionEventComboBox, _
            _adjustmentSettings.Y2InjectionEvent, _
            _adjustmentSettings.Y2InjectionName, _
            _adjustmentSettings.Y2ReportPointName, _
            _enableNormalizeCheckBox)
            'Set state for Blank-Subtraction ------------------------------
            FillBlankInfo( _
             dataSelectionForBlankInfo _
             )

        Else
            ' In reduced mode the Y2 normalization and all blank subtraction controls are hidden
            ' and disabled, and the Y group box and the form are shrunk to close the gap they
            ' leave.
            _y2AdjustInjectionEventComboBox.Visible = False
            _y2AdjustInjectionEventRadioButton.Visible = False
            _y2AdjustReportPointComboBox.Visible = False
            _y2AdjustReportPointRadioButton.Visible = False
            _enableNormalizeCheckBox.Visible = False
            _enableNormalizeCheckBox.Enabled = False
            _blankNameComboBox.Visible = False
            _blankNameComboBox.Enabled = False
            _blankSubtractionModeComboBox.Visible = False
            _blankSubtractionModeComboBox.Enabled = False
            _blankSampleNameRadioButton.Visible = False
            _blankSpecificCurveRadioButton.Visible = False
            _blankCurveComboBox.Visible = False
            _blankCurveComboBox.Enabled = False
            _blankSampleNameLabel.Visible = False
            _subtractionSettingsLabel.Visible = False
            _yAdjustmentGroupBox.Height = 145
            Me.Height = 350
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the stored blank settings into the controls. The sample name branch selects the mode
    ''' by index, so the mode combo box must already hold its items in the same zero-based order as
    ''' the mode values.
    ''' </summary>
    Private Sub SetBlankSubtractionInfo()
        'Set state for Blank-Subtraction type, sample name and mode
        _enableBlankCheckBox.Checked = _adjustmentSettings.BlankSubtractionEnabled
        ' Restoration happens only when the stored flag is on. Otherwise the radios and boxes keep
        ' their current state, and UpdateBlankStateForControls clears them afterwards.
        If _enableBlankCheckBox.Checked Then
            If _adjustmentSettings.BlankSubtractionType = BlankSubtractionType.BlankSampleName Then
                _blankSampleNameRadioButton.Checked = True
                _blankSpecificCurveRadioButton.Checked = False
                _blankSubtractionModeComboBox.SelectedIndex = _adjustmentSettings.BlankSubtractionMode 'zero based mode lookup
                _blankNameComboBox.Text = _adjustmentSettings.BlankSample
                _blankCurveComboBox.Text = ""
            Else
                ' For a specific-curve blank only the curve text is restored; the sample name and
                ' mode boxes are emptied.
                _blankSampleNameRadioButton.Checked = False
                _blankSpecificCurveRadioButton.Checked = True
                _blankSubtractionModeComboBox.Text = ""
                _blankNameComboBox.Text = ""
                _blankCurveComboBox.Text = _adjustmentSettings.BlankSubCurveName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the three blank combo boxes only while they are still empty, so repeated calls add no
    ''' duplicates, and then restores the stored blank state. The sample names come from the curves
    ''' the reader returns for the selection passed in.
    ''' </summary>
    Private Sub FillBlankInfo( _
    ByVal theSelectedDataSelection As Solrato.Data.EvaluationDataManagement.DataSelection)

        'Fill combobox with possible blank subtraction curves and
        'set state for Blank-Subtraction type, sample name and mode
        If _blankCurveComboBox.Items.Count < 1 Then
            _blankCurveComboBox.Items.Clear()
            Dim cycle As Solrato.Data.EvaluationDataManagement.CycleItem
            Dim curve As Solrato.Data.EvaluationDataManagement.CurveItem
            For Each cycle In _adjustmentSettings.Cycles
                For Each curve In cycle.Curves
                    ' Each entry is built with the cycle and curve prefixes. For example, cycle
                    ' "2" and curve "Fc1" give "Cycle:2   Curve:Fc1", the form that
                    ' ParseBlankSubtractedSelection expects.
                    _blankCurveComboBox.Items.Add(_CYCLE_NAME & _adjustmentSettings.GetFileAndCycleNumber(cycle) & _CURVE_NAME & curve.Name)
                Next
            Next
        End If


        ' A stored blank curve is shown only when both its cycle name and curve name are present.
        ' The check box state set here is overwritten later by SetBlankSubtractionInfo from the
        ' stored enabled flag.
        If _adjustmentSettings.BlankSubCurveName <> "" And _adjustmentSettings.BlankSubCycleName <> "" Then
            _blankCurveComboBox.Text = _CYCLE_NAME & _adjustmentSettings.BlankSubCycleName & _CURVE_NAME & _adjustmentSettings.BlankSubCurveName
            _enableBlankCheckBox.Checked = True
        End If

        'Fill combobox with possible blank subtraction samples.
        'Only puttin' name, not dilution concentration combination
        If _blankNameComboBox.Items.Count < 1 Then
            _blankNameComboBox.Items.Clear()
            ' The list holds the distinct sample names from concentration cycles, plus possibly
            ' the single "Sample Conc=0" entry; see GetBlankSampleNames.
            Dim nameList As List(Of String) = GetBlankSampleNames( _
             theSelectedDataSelection _
             )
            ' An empty list leaves the sample name option unusable, because
            ' UpdateBlankStateForControls disables it when the box has no items.
            If nameList.Count > 0 Then
                _blankNameComboBox.Items.AddRange(nameList.ToArray)
                _enableBlankCheckBox.Enabled = True
            Else
                _enableBlankCheckBox.Checked = False 'if no blank names found, no subtraction can be done
            End If
        End If

        'Fill the blank subtraction mode combobox in one go as it consists of limited number of options
        If _blankSubtractionModeComboBox.Items.Count < 1 Then
            _blankSubtractionModeComboBox.Items.Clear()
            ' The mode strings come from a BlankSubtraction instance built with Nothing. Their
            ' order defines the zero-based index that is stored as BlankSubtractionMode.
            Dim theBlankSubtraction As New BlankSubtraction( _
                 Nothing _
                 )
            Dim subStr As String
            For Each subStr In theBlankSubtraction.BlankSubtractionModes
                _blankSubtractionModeComboBox.Items.Add(subStr)
            Next
        End If

        ' Runs after all three boxes are filled, so the stored mode index and texts have items to
        ' match. The enabled states are then derived from the resulting check box and radio
        ' states.
        Call SetBlankSubtractionInfo()
        Call UpdateBlankStateForControls()
    End Sub

    ''' <summary>
    ''' Fill the adjustment combo boxes 
    ''' </summary>
    ''' <param name="adjustmentType"></param>
    ''' <param name="adjustOffRadioButton"></param>
    ''' <param name="adjustReportPointRadioButton"></param>
    ''' <param name="adjustInjectionEventRadioButton"></param>
    ''' <param name="adjustReportPointComboBox"></param>
    ''' <param name="adjustInjectionEventComboBox"></param>
    ''' <param name="injectionEvent"></param>
    ''' <param name="injectionName"></param>
    ''' <param name="reportPointName"></param>
    ''' <param name="enableNormalizeCheckBox"></param>
    ''' <remarks></remarks>
    Private Sub SetStateForAdjustmentControls(ByVal adjustmentType As SensorgramAdjustmentType, _
    ByVal adjustOffRadioButton As System.Windows.Forms.RadioButton, _
    ByVal adjustReportPointRadioButton As System.Windows.Forms.RadioButton, _
    ByVal adjustInjectionEventRadioButton As System.Windows.Forms.RadioButton, _
    ByVal adjustReportPointComboBox As System.Windows.Forms.ComboBox, _
    ByVal adjustInjectionEventComboBox As System.Windows.Forms.ComboBox, _
    ByVal injectionEvent As InjectionEventType, _
    ByVal injectionName As String, _
    ByVal reportPointName As String, _
    Optional ByVal enableNormalizeCheckBox As System.Windows.Forms.CheckBox = Nothing _
    )
        'Reset
        If enableNormalizeCheckBox IsNot Nothing Then
            ' When the Y2 group is being set up, its radios start disabled and the normalize box
            ' unchecked. Only a stored Y2 adjustment enables them again below.
            enableNormalizeCheckBox.Checked = False
            adjustReportPointRadioButton.Enabled = False
            adjustInjectionEventRadioButton.Enabled = False
        End If
        If adjustOffRadioButton IsNot Nothing Then
            adjustOffRadioButton.Checked = False
        End If
        ' All radios are cleared and all combo boxes disabled first. An injection adjustment that
        ' lacks an event or a name therefore leaves the group with nothing selected.
        adjustReportPointRadioButton.Checked = False
        adjustReportPointComboBox.Enabled = False
        adjustInjectionEventRadioButton.Checked = False
        adjustInjectionEventComboBox.Enabled = False


        ' At most one radio button and its combo box are turned back on, according to the stored
        ' adjustment type.
        Select Case adjustmentType
            Case SensorgramAdjustmentType.None
                If Not adjustOffRadioButton Is Nothing Then
                    adjustOffRadioButton.Checked = True
                End If
                If Not enableNormalizeCheckBox Is Nothing Then
                    ' For Y2 with no adjustment, the normalize box is enabled only if the stored Y
                    ' adjustment is active. This matches the radio click handler, which disables
                    ' the box when Y is off.
                    If Not _adjustmentSettings.YAdjustmentType = SensorgramAdjustmentType.None Then
                        enableNormalizeCheckBox.Enabled = True
                    Else
                        enableNormalizeCheckBox.Enabled = False
                    End If
                End If
            Case SensorgramAdjustmentType.ZeroAtInjection
                ' An injection adjustment is restored only when both the event and the name are
                ' set. The text is rebuilt with the matching suffix: name "Inj1" with AtStop gives
                ' "Inj1 stop", the same string that GetFullInjectionNames lists.
                If injectionEvent <> InjectionEventType.None And injectionName <> "" Then
                    adjustInjectionEventRadioButton.Checked = True
                    adjustInjectionEventComboBox.Enabled = True
                    If Not enableNormalizeCheckBox Is Nothing Then
                        enableNormalizeCheckBox.Checked = True
                        adjustReportPointRadioButton.Enabled = True
                        adjustInjectionEventRadioButton.Enabled = True
                    End If
                    Select Case injectionEvent
                        Case InjectionEventType.AtStart
                            adjustInjectionEventComboBox.Text = injectionName & INJECTIONSUFFIX_START
                        Case InjectionEventType.AtStop
                            adjustInjectionEventComboBox.Text = injectionName & INJECTIONSUFFIX_END
                        Case InjectionEventType.AtDissociationEnd
                            adjustInjectionEventComboBox.Text = injectionName & INJECTIONSUFFIX_DISSOCIATIONEND
                    End Select
                End If
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                ' An empty stored report point name leaves the report point radio unchecked and
                ' its combo box disabled.
                If reportPointName <> "" Then
                    adjustReportPointRadioButton.Checked = True
                    adjustReportPointComboBox.Enabled = True
                    adjustReportPointComboBox.Text = reportPointName
                End If
                If Not enableNormalizeCheckBox Is Nothing Then
                    enableNormalizeCheckBox.Checked = True
                    adjustReportPointRadioButton.Enabled = True
                    adjustInjectionEventRadioButton.Enabled = True
                End If
        End Select

    End Sub

#End Region

#Region "Overloads for filling comboboxes"

    ''' <summary>
    ''' Rebuilds all six adjustment combo boxes from the reader. X, Y and Y2 receive identical
    ''' lists, so a name offered for one axis is offered for all three.
    ''' </summary>
    Private Sub FillComboBoxes()
        Dim displayedSelection As New Solrato.Data.EvaluationDataManagement.DataSelection
        Dim dataSelectionForBlankInfo As New Solrato.Data.EvaluationDataManagement.DataSelection
        Dim reportPointsArraylist As New System.Collections.Specialized.StringCollection
        Dim injectionsArraylist As New System.Collections.Specialized.StringCollection

        ' Cleared first because this method replaces the lists rather than appending to them.
        _xAdjustReportPointComboBox.Items.Clear()
        _yAdjustReportPointComboBox.Items.Clear()
        _y2AdjustReportPointComboBox.Items.Clear()
        _xAdjustInjectionEventComboBox.Items.Clear()
        _yAdjustInjectionEventComboBox.Items.Clear()
        _y2AdjustInjectionEventComboBox.Items.Clear()

        ' Only cycles of the types chosen in the settings are considered, so report points and
        ' injections from other cycle types are not offered.
        displayedSelection.AddCycleASP(_adjustmentSettings.SelectedCycleTypes)

        ' Report point names come straight from the reader. Injection names are expanded into
        ' their start, stop and dissociation-end forms by GetFullInjectionNames.
        _reportPointNames = _dataReader.ReportPointNames(displayedSelection)
        _injectionNames = GetFullInjectionNames(displayedSelection)


        ' The StringCollection records the names already added, so each one appears once even if
        ' the reader returns it several times.
        For Each reportPointName As String In _reportPointNames
            If Not reportPointsArraylist.Contains(reportPointName) Then
                _xAdjustReportPointComboBox.Items.Add(reportPointName)
                _yAdjustReportPointComboBox.Items.Add(reportPointName)
                _y2AdjustReportPointComboBox.Items.Add(reportPointName)
                reportPointsArraylist.Add(reportPointName)
            End If
        Next
        ' Setting Sorted after adding the items sorts the existing items alphabetically and keeps
        ' later additions in order.
        _xAdjustReportPointComboBox.Sorted = True
        _yAdjustReportPointComboBox.Sorted = True
        _y2AdjustReportPointComboBox.Sorted = True
        For Each injection As String In _injectionNames
            If Not injectionsArraylist.Contains(injection) Then
                _xAdjustInjectionEventComboBox.Items.Add(injection)
                _yAdjustInjectionEventComboBox.Items.Add(injection)
                _y2AdjustInjectionEventComboBox.Items.Add(injection)
                injectionsArraylist.Add(injection)
            End If
        Next
        _xAdjustInjectionEventComboBox.Sorted = True
        _yAdjustInjectionEventComboBox.Sorted = True
        _y2AdjustInjectionEventComboBox.Sorted = True

    End Sub

#End Region

#Region "Overloads for updating control states"

    ''' <summary>
    ''' Derives the enabled and selected states of the blank controls from the enable check box and
    ''' the two blank radios. When the check box is off, it also clears the radios and selections
    ''' and writes a disabled flag and empty cycle and curve names straight into the settings
    ''' object, before OK or Cancel.
    ''' </summary>
    Private Sub UpdateBlankStateForControls()
        _blankSampleNameLabel.Enabled = _enableBlankCheckBox.Checked
        _subtractionSettingsLabel.Enabled = _enableBlankCheckBox.Checked
        _blankSampleNameRadioButton.Enabled = _enableBlankCheckBox.Checked
        _blankSpecificCurveRadioButton.Enabled = _enableBlankCheckBox.Checked
        If _enableBlankCheckBox.Checked Then
            _blankNameComboBox.Enabled = _blankSampleNameRadioButton.Checked
            _blankSubtractionModeComboBox.Enabled = _blankSampleNameRadioButton.Checked
            _blankCurveComboBox.Enabled = _blankSpecificCurveRadioButton.Checked
        Else
            _blankNameComboBox.Enabled = False
            _blankSubtractionModeComboBox.Enabled = False
            _blankCurveComboBox.Enabled = False
            _adjustmentSettings.BlankSubtractionEnabled = False
            _adjustmentSettings.BlankSubCycleName = ""
            _adjustmentSettings.BlankSubCurveName = ""
            _blankSampleNameRadioButton.Checked = False
            _blankSpecificCurveRadioButton.Checked = False
            _blankCurveComboBox.SelectedIndex = -1
            _blankNameComboBox.SelectedIndex = -1
            _blankSubtractionModeComboBox.SelectedIndex = -1
        End If
        ' The two blank options exclude each other: choosing one clears the selections belonging
        ' to the other, so stale text from the other option is not saved.
        If _blankSampleNameRadioButton.Checked Then
            _blankCurveComboBox.SelectedIndex = -1
        End If
        If _blankSpecificCurveRadioButton.Checked Then
            _blankNameComboBox.SelectedIndex = -1
            _blankSubtractionModeComboBox.SelectedIndex = -1
        End If


        ' With no blank sample names, the sample name option is locked out entirely. The specific
        ' curve then remains the only choice, even when the enable box is checked.
        If _blankNameComboBox.Items.Count = 0 Then
            _blankNameComboBox.Enabled = False
            _blankSubtractionModeComboBox.Enabled = False
            _blankNameComboBox.SelectedIndex = -1
            _blankSubtractionModeComboBox.SelectedIndex = -1
            _blankSampleNameRadioButton.Checked = False
            _blankSampleNameRadioButton.Enabled = False

            _blankSampleNameLabel.Enabled = False
            _subtractionSettingsLabel.Enabled = False
        End If

    End Sub


#End Region


#End Region
#Region "Blank subtraction functionality"

    ''' <summary>
    ''' Collects the blank sample choices from the selected curves. Concentration cycles contribute
    ''' the distinct values of their sample name keyword, and a sample injection cycle contributes
    ''' one "Sample Conc=0" entry if a curve's first concentration is zero. Curves of other cycle
    ''' types add nothing, and an empty result means no sample-name blank is possible.
    ''' </summary>
    Private Function GetBlankSampleNames( _
     ByVal theSelectedDataSelection As Solrato.Data.EvaluationDataManagement.DataSelection) _
     As List(Of String)
        Dim names As New List(Of String)
        Dim blank As Solrato.Data.EvaluationDataManagement.KeywordItem
        Dim theSelectedCurveItems As List(Of Solrato.Data.EvaluationDataManagement.CurveItem)
        'Use selected curves after Selection tree is used...
        theSelectedCurveItems = _dataReader.GetCurves(theSelectedDataSelection)
        For Each curveItem As Solrato.Data.EvaluationDataManagement.CurveItem In theSelectedCurveItems
            ' Reset for each curve so that a keyword found for an earlier curve is not reused.
            blank = Nothing
            If curveItem.Cycle.CycleASP = Solrato.Data.EvaluationDataManagement.CycleASP.Concentration Then
                blank = curveItem.GetKeyword(Solrato.Data.EvaluationDataManagement.KeywordType.SampleName)
                If Not blank Is Nothing Then
                    If Not names.Contains(blank.Value) Then
                        names.Add(blank.Value)
                    End If
                End If
            ElseIf Not names.Contains("Sample Conc=0") AndAlso curveItem.Cycle.CycleASP = Solrato.Data.EvaluationDataManagement.CycleASP.SampleInjection Then
                If SensorgramShared.GetFirstConcentration(curveItem.Cycle, curveItem) = 0.0 Then
                    ' DoModal compares against this same literal to choose
                    ' BlankType.SubtractOnConc, so the two strings must stay identical.
                    names.Add("Sample Conc=0")
                End If
            End If
        Next
        Return names
    End Function


#End Region

#Region "Methods for DoModal method which automatically handles Adjustments based on Adjustment Object"
    ''' <summary>
    ''' Entry point. It stores the reader and the settings, prepares the controls for the mode, and
    ''' blocks in ShowDialog until the form closes. On OK it copies every section back into the
    ''' settings; on Cancel it writes nothing, although switching blank subtraction off while the
    ''' form was open has already cleared those blank fields. Returns the form's dialog result.
    ''' </summary>
    Public Function DoModal(ByVal parent As Form, _
                             ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader, _
                             ByVal sensorgramSettings As IAdjustmentSettings, _
                             ByVal settingsMode As SettingsMode) As System.Windows.Forms.DialogResult

        ' These stay empty when the blank curve box holds no text containing the curve marker.
        Dim subtractionCycleName As String = ""
        Dim subtractionCurveName As String = ""

        ' Must be set before InitializeDialog, which reads both fields while filling and restoring
        ' the controls.
        _dataReader = dataReader
        _adjustmentSettings = sensorgramSettings
        Call InitializeDialog(settingsMode)
        If settingsMode = SettingsMode.AllSettings Then
            _helpTopic = HelpTopic.Shared_SensorgramAdjust
        Else
            _helpTopic = HelpTopic.Shared_ShowSensorgramAdjust
        End If
        ' The form takes the parent's icon and is centered on screen. ShowDialog returns only
        ' after the OK or Cancel handler sets DialogResult or the form is otherwise closed.
        Me.Icon = parent.Icon
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowDialog(parent)

        ' The settings properties are passed ByRef. Visual Basic copies each property's value in
        ' and assigns the result back to the property after SaveAdjustmentData returns. The Y2
        ' call omits the off button, so its normalize box alone decides whether Y2 becomes None.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            'X Adjustment
            SaveAdjustmentData(_xAdjustReportPointRadioButton, _adjustmentSettings.XInjectionName, _
            _adjustmentSettings.XInjectionEvent, _
            _adjustmentSettings.XAdjustmentType, _
            _adjustmentSettings.XReportPointName, _
            _xAdjustInjectionEventRadioButton, _
            _xAdjustReportPointComboBox, _
            _xAdjustInjectionEventComboBox, _
            _xAdjustOffRadioButton)
            'Y Adjustment
            SaveAdjustmentData(_yAdjustReportPointRadioButton, _adjustmentSettings.YInjectionName, _
            _adjustmentSettings.YInjectionEvent, _
            _adjustmentSettings.YAdjustmentType, _
            _adjustmentSettings.YReportPointName, _
            _yAdjustInjectionEventRadioButton, _
            _yAdjustReportPointComboBox, _
            _yAdjustInjectionEventComboBox, _
            _yAdjustOffRadioButton)
            'Y2 Adjustment
            SaveAdjustmentData(_y2AdjustReportPointRadioButton, _adjustmentSettings.Y2InjectionName, _
            _adjustmentSettings.Y2InjectionEvent, _
            _adjustmentSettings.Y2AdjustmentType, _
            _adjustmentSettings.Y2ReportPointName, _
            _y2AdjustInjectionEventRadioButton, _
            _y2AdjustReportPointComboBox, _
            _y2AdjustInjectionEventComboBox, _
            , _
            _enableNormalizeCheckBox)

            'SaveBlankInfo
            If _enableBlankCheckBox.Checked Then
                ' Splits the "Cycle:...   Curve:..." text into its two names; "Cycle:2
                ' Curve:Fc1" gives "2" and "Fc1".
                ParseBlankSubtractedSelection(_blankCurveComboBox.Text, subtractionCycleName, subtractionCurveName)
                _adjustmentSettings.BlankSubtractionEnabled = True
                _adjustmentSettings.BlankSubCycleName = subtractionCycleName
                _adjustmentSettings.BlankSubCurveName = subtractionCurveName
                ' The mode text is handed to a BlankSubtraction instance, which converts it into
                ' the mode value stored in the settings.
                Dim theBlankSubtraction As New BlankSubtraction(Nothing)
                theBlankSubtraction.SetBlankSubtractionMode(_blankSubtractionModeComboBox.Text)
                _adjustmentSettings.BlankSubtractionMode = theBlankSubtraction.BlankSubtractionMode 'zero based mode lookup
                ' The zero-concentration entry selects subtraction on concentration; any other
                ' name selects subtraction on sample.
                If _blankNameComboBox.Text = "Sample Conc=0" Then
                    _adjustmentSettings.BlankType = BlankType.SubtractOnConc
                Else
                    _adjustmentSettings.BlankType = BlankType.SubtractOnSample 'Use conc
                End If
                ' The sample name, mode and curve names are saved whichever blank option is
                ' active. BlankSubtractionType records which one applies.
                _adjustmentSettings.BlankSample = _blankNameComboBox.Text
                If _blankSpecificCurveRadioButton.Checked Then
                    _adjustmentSettings.BlankSubtractionType = BlankSubtractionType.UseSubtractionCurve
                Else
                    _adjustmentSettings.BlankSubtractionType = BlankSubtractionType.BlankSampleName
                End If
            Else
                ' Only the enabled flag is cleared here; the other blank fields keep the values
                ' they hold at this point.
                _adjustmentSettings.BlankSubtractionEnabled = False
            End If
        End If

        Return Me.DialogResult

    End Function

    ''' <summary>
    ''' Save the adjustment into the Adjustment object
    ''' </summary>
    ''' <param name="reportPointButton"></param>
    ''' <param name="injectionName"></param>
    ''' <param name="injectionEvent"></param>
    ''' <param name="adjustmentType"></param>
    ''' <param name="reportPointName"></param>
    ''' <param name="injectionButton"></param>
    ''' <param name="reportPointComboBox"></param>
    ''' <param name="injectionComboBox"></param>
    ''' <param name="offButton"></param>
    ''' <param name="enableNormalize"></param>
    ''' <remarks></remarks>
    Private Sub SaveAdjustmentData(ByVal reportPointButton As System.Windows.Forms.RadioButton, _
    ByRef injectionName As String, _
    ByRef injectionEvent As InjectionEventType, _
    ByRef adjustmentType As SensorgramAdjustmentType, _
    ByRef reportPointName As String, _
    ByVal injectionButton As System.Windows.Forms.RadioButton, _
    ByVal reportPointComboBox As System.Windows.Forms.ComboBox, _
    ByVal injectionComboBox As System.Windows.Forms.ComboBox, _
    Optional ByVal offButton As System.Windows.Forms.RadioButton = Nothing, _
    Optional ByVal enableNormalize As System.Windows.Forms.CheckBox = Nothing _
    )
        ' The outputs are cleared first, so afterwards only the fields for the chosen adjustment
        ' carry values. If neither the off condition nor any radio matches, adjustmentType keeps
        ' the value it came in with.
        injectionName = ""
        reportPointName = ""
        injectionEvent = InjectionEventType.None
        ' An unchecked normalize box (Y2) or a checked off button (X and Y) forces None, ahead of
        ' any radio that is still checked.
        If (Not enableNormalize Is Nothing AndAlso Not enableNormalize.Checked) _
        Or (Not offButton Is Nothing AndAlso offButton.Checked) Then
            adjustmentType = SensorgramAdjustmentType.None
        ElseIf reportPointButton.Checked Then
            adjustmentType = SensorgramAdjustmentType.ZeroAtReportPoint
        ElseIf injectionButton.Checked Then
            adjustmentType = SensorgramAdjustmentType.ZeroAtInjection
        End If
        ' Only the chosen kind is read back. A report point adjustment, for example, stores the
        ' combo box text and leaves the injection name empty.
        Select Case adjustmentType
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                reportPointName = reportPointComboBox.Text
            Case SensorgramAdjustmentType.ZeroAtInjection
                GetInjectionNameAndType(injectionComboBox.Text, injectionName, injectionEvent)
            Case SensorgramAdjustmentType.None
        End Select
    End Sub

    ''' <summary>
    ''' Splits an injection combo box entry into a name and an event by its suffix. "Inj1 stop" has
    ''' 9 characters; removing the 5-character " stop" leaves "Inj1" with AtStop. Text that ends in
    ''' none of the suffixes leaves both outputs unchanged, which after SaveAdjustmentData means an
    ''' empty name and event None.
    ''' </summary>
    Private Sub GetInjectionNameAndType(ByVal fullString As String, _
    ByRef injectionName As String, _
    ByRef injectionEvent As InjectionEventType)

        If fullString.EndsWith(INJECTIONSUFFIX_START) Then
            injectionName = fullString.Substring(0, fullString.Length - INJECTIONSUFFIX_START.Length)
            injectionEvent = InjectionEventType.AtStart
        ElseIf fullString.EndsWith(INJECTIONSUFFIX_END) Then
            injectionName = fullString.Substring(0, fullString.Length - INJECTIONSUFFIX_END.Length)
            injectionEvent = InjectionEventType.AtStop
        ElseIf fullString.EndsWith(INJECTIONSUFFIX_DISSOCIATIONEND) Then
            injectionName = fullString.Substring(0, fullString.Length - INJECTIONSUFFIX_DISSOCIATIONEND.Length)
            injectionEvent = InjectionEventType.AtDissociationEnd
        End If

    End Sub


#End Region

#Region "Public Methods for filling comboboxes with allowed values"


    'For constructing internal lists with report point names and injection names

    ''' <summary>
    ''' Get a list of injection names which can be used for adjusting 
    ''' Currently based on curve selection 
    ''' </summary>
    ''' <param name="curveName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function GetFullInjectionNames( _
     ByVal curveName As String, _
     ByVal cycleName As String) _
     As System.Collections.Specialized.StringCollection

        ' Builds injection display strings for a selection that contains a single curve. Every
        ' injection gets a start entry, plus stop and dissociation-end entries only when those
        ' times are valid, and entries repeated across injections are skipped.
        Dim displayedSelection As New Solrato.Data.EvaluationDataManagement.DataSelection
        Dim injections As New System.Collections.Specialized.StringCollection

        displayedSelection.AddCurve(curveName)
        Dim theInjectionItems As List(Of Solrato.Data.EvaluationDataManagement.InjectionItem) = _dataReader.GetInjections(displayedSelection)

        For Each injection As Solrato.Data.EvaluationDataManagement.InjectionItem In theInjectionItems
            Dim str As String = injection.Name & INJECTIONSUFFIX_START
            If Not injections.Contains(str) Then
                injections.Add(str)
            End If
            ' For example, an injection "Inj1" with a valid stop time but no valid dissociation
            ' end yields "Inj1 start" and "Inj1 stop".
            If injection.IsStopTimeValid Then
                str = injection.Name & INJECTIONSUFFIX_END
                If Not injections.Contains(str) Then
                    injections.Add(str)
                End If
            End If
            If injection.IsDissociationEndTimeValid Then
                str = injection.Name & INJECTIONSUFFIX_DISSOCIATIONEND
                If Not injections.Contains(str) Then
                    injections.Add(str)
                End If
            End If
        Next

        GetFullInjectionNames = injections

    End Function
    ''' <summary>
    ''' Get a list of injection names which can be used for adjusting 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function GetFullInjectionNames(ByVal displayedSelection As Solrato.Data.EvaluationDataManagement.DataSelection) As List(Of String)

        ' Same construction as the curve-name overload, but over the whole selection passed in,
        ' returning a List that FillComboBoxes stores in _injectionNames. The format must match
        ' the suffix parsing in GetInjectionNameAndType.
        Dim injections As New List(Of String)

        Dim theInjectionItem As Solrato.Data.EvaluationDataManagement.InjectionItem
        For Each theInjectionItem In _dataReader.GetInjections(displayedSelection)
            Dim str As String = theInjectionItem.Name & INJECTIONSUFFIX_START
            If Not injections.Contains(str) Then
                injections.Add(str)
            End If
            If theInjectionItem.IsStopTimeValid Then
                str = theInjectionItem.Name & INJECTIONSUFFIX_END
                If Not injections.Contains(str) Then
                    injections.Add(str)
                End If
            End If
            If theInjectionItem.IsDissociationEndTimeValid Then
                str = theInjectionItem.Name & INJECTIONSUFFIX_DISSOCIATIONEND
                If Not injections.Contains(str) Then
                    injections.Add(str)
                End If
            End If
        Next

        GetFullInjectionNames = injections

    End Function

#End Region

#Region "Private Method for converting arraylists to Stringcollections"

    ''' <summary>
    ''' Copies the elements, in their order, into a new StringCollection.
    ''' </summary>
    Private Function ConvertArrayListToStringArrayList(ByVal array As System.Collections.ArrayList) As System.Collections.Specialized.StringCollection
        Dim stringArray As New System.Collections.Specialized.StringCollection
        For Each str As String In array
            stringArray.Add(str)
        Next
        Return stringArray
    End Function
#End Region

#Region "Parsing blank subtraction cycle and curve names from combobox selection"

    ''' <summary>
    ''' Extracts the cycle and curve names from a blank curve entry; text without the curve marker
    ''' leaves both outputs as they were. In "Cycle:2   Curve:Fc1" the cycle name starts at index 6
    ''' and the curve marker sits at index 7, so the cycle is the single character "2". The curve
    ''' name starts at 7 + 9 = 16, giving "Fc1".
    ''' </summary>
    Private Sub ParseBlankSubtractedSelection(ByVal selection As String, _
    ByRef cycleName As String, _
    ByRef curveName As String)

        If selection.IndexOf(_CURVE_NAME) >= 0 Then
            Dim cycleStartIndex As Integer = selection.IndexOf(_CYCLE_NAME) + _CYCLE_NAME.Length
            Dim curveStartIndex As Integer = selection.IndexOf(_CURVE_NAME) + _CURVE_NAME.Length
            cycleName = selection.Substring(cycleStartIndex, selection.IndexOf(_CURVE_NAME) - cycleStartIndex)
            curveName = selection.Substring(curveStartIndex)
        End If
    End Sub

#End Region


#Region "Control events for simple control or verify functions"


    ''' <summary>
    ''' Validates the form before OK closes it, in the order X, Y, Y2, blank. The first problem
    ''' found shows a message, focuses the control concerned and returns False, so the dialog stays
    ''' open. True means every active section has the selection it needs.
    ''' </summary>
    Private Function Verify() As Boolean
        '1. X-adjustment check for correct selections
        If _xAdjustReportPointRadioButton.Checked Then
            If _xAdjustReportPointComboBox.Text = "" Then
                Util.EvalMessageBox("Select a report point", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _xAdjustReportPointComboBox.Focus()
                Return False
            End If
        ElseIf _xAdjustInjectionEventRadioButton.Checked Then
            If _xAdjustInjectionEventComboBox.Text = "" Then
                Util.EvalMessageBox("Select an injection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _xAdjustInjectionEventComboBox.Focus()
                Return False
            End If
        End If
        'Y1-Adjustment check and Normalize check
        If _yAdjustReportPointRadioButton.Checked Then
            If _yAdjustReportPointComboBox.Text = "" Then
                Util.EvalMessageBox("Select a report point", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _yAdjustReportPointComboBox.Focus()
                Return False
            End If
        ElseIf _yAdjustInjectionEventRadioButton.Checked Then
            If _yAdjustInjectionEventComboBox.Text = "" Then
                Util.EvalMessageBox("Select an injection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _yAdjustInjectionEventComboBox.Focus()
                Return False
            End If
        End If
        'Y2-Adjustment check
        If _enableNormalizeCheckBox.Checked Then
            If _y2AdjustReportPointRadioButton.Checked Then
                If _y2AdjustReportPointComboBox.Text = "" Then
                    Util.EvalMessageBox("Select a report point", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _y2AdjustReportPointComboBox.Focus()
                    Return False
                ElseIf _y2AdjustReportPointComboBox.Text = _yAdjustReportPointComboBox.Text Then
                    Util.EvalMessageBox("Select different report points for the y-adjustments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _y2AdjustReportPointComboBox.Focus()
                    Return False
                End If
            ElseIf _y2AdjustInjectionEventRadioButton.Checked Then
                If _y2AdjustInjectionEventComboBox.Text = "" Then
                    Util.EvalMessageBox("Select an injection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _y2AdjustInjectionEventComboBox.Focus()
                    Return False
                ElseIf _y2AdjustInjectionEventComboBox.Text = _yAdjustInjectionEventComboBox.Text Then
                    Util.EvalMessageBox("Select different injections for the y-adjustments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _y2AdjustInjectionEventComboBox.Focus()
                    Return False
                End If
            End If
        End If

        If _enableBlankCheckBox.Checked Then
            ' A specific-curve blank needs a curve. A sample-name blank needs both a name and a
            ' mode, with one combined message when both are missing.
            If _blankSpecificCurveRadioButton.Checked AndAlso _blankCurveComboBox.Text = "" Then
                Util.EvalMessageBox("Select a curve", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _blankCurveComboBox.Focus()
                Return False
            ElseIf _blankSampleNameRadioButton.Checked Then
                If _blankNameComboBox.Text = "" AndAlso _blankSubtractionModeComboBox.Text = "" Then
                    Util.EvalMessageBox("Select blank sample name and subtraction settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _blankNameComboBox.Focus()
                    Return False
                ElseIf _blankNameComboBox.Text = "" Then
                    Util.EvalMessageBox("Select blank sample name", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _blankNameComboBox.Focus()
                    Return False
                ElseIf _blankSubtractionModeComboBox.Text = "" Then
                    Util.EvalMessageBox("Select subtraction settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _blankSubtractionModeComboBox.Focus()
                    Return False
                End If
            End If
        End If


        Return True
    End Function



#Region "Event handlers to update button states"


    ''' <summary>
    ''' One handler serves all eight adjustment radio buttons. It recomputes the X, Y and Y2 groups
    ''' from the current check states rather than from the sender, so a click on any radio refreshes
    ''' all three.
    ''' </summary>
    Private Sub _radiobutton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _xAdjustReportPointRadioButton.Click, _y2AdjustReportPointRadioButton.Click, _xAdjustInjectionEventRadioButton.Click, _yAdjustReportPointRadioButton.Click, _y2AdjustInjectionEventRadioButton.Click, _yAdjustInjectionEventRadioButton.Click, _yAdjustOffRadioButton.Click, _xAdjustOffRadioButton.Click
        ' Exceptions are shown through the exception manager dialog instead of propagating out of
        ' the event.
        Try
            'X-Adjustment
            If _xAdjustOffRadioButton.Checked Then
                _xAdjustReportPointComboBox.SelectedIndex = -1
                _xAdjustInjectionEventComboBox.SelectedIndex = -1
                _xAdjustReportPointComboBox.Enabled = False
                _xAdjustInjectionEventComboBox.Enabled = False
            ElseIf _xAdjustReportPointRadioButton.Checked Then
                _xAdjustReportPointComboBox.Enabled = True
                _xAdjustInjectionEventComboBox.SelectedIndex = -1
                _xAdjustInjectionEventComboBox.Enabled = False
            ElseIf _xAdjustInjectionEventRadioButton.Checked Then
                _xAdjustReportPointComboBox.SelectedIndex = -1
                _xAdjustReportPointComboBox.Enabled = False
                _xAdjustInjectionEventComboBox.Enabled = True
            End If
            'Y-Adjustment
            If _yAdjustOffRadioButton.Checked = True Then
                _yAdjustReportPointComboBox.SelectedIndex = -1
                _yAdjustInjectionEventComboBox.SelectedIndex = -1
                _y2AdjustInjectionEventComboBox.SelectedIndex = -1
                _y2AdjustReportPointComboBox.SelectedIndex = -1
                _yAdjustReportPointComboBox.Enabled = False
                _yAdjustInjectionEventComboBox.Enabled = False
                _y2AdjustReportPointComboBox.Enabled = False
                _y2AdjustInjectionEventComboBox.Enabled = False
                _enableNormalizeCheckBox.Checked = False
                _enableNormalizeCheckBox.Enabled = False
                _y2AdjustReportPointRadioButton.Enabled = False
                _y2AdjustInjectionEventRadioButton.Enabled = False
                _y2AdjustReportPointRadioButton.Checked = False
                _y2AdjustInjectionEventRadioButton.Checked = False
            ElseIf _yAdjustReportPointRadioButton.Checked Then
                ' Clearing the Y injection box matters for Verify, which compares the Y2 texts
                ' against the Y boxes. A stale Y entry could otherwise reject a valid Y2 choice.
                _yAdjustInjectionEventComboBox.SelectedIndex = -1
                _enableNormalizeCheckBox.Enabled = True
                _yAdjustReportPointComboBox.Enabled = True
                _yAdjustInjectionEventComboBox.Enabled = False
            ElseIf _yAdjustInjectionEventRadioButton.Checked Then
                _yAdjustReportPointComboBox.SelectedIndex = -1
                _enableNormalizeCheckBox.Enabled = True
                _yAdjustReportPointComboBox.Enabled = False
                _yAdjustInjectionEventComboBox.Enabled = True
            End If
            'Y2-Adjustment
            If _y2AdjustReportPointRadioButton.Checked Then
                ' A Y2 choice is applied only while its radio is enabled, that is, while
                ' normalization is on.
                If _y2AdjustReportPointRadioButton.Enabled Then
                    _y2AdjustInjectionEventComboBox.SelectedIndex = -1
                    _y2AdjustInjectionEventComboBox.Enabled = False
                    _y2AdjustReportPointComboBox.Enabled = True
                End If
            ElseIf _y2AdjustInjectionEventRadioButton.Checked Then
                If _y2AdjustInjectionEventRadioButton.Enabled Then
                    _y2AdjustReportPointComboBox.SelectedIndex = -1
                    _y2AdjustReportPointComboBox.Enabled = False
                    _y2AdjustInjectionEventComboBox.Enabled = True
                End If
            End If
        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Normalization can be turned on only while Y has a report point or injection adjustment;
    ''' otherwise the click is undone. Turning it on defaults Y2 to report point when neither Y2
    ''' radio is checked. Turning it off clears and disables the Y2 group.
    ''' </summary>
    Private Sub _enableNormalizeCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _enableNormalizeCheckBox.Click
        Try
            If _yAdjustReportPointRadioButton.Checked Or _yAdjustInjectionEventRadioButton.Checked Then
                If _enableNormalizeCheckBox.Checked Then
                    If Not _y2AdjustInjectionEventRadioButton.Checked And Not _y2AdjustReportPointRadioButton.Checked Then
                        _y2AdjustReportPointRadioButton.Checked = True
                    End If
                    _y2AdjustReportPointRadioButton.Enabled = True
                    _y2AdjustInjectionEventRadioButton.Enabled = True
                    If _y2AdjustReportPointRadioButton.Checked Then
                        _y2AdjustInjectionEventComboBox.SelectedIndex = -1
                        _y2AdjustReportPointComboBox.Enabled = True
                    ElseIf _y2AdjustInjectionEventRadioButton.Checked Then
                        _y2AdjustReportPointComboBox.SelectedIndex = -1
                        _y2AdjustInjectionEventComboBox.Enabled = True
                    End If
                Else
                    _y2AdjustReportPointRadioButton.Checked = False
                    _y2AdjustReportPointRadioButton.Enabled = False
                    _y2AdjustInjectionEventRadioButton.Checked = False
                    _y2AdjustInjectionEventRadioButton.Enabled = False
                    _y2AdjustInjectionEventComboBox.SelectedIndex = -1
                    _y2AdjustReportPointComboBox.SelectedIndex = -1
                    _y2AdjustInjectionEventComboBox.Enabled = False
                    _y2AdjustReportPointComboBox.Enabled = False
                End If
            Else
                _enableNormalizeCheckBox.Checked = False
            End If
        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' On enabling, the sample-name option is preselected if any blank sample names exist, and the
    ''' specific-curve option otherwise. UpdateBlankStateForControls then derives the remaining
    ''' control states.
    ''' </summary>
    Private Sub _enableBlankCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _enableBlankCheckBox.Click
        Try
            If _enableBlankCheckBox.Checked Then
                If _blankNameComboBox.Items.Count = 0 Then
                    _blankSampleNameRadioButton.Checked = False
                    _blankSpecificCurveRadioButton.Checked = True
                Else
                    _blankSampleNameRadioButton.Checked = True
                    _blankSpecificCurveRadioButton.Checked = False
                End If
            Else
                _blankSampleNameRadioButton.Checked = False
                _blankSpecificCurveRadioButton.Checked = False
            End If
            UpdateBlankStateForControls()
        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            ' Setting DialogResult on a modal form closes it and returns control to ShowDialog in
            ' DoModal.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' A failed Verify leaves DialogResult unset, so the form stays open for correction.
            If Verify() = False Then Exit Sub
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Shows the topic that DoModal chose for the current settings mode.
            Solrato.Help.HelpManager.Instance.ShowHelp(Me, HelpNavigator.Topic, _helpTopic)
        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both blank radios go through UpdateBlankStateForControls, so enabling and clearing follow
    ''' the newly chosen option.
    ''' </summary>
    Private Sub _blankSampleNameRadioButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _blankSampleNameRadioButton.Click
        Call UpdateBlankStateForControls()
    End Sub

    Private Sub _blankSpecificCurveRadioButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _blankSpecificCurveRadioButton.Click
        Call UpdateBlankStateForControls()
    End Sub

#End Region

#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Help topics for the full dialog and for the reduced mode; DoModal picks one into _helpTopic.
    ''' </summary>
    Friend Enum HelpTopic
        Shared_SensorgramAdjust
        Shared_ShowSensorgramAdjust
    End Enum
#End Region

End Class
