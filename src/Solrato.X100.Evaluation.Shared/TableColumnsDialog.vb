' Lets the user choose which table columns are shown and in what order, using a checked list
' seeded from two caller-supplied string lists. The caller fills ColumnListFull and
' ColumnListChecked before showing the form. Load adds every full-list name as an unchecked item
' and then checks the names found in the checked list. The Up and Down buttons reorder items while
' keeping each item's check state. OK writes the final order and checked names back into the same
' two ArrayList objects, so the caller reads its results from the lists it passed in.
Option Explicit On 

Imports System.Windows.Forms

Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms

Public Class TableColumnsDialog
    Inherits CloseableBaseForm

    Public Event ShowTableColumnsHelpTopic(helpTopic As HelpTopic)

    ' ArrayList<String>
    Protected _columnListFull As ArrayList

    ' ArrayList<String>
    Protected _columnListChecked As ArrayList

    ''' <summary>
    ''' When True, OK refuses to close while no item is checked; it can only be set from outside.
    ''' </summary>
    Private _atLeastOneColumnMustBeSelected As Boolean = False

    Private _helpTopic As String

    Private _parent As System.Windows.Forms.Form

    Public Sub New(ByVal parent As System.Windows.Forms.Form, ByVal helpTopic As String)
        ' Chains to the class's own parameterless constructor before the two fields are stored.
        MyClass.New()

        _parent = parent
        _helpTopic = helpTopic
    End Sub

    Public Property ColumnListFull() As ArrayList
        Get
            Return _columnListFull
        End Get
        Set(ByVal value As ArrayList)
            _columnListFull = value
        End Set
    End Property

    Public Property ColumnListChecked() As ArrayList
        Get
            Return _columnListChecked
        End Get
        Set(ByVal value As ArrayList)
            _columnListChecked = value
        End Set
    End Property

    Public WriteOnly Property AtLeastOneColumnMustBeSelected() As Boolean
        Set(ByVal value As Boolean)
            _atLeastOneColumnMustBeSelected = value
        End Set
    End Property

    Private Sub TableColumns_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            ' Gives the list keyboard focus each time the dialog is activated.
            Me.ListView_Columns.Focus()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub TableColumns_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If _columnListFull Is Nothing Then Return 'should not happen

            Dim colName As String
            Dim item As System.Windows.Forms.ListViewItem

            'show complete column list, unchecked initially
            For Each colName In _columnListFull
                Me.ListView_Columns.Items.Add(colName)
            Next

            'then check selected columns
            For Each colName In _columnListChecked
                For Each item In Me.ListView_Columns.Items
                    If item.Text = colName Then
                        item.Checked = True
                        Exit For
                    End If
                Next
            Next

            If Me.ListView_Columns.Items.Count = 0 Then Return
            ' Selecting and focusing the first item lets Up and Down act at once, because both
            ' require exactly one selected item.
            Me.ListView_Columns.Items.Item(0).Selected = True
            Me.ListView_Columns.Items.Item(0).Focused = True

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            If _atLeastOneColumnMustBeSelected And ListView_Columns.CheckedItems.Count = 0 Then
                Util.EvalMessageBox("At least one column must be selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            'copy checked items list to externally readable list
            _columnListChecked.Clear()
            Dim item As System.Windows.Forms.ListViewItem
            For Each item In Me.ListView_Columns.CheckedItems
                _columnListChecked.Add(item.Text)
            Next
            'refresh full columnn list (externally readable list)
            _columnListFull.Clear()
            For Each item In Me.ListView_Columns.Items
                _columnListFull.Add(item.Text)
            Next

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Button_MoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_MoveUp.Click
        Try

            ' Returns focus to the list after the button click so the moved item shows as
            ' selected.
            Me.ListView_Columns.Focus()

            If Me.ListView_Columns.SelectedIndices.Count <> 1 Then Return
            Dim index As Integer = Me.ListView_Columns.SelectedIndices.Item(0)
            If index = 0 Then Return
            Dim txt As String = Me.ListView_Columns.Items.Item(index).Text
            Dim chk As Boolean = Me.ListView_Columns.Items.Item(index).Checked
            ' Insert with a string creates a new item, so the check state saved above must be
            ' restored. Example: for A,B,C with C (index 2) selected, removal gives A,B and
            ' insertion at 1 gives A,C,B.
            Me.ListView_Columns.Items.RemoveAt(index)
            index -= 1
            Me.ListView_Columns.Items.Insert(index, txt)
            Me.ListView_Columns.Items.Item(index).Checked = chk
            Me.ListView_Columns.Items.Item(index).Selected = True
            Me.ListView_Columns.Items.Item(index).Focused = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Button_MoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_MoveDown.Click
        Try

            Me.ListView_Columns.Focus()

            If Me.ListView_Columns.SelectedIndices.Count <> 1 Then Return
            Dim index As Integer = Me.ListView_Columns.SelectedIndices.Item(0)
            ' Guards the last item. Example: for A,B,C with A (index 0) selected, removal gives
            ' B,C and insertion at 1 gives B,A,C; the guard keeps the insert index within the
            ' reduced count.
            If index = Me.ListView_Columns.Items.Count - 1 Then Return
            Dim txt As String = Me.ListView_Columns.Items.Item(index).Text
            Dim chk As Boolean = Me.ListView_Columns.Items.Item(index).Checked
            Me.ListView_Columns.Items.RemoveAt(index)
            index += 1
            Me.ListView_Columns.Items.Insert(index, txt)
            Me.ListView_Columns.Items.Item(index).Checked = chk
            Me.ListView_Columns.Items.Item(index).Selected = True
            Me.ListView_Columns.Items.Item(index).Focused = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Button_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Help.Click
        Try

            ' Passes the fixed TableColumns topic, and what happens next depends on the event's
            ' subscribers.
            RaiseEvent ShowTableColumnsHelpTopic(HelpTopic.TableColumns)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
