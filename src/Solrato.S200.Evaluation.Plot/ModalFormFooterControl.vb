' Provides the OK, Cancel and Help buttons for a modal form without closing anything itself. OK
' and Cancel raise CloseForm with a DialogResult of OK or Cancel, and the host form acts on it.
' Help first raises ShowHelp so the host can set Cancel and handle help itself; otherwise it shows
' HelpTopic for the parent form. Any exception during help is reported through the exception
' manager, with the parent form as owner.
Imports Solrato.ExceptionManagement

Public Class ModalFormFooterControl
    ''' <summary>
    ''' Passed unchanged to Plot.ShowHelpTopic when Help is clicked and no ShowHelp handler cancels,
    ''' so the host should assign it before the control is used.
    ''' </summary>
    Friend Property HelpTopic As HelpTopic

    Public Event ShowHelp As EventHandler(Of ShowHelpEventArgs)
    Public Event CloseForm As EventHandler(Of CloseFormEventArgs)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region " Event Handlers "

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        RaiseCloseFormEvent(True)
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
        RaiseCloseFormEvent(False)
    End Sub

    Private Sub _helpButton_Click(sender As Object, e As EventArgs) Handles _helpButton.Click

        Try

            Dim helpEventArgs As New ShowHelpEventArgs()
            RaiseEvent ShowHelp(Me, helpEventArgs)

            ' Handlers run synchronously inside RaiseEvent, so any handler that set Cancel to True
            ' has already suppressed the default topic by this point.
            If helpEventArgs.Cancel = False Then
                Plot.ShowHelpTopic(ParentForm, HelpTopic)
            End If

        Catch exception As Exception
            ' Catches failures from ShowHelp handlers as well as from displaying the topic.
            ExceptionManager.Instance.ShowDialog(ParentForm, exception)
        End Try
    End Sub

#End Region

#Region " RaiseEvent "

    Private Sub RaiseCloseFormEvent(isOk As Boolean)
        ' The local is named DialogResult, which hides the enum name, so the assignments below
        ' must fully qualify System.Windows.Forms.DialogResult.
        Dim DialogResult As DialogResult

        If isOk Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

        RaiseEvent CloseForm(Me, New CloseFormEventArgs(DialogResult))
    End Sub

#End Region

#Region " Public Properties "

    Public Property OkButtonText() As String
        Get
            Return _okButton.Text
        End Get
        Set(ByVal buttonText As String)
            _okButton.Text = buttonText
        End Set
    End Property

    Public Property OkIsEnabled() As Boolean
        Get
            Return _okButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            _okButton.Enabled = value
        End Set
    End Property

    Public Property CancelIsEnabled() As Boolean
        Get
            Return _cancelButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            _cancelButton.Enabled = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Carries the button the user chose to the CloseForm handler, which decides how to close the host
''' form.
''' </summary>
Public Class CloseFormEventArgs
    Inherits EventArgs

    Public Property DialogResult As System.Windows.Forms.DialogResult

    ''' <summary>
    ''' Friend, so only code in this assembly can create these arguments.
    ''' </summary>
    Friend Sub New(result As System.Windows.Forms.DialogResult)
        DialogResult = result
    End Sub
End Class
