' Hosts a caller-supplied control beneath a tool strip, filling an inner panel, and turns clicks
' on the settings button and four menu items into public events. Each click handler forwards
' through an overridable On method that raises the matching event with this control as sender.
' Exceptions thrown by subscribers are caught in the handler and shown in a dialog owned by the
' containing form. Properties expose the tools drop-down's visibility, the settings button text
' and the inner panel.
Imports System.ComponentModel

Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.KineticsAffinity

Friend Class ToolStripPanel
    Inherits UserControl

    Public Event SettingsButtonClick As EventHandler
    Public Event ShowSelectedMenuItemClick As EventHandler
    Public Event HideSelectedMenuItemClick As EventHandler
    Public Event ShowAllMenuItemClick As EventHandler
    Public Event HideAllMenuItemClick As EventHandler

    ''' <summary>
    ''' Setting false hides the whole tools drop-down, so none of the four show/hide menu items can
    ''' be clicked.
    ''' </summary>
    Public Property ToolsMenuVisible() As Boolean
        Get
            Return _toolsDropDownButton.Available
        End Get
        Set(ByVal value As Boolean)
            _toolsDropDownButton.Visible = value
        End Set
    End Property

    Public Property SettingsButtonText() As String
        Get
            Return _settingsButton.Text
        End Get
        Set(ByVal value As String)
            _settingsButton.Text = value
        End Set
    End Property

    Public ReadOnly Property Panel() As Panel
        Get
            Return _panel
        End Get
    End Property

    ''' <summary>
    ''' InitializeComponent runs before the tool strip and panel are touched. The view is then
    ''' docked to fill the inner panel, so it resizes with this control.
    ''' </summary>
    Public Sub New(ByVal view As Control)
        MyBase.New()

        InitializeComponent()

        'Setup renderer
        _toolStrip.Renderer = New ScreeningToolStripRenderer() With {.BackgroundBrush = Brushes.Transparent} 'No backgroundbrush -> container background is picked up.

        'Panel
        _panel.Controls.Add(view)
        view.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Derived classes can override these methods to act before or instead of raising the event.
    ''' Each raises with Me as sender.
    ''' </summary>
    Protected Overridable Sub OnSettingsButtonClick(ByVal e As EventArgs)
        RaiseEvent SettingsButtonClick(Me, e)
    End Sub

    Protected Overridable Sub OnShowSelectedMenuItemClick(ByVal e As EventArgs)
        RaiseEvent ShowSelectedMenuItemClick(Me, e)
    End Sub

    Protected Overridable Sub OnHideSelectedMenuItemClick(ByVal e As EventArgs)
        RaiseEvent HideSelectedMenuItemClick(Me, e)
    End Sub

    Protected Overridable Sub OnShowAllMenuItemClick(ByVal e As EventArgs)
        RaiseEvent ShowAllMenuItemClick(Me, e)
    End Sub

    Protected Overridable Sub OnHideAllMenuItemClick(ByVal e As EventArgs)
        RaiseEvent HideAllMenuItemClick(Me, e)
    End Sub

    ''' <summary>
    ''' The original click arguments are replaced by EventArgs.Empty. Any subscriber exception stops
    ''' here and is reported against the hosting form, so it does not leave the click handler.
    ''' </summary>
    Private Sub _showSelectedMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _showSelectedMenuItem.Click
        Try
            OnShowSelectedMenuItemClick(EventArgs.Empty)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _hideSelectedMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _hideSelectedMenuItem.Click
        Try
            OnHideSelectedMenuItemClick(EventArgs.Empty)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _showAllMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _showAllMenuItem.Click
        Try
            OnShowAllMenuItemClick(EventArgs.Empty)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _hideAllMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _hideAllMenuItem.Click
        Try
            OnHideAllMenuItemClick(EventArgs.Empty)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' This follows the same forward-and-report pattern as the menu item handlers.
    ''' </summary>
    Private Sub _settingsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _settingsButton.Click
        Try
            OnSettingsButtonClick(EventArgs.Empty)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

End Class
