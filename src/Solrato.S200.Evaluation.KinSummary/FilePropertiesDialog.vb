' Builds RTF descriptions of a kinetics summary file and of each evaluation file it holds, then
' either shows them in a modal dialog with an editable notebook or writes them into a report
' variable. DoModal fills the summary box, the notebook box and one tab per evaluation file, and
' on OK copies the notebook text back into the KineticData. PrintFileProperties puts the same
' content into one RichTextBox by appending sections in call order, then hands the RTF to the
' report. Summary-file details come from the disk and from a key=value environment string;
' evaluation-file details come from fixed paths in each file's XML.
Imports System.IO
Imports System.IO.Path
Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.[Shared]
Imports Solrato.XmlManagement
Imports Solrato.Help
Imports Solrato.Windows.Forms.ReportControl

Partial Friend Class FilePropertiesDialog

	''' <summary>
	''' Private, so the only way to get an instance is DoModal.
	''' </summary>
	Private Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

    Friend Shared Function DoModal(ByVal parent As Form, ByVal kinData As KineticData, _
            ByVal filename As String) As DialogResult
        ' All content is set before ShowDialog, so the dialog opens fully populated.
        Dim dlg As New FilePropertiesDialog

        dlg._evaluationFilePropertiesRTFTextBox.Rtf = KineticSummaryFileProperties(kinData.Environment, filename)
        dlg._notebookTextBox.Text = kinData.Notebook
        dlg.CreateEvalFilePropertiesTabs(kinData)

        dlg.Icon = parent.Icon
        dlg.StartPosition = FormStartPosition.CenterParent
        dlg.Text = "Properties"
        ' The notebook is written back only on OK, so cancelling leaves kinData untouched. Empty
        ' text is stored as Nothing, which makes PrintFileProperties leave out its Notebook
        ' section.
        If dlg.ShowDialog(parent) = DialogResult.OK Then
            If dlg._notebookTextBox.Text.Length > 0 Then
                kinData.Notebook = dlg._notebookTextBox.Text
            Else
                kinData.Notebook = Nothing
            End If
        End If
        ' The result is read before Dispose because the dialog is discarded here, and the caller
        ' only receives this value.
        Dim result As DialogResult = dlg.DialogResult
        dlg.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Each Append helper first moves the caret to the end of the text, so sections appear in the
    ''' order they are called: summary, optional notebook, then each evaluation file.
    ''' </summary>
    Friend Shared Sub PrintFileProperties(ByVal kinData As KineticData, ByVal fileName As String, _
            ByVal e As Windows.Forms.ReportControl.PrepareReportSectionEventArgs, ByVal variableName As String)
        'Notebook is only added if there is one

        Dim rtfBox As New RichTextBox
        rtfBox.Rtf = KineticSummaryFileProperties(kinData.Environment, fileName)

        If kinData.Notebook IsNot Nothing Then
            AppendHeader(rtfBox, "Notebook")
            AppendText(rtfBox, kinData.Notebook)
        End If

        ' With one file the heading has no number. With three files the headings are "Evaluation
        ' File 1" to "Evaluation File 3". With zero files the loop does not run.
        Dim onlyOneEvalfile As Boolean = (kinData.Files = 1)

        For i As Integer = 0 To kinData.Files - 1
            If onlyOneEvalfile = True Then
                AppendHeader(rtfBox, "Evaluation File")
            Else
                AppendHeader(rtfBox, "Evaluation File " & (i + 1))
            End If
            AppendRtf(rtfBox, EvaluationFileProperties(kinData.FileProperties(i)))
        Next

        ' The RTF is read out before the temporary box is disposed.
        e.Variables.SetVariable(variableName, rtfBox.Rtf)
        rtfBox.Dispose()

    End Sub

    ''' <summary>
    ''' Adds one read-only tab per evaluation file. Layout is suspended while the pages are added
    ''' and resumed once afterwards.
    ''' </summary>
    Private Sub CreateEvalFilePropertiesTabs(ByVal kinData As KineticData)

        _tabControl.SuspendLayout()
        Dim onlyOneEvalfile As Boolean = (kinData.Files = 1)
        For i As Integer = 0 To kinData.Files - 1
            Dim rtfBox As New RichTextBox
            rtfBox.Dock = DockStyle.Fill
            rtfBox.Rtf = EvaluationFileProperties(kinData.FileProperties(i))
            rtfBox.ReadOnly = True

            Dim tp As New TabPage
            tp.Controls.Add(rtfBox)

            If onlyOneEvalfile Then
                tp.Text = "Evaluation File"
            Else
                tp.Text = "Evaluation File " & (i + 1)
            End If

            _tabControl.TabPages.Add(tp)
        Next

        _tabControl.ResumeLayout()
    End Sub

    ' Returns the file properties for the kinetic summary file as RTF code
    Private Shared Function KineticSummaryFileProperties(ByVal environment As String, ByVal fileName As String) As String

        Dim gen As New RTFGenerator

        gen.AddItemHeader("Kinetics Summary File")

        ' With no environment string, every section shows "N/A" and the file on disk is never
        ' touched.
        If environment Is Nothing Then
            gen.AddItem("Name", "N/A")
        Else
            gen.AddItem("Name", GetFileName(fileName))
            gen.AddItem("Path", GetDirectoryName(fileName))

            ' If FileInfo fails, for example because the file is missing, the Size and Created
            ' rows are skipped but the rest is still generated. The format uses literal spaces as
            ' group separators, so 1234567 becomes "1 234 567" after Trim removes the leading
            ' spaces, and a size of 0 becomes an empty string because # shows no digit for zero.
            Try
                Dim fi As New FileInfo(fileName)
                gen.AddItem("Size", fi.Length.ToString("### ### ### ###").Trim())
                gen.AddItem("Created", fi.CreationTime.ToString())
            Catch ex As Exception
                ' Can't touch this...
            End Try
        End If

        gen.AddItemHeader("User Information")
        If environment Is Nothing Then
            gen.AddItem("Performed By", "N/A")
        Else
            gen.AddItem("Performed By", FixNAString(GetEnvironmentString(environment, "UserName")))
        End If

        gen.AddItemHeader("Created With Software")

        If environment Is Nothing Then
            gen.AddItem("Name", "N/A")
        Else
            gen.AddItem("Name", FixNAString(GetEnvironmentString(environment, "Application")))
            gen.AddItem("Version", FixNAString(GetEnvironmentString(environment, "Version")))
        End If

        Return gen.GetRTF()
    End Function

    ' Returns the file properties for an evaluation file as RTF code
    Private Shared Function EvaluationFileProperties(ByVal filePropertiesAsXml As String) As String

        Dim gen As New RTFGenerator

        Dim xsx As New XmlSection(filePropertiesAsXml)
        gen.AddItemHeader("Evaluation")
        gen.AddItem("Name", xsx.GetString("/FileProperties/EvalFileProperties/EvaluationFile/Name"))
        gen.AddItem("Path", xsx.GetString("/FileProperties/EvalFileProperties/EvaluationFile/Path"))
        ' Unlike the other fields, Size is not passed through FixNAString, and CLng needs numeric
        ' text here.
        gen.AddItem("Size", CLng(xsx.GetString("/FileProperties/EvalFileProperties/EvaluationFile/Size")).ToString("### ### ### ###").Trim())

        gen.AddItemHeader("User Information")
        Dim userName As String = xsx.GetString("/FileProperties/EvalFileProperties/UserInformation/PerformedBy")
        gen.AddItem("Performed By", FixNAString(userName))

        gen.AddItemHeader("Created With Software")
        Dim appName As String = xsx.GetString("/FileProperties/EvalFileProperties/CreatedWithSoftware/Name")
        gen.AddItem("Name", FixNAString(appName))
        Dim version As String = xsx.GetString("/FileProperties/EvalFileProperties/CreatedWithSoftware/Version")
        gen.AddItem("Version", FixNAString(version))

        'Notebook
        Dim notebook As String = xsx.GetString("/FileProperties/EvalFileProperties/Notebook")
        ' The Notebook block is added only when the XML has non-empty notebook text.
        If Not String.IsNullOrEmpty(notebook) Then
            gen.AddText("Notebook", notebook)
        End If

        Return gen.GetRTF()
    End Function

    ''' <summary>
    ''' Turns Nothing or empty into "N/A", so no row is ever blank. GetEnvironmentString returns
    ''' Nothing when a key is absent.
    ''' </summary>
    Private Shared Function FixNAString(ByVal str As String) As String
        If String.IsNullOrEmpty(str) Then
            Return "N/A"
        Else
            Return str
        End If
    End Function

    ' Locates an environment string of the type environment\nUserName=value\n and returns the value (environment, "UserName")
    Private Shared Function GetEnvironmentString(ByVal environment As String, ByVal key As String) As String

        ' Example: for environment "UserName=abc" & vbLf & "…" and key "UserName", l is 9, i is 0
        ' and j is 12, so Substring(9, 3) gives "abc". The match is the first occurrence of key=
        ' anywhere in the string, not only at a line start.
        Dim l As Integer = key.Length + 1
        Dim i As Integer = environment.IndexOf(key + "=")

        If i <> -1 Then
            Dim j As Integer = environment.IndexOf(Microsoft.VisualBasic.vbLf, i)
            If j <> -1 Then
                Return environment.Substring(i + l, j - (i + l))
            Else
                ' This is the last section, read to the end of the string 
                Return environment.Substring(i + l)
            End If
        End If
        Return Nothing
    End Function

    Private Shared Sub AppendHeader(ByVal rtf As System.Windows.Forms.RichTextBox, ByVal header As String)
        ' A zero-length selection at the end makes SelectedText insert there. Bold is set before
        ' the insert and Regular after it, so the next appended text is not bold. The size is
        ' parsed with the invariant culture, so a decimal resource value parses the same in every
        ' locale.
        rtf.Select(rtf.TextLength, 0)
        rtf.SelectionFont = New Font(My.Resources.RTF_FONT_NAME, Single.Parse( _
                                     My.Resources.RTF_FONT_SIZE, System.Globalization.NumberStyles.Any, _
                                     System.Globalization.NumberFormatInfo.InvariantInfo), FontStyle.Bold)
        rtf.SelectedText = vbNewLine & header & vbNewLine
        rtf.SelectionFont = New Font(My.Resources.RTF_FONT_NAME, Single.Parse( _
                                     My.Resources.RTF_FONT_SIZE, System.Globalization.NumberStyles.Any, _
                                     System.Globalization.NumberFormatInfo.InvariantInfo), FontStyle.Regular)
    End Sub

    Private Shared Sub AppendText(ByVal rtf As System.Windows.Forms.RichTextBox, ByVal text As String)
        rtf.Select(rtf.TextLength, 0)
        rtf.SelectionFont = New Font(My.Resources.RTF_FONT_NAME, Single.Parse( _
                                                     My.Resources.RTF_FONT_SIZE, System.Globalization.NumberStyles.Any, _
                                                     System.Globalization.NumberFormatInfo.InvariantInfo), FontStyle.Regular)
        rtf.SelectedText = text + vbNewLine
    End Sub

    Private Shared Sub AppendRtf(ByVal rtf As System.Windows.Forms.RichTextBox, ByVal text As String)
        rtf.Select(rtf.TextLength, 0)
        ' SelectedRtf inserts the fragment at the end and keeps the fragment's own formatting.
        rtf.SelectedRtf = text
    End Sub

    ''' <summary>
    ''' Wired to the Cancel button. On a modal form, setting DialogResult closes it, and DoModal
    ''' then skips the notebook write-back.
    ''' </summary>
    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles _cancelButton.Click
        Try
            ' This will close the dialog too
            DialogResult = DialogResult.Cancel

        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' This will close the dialog too
            DialogResult = DialogResult.OK

        Catch ex As System.Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles _helpButton.Click
        Try
			' The topic name is built in HelpManager by prefixing the enum text.
			ShowHelpTopic(Me, HelpTopic.FileProperties)

		Catch ex As System.Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
    End Sub

End Class
