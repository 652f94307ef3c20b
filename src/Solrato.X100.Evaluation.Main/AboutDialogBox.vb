' One shared form serves as a timed splash screen and as a modal About box. ShowSplashScreen
' creates the form or gives a live one a new owner, then shows it without buttons and starts a
' timer that closes it; HideSplashScreen closes it and clears the shared field. ShowDialog
' replaces any existing instance with a new one, shows it modally with a close button, then
' disposes it and clears the field. Both show paths call Initialize to fill in the version, image,
' registration and update details.
Imports System.IO

Imports Solrato.ExceptionManagement
Imports Solrato.Security
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.[Shared]
Imports Solrato.X100.ProjectManagement
Imports Solrato.Windows.Forms

''' <summary>
''' Displays the splashscreen before the login form is shown.
''' </summary>
Public Class AboutDialogBox : Inherits CloseableBaseForm

    ''' <summary>
    ''' Holds the current form. ShowSplashScreen reuses it unless it is Nothing or disposed, and
    ''' HideSplashScreen and ShowDialog reset it to Nothing.
    ''' </summary>
    Private Shared _instance_st As AboutDialogBox
    Private _parentForm As Form
    ''' <summary>
    ''' Set only by CloseWhenFocusIsLost; OnLostFocus closes the form while it is True.
    ''' </summary>
    Private _closeIfLosingFocus As Boolean = False

    Public Sub SetIcon(ByVal icon As Icon)
        ' Acts on the shared instance rather than on Me, and does nothing when no instance exists.
        If _instance_st IsNot Nothing Then _instance_st.Icon = icon
    End Sub

    Public Shared Sub ShowSplashScreen(ByVal parentForm As Form)
        ' A live splash only gets its new owner here; it is not initialized again and its timer is
        ' not restarted.
        If _instance_st IsNot Nothing AndAlso Not _instance_st.IsDisposed Then
            _instance_st._parentForm = parentForm
            _instance_st.Owner = parentForm
        Else
            _instance_st = New AboutDialogBox
            With _instance_st
                .StartPosition = FormStartPosition.CenterScreen
                .Initialize()
                .Text = ""
                ._parentForm = parentForm
                .Owner = parentForm
                ._closeButton.Visible = False
                ._eulaButton.Visible = False
                .Show()
                .Refresh()
                ' The interval is in milliseconds, so _splashTimer_Tick closes the splash five
                ' seconds after it is shown.
                ._splashTimer.Interval = 5000
                ._splashTimer.Enabled = True
            End With
        End If
    End Sub

    Public Shared Sub CloseWhenFocusIsLost()
        If _instance_st IsNot Nothing Then
            Try
                ' Focus is taken first so that a later loss of focus reaches OnLostFocus; any
                ' exception is ignored so the flag below is still set.
                _instance_st.Focus()
            Catch ex As Exception
            End Try
            _instance_st._closeIfLosingFocus = True
        End If
    End Sub

    Public Shared Sub HideSplashScreen()
        If _instance_st IsNot Nothing Then
            _instance_st.Close()
            ' Clearing the field lets the next ShowSplashScreen build a new form instead of
            ' reusing a closed one.
            _instance_st = Nothing
        End If
    End Sub

    Public Shared Sub ShowDialog(ByVal parentForm As Form)
        If _instance_st IsNot Nothing Then
            _instance_st.Close()
        End If
        _instance_st = New AboutDialogBox
        With _instance_st
            ._parentForm = parentForm
            .Text = "About " & X100EvalGlobal.APPLICATION_FULLNAME
            ._closeButton.Visible = True
            .StartPosition = FormStartPosition.CenterParent
            .Initialize()
            ' The cast calls the base form's modal ShowDialog rather than this class's shared one,
            ' and the call blocks until the box is closed.
            CType(_instance_st, CloseableBaseForm).ShowDialog(parentForm)
            ' A form shown modally is not disposed when it closes, so it is disposed here.
            .Dispose()
        End With
        _instance_st = Nothing
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region " Private Methods "
    ''' <summary>
    ''' Displays all registration information.
    ''' </summary>
    Private Sub ShowRegistrationInformation()
        _registeredDepartmentLabel.Text = X100EvalGlobal.softwareRegistration.Department

        _registeredOrganizationLabel.Text = X100EvalGlobal.softwareRegistration.Organisation

        _registeredSerialLabel.Text = X100EvalGlobal.softwareRegistration.SerialNumber
    End Sub

    ''' <summary>
    ''' Initializes 
    ''' </summary>
    Private Sub Initialize()
        ' Display version
        _versionLabel.Text = _versionLabel.Text.Replace("#", X100EvalGlobal.applicationVersion_gb)

        ' Set product image.
        _productPictureBox.Image = X100EvalGlobal.ProductImage

        ' Display software registration information.
        ShowRegistrationInformation()

        ' When updates exist, the list is cleared and refilled; otherwise the updates panel is
        ' hidden and the details panel moves into its place.
        If SoftwareUpdates.IsAvailable Then
            Dim items As ListBox.ObjectCollection = _updatesListBox.Items

            items.Clear()
            For Each item As String In SoftwareUpdates.Updates
                items.Add(item)
            Next
        Else
            _updatesPanel.Visible = False
            _detailsPanel.Location = _updatesPanel.Location
        End If
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Closes the splash screen.
    ''' </summary>
    Private Sub _splashTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _splashTimer.Tick
        ' The timer is stopped before Close so it cannot tick again.
        _splashTimer.Enabled = False
        Close()
    End Sub

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Setting DialogResult closes the modal form, which returns control to ShowDialog.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        Try
            If _closeIfLosingFocus Then
                Close()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        'Check if Plus Package active
        If X100EvalSettings.PlusPackageInstalled Then
            _plusPackageLabel.Visible = True
        Else
            _plusPackageLabel.Visible = False
            ' Without the Plus Package label, the updates panel moves up to sit directly below the
            ' version label. This is checked again on every resize.
            _updatesPanel.Top = _versionLabel.Top + _versionLabel.Height
        End If
    End Sub

    Private Sub _eulaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _eulaButton.Click
        ' The EULA settings are read from Eula.ini in the evaluation working directory and passed
        ' to the EULA dialog.
        Dim iniFile As New IniFile(Path.Combine(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.WorkingDirectory), "Eula.ini"), True)
        Dim eulaSettings As New EulaSettings(iniFile)

        EulaDialog.ShowModalDialog(X100EvalGlobal.ProductIcon, X100EvalGlobal.APPLICATION_FULLNAME, X100EvalGlobal.applicationVersion_gb, eulaSettings, False)
    End Sub


#End Region

End Class
