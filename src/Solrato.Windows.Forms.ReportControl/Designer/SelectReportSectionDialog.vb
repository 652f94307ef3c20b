' Lets the user pick one section layout of a report layout and edit it in the ListLabel designer.
' DoModal fills the list box from SectionLayouts and shows the dialog. The two design buttons and
' a double-click all call Design, which passes the selected section through a temp file. Design
' writes the section to the file, sets an A4, zero-margin printer in it and opens the designer on
' it. It then reads the saved file back into the section. The ListLabel instance is created on
' first design, reused for later ones and disposed once the dialog closes. While the designer
' runs, its DefineVariables and DefineFields events look up the selected section's parameters
' through DataManager.
Imports Solrato.Windows.Forms.ReportControl.ReportData
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Designer
    Friend Class SelectReportSectionDialog

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        ''' <summary>
        ''' Returns the dialog's DialogResult even when an exception was caught and shown, so
        ''' callers get a result in both cases.
        ''' </summary>
        Friend Function DoModal(ByVal parent As Form, ByVal reportLayout As rdReportLayoutItem) As DialogResult
            Try
                Me._reportLayout = reportLayout
                Dim sectionLayout As rdReportSectionLayoutItem
                For Each sectionLayout In reportLayout.SectionLayouts.Values
                    Me._reportSectionsListBox.Items.Add(sectionLayout)
                Next sectionLayout

                Me.StartPosition = FormStartPosition.CenterParent
                Me.Icon = parent.Icon
                Me.ShowDialog(parent)
                ' _ll exists only if Design ran at least once, and it stays alive across designs
                ' so its event handlers keep working until the dialog closes.
                If Not Me._ll Is Nothing Then
                    Me._ll.Dispose()
                    Me._ll = Nothing
                End If
            Catch ex As Exception
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            End Try
            Return Me.DialogResult
        End Function

        ''' <summary>
        ''' Declared WithEvents so the Handles clauses below receive the designer's DefineVariables,
        ''' DefineFields and SelectMenu callbacks.
        ''' </summary>
        Private WithEvents _ll As combit.ListLabel14.ListLabel
        Private _reportLayout As rdReportLayoutItem

        Private Sub _designSectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _designSectionButton.Click
            Me.Design(False)
        End Sub

        ''' <summary>
        ''' reset True forces the template choice even when the section already has a layout; False
        ''' asks for a template only when the layout is empty.
        ''' </summary>
        Private Sub Design(ByVal reset As Boolean)
            ' Created before the Try so the Finally block removes it on every path, including the
            ' early Exit Sub returns.
            Dim tempFileName As String = Path.GetTempFileName()
            Try
                If Me._ll Is Nothing Then
                    Me._ll = New combit.ListLabel14.ListLabel
                End If

                ' With nothing selected the method returns without opening the designer.
                Dim reportSectionLayout As rdReportSectionLayoutItem = CType(Me._reportSectionsListBox.SelectedItem, rdReportSectionLayoutItem)
                If reportSectionLayout Is Nothing Then
                    Exit Sub
                End If
                ' For example, an empty layout with reset False still asks for a template.
                ' Cancelling the template dialog returns before SetLayout, so the section keeps
                ' its old layout.
                If reportSectionLayout.Layout.Length = 0 Or reset Then
                    Dim defaultTemplateFileName As String = ""
                    Using pasteTemplate As New EmptyTemplateDialogBox
                        If pasteTemplate.DoModal(Me, defaultTemplateFileName) <> DialogResult.OK Then
                            Exit Sub
                        End If
                    End Using

                    reportSectionLayout.SetLayout(defaultTemplateFileName)
                End If

                ' The designer edits files, not in-memory data, so the layout is copied out here
                ' and read back after the designer closes.
                reportSectionLayout.WriteLayoutToFile(tempFileName)

                ' Opens tempFileName directly as a List project, without the file-selection
                ' dialog.
                Me._ll.AutoFileAlsoNew = False
                Me._ll.AutoProjectType = combit.ListLabel14.LlProject.List
                Me._ll.AutoShowSelectFile = False
                Me._ll.AutoDesignerFile = tempFileName

                Dim settings As New PrinterSettings

                ' Without a valid default printer the exception is caught below and shown instead
                ' of opening the designer.
                If Not settings.IsValid Then
                    Throw New PrepareReportException(PrepareReportExceptionType.InvalidPrinterSelection)
                End If

                ' Takes the first A4 size the printer reports; if it reports none, the default
                ' paper size stays.
                Dim pageSetup As PageSettings = settings.DefaultPageSettings
                For Each size As PaperSize In settings.PaperSizes
                    If size.Kind = PaperKind.A4 Then
                        pageSetup.PaperSize = size
                        Exit For
                    End If
                Next size
                ' Reads the orientation from the layout just written, so this must follow
                ' WriteLayoutToFile.
                pageSetup.Landscape = ([Global].GetPageOrientationFromLstFile(tempFileName) = combit.ListLabel14.LlOrientation.Landscape)

                pageSetup.Margins.Bottom = 0
                pageSetup.Margins.Top = 0
                pageSetup.Margins.Left = 0
                pageSetup.Margins.Right = 0

                ' Mono has no GetHdevmode, but there DefaultPageSettings is one object that already
                ' holds the settings above.
                Try
                    ' GetHdevmode returns global memory holding pageSetup's values. SetHdevmode
                    ' copies them into settings, and FreeHGlobal releases the memory even if that
                    ' copy throws.
                    Dim hDevMode As IntPtr = settings.GetHdevmode(pageSetup)
                    Try
                        settings.SetHdevmode(hDevMode)
                    Finally
                        Marshal.FreeHGlobal(hDevMode)
                    End Try
                Catch ex As NotImplementedException
                End Try

                ' Stores the adjusted printer settings in the project file before the designer
                ' opens it.
                Me._ll.Core.LlSetPrinterInPrinterFile(combit.ListLabel14.LlProject.List, tempFileName, settings)

                Me._ll.Design(Nothing, Me, "SOLRATO Report Designer", combit.ListLabel14.LlProject.List, tempFileName, False)

                ' Reading back after Design returns picks up whatever the designer saved into the
                ' temp file.
                reportSectionLayout.ReadLayoutFromFile(tempFileName)
            Catch ex As Exception
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
            Finally
                ' Deletes the temp file whether designing succeeded, failed or exited early.
                [Global].DeleteLLFiles(tempFileName)
            End Try
        End Sub

        Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
            Try
                ' Setting DialogResult closes the modal dialog and ends ShowDialog in DoModal.
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Parameters are keyed by the Name of the currently selected section. PageNumberOffset and
        ''' TotalNumberOfPages are given fixed values so the designer knows them.
        ''' </summary>
        Private Sub _ll_DefineVariables(ByVal sender As Object, ByVal e As combit.ListLabel14.DefineElementsEventArgs) Handles _ll.DefineVariables
            Try
                Dim manager As DataManager = DataManager.Instance
                Me._ll.Core.LlDefineVariable("PageNumberOffset", "11")
                Me._ll.Core.LlDefineVariable("TotalNumberOfPages", "22")

                Dim reportSectionParameters As rdReportSectionParameters = manager.GetReportSectionParameters(CType(Me._reportSectionsListBox.SelectedItem, rdReportSectionLayoutItem).Name)
                Dim variable As VariableItem
                For Each variable In reportSectionParameters.Variables
                    variable.DefineVariable(Me._ll, True)
                Next variable
            Catch ex As Exception
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            End Try
        End Sub
        ''' <summary>
        ''' Fields come from ColumnVariables, while DefineVariables uses Variables, so each set
        ''' appears in the designer under its own kind.
        ''' </summary>
        Private Sub _ll_DefineFields(ByVal sender As Object, ByVal e As combit.ListLabel14.DefineElementsEventArgs) Handles _ll.DefineFields
            Try
                Dim manager As DataManager = DataManager.Instance
                Dim reportSectionParameters As rdReportSectionParameters = manager.GetReportSectionParameters(CType(Me._reportSectionsListBox.SelectedItem, rdReportSectionLayoutItem).Name)
                Dim variable As VariableItem
                For Each variable In reportSectionParameters.ColumnVariables
                    variable.DefineField(Me._ll, True)
                Next variable
            Catch ex As Exception
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            End Try
        End Sub
        ''' <summary>
        ''' Only warns; the Save As action itself is not cancelled.
        ''' </summary>
        Private Sub _ll_SelectMenu(ByVal sender As Object, ByVal e As combit.ListLabel14.SelectMenuEventArgs) Handles _ll.SelectMenu
            Const SAVE_AS_MENU_ID As Integer = 515

            If e.MenuID = SAVE_AS_MENU_ID Then
                MessageDialogBox.ShowDialog("CAUTION! Performing a ""Save As"" during editing of a report section will discard any changes made to the report section in the BRP-file since the last save!" & vbLf & vbLf & "A ""Save As"" is only useful when saving report section templates for personal use!", _
                  MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub

        ''' <summary>
        ''' Discards the current layout in favour of a newly chosen template.
        ''' </summary>
        Private Sub _designFromScratchSectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _designFromScratchSectionButton.Click
            Me.Design(True)
        End Sub

        Private Sub _reportSectionsListBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _reportSectionsListBox.DoubleClick
            Me.Design(False)
        End Sub
    End Class
End Namespace
