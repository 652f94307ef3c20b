''' <summary>
''' Details cut dialog instance bound to displayed curve.
''' </summary>
Partial Friend Class DetailsCutDialog

	''' <summary>
	''' Creates new instance.
       ''' Dialog class is used to contain CutCurvesControl. However, the absence
	''' of a model and the resize control 
       ''' require new class. 
       ''' 
	''' </summary>
	Public Sub New()
		MyBase.new()
           ' This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	' ************************************************************************

	''' <summary>
	''' External version of OnShown. Instantiates the children.
	''' </summary>
	Public Function DoModal(ByVal owner As Form, _
                               ByVal readOnlyMode As Boolean, _
                               ByVal cutSettings As ICutSettings, _
                               ByVal curveSet As CurveSetItem _
                              ) As DialogResult

		Me.Icon = owner.Icon
		Dim currentScreen As System.Drawing.Rectangle = System.Windows.Forms.Screen.FromControl(Me).Bounds

		' Both dimensions must exceed the limits. For example, a 1280x1024 screen gets a
		' 1024x768 dialog, while a 1024x768 screen (width not above 1100) gets 830x600.
		If currentScreen.Width() > 1100 And currentScreen.Height() > 800 Then
			Me.Size = New Size(1024, 768)
		Else
			Me.Size = New Size(830, 600)
		End If

           ' Add children (CutCurvesControl) to the screen together with it's 
           ' toolbar (CutToolbarControl) and the zoom control (ZoomControl). A small
           ' detour is needed to get rid of the resize functionality...
           _cutCurves.Init(readOnlyMode)

           ' Actually copy data and bring up the Dialog.
           _cutCurves.LoadWizStepData(curveSet)
           _cutCurves.LoadSettings(cutSettings)

           _cutCurves.ZoomLockChecked = True

		' In read-only mode only the Close button is left. It is the form's CancelButton, so
		' closing returns DialogResult.Cancel.
		If readOnlyMode Then
			_okButton.Visible = False
			_cancelButton.Text = "Close"
		End If

           ' Now let self be shown modal.
           Return Me.ShowDialog(owner)

       End Function

	''' <summary>
	''' Kept apart from DoModal so the caller decides whether the edited cuts are written back,
	''' for example only after OK.
	''' </summary>
	Public Sub SaveSettings(ByVal cutSettings As ICutSettings)
		_cutCurves.SaveSettings(cutSettings)
	End Sub

	' ************************************************************************

	Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
		Try
			' Help failures are shown to the user instead of escaping the click handler.
			KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ScreeningSelectData)
           Catch ex As Exception
               Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
           End Try
       End Sub

       Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
           Try
               ' The OK button has no DialogResult of its own. If either check fails,
               ' DialogResult stays unset and the dialog remains open.
               If _cutCurves.OnNext() = False OrElse _cutCurves.CheckSelection() = False Then
                   Return
               End If
               Me.DialogResult = DialogResult.OK
           Catch exception As Exception
               Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exception)
           End Try
       End Sub

	Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
		Try
			Me.DialogResult = DialogResult.Cancel
		Catch exception As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exception)
		End Try
	End Sub

End Class
