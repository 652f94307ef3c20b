Option Strict On
Option Explicit On

Imports System.Drawing.Printing

Imports Solrato.Windows.Forms.ReportControl.ReportData

Friend Class SelectPrinterDialog
	Inherits CloseableBaseForm

#Region "member variables"
	Private _reportManager As ReportManager
	Private _printerStatus As New PrinterStatus
#End Region

#Region "constructors"
	Public Sub New()
		InitializeComponent()
	End Sub
#End Region

#Region "public methods"
	''' <overloads>
	''' Show a Printer dialog.
	''' </overloads>
	''' <summary>
	''' Show a modal printer dialog with the active printer as the
	''' default.
	''' </summary>
	''' <param name="parent">The parent window.</param>
	''' <param name="reportManager">For any dialog requesting help.</param>
	''' <param name="printerName">The name of the active printer.</param>
	''' <param name="configuration">The configuration of the report to print.</param>
	''' <returns>The DialogResult from the modal dialog.</returns>
	Public Function DoModal(ByVal parent As Form, ByVal reportManager As ReportManager, ByRef printerName As String, ByRef configuration As ReportConfiguration) As DialogResult
		Return DoModal(parent, reportManager, printerName, configuration, False)
	End Function

	''' <summary>
	''' Show a modal printer dialog with the active printer as the
	''' default.
	''' </summary>
	''' <param name="parent">The parent window.</param>
	''' <param name="reportManager">For any dialog requesting help.</param>
	''' <param name="printerName">The name of the active printer.</param>
	''' <param name="configuration">The configuration of the report to print.</param>
	''' <param name="simpleDialog">True to show only the printer and
	''' the report layout options; false to show all options.</param>
	''' <returns>The DialogResult from the modal dialog.</returns>
	Public Function DoModal(ByVal parent As Form, ByVal reportManager As ReportManager, ByRef printerName As String, ByRef configuration As ReportConfiguration, ByVal simpleDialog As Boolean) As DialogResult
		_reportManager = reportManager
		Initialize(configuration, simpleDialog)
		Me.StartPosition = FormStartPosition.CenterParent
		Me.Icon = parent.Icon
		Try
			Me.ShowDialog(parent)
		Finally
			' Stops the timer even if ShowDialog throws, so no ticks arrive after the dialog is
			' gone.
			_printerStatusTimer.Stop()
		End Try
		' The caller's values change only on OK. A cancelled dialog leaves printerName and
		' configuration as passed in.
		If (Me.DialogResult = DialogResult.OK) Then
			printerName = _printerComboBox.Text
			configuration.ReportLayoutName = _reportLayoutComboBox.Text
			' The list box holds its own references to the sections, so clearing here does not
			' lose them. Unchecked sections drop out of the configuration.
			configuration.ReportSections.Clear()
			Dim reportSection As ReportSectionItem
			For Each reportSection In _reportSectionsCheckedListBox.CheckedItems
				configuration.ReportSections.Add(reportSection)
			Next
		End If
		Return Me.DialogResult
	End Function
#End Region

#Region "private methods"
	''' <summary>
	''' Initialize the dialog.
	''' </summary>
	''' <param name="configuration">The configuration of the report to print.</param>
	''' <param name="simpleDialog">True to show only the printer and
	''' the report layout options; false to show all options.</param>
	Private Sub Initialize(ByVal configuration As ReportConfiguration, ByVal simpleDialog As Boolean)
		Dim defaultPrinterSettings As New PrinterSettings
		For Each printerName As String In PrinterSettings.InstalledPrinters
			_printerComboBox.Items.Add(printerName)
		Next
		' A new PrinterSettings refers to the default printer. Setting Text selects its entry,
		' which raises SelectedValueChanged and starts the status timer.
		If (defaultPrinterSettings.IsDefaultPrinter) Then
			_printerComboBox.Text = defaultPrinterSettings.PrinterName
		ElseIf (PrinterSettings.InstalledPrinters.Count > 0) Then
			_printerComboBox.SelectedIndex = 0
		Else
			' With no printers installed, nothing is selected and Verify refuses OK.
			_printerComboBox.SelectedIndex = -1
		End If

		For Each reportLayout As Global.Solrato.Windows.Forms.ReportControl.ReportData.rdReportLayoutItem In Global.Solrato.Windows.Forms.ReportControl.ReportData.DataManager.Instance.ReportLayouts
			_reportLayoutComboBox.Items.Add(reportLayout)
		Next
		If (_reportLayoutComboBox.Items.Count > 0) Then
			' Setting Text selects the item whose text matches the saved layout name. When none
			' matches, SelectedIndex stays -1 and the next line falls back to the first layout.
			_reportLayoutComboBox.Text = configuration.ReportLayoutName
			_reportLayoutComboBox.SelectedIndex = Math.Max(_reportLayoutComboBox.SelectedIndex, 0)
		Else
			_reportLayoutComboBox.SelectedIndex = -1
		End If

		If (simpleDialog) Then
			' Shrinks the form by the gap from the layout group to the OK button, 432 - 200 = 232
			' pixels. The buttons are anchored to the bottom, so they move up with it.
			Me.Height = (Me.Height - (_okButton.Top - _reportLayoutGroupBox.Top))
			_reportLayoutGroupBox.Enabled = False
			_reportLayoutGroupBox.Visible = False
			_reportSectionsGroupBox.Enabled = False
			_reportSectionsGroupBox.Visible = False
		Else
			If (_reportLayoutComboBox.Items.Count = 1) Then
				' With only one layout there is nothing to choose. Shrinking by 288 - 200 = 88
				' pixels lets the bottom-anchored sections group and buttons move up into the
				' hidden layout group's place.
				Me.Height = (Me.Height - (_reportSectionsGroupBox.Top - _reportLayoutGroupBox.Top))
				_reportLayoutGroupBox.Enabled = False
				_reportLayoutGroupBox.Visible = False
			End If
		End If

		Dim reportSection As ReportSectionItem
		For Each reportSection In configuration.ReportSections
			_reportSectionsCheckedListBox.Items.Add(reportSection, reportSection.IncludedByDefault)
		Next
	End Sub

	''' <summary>
	''' When the printer changes, update the status, type, where, and comment
	''' labels; start the timer for the printer status.
	''' </summary>
	Private Sub _printerComboBox_SelectedValueChanged( _
		  ByVal sender As Object, ByVal e As EventArgs _
		  ) Handles _printerComboBox.SelectedValueChanged

		Try
			If (_printerComboBox.SelectedIndex >= 0) Then
				_printerStatus.ChangePrinter(_printerComboBox.Text)
				' Refreshes the labels at once instead of waiting up to 500 ms for the first tick.
				_printerStatusTimer_Tick(Nothing, Nothing)
				_printerStatusTimer.Start()
			Else
				_printerStatusTimer.Stop()
			End If
		Catch ex As Exception
			Global.Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Handles the OK button's Click event.
	''' </summary>
	Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
		  Handles _okButton.Click

		Try
			If (Not Verify()) Then
				Return
			End If
			' On a modal form, setting DialogResult closes it. The OK button has no DialogResult
			' of its own, so the dialog stays open whenever Verify fails.
			Me.DialogResult = DialogResult.OK
		Catch ex As Exception
			Global.Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Verify the selected options.
	''' </summary>
	Private Function Verify() As Boolean
		If (_printerComboBox.SelectedIndex = -1) Then
			MessageDialogBox.ShowDialog("Solrato", "Select a printer.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			_printerComboBox.Focus()
			Return False
		End If
		If (_reportLayoutComboBox.SelectedIndex = -1) Then
			_reportLayoutComboBox.Focus()
			MessageDialogBox.ShowDialog("Solrato", "Select a report section layout.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Return (False)
		End If
		' In the simple dialog this list is hidden, so at least one section must be
		' IncludedByDefault or OK is always refused.
		If (_reportSectionsCheckedListBox.CheckedItems.Count = 0) Then
			_reportSectionsCheckedListBox.Focus()
			MessageDialogBox.ShowDialog("Solrato", "At least one report section must be printed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Return False
		End If
		Return (True)
	End Function

	''' <summary>
	''' Handles the Cancel button's Click event.
	''' </summary>
	Private Sub _cancelButton_Click( _
		  ByVal sender As Object, ByVal e As EventArgs _
		  ) Handles _cancelButton.Click

		Try
			Me.DialogResult = DialogResult.Cancel
		Catch ex As Exception
			Global.Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' On each timer tick, if the dialog is visible, update
	''' the printer's status, type, where, and comment.
	''' </summary>
	Private Sub _printerStatusTimer_Tick( _
		  ByVal sender As Object, ByVal e As EventArgs _
		  ) Handles _printerStatusTimer.Tick

		Try
			' Selection changes made in Initialize happen before ShowDialog, while the form is
			' hidden. Those refreshes are skipped, and the labels first fill on the first timer
			' tick.
			If Not (Me.Visible) Then
				Return
			End If
			_statusLabel.Text = _printerStatus.Status
			_typeLabel.Text = _printerStatus.DriverName
			_whereLabel.Text = _printerStatus.PortName
			_commentLabel.Text = _printerStatus.Comment
		Catch ex As Exception
			Global.Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' When the dialog is closing, stop the timer.
	''' </summary>
	Private Sub SelectPrinterDialog_Closing( _
		  ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs _
		  ) Handles Me.Closing

		Try
			_printerStatusTimer.Stop()
		Catch ex As Exception
			Global.Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	''' <summary>
	''' Handles the Help button's Click event.
	''' </summary>
	Private Sub _helpButton_Click( _
		  ByVal sender As Object, ByVal e As EventArgs _
		  ) Handles _helpButton.Click

		Try
			_reportManager.DoDisplayHelpTopic(Me, HelpButtons.SelectPrinterDialog)
		Catch ex As Exception
			Global.Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub
#End Region

End Class
