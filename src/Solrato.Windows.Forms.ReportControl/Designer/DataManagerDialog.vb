' Shows the report section definitions and report layouts held by the DataManager singleton in two
' tree views, and lets the user add, edit, delete and design them. DoModal sets the developer-only
' group box's visibility, fills both trees through Initialize, then shows the form modally. Each
' button handler takes the selected node's text as a name, looks the item up in
' DataManager.Instance, runs a child dialog or a confirmation, changes the shared collections
' directly, and then rebuilds the trees. Adding, renaming and deleting a section also updates the
' SectionLayouts entry keyed by that section name in every layout. Every handler except the
' code-generation one catches errors and shows them through ExceptionManager.
Imports Solrato.Windows.Forms.ReportControl.ReportData.DataManager
Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms.ReportControl.ReportData

Namespace Designer

#Region " Class DataManagerDialog"
''' <summary>
''' Dialog to set up report sections and layouts.
''' </summary>
''' <remarks>
''' </remarks>
Friend Class DataManagerDialog

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Displays the dialog, and initializes it.
    ''' </summary>
    Public Overloads Function DoModal(ByVal parent As Form, ByVal isSolratoDeveloper As Boolean) As DialogResult
        Try
            ' The definitions group box is shown only when isSolratoDeveloper is True.
            _definitionsGroupBox.Visible = isSolratoDeveloper
            ' Both trees are filled before ShowDialog, so they already hold data when the form
            ' first appears.
            Initialize()
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Icon = parent.Icon
            Return ShowDialog(parent)
        Catch ex As Exception
            ' No Return runs after the error is shown, so the function yields the default
            ' DialogResult, which is None.
            ExceptionManager.Instance.ShowDialog(parent, ex)
        End Try
    End Function

    Private Sub Initialize()
        UpdateReportSectionsTreeview()
        UpdateLayoutsTreeView()
    End Sub

    ''' <summary>
    ''' The tree is rebuilt from scratch with one root-level node per definition. A node's FullPath
    ''' is therefore its name, and the handlers split it on backslash and take the first piece.
    ''' </summary>
    Private Sub UpdateReportSectionsTreeview()
        Try
            _reportSectionsTreeView.Nodes.Clear()
            Dim r As rdReportSectionDefinitionItem
            For Each r In DataManager.Instance.ReportDefinitions
                _reportSectionsTreeView.Nodes.Add(r.Name)
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub UpdateLayoutsTreeView()
        Try
            _layoutsTreeView.Nodes.Clear()
            Dim l As rdReportLayoutItem
            For Each l In DataManager.Instance.ReportLayouts
                _layoutsTreeView.Nodes.Add(l.Name)
            Next
            ' When there are no layouts, no node is selected, and the design and delete layout
            ' handlers then beep and return.
            If DataManager.Instance.ReportLayouts.Count > 0 Then
                _layoutsTreeView.SelectedNode = _layoutsTreeView.Nodes(0)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A blank definition is filled in by the child dialog and is stored only after OK. Cancel
    ''' leaves DataManager unchanged.
    ''' </summary>
    Private Sub _addDefinitionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addReportSectionButton.Click
        Dim sdd As New ReportSectionDefinitionDialog
        Try
            Dim d As New rdReportSectionDefinitionItem
            If sdd.DoModal(Me, d) = DialogResult.OK Then
                DataManager.Instance.ReportDefinitions.Add(d)

                Dim l As rdReportLayoutItem
                For Each l In DataManager.Instance.ReportLayouts
                    ' Every layout gets an entry for the new section. For example, adding "Footer"
                    ' to two layouts gives each one a "Footer" section layout. The ContainsKey
                    ' check avoids a duplicate-key Add when a layout already holds that name.
                    If Not l.SectionLayouts.ContainsKey(d.Name) Then
                        l.SectionLayouts.Add(d.Name, New rdReportSectionLayoutItem(d.Name))
                    End If
                Next

                UpdateLayoutsTreeView()
                UpdateReportSectionsTreeview()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            sdd.Dispose()
        End Try
    End Sub
    Private Sub _editReportSectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editReportSectionButton.Click
        Dim sdd As New ReportSectionDefinitionDialog
        Try
            Dim originalName As String
            Try
                ' With no selected node, SelectedNode is Nothing and the call throws. The handler
                ' then beeps and returns, and Finally still disposes the dialog.
                Dim s As String() = _reportSectionsTreeView.SelectedNode.FullPath.Split("\".ToCharArray())
                originalName = s(0)
            Catch ex As Exception
                Beep()
                Return
            End Try
            Dim d As rdReportSectionDefinitionItem
            d = DataManager.Instance.ReportDefinitions.Item(originalName)
            ' After OK the definition is removed under its old name and added again, so a name
            ' changed in the dialog takes effect in the collection.
            If sdd.DoModal(Me, d) = DialogResult.OK Then
                DataManager.Instance.ReportDefinitions.Remove(originalName)
                DataManager.Instance.ReportDefinitions.Add(d)

                Dim l As rdReportLayoutItem
                For Each l In DataManager.Instance.ReportLayouts
                    ' Each layout's entry is re-keyed. For example, renaming "Header" to "Top"
                    ' renames the "Header" entry and stores it again under "Top". If the name did
                    ' not change, the same key is simply removed and added back.
                    If l.SectionLayouts.ContainsKey(originalName) Then
                        Dim sl As rdReportSectionLayoutItem = CType(l.SectionLayouts(originalName), rdReportSectionLayoutItem)
                        sl.SetName(d.Name)
                        l.SectionLayouts.Remove(originalName)
                        l.SectionLayouts.Add(sl.Name, sl)
                    End If
                Next
            End If
            ' Both trees are refreshed even when the dialog was cancelled.
            UpdateLayoutsTreeView()
            UpdateReportSectionsTreeview()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            sdd.Dispose()
        End Try
    End Sub

    Private Sub _deleteReportSectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteReportSectionButton.Click
        Try
            Dim name As String
            Try
                Dim s As String() = _reportSectionsTreeView.SelectedNode.FullPath.Split("\".ToCharArray())
                name = s(0)
            Catch ex As Exception
                Beep()
                Return
            End Try
            If MessageDialogBox.ShowDialog( _
                "Remove report section """ & name & """?", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question) = DialogResult.Yes Then
                DataManager.Instance.ReportDefinitions.Remove(name)
                Dim l As rdReportLayoutItem
                ' Each layout drops its entry for the deleted section, matching the entry that was
                ' added when the section was created.
                For Each l In DataManager.Instance.ReportLayouts
                    l.SectionLayouts.Remove(name)
                Next
                DataManager.Instance.ReportDefinitions.Remove(name)
                UpdateReportSectionsTreeview()
                UpdateLayoutsTreeView()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _designLayoutButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _designLayoutButton.Click
        Dim d As New SelectReportSectionDialog
        Try
            Dim name As String
            Try
                Dim s As String() = _layoutsTreeView.SelectedNode.FullPath.Split("\".ToCharArray())
                name = s(0)
            Catch ex As Exception
                Beep()
                Return
            End Try
            ' The selected layout is looked up by name and passed to the section picker. The
            ' dialog's result is ignored and the trees are not rebuilt.
            d.DoModal(Me, DataManager.Instance.ReportLayouts.Item(name))
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            d.Dispose()
        End Try
    End Sub

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        ' Setting DialogResult closes the modal form. Edits were already applied to DataManager as
        ' they were made, so closing has nothing to commit.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub _newLayoutButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newLayoutButton.Click
        Dim d As New NewReportLayoutDialog
        Try
            ' This handler adds nothing itself. After OK it only rebuilds the layout tree, so the
            ' tree shows whatever ReportLayouts holds at that point.
            If d.DoModal(Me) = DialogResult.OK Then
                UpdateLayoutsTreeView()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            d.Dispose()
        End Try
    End Sub

    Private Sub _deleteLayoutButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteLayoutButton.Click
        Try
            Dim name As String
            Try
                Dim s As String() = _layoutsTreeView.SelectedNode.FullPath.Split("\".ToCharArray())
                name = s(0)
            Catch ex As Exception
                Beep()
                Return
            End Try
            ' Only an answer of No stops the deletion; any other result goes on to remove the
            ' layout.
            If MessageDialogBox.ShowDialog( _
                "Are you sure that you want to delete the layout """ & name & """", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question) = DialogResult.No Then
                Return
            End If

            ' Removing a layout leaves the section definitions untouched, so only the layout tree
            ' is rebuilt.
            DataManager.Instance.ReportLayouts.Remove(name)
            UpdateLayoutsTreeView()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' This handler uses the section tree's selection. Unlike the others, it has no outer Try, so a
    ''' failed lookup or clipboard copy is not reported through ExceptionManager.
    ''' </summary>
    Private Sub _generateCodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _generateCodeButton.Click
        Dim originalName As String
        Try
            Dim s As String() = _reportSectionsTreeView.SelectedNode.FullPath.Split("\".ToCharArray())
            originalName = s(0)
        Catch ex As Exception
            Beep()
            Return
        End Try
        Dim d As rdReportSectionDefinitionItem
        d = DataManager.Instance.ReportDefinitions.Item(originalName)
        ' Copies the selected section's parameters to the clipboard in the SelectCaseFormat
        ' layout.
        d.Parameters.CopyToClipBoard(rdReportSectionParameters.CopyToClipBoardFormat.SelectCaseFormat)
    End Sub
End Class
#End Region

End Namespace
