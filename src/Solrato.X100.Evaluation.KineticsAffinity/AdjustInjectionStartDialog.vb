' Lets the user choose an injection-start time offset for one subset by dragging a vertical cursor
' over a chart of the subset's included curves, with a fixed horizontal cursor at response zero.
' DoModal stores the subset, sizes and centers the form on its parent, builds the chart and then
' shows the form modally. The OK and Cancel buttons only set DialogResult, which closes the modal
' form. The ByRef adjustment is overwritten with the cursor position only when the result is OK.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.SharedModules

''' <summary>
''' Modal dialog used when editing inject bias
''' </summary>
Partial Friend Class AdjustInjectionStartDialog

	Private _subset As SampleSubSetItem

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

       ''' <summary>
       ''' Displays the dialog.  
       ''' </summary>
       ''' <param name="adjustment">t0 adjustment value (s)</param>
	Friend Function DoModal(ByVal parent As System.Windows.Forms.Form, ByVal subset As SampleSubSetItem, ByRef adjustment As Double) As DialogResult

		_subset = subset
		MyBase.Text = "Adjust Injection Start"
		MyBase.Icon = parent.Icon
		' The dialog is 90% of the parent's size, so a 1000 x 800 parent gives a 900 x 720 dialog.
		MyBase.Size = New System.Drawing.Size(CType(parent.Width * 0.9, Integer), CType(parent.Height * 0.9, Integer))
		MyBase.StartPosition = FormStartPosition.CenterParent

           _chart.Init("Time", "s", "Response", "RU", False)
		_chart.CreateFixedHorizontalCursor(0, System.Drawing.Color.Black)
		' The cursor starts at the caller's current adjustment and can only be dragged between -10
		' and 10 seconds.
		_chart.CreateMoveableVerticalCursor(adjustment, -10, 10, System.Drawing.Color.Black)
		' Begin/EndUpdate bracket the plotting so the chart redraws once after all curves are
		' added.
		_chart.BeginUpdate()
		_subset.DisplayIncludedInChart(_chart, System.Drawing.Color.Empty, False, False)
		_chart.EndUpdate()

		KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.AdjustInjection, False)
		If (MyBase.ShowDialog(parent) = DialogResult.OK) Then
			adjustment = _chart.GetVerticalCursorPosition
		End If

		' Cancel or closing the window returns a non-OK result and leaves the caller's adjustment
		' unchanged.
		Return MyBase.DialogResult
	End Function

       Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
           Try
               KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.AdjustInjection, True)
           Catch ex As System.Exception
               ExceptionManager.Instance.ShowDialog(Me, ex)
           End Try
       End Sub

       Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
           Try
               MyBase.DialogResult = DialogResult.OK
           Catch ex As System.Exception
               ExceptionManager.Instance.ShowDialog(Me, ex)
           End Try
       End Sub

       Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
           Try
               MyBase.DialogResult = DialogResult.Cancel
           Catch ex As System.Exception
               ExceptionManager.Instance.ShowDialog(Me, ex)
           End Try
       End Sub

   End Class
