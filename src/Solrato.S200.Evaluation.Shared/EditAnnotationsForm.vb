Imports Solrato.ExceptionManagement

Public Class EditAnnotationsForm
    Inherits Form

    ''' <summary>
    ''' This holds the caller's own list, so every add, delete, rename and template replacement
    ''' changes that list at once; the OK and Cancel handlers only set DialogResult and neither
    ''' commit nor undo anything.
    ''' </summary>
    Private Property Annotations() As List(Of Annotation)

    Public Sub New(ByVal owner As Form, ByVal annotations As List(Of Annotation))
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Owner = owner
        ' The owner must not be Nothing, because its icon is read here.
        Me.Icon = owner.Icon

        Me.Annotations = annotations

    End Sub

    ''' <summary>
    ''' Sets up a read only version if required.
    ''' </summary>
    Public Sub Init(ByVal readOnlyMode As Boolean)
        ' The constructor does not fill the tree, so Init must be called before showing the form;
        ' read-only mode turns off every editing control and label editing, which the F2 handler
        ' also checks.
        If readOnlyMode Then
            _addCommentButton.Enabled = False
            _addAnnotationButton.Enabled = False
            _deleteButton.Enabled = False
            _globalSaveCheckBox.Enabled = False
            _okButton.Visible = False
            _cancelButton.Text = "&Close"
            _annotationsTreeView.LabelEdit = False
            _usePreferenceSettingsButton.Enabled = False
        Else
            _annotationsTreeView.LabelEdit = True
        End If

        FillTree()
    End Sub

    ''' <summary>
    ''' Fills the treeview with existing annotations and comments
    ''' </summary>
    Private Sub FillTree()
        ' BeginUpdate pairs with EndUpdate in the Finally block so redrawing resumes even if
        ' filling fails; a failure is swallowed and may leave the tree half filled.
        _annotationsTreeView.BeginUpdate()
        _annotationsTreeView.Nodes.Clear()

        Try
            ' Root nodes always carry an Annotation in Tag and child nodes a Comment; the add,
            ' delete and rename handlers rely on this, treating a node with no Parent as an
            ' annotation.
            For Each annotation As Annotation In Me.Annotations
                Dim node As New TreeNode(annotation.Value)
                node.Tag = annotation
                For Each comment As Comment In annotation.Comments
                    Dim subnode As New TreeNode(comment.Value)
                    subnode.Tag = comment
                    node.Nodes.Add(subnode)
                Next
                _annotationsTreeView.Nodes.Add(node)
            Next
        Catch ex As Exception
        Finally
            _annotationsTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new annotation with an empty value.
    ''' </summary>
    Private Sub _addAnnotationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addAnnotationButton.Click
        Try
            ' The new annotation starts with an empty value and is put into edit mode; if the user
            ' leaves the label blank, AfterLabelEdit offers to delete it.
            Dim annotation As New Annotation(Guid.NewGuid, String.Empty)
            Dim node As New TreeNode(String.Empty)
            node.Tag = annotation
            Me.Annotations.Add(annotation)
            _annotationsTreeView.Nodes.Add(node) 'allow annot without comments
            _annotationsTreeView.SelectedNode = node
            node.BeginEdit()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new comment to the selected annotation
    ''' if no annotation selected it shows a message.
    ''' </summary>
    Private Sub _addCommentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addCommentButton.Click
        Try
            If _annotationsTreeView.SelectedNode Is Nothing Then
                Util.EvalMessageBox("No Annotation selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf Not _annotationsTreeView.SelectedNode.Parent Is Nothing Then
                Util.EvalMessageBox("Must select a annotation to add comment to", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Dim comment As New Comment(Guid.NewGuid, String.Empty)
                Dim node As New TreeNode(String.Empty)
                ' The comment is added both to the model and to the tree so the two stay in step.
                DirectCast(_annotationsTreeView.SelectedNode.Tag, Annotation).Comments.Add(comment)
                node.Tag = comment
                _annotationsTreeView.SelectedNode.Nodes.Add(node)
                node.EnsureVisible()
                node.BeginEdit()
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes either the selected annotation with all it's comments
    ''' Or just the selected comment depending on the selection.
    ''' </summary>
    Private Sub _deleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteButton.Click
        Try
            If _annotationsTreeView.SelectedNode Is Nothing Then
                Util.EvalMessageBox("Please select an item to delete.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else

                ' Delete annotation or comment from list.
                If TypeOf _annotationsTreeView.SelectedNode.Tag Is Annotation Then
                    ' The Tag type decides what is removed: an annotation goes from the list with
                    ' all its comments, otherwise the comment is removed from its parent
                    ' annotation's list.
                    Annotations.Remove(DirectCast(_annotationsTreeView.SelectedNode.Tag, Annotation))
                Else
                    DirectCast(_annotationsTreeView.SelectedNode.Parent.Tag, Annotation).Comments.Remove(DirectCast(_annotationsTreeView.SelectedNode.Tag, Comment))
                End If

                ' Delete node from tree.
                'When a Parent node with sub nodes is deleted, the sub nodes are automatically deleted.
                _annotationsTreeView.Nodes.Remove(_annotationsTreeView.SelectedNode)
                ' Focus returns to the tree so the keyboard keeps working on the remaining items.
                _annotationsTreeView.Focus()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the text of the edited annotation or comment.
    ''' If text is a duplicate, editing is aborted and the original text is displayed.
    ''' </summary>
    Private Sub _markersTreeView_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles _annotationsTreeView.AfterLabelEdit
        Try
            ' Label is Nothing when the edit ends without a new label, for example when it is
            ' cancelled; that case is handled in the outer Else.
            If Not e.Label Is Nothing Then
                If e.Label.Length > 0 Then

                    If TypeOf e.Node.Tag Is Annotation Then
                        Dim annot As Annotation = DirectCast(e.Node.Tag, Annotation)
                        ' A name counts as a duplicate only when a different annotation has it;
                        ' for example with "A" (id 1) and "B" (id 2), renaming id 2 to "A" is
                        ' refused, but renaming id 1 to "A" is accepted because its own Id is
                        ' excluded.
                        If Me.Annotations.Where(Function(m) m.Value = e.Label And m.Id <> annot.Id).FirstOrDefault Is Nothing Then
                            DirectCast(e.Node.Tag, Annotation).Value = e.Label
                            e.Node.EndEdit(False)
                        Else ' duplicate
                            ' CancelEdit restores the old text, and BeginEdit reopens the editor
                            ' so the user can try another name.
                            e.CancelEdit = True
                            Util.EvalMessageBox("Duplicate annotation.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            e.Node.BeginEdit()
                        End If
                    Else
                        ' Must be comment
                        Dim annot As Annotation = DirectCast(e.Node.Parent.Tag, Annotation)
                        Dim cmt As Comment = DirectCast(e.Node.Tag, Comment)

                        ' Comment names are compared only within the same annotation, so two
                        ' annotations may each have a comment with the same text.
                        If annot.Comments.Where(Function(m) m.Value = e.Label And m.Id <> cmt.Id).FirstOrDefault Is Nothing Then
                            ' The text "Remove annotation" is refused for comments and reported
                            ' with the duplicate message.
                            If e.Label <> "Remove annotation" Then 'to prevent a comment to be named "Remove annotation"
                                cmt.Value = e.Label
                                e.Node.EndEdit(False)
                            Else ' duplicate
                                e.CancelEdit = True
                                Util.EvalMessageBox("Duplicate comment.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                e.Node.BeginEdit()
                            End If
                        Else ' duplicate
                            e.CancelEdit = True
                            Util.EvalMessageBox("Duplicate comment.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            e.Node.BeginEdit()
                        End If
                    End If

                Else
                    ' An empty label is never stored; the user may delete the item or go back to
                    ' editing.
                    e.CancelEdit = True
                    If Util.EvalMessageBox("The item name cannot be blank." & ControlChars.NewLine & "Do you want to delete the item?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                        ' The node is selected first because the delete handler works on
                        ' SelectedNode.
                        _annotationsTreeView.SelectedNode = e.Node
                        _deleteButton_Click(Me, New EventArgs)
                    Else
                        e.Node.BeginEdit()
                    End If
                End If
            Else
                ' With no new label, only an item whose text is still empty, such as one just
                ' added and left blank, gets the delete prompt; any other item keeps its text.
                e.CancelEdit = True
                If e.Node.Text = "" Then
                    e.CancelEdit = True
                    If Util.EvalMessageBox("The item name cannot be blank." & ControlChars.NewLine & "Do you want to delete the item?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                        _annotationsTreeView.SelectedNode = e.Node
                        _deleteButton_Click(Me, New EventArgs)
                    Else
                        e.Node.BeginEdit()
                    End If
                Else
                    e.CancelEdit = True
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' F2 event handling. Editing of item with F2.
    ''' </summary>
    Private Sub _markersTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _annotationsTreeView.KeyDown
        If e.KeyCode = Keys.F2 Then
            ' LabelEdit is False in read-only mode, so F2 does nothing there.
            If _annotationsTreeView.LabelEdit Then
                If Not _annotationsTreeView.SelectedNode Is Nothing Then
                    _annotationsTreeView.SelectedNode.BeginEdit()
                Else
                    Util.EvalMessageBox("Please select an item to edit.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' The help topic key is passed as it stands to the help manager, with the owner form
            ' as parent.
            Solrato.Help.HelpManager.Instance.ShowHelp(Me.Owner, HelpNavigator.Topic, "Shared_EditMarkers")
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' Setting DialogResult closes the form when it is shown modally.
            DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the annotations with the annotation template
    ''' and refreshes the tree
    ''' </summary>
    Private Sub _usePreferenceSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _usePreferenceSettingsButton.Click
        Try
            ' Clear and AddRange keep the same list object the caller passed in, so the caller
            ' sees the replacement, and FillTree then rebuilds the tree from it.
            Annotations.Clear()
            Annotations.AddRange(AnnotationHandler.GlobalAnnotations)

            FillTree()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

End Class
