' Implements an about box that serves two roles through one shared instance: a modeless splash
' screen that closes itself on a timer, and a modal About dialog. The static entry points create
' or reuse the shared instance, pass the app name, version, registration and optional update log
' to the private constructor, then call Initialize to fill the labels and the update list. The
' splash also closes through HideSplashScreen, or on focus loss once CloseWhenFocusIsLost has
' armed a flag. Every closing path clears the shared reference only if it still points at the
' closing form. OnResize lays out the panels according to the installed add-on packages and
' whether an update log exists.
Imports Solrato.Description
Imports System.Reflection
Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.Shared

Public Class AboutDialogBox
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    ''' <summary>
    ''' The one about box currently tracked. Closing paths reset it only when it still refers to the
    ''' form being closed, so a newer instance created meanwhile is not lost.
    ''' </summary>
    Private Shared _instance_st As AboutDialogBox
    Private _parentForm As Form
    ''' <summary>
    ''' Set only by CloseWhenFocusIsLost, so a modal About dialog never closes just because it loses
    ''' focus.
    ''' </summary>
    Private _closeIfLosingFocus As Boolean = False
    Private _appName As String
    Private _appVersion As String
    Private _registration As SoftwareRegistration
    Private _updatesLog As String()
    Private _showPackages As Boolean

    ''' <summary>
    ''' Holds the MinorRevision of the assembly version, as returned by GetBuildVersion.
    ''' </summary>
    Private _buildVersion As Short

    Public Enum AboutImage
        S200Eval
        S200KineticsSummary
    End Enum

    ''' <summary>
    ''' The update log is passed only when SoftwareUpdates.IsAvailable; otherwise it stays Nothing,
    ''' and Initialize then hides the updates panel.
    ''' </summary>
    Public Shared Sub ShowSplashScreen(ByVal parentForm As Form)
        Dim updatesLog As String() = Nothing
        If SoftwareUpdates.IsAvailable Then
            updatesLog = SoftwareUpdates.Updates
        End If
        ShowSplashScreen(parentForm, "Solrato S200 Evaluation Software", S200EvalGlobal.applicationVersion_gb, S200EvalGlobal.softwareRegistration, updatesLog, True, AboutImage.S200Eval)
    End Sub

    Public Shared Sub ShowSplashScreen(ByVal parentForm As Form, ByVal appName As String, ByVal appVersion As String, ByVal registration As SoftwareRegistration, ByVal updatesLog As String(), ByVal showPackages As Boolean, ByVal img As AboutImage)
        ' An existing splash is only re-parented. The new arguments are ignored and its timer is
        ' not restarted.
        If _instance_st IsNot Nothing Then
            _instance_st._parentForm = parentForm
            _instance_st.Owner = parentForm
        Else
            _instance_st = New AboutDialogBox(parentForm, appName, appVersion, registration, updatesLog, showPackages, img, GetBuildVersion)
            With _instance_st
                .StartPosition = FormStartPosition.CenterScreen
                ' Initialize runs before Show so the labels are already filled when the form first
                ' appears; Refresh then paints it at once.
                .Initialize()
                .Text = ""
                ._licenseAgreementButton.Visible = False
                ._parentForm = parentForm
                .Owner = parentForm
                ._closeButton.Visible = False

                .Label1.Text = ._appName
                .Show()
                .Refresh()
                ' 5000 ms, so the splash closes itself after five seconds in _splashTimer_Tick.
                ._splashTimer.Interval = 5000
                ._splashTimer.Enabled = True
            End With
        End If
    End Sub

    Public Shared Sub CloseWhenFocusIsLost()
        If _instance_st IsNot Nothing Then
            Try
                ' Focusing the splash lets a later focus change raise OnLostFocus. Any error from
                ' Focus is ignored, and the flag is set either way.
                _instance_st.Focus()
            Catch ex As Exception
            End Try
            _instance_st._closeIfLosingFocus = True
        End If
    End Sub

    Public Shared Sub HideSplashScreen()
        If _instance_st IsNot Nothing Then
            ' Closes whichever instance is tracked, including one opened by ShowDialog.
            _instance_st.Close()
            _instance_st = Nothing
        End If
    End Sub

    Public Shared Sub ShowDialog(ByVal parentForm As Form)
        Dim updatesLog As String() = Nothing
        If SoftwareUpdates.IsAvailable Then
            updatesLog = SoftwareUpdates.Updates
        End If
        ShowDialog(parentForm, "Solrato S200 Evaluation Software", S200EvalGlobal.applicationVersion_gb, S200EvalGlobal.softwareRegistration, updatesLog, True, AboutImage.S200Eval)
    End Sub

    Public Shared Sub ShowDialog(ByVal parentForm As Form, ByVal appName As String, ByVal appVersion As String, ByVal registration As SoftwareRegistration, ByVal updatesLog As String(), ByVal showPackages As Boolean, ByVal img As AboutImage)
        If _instance_st IsNot Nothing Then
            ' An open splash is closed before the modal dialog replaces it as the tracked
            ' instance.
            _instance_st.Close()
        End If
        _instance_st = New AboutDialogBox(parentForm, appName, appVersion, registration, updatesLog, showPackages, img, GetBuildVersion)
        With _instance_st
            ._parentForm = parentForm
            .Text = "About " & ._appName
            ._closeButton.Visible = True
            .StartPosition = FormStartPosition.CenterParent
            .Initialize()
            .Label1.Text = ._appName
        End With
        ' The local copy keeps hold of this form for Dispose, even if the shared field is cleared
        ' or replaced during the modal loop.
        Dim dlg As AboutDialogBox = _instance_st
        DirectCast(dlg, Solrato.Windows.Forms.CloseableBaseForm).ShowDialog(parentForm)
        If _instance_st Is dlg Then
            _instance_st = Nothing
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Only stores the arguments. Labels that depend on them are filled by Initialize, which
    ''' callers run afterwards.
    ''' </summary>
    Private Sub New(ByVal parentForm As Form, ByVal appName As String, ByVal appVersion As String, ByVal registration As SoftwareRegistration, ByVal updatesLog As String(), ByVal showPackages As Boolean, ByVal img As AboutImage, ByVal buildVersion As Short)
        Me._parentForm = parentForm
        Me._appName = appName
        Me._appVersion = appVersion
        Me._registration = registration
        Me._updatesLog = updatesLog
        Me._showPackages = showPackages
        Me._buildVersion = buildVersion

        ' This call is required by the Windows Form Designer.
        '
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        '

        If Not Me._GxPmoduleLabel.Text.EndsWith(" ") Then
            ' Keeps exactly one space before the version: a designer text of "GxP module" gets " "
            ' plus the version, while a text already ending in a space gets the version appended
            ' directly.
            Me._GxPmoduleLabel.Text &= " " & Solrato.S200.SharedModules.InstalledAddonPackages.GxpPackageVersion
        Else
            Me._GxPmoduleLabel.Text &= Solrato.S200.SharedModules.InstalledAddonPackages.GxpPackageVersion
        End If

        Me.PictureBox1.Image = My.Resources.S200_Line_Dawings
    End Sub

    Private Sub _splashTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _splashTimer.Tick
        ' A dialog opened meanwhile (e.g. by the file given on the command line) disables the
        ' splash, and Mono ignores Close on a disabled form: the splash waits for the next tick.
        If Not Enabled Then Return
        ' The timer is stopped before Close so the tick acts only once.
        _splashTimer.Enabled = False
        Close()
        If _instance_st Is Me Then
            _instance_st = Nothing
        End If
    End Sub

    Private Sub _closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Setting DialogResult on a modal form closes it and makes ShowDialog return OK.
            DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Shared Function GetBuildVersion() As Short
        Dim v As Version = System.Reflection.Assembly.GetCallingAssembly().GetName().Version()
        Return v.MinorRevision
    End Function

    Private Sub ShowRegistrationInformation()
        With Me._registration
            _registeredDepartmentLabel.Text = .Department
            _registeredOrganizationLabel.Text = .Organisation
            _registeredSerialLabel.Text = .SerialNumber
        End With
    End Sub

    Private Sub Initialize()
        ' Replaces the "#" placeholder in the designer text: "Version #" with version "2.1" and
        ' build 4 becomes "Version 2.1 (Build: 4)". The invariant culture keeps the digits
        ' independent of regional settings.
        _versionLabel.Text = _versionLabel.Text.Replace("#", _appVersion) & " (Build: " & _buildVersion.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

        ShowRegistrationInformation()
        If _updatesLog IsNot Nothing Then
            With _updatesListBox.Items
                .Clear()
                For Each logText As String In _updatesLog
                    .Add(logText)
                Next
            End With
        Else
            ' Without a log, the details panel moves up into the place of the hidden updates
            ' panel.
            _updatesPanel.Visible = False
            _detailsPanel.Location = _updatesPanel.Location
        End If
    End Sub

    Protected Overloads Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        Try
            If _closeIfLosingFocus Then
                Close()
                If _instance_st Is Me Then
                    _instance_st = Nothing
                End If
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputed on every resize. The updates panel sits directly under the version label, lowered
    ''' by the GxP label's height when that label is shown.
    ''' </summary>
    Protected Overloads Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        If _showPackages Then
            _GxPmoduleLabel.Visible = InstalledAddonPackages.GxpPackagedInstalled()
            If Not InstalledAddonPackages.GxpPackagedInstalled() Then
                _updatesPanel.Top = _versionLabel.Top + _versionLabel.Height
            ElseIf InstalledAddonPackages.GxpPackagedInstalled() Then
                _updatesPanel.Top = _versionLabel.Top + _versionLabel.Height + _GxPmoduleLabel.Height
            End If
        Else
            _GxPmoduleLabel.Visible = False
            _updatesPanel.Top = _versionLabel.Top + _versionLabel.Height
        End If
        If _updatesLog Is Nothing Then
            _detailsPanel.Location = _updatesPanel.Location
            ' Height minus ClientSize.Height is the window frame. Adding the content heights plus
            ' a fixed 75 sets the client area. The Resize that this raises computes the same value
            ' again, so the layout settles.
            Me.Height = Me.Height - Me.ClientSize.Height + _updatesPanel.Top + _detailsPanel.Height + _copyrightPanel.Height * 2 + 75
        End If
    End Sub

    Private Sub _licenseAgreementButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _licenseAgreementButton.Click
        ' Owner keeps the license dialog above this form, and Using disposes it after it closes.
        Using dlg As New LicenseAgreementDialog(False, _appName)
            dlg.Owner = Me
            dlg.ShowDialog()
        End Using
    End Sub
End Class
