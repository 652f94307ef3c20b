Imports Solrato.X100.Evaluation.Shared
Imports Solrato.XmlManagement
Imports Syncfusion.Windows.Forms.Grid

''' <summary>
''' Holds one custom report point setting and the state of one edit of it. When _allCycleTypes
''' is True the setting applies to the cycles in _selectedCycles. When False it applies to every
''' cycle whose type is in _selectedCycleTypes. InitDialog, RestoreSettingsInDialog,
''' VerifyDialog, GetSettingsFromDialog and UpdateCustomRpt depend on running in that order,
''' because each step reads the grid reference or the _original fields set by an earlier one.
''' </summary>
Friend Class CustomRptSettingsItem

#Region "Member Variables"

    ' Settings concerning the item
    Private _id As String
    ''' <summary>
    ''' Width of the averaging window, in the same units as curve time. VerifyDialog accepts 1
    ''' to 35.
    ''' </summary>
    Private _window As Integer
    Private _file As Integer
    ''' <summary>
    ''' Offset from the reference event, shown as seconds in PositionToFullText. It is never
    ''' negative after VerifyDialog; the direction comes from _positionBeforeAfter.
    ''' </summary>
    Private _positionTime As Integer
    Private _positionBeforeAfter As CustomRptBeforeAfterType
    Private _positionRelative As CustomRptRelativePositionType
    ''' <summary>
    ''' Injection name, used only when _positionRelative is one of the injection positions. It
    ''' is empty for cycle start or cycle end.
    ''' </summary>
    Private _positionRelativeToInjection As String
    Private _relRespFromRptEnabled As Boolean
    ''' <summary>
    ''' Name of the report point the response is related to. It is empty when
    ''' _relRespFromRptEnabled is False.
    ''' </summary>
    Private _relRespFromRpt As String
    Private _allCycleTypes As Boolean
    ''' <summary>
    ''' Entries are "file-cycle" keys, e.g. "2-14" for cycle 14 of file 2. The list is filled
    ''' from the grid or from XML, or rebuilt from matching curves in type mode.
    ''' </summary>
    Private _selectedCycles As ArrayList
    ''' <summary>
    ''' Holds cycle type display strings such as "Sample", not enum values. CycleTypes turns
    ''' them into a CycleASP bit mask.
    ''' </summary>
    Private _selectedCycleTypes As ArrayList

    ' Original settings concerning the item
    ' Will be used by the UpdateCustomRpt method to detect removed markers
    ' Will be used by the verify dialog method at end edit of cycle types
    Private _originalId As String
    ''' <summary>
    ''' Bit mask of the cycle types before editing. It only matters when _originalAllCycleTypes
    ''' is False.
    ''' </summary>
    Private _originalCycleASPs As Integer
    ''' <summary>
    ''' A separate list, so that later changes to _selectedCycles leave the pre-edit cycles
    ''' intact.
    ''' </summary>
    Private _originalSelectedCycles As ArrayList
    Private _originalAllCycleTypes As Boolean

    Private _dataReader As DataReader

    ' We keep a reference to the dialog to be able to do the grid related stuff 
    Private _dialog As CustomRptSettingsDialog

    ' Constants
    Private Const _CYCLE_START As String = "Cycle start"
    Private Const _CYCLE_END As String = "Cycle end"
    ''' <summary>
    ''' Appended to an injection name to build the position combo text. TextToPosition strips
    ''' them again by suffix, so the three must stay distinct as endings.
    ''' </summary>
    Private Const _INJECTION_START As String = " injection start"
    Private Const _INJECTION_STOP As String = " injection stop"
    Private Const _INJECTION_DISS_END As String = " injection, dissociation end"
    Private Const _CYCLE_TYPE_CONDITIONING As String = "Conditioning"
    Private Const _CYCLE_TYPE_STARTUP As String = "Startup"
    Private Const _CYCLE_TYPE_SOLVENTCORRECTION As String = "Solvent Correction"
    Private Const _CYCLE_TYPE_CALIBRATION As String = "Calibration"
    Private Const _CYCLE_TYPE_SAMPLE As String = "Sample"
    Private Const _CYCLE_TYPE_CONTROLSAMPLE As String = "Control Sample"
    Private Const _CYCLE_TYPE_UNDEFINED As String = "Undefined"
    Private Const _CYCLE_TYPE_SOLVENTCORRECTION_TRIM As String = "SolventCorrection"
    Private Const _CYCLE_TYPE_CONTROLSAMPLE_TRIM As String = "ControlSample"
    Private Const _CYCLE_TYPE_STARTUP_TRIM As String = "StartUp"

    ''' <summary>
    ''' Upper limit for the name length passed to Util.IsNameValid.
    ''' </summary>
    Private Const _ID_MAX_CHAR As Integer = 30
    Private Const _MIN_WINDOW As Integer = 1
    ''' <summary>
    ''' Window range accepted by VerifyDialog. Both ends are inclusive.
    ''' </summary>
    Private Const _MAX_WINDOW As Integer = 35

    ''' <summary>
    ''' Placeholders in the message texts below, filled in with String.Replace.
    ''' </summary>
    Private Const _EM_VAR_1 As String = "<VARIABLE1>"
    Private Const _EM_VAR_2 As String = "<VARIABLE2>"
    Private Const _EM_VAR_3 As String = "<VARIABLE3>"
    Private Const _EM_VAR_4 As String = "<VARIABLE4>"

    Private Const _EM_ID_ALREADY_USED_IN_SELECTED_CYCLE_PURPOSES As String = _
        "The Id is already in use. Choose another name."
    Private Const _EM_ID_ALREADY_USED_IN_CYCLE_TYPE As String = _
            "The Id is already in use in some of the selected cycles."
    Private Const _EM_NO_CYCLES_SELECTED As String = _
        "Select at least one cycle to apply the report point to."
    Private Const _EM_NO_CYCLE_TYPE_SELECTED As String = _
        "Select at least one <VARIABLE4> to apply the report point to."
    Private Const _EM_WINDOW_INVALID As String = "Enter a integer window value between <VARIABLE1> and <VARIABLE2>."
    Private Const _EM_POSITIVE_INTEGER As String = "Enter a positive integer value."
    Private Const _EM_RELATIVE_RESP_RPT As String = _
        "Select a name for the report point to relate the report point to."
    Private Const _EM_NO_CYCLES_FOUND As String = _
        "No cycles of the specified type were found and no report points could be created."
    Private Const _EM_INJECTION_NOT_FOUND As String = _
        "Failed to set report point on cycle <VARIABLE1>, curve <VARIABLE2> because the injection '<VARIABLE3>' was not found." + ControlChars.CrLf
    Private Const _EM_TIME_NOT_VALID As String = _
        "Failed to set report point on cycle <VARIABLE1>, curve <VARIABLE2> because the time is not valid."

    ' Cycle Grid Constants
    Private Const _FILE_COL As Integer = 2
    Private Const _CYCLE_CHECKBOX_COL As Integer = 1
    Private Const _CYCLE_COL As Integer = 3
    Private Const _CYCLE_CYCLE_TYPE_COL As Integer = 4

    ' Cycle Type Constants
    Private Const _TYPE_CHECKBOX_COL As Integer = 1
    Private Const _TYPE_CYCLE_TYPE_COL As Integer = 2

#End Region

#Region "XML Keys"

    ' Key for the whole custom report point setting
    Private Const _SECTION_CUSTOM_RPT_SETTING As String = "CustomRptSetting"

    ' Key for the general setting section
    Private Const _NODE_ID As String = "Id"
    ''' <summary>
    ''' Element and attribute names of the saved XML. Renaming any of them stops Open from
    ''' finding values in files saved with the old name.
    ''' </summary>
    Private Const _NODE_WINDOW As String = "Window"
    Private Const _SECTION_POSITION As String = "Position"
    Private Const _NODE_TIME As String = "Time"
    Private Const _NODE_BEFORE_AFTER As String = "BeforeAfter"
    Private Const _NODE_RELATIVE As String = "Relative"
    Private Const _NODE_INJECTION As String = "Injection"
    Private Const _NODE_RELATIVE_RESPONSE_RPT As String = "RelativeResponseRpt"
    Private Const _NODE_CYCLE_ASPS As String = "CycleASPs"
    Private Const _NODE_ALL_CYCLE_TYPES As String = "AllCycleTypes"

    ' Keys for the section handling the selected cycles
    Private Const _NODE_CYCLES As String = "Cycles"
    ''' <summary>
    ''' Cycles are written as File0/Cycle0, File1/Cycle1 and so on. Open stops at the first
    ''' missing File index, so indices must run from 0 without gaps.
    ''' </summary>
    Private Const _NODE_CYCLE As String = "Cycle"
    Private Const _NODE_FILE As String = "File"

    ' Keys for the section handling the selected cycle types
    Private Const _NODE_CYCLE_TYPES As String = "CycleTypes"
    ''' <summary>
    ''' Cycle types are written as CycleType0, CycleType1 and so on, under the same gap rule.
    ''' </summary>
    Private Const _NODE_CYCLE_TYPE As String = "CycleType"

#End Region

#Region "Construction and Intialization"

    ''' <summary>
    ''' Defaults for a new setting: window 5, 10 after cycle start, and no cycles or types
    ''' selected. InitDialog replaces the data reader.
    ''' </summary>
    Public Sub New(Optional ByVal dataReader As DataReader = Nothing)

        If _dataReader Is Nothing Then
            _dataReader = dataReader
        End If

        _id = ""
        _window = 5
        _positionTime = 10
        _positionBeforeAfter = CustomRptBeforeAfterType.after
        _positionRelative = CustomRptRelativePositionType.CycleStart
        _positionRelativeToInjection = ""
        _relRespFromRptEnabled = False
        _relRespFromRpt = ""
        _selectedCycles = New ArrayList()
        _selectedCycleTypes = New ArrayList()
        _allCycleTypes = False
    End Sub

    ' Initialize the dialog settings
    Friend Sub InitDialog(ByVal dialog As CustomRptSettingsDialog, ByVal dataReader As DataReader)

        ' FillCycleGrid, FillCycleTypeGrid, RestoreSettingsInDialog and the Get methods read
        ' the grids through this field, so InitDialog must run before them.
        _dialog = dialog ' Store a reference to the dialog to be used later in the process
        _dataReader = dataReader

        ' Initialize window fields
        dialog.WindowCb.Items.Add("5")
        dialog.WindowCb.Items.Add("10")
        dialog.WindowCb.Items.Add("15")
        ' Items are lower-cased enum names. GetSettingsFromDialog parses them back with
        ' case-sensitive Enum.Parse, and RestoreSettingsInDialog selects by ToString(). For
        ' both to work, the enum member names must be lower case too.
        dialog.BeforeAfterCb.Items.Add(CustomRptBeforeAfterType.before.ToString.ToLower)
        dialog.BeforeAfterCb.Items.Add(CustomRptBeforeAfterType.after.ToString.ToLower)

        ' Initialize position fields
        dialog.PositionCb.Items.Add(_CYCLE_START)
        dialog.PositionCb.Items.Add(_CYCLE_END)
        Dim injectionName As String
        ' Each injection gives three entries made from its name plus a suffix. TextToPosition
        ' recovers the name by removing the suffix.
        For Each injectionName In dataReader.InjectionNames
            dialog.PositionCb.Items.Add(injectionName + _INJECTION_START)
            dialog.PositionCb.Items.Add(injectionName + _INJECTION_STOP)
            dialog.PositionCb.Items.Add(injectionName + _INJECTION_DISS_END)
        Next

        ' Initialize curve fields
        For Each rptPointName In dataReader.ReportPointNames
            dialog.RelativeRptCb.Items.Add(rptPointName)
        Next

        dialog.AllCyclesRadioButtonText = _
                "Apply To Selected " + CustomReportPointConfigSettings.ASPDisplayName
        dialog.SelectedCyclesRadioButtonText = "Apply To Selected Cycles"

        ' Initialize Grids
        dialog.InitCycleGrid()
        dialog.InitCycleTypeGrid()
        FillCycleGrid()
        FillCycleTypeGrid()
        dialog.ResizeCycleGrid()
        dialog.ResizeCycleTypeGrid()

    End Sub

    ' Fill the Cycle Grid
    Private Sub FillCycleGrid()
        ' Data rows are 1 to RowCount and follow the order of _dataReader.Cycles.
        _dialog.CycleGrid.BeginUpdate()
        _dialog.CycleGrid.RowCount = _dataReader.Cycles.Count
        Dim rowIdx As Integer = 1
        For Each cycle As CycleItem In _dataReader.Cycles
            With _dialog.CycleGrid
                ' Checkbox
                .Item(rowIdx, _CYCLE_CHECKBOX_COL).CellType = GridCellTypeName.CheckBox
                ' The checked and unchecked values are the strings "True" and "False".
                ' GetSelectedCycles compares CellValue.ToString with True.ToString, which also
                ' matches the Boolean True written by RestoreSettingsInDialog.
                .Item(rowIdx, _CYCLE_CHECKBOX_COL).CheckBoxOptions = _
                    New GridCheckBoxCellInfo(True.ToString, False.ToString, "", True)

                ' File and Cycle columns
                .Item(rowIdx, _FILE_COL).CellValue = cycle.FileNumber
                .Item(rowIdx, _CYCLE_COL).CellValue = cycle.CycleNumber

                ' Cycle Type column
                .Item(rowIdx, _CYCLE_CYCLE_TYPE_COL).CellValue = GetCycleTypeString(cycle.CycleASP)
            End With
            rowIdx += 1
        Next

        _dialog.CycleGrid.EndUpdate()
    End Sub

    ' Fill the Cycle Type Grid
    Private Sub FillCycleTypeGrid()

        ' Get a list of all distinct cycle types in datareader
        Dim cycleTypes As New List(Of CycleASP)
        _dialog.CycleTypeGrid.BeginUpdate()
        Dim cycle As CycleItem
        For Each cycle In _dataReader.Cycles
            If Not cycleTypes.Contains(cycle.CycleASP) Then
                cycleTypes.Add(cycle.CycleASP)
            End If
        Next

        ' Fill the grid
        _dialog.CycleTypeGrid.RowCount = cycleTypes.Count
        Dim rowIdx As Integer = 1
        For Each cycleType As CycleASP In cycleTypes
            With _dialog.CycleTypeGrid
                ' Checkbox
                .Item(rowIdx, _TYPE_CHECKBOX_COL).CellType = GridCellTypeName.CheckBox
                .Item(rowIdx, _TYPE_CHECKBOX_COL).CheckBoxOptions = _
                    New GridCheckBoxCellInfo(True.ToString, False.ToString, "", True)

                ' CycleType column
                .Item(rowIdx, _TYPE_CYCLE_TYPE_COL).CellValue = GetCycleTypeString(cycleType)
            End With
            rowIdx += 1
        Next

        _dialog.CycleTypeGrid.EndUpdate()
    End Sub

    ' Find cycle types and store them in a list
    Private Sub InitCycleTypeListBox( _
            ByVal dialog As CustomRptSettingsDialog, _
            ByVal dataReader As DataReader)

        ' Get a list of all distinct cycle types in datareader
        Dim cycleTypes As New List(Of CycleASP)

        Dim cycle As CycleItem
        For Each cycle In dataReader.Cycles
            If Not cycleTypes.Contains(cycle.CycleASP) Then
                cycleTypes.Add(cycle.CycleASP)
            End If
        Next
    End Sub

#End Region

#Region "Fill Dialog With Current Values"

    ''' <summary>
    ''' Puts the stored setting into the dialog and records the pre-edit state. InitDialog must
    ''' run first, because the grids are read through _dialog, not through the dialog argument.
    ''' </summary>
    Friend Sub RestoreSettingsInDialog(ByVal dialog As CustomRptSettingsDialog)

        ' Restore text box values etc
        dialog.IdTb.Text = _id
        dialog.WindowCb.Text = _window.ToString()
        dialog.TimeTb.Text = _positionTime.ToString()
        dialog.BeforeAfterCb.SelectedItem = _positionBeforeAfter.ToString()
        dialog.PositionCb.SelectedItem = PositionToText()

        If _relRespFromRptEnabled Then
            dialog.RelativeRptChk.Checked = True
            dialog.RelativeRptCb.SelectedItem = _relRespFromRpt
        Else
            dialog.RelativeRptChk.Checked = False
            dialog.RelativeRptCb.SelectedItem = ""
        End If

        '' Check marks in boxes

        ' ... in cycle grid
        Dim cyclesPid As String
        Dim typesPid As String
        Dim rowIdx As Integer
        Dim rowCount As Integer
        ' Only the grid that matches the current mode gets check marks. The other grid keeps
        ' its unchecked defaults.
        If _allCycleTypes Then
            rowCount = _dialog.CycleGrid.RowCount
            rowIdx = 1
            While rowIdx <= rowCount
                ' Builds the same key as GetFileAndCycleNumber, e.g. file 1, cycle 7 gives
                ' "1-7".
                cyclesPid = _
                        _dialog.CycleGrid(rowIdx, _FILE_COL).CellValue.ToString + "-" + _
                        _dialog.CycleGrid(rowIdx, _CYCLE_COL).CellValue.ToString

                If _selectedCycles.Contains(cyclesPid) Then
                    _dialog.CycleGrid(rowIdx, _CYCLE_CHECKBOX_COL).CellValue = True
                End If
                rowIdx += 1
            End While
        Else ' _allCycleTypes
            ' ... in cycle type grid
            Dim rowCount2 As Integer = _dialog.CycleTypeGrid.RowCount
            rowIdx = 1
            While rowIdx <= rowCount2
                typesPid = _
                        _dialog.CycleTypeGrid(rowIdx, _TYPE_CYCLE_TYPE_COL).CellValue.ToString

                ' Matching is by display string, so the saved type names must equal the
                ' strings from GetCycleTypeString.
                If _selectedCycleTypes.Contains(typesPid) Then
                    _dialog.CycleTypeGrid(rowIdx, _TYPE_CHECKBOX_COL).CellValue = True
                End If
                rowIdx += 1
            End While
        End If '_allCycleTypes

        ' Set radio boxes according to ASP state
        If _allCycleTypes Then
            dialog.SelectedCyclesRadioButton.Checked = True
        Else
            dialog.SelectedCycleTypesRadioButton.Checked = True
        End If

        ' Store the original state (to be used later in the updatecustomrpt method)
        _originalId = _id
        _originalCycleASPs = CycleTypes

        _originalSelectedCycles = New ArrayList()
        For Each cyclesPid In _selectedCycles
            _originalSelectedCycles.Add(cyclesPid)
        Next

        _originalAllCycleTypes = _allCycleTypes

    End Sub

#End Region

#Region "Create Settings and Write to Dialog"

    ''' <summary>
    ''' Maps a single CycleASP value to its display text. Select Case compares for equality, so
    ''' combined flags or unknown values give an empty string.
    ''' </summary>
    Private Function GetCycleTypeString(ByVal cycleType As CycleASP) As String

        Dim cycleTypeString As String = ""
        Select Case cycleType
            Case cycleType.ConditioningCycle
                cycleTypeString = _CYCLE_TYPE_CONDITIONING
            
            Case cycleType.StartupCycle
                cycleTypeString = _CYCLE_TYPE_STARTUP
            
            Case cycleType.SolventCorrectionCycle
                cycleTypeString = _CYCLE_TYPE_SOLVENTCORRECTION
            
            Case cycleType.CalibrationCycle
                cycleTypeString = _CYCLE_TYPE_CALIBRATION
            
            Case cycleType.SampleCycle
                cycleTypeString = _CYCLE_TYPE_SAMPLE
            
            Case cycleType.ControlSampleCycle
                cycleTypeString = _CYCLE_TYPE_CONTROLSAMPLE
            
            Case cycleType.UndefinedCycle
                cycleTypeString = _CYCLE_TYPE_UNDEFINED
           
            Case Else
                Return ""
        End Select
        Return cycleTypeString

    End Function

    ''' <summary>
    ''' Returns the "file-cycle" keys of checked rows, in grid order.
    ''' </summary>
    Private Function GetSelectedCycles() As ArrayList

        Dim selectedCycles As New ArrayList()

        Dim rowCount As Integer = _dialog.CycleGrid.RowCount
        Dim rowIdx As Integer = 1

        While rowIdx <= rowCount
            If _dialog.CycleGrid(rowIdx, _CYCLE_CHECKBOX_COL).CellValue.ToString = True.ToString Then

                selectedCycles.Add( _
                        _dialog.CycleGrid(rowIdx, _FILE_COL).CellValue.ToString + "-" + _
                        _dialog.CycleGrid(rowIdx, _CYCLE_COL).CellValue.ToString)
            End If
            rowIdx += 1
        End While

        Return selectedCycles
    End Function

    ''' <summary>
    ''' Returns the display strings of checked type rows.
    ''' </summary>
    Private Function GetSelectedCycleTypes() As ArrayList

        Dim selectedCycleTypes As New ArrayList()

        Dim rowCount As Integer = _dialog.CycleTypeGrid.RowCount
        Dim rowIdx As Integer = 1

        While rowIdx <= rowCount
            If _dialog.CycleTypeGrid(rowIdx, _TYPE_CHECKBOX_COL).CellValue.ToString = True.ToString Then
                selectedCycleTypes.Add(_dialog.CycleTypeGrid(rowIdx, _TYPE_CYCLE_TYPE_COL).CellValue)
            End If
            rowIdx += 1
        End While

        Return selectedCycleTypes
    End Function

    ''' <summary>
    ''' Parses the part before the first '-', e.g. "12-3" gives 12. It throws on a key without
    ''' '-' or with a non-numeric part.
    ''' </summary>
    Private Function GetFileNumber(ByVal fileAndCycle As String) As Integer

        Dim delimiterIdx As Integer = fileAndCycle.IndexOf("-")

        Return Integer.Parse(fileAndCycle.Substring(0, delimiterIdx))
    End Function

    ''' <summary>
    ''' Parses the part after the first '-', e.g. "12-3" gives 3.
    ''' </summary>
    Private Function GetCycleNumber(ByVal fileAndCycle As String) As Integer

        Dim delimiterIdx As Integer = fileAndCycle.IndexOf("-")

        Return Integer.Parse(fileAndCycle.Substring(delimiterIdx + 1))
    End Function

    ''' <summary>
    ''' Key format shared by the grids, _selectedCycles and the XML: file number, '-', cycle
    ''' number.
    ''' </summary>
    Friend Function GetFileAndCycleNumber(ByVal cycle As CycleItem) As String
        Return cycle.FileNumber & "-" & cycle.CycleNumber
    End Function

#End Region

#Region "Verify Dialog Before Creating Settings"

    ''' <summary>
    ''' Checks the dialog input in this order: a non-empty selection, the name, name clashes
    ''' with other settings, name clashes with report points already in the data, the window and
    ''' the time. On the first failure it shows one message, focuses the field and returns
    ''' False.
    ''' </summary>
    Friend Function VerifyDialog(ByVal dialog As CustomRptSettingsDialog, _
                    ByVal datareader As DataReader, _
                    ByVal usedCustomRptIds As ArrayList) As Boolean

        ' "Apply To Selected Cycle Types" means set report points on all cycles of 
        ' corresponding types.This implies that the Id has to be unique in all new cycles 
        ' (table selected cycle types), but that the Id can be the same for the same cycle 
        ' purpose in the old cycles (table all cycle types). 

        ' The unique Id issue also handles conditioning, solvent corr and startup cycles 
        ' (which are forbidden to change <=> they have fixed Ids). These fixed Ids cover 
        ' also all old cycles -> a unique error/warning message is raised in this case.

        Dim selectedCycles As New ArrayList()
        Dim selectedCycleTypes As New ArrayList()

        ' Bool to hold radiobutton status
        Dim isASReportPointOption As Boolean = dialog.SelectedCyclesRadioButton.Checked
        If isASReportPointOption Then
            ' Apply To Selected Cycle
            selectedCycles = GetSelectedCycles()
        Else
            ' Apply To Selected Cycle Types
            selectedCycleTypes = GetSelectedCycleTypes()
        End If

        ' No cycle type has been selected
        If selectedCycleTypes.Count = 0 AndAlso Not isASReportPointOption Then

            Util.EvalMessageBox(_EM_NO_CYCLE_TYPE_SELECTED. _
                Replace(_EM_VAR_4, CustomReportPointConfigSettings.ASPDisplayName), _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation)
            dialog.CycleTypeGrid.Focus()
            Return False
        End If

        ' No Cycle has been selected
        If selectedCycles.Count = 0 AndAlso isASReportPointOption Then

            Util.EvalMessageBox(_EM_NO_CYCLES_SELECTED, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            dialog.CycleGrid.Focus()
            Return False
        End If

        ' Name
        If Not Util.IsNameValid( _
                        "Custom report point name", _
                        dialog.IdText, _
                        _ID_MAX_CHAR) Then
            dialog.IdTb.SelectAll()
            dialog.IdTb.Focus()
            Return False
        End If

        ' Check if Id has already been used previously in config.
        Dim customRpt As CustomRptSettingsItem
        Dim cyclesPid As String

        ' Items of usedCustomRptIds are read as CustomRptSettingsItem. Their private fields
        ' are accessible because they are of this same class.
        For Each customRpt In usedCustomRptIds
            If customRpt.Id = dialog.IdText Then

                ' Id is already in use by other rps
                ' If apply to selected cycles then check all old cycles for all cycle purposes
                ' only for cycles found in selected cycles.
                ' Else check the old cycle purposes for each old cycle with one of the same 
                ' purpose as an selected cycle 

                ' If apply to selected cycle types then
                ' check the old cycle purposes for each old cycle with one of the same 
                ' purpose as an selected cycle 
                ' else check the old cycle purposes for each old cycle with one of the same 
                ' purpose as an new cycle.

                If isASReportPointOption Then

                    ' Loop through all selected cycles
                    For Each cyclesPid In selectedCycles
                        ' Check if the old cycles were for all cycle purposes
                        If customRpt._allCycleTypes Then
                            'The old settings were for all cycles
                            'Check if the selected cycle is included in the old cycles
                            If customRpt._selectedCycles.Contains(cyclesPid) Then
                                ' The cycle was in the old settings and with all selected cycle purposes 
                                ' too- not ok
                                Util.EvalMessageBox(_EM_ID_ALREADY_USED_IN_CYCLE_TYPE, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
                                dialog.IdTb.Focus()
                                Return False
                            End If
                        Else ' _allCycleTypes
                            ' The old settings were for selected cycle purposes
                            ' For each cycle purpose , check if the seledted cycle is included 
                            ' in the old cycles purpose 
                            If customRpt._selectedCycleTypes.Contains( _
                                            GetCycleTypeString( _
                                            datareader.GetCycle( _
                                            GetFileNumber(cyclesPid), _
                                            GetCycleNumber(cyclesPid)).CycleASP)) Then
                                ' This means at least one the selected cycle is of the old cycle purpose
                                Util.EvalMessageBox(_EM_ID_ALREADY_USED_IN_CYCLE_TYPE, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
                                dialog.IdTb.Focus()
                                Return False
                            End If

                        End If '_allCycleTypes
                    Next

                Else 'isASReportPointOption - the new report point is set on selected cycle types

                    ' Clash tests here use bit masks: (a And b) > 0 means the two sets share
                    ' at least one cycle type.
                    If customRpt._allCycleTypes Then
                        ' Loop through all cycles with the old selected cycle purposes
                        For Each cyclesPid In customRpt._selectedCycles
                            ' Check if any of these cycles have the cycle purposes of one of the 
                            ' new cycle purposes
                            If (CType(datareader.GetCycle( _
                                                GetFileNumber(cyclesPid), _
                                                GetCycleNumber(cyclesPid)).CycleASP,  _
                                            Integer) And CycleTypeStringsToInteger(selectedCycleTypes)) > 0 _
                                      Then
                                ' if they have we have to stop : _
                                ' This means that report on all cycles, which may include some new  _
                                ' cycle purposes of cycles already used for that new id
                                Util.EvalMessageBox(_EM_ID_ALREADY_USED_IN_SELECTED_CYCLE_PURPOSES. _
                                        Replace(_EM_VAR_4, _
                                        CustomReportPointConfigSettings.ASPDisplayName), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation)
                                dialog.IdTb.Focus()
                                Return False
                            End If
                        Next

                    Else ' _allCycleTypes
                        ' All curves on the cycleTypes should be free with the given name
                        If (CycleTypeStringsToInteger(customRpt._selectedCycleTypes) _
                                    And CycleTypeStringsToInteger(selectedCycleTypes)) > 0 _
                                    Then
                            Util.EvalMessageBox(_EM_ID_ALREADY_USED_IN_SELECTED_CYCLE_PURPOSES. _
                                        Replace(_EM_VAR_4, _
                                        CustomReportPointConfigSettings.ASPDisplayName), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation)
                            dialog.IdTb.Focus()
                            Return False
                        End If

                    End If
                End If '_allCycleTypes
            End If
        Next

        ' Check if Id has already been used on selected cycle types or cycles in 
        ' datareader- not handled by loop above
        Dim datasel As New DataSelection()
        ' Second check: report points with this name that already exist on the new target
        ' cycles or types.
        Dim astp As CycleASP

        If Not isASReportPointOption Then
            ' Apply to selected cycle types
            For Each astp In [Enum].GetValues(GetType(CycleASP))

                ' Every CycleASP value that shares a bit with the selected mask is added to
                ' the search.
                If (CType(astp, Integer) And CycleTypeStringsToInteger(selectedCycleTypes)) > 0 Then
                    datasel.AddCycleASP(astp)
                End If
            Next
        Else
            ' Apply to selected cycles
            For Each cyclesPid In selectedCycles
                datasel.AddCycle( _
                        GetFileNumber(cyclesPid), _
                        GetCycleNumber(cyclesPid))
            Next
        End If

        ' Limits the search to sensor diagram markers with the new name.
        datasel.AddReportPoint(dialog.IdText)
        datasel.AddCurveType(CurveType.SensorDiagramMarker)

        ' A point found here is accepted only if its cycle was covered by this setting before
        ' editing. In the saved cycle mode, that means the cycle is in
        ' _originalSelectedCycles. In the saved type mode, it means the cycle's type shares a
        ' bit with _originalCycleASPs. Any other point with this name on a target cycle is a
        ' clash.
        For Each rp As ReportPointItem In datareader.GetReportPoints(datasel)
            If rp.Name = dialog.IdText Then
                'An rp already has that name

                If isASReportPointOption Then
                    ' We are applying to the selected cycles
                    ' Check if the original setting was for all asps
                    If _originalAllCycleTypes Then
                        ' The original cycles were set for all cycles
                        ' If the original setting contains the rp cycle then this is ok 
                        If (selectedCycles.Contains(GetFileAndCycleNumber(rp.Curve.Cycle)) _
                                And Not _
                                            _originalSelectedCycles.Contains( _
                                            GetFileAndCycleNumber(rp.Curve.Cycle))) Then

                            ' The cycle was not previously included with that  id, so that id 
                            ' is already in use
                            ' not ok 
                            Util.EvalMessageBox(_EM_ID_ALREADY_USED_IN_CYCLE_TYPE, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation)
                            dialog.IdTb.Focus()
                            Return False
                        End If
                    Else ' _allCycleTypes
                        ' The original cycles were set for selected cycle purposes- not all!
                        ' If the name is used by one rp which is in the selected cycles but which has 
                        ' a purpose different from original cycle purposes
                        If (selectedCycles.Contains(GetFileAndCycleNumber(rp.Curve.Cycle)) _
                                And (rp.Curve.Cycle.CycleASP And _originalCycleASPs) <= 0) Then

                            ' the cycle was not previously included and had a different cycle purpose  
                            ' which was originally included, not ok 
                            Util.EvalMessageBox(_EM_ID_ALREADY_USED_IN_CYCLE_TYPE, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
                            dialog.IdTb.Focus()
                            Return False
                        End If

                    End If '_allCycleTypes
                Else ' not(isASReportPointOption)
                    ' We are applying to the cycle types
                    ' Check if the original setting was for all asps
                    If _originalAllCycleTypes Then
                        ' The original cycles were set for all cycles
                        ' If the original setting contains the rp cycle then this is ok 
                        If ((rp.Curve.Cycle.CycleASP And _
                                CycleTypeStringsToInteger(selectedCycleTypes)) > 0 _
                                And Not _
                                            _originalSelectedCycles.Contains( _
                                            GetFileAndCycleNumber(rp.Curve.Cycle))) Then

                            ' The cycle was not previously included with that  id, so that id is already in 
                            Util.EvalMessageBox(_EM_ID_ALREADY_USED_IN_CYCLE_TYPE, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation)
                            dialog.IdTb.Focus()
                            Return False
                        End If
                    Else ' _allCycleTypes
                        ' The original cycles were set for selected cycle purposes- not all!
                        ' If the name is used by one rp which is in the selected cycles but which has 
                        ' a purpose different from original cycle purposes

                        If (CycleTypeStringsToInteger(selectedCycleTypes) And _
                                            rp.Curve.Cycle.CycleASP) > 0 _
                                            And (rp.Curve.Cycle.CycleASP And _
                                                        _originalCycleASPs) <= 0 Then

                            ' the cycle was not previously included and had a different cycle 
                            ' purpose which was originally included, not ok 
                            Util.EvalMessageBox(_EM_ID_ALREADY_USED_IN_CYCLE_TYPE, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
                            dialog.IdTb.Focus()
                            Return False
                        End If

                    End If '_allCycleTypes
                End If '  isASReportPointOption

            End If
        Next

        ' Window
        Dim window As Integer

        ' Text that is not numeric makes CType throw. The catch shows the same range message
        ' as an out-of-range value, e.g. 1 and 35 pass while 0 and 36 fail.
        Try
            window = CType(dialog.WindowText, Integer)

            If window < _MIN_WINDOW Or window > _MAX_WINDOW Then
                Util.EvalMessageBox(_EM_WINDOW_INVALID.Replace(_EM_VAR_1, _MIN_WINDOW.ToString). _
                        Replace(_EM_VAR_2, _MAX_WINDOW.ToString), _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)
                dialog.WindowCb.Focus()
                Return False
            End If

        Catch ex As Exception
            Util.EvalMessageBox(_EM_WINDOW_INVALID.Replace(_EM_VAR_1, _MIN_WINDOW.ToString). _
                    Replace(_EM_VAR_2, _MAX_WINDOW.ToString), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
            dialog.WindowCb.Focus()
            Return False
        End Try

        ' Position time
        Dim positionTime As Integer
        Try
            ' Zero is allowed; only negative values and text that cannot be parsed are
            ' refused. Before or after is chosen separately, so the time stays non-negative.
            positionTime = CType(dialog.TimeText, Integer)
            If positionTime < 0 Then
                Util.EvalMessageBox(_EM_POSITIVE_INTEGER, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)
                dialog.TimeTb.SelectAll()
                dialog.TimeTb.Focus()
                Return False
            End If
        Catch ex As Exception
            Util.EvalMessageBox(_EM_POSITIVE_INTEGER, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
            dialog.TimeTb.Focus()
            Return False
        End Try

        ' Relative Report Point - check that a report point is selected
        If dialog.RelativeRptChk.Checked AndAlso dialog.RelativeRptText = "" Then
            Util.EvalMessageBox(_EM_RELATIVE_RESP_RPT, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
            dialog.RelativeRptCb.Focus()
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Get Settings from Dialog"

    ''' <summary>
    ''' Copies the dialog into the fields. It assumes VerifyDialog returned True, because the
    ''' CType and Enum.Parse calls here throw on invalid text.
    ''' </summary>
    Friend Sub GetSettingsFromDialog(ByVal dialog As CustomRptSettingsDialog, ByVal dataReader As DataReader)

        ' ASPs are selected according to the radio buttons. 
        ' The Others are selected by the default constructor
        _allCycleTypes = dialog.SelectedCyclesRadioButton.Checked

        ' get Checked cycles or cycletypes according to the radio button status
        If _allCycleTypes Then
            ' Only the list for the chosen mode is read from its grid. The other list keeps
            ' its previous content.
            _selectedCycles = GetSelectedCycles()
        Else
            _selectedCycleTypes = GetSelectedCycleTypes()
        End If

        ' General Settings
        _id = dialog.IdText
        _window = CType(dialog.WindowText, Integer)
        _positionTime = CType(dialog.TimeText, Integer)
        ' BeforeAfterCb holds lower-cased enum names, as filled in InitDialog.
        _positionBeforeAfter = CType([Enum].Parse( _
                                        GetType(CustomRptBeforeAfterType), _
                                        dialog.BeforeAfterCb.Text), _
                                        CustomRptBeforeAfterType)
        ' If the text matches no known position, TextToPosition leaves both fields unchanged.
        TextToPosition(dialog.PositionCb.Text, _positionRelative, _positionRelativeToInjection)

        If dialog.RelativeRptChk.Checked Then
            _relRespFromRptEnabled = True
            _relRespFromRpt = dialog.RelativeRptCb.Text
        Else
            _relRespFromRptEnabled = False
            _relRespFromRpt = ""
        End If

        ' Fill the SelectedCycles object with all available cycles and select 
        ' correspoinding cycles if
        ' "Applied to all selected cycles" is selected. If "Apply to slected cycle purposes is 
        ' selected then there is no need to fill the selectedcycles object because we work with 
        ' cycle purposes. 
        Dim currentCycles As New DataSelection()
        ' An empty DataSelection is passed. In type mode, the loop below keeps only curves
        ' whose cycle type shares a bit with CycleTypes.
        Dim currentCurves As List(Of CurveItem) = dataReader.GetCurves(currentCycles)
        If Not _allCycleTypes Then
            ' Reset and fill the _selectedCycles object with all available cycles
            _selectedCycles = New ArrayList()
            ' One key is added per curve, so a cycle with several curves appears several
            ' times.
            For Each currentCurve As CurveItem In currentCurves
                If (CType(currentCurve.Cycle.CycleASP, Integer) And CycleTypes) > 0 Then
                    _selectedCycles.Add(GetFileAndCycleNumber(currentCurve.Cycle))
                End If
            Next
        End If
    End Sub

#End Region

#Region "Check If Report Points Are On Curves"

    ' This function checks if at least one report point can be set. It will be used by the 
    ' containing DMC list item object to check wether to display a warning message or not 
    ' when opening the dialog.
    Friend Function AtLeastOneRptIsOnCurve(ByVal dataReader As DataReader) As Boolean

        ' In type mode the curves are fetched by type. In cycle mode the selection stays empty
        ' and each curve is filtered by _selectedCycles. Returns False when no curve comes
        ' back or no position fits.
        Dim errormessage As String = ""
        Dim testcycles_Time As Double
        Dim currentCycles As New DataSelection()
        Dim st As CycleASP
        ' Get the available cycles
        If Not _allCycleTypes Then
            For Each st In [Enum].GetValues(GetType(CycleASP))
                If (CType(st, Integer) And CycleTypes) > 0 Then
                    currentCycles.AddCycleASP(st)
                End If
            Next
        End If
        Dim currentCurves As List(Of CurveItem) = dataReader.GetCurves(currentCycles)
        If currentCurves.Count = 0 Then
            Return False
        Else
            For Each currentcurve As CurveItem In currentCurves
                If Not _allCycleTypes Then
                    If VerifyPosition(currentcurve, errormessage, testcycles_Time) Then
                        Return True
                    End If
                Else
                    If _selectedCycles.Contains(GetFileAndCycleNumber(currentcurve.Cycle)) Then
                        If VerifyPosition(currentcurve, errormessage, testcycles_Time) Then
                            Return True
                        End If
                    End If
                End If
            Next
            Return False
        End If

    End Function

#End Region

#Region "Add, Remove and Move Report Points"

    ' Updates or creates curve for a specified data reader based on settings in a dialog
    Friend Sub UpdateCustomRpt( _
            ByVal dataReader As DataReader, _
            ByVal dataModifier As CustomRptDataModifier, _
            ByRef errorMessage As String)

        ' One pass runs over the union of the old and new target cycles. The old point
        ' (_originalId) is removed from every old target, then the new point is added to every
        ' new target where VerifyPosition succeeds. Removal must come first: with an unchanged
        ' Id, adding first would let the removal delete the new point.
        errorMessage = ""

        ' Create object to be used for checking the existence of the Id  
        Dim currentCycles As New DataSelection()
        Dim testcycles_Time As Double

        ' The type masks of both the new and the old setting are added, so curves that lose
        ' the point and curves that gain it are both fetched.
        Dim astp As CycleASP
        ' New marker set to apply to selected cycle types or old marker 
        ' set to apply to selected cycle types: 
        ' Fill the object selected cycles with all available cycles

        For Each astp In [Enum].GetValues(GetType(CycleASP))
            ' select from these astps to avoid duplicate cycles
            If Not _allCycleTypes And (CType(astp, Integer) And CycleTypes) > 0 Then
                currentCycles.AddCycleASP(astp)
            End If
            ' select from the old cycletypes 
            If Not _originalAllCycleTypes And (CType(astp, Integer) And _originalCycleASPs) > 0 Then
                currentCycles.AddCycleASP(astp)
            End If
        Next

        ' New marker  apply to all cycles: 
        ' If the old marker was set to applied to selected cycles then we 
        ' need this loop to select these cycles.
        Dim cyclesPid As String
        ' Old setting on cycles, new setting on types: the types of the old cycles are added.
        ' That fetches whole types, and the per-curve tests below narrow it to the old cycles.
        If _originalAllCycleTypes And Not _allCycleTypes Then
            For Each cyclesPid In _originalSelectedCycles
                currentCycles.AddCycleASP( _
                        dataReader.GetCycle( _
                        GetFileNumber(cyclesPid), _
                            GetCycleNumber(cyclesPid)).CycleASP)
            Next
        End If


        ' New marker set to apply to selected cycles: 
        ' Old marker set to apply to selected cycle types: 
        ' we do the selection of cycles to avoid double cycle selection 
        ' with new and old cycles type to be excluded.
        If Not _originalAllCycleTypes And _allCycleTypes Then
            ' New setting on cycles, old setting on types: the types of the new cycles are
            ' added in the same way. When both old and new use cycles, none of these loops
            ' adds anything.
            For Each cyclesPid In _selectedCycles
                currentCycles.AddCycleASP( _
                        dataReader.GetCycle( _
                        GetFileNumber(cyclesPid), _
                            GetCycleNumber(cyclesPid)).CycleASP)
            Next
        End If

        Dim curves As List(Of CurveItem) = dataReader.GetCurves(currentCycles)

        ' An empty result is reported once, and nothing is removed or added.
        If curves.Count = 0 Then
            errorMessage &= "No cycles of the specified type were found and no report points could be created." & _
                            ControlChars.CrLf
        Else

            Dim errMessagePhrase As String

            For Each curve As CurveItem In curves

                errMessagePhrase = ""

                ' Remove old settings if there are any

                ' The old settings are set on selected cycles
                If _originalAllCycleTypes Then
                    ' Remove if cycle is in the selected cycles 
                    If _originalSelectedCycles.Contains(GetFileAndCycleNumber(curve.Cycle)) Then
                        ' Removal uses the pre-edit Id and scope captured in
                        ' RestoreSettingsInDialog.
                        dataModifier.RemoveReportPoint(curve, _originalId)
                    End If

                Else

                    ' The old settings are set on selected cycle types
                    ' Remove if the cycle is of a selected cycletype
                    If (CType(curve.Cycle.CycleASP, Integer) And _originalCycleASPs) > 0 Then
                        dataModifier.RemoveReportPoint(curve, _originalId)
                    End If
                End If


                ' Add new settings if report point can be added
                ' New marker set to apply to selected cycles: 
                ' add rp if the cycle with the corresponding fileandcycle number is in the 
                ' _selected cycles object
                ' New marker set to apply to selected cycle types: 
                ' add rp for all cycles of selected cycle types apply to all cycle types
                If ((Not _allCycleTypes And (CType(curve.Cycle.CycleASP, Integer) And CycleTypes) > 0) _
                    Or (_allCycleTypes _
                    And _selectedCycles.Contains(GetFileAndCycleNumber(curve.Cycle)))) _
                    AndAlso VerifyPosition(curve, errMessagePhrase, testcycles_Time) Then

                    If Me._relRespFromRptEnabled Then
                        dataModifier.AddReportPoint(curve, _id, _window, testcycles_Time, _relRespFromRpt)
                    Else
                        dataModifier.AddReportPoint(curve, _id, _window, testcycles_Time)
                    End If

                End If

                ' Add error massage to list of error messages. Error is set in VerifyPositionMethod method
                If errMessagePhrase <> "" Then
                    ' Messages from all curves are collected. A failure on one curve does not
                    ' stop the others.
                    errorMessage &= errMessagePhrase + ControlChars.CrLf
                End If

            Next
        End If
    End Sub

    ' Removes a customRpt from all existing cycles on a datareader
    Friend Sub RemoveCustomRpt( _
                ByVal dataReader As DataReader, _
                ByVal dataModifier As CustomRptDataModifier)

        ' Fill objects to be used to find the reportpoints with the Id to remove
        Dim currentCycles As New DataSelection()
        ' Uses the current fields, not the _original ones, so it removes the points the stored
        ' setting covers.
        If Not _allCycleTypes Then
            ' approved the setting for selected cycle types
            ' fill the cycle selection object with all cycles of selected cycle types
            Dim cpa As CycleASP
            For Each cpa In [Enum].GetValues(GetType(CycleASP))
                If (CType(cpa, Integer) And CycleTypes) > 0 Then
                    currentCycles.AddCycleASP(cpa)
                End If
            Next
        Else
            ' approved the setting for selected cycles
            ' fill the cycle selection object with all cycles of selected cycles
            Dim cyclesPid As String
            For Each cyclesPid In _selectedCycles
                currentCycles.AddCycle( _
                                GetFileNumber(cyclesPid), _
                                GetCycleNumber(cyclesPid))
            Next
        End If

        For Each curve As CurveItem In dataReader.GetCurves(currentCycles)
            ' Removes only where a point with this Id exists on the curve.
            Dim rp As ReportPointItem = curve.ReportPoints(_id)
            If Not rp Is Nothing Then
                dataModifier.RemoveReportPoint(curve, _id)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Computes the report point time for a curve and checks that the whole averaging window
    ''' lies within the curve. On failure it sets errorMessage and returns False; time is only
    ''' meaningful when True is returned.
    ''' </summary>
    Private Function VerifyPosition(ByVal curve As CurveItem, _
                                    ByRef errorMessage As String, _
                                    ByRef time As Double) As Boolean

        ' Clears the error message
        errorMessage = ""

        ' Pick up start and end time for curve
        Dim startTime, endTime As Double
        ' Point 0 gives the start time of the curve and point -1 the end time.
        curve.GetPoint(0, startTime, Nothing)
        curve.GetPoint(-1, endTime, Nothing)

        ' Figure out delta from the start, or end time, that the mark
        ' should be positioned
        Dim deltaTime As Double
        Select Case _positionBeforeAfter

            Case CustomRptBeforeAfterType.before
                ' Before means earlier. For example, 10 before a start time of 100 gives 90,
                ' which lies outside the curve and is refused below.
                deltaTime = -1 * _positionTime

            Case CustomRptBeforeAfterType.after
                deltaTime = _positionTime

            Case Else

                deltaTime = Double.MinValue

        End Select

        Dim injection As InjectionItem

        Select Case _positionRelative
            Case CustomRptRelativePositionType.CycleStart
                time = startTime + deltaTime

            Case CustomRptRelativePositionType.CycleEnd
                time = endTime + deltaTime

            Case Else

                ' Check that we can find injection, for all case except cycle start or end
                injection = curve.Cycle.Injections(_positionRelativeToInjection)

                If injection Is Nothing Then

                    errorMessage = _EM_INJECTION_NOT_FOUND.Replace( _
                                            _EM_VAR_1, _
                                            curve.Cycle.Name). _
                                            Replace(_EM_VAR_2, curve.Name). _
                                            Replace(_EM_VAR_3, _positionRelativeToInjection)
                    Return False
                End If

                Select Case _positionRelative
                    Case CustomRptRelativePositionType.InjectionStart
                        time = injection.StartTime + deltaTime

                    Case CustomRptRelativePositionType.InjectionStop
                        ' A stop time or dissociation end that is not valid is reported with
                        ' the same not-found message.
                        If injection.IsStopTimeValid Then
                            time = injection.StopTime + deltaTime
                        Else
                            errorMessage = _EM_INJECTION_NOT_FOUND.Replace( _
                                                    _EM_VAR_1, _
                                                    curve.Cycle.Name). _
                                                    Replace(_EM_VAR_2, curve.Name). _
                                                    Replace(_EM_VAR_3, _positionRelativeToInjection)
                            Return False
                        End If

                    Case CustomRptRelativePositionType.InjectionDissociationEnd
                        If injection.IsDissociationEndTimeValid Then
                            time = injection.DissociationEndTime + deltaTime
                        Else
                            errorMessage = _EM_INJECTION_NOT_FOUND.Replace( _
                                                    _EM_VAR_1, _
                                                    curve.Cycle.Name). _
                                                    Replace(_EM_VAR_2, curve.Name). _
                                                    Replace(_EM_VAR_3, _positionRelativeToInjection)
                            Return False
                        End If
                End Select

        End Select

        ' The window must fit inside startTime to endTime: Int(window/2) before the time and
        ' Int((window+1)/2) after, which add up to window. Example: window 5 at time 30 spans
        ' 28 to 33, so it needs startTime <= 28 and endTime >= 33. Window 10 at time 30 spans
        ' 25 to 35.
        If time - Int(_window / 2) < startTime OrElse time + Int((_window + 1) / 2) > endTime Then
            errorMessage = _EM_TIME_NOT_VALID.Replace(_EM_VAR_1, curve.Cycle.Name).Replace(_EM_VAR_2, curve.Name)
            Return False
        Else

            Return True
        End If

    End Function

#End Region

#Region "Convert Between Formats"

    ' Extract settings from text
    Private Sub TextToPosition( _
            ByVal positionText As String, _
            ByRef position As CustomRptRelativePositionType, _
            ByRef injectionName As String)

        ' Inverse of PositionToText. Cycle start and cycle end are matched exactly, and
        ' injection positions by suffix. The injection name is the text before the suffix,
        ' e.g. "Sample1 injection stop" gives InjectionStop and "Sample1". Text that matches
        ' nothing leaves both ByRef values unchanged.
        Select Case positionText

            Case _CYCLE_START
                position = CustomRptRelativePositionType.CycleStart
                injectionName = ""
                Exit Sub

            Case _CYCLE_END
                position = CustomRptRelativePositionType.CycleEnd
                injectionName = ""
                Exit Sub

        End Select

        If positionText.EndsWith(_INJECTION_START) Then
            position = CustomRptRelativePositionType.InjectionStart
            injectionName = positionText.Substring(0, positionText.Length - _INJECTION_START.Length)
            Exit Sub
        End If

        If positionText.EndsWith(_INJECTION_STOP) Then
            position = CustomRptRelativePositionType.InjectionStop
            injectionName = positionText.Substring(0, positionText.Length - _INJECTION_STOP.Length)
            Exit Sub
        End If

        If positionText.EndsWith(_INJECTION_DISS_END) Then
            position = CustomRptRelativePositionType.InjectionDissociationEnd
            injectionName = positionText.Substring(0, positionText.Length - _INJECTION_DISS_END.Length)
            Exit Sub
        End If

    End Sub

    ' Convert position information in class to text
    Private Function PositionToText() As String

        ' Must produce exactly the combo entries built in InitDialog, or SelectedItem in
        ' RestoreSettingsInDialog finds no match.
        Select Case _positionRelative

            Case CustomRptRelativePositionType.CycleStart
                Return _CYCLE_START

            Case CustomRptRelativePositionType.CycleEnd
                Return _CYCLE_END

            Case CustomRptRelativePositionType.InjectionStart
                Return _positionRelativeToInjection + _INJECTION_START

            Case CustomRptRelativePositionType.InjectionStop
                Return _positionRelativeToInjection + _INJECTION_STOP

            Case CustomRptRelativePositionType.InjectionDissociationEnd
                Return _positionRelativeToInjection + _INJECTION_DISS_END

            Case Else
                Return ""

        End Select
    End Function

    ' Translates an integer into an array of enum strings
    Private Function IntegerToCycleTypeStrings(ByVal cycleTypes As Integer) As ArrayList

        ' Each CycleASP flag set in the mask adds its display string, always in this fixed
        ' order. Each If converts the And result to Boolean, so any non-zero result counts as
        ' True.
        Dim outArray As New ArrayList()
        If cycleTypes And CycleASP.ConditioningCycle Then
            outArray.Add(_CYCLE_TYPE_CONDITIONING)
        End If

        If cycleTypes And CycleASP.StartupCycle Then
            outArray.Add(_CYCLE_TYPE_STARTUP)
        End If

        If cycleTypes And CycleASP.SolventCorrectionCycle Then
            outArray.Add(_CYCLE_TYPE_SOLVENTCORRECTION)
        End If

        If cycleTypes And CycleASP.CalibrationCycle Then
            outArray.Add(_CYCLE_TYPE_CALIBRATION)
        End If

        If cycleTypes And CycleASP.SampleCycle Then
            outArray.Add(_CYCLE_TYPE_SAMPLE)
        End If

        If cycleTypes And CycleASP.ControlSampleCycle Then
            outArray.Add(_CYCLE_TYPE_CONTROLSAMPLE)
        End If

        If cycleTypes And CycleASP.UndefinedCycle Then
            outArray.Add(_CYCLE_TYPE_UNDEFINED)
        End If

        Return outArray
    End Function

    ' Translates an array of enum strings to an integer 
    Private Function CycleTypeStringsToInteger(ByVal cycleTypesList As ArrayList) As Integer

        ' ORs together the flags of the recognised display strings. Unrecognised strings and
        ' an empty list add nothing, so the result can be 0.
        Dim res As Integer = 0
        Dim cycleType As String

        For Each cycleType In cycleTypesList

            Select Case cycleType

                Case _CYCLE_TYPE_CONDITIONING
                    res = res Or CycleASP.ConditioningCycle

                Case _CYCLE_TYPE_STARTUP
                    res = res Or CycleASP.StartupCycle

                Case _CYCLE_TYPE_SOLVENTCORRECTION
                    res = res Or CycleASP.SolventCorrectionCycle

                Case _CYCLE_TYPE_CALIBRATION
                    res = res Or CycleASP.CalibrationCycle

                Case _CYCLE_TYPE_SAMPLE
                    res = res Or CycleASP.SampleCycle

                Case _CYCLE_TYPE_CONTROLSAMPLE
                    res = res Or CycleASP.ControlSampleCycle

                Case _CYCLE_TYPE_UNDEFINED
                    res = res Or CycleASP.UndefinedCycle
            End Select
        Next

        Return res
    End Function

#End Region

#Region "Convert Settings to Display Texts"

    ' Get a textstring containing the selected cycle types
    Friend ReadOnly Property CycleTypesString() As String
        Get
            ' Empty in cycle mode. In type mode there is one line per type, each followed by
            ' CrLf.
            Dim txtSelectedCycleTypes As String = ""
            If Not _allCycleTypes Then
                Dim cycleType As String
                For Each cycleType In IntegerToCycleTypeStrings(CycleTypes)
                    txtSelectedCycleTypes += cycleType + ControlChars.CrLf
                Next
            End If
            Return txtSelectedCycleTypes
        End Get
    End Property

    ' Get a textstring containing the selected cycles
    Friend ReadOnly Property SelectedCyclesString() As String
        Get
            ' Empty in type mode. Example: keys "1-1", "1-2", "1-3", "1-5" give "1-3, 5". With
            ' more than one file, each file gets its own line, such as "File 1: 1-3, 5".
            Dim txtSelectedCycles As String = ""

            If _allCycleTypes Then

                ' Create a list with all unique file numbers
                Dim fileNumber As Integer
                Dim listOfFiles As New ArrayList()

                Dim cyclesPid As String
                For Each cyclesPid In _selectedCycles
                    fileNumber = GetFileNumber(cyclesPid)
                    If Not listOfFiles.Contains(fileNumber) Then
                        listOfFiles.Add(fileNumber)
                    End If
                Next

                If listOfFiles.Count > 1 Then
                    For Each fileNumber In listOfFiles
                        If txtSelectedCycles = "" Then
                            txtSelectedCycles += _
                                "File " + fileNumber.ToString() + ": " + GetCyclesToDisplay(fileNumber)
                        Else
                            txtSelectedCycles += ControlChars.CrLf
                            txtSelectedCycles += _
                                "File " + fileNumber.ToString() + ": " + GetCyclesToDisplay(fileNumber)
                        End If
                    Next
                Else
                    ' With exactly one file, the "File n:" prefix is left out. This needs at
                    ' least one selected cycle, which VerifyDialog enforces in cycle mode.
                    txtSelectedCycles = GetCyclesToDisplay(listOfFiles(0))
                End If
            End If

            Return txtSelectedCycles

        End Get
    End Property

    ' Create a string from all selected cycles in a specified file
    Private Function GetCyclesToDisplay(ByVal fileNumber As Integer) As String

        Dim txtCyclesInFile As String = ""
        Dim numSelectedCycles As Integer = 0
        Dim firstCycleIdx As Integer = 0
        Dim cyclesInFile As New ArrayList()

        ' Make a list of all the cycles of the selected file
        Dim cyclesPid As String
        For Each cyclesPid In _selectedCycles
            If GetFileNumber(cyclesPid) = fileNumber Then
                cyclesInFile.Add(GetCycleNumber(cyclesPid))
            End If
        Next

        numSelectedCycles = cyclesInFile.Count

        Dim i As Integer
        ' Consecutive numbers are joined into ranges, and a gap larger than one closes the
        ' current range. This relies on the cycles of a file being in ascending order.
        For i = 0 To numSelectedCycles - 2

            If CType(cyclesInFile(i), Integer) < CType(cyclesInFile(i + 1), Integer) - 1 Then

                txtCyclesInFile += SetCycleList(cyclesInFile, firstCycleIdx, i) & ", "

                firstCycleIdx = i + 1

            End If
        Next

        ' Closes the last range. This needs at least one cycle in this file.
        txtCyclesInFile += SetCycleList(cyclesInFile, firstCycleIdx, numSelectedCycles - 1)
        Return txtCyclesInFile
    End Function

    ' Set a string from a list of continuous cycles
    Private Function SetCycleList( _
        ByVal cycleCol As ArrayList, _
        ByVal firstIndex As Integer, _
        ByVal lastIndex As Integer) As String

        Dim firstCycle As Integer = 0
        Dim lastCycle As Integer = 0

        Dim txtCycles As String = ""

        ' Gives "7" for a single cycle and "7-9" for a range.
        firstCycle = CType(cycleCol(firstIndex), Integer)

        lastCycle = CType(cycleCol(lastIndex), Integer)

        If firstCycle = lastCycle Then
            txtCycles += firstCycle.ToString()
        Else
            txtCycles += firstCycle.ToString() + "-" + lastCycle.ToString()
        End If

        Return txtCycles
    End Function

    Friend ReadOnly Property PositionToFullText() As String
        Get
            Dim fullText As String = ""

            ' Produces text such as "10 seconds after cycle start".
            fullText += CType(_positionTime, String) + " seconds " + _
                        _positionBeforeAfter.ToString() + " "

            Select Case _positionRelative

                Case CustomRptRelativePositionType.CycleStart
                    Return fullText + _CYCLE_START.ToLower()

                Case CustomRptRelativePositionType.CycleEnd
                    Return fullText + _CYCLE_END.ToLower()

                Case CustomRptRelativePositionType.InjectionStart
                    Return fullText + "start of injection """ + _
                           _positionRelativeToInjection + " injection"""

                Case CustomRptRelativePositionType.InjectionStop
                    Return fullText + "stop of injection """ + _
                           _positionRelativeToInjection + " injection"""

                Case CustomRptRelativePositionType.InjectionDissociationEnd
                    Return fullText + "end of dissociation of injection """ + _
                           _positionRelativeToInjection + " injection"""

                Case Else
                    Return ""

            End Select
        End Get
    End Property

#End Region

#Region "Save and Open with XmlSection"

    ''' <summary>
    ''' Reads a section written by Save. Only the list for the saved mode is loaded; the other
    ''' list keeps its current content.
    ''' </summary>
    Friend Sub Open(ByVal section As XmlSection)
        ' Open general settings
        _id = section.GetString(_NODE_ID)
        _window = section.GetInteger(_NODE_WINDOW)

        Dim posSection As XmlSection = section.GetSection(_SECTION_POSITION)
        _positionTime = posSection.GetInteger(_NODE_TIME)
        ' Enum.Parse here is case-sensitive and throws on unknown text. The value matches
        ' because Save writes the enum's ToString().
        _positionBeforeAfter = [Enum].Parse( _
                                        GetType( _
                                        CustomRptBeforeAfterType), _
                                        posSection.GetString(_NODE_BEFORE_AFTER))
        _positionRelative = [Enum].Parse( _
                                        GetType( _
                                        CustomRptRelativePositionType), _
                                        posSection.GetString(_NODE_RELATIVE))
        _positionRelativeToInjection = posSection.GetString(_NODE_INJECTION)
        _relRespFromRpt = section.GetString(_NODE_RELATIVE_RESPONSE_RPT)

        ' Save writes RelativeResponseRpt only when it is enabled, so a missing node, read as
        ' Nothing, means disabled.
        If _relRespFromRpt Is Nothing Then
            _relRespFromRptEnabled = False
            _relRespFromRpt = ""
        Else
            _relRespFromRptEnabled = True
        End If

        _allCycleTypes = section.GetBoolean(_NODE_ALL_CYCLE_TYPES)

        If _allCycleTypes Then
            ' open all selected cycles
            _selectedCycles = New ArrayList()

            Dim cycleSection As XmlSection = section.GetSection(_NODE_CYCLES)

            Dim idx As Integer = 0
            ' Reads File0/Cycle0, File1/Cycle1 and so on, until the first missing File index.
            While cycleSection.ContainsSetting(_NODE_FILE + CType(idx, String))
                Dim cyclePid As String

                Dim fileNumber, cycleNumber As Integer
                fileNumber = cycleSection.GetInteger(_NODE_FILE + CType(idx, String))
                cycleNumber = cycleSection.GetInteger(_NODE_CYCLE + CType(idx, String))
                cyclePid = fileNumber.ToString + "-" + cycleNumber.ToString

                _selectedCycles.Add(cyclePid)

                idx += 1

            End While

        Else

            ' Open  selected cycle types
            _selectedCycleTypes = New ArrayList()

            Dim cycleTypeSection As XmlSection = section.GetSection(_NODE_CYCLE_TYPES)

            Dim idx As Integer = 0
            While cycleTypeSection.ContainsSetting(_NODE_CYCLE_TYPE + CType(idx, String))
                Dim cycleTypeString As String = _
                                cycleTypeSection.GetString(_NODE_CYCLE_TYPE + CType(idx, String))
                _selectedCycleTypes.Add(cycleTypeString)
                idx += 1
            End While
        End If

    End Sub

    Friend Function Save() As XmlSection

        ' Id, the position values, the relative report point and the cycle types are written
        ' as attributes. Window, Time, AllCycleTypes and the cycle numbers use the default
        ' node type of AddChildNode.
        Dim section As New XmlSection("<" + _SECTION_CUSTOM_RPT_SETTING + "></" + _SECTION_CUSTOM_RPT_SETTING + ">")

        section.AddChildNode(_NODE_ID, _id, XmlSectionValueNodeType.Attribute)
        section.AddChildNode(_NODE_WINDOW, _window)

        Dim posSection As New XmlSection("<" + _SECTION_POSITION + "></" + _SECTION_POSITION + ">")
        posSection.AddChildNode(_NODE_TIME, _positionTime)
        posSection.AddChildNode(_NODE_BEFORE_AFTER, _positionBeforeAfter.ToString(), XmlSectionValueNodeType.Attribute)
        posSection.AddChildNode(_NODE_RELATIVE, _positionRelative.ToString(), XmlSectionValueNodeType.Attribute)
        posSection.AddChildNode(_NODE_INJECTION, _positionRelativeToInjection, XmlSectionValueNodeType.Attribute)

        section.AddChildSection(posSection)

        If _relRespFromRptEnabled Then
            section.AddChildNode(_NODE_RELATIVE_RESPONSE_RPT, _relRespFromRpt, XmlSectionValueNodeType.Attribute)
        End If

        section.AddChildNode(_NODE_ALL_CYCLE_TYPES, _allCycleTypes)

        Dim cyclesPid As String
        ' Only the list for the current mode is written. Open reads the same list back, chosen
        ' by AllCycleTypes.
        If _allCycleTypes Then
            posSection = New XmlSection("<" + _NODE_CYCLES + "></" + _NODE_CYCLES + ">")

            Dim idx As Integer = 0
            For Each cyclesPid In _selectedCycles
                posSection.AddChildNode(_NODE_FILE + CType(idx, String), GetFileNumber(cyclesPid))
                posSection.AddChildNode(_NODE_CYCLE + CType(idx, String), GetCycleNumber(cyclesPid))
                idx += 1
            Next

            section.AddChildSection(posSection)
        Else
            posSection = New XmlSection("<" + _NODE_CYCLE_TYPES + "></" + _NODE_CYCLE_TYPES + ">")

            Dim idx As Integer = 0
            Dim cycletype As String
            For Each cycletype In _selectedCycleTypes
                posSection.AddChildNode(_NODE_CYCLE_TYPE + CType(idx, String), cycletype, XmlSectionValueNodeType.Attribute)
                idx += 1
            Next

            section.AddChildSection(posSection)
        End If
        Return section

    End Function

#Region "Convert Properties"
    Friend ReadOnly Property Id() As String
        Get
            Return _id
        End Get
    End Property

    ''' <summary>
    ''' Bit mask of the selected types, recomputed from the strings on every read. It is 0 when
    ''' no string is recognised.
    ''' </summary>
    Friend ReadOnly Property CycleTypes() As Integer
        Get
            Return CycleTypeStringsToInteger(_selectedCycleTypes)
        End Get
    End Property
#End Region

#End Region
End Class
