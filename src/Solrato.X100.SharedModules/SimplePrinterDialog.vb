' Modal dialog that lets the user pick one installed printer by name. DoModal shows a message and
' returns Cancel when no printer is installed. Otherwise it fills the combo box through
' InitializePrinters and shows the form centred on the parent. It writes the combo text back
' through the ByRef argument only when the result is OK.
Imports System.Drawing.Printing
Imports Solrato.Windows.Forms
Partial Public Class SimplePrinterDialog

    ''' <summary>
    ''' Private, so instances are only created inside DoModal, which also disposes them.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Shared Function DoModal(ByVal parent As Form, ByRef printerName As String) As DialogResult
        If PrinterSettings.InstalledPrinters.Count = 0 Then
            MessageDialogBox.ShowDialog(parent, "No printers installed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return DialogResult.Cancel
        End If

        Using dialog As New SimplePrinterDialog
        dialog.InitializePrinters()

        dialog.Icon = parent.Icon
        dialog.StartPosition = FormStartPosition.CenterParent
        dialog.ShowDialog(parent)
        If dialog.DialogResult = DialogResult.OK Then
            ' On any result other than OK, the caller's printerName keeps its previous value.
            printerName = dialog._printersComboBox.Text
        End If
        Return dialog.DialogResult
        End Using
    End Function

    Private Sub InitializePrinters()
        ' Get the default for later selection
        Dim defaultPrinter As New PrinterSettings
        For Each printerName As String In PrinterSettings.InstalledPrinters
            _printersComboBox.Items.Add(printerName)
        Next

        ' A new PrinterSettings refers to the system default printer, so that printer is
        ' preselected when it is the default. Otherwise the first installed printer is selected.
        If defaultPrinter.IsDefaultPrinter Then
            _printersComboBox.Text = defaultPrinter.PrinterName
        ElseIf PrinterSettings.InstalledPrinters.Count > 0 Then
            _printersComboBox.SelectedIndex = 0
        Else
            _printersComboBox.SelectedIndex = -1
            _okButton.Enabled = False
        End If
    End Sub

End Class
