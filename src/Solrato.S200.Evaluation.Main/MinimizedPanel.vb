' Shows a collapsed panel whose expand, save and print clicks are re-raised as the control's own
' events, so the host never handles the inner buttons. Each handler sends the panel itself as
' sender with empty arguments. Any exception a subscriber throws is shown in a dialog owned by the
' containing form and is not passed on.
Imports Solrato.ExceptionManagement

''' <summary>
''' This is Minmized Panel 
''' </summary>
Partial Friend Class MinimizedPanel
    Inherits UserControl

#Region "Events"
    Public Event ExpandButtonClick As EventHandler
    Public Event SaveButtonClick As EventHandler
    Public Event PrintButtonClick As EventHandler
#End Region

#Region "Initialization"
    Public Sub New()

        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Reads and writes the save button's Enabled state directly, so no separate field can fall out
    ''' of step with the button.
    ''' </summary>
    Friend Property SaveButtonEnabled() As Boolean
        Get
            Return Me._saveButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me._saveButton.Enabled = value
        End Set
    End Property

    Friend Property PrintButtonEnabled() As Boolean
        Get
            Return Me._printButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me._printButton.Enabled = value
        End Set
    End Property
#End Region

#Region "CallOnMouseLeave"
    Friend Sub CallOnMouseLeave()
        ' Lets the host pass a mouse-leave notification on to the inner tool strip.
        Me._toolStrip.CallOnMouseLeave()
    End Sub
#End Region

#Region "_expandButton_Click"
    ''' <summary>
    ''' Both the expand button and the navigation panel label are wired here, so clicking the label
    ''' also raises ExpandButtonClick.
    ''' </summary>
    Private Sub _expandButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _expandButton.Click, _navigationPanelLabel.Click
        Try
            RaiseEvent ExpandButtonClick(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
#End Region

#Region "_saveButton_Click"
    Private Sub _saveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _saveButton.Click
        Try
            RaiseEvent SaveButtonClick(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
#End Region

#Region "_printButton_Click"
    Private Sub _printButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _printButton.Click
        Try
            RaiseEvent PrintButtonClick(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
#End Region

End Class
