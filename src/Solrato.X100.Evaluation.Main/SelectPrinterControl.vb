Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Windows.Forms.ReportControl
Partial Friend Class SelectPrinterControl

	Public Sub New()
		MyBase.New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call
	End Sub

	''' <summary>
	''' Smiley printer status
	''' </summary>
	Private _status As PrinterStatus

	''' <summary>
	''' Update every 500 milliseconds
	''' </summary>
	Private WithEvents _timer As System.Windows.Forms.Timer

	''' <summary>
	''' Verify and SelectedPrinter compare against this text to recognize the no-printer state.
	''' </summary>
	Private _NO_PRINTERS_INSTALLED As String = "No printers installed"

	Public Sub Initialize(ByVal applicationName As String)

		_applicationName = applicationName

		Dim printerSettings As Drawing.Printing.PrinterSettings = New Drawing.Printing.PrinterSettings

		'enumerate printers
		If printerSettings.InstalledPrinters.Count = 0 Then
			' DropDown style lets Text show the placeholder, which is not a list item.
			_printerComboBox.DropDownStyle = ComboBoxStyle.DropDown
			_printerComboBox.Text = _NO_PRINTERS_INSTALLED
			_groupBox.Enabled = False
		Else
			_printerComboBox.DropDownStyle = ComboBoxStyle.DropDownList

			'fill print combo box
			Dim sPrinterName As String
			For Each sPrinterName In printerSettings.InstalledPrinters
				_printerComboBox.Items.Add(sPrinterName)
			Next

			' A new PrinterSettings refers to the default printer; setting Text selects its
			' entry in the list.
			If printerSettings.IsDefaultPrinter Then
				_printerComboBox.Text = printerSettings.PrinterName
			Else
				_printerComboBox.SelectedIndex = 0
			End If

			' Status exists only when printers are installed; the timer skips updates while it
			' is Nothing.
			Me._status = New PrinterStatus(_printerComboBox.Text)
		End If

		'intialise smiley printer status timer
		_timer = New System.Windows.Forms.Timer
		' Labels refresh twice a second.
		_timer.Interval = 500
		_timer.Start()
	End Sub

	Public Function Verify() As Boolean
		Dim valid As Boolean
		If _printerComboBox.Text = _NO_PRINTERS_INSTALLED Then
			_printerComboBox.Focus()
			MessageBox.Show("No printers installed.", _applicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			valid = False
		Else
			' Index stays -1 when no entry got selected, e.g. if the default printer name
			' matched no item.
			If _printerComboBox.SelectedIndex = -1 Then
				_printerComboBox.Focus()
				MessageBox.Show( _
				 "No printer selected.", _applicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				valid = False
			Else
				valid = True
			End If
		End If
		Return valid
	End Function

	Public ReadOnly Property SelectedPrinter() As String
		Get
			' Empty string means no usable printer.
			If _printerComboBox.SelectedIndex = -1 _
			  OrElse _printerComboBox.SelectedItem.ToString = _NO_PRINTERS_INSTALLED Then Return ""
			Return _printerComboBox.SelectedItem.ToString
		End Get
	End Property

#Region " Event Handlers "

	Private _applicationName As String

	Private Sub _printerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
		Handles _printerComboBox.SelectedIndexChanged
		Try
			If _printerComboBox.SelectedItem.ToString = _NO_PRINTERS_INSTALLED Then
				_status = Nothing
			Else
				_status = New PrinterStatus(_printerComboBox.SelectedItem.ToString)
			End If
			' A status read that failed stopped the timer; a new choice starts it again.
			If _timer IsNot Nothing Then _timer.Start()
		Catch ex As Exception
			' Exceptions, including from creating the status, go to a dialog instead of
			' escaping the handler.
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
		End Try
	End Sub

	''' <summary>
	''' Update snappy printer status text
	''' </summary>
	Private Sub _timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timer.Tick
		Try
			If _status IsNot Nothing Then
				_statusLabel.Text = _status.Status
				_typeLabel.Text = _status.DriverName
				_whereLabel.Text = _status.PortName
				_commentLabel.Text = _status.Comment
			End If
		Catch ex As Exception
			' Stopped until another printer is chosen, so a status that keeps failing shows one
			' dialog, not one every tick.
			_timer.Stop()
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
		End Try
	End Sub

	''' <summary>
	''' Stop the timer when window is closing
	''' </summary>
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		Const WM_NCDESTROY As Integer = &H82
		' WM_NCDESTROY is the last message the window gets; stopping here keeps Tick off
		' destroyed labels. _timer is Nothing if Initialize never ran.
		If (m.Msg = WM_NCDESTROY) AndAlso (_timer IsNot Nothing) Then
			_timer.Stop()
		End If
		MyBase.WndProc(m)

	End Sub


#End Region
End Class
