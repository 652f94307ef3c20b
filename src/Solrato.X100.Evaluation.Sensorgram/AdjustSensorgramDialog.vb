' Runs a modal Windows Forms dialog where the user chooses how sensorgram curves are zero-adjusted
' on the X axis, on the Y axis and against an optional second Y reference (normalization), and
' which curve is used for blank subtraction. DoModal puts the data reader and the settings object
' into fields, fills the combo boxes with report point and injection names for the selected cycle
' types, sets the controls from the current settings, and then shows the form. While the form is
' open, click handlers keep the radio buttons, combo boxes and check boxes consistent, and the OK
' handler closes the form only after Verify accepts the choices. On OK, SaveAdjustmentData and
' ParseBlankSubtractedSelection turn the control texts back into adjustment types, names and
' injection events, and write them into the same settings object. Each injection entry is shown as
' a name plus a suffix and is split back at that suffix, so the display and the parsing depend on
' the same constants.
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Data.EvaluationDataManagement
Imports System.Collections.Specialized

Imports Solrato.ExceptionManagement
Imports Solrato.Data.Management
Imports Solrato.X100.Evaluation.[Shared]

''' <summary>
''' The controls form three groups, X, Y and Y2, each with a report point radio button and combo box
''' and an injection radio button and combo box; X and Y also have an off button, while the
''' normalize check box switches Y2 on and off.
''' </summary>
Friend Class AdjustSensorgramDialog

#Region " PRIVATE MEMBER VARIABLES "

   ''' <summary>
   ''' Settings object received by DoModal; it is read to set up the controls and changed in place
   ''' on OK.
   ''' </summary>
   Private _sensorgramSettings As SensorgramSettings
   ''' <summary>
   ''' Source of report point names and injections for the combo box lists.
   ''' </summary>
   Private _dataReader As DataReader
   Private _displayedSelection As DataSelection
   ''' <summary>
   ''' Replaced in FillComboBoxes; it can hold duplicates, which are dropped only when the combo
   ''' boxes are filled.
   ''' </summary>
   Private _reportPointNames As New List(Of String)
   ''' <summary>
   ''' Replaced in FillComboBoxes with injection names that already carry one of the suffixes below.
   ''' </summary>
   Private _injectionNames As New List(Of String)

   Private Const INDEX_NONE As Integer = 0
   Private Const INDEX_REPORTPOINT As Integer = 1
   Private Const INDEX_INJECTION As Integer = 2

   ''' <summary>
   ''' Suffixes appended to injection names for display and removed again by
   ''' GetInjectionNameAndType, which tests them in the order start, stop, dissociation end.
   ''' </summary>
   Private Const INJECTIONSUFFIX_START As String = " start"
   Private Const INJECTIONSUFFIX_END As String = " stop"
   Private Const INJECTIONSUFFIX_DISSOCIATIONEND As String = ", dissociation end"

   ''' <summary>
   ''' Labels used to build the blank curve entries and to parse them again; parsing splits at the
   ''' first occurrence of each label.
   ''' </summary>
   Private Const _CYCLE_NAME As String = "Cycle:"
   Private Const _CURVE_NAME As String = "   Curve:"

#End Region

#Region " CONSTRUCTORS "

   Public Sub New()
         MyBase.New()

         'This call is required by the Windows Form Designer.
         InitializeComponent()

         'Add any initialization after the InitializeComponent() call
   End Sub

#End Region

#Region " LOCAL METHODS "

   ''' <summary>
   ''' Fills the lists first so that the texts set afterwards by SetStateForAdjustmentControls can
   ''' match entries already present, then restores the X, Y and Y2 states and the blank curve
   ''' choice.
   ''' </summary>
   Private Sub InitializeDialog(ByVal cycleSelection As ArrayList, ByVal curveSelection As ArrayList)
         Dim selectedCycles As New DataSelection
         Dim selectedCurves As New DataSelection
         Dim cycle As CycleItem

         FillComboBoxes(curveSelection, cycleSelection)

         SetStateForAdjustmentControls(_sensorgramSettings.XAdjustmentType, _xAdjustOffRadioButton, _xAdjustReportPointRadioButton, _xAdjustInjectionEventRadioButton, _xAdjustReportPointComboBox, _xAdjustInjectionEventComboBox, _sensorgramSettings.XInjectionEvent, _sensorgramSettings.XInjectionName, _sensorgramSettings.XReportPointName)
         SetStateForAdjustmentControls(_sensorgramSettings.YAdjustmentType, _yAdjustOffRadioButton, _yAdjustReportPointRadioButton, _yAdjustInjectionEventRadioButton, _yAdjustReportPointComboBox, _yAdjustInjectionEventComboBox, _sensorgramSettings.YInjectionEvent, _sensorgramSettings.YInjectionName, _sensorgramSettings.YReportPointName)
         ' Y2 has no off button, so Nothing is passed; the normalize check box takes that role,
         ' and its checked and enabled state is set inside the call.
         SetStateForAdjustmentControls(_sensorgramSettings.Y2AdjustmentType, Nothing, _y2AdjustReportPointRadioButton, _y2AdjustInjectionEventRadioButton, _y2AdjustReportPointComboBox, _y2AdjustInjectionEventComboBox, _sensorgramSettings.Y2InjectionEvent, _sensorgramSettings.Y2InjectionName, _sensorgramSettings.Y2ReportPointName, _enableNormalizeCheckBox)

         'Curve for blank Subtraction.
         If _blankCurveComboBox.Items.Count < 1 Then
             _blankCurveComboBox.Items.Clear()
             ' Adds one entry per curve of every cycle in the settings; for a cycle text C and a
             ' curve name N the entry reads "Cycle:C   Curve:N", the form that
             ' ParseBlankSubtractedSelection splits apart.
             For Each cycle In _sensorgramSettings.Cycles
                 For Each curve As CurveItem In cycle.Curves
                     _blankCurveComboBox.Items.Add(_CYCLE_NAME & _sensorgramSettings.GetFileAndCycleNumber(cycle) & _CURVE_NAME & curve.Name)
                 Next
             Next
         End If
         ' Both saved names must be non-empty; in VB a Nothing string compares equal to "", so a
         ' missing name counts as unset and the check box is left alone.
         If _sensorgramSettings.BlankSubCurveName <> "" And _sensorgramSettings.BlankSubCycleName <> "" Then
             _blankCurveComboBox.Text = _CYCLE_NAME & _sensorgramSettings.BlankSubCycleName & _CURVE_NAME & _sensorgramSettings.BlankSubCurveName
             _enableBlankCheckBox.Checked = True
         End If
         ' The blank curve list stays usable only when the check box ended up checked, for example
         ' because a saved selection was restored above.
         If _enableBlankCheckBox.Checked = False Then
             _blankCurveComboBox.Enabled = False
         End If

   End Sub

   ''' <summary>
   ''' Puts one axis group into a neutral state and then checks, enables and fills the controls that
   ''' match the stored adjustment type; passing the normalize check box marks the call as the Y2
   ''' group.
   ''' </summary>
   Private Sub SetStateForAdjustmentControls(ByVal adjustmentType As SensorgramAdjustmentType, ByVal adjustOffRadioButton As RadioButton, ByVal adjustReportPointRadioButton As RadioButton, _
           ByVal adjustInjectionEventRadioButton As RadioButton, ByVal adjustReportPointComboBox As ComboBox, ByVal adjustInjectionEventComboBox As ComboBox, ByVal injectionEvent As InjectionEventType, ByVal injectionName As String, ByVal reportPointName As String, Optional ByVal enableNormalizeCheckBox As CheckBox = Nothing)
         'set default states
         If Not enableNormalizeCheckBox Is Nothing Then
             ' For Y2 the radio buttons start disabled, and only the report point case below
             ' enables them again.
             enableNormalizeCheckBox.Checked = False
             adjustReportPointRadioButton.Enabled = False
             adjustInjectionEventRadioButton.Enabled = False
         End If
         If Not adjustOffRadioButton Is Nothing Then
             adjustOffRadioButton.Checked = False
         End If
         adjustReportPointRadioButton.Checked = False
         adjustReportPointComboBox.Enabled = False
         adjustInjectionEventRadioButton.Checked = False
         adjustInjectionEventComboBox.Enabled = False

         Select Case adjustmentType
             Case SensorgramAdjustmentType.None
                 If Not adjustOffRadioButton Is Nothing Then
                     adjustOffRadioButton.Checked = True
                 End If
                 If Not enableNormalizeCheckBox Is Nothing Then
                     ' The normalize check box follows the stored primary Y type, not this group's
                     ' type, so normalization is offered only when Y is adjusted.
                     If _sensorgramSettings.YAdjustmentType = SensorgramAdjustmentType.None Then
                         enableNormalizeCheckBox.Enabled = False
                     Else
                         enableNormalizeCheckBox.Enabled = True
                     End If
                 End If
             Case SensorgramAdjustmentType.ZeroAtInjection
                 ' If a stored injection adjustment has no event or no name, the group keeps no
                 ' button checked and both combo boxes disabled.
                 If injectionEvent <> InjectionEventType.None And injectionName <> "" Then
                     adjustInjectionEventRadioButton.Checked = True
                     adjustInjectionEventComboBox.Enabled = True
                     If Not enableNormalizeCheckBox Is Nothing Then
                         enableNormalizeCheckBox.Checked = True
                     End If

                     ' Rebuilds the display text the same way GetFullInjectionNames does; for
                     ' example, name Inj1 with AtStop becomes "Inj1 stop".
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
                 ' An empty report point name leaves the radio button unchecked and the combo box
                 ' disabled.
                 If reportPointName <> "" Then
                     adjustReportPointRadioButton.Checked = True
                     adjustReportPointComboBox.Enabled = True
                     adjustReportPointComboBox.Text = reportPointName
                 End If
                 ' For Y2 the normalize check box is checked and both radio buttons are enabled
                 ' even when the report point name is empty.
                 If Not enableNormalizeCheckBox Is Nothing Then
                     enableNormalizeCheckBox.Checked = True
                     adjustReportPointRadioButton.Enabled = True
                     adjustInjectionEventRadioButton.Enabled = True
                 End If
         End Select
   End Sub

   ''' <summary>
   ''' Rebuilds the report point and injection lists for all three groups from the data reader,
   ''' using the cycle types selected in the settings; X, Y and Y2 always receive the same entries.
   ''' </summary>
   Private Sub FillComboBoxes(ByVal curveSelection As ArrayList, ByVal cycleSelection As ArrayList)

         Dim selectedCurves As New DataSelection
         Dim selectedCycles As New DataSelection
         ' These collections record names already added, so each name appears once in every combo
         ' box.
         Dim reportPoints As StringCollection = New StringCollection()
         Dim injections As StringCollection = New StringCollection()

         _xAdjustReportPointComboBox.Items.Clear()
         _yAdjustReportPointComboBox.Items.Clear()
         _y2AdjustReportPointComboBox.Items.Clear()

         _xAdjustInjectionEventComboBox.Items.Clear()
         _yAdjustInjectionEventComboBox.Items.Clear()
         _y2AdjustInjectionEventComboBox.Items.Clear()

         ' The lookup selection holds the cycle types from the settings, not the cycle or curve
         ' selection passed in.
         selectedCycles.AddCycleASP(_sensorgramSettings.SelectedCycleTypes)

         _reportPointNames = _dataReader.ReportPointNames(selectedCycles)
         ' Every entry here already carries a start, stop or dissociation end suffix.
         _injectionNames = GetFullInjectionNames(selectedCycles)


         For Each reportPoint As String In _reportPointNames
             If Not reportPoints.Contains(reportPoint) Then
                 _xAdjustReportPointComboBox.Items.Add(reportPoint)
                 _yAdjustReportPointComboBox.Items.Add(reportPoint)
                 _y2AdjustReportPointComboBox.Items.Add(reportPoint)
                 reportPoints.Add(reportPoint)
             End If
         Next
         ' Setting Sorted after the items are added sorts them alphabetically and keeps any later
         ' additions sorted, so the list does not follow data order.
         _xAdjustReportPointComboBox.Sorted = True
         _yAdjustReportPointComboBox.Sorted = True
         _y2AdjustReportPointComboBox.Sorted = True

         For Each injection As String In _injectionNames
             If Not injections.Contains(injection) Then
                 _xAdjustInjectionEventComboBox.Items.Add(injection)
                 _yAdjustInjectionEventComboBox.Items.Add(injection)
                 _y2AdjustInjectionEventComboBox.Items.Add(injection)
                 injections.Add(injection)
             End If
         Next
         _xAdjustInjectionEventComboBox.Sorted = True
         _yAdjustInjectionEventComboBox.Sorted = True
         _y2AdjustInjectionEventComboBox.Sorted = True

   End Sub

     ''' <summary>
     ''' Shows the form modally over parent and returns its DialogResult; on OK it writes the
     ''' choices into the settings object, which was stored in a field and changed in place, so the
     ''' caller sees the changes through its own reference.
     ''' </summary>
     Friend Function DoModal(ByVal parent As Form, ByVal dataReader As DataReader, ByVal cycleSelection As ArrayList, _
                           ByVal curveSelection As ArrayList, ByRef sensorgramSettings As SensorgramSettings) As DialogResult

         ' Starts empty so that a blank entry without the curve label stores empty cycle and curve
         ' names.
         Dim tmpCycleName As String = ""
         Dim tmpCurveName As String = ""
         Me._dataReader = dataReader
         Me._sensorgramSettings = sensorgramSettings
         ' Must come after both fields are assigned, because filling and restoring the controls
         ' reads the data reader and the settings.
         Me.InitializeDialog(cycleSelection, curveSelection)

         MyBase.Icon = parent.Icon
         MyBase.StartPosition = FormStartPosition.CenterScreen

         ' run dlg
         MyBase.ShowDialog(parent)

         ' On Cancel the adjustment fields are left as they were.
         If MyBase.DialogResult = DialogResult.OK Then
             ' Save values
             SaveAdjustmentData(Me._xAdjustReportPointRadioButton, Me._sensorgramSettings.XInjectionName, Me._sensorgramSettings.XInjectionEvent, Me._sensorgramSettings.XAdjustmentType, Me._sensorgramSettings.XReportPointName, _
                                Me._xAdjustInjectionEventRadioButton, Me._xAdjustReportPointComboBox, Me._xAdjustInjectionEventComboBox, Me._xAdjustOffRadioButton)
             ' SaveAdjustmentData receives settings properties ByRef; VB copies the values back
             ' into the properties when the call returns.
             SaveAdjustmentData(Me._yAdjustReportPointRadioButton, Me._sensorgramSettings.YInjectionName, Me._sensorgramSettings.YInjectionEvent, Me._sensorgramSettings.YAdjustmentType, Me._sensorgramSettings.YReportPointName, Me._yAdjustInjectionEventRadioButton, Me._yAdjustReportPointComboBox, Me._yAdjustInjectionEventComboBox, Me._yAdjustOffRadioButton)
             ' Y2 passes no off button but passes the normalize check box, so an unchecked
             ' normalize box stores None for Y2.
             SaveAdjustmentData(Me._y2AdjustReportPointRadioButton, Me._sensorgramSettings.Y2InjectionName, Me._sensorgramSettings.Y2InjectionEvent, Me._sensorgramSettings.Y2AdjustmentType, Me._sensorgramSettings.Y2ReportPointName, Me._y2AdjustInjectionEventRadioButton, Me._y2AdjustReportPointComboBox, Me._y2AdjustInjectionEventComboBox, Nothing, Me._enableNormalizeCheckBox)
             'Blank Subtraction
             If _enableBlankCheckBox.Checked Then
                 ' Splits the chosen entry back into the cycle text and the curve name that were
                 ' joined when the list was filled.
                 Me.ParseBlankSubtractedSelection(Me._blankCurveComboBox.Text, tmpCycleName, tmpCurveName)
                 _sensorgramSettings.BlankSubtractionEnabled = True
                 _sensorgramSettings.BlankSubCycleName = tmpCycleName
                 _sensorgramSettings.BlankSubCurveName = tmpCurveName
             Else
                 _sensorgramSettings.BlankSubtractionEnabled = False
             End If
         End If
         Return MyBase.DialogResult
     End Function

   ''' <summary>
   ''' Clears the name and event outputs, works out the adjustment type from the buttons, and then
   ''' fills only the name or event that belongs to that type.
   ''' </summary>
   Private Sub SaveAdjustmentData(ByVal reportPointButton As RadioButton, ByRef injectionName As String, ByRef injectionEvent As InjectionEventType, ByRef adjustmentType As SensorgramAdjustmentType, ByRef reportPointName As String, _
        ByVal injectionButton As RadioButton, ByVal reportPointComboBox As ComboBox, ByVal injectionComboBox As ComboBox, Optional ByVal offButton As RadioButton = Nothing, Optional ByVal enableNormalize As CheckBox = Nothing)
         injectionName = ""
         reportPointName = ""
         injectionEvent = InjectionEventType.None
         ' Or evaluates both sides, and each side checks its own optional control for Nothing with
         ' AndAlso before reading it.
         If (Not enableNormalize Is Nothing AndAlso enableNormalize.Checked = False) Or ((Not offButton Is Nothing) AndAlso offButton.Checked = True) Then
             adjustmentType = SensorgramAdjustmentType.None
         ElseIf reportPointButton.Checked = True Then
             ' If no branch matches because no button is checked, adjustmentType keeps its
             ' incoming value, and the Select below still reads the combo box that matches that
             ' value.
             adjustmentType = SensorgramAdjustmentType.ZeroAtReportPoint
         ElseIf injectionButton.Checked = True Then
             adjustmentType = SensorgramAdjustmentType.ZeroAtInjection
         End If

         Select Case adjustmentType
             Case SensorgramAdjustmentType.ZeroAtReportPoint
                 reportPointName = reportPointComboBox.Text
             Case SensorgramAdjustmentType.ZeroAtInjection
                 GetInjectionNameAndType(injectionComboBox.Text, injectionName, injectionEvent)
         End Select

     End Sub

   ''' <summary>
   ''' Removes the first matching suffix and sets the event; for example, "Inj1 stop" gives name
   ''' "Inj1" and event AtStop, while a text with no known suffix leaves both ByRef values as they
   ''' were.
   ''' </summary>
   Private Sub GetInjectionNameAndType(ByVal fullString As String, ByRef injectionName As String, ByRef InjectionEvent As InjectionEventType)
         If fullString.EndsWith(INJECTIONSUFFIX_START) Then
             injectionName = fullString.Substring(0, fullString.Length - INJECTIONSUFFIX_START.Length)
             InjectionEvent = InjectionEventType.AtStart
         ElseIf fullString.EndsWith(INJECTIONSUFFIX_END) Then
             injectionName = fullString.Substring(0, fullString.Length - INJECTIONSUFFIX_END.Length)
             InjectionEvent = InjectionEventType.AtStop
         ElseIf fullString.EndsWith(INJECTIONSUFFIX_DISSOCIATIONEND) Then
             injectionName = fullString.Substring(0, fullString.Length - INJECTIONSUFFIX_DISSOCIATIONEND.Length)
             InjectionEvent = InjectionEventType.AtDissociationEnd
         End If
   End Sub

   ''' <summary>
   ''' Builds a selection holding only the named curve and returns the suffixed injection names for
   ''' it as a StringCollection.
   ''' </summary>
   Public Function GetFullInjectionNames(ByVal curveName As String, ByVal cycleName As String) As System.Collections.Specialized.StringCollection 'derzeit nicht benötigt
         Dim injections As List(Of InjectionItem)
         Dim tmpInjection As InjectionItem
         Dim newSelection As New DataSelection
         Dim injectionNames As New StringCollection
         Dim injectionName As String

         newSelection.AddCurve(curveName)

         injections = _dataReader.GetInjections(newSelection)

         ' Each injection adds a start entry, adds a stop entry only when IsStopTimeValid is set,
         ' and adds a dissociation end entry only when IsDissociationEndTimeValid is set; Contains
         ' keeps the first copy when injections share a name.
         For Each tmpInjection In injections
             injectionName = tmpInjection.Name & INJECTIONSUFFIX_START
             If Not injectionNames.Contains(injectionName) Then
                 injectionNames.Add(injectionName)
             End If
             If tmpInjection.IsStopTimeValid Then
                 injectionName = tmpInjection.Name & INJECTIONSUFFIX_END
                 If injectionNames.Contains(injectionName) = False Then
                     injectionNames.Add(injectionName)
                 End If
             End If
             If tmpInjection.IsDissociationEndTimeValid Then
                 injectionName = tmpInjection.Name & INJECTIONSUFFIX_DISSOCIATIONEND
                 If injectionNames.Contains(injectionName) = False Then
                     injectionNames.Add(injectionName)
                 End If
             End If
         Next
         Return injectionNames
     End Function

   ''' <summary>
   ''' Same expansion as the overload above, but for a whole DataSelection and returned as a List;
   ''' FillComboBoxes uses this version.
   ''' </summary>
   Public Function GetFullInjectionNames(ByVal displayedSelection As DataSelection) As List(Of String)
         Dim injections As List(Of InjectionItem)
         Dim tmpInjection As InjectionItem
         Dim injectionNames As New List(Of String)
         Dim injectionName As String

         injections = _dataReader.GetInjections(displayedSelection)

         ' For example, injection Inj1 with a valid stop time and no valid dissociation end adds
         ' "Inj1 start" and "Inj1 stop".
         For Each tmpInjection In injections
             injectionName = tmpInjection.Name & INJECTIONSUFFIX_START
             If Not injectionNames.Contains(injectionName) Then
                 injectionNames.Add(injectionName)
             End If
             If tmpInjection.IsStopTimeValid Then
                 injectionName = tmpInjection.Name & INJECTIONSUFFIX_END
                 If injectionNames.Contains(injectionName) = False Then
                     injectionNames.Add(injectionName)
                 End If
             End If
             If tmpInjection.IsDissociationEndTimeValid Then
                 injectionName = tmpInjection.Name & INJECTIONSUFFIX_DISSOCIATIONEND
                 If injectionNames.Contains(injectionName) = False Then
                     injectionNames.Add(injectionName)
                 End If
             End If
         Next
         Return injectionNames
     End Function

   ''' <summary>
   ''' Convert an ArrayList filled with Strings Into a 
   ''' StringArrayList of Strings
   ''' </summary>
   Private Function ConvertArrayListToStringArrayList(ByVal array As ArrayList) As StringCollection
         ' For Each converts each element to String as it loops, so an element that cannot be
         ' converted throws.
         Dim stringArrayList As New StringCollection
         Dim selectionString As String

         For Each selectionString In array
             stringArrayList.Add(selectionString)
         Next

         Return stringArrayList
   End Function

   ''' <summary>
   ''' Reverses the entry format built in InitializeDialog; if the text lacks the curve label, both
   ''' ByRef outputs keep the values the caller passed in.
   ''' </summary>
   Private Sub ParseBlankSubtractedSelection(ByVal selection As String, ByRef cycleName As String, ByRef curveName As String)
         Dim cycleNameStartIndex As Integer
         Dim curveNameStartIndex As Integer
         If selection.IndexOf(_CURVE_NAME) >= 0 Then
             'string: " Cycle:" <cycleName>"   Curve:"<curveName>
             cycleNameStartIndex = selection.IndexOf(_CYCLE_NAME) + _CYCLE_NAME.Length
             curveNameStartIndex = selection.IndexOf(_CURVE_NAME) + _CURVE_NAME.Length
             ' Takes the text between the end of "Cycle:" and the start of "   Curve:"; for
             ' "Cycle:7   Curve:A" the cycle text starts at 6, the curve label at 7, so the cycle
             ' name is "7" and the curve name, starting at 16, is "A".
             cycleName = selection.Substring(cycleNameStartIndex, (selection.IndexOf(_CURVE_NAME) - cycleNameStartIndex))
             curveName = selection.Substring(curveNameStartIndex)
         End If
   End Sub

   ''' <summary>
   ''' Checks X, then Y, then Y2, then the blank curve, and stops at the first problem: it shows a
   ''' message, focuses the control at fault and returns False.
   ''' </summary>
   Private Function Verify() As Boolean
         If Me._xAdjustReportPointRadioButton.Checked Then
             If Me._xAdjustReportPointComboBox.Text = "" Then
                 Util.EvalMessageBox("Select a report point", MessageBoxButtons.OK, MessageBoxIcon.Information)
                 Me._xAdjustReportPointComboBox.Focus()
                 Return False
             End If
         ElseIf Me._xAdjustInjectionEventRadioButton.Checked Then
             If Me._xAdjustInjectionEventComboBox.Text = "" Then
                 Util.EvalMessageBox("Select an injection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                 Me._xAdjustInjectionEventComboBox.Focus()
                 Return False
             End If
         End If

         If Me._yAdjustReportPointRadioButton.Checked Then
             If Me._yAdjustReportPointComboBox.Text = "" Then
                 Util.EvalMessageBox("Select a report point", MessageBoxButtons.OK, MessageBoxIcon.Information)
                 Me._yAdjustReportPointComboBox.Focus()
                 Return False
             End If
         ElseIf Me._yAdjustInjectionEventRadioButton.Checked Then
             If Me._yAdjustInjectionEventComboBox.Text = "" Then
                 Util.EvalMessageBox("Select an injection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                 Me._yAdjustInjectionEventComboBox.Focus()
                 Return False
             End If
         End If

         ' Y2 is checked only while normalization is on, and its choice must differ from the Y
         ' choice of the same kind; the comparison uses display texts, so "Inj1 start" and "Inj1
         ' stop" count as different.
         If Me._enableNormalizeCheckBox.Checked Then
             If Me._y2AdjustReportPointRadioButton.Checked Then
                 If Me._y2AdjustReportPointComboBox.Text = "" Then
                     Util.EvalMessageBox("Select a report point", MessageBoxButtons.OK, MessageBoxIcon.Information)
                     Me._y2AdjustReportPointComboBox.Focus()
                     Return False
                 End If
                 If Me._y2AdjustReportPointComboBox.Text = Me._yAdjustReportPointComboBox.Text Then
                     Util.EvalMessageBox("Select different report points for the y-adjustments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                     Me._y2AdjustReportPointComboBox.Focus()
                     Return False
                 End If
             ElseIf Me._y2AdjustInjectionEventRadioButton.Checked Then
                 If Me._y2AdjustInjectionEventComboBox.Text = "" Then
                     Util.EvalMessageBox("Select an injection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                     Me._y2AdjustInjectionEventComboBox.Focus()
                     Return False
                 End If
                 If Me._y2AdjustInjectionEventComboBox.Text = Me._yAdjustInjectionEventComboBox.Text Then
                     Util.EvalMessageBox("Select different injections for the y-adjustments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                     Me._y2AdjustInjectionEventComboBox.Focus()
                     Return False
                 End If

             End If
         End If
         'Blank Subtraction
         If (Me._enableBlankCheckBox.Checked = True) AndAlso (Me._blankCurveComboBox.Text = "") Then
             Util.EvalMessageBox("Select a curve", MessageBoxButtons.OK, MessageBoxIcon.Information)
             Me._blankCurveComboBox.Focus()
             Return False
         End If

         Return True
   End Function

#End Region

#Region " EVENT METHODS FOR CONTROLS "

   ''' <summary>
   ''' All eight radio buttons share this handler, and it recomputes every group from the checked
   ''' states whatever the sender was.
   ''' </summary>
   Private Sub _radiobutton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _xAdjustReportPointRadioButton.Click, _yAdjustOffRadioButton.Click, _yAdjustReportPointRadioButton.Click, _y2AdjustReportPointRadioButton.Click, _xAdjustOffRadioButton.Click, _xAdjustInjectionEventRadioButton.Click, _y2AdjustInjectionEventRadioButton.Click, _yAdjustInjectionEventRadioButton.Click
         Try
             If Me._xAdjustOffRadioButton.Checked Then
                 ' Disable controls related to report point
                 Me._xAdjustReportPointComboBox.SelectedIndex = -1
                 ' Clearing SelectedIndex removes any earlier choice, so a later save or Verify
                 ' does not read stale text.
                 Me._xAdjustInjectionEventComboBox.SelectedIndex = -1
                 Me._xAdjustReportPointComboBox.Enabled = False
                 Me._xAdjustInjectionEventComboBox.Enabled = False
             ElseIf Me._xAdjustReportPointRadioButton.Checked Then
                 ' Enable controls related to report point
                 Me._xAdjustReportPointComboBox.Enabled = True
                 Me._xAdjustInjectionEventComboBox.SelectedIndex = -1
                 Me._xAdjustInjectionEventComboBox.Enabled = False
             ElseIf Me._xAdjustInjectionEventRadioButton.Checked Then
                 Me._xAdjustReportPointComboBox.SelectedIndex = -1
                 Me._xAdjustReportPointComboBox.Enabled = False
                 Me._xAdjustInjectionEventComboBox.Enabled = True
             End If

             ' Turning Y off also clears and disables all of Y2, including normalization, because
             ' Y2 is only offered alongside a Y adjustment.
             If Me._yAdjustOffRadioButton.Checked Then
                 Me._yAdjustReportPointComboBox.SelectedIndex = -1
                 Me._yAdjustInjectionEventComboBox.SelectedIndex = -1
                 Me._y2AdjustInjectionEventComboBox.SelectedIndex = -1
                 Me._y2AdjustReportPointComboBox.SelectedIndex = -1
                 Me._yAdjustReportPointComboBox.Enabled = False
                 Me._yAdjustInjectionEventComboBox.Enabled = False
                 Me._y2AdjustReportPointComboBox.Enabled = False
                 Me._y2AdjustInjectionEventComboBox.Enabled = False
                 Me._enableNormalizeCheckBox.Checked = False
                 Me._enableNormalizeCheckBox.Enabled = False
                 Me._y2AdjustReportPointRadioButton.Enabled = False
                 Me._y2AdjustInjectionEventRadioButton.Enabled = False
                 Me._y2AdjustReportPointRadioButton.Checked = False
                 Me._y2AdjustInjectionEventRadioButton.Checked = False
             ElseIf Me._yAdjustReportPointRadioButton.Checked Then
                 Me._yAdjustInjectionEventComboBox.SelectedIndex = -1
                 ' Any active Y adjustment makes normalization available again, but its check
                 ' state is not changed here.
                 Me._enableNormalizeCheckBox.Enabled = True
                 Me._yAdjustReportPointComboBox.Enabled = True
                 Me._yAdjustInjectionEventComboBox.Enabled = False
             ElseIf Me._yAdjustInjectionEventRadioButton.Checked Then
                 Me._yAdjustReportPointComboBox.SelectedIndex = -1
                 Me._enableNormalizeCheckBox.Enabled = True
                 Me._yAdjustReportPointComboBox.Enabled = False
                 Me._yAdjustInjectionEventComboBox.Enabled = True
             End If

             ' Y2 reacts only when its button is enabled, so disabled Y2 controls are not turned
             ' back on by clicks on other groups.
             If Me._y2AdjustReportPointRadioButton.Checked Then
                 If Me._y2AdjustReportPointRadioButton.Enabled = True Then
                     Me._y2AdjustInjectionEventComboBox.SelectedIndex = -1
                     Me._y2AdjustInjectionEventComboBox.Enabled = False
                     Me._y2AdjustReportPointComboBox.Enabled = True
                 End If
             ElseIf Me._y2AdjustInjectionEventRadioButton.Checked Then
                 If Me._y2AdjustInjectionEventRadioButton.Enabled = True Then
                     Me._y2AdjustReportPointComboBox.SelectedIndex = -1
                     Me._y2AdjustReportPointComboBox.Enabled = False
                     Me._y2AdjustInjectionEventComboBox.Enabled = True
                 End If
             End If

         Catch ex As Exception
             ' Each handler shows exceptions through ExceptionManager instead of letting them
             ' leave the event.
             ExceptionManager.Instance.ShowDialog(Me, ex)

         End Try
   End Sub

   ''' <summary>
   ''' Turns the Y2 group on or off to match the normalize check box, but only while Y itself is
   ''' adjusted.
   ''' </summary>
   Private Sub _enableNormalizeCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _enableNormalizeCheckBox.Click
         Try
             If Me._yAdjustReportPointRadioButton.Checked = True Or Me._yAdjustInjectionEventRadioButton.Checked = True Then
                 If Me._enableNormalizeCheckBox.Checked Then
                     ' When normalization is switched on with no Y2 choice made, the report point
                     ' option is selected by default.
                     If Me._y2AdjustInjectionEventRadioButton.Checked = False And Me._y2AdjustReportPointRadioButton.Checked = False Then
                         Me._y2AdjustReportPointRadioButton.Checked = True
                     End If
                     Me._y2AdjustReportPointRadioButton.Enabled = True
                     Me._y2AdjustInjectionEventRadioButton.Enabled = True
                     If Me._y2AdjustReportPointRadioButton.Checked = True Then
                         Me._y2AdjustInjectionEventComboBox.SelectedIndex = -1
                         Me._y2AdjustReportPointComboBox.Enabled = True
                     ElseIf Me._y2AdjustInjectionEventRadioButton.Checked = True Then
                         Me._y2AdjustReportPointComboBox.SelectedIndex = -1
                         Me._y2AdjustInjectionEventComboBox.Enabled = True
                     End If
                 Else
                     Me._y2AdjustReportPointRadioButton.Checked = False
                     Me._y2AdjustReportPointRadioButton.Enabled = False
                     Me._y2AdjustInjectionEventRadioButton.Checked = False
                     Me._y2AdjustInjectionEventRadioButton.Enabled = False
                     Me._y2AdjustInjectionEventComboBox.SelectedIndex = -1
                     Me._y2AdjustReportPointComboBox.SelectedIndex = -1
                     Me._y2AdjustInjectionEventComboBox.Enabled = False
                     Me._y2AdjustReportPointComboBox.Enabled = False
                 End If
             Else
                 ' Without a Y adjustment the click is undone, so the box cannot stay checked.
                 Me._enableNormalizeCheckBox.Checked = False
             End If

         Catch ex As Exception
             ExceptionManager.Instance.ShowDialog(Me, ex)

         End Try
   End Sub

     Private Sub _enableBlankCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _enableBlankCheckBox.Click
         Try
             If _enableBlankCheckBox.Checked = True Then
                 _blankCurveComboBox.Enabled = True
             Else
                 Me._blankCurveComboBox.SelectedIndex = -1
                 _blankCurveComboBox.Enabled = False
                 ' These settings fields are cleared at once, not on OK, so they stay cleared even
                 ' if the dialog is then cancelled.
                 _sensorgramSettings.BlankSubtractionEnabled = False
                 _sensorgramSettings.BlankSubCycleName = ""
                 _sensorgramSettings.BlankSubCurveName = ""
             End If

         Catch ex As Exception
             ExceptionManager.Instance.ShowDialog(Me, ex)

         End Try
     End Sub

     Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
         Try
             ' Setting DialogResult on a modal form closes it, and DoModal then returns Cancel
             ' without saving.
             Me.DialogResult = DialogResult.Cancel

         Catch ex As Exception
             ExceptionManager.Instance.ShowDialog(Me, ex)

         End Try
     End Sub

     Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
         Try
             ' When Verify fails, DialogResult is left unset and the form stays open for
             ' correction.
             If Me.Verify() = False Then
                 Exit Sub
             End If
             Me.DialogResult = DialogResult.OK

         Catch ex As Exception
             ExceptionManager.Instance.ShowDialog(Me, ex)

         End Try
     End Sub

     Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
         Try
             ' Opens the Adjustment help topic with the final argument True.
             Sensorgram.ShowHelpTopic(Me, HelpTopic.Adjustment, "GS_AdjustsSensorgrams", True)
         Catch ex As Exception
             ExceptionManager.Instance.ShowDialog(Me, ex)
         End Try
     End Sub

   Private Sub AdjustSensorgramDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
         Try
             ' Runs each time the form is activated and passes the same topic as the help button,
             ' with the final argument False.
             Sensorgram.ShowHelpTopic(Me, HelpTopic.Adjustment, "GS_AdjustsSensorgrams", False)
         Catch ex As Exception
             ExceptionManager.Instance.ShowDialog(Me, ex)
         End Try

   End Sub

#End Region

End Class
