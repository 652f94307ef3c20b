Imports System.Globalization
''' <summary>
''' Holds the setttings/user-preferences for EULA.
''' </summary>
''' <remarks>
''' A holder class - with IniFile as the data holder. May be extended with logging and other features.
'''
''' The class has "private" setters. This is ok as long as no remoting error will appear; binary-serializer does NOT handle
''' private setters otherwise; if a serialized version of this class or one of its properties will need to be transported
''' over the remote connection. Replace the private setters with public setters in such scenario, or serialized as an XML-string.
''' </remarks>
Public Class EulaSettings

    ''' <summary>
    ''' No value is cached here; every property reads or writes the IniFile directly.
    ''' </summary>
    Private _iniFile As IniFile


    ''' <summary>
    ''' Holding the settings value/data.
    ''' </summary>
    ''' <param name="iniFile">The IniFile to handle the data persistency. Initialized in MainApp.</param>
    ''' <remarks>
    ''' Settings file is located in Local users (All Users) - non-portable settings 
    ''' - not following user as roaming profile. 
    ''' </remarks>
    Public Sub New(ByVal iniFile As IniFile)
        ' The argument is not checked; a Nothing IniFile fails only on the first property access.
        _iniFile = iniFile
    End Sub

#Region " Sections/keys "

    ''' <summary>
    ''' These section and key names are the stored format; renaming one makes existing files read as
    ''' the defaults.
    ''' </summary>
    Private Const Section_Settings As String = "Settings"
    Private Const Key_DontShowEulaAtStartup As String = "HideEulaAtStartup"
    Private Const Section_EulaAccepted As String = "EulaAccepted"
    Private Const Key_IsAccepted As String = "IsAccepted"
    Private Const Key_AcceptedInAppVersion As String = "AppVersion"
    Private Const Key_AcceptedAtTimeStamp As String = "TimeStamp"

#End Region


#Region " Public properties "

    ''' <summary>
    ''' Gets/sets the value of whether the EULA dialog should be shown or not at
    ''' application start-up.
    ''' </summary>
    ''' <remarks>
    ''' This value does not affect the mechanism to check for a "missing" acceptance
    ''' of the EULA. This value is just a user preference, or more likely, a preference for
    ''' the common user.
    ''' </remarks>
    Public Property HideEulaAtStartup() As Boolean
        Get
            ' A missing key reads as False, so a new file shows the dialog at start-up.
            Return _iniFile.GetBoolean(Section_Settings, Key_DontShowEulaAtStartup, False)
        End Get
        Set(ByVal value As Boolean)
            _iniFile.SetBoolean(Section_Settings, Key_DontShowEulaAtStartup, value)
        End Set
    End Property

    ''' <summary>
    ''' Get/private-sets the value of whether the EULA-dialog is accepted or not. 
    ''' </summary>
    Public Property EulaAccepted() As Boolean
        Get
            Return _iniFile.GetBoolean(Section_EulaAccepted, Key_IsAccepted, False)
        End Get
        Private Set(ByVal value As Boolean)
            _iniFile.SetBoolean(Section_EulaAccepted, Key_IsAccepted, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets the version when the EULA is accepted.
    ''' </summary>
    ''' <remarks>
    ''' Together with the current version of an application, the application should
    ''' be able to find out what version the acceptance was given for, even if this value
    ''' differs. In such case the acceptance is no longer valid, MustEulaBeAccepted returns 
    ''' true, and the EULA-dialog should be shown again.
    ''' </remarks>
    Public Property AcceptedInAppVersion() As String
        Get
            Return _iniFile.GetString(Section_EulaAccepted, Key_AcceptedInAppVersion, "")
        End Get
        Private Set(ByVal value As String)
            _iniFile.SetString(Section_EulaAccepted, Key_AcceptedInAppVersion, value)
        End Set
    End Property

    Public Sub AcceptEula(ByVal applicationVersion As String)
        Me.EulaAccepted = True
        ' The timestamp is set only on the first acceptance or when the version changes. Accepting
        ' the same version again keeps the original time.
        If Me.AcceptedAtTimeStamp = "" Or Me.AcceptedInAppVersion <> applicationVersion Then
            ' The invariant culture keeps the stored text independent of the user's regional
            ' settings.
            Me.AcceptedAtTimeStamp = DateTime.Now.ToString(DateTimeFormatInfo.InvariantInfo)
        End If
        ' The version is written after the comparison above; writing it first would make that
        ' comparison always equal.
        Me.AcceptedInAppVersion = applicationVersion
    End Sub


    ''' <summary>
    ''' Gets the timestamp when the EULA is accepted.
    ''' </summary>
    ''' <remarks>In the same fashion as for <see cref="AcceptedInAppVersion">AcceptedInAppVersion</see>, 
    ''' the application should be able to find out if the acceptance is valid, together with the value of the 
    ''' current version.</remarks>
    Public Property AcceptedAtTimeStamp() As String
        Get
            Return _iniFile.GetString(Section_EulaAccepted, Key_AcceptedAtTimeStamp, "")
        End Get
        Private Set(ByVal value As String)
            _iniFile.SetString(Section_EulaAccepted, Key_AcceptedAtTimeStamp, value)
        End Set
    End Property

#End Region


    ''' <summary>
    ''' The settings of the running program (the S200 programs open it so), kept in Eula.ini in
    ''' its user application data folder.
    ''' </summary>
    Public Shared ReadOnly Property ForCurrentApplication() As EulaSettings
        Get
            Return New EulaSettings(New IniFile(System.IO.Path.Combine(Application.UserAppDataPath, "Eula.ini"), True))
        End Get
    End Property

    ''' <summary>
    ''' True when the running program must show the EULA at start-up (see MustEulaBeAccepted).
    ''' </summary>
    Public Shared Function CanShowEULA() As Boolean
        Return ForCurrentApplication.MustEulaBeAccepted(Application.ProductVersion)
    End Function

    ''' <summary>
    ''' Returns flag indicating if the EULA must be (shown and) accepted or not.
    ''' </summary>
    ''' <param name="currentVersion">The currently used application version</param>
    ''' <remarks>
    ''' The application should check if EULA is accepted for the current version before using
    ''' the application. If the current version is new i.e. not same as the version when the EULA was accepted, 
    ''' the justaposition should be that the EULA needs to be accepted again.
    ''' If the current version is new, then the show-at-start-up setting is ignored.
    ''' </remarks>
    Public Function MustEulaBeAccepted(ByVal currentVersion As String) As Boolean

        ' Returns True when the version differs, acceptance is missing, or HideEulaAtStartup is
        ' False. So even an accepted current version asks again at start-up unless hiding is set.
        ' Equals is ordinal and case-sensitive, and a Nothing currentVersion throws.
        Return (currentVersion.Equals(Me.AcceptedInAppVersion) = False) Or (Me.EulaAccepted = False) Or (Me.HideEulaAtStartup = False)
    End Function


End Class
