' Shows a dialog where the user picks one sub-item of one evaluation item. The tree has a root
' node per item and a leaf per sub-item name. Selection is steered onto leaves, so the two
' read-only properties can get the owning item from the leaf's parent text and the sub-item from
' the leaf's position. The buttons close the dialog with OK or Cancel, and the caller reads the
' properties after OK.
Imports Solrato.Help
Imports System.Drawing.Drawing2D
Imports Solrato.ExceptionManagement
Imports System.Collections.Generic
Imports System.Windows.Forms

Imports Solrato.Windows.Forms

Friend Class MergeMethodForm
    Inherits CloseableBaseForm

    Private _itemList As EvaluationItemCollection

    Public ReadOnly Property SelectedItem() As EvaluationItemBase
        Get
            ' The parent node's text is the item name, used as the key into the collection. This
            ' relies on the selected node being a leaf.
            Return _itemList(_treeView.SelectedNode.Parent.Text)
        End Get
    End Property

    Public ReadOnly Property SelectedSubItemIndex() As Integer
        Get
            Return _treeView.SelectedNode.Index
        End Get
    End Property

    Public Sub New(ByVal itemList As EvaluationItemCollection)
        Me._itemList = itemList
        Me.InitializeComponent()
        Me.Initialize()
    End Sub

    Private Sub Initialize()

        ' The label's designer text works as a format string. Its placeholder gets the first
        ' item's class display name.
        Me._descriptionLabel.Text = String.Format( _
            _descriptionLabel.Text, _itemList.FirstItem.ClassDisplayName)

        ' Added before any item icon, so it takes image index 0, which every sub-item node uses
        ' below.
        _imageList.Images.Add(CreateSubItemIcon)

        Dim node As TreeNode
        With _treeView
            .BeginUpdate()
            Dim subItemNames As List(Of String)
            For Each i As EvaluationItemBase In _itemList
                node = .Nodes.Add(i.Name)
                Using itemIcon As Icon = i.Icon
                    _imageList.Images.Add(itemIcon)
                End Using
                ' The item's icon was just appended, so it is the last image. For example, the
                ' third item gets index 3, after the sub-item icon at 0.
                node.ImageIndex = _imageList.Images.Count - 1
                node.SelectedImageIndex = node.ImageIndex

                subItemNames = i.SubItemNames
                For Each j As String In subItemNames
                    Dim subNode As TreeNode = node.Nodes.Add(j)
                    subNode.ImageIndex = 0
                    subNode.SelectedImageIndex = subNode.ImageIndex
                Next
            Next

            ' Needs at least one item. Setting this raises BeforeSelect, which moves the selection
            ' to the first sub-item if there is one.
            .SelectedNode = .Nodes(0)

            .ExpandAll()
            .EndUpdate()
        End With

    End Sub

    Private Function CreateSubItemIcon() As Icon

        Using iconImage As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(iconImage)
                ' Draws a 4x4 square at 6..10 on both axes, which centres it in the 16x16 image.
                g.FillRectangle(Brushes.Blue, 6, 6, 4, 4)
            End Using

            ' An icon made from a handle does not own it, so an owned copy is returned and the
            ' handle is destroyed here.
            Dim hIcon As IntPtr = iconImage.GetHicon
            Try
                Using handleIcon As Icon = Drawing.Icon.FromHandle(hIcon)
                    CreateSubItemIcon = CType(handleIcon.Clone, Icon)
                End Using
            Finally
                DestroyIcon(hIcon)
            End Try
        End Using
    End Function

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Sub _treeView_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles _treeView.BeforeSelect
        Try
            ' A node with children is never selected itself; its first child is selected instead.
            ' That nested selection raises BeforeSelect again for a leaf, which passes, so the
            ' selection stays on a sub-item.
            If e.Node.Nodes.Count > 0 Then
                e.Cancel = True
                _treeView.SelectedNode = e.Node.Nodes(0)
            End If
        Catch ex As Exception
            ' Each handler shows exceptions in a dialog so they don't escape the event.
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _listBox_DoubleClick( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs)
        Try
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click( _
            ByVal sender As Object, ByVal e As EventArgs) _
                Handles _helpButton.Click
        Try
            HelpManager.Instance.ShowHelp(Me, HelpNavigator.Topic, _
                "EvaluationManagement_MethodQueryItem")
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _okButton_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
                Handles _okButton.Click
        Try
            ' Setting the result closes the modal dialog; the caller then reads the selection.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _skipButton_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
                Handles _skipButton.Click
        Try
            ' Skip closes the dialog with Cancel, so the caller ignores the selection.
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
