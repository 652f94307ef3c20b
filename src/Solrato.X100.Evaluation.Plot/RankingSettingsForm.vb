' Modal dialog that edits how a Plot ranks values: no ranking, one boundary value, or two boundary
' values. The two-argument constructor loads the current PlotSettings into the radio buttons and
' text boxes. The CheckedChanged handlers then enable only the text boxes the chosen type needs.
' Finish parses and range-checks the entered text and writes it back into PlotSettings. Setting
' DialogResult to OK then closes the dialog. On bad input a message is shown, the offending text
' is selected, and the dialog stays open. Callers construct the form with a parent and plot, then
' call DoModal.
Option Explicit On 

Imports System
Imports System.Math
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Drawing.Printing

Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Grid.Printing

Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.Shared

Imports System.ComponentModel

Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.ExceptionManagement

Partial Friend Class RankingSettingsForm

	''' <summary>
	''' Plot whose PlotSettings are read on construction and written on Finish, and which shows help
	''' topics; only the two-argument constructor sets it.
	''' </summary>
	Private _plotInstance As Plot
	''' <summary>
	''' Owner passed to ShowDialog, so CenterParent positions the dialog over this form.
	''' </summary>
	Private _parent As System.Windows.Forms.Form
	Private _variableItems as new VariableItems

	''' <summary>
	''' Used to check if we have recieved a change event for the
	''' selection change event of the series
	''' </summary>
	Private Const _CURVE_SELECTED_SERIES As String = "Curve"

	''' <summary>
	''' Designer constructor; leaves _plotInstance and _parent as Nothing.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

	Public Sub New(ByVal parent As System.Windows.Forms.Form, ByVal plotInstance As Plot)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

		Me._plotInstance = plotInstance
		Me._parent = parent

		' Setting Checked here raises the matching CheckedChanged handler, which enables the
		' text boxes. If no type matches, no button is checked.
		If (_plotInstance.PlotSettings.RankingType = RankingType.None) Then
			_noneRadioButton.Checked = True
		ElseIf (_plotInstance.PlotSettings.RankingType = RankingType.One) Then
			_oneRankingRadioButton.Checked = True
			' Stored values are shown with one decimal, so 2.37 appears as "2.4"; pressing Finish
			' without editing stores 2.4.
			_firstValueTextBox.Text = _plotInstance.PlotSettings.FirstRankingValue.ToString("F1")
		ElseIf (_plotInstance.PlotSettings.RankingType = RankingType.Two) Then
			_twoRankingRadioButton.Checked = True
			_firstValueTextBox.Text = _plotInstance.PlotSettings.FirstRankingValue.ToString("F1")
			_secondValueTextBox.Text = _plotInstance.PlotSettings.SecondRankingValue.ToString("F1")
		End If

		Me.StartPosition = FormStartPosition.CenterParent
	End Sub

	''' <summary>
	''' Shows the dialog modally over _parent and returns OK only after a successful Finish,
	''' otherwise Cancel or however the window was closed.
	''' </summary>
	Public Function DoModal() As System.Windows.Forms.DialogResult

		DialogResult = ShowDialog(_parent)
		Return DialogResult

	End Function


	''' <summary>
	''' Restricts user from entering letters in both boundary value textboxes 
	''' </summary>
	Private Sub Value_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _firstValueTextBox.KeyPress, _secondValueTextBox.KeyPress
		Try

			' Only letters are blocked; digits, signs, separators, spaces and control keys still
			' pass, and pasting bypasses KeyPress, so Finish must validate again.
			If (Char.IsLetter(e.KeyChar)) Then
				e.Handled = True
			End If

		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try

	End Sub


	' Close the dialog without applying any changes
	Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
		Try
			' On a modal form, setting DialogResult closes it; PlotSettings is left as it was.
			DialogResult = System.Windows.Forms.DialogResult.Cancel
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	' Make the proper changes and close the dialog.
	Private Sub _finishButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _finishButton.Click
		Try
			Dim frv, srv, d As Double

			' If no radio button is checked, none of the branches runs and the dialog stays open.
			If (_oneRankingRadioButton.Checked) Then
				' Text must pass both IsNumeric and a current-culture TryParse with
				' NumberStyles.Float. For example, "1,000" in an en-US culture passes IsNumeric
				' but fails TryParse, because Float allows no thousands separators. It therefore
				' gets the same message.
				If IsNumeric(_firstValueTextBox.Text) Then
					If Double.TryParse( _
							   _firstValueTextBox.Text, _
							   NumberStyles.Float, _
							   NumberFormatInfo.CurrentInfo, _
							   d) Then
						' The limit is inclusive: 1E+30 is accepted and 2E+30 is rejected.
						If Abs(d) > 1e+30 Then
							Util.EvalMessageBox("Non valid number in first boundary value. The absolute value must not be greater than 1.0E+30.", MessageBoxButtons.OK, MessageBoxIcon.Information)
							With _firstValueTextBox
								.SelectAll()
								.Focus()
							End With
						Else
							_plotInstance.PlotSettings.RankingType = RankingType.One
							_plotInstance.PlotSettings.FirstRankingValue = d
							' With one boundary, High equals that value; LowRankingValue and
							' SecondRankingValue keep whatever they held before.
							_plotInstance.PlotSettings.HighRankingValue = d
							DialogResult = System.Windows.Forms.DialogResult.OK
						End If
					Else
						Util.EvalMessageBox("Non valid number in first boundary value.", MessageBoxButtons.OK, MessageBoxIcon.Information)
						With _firstValueTextBox
							.SelectAll()
							.Focus()
						End With
					End If
				Else
					Util.EvalMessageBox("Non valid number in first boundary value.", MessageBoxButtons.OK, MessageBoxIcon.Information)
					With _firstValueTextBox
						.SelectAll()
						.Focus()
					End With
				End If

			ElseIf _twoRankingRadioButton.Checked Then

				If IsNumeric(_firstValueTextBox.Text) Then
					If Double.TryParse( _
							   _firstValueTextBox.Text, _
							   NumberStyles.Float, _
							   NumberFormatInfo.CurrentInfo, _
							   d) Then
						If IsNumeric(_secondValueTextBox.Text) Then
							Dim d2 As Double
							If Double.TryParse( _
									   _secondValueTextBox.Text, _
									   NumberStyles.Float, _
									   NumberFormatInfo.CurrentInfo, _
									   d2) Then
								' Both texts are parsed before either range check, and the first
								' box is checked first, so only one error is reported per click.
								If Abs(d) > 1e+30 Then
									Util.EvalMessageBox("Non valid number in first boundary value. The absolute value must not be greater than 1.0E+30.", MessageBoxButtons.OK, MessageBoxIcon.Information)
									With _firstValueTextBox
										.SelectAll()
										.Focus()
									End With
								ElseIf Abs(d2) > 1e+30 Then
									Util.EvalMessageBox("Non valid number in second boundary value. The absolute value must not be greater than 1.0E+30.", MessageBoxButtons.OK, MessageBoxIcon.Information)
									With _secondValueTextBox
										.SelectAll()
										.Focus()
									End With
								Else
									' First/Second keep the order the user typed, while High/Low
									' are sorted. Entering 5 and 2 gives High 5, Low 2. Equal
									' values give High and Low both equal to that value.
									_plotInstance.PlotSettings.RankingType = RankingType.Two

									frv = d

									srv = d2


									_plotInstance.PlotSettings.FirstRankingValue = frv
									_plotInstance.PlotSettings.SecondRankingValue = srv

									If frv > srv Then
										_plotInstance.PlotSettings.HighRankingValue = frv
										_plotInstance.PlotSettings.LowRankingValue = srv
									Else
										_plotInstance.PlotSettings.HighRankingValue = srv
										_plotInstance.PlotSettings.LowRankingValue = frv
									End If

									DialogResult = System.Windows.Forms.DialogResult.OK

								End If
							Else
								Util.EvalMessageBox("Non valid number in second boundary value.", MessageBoxButtons.OK, MessageBoxIcon.Information)
								With _secondValueTextBox
									.SelectAll()
									.Focus()
								End With
							End If
						Else
							Util.EvalMessageBox("Non valid number in second boundary value.", MessageBoxButtons.OK, MessageBoxIcon.Information)
							With _secondValueTextBox
								.SelectAll()
								.Focus()
							End With
						End If
					Else
						Util.EvalMessageBox("Non valid number in first boundary value.", MessageBoxButtons.OK, MessageBoxIcon.Information)
						With _firstValueTextBox
							.SelectAll()
							.Focus()
						End With
					End If
				Else
					Util.EvalMessageBox("Non valid number in first boundary value.", MessageBoxButtons.OK, MessageBoxIcon.Information)
					With _firstValueTextBox
						.SelectAll()
						.Focus()
					End With
				End If
			ElseIf _noneRadioButton.Checked Then
				'reset in internal structure
				_plotInstance.PlotSettings.RankingType = RankingType.None
				' Only High/Low are zeroed; FirstRankingValue and SecondRankingValue keep their
				' old values.
				_plotInstance.PlotSettings.HighRankingValue = 0.0
				_plotInstance.PlotSettings.LowRankingValue = 0.0
				DialogResult = System.Windows.Forms.DialogResult.OK
			End If
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	' Set up the correct controls.
	Private Sub _oneRankingRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _oneRankingRadioButton.CheckedChanged
		Try
			' Do not handle any event from a radio button that are being unchecked.
			If Not CType(sender, RadioButton).Checked Then Exit Sub

			' One boundary needs only the first text box.
			ControlSettings(True, False)


		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub


	' Set up the correct controls.
	Private Sub _twoRankingRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _twoRankingRadioButton.CheckedChanged
		Try
			' Do not handle any event from a radio button that are being unchecked.
			If Not CType(sender, RadioButton).Checked Then Exit Sub

			' Two boundaries need both text boxes.
			ControlSettings(True, True)


		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	' Set up the correct controls.
	Private Sub _noneRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _noneRadioButton.CheckedChanged
		Try
			' Do not handle any event from a radio button that are being unchecked.
			If Not CType(sender, RadioButton).Checked Then Exit Sub

			' The plot settings change only on Finish, so Cancel keeps the earlier ranking.
			ControlSettings(False, False)

			'reset values				
			_secondValueTextBox.Text = ""
			' Clearing only affects the dialog; switching back to a ranking type leaves both boxes
			' empty to be retyped.
			_firstValueTextBox.Text = ""

		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
		Try
			' Same topic as on activation, differing only in the last flag passed to
			' ShowHelpTopic.
			_plotInstance.ShowHelpTopic(Me, HelpTopic.Ranking, True)
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	Private Sub RankingSettingsForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		Try
			' Runs each time the dialog becomes active, including when it first opens.
			_plotInstance.ShowHelpTopic(Me, HelpTopic.Ranking, False)
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Disabled boxes keep their text; Finish reads only the boxes used by the checked type.
	''' </summary>
	Private Sub ControlSettings(ByVal first As Boolean, ByVal second As Boolean)
		_firstValueTextBox.Enabled = first
		_secondValueTextBox.Enabled = second
	End Sub


End Class
