' Lets a user pick one of the installed printers and shows live details of the chosen one.
' Initialize fills the combo box, preselects the default printer or else the first, and starts a
' 500 ms timer. Each selection change builds a PrinterStatus for that name, and each tick copies
' its status, driver, port and comment into the labels. Verify should pass before SelectedPrinter
' is used, and the timer stops on a status error or on window message 130.
Imports System.Drawing.Printing
Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms.ReportControl

Public Class SelectPrinterControl
    Inherits System.Windows.Forms.UserControl

    #Region "constructors"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region


    #Region "attributes"

    Private _status As PrinterStatus
    Dim WithEvents _timer As System.Windows.Forms.Timer
    Private _applicationName As String
    Private _NO_PRINTERS_INSTALLED As String = "No printers installed"

    #End Region

    #Region "properties"

    #End Region

    #Region "public methods"

    ''' <summary>
    ''' Must be called once before use. It sets the title for Verify's message boxes, and with
    ''' boldHeader the group caption becomes bold 9.25 pt while each child control stays regular
    ''' 8.25 pt.
    ''' </summary>
    Public Sub Initialize(ByVal applicationName As String, Optional ByVal boldHeader As Boolean = False)
        _applicationName = applicationName
        If boldHeader = True Then
            Dim boldFont As Font = New Font("Microsoft Sans Serif", 9.25!, _
                   FontStyle.Bold)
            Dim regularFont As Font = New Font("Microsoft Sans Serif", 8.25!, _
                    FontStyle.Regular, GraphicsUnit.Point, ((CType(0, Byte))))
            _groupBox.Font = boldFont
            For Each control As Control In _groupBox.Controls
                control.Font = regularFont
            Next
        End If
        ' A new PrinterSettings refers to the system default printer, so IsDefaultPrinter shows
        ' whether a default exists and PrinterName gives its name.
        Dim p As New PrinterSettings()
        If PrinterSettings.InstalledPrinters.Count = 0 Then
            ' DropDown style lets the placeholder text show, which a DropDownList would not, and
            ' disabling the group blocks any choice.
            _printerComboBox.DropDownStyle = ComboBoxStyle.DropDown
            _printerComboBox.Text = _NO_PRINTERS_INSTALLED
            _groupBox.Enabled = False
        Else
            _printerComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            For Each printer As String In PrinterSettings.InstalledPrinters
                _printerComboBox.Items.Add(printer)
            Next
            If p.IsDefaultPrinter Then
                ' Setting Text selects the matching item and raises SelectedIndexChanged before
                ' _timer exists, which is why that handler checks it for Nothing.
                _printerComboBox.Text = p.PrinterName
            Else
                _printerComboBox.SelectedIndex = 0
            End If
            _status = New PrinterStatus(_printerComboBox.Text)
        End If
        _timer = New System.Windows.Forms.Timer()
        _timer.Interval = 500
        _timer.Start()
    End Sub

    Public Function Verify() As Boolean
        ' This check comes first because with no printers the index is also -1, so the user gets
        ' the more specific message.
        If _printerComboBox.Text = _NO_PRINTERS_INSTALLED Then
            _printerComboBox.Focus()
            MessageBox.Show("No printers installed.", _applicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If _printerComboBox.SelectedIndex = -1 Then
            _printerComboBox.Focus()
            MessageBox.Show("No printer selected.", _applicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    #End Region

    #Region "private methods"

    Public ReadOnly Property SelectedPrinter() As String
        Get
            ' Returns an empty string rather than the placeholder, so callers never receive it as
            ' a printer name.
            If _printerComboBox.SelectedIndex = -1 OrElse _printerComboBox.SelectedItem.ToString = _NO_PRINTERS_INSTALLED Then
                Return ""
            Else
                Return _printerComboBox.SelectedItem.ToString
            End If
        End Get
    End Property

    Private Sub _printerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _printerComboBox.SelectedIndexChanged
        'Gets called when you open combobox drop down list too!
        Try
            If _printerComboBox.SelectedItem.ToString = _NO_PRINTERS_INSTALLED Then
                _status = Nothing
            Else
                _status = New PrinterStatus(_printerComboBox.SelectedItem.ToString)
            End If
            ' A status read that failed stopped the timer; a new choice starts it again.
            If Not _timer Is Nothing Then _timer.Start()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timer.Tick
        Try
            If _status Is Nothing = False Then
                _statusLabel.Text = _status.Status
                _typeLabel.Text = _status.DriverName
                _whereLabel.Text = _status.PortName
                _commentLabel.Text = _status.Comment
            End If
        Catch ex As Exception
            ' Stopped until another printer is chosen, so a status that keeps failing shows one
            ' dialog, not one every tick.
            _timer.Stop()
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Polling stops once this message arrives, so no later tick runs, and the message still
        ' reaches the base handler.
        If 130 = m.Msg AndAlso Not (_timer Is Nothing) Then
            _timer.Stop()
        End If
        MyBase.WndProc(m)
    End Sub

    #End Region

End Class
