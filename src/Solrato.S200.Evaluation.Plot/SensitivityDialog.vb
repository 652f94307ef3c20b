' Lets the user choose three binding-level sensitivity settings from fixed value lists in
' PlotConfigSettings, one trackbar per list, where a trackbar's Value is an index into its list.
' DoModal stores the incoming values and moves each trackbar to the matching or nearest list
' entry. It shows one notice if any value had no exact match, shows the dialog, then writes back
' through its ByRef parameters the list entries at the final trackbar positions. In read-only mode
' the trackbars are disabled, OK is hidden, and Help opens a different topic.
Imports System.Collections.ObjectModel
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.ExceptionManagement

Friend Class SensitivityDialog

    ''' <summary>
    ''' These hold the caller's incoming values only so SetTrackBar can read them; they are not
    ''' updated from the trackbars afterwards.
    ''' </summary>
    Private _aboveRmaxCorrectionFactor As Double
    Private _slopeTriggerLevel As Double
    Private _slowDissTriggerLevel As Double

#Region "Methods"

#Region "Public methods"
    '****************************************************************
    '* DoModal
    '****************************************************************
    '* Description: Wraps the form and shows it as modal.
    '*            
    '* Parameters: --------------------------------------------------
    '*Return Val: --------------------------------------------------
    '****************************************************************
    Public Function DoModal(ByRef aboveRmaxCorrectionFactor As Double, ByRef slopeTriggerLevel As Double, ByRef slowDissTriggerLevel As Double, ByVal readOnlyMode As Boolean) As DialogResult
        ' Must come before SetTrackBars, because SetTrackBar reads the fields assigned here.
        SetTriggerLevels(aboveRmaxCorrectionFactor, slopeTriggerLevel, slowDissTriggerLevel)
        SetTrackBars()

        If readOnlyMode Then
            _slopeTrackBar.Enabled = False
            _slowDissTrackBar.Enabled = False
            _rmaxTrackBar.Enabled = False
            _okButton.Visible = False
            ' With OK hidden, the only way out is this button or closing the window, so the
            ' returned result is never OK in read-only mode.
            _cancelButton.Text = "Close"
        End If

        ShowDialog(Parent)
        ' The write-back runs whatever the result, so the caller should check the returned
        ' DialogResult. Even on Cancel, each value becomes the snapped list entry, which differs
        ' from the input when no exact match was found.
        aboveRmaxCorrectionFactor = PlotConfigSettings.RLargerThanRmaxValues.Item(_rmaxTrackBar.Value)
        slopeTriggerLevel = PlotConfigSettings.SlopeValues.Item(_slopeTrackBar.Value)
        slowDissTriggerLevel = PlotConfigSettings.SlowDissValues.Item(_slowDissTrackBar.Value)
        Return DialogResult
    End Function
#End Region

#Region "Private methods"
    Private Sub SetTriggerLevels(ByVal aboveRmaxCorrectionFactor As Double, ByVal slopeTriggerLevel As Double, ByVal slowDissTriggerLevel As Double)
        _aboveRmaxCorrectionFactor = aboveRmaxCorrectionFactor
        _slopeTriggerLevel = slopeTriggerLevel
        _slowDissTriggerLevel = slowDissTriggerLevel
    End Sub

    '****************************************************************
    '* Description: set the trackbar positions. 
    '*            
    '*Return Val: none
    '****************************************************************
    Private Sub SetTrackBars()
        Dim nonExistingTrackBarValue As Boolean

        nonExistingTrackBarValue = False
        ' Uses Or rather than OrElse so all three SetTrackBar calls run and every trackbar is
        ' positioned, even after an earlier mismatch.
        nonExistingTrackBarValue = nonExistingTrackBarValue Or SetTrackBar(_rmaxTrackBar)
        nonExistingTrackBarValue = nonExistingTrackBarValue Or SetTrackBar(_slopeTrackBar)
        nonExistingTrackBarValue = nonExistingTrackBarValue Or SetTrackBar(_slowDissTrackBar)

        ' A single notice covers any number of mismatched settings.
        If nonExistingTrackBarValue Then
            Util.EvalMessageBox("This evaluation was created with older binding behavior sensitivity settings. Binding level screen will be re-evaluated using the current settings.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Function SetTrackBar(currentTrackBar As TrackBar) As Boolean
        Dim enumerator As IEnumerator
        Dim value As ReadOnlyCollection(Of Double)
        Dim currentTriggerLevel As Double
        Dim index As Integer
        Dim smallestDiffSoFar As Double
        Dim smallestDiffIndex As Integer
        Dim foundExactMatch As Boolean

        ' Chooses the list by trackbar name; any trackbar that is neither the rmax nor the slope
        ' one falls through to the slow-dissociation list.
        Select Case currentTrackBar.Name
            Case _rmaxTrackBar.Name
                value = PlotConfigSettings.RLargerThanRmaxValues
                currentTriggerLevel = _aboveRmaxCorrectionFactor
            Case _slopeTrackBar.Name
                value = PlotConfigSettings.SlopeValues
                currentTriggerLevel = _slopeTriggerLevel
            Case Else
                value = PlotConfigSettings.SlowDissValues
                currentTriggerLevel = _slowDissTriggerLevel
        End Select

        ' Sets the range to 0 through Count - 1, so each position indexes exactly one list entry,
        ' as DoModal relies on when reading values back.
        currentTrackBar.Maximum = value.Count - 1
        enumerator = value.GetEnumerator
        index = 0
        ' Starting at the largest Single means the first entry's difference is always smaller, so
        ' some index is always recorded.
        smallestDiffSoFar = Single.MaxValue
        smallestDiffIndex = 0
        foundExactMatch = False
        While enumerator.MoveNext
            ' Differences below 0.000001 count as equal, which absorbs floating-point rounding in
            ' stored values.
            If (System.Math.Abs(CType(enumerator.Current, Double) - currentTriggerLevel) < 0.000001) Then
                'This is an exact match
                currentTrackBar.Value = index
                foundExactMatch = True
                Exit While
            Else
                'Not an exact match, keep track of the smallest difference
                If System.Math.Abs(CType(enumerator.Current, Single) - currentTriggerLevel) < smallestDiffSoFar Then
                    ' Example: list {0.5, 1.0, 2.0} and level 1.2 give differences 0.7, 0.2 and
                    ' 0.8, so index 1 is kept. The strict less-than keeps the earlier index on a
                    ' tie.
                    smallestDiffSoFar = System.Math.Abs(CType(enumerator.Current, Double) - currentTriggerLevel)
                    smallestDiffIndex = index
                End If
            End If
            index += 1
        End While
        ' Without an exact match, the trackbar takes the nearest entry's position and the function
        ' reports True.
        If Not foundExactMatch Then
            currentTrackBar.Value = smallestDiffIndex
        End If

        'True return type if we didn't find the value the same as it is set during evaluation.
        'This mainly applied to older evaluations that were created before sensitivity was implemented.
        Return Not foundExactMatch
    End Function

#End Region

#End Region

    '****************************************************************
    '* public SensitivityDialog
    '****************************************************************
    '* Description: Constructor. 
    '****************************************************************
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Event Handlers"
    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' Setting DialogResult on a form shown with ShowDialog closes it and returns this
            ' value from DoModal.
            DialogResult = DialogResult.OK
        Catch ex As Exception
            ' Display exception message
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ' Display exception message
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The slope trackbar is disabled only in read-only mode in DoModal, so its Enabled state
    ''' selects between the editable and read-only help topics.
    ''' </summary>
    Private Sub _helpButtonButton_Click(sender As Object, e As EventArgs) Handles _helpButtonButton.Click
        Try
            If _slopeTrackBar.Enabled Then
                Plot.ShowHelpTopic(ParentForm, HelpTopic.BindingLevelScreenSensitivity)
            Else
                Plot.ShowHelpTopic(ParentForm, HelpTopic.BindingLevelScreenSensitivityReadOnly)
            End If
        Catch ex As Exception
            ' Display exception message
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

End Class
