''' <summary>
''' Footer for modal forms with OK, Cancel and Help buttons. OK and Cancel close nothing themselves:
''' each raises CloseForm carrying DialogResult OK or Cancel, and the hosting form decides how to
''' close. Help opens whatever topic the host stored in HelpTopic, and any exception from a button
''' is shown in the application's error dialog.
''' </summary>
Public Class ModalFormFooterControl

    ''' <summary>
    ''' Raised once per OK or Cancel click; the buttons have no effect unless the host handles it.
    ''' </summary>
    Public Event CloseForm As EventHandler(Of CloseFormEventArgs)

    ''' <summary>
    ''' Topic shown by the Help button; if the host never sets it, the enum's default value is used.
    ''' </summary>
    Private _HelpTopic As EnumsAndHelp.HelpTopic
    Friend Property HelpTopic() As EnumsAndHelp.HelpTopic
        Get
            Return Me._HelpTopic
        End Get
        Set(ByVal value As EnumsAndHelp.HelpTopic)
            Me._HelpTopic = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the designer-created OK button so that the host form can reach it.
    ''' </summary>
    Friend ReadOnly Property OKButton() As System.Windows.Forms.Button
        Get
            Return Me._okButton
        End Get
    End Property

    Friend ReadOnly Property CancelButton() As System.Windows.Forms.Button
        Get
            Return Me._cancelButton
        End Get
    End Property

    ''' <summary>
    ''' Maps the clicked button to a DialogResult: True gives OK and False gives Cancel.
    ''' </summary>
    Private Sub RaiseCloseFormEvent(ByVal isOk As Boolean)
        Dim dialogResult As System.Windows.Forms.DialogResult
        If isOk Then
            dialogResult = System.Windows.Forms.DialogResult.OK
        Else
            dialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
        RaiseEvent CloseForm(Me, New CloseFormEventArgs(dialogResult))
    End Sub

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        Try
            RaiseCloseFormEvent(True)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
        Try
            RaiseCloseFormEvent(False)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _helpButton.Click
        Try
            ' Help is shown relative to the parent form, which is also the owner of the error
            ' dialog here.
            KineticsAffinity.ShowHelpTopic(Me.ParentForm, Me.HelpTopic)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub
End Class

''' <summary>
''' Event data for CloseForm. The result is first set by the constructor, which only code in this
''' assembly can call, though the public setter can change it later.
''' </summary>
Public Class CloseFormEventArgs
    Inherits EventArgs

    Private _DialogResult As System.Windows.Forms.DialogResult
    Public Property DialogResult() As System.Windows.Forms.DialogResult
        Get
            Return Me._DialogResult
        End Get
        Set(ByVal value As System.Windows.Forms.DialogResult)
            Me._DialogResult = value
        End Set
    End Property

    Friend Sub New(ByVal dialogResult As System.Windows.Forms.DialogResult)
        Me.DialogResult = dialogResult
    End Sub
End Class
