Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation
Imports Solrato.ExceptionManagement

Partial Friend Class PrinterDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region " Fields - Constants "

    Private Const _IMG_IDX_UNCHECKED As Integer = 0
    Private Const _IMG_IDX_CHECKED As Integer = 1

#End Region

#Region " Constructor "

    Friend Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Methods - Internal "

    ''' <summary>
    ''' Owner must not be Nothing: its Icon is read and it parents the modal dialog.
    ''' </summary>
    Friend Function DoModal(ByVal owner As Form, ByRef printerName As String) As DialogResult

        ' initialize the select printer control
        _selectPrinterControl.Initialize("Solrato S200 Kinetics Summary Software", False)

        ' set owner's icon and start position
        Me.Icon = owner.Icon
        Me.StartPosition = FormStartPosition.CenterParent

        ' run the modal dialog
        If Me.ShowDialog(owner) <> System.Windows.Forms.DialogResult.OK Then
            ' On Cancel or close, printerName is left as the caller passed it; only OK assigns it.
            Return Me.DialogResult
        End If

        ' return the selected printer
        printerName = _selectPrinterControl.SelectedPrinter

        ' return the dialog result
        Return Me.DialogResult

    End Function

#End Region

#Region " Methods - Private "

    ''' <summary>
    ''' The printer check runs first, so when it fails the page-count message is never shown. All
    ''' five page boxes start checked, so zero pages happens only when the user clears them all.
    ''' </summary>
    Private Overloads Function Verify() As Boolean

        ' verify the select printer control
        If Not _selectPrinterControl.Verify Then
            Return False
        End If

        ' determine how many pages will be printed
        Dim count As Integer = 0

        If _filePropertiesCheckBox.Checked Then
            count += 1
        End If

        If _thumbnailsCheckBox.Checked Then
            count += 1
        End If

        If _dataTableCheckBox.Checked Then
            count += 1
        End If

        If _kakdPlotCheckBox.Checked Then
            count += 1
        End If
        If _kdPlotCheckBox.Checked Then
            count += 1
        End If


        ' If there are no pages to print then the count variable will still be 0
        If 0 = count Then
            MessageBox.Show("At least one page must be printed.", "Solrato S200 Kinetics Summary Software", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If


        ' all checks pass.
        Return True

    End Function

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' The OK button has no DialogResult of its own, so the dialog stays open unless Verify passes
    ''' and the result is set here.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click

        Try

            If Not Verify() Then
                ' validation failed
                Return
            End If

            ' initiate close
            Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Catch ex As Exception

            ' an unexpected error occurred
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)

        End Try

    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click

        Try

            ' show the help topic
            Solrato.S200.Evaluation.KinSummary.HelpManager.ShowHelpTopic(Me, HelpTopic.Print)

        Catch ex As System.Exception

            ' A help failure is reported but leaves the dialog open.
            ExceptionManager.Instance.ShowDialog(Me, ex)

        End Try

    End Sub

#End Region

End Class
