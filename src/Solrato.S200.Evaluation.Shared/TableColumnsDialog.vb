' Lets the user pick which table columns are shown and in what order, using a checkable list view.
' The caller fills ColumnListFull and ColumnListChecked before showing the form. Load copies the
' full list into the list view and checks the names found in the checked list. OK clears both
' caller-owned ArrayLists and refills them in place with the checked names and the current row
' order, then closes with DialogResult.OK, so the caller reads its results from the same lists it
' passed in. Exceptions raised inside the event handlers are shown through ExceptionManager rather
' than propagated.
Imports Solrato.ExceptionManagement

Partial Public Class TableColumnsDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    ''' <summary>
    ''' The dialog does not show help itself; a subscriber must handle this event, which the Help
    ''' button raises with HelpTopic.TableColumns.
    ''' </summary>
    Public Event ShowTableColumnsHelpTopic(ByVal helpTopic As HelpTopic)
#Region "Members"
    ''' <summary>
    ''' SetReadOnly must run after InitializeComponent because it changes designer-created controls;
    ''' since ReadOnlyMode is private, read-only mode is fixed here at construction.
    ''' </summary>
    Public Sub New(Optional ByVal isReadOnly As Boolean = False)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ReadOnlyMode = isReadOnly
        SetReadOnly()

    End Sub

    ''' <summary>
    ''' Chains to the editable constructor, so a form built this way is never read-only.
    ''' </summary>
    Public Sub New(ByVal parent As Form, ByVal helpTopic As String)
        Me.New(False)
        _parent = parent
        _helpTopic = helpTopic
    End Sub

    Private _readOnlyMode As Boolean = False
    Private Property ReadOnlyMode() As Boolean
        Get
            Return _readOnlyMode
        End Get
        Set(ByVal Value As Boolean)
            _readOnlyMode = Value
        End Set
    End Property


    ''' <summary>
    ''' Items are read as String in Load and OK, and OK clears and refills this same instance, so
    ''' the caller's reference sees the new order.
    ''' </summary>
    Protected _columnListFull As ArrayList
    Public Property ColumnListFull() As ArrayList
        Get
            Return _columnListFull
        End Get
        Set(ByVal Value As ArrayList)
            _columnListFull = Value
        End Set
    End Property

    ''' <summary>
    ''' Must not be Nothing whenever ColumnListFull is set, because Load iterates it after filling
    ''' the list.
    ''' </summary>
    Protected _columnListChecked As ArrayList
    Public Property ColumnListChecked() As ArrayList
        Get
            Return _columnListChecked
        End Get
        Set(ByVal Value As ArrayList)
            _columnListChecked = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, OK refuses to close while no row is checked.
    ''' </summary>
    Private _atLeastOneColumnMustBeSelected As Boolean = False
    Public Property AtLeastOneColumnMustBeSelected() As Boolean
        Get
            Return _atLeastOneColumnMustBeSelected
        End Get
        Set(ByVal Value As Boolean)
            _atLeastOneColumnMustBeSelected = Value
        End Set
    End Property

    Private _helpTopic As String
    Private _parent As Form

#End Region

#Region "Functions"
    Private Sub TableColumns_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Activated
        Try
            ' Puts keyboard focus on the list each time the form is activated, so arrow keys and
            ' space work at once.
            ListView_Columns.Focus()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub TableColumns_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Try
            ' With no full list the dialog opens empty and nothing is checked.
            If _columnListFull Is Nothing Then Exit Sub
            Dim columnItem As String
            Dim listViewItem As ListViewItem

            For Each columnItem In _columnListFull
                ListView_Columns.Items.Add(columnItem)
            Next
            ' Checks the first row whose text matches each name; for example, full {A,B,C} and
            ' checked {C,X} checks only C, and X is ignored.
            For Each columnItem In _columnListChecked
                For Each listViewItem In ListView_Columns.Items
                    If listViewItem.Text = columnItem Then
                        listViewItem.Checked = True
                        Exit For
                    End If
                Next
            Next
            ' Preselecting the first row gives Move Up/Down and Show/Hide Selected a target
            ' without a click.
            If ListView_Columns.Items.Count = 0 Then Exit Sub
            ListView_Columns.Items(0).Selected = True
            ListView_Columns.Items(0).Focused = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Button_OK.Click
        Try
            If _atLeastOneColumnMustBeSelected And ListView_Columns.CheckedItems.Count = 0 Then
                Util.EvalMessageBox("At least one column must be selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Dim listViewItem As ListViewItem
            ' Only this path writes back to the lists, so Cancel or Close leaves the caller's
            ' lists as they were.
            _columnListChecked.Clear()
            For Each listViewItem In ListView_Columns.CheckedItems
                _columnListChecked.Add(listViewItem.Text)
            Next
            _columnListFull.Clear()
            For Each listViewItem In ListView_Columns.Items
                _columnListFull.Add(listViewItem.Text)
            Next
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Button_MoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Button_MoveUp.Click
        Try
            ListView_Columns.Focus()
            ' Reordering acts only when exactly one row is selected; multiple selections are
            ' ignored.
            If ListView_Columns.SelectedIndices.Count <> 1 Then Exit Sub
            Dim selectedIndex As Integer = ListView_Columns.SelectedIndices(0)
            ' The top row cannot move up.
            If selectedIndex = 0 Then Exit Sub

            'save it...
            Dim itemText As String = ListView_Columns.Items(selectedIndex).Text
            ' Removing the row and inserting new text creates a fresh item, so the checked state
            ' has to be captured first and restored afterwards.
            Dim itemChecked As Boolean = ListView_Columns.Items(selectedIndex).Checked

            'remove the item...
            ListView_Columns.Items.RemoveAt(selectedIndex)

            'move it...
            selectedIndex -= 1

            'and reinsert it...
            ListView_Columns.Items.Insert(selectedIndex, itemText)
            ' Example: rows A,B,C with B at index 1; B is removed and reinserted at index 0,
            ' giving B,A,C.
            ListView_Columns.Items(selectedIndex).Checked = itemChecked
            ' Reselecting the moved row lets repeated clicks keep moving the same column.
            ListView_Columns.Items(selectedIndex).Selected = True
            ListView_Columns.Items(selectedIndex).Focused = True
            ListView_Columns.EnsureVisible(selectedIndex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Button_MoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Button_MoveDown.Click
        Try
            ListView_Columns.Focus()
            If ListView_Columns.SelectedIndices.Count <> 1 Then Exit Sub
            Dim selectedIndex As Integer = ListView_Columns.SelectedIndices(0)
            ' The bottom row cannot move down.
            If selectedIndex = ListView_Columns.Items.Count - 1 Then Exit Sub

            'save it...
            Dim itemText As String = ListView_Columns.Items(selectedIndex).Text
            Dim itemChecked As Boolean = ListView_Columns.Items(selectedIndex).Checked

            'remove the item...
            ListView_Columns.Items.RemoveAt(selectedIndex)

            'move it...
            selectedIndex += 1

            'and reinsert it...
            ListView_Columns.Items.Insert(selectedIndex, itemText)
            ' Example: rows A,B,C with A at index 0; after removal B,C remain, and inserting at
            ' index 1 gives B,A,C.
            ListView_Columns.Items(selectedIndex).Checked = itemChecked
            ListView_Columns.Items(selectedIndex).Selected = True
            ListView_Columns.Items(selectedIndex).Focused = True
            ListView_Columns.EnsureVisible(selectedIndex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Button_Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Button_Help.Click
        Try
            RaiseEvent ShowTableColumnsHelpTopic(HelpTopic.TableColumns)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Button_ShowSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ShowSelected.Click
        ' Show checks the selected rows and Hide unchecks them; the checked rows become
        ' ColumnListChecked when OK is pressed.
        CheckSelected(True)
    End Sub

    Private Sub Button_HideSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_HideSelected.Click
        CheckSelected(False)
    End Sub

    Private Sub Button_ShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ShowAll.Click
        CheckAll(True)
    End Sub

    Private Sub Button_HideAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_HideAll.Click
        CheckAll(False)
    End Sub

    Private Sub SetReadOnly()
        If Me.ReadOnlyMode Then
            ' In read-only mode there are no edits to cancel, so the button reads Close.
            Me.Button_Cancel.Text = "Close"
        Else
            Me.Button_Cancel.Text = "Cancel"
        End If
        ' Hides OK and disables the list and reorder buttons, so the caller's lists are left
        ' untouched.
        Me.Button_OK.Visible = Not Me.ReadOnlyMode
        Me.ListView_Columns.Enabled = Not Me.ReadOnlyMode
        Me.Button_MoveDown.Enabled = Not Me.ReadOnlyMode
        Me.Button_MoveUp.Enabled = Not Me.ReadOnlyMode
    End Sub

    Private Sub CheckSelected(ByVal show As Boolean)
        Try
            ' Focus returns to the list after a button click so the selection stays visible and
            ' usable.
            ListView_Columns.Focus()
            For Each listViewItem As ListViewItem In ListView_Columns.SelectedItems
                listViewItem.Checked = show
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub CheckAll(ByVal show As Boolean)
        Try
            ListView_Columns.Focus()
            ' Changes every row regardless of selection; the new state is only written back when
            ' OK is pressed.
            For Each listViewItem As ListViewItem In ListView_Columns.Items
                listViewItem.Checked = show
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
