''' <summary>
''' Dialog for screening print settings that mirrors an IScreeningPrintingSettingsPresenter in both
''' directions. Sync pushes the presenter's curve flags and include options into the radio buttons
''' and check boxes, and each control's CheckedChanged handler writes its state straight back to the
''' presenter. The curve radio buttons map to bit flags in CurvesToPrint, so one button changes only
''' its own flag. The footer's CloseForm event ends the dialog: Cancel closes at once, while OK
''' closes only after the printer control verifies, and then stores its SelectedPrinter on the
''' presenter. Presenter must be assigned before Sync or any control event runs, since every path
''' reads it without a check.
''' </summary>
Public Class ScreeningPrintingDialog
    Implements IScreeningPrintingView

    Public Property _presenter() As IScreeningPrintingSettingsPresenter
#Region "IScreeningPrintingView Members"
    Public Sub New()
        InitializeComponent()

        ' The printer control is set up here, before CloseForm later calls its Verify and reads
        ' its SelectedPrinter.
        _selectPrinterControl.Initialize("frbj", True)
        _modalFormFooterControl.HelpTopic = EnumsAndHelp.HelpTopic.ScreeningPrint
    End Sub
    ''' <summary>
    ''' Interface access to _presenter; getter and setter pass the value through unchanged.
    ''' </summary>
    Property Presenter() As IScreeningPrintingSettingsPresenter Implements IScreeningPrintingView.Presenter
        Get
            Return _presenter
        End Get
        Set(ByVal Value As IScreeningPrintingSettingsPresenter)
            _presenter = Value
        End Set
    End Property

    Sub Sync() Implements IScreeningPrintingView.Sync
        ' Each flag is tested in turn: Accepted, Cleared, Flagged, Rejected, then OnlySelected.
        ' When several flags are set, every matching button is checked in that order. Setting
        ' Checked raises RadioButton_CheckedChanged, which ORs in a flag the presenter already
        ' holds, so the value stays the same.
        If (Presenter.CurvesToPrint And CurveSelection.Accepted) = CurveSelection.Accepted Then _acceptedRadioButton.Checked = True
        If (Presenter.CurvesToPrint And CurveSelection.Cleared) = CurveSelection.Cleared Then _clearedRadioButton.Checked = True
        If (Presenter.CurvesToPrint And CurveSelection.Flagged) = CurveSelection.Flagged Then _flaggedRadioButton.Checked = True
        If (Presenter.CurvesToPrint And CurveSelection.Rejected) = CurveSelection.Rejected Then _rejectedRadioButton.Checked = True
        If (Presenter.CurvesToPrint And CurveSelection.OnlySelected) = CurveSelection.OnlySelected Then _selectedRadioButton.Checked = True

        ' Setting each box raises its CheckedChanged handler, which writes the same value back to
        ' the presenter.
        _fileInformationCheckBox.Checked = Presenter.IncludeFileInformation
        _keywordTableCheckBox.Checked = Presenter.IncludeKeywordTable
        _thumbnailsCheckBox.Checked = Presenter.IncludeThumbnails
        _dataTableCheckBox.Checked = Presenter.IncludeDataTable
        _resultAndParametersCheckBox.Checked = Presenter.IncludeResultAndParameters
        _IncludedCurvesCheckBox.Checked = Presenter.IncludeTableWithIncludedCurves
        _fittedCurveCheckBox.Checked = Presenter.IncludeResponceConcentration
        ' Visibility follows the presenter's enabled flag, but the checked state above is copied
        ' even when the box is hidden.
        _fittedCurveCheckBox.Visible = Presenter.IncludeResponceConcentrationEnabled
        _sensorgramCheckBox.Checked = Presenter.IncludeSensorgram
    End Sub

#End Region

    Private Sub RadioButtons_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Unused
        Dim newStatus As CurveSelection
        If sender Is _clearedRadioButton Then newStatus = newStatus Xor CurveSelection.Cleared
        If sender Is _acceptedRadioButton Then newStatus = newStatus Xor CurveSelection.Accepted
        If sender Is _flaggedRadioButton Then newStatus = newStatus Xor CurveSelection.Flagged
        If sender Is _rejectedRadioButton Then newStatus = newStatus Xor CurveSelection.Rejected
        If sender Is _selectedRadioButton Then newStatus = newStatus Xor CurveSelection.OnlySelected
        Presenter.CurvesToPrint = newStatus
    End Sub

    ''' <summary>
    ''' Every check box handler copies its box's state to one presenter property on each change,
    ''' including changes made by Sync.
    ''' </summary>
    Private Sub _fileInformationCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fileInformationCheckBox.CheckedChanged
        Presenter.IncludeFileInformation = _fileInformationCheckBox.Checked
    End Sub

    Private Sub _keywordTableCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _keywordTableCheckBox.CheckedChanged
        Presenter.IncludeKeywordTable = _keywordTableCheckBox.Checked
    End Sub

    Private Sub _thumbnailsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _thumbnailsCheckBox.CheckedChanged
        Presenter.IncludeThumbnails = _thumbnailsCheckBox.Checked
    End Sub

    Private Sub _dataTableCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _dataTableCheckBox.CheckedChanged
        Presenter.IncludeDataTable = _dataTableCheckBox.Checked
    End Sub

    Private Sub _IncludedCurvesCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _IncludedCurvesCheckBox.CheckedChanged
        Presenter.IncludeTableWithIncludedCurves = _IncludedCurvesCheckBox.Checked
    End Sub

    Private Sub _resultAndParametersCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _resultAndParametersCheckBox.CheckedChanged
        Presenter.IncludeResultAndParameters = _resultAndParametersCheckBox.Checked
    End Sub

    Private Sub _sensorgramCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _sensorgramCheckBox.CheckedChanged
        Presenter.IncludeSensorgram = _sensorgramCheckBox.Checked
    End Sub

    ''' <summary>
    ''' The fitted curve box maps to IncludeResponceConcentration.
    ''' </summary>
    Private Sub _fittedCurveCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fittedCurveCheckBox.CheckedChanged
        Presenter.IncludeResponceConcentration = _fittedCurveCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Folds the one changed box into the presenter's current CurvesToPrint and leaves the
    ''' other flags untouched. Checking ORs the flag in. Unchecking clears it with And Not,
    ''' whether or not the presenter value already holds that flag.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _clearedRadioButton.CheckedChanged, _acceptedRadioButton.CheckedChanged, _flaggedRadioButton.CheckedChanged, _rejectedRadioButton.CheckedChanged, _selectedRadioButton.CheckedChanged
        ' Starts from the presenter's current flags so that changing one button leaves the others
        ' as they are. Example: with Accepted Or Rejected, unchecking Accepted gives (Accepted Or
        ' Rejected) And Not Accepted = Rejected; checking Flagged then gives Rejected Or Flagged.
        Dim newStatus As CurveSelection = Presenter.CurvesToPrint

        If sender Is _clearedRadioButton Then
            If _clearedRadioButton.Checked Then newStatus = newStatus Or CurveSelection.Cleared Else newStatus = newStatus And Not CurveSelection.Cleared
        End If

        If sender Is _acceptedRadioButton Then
            If _acceptedRadioButton.Checked Then newStatus = newStatus Or CurveSelection.Accepted Else newStatus = newStatus And Not CurveSelection.Accepted
        End If

        If sender Is _flaggedRadioButton Then
            If _flaggedRadioButton.Checked Then newStatus = newStatus Or CurveSelection.Flagged Else newStatus = newStatus And Not CurveSelection.Flagged
        End If

        If sender Is _rejectedRadioButton Then
            If _rejectedRadioButton.Checked Then newStatus = newStatus Or CurveSelection.Rejected Else newStatus = newStatus And Not CurveSelection.Rejected
        End If

        If sender Is _selectedRadioButton Then
            If _selectedRadioButton.Checked Then newStatus = newStatus Or CurveSelection.OnlySelected Else newStatus = newStatus And Not CurveSelection.OnlySelected
        End If
        ' The presenter is assigned only when the value really changed, so events that reproduce
        ' the current flags, such as those raised by Sync, make no assignment.
        If Not Presenter.CurvesToPrint = newStatus Then Presenter.CurvesToPrint = newStatus
    End Sub


    Private Sub _modalFormFooterControl_CloseForm(ByVal sender As Object, ByVal e As CloseFormEventArgs) Handles _modalFormFooterControl.CloseForm
        ' Cancel closes without reading the printer control, so the presenter's SelectedPrinter is
        ' left unchanged.
        If e.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Me.DialogResult = e.DialogResult
            Me.Close()
            Exit Sub
        ElseIf e.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' If Verify returns False the dialog stays open and nothing is written. A DialogResult
            ' other than OK or Cancel is ignored and the form stays open.
            If _selectPrinterControl.Verify Then
                Presenter.SelectedPrinter = _selectPrinterControl.SelectedPrinter
                Me.DialogResult = e.DialogResult
                Me.Close()
            End If
        End If
    End Sub
End Class
