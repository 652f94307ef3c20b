' Shows a preview of an evaluation method with its file name, and lets the user close it as OK,
' Cancel or Retry (the Browse button) for the caller to act on. It can also print the preview.
' Printing asks for a report name, then builds a report manager just for that job. While the
' report prints, a handler fills the page-header variables from the file name and a print time
' captured just before. Any exception from the buttons or the print handler is shown in the shared
' exception dialog instead of propagating.
Option Explicit On
Option Strict On

Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms.ReportControl

Friend Class OpenEvalMethodDialog

#Region "Constructor"
    ''' <summary>
    ''' Private, so outside code must use the three-argument constructor, which also fills the
    ''' preview and report-directory fields.
    ''' </summary>
    Private Sub New()
        InitializeComponent()

    End Sub
#End Region

#Region "Properties"


#End Region

#Region "Construction"
    Friend Sub New(ByVal fileName As String, ByVal previewText As String, ByVal reportDirectory As String)
        InitializeComponent()
        ' The edit box is the only store of the file name; the user may change it before closing.
        Me._ctrlEditEvaluationMethod.Text = fileName

        ' Kept here until Load copies it into the preview box; printing also sends it as the
        ' report body.
        Me._previewText = previewText

        Me._reportDirectory = reportDirectory
    End Sub
#End Region

#Region "Fields"

    Protected _previewText As String

#End Region

#Region "PUBLIC Interface"

    ''' <summary>
    ''' Reads the edit box live, so callers get any edits the user made, even after the dialog
    ''' closed.
    ''' </summary>
    Friend ReadOnly Property FileName() As String
        Get
            Return Me._ctrlEditEvaluationMethod.Text
        End Get
    End Property

#End Region

#Region "Form EventHandlers"

    Private Sub OpenEvalMethodDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me._previewTextBox.Text = Me._previewText
    End Sub

#End Region

#Region "UI EventHandlers"

    Private Sub _ctrlBtnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ctrlBtnApply.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _ctrlBtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ctrlBtnCancel.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Browse closes the dialog with Retry, so the caller can tell a browse request apart from OK
    ''' and Cancel.
    ''' </summary>
    Private Sub _ctrlBtnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ctrlBtnBrowse.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Retry
            Me.Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _ctrlBtnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ctrlBtnHelp.Click
        Try
            Util.ShowHelpTopic(Me, Util.HelpTopic.ApplyEvalMethod)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _ctrlBtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ctrlBtnPrint.Click

        Dim reportNameToPrint As String = ""

        Try
            Dim printEvalMethodDlg As New PrintEvaluationMethodDialog
            ' If the name dialog is not confirmed, nothing is created and the method returns.
            If printEvalMethodDlg.DoModal(Me, reportNameToPrint) <> System.Windows.Forms.DialogResult.OK Then
                Return
            End If
            ' A new manager is made for each print and disposed in the Finally below, even if
            ' printing throws.
            Me._reportManager = New ReportManager(Me._reportDirectory, False)
            Try
                ' create the report configuration
                Dim reportConfiguration As New ReportConfiguration
                reportConfiguration.AddReportSection("Evaluation Method", "Evaluation Method", Nothing, True)
                reportConfiguration.ReportLayoutName = "Default"

                ' set the print time
                Me._printTime = DateTime.Now
                ' The handler is attached only for this PrintReport call and removed in the inner
                ' Finally, so no subscription outlives the job.
                AddHandler Me._reportManager.PrepareReportSection, AddressOf Me.PrepareReportSection
                Try
                    Me._reportManager.PrintReport(Me, reportNameToPrint, reportConfiguration)
                Finally
                    RemoveHandler Me._reportManager.PrepareReportSection, AddressOf Me.PrepareReportSection
                End Try
            Finally
                Me._reportManager.Dispose()
                Me._reportManager = Nothing
            End Try
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub PrepareReportSection(ByVal sender As Object, ByVal e As PrepareReportSectionEventArgs)
        Try
            ' Only the leaf name is used, e.g. "C:\m\a.txt" gives "a.txt"; an empty or invalid
            ' path throws here, the error is shown, and no variables are set.
            Dim fileInfo As New System.IO.FileInfo(Me._ctrlEditEvaluationMethod.Text)
            e.Variables.SetVariable("PageHeader.FileName", fileInfo.Name)
            ' Uses the time captured before PrintReport, so every section of one print shows the
            ' same timestamp.
            e.Variables.SetVariable("PageHeader.PrintDateAndTime", Me._printTime.ToString())
            e.Variables.SetVariable("PageHeader.SoftwareName", "Solrato S200 Evaluation Software")
            e.Variables.SetVariable("PageHeader.SoftwareVer", S200EvalGlobal.applicationVersion_gb)
            e.Variables.SetVariable("PageHeader.InstrumentId", "N/A")
            e.Variables.SetVariable("PageHeader.Title", "Evaluation Method")
            e.Variables.SetVariable("PageHeader.FileIsDirty", "False")
            e.Variables.SetVariable("EvalMethodText", Me._previewText)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region "PRIVATE Members"

    ' Reference to the report manager
    Private _reportManager As ReportManager

    ''' <summary>
    ''' Set once by the constructor and passed to each ReportManager created for printing.
    ''' </summary>
    Private _reportDirectory As String
    Private _printTime As DateTime

#End Region

End Class
