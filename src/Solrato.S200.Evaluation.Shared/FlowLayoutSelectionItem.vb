''' <summary>
''' A control used in flow layout to display and select items from
''' a picture list.
''' </summary>
Public Class FlowLayoutSelectionItem

    ''' <summary>
    ''' Tips set through this ToolTip on the item or its children are cleared on Dispose.
    ''' </summary>
    Public ReadOnly Property ToolTip() As System.Windows.Forms.ToolTip
        Get
            Return _toolTip
        End Get
    End Property

    ''' <summary>
    ''' Forwards mouse events from the children of this User
    ''' Control. All events will appear to come from this
    ''' User Control.
    ''' </summary>
    ''' <param name="enable">If True, enables forwarding. 
    ''' (Events are not forwarded until this is done.) 
    ''' If False, disables forwarding. </param>
    Public Sub ForwardEvents(ByVal enable As Boolean)
        ' Only controls present now are wired; children added later are not forwarded. Each
        ' True call adds another handler, so enabling twice raises each click twice.
        ForwardChildEvents(Me, enable)
        ' Dispose uses this flag to detach the handlers.
        _forwardEnabled = enable
    End Sub

    Private Sub ForwardChildEvents(ByVal container As Control, ByVal enable As Boolean)
        Dim child As Control
        For Each child In container.Controls
            If enable Then
                AddHandler child.MouseClick, AddressOf RaiseMouseClickEvent
                AddHandler child.MouseDoubleClick, AddressOf RaiseMouseDoubleClickEvent
            Else
                RemoveHandler child.MouseClick, AddressOf RaiseMouseClickEvent
                RemoveHandler child.MouseDoubleClick, AddressOf RaiseMouseDoubleClickEvent
            End If
            ForwardChildEvents(child, enable)
        Next
    End Sub

    Private Shared Sub RemoveToolTips(ByVal ctrl As Control, ByVal tip As System.Windows.Forms.ToolTip)
        Dim child As Control
        For Each child In ctrl.Controls
            RemoveToolTips(child, tip)
        Next
        tip.SetToolTip(ctrl, Nothing)
        tip.RemoveAll()
    End Sub

    Private Shared Sub RemoveContextMenus(ByVal ctrl As Control)
        Dim child As Control
        For Each child In ctrl.Controls
            RemoveContextMenus(child)
        Next
        ctrl.ContextMenu = Nothing
        ctrl.ContextMenuStrip = Nothing
    End Sub

    ''' <summary>
    ''' The sender is dropped so the event appears to come from this control, but e keeps
    ''' coordinates relative to the child that was clicked. Focus comes first so the item is
    ''' focused before click handlers run.
    ''' </summary>
    Private Sub RaiseMouseClickEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Focus()
        OnMouseClick(e)
    End Sub

    Private Sub RaiseMouseDoubleClickEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Focus()
        OnMouseDoubleClick(e)
    End Sub

    Private _forwardEnabled As Boolean = False
    Private _disposedValue As Boolean
   End Class
