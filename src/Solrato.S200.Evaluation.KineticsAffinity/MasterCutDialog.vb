' A modal dialog lets the user set four cut offsets, two around start and two around stop, with
' track bars. It edits the caller's settings object live and redraws a preview chart after each
' change. DoModal stores the settings, curve set and mode, clones the starting values, loads each
' offset into its slider and shows the form. Each scroll handler writes its slider's value back
' into the settings, and then DisplayPreview cuts every subset of the curve set again and redraws
' it. On closing, the clone is copied back into the settings unless OK was pressed with changed
' values.
Partial Friend Class MasterCutDialog
    Inherits System.Windows.Forms.Form

    Private _cutSettings As MasterCutSettings
    Private _curveSet As CurveSetItem
    Private _mode As EnumsAndHelp.KineticsAffinityMode
    ''' <summary>
    ''' Snapshot taken before any slider moves. OK compares against it, and it is copied back into
    ''' _cutSettings on any close that is not an accepted change.
    ''' </summary>
    Private _initialSettings As MasterCutSettings
    ''' <summary>
    ''' Set only by OK when the settings differ from the snapshot. OnClosing reads it to choose the
    ''' result.
    ''' </summary>
    Private _modifiedAndAccepted As Boolean

    ''' <summary>
    ''' Sliders hold tenths as integers. A setting of 2.5 becomes position 25, and position 25 reads
    ''' back as 2.5.
    ''' </summary>
    Private Const _UNITS_PER_SLIDER_POSITION As Integer = 10

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Function DoModal(ByVal owner As System.Windows.Forms.Form, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal readOnlyMode As Boolean, ByVal cutSettings As MasterCutSettings, ByVal curveSet As CurveSetItem) As System.Windows.Forms.DialogResult
        _cutSettings = cutSettings
        _curveSet = curveSet
        _mode = mode
        _initialSettings = cutSettings.Clone
        Icon = owner.Icon

        _previewChart.Init("Time", "s", "Response", "RU", False)
        _previewChart.TabStop = False
        _previewChart.ZoomLockChecked = True

        ' Setting Value in code raises no Scroll event, so these lines do not write back into the
        ' settings. A scaled value outside a slider's range makes TrackBar throw.
        _startMinusTrackBar.Value = CInt(_cutSettings.StartBegin * _UNITS_PER_SLIDER_POSITION)
        _startPlusTrackBar.Value = CInt(_cutSettings.StartEnd * _UNITS_PER_SLIDER_POSITION)
        _stopMinusTrackBar.Value = CInt(_cutSettings.StopBegin * _UNITS_PER_SLIDER_POSITION)
        _stopPlusTrackBar.Value = CInt(_cutSettings.StopEnd * _UNITS_PER_SLIDER_POSITION)

        ' The labels are filled here because Scroll does not fire for the assignments above. The
        ' returned values are ignored.
        RefreshTrackBar(_startMinusTrackBar, _startMinusLabel, False)
        RefreshTrackBar(_startPlusTrackBar, _startPlusLabel, True)
        RefreshTrackBar(_stopMinusTrackBar, _stopMinusLabel, False)
        RefreshTrackBar(_stopPlusTrackBar, _stopPlusLabel, True)
        DisplayPreview()

        ' In read-only mode OK is hidden, so closing always leaves _modifiedAndAccepted False and
        ' restores the snapshot.
        If readOnlyMode Then
            _startMinusTrackBar.Enabled = False
            _startPlusTrackBar.Enabled = False
            _stopMinusTrackBar.Enabled = False
            _stopPlusTrackBar.Enabled = False
            _messagePanel.Visible = False
            _okButton.Visible = False
            _cancelButton.Text = "Close"
        End If

        Return ShowDialog(owner)
    End Function

    ''' <summary>
    ''' Runs on every way of closing, and the DialogResult set here replaces any result assigned
    ''' earlier.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnClosing(e)
        If _modifiedAndAccepted Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            ' The scroll handlers have already changed the caller's object, so Cancel, Close or an
            ' unchanged OK must undo those changes here.
            _initialSettings.CopyTo(_cutSettings)
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Each subset is cut with the current settings, and Nothing is passed as the third argument.
    ''' </summary>
    Private Sub ApplyCut()
        For Each subSet As SampleSubSetItem In _curveSet
            MasterCutSettings.CutMasterAndDetail(subSet, _cutSettings, Nothing)
        Next
    End Sub

    Private Sub DisplayPreview()

        ApplyCut()
        With _previewChart
            .BeginUpdate()
            .Clear()
            ' The second argument is True only in AffinityScreen mode.
            _curveSet.DisplayInChart(_previewChart, _mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen, False, True)
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Rounds position/10 to one decimal. Position 37 gives 3.7, shown as "+3.7". On a minus
    ''' slider, position -25 gives -2.5, and the label shows 2.5 after Chr(150).
    ''' </summary>
    Private Shared Function RefreshTrackBar(ByVal trackBar As TrackBar, ByVal label As Label, ByVal isPositive As Boolean) As Single
        Dim value As Single = CSng(System.Math.Round((trackBar.Value / _UNITS_PER_SLIDER_POSITION), 1))
        If isPositive Then
            label.Text = "+" & value.ToString("f1", Globalization.CultureInfo.CurrentCulture)
        Else
            label.Text = Chr(150) & (-value).ToString("f1", Globalization.CultureInfo.CurrentCulture)
        End If
        Return value
    End Function


#Region " events "

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' If nothing changed, the flag stays False, so OnClosing returns Cancel even though OK
            ' was pressed.
            If Not _cutSettings.Equals(_initialSettings) Then
                _modifiedAndAccepted = True
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _startMinusTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _startMinusTrackBar.Scroll
        Try
            ' Each scroll step writes into the caller's settings at once, and the preview is recut
            ' and redrawn on every step.
            _cutSettings.StartBegin = RefreshTrackBar(_startMinusTrackBar, _startMinusLabel, False)
            DisplayPreview()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _startPlusTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _startPlusTrackBar.Scroll
        Try
            _cutSettings.StartEnd = RefreshTrackBar(_startPlusTrackBar, _startPlusLabel, True)
            DisplayPreview()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _stopMinusTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _stopMinusTrackBar.Scroll
        Try
            _cutSettings.StopBegin = RefreshTrackBar(_stopMinusTrackBar, _stopMinusLabel, False)
            DisplayPreview()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _stopPlusTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _stopPlusTrackBar.Scroll
        Try
            _cutSettings.StopEnd = RefreshTrackBar(_stopPlusTrackBar, _stopPlusLabel, True)
            DisplayPreview()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ScreeningRanges)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


#End Region


End Class
