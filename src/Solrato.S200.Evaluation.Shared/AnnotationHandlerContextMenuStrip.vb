' Builds an "Annotations" submenu inside a supplied context menu, with one item per annotation,
' its comments as sub-items and a remove entry, and tints in beige the items already held in the
' mapping dictionaries. Clicking a sub-item rewrites every mapping dictionary in place and then
' raises OnAnnotationSelected. AddAnnotationMenu may be called again after construction, because
' it replaces the earlier submenu by key. Dispose frees only the submenu created last.
Imports System.Windows.Forms

''' <summary>
''' Creates a menu containing annotations. On select, notifies of what
''' Annotation and Comment (if from Comment) was selected
''' </summary>
Public Class AnnotationHandlerContextMenuStrip
    Implements IDisposable

    ''' <summary>
    ''' The sender is the annotation's menu item, whose Tag holds the Annotation, and e.ClickedItem
    ''' is either a comment item or the remove entry.
    ''' </summary>
    Public Event OnAnnotationSelected As EventHandler(Of ToolStripItemClickedEventArgs)

    Private Property Annotations As List(Of Annotation)
    Private Property AnnotationMappings As List(Of Dictionary(Of Annotation, Comment))

    Private Property AnnotationMenu As ToolStripMenuItem

    Private Property MenuToAddTo As ContextMenuStrip

    Public Sub New(ByVal menuToAddTo As ContextMenuStrip, ByVal annotations As List(Of Annotation), ByVal annotationMappings As List(Of Dictionary(Of Annotation, Comment)))
        Me.MenuToAddTo = menuToAddTo
        Me.Annotations = annotations
        Me.AnnotationMappings = annotationMappings
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If AnnotationMenu IsNot Nothing Then
                AnnotationMenu.Dispose()
                AnnotationMenu = Nothing
            End If
        End If
    End Sub


    Public Sub AddAnnotationMenu()
        ' The lookup matches the Name set below, so a repeated call disposes the old submenu
        ' instead of adding a second one.
        If (MenuToAddTo.Items.ContainsKey(AnnotationHandler.ANNOTATION_MENU)) Then
            Dim previousMenu As ToolStripItem = MenuToAddTo.Items(AnnotationHandler.ANNOTATION_MENU)
            MenuToAddTo.Items.RemoveByKey(AnnotationHandler.ANNOTATION_MENU)
            previousMenu.Dispose()
        End If

        AnnotationMenu = New ToolStripMenuItem(AnnotationHandler.ANNOTATION_MENU)
        AnnotationMenu.Name = AnnotationHandler.ANNOTATION_MENU
        MenuToAddTo.Items.Add(AnnotationMenu)

        For Each annotation In Annotations
            Dim newMenuItem As New ToolStripMenuItem(annotation.Value)
            newMenuItem.Tag = annotation
            AnnotationMenu.DropDownItems.Add(newMenuItem)
            AddHandler newMenuItem.DropDownItemClicked, AddressOf OnDropDownItemClicked

            ' An annotation is tinted if at least one mapping has it as a key; Exit For stops at
            ' the first match.
            For Each mapping In AnnotationMappings
                If (mapping.ContainsKey(annotation)) Then
                    newMenuItem.BackColor = Color.Beige
                    Exit For
                End If
            Next

            For Each comment In annotation.Comments
                Dim commentMenuItem As New ToolStripMenuItem(comment.Value)
                commentMenuItem.Tag = comment
                newMenuItem.DropDownItems.Add(commentMenuItem)

                ' A comment is tinted only when some mapping pairs this annotation with exactly
                ' this comment.
                For Each mapping In AnnotationMappings
                    If mapping.ContainsKey(annotation) Then
                        If mapping(annotation).Equals(comment) Then
                            commentMenuItem.BackColor = Color.Beige
                            Exit For
                        End If
                    End If
                Next
            Next

            ' The remove entry has no Tag, and the handler recognizes it by its text alone.
            newMenuItem.DropDownItems.Add(AnnotationHandler.ANNOTATION_MENU_REMOVE)

        Next

        ' The count is zero only when the annotation list is empty, so the submenu is shown
        ' disabled.
        If AnnotationMenu.DropDownItems.Count = 0 Then
            AnnotationMenu.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The choice is applied to every mapping, so afterwards all of them either pair the annotation
    ''' with the clicked comment or drop it.
    ''' </summary>
    Private Sub OnDropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Dim annotation As Annotation = CType(CType(sender, ToolStripMenuItem).Tag, Annotation)

        If e.ClickedItem.Text = AnnotationHandler.ANNOTATION_MENU_REMOVE Then
            For Each mapping In AnnotationMappings
                mapping.Remove(annotation)
            Next
        Else
            Dim comment As Comment = CType(e.ClickedItem.Tag, Comment)
            For Each mapping In AnnotationMappings
                If mapping.ContainsKey(annotation) Then
                    mapping(annotation) = comment
                Else
                    mapping.Add(annotation, comment)
                End If
            Next
        End If

        RaiseEvent OnAnnotationSelected(sender, e)
    End Sub

End Class
