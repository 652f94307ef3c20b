Imports Microsoft.VisualBasic
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.[Shared]
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32

''' <summary>
''' Application-wide state. MainForm, ProductIcon and softwareRegistration stay Nothing until
''' GlobalInitialization runs.
''' </summary>
Module S200EvalGlobal

    ' Global entries for the application - these are written to the registry at installation time
    Public Const APPLICATION_FULLNAME As String = "Solrato S200 Evaluation Software"

    ' Get the major and minor versions from the assembly
    Private _applicationMajorVersion As Integer
    Private _applicationMinorVersion As Integer
    Private _applicationBuildVersion As Integer
    Private _applicationMajorVersionHasBeenRead As Boolean
    Private _applicationMinorVersionHasBeenRead As Boolean
    Private _applicationBuildVersionHasBeenRead As Boolean

    ''' <summary>
    ''' Module fields are initialized top to bottom. _applicationVersion must stay above
    ''' applicationVersion_gb, otherwise its String.Empty initializer would run after
    ''' APPLICATION_VERSION and clear the cached string.
    ''' </summary>
    Public APPLICATION_MAJORVER As Integer = ApplicationMajorVersion()
    Public APPLICATION_MINORVER As Integer = ApplicationMinorVersion()
    Private _applicationVersion As String = String.Empty

    Private _mainForm As MainForm

    ''' <summary>
    ''' Holds plain major.minor.build until GlobalInitialization replaces it with the edition-merged
    ''' form.
    ''' </summary>
    Public applicationVersion_gb As String = APPLICATION_VERSION() ''' Complete application version number including edition

    Public softwareRegistration As SoftwareRegistration

    Private _productIcon As Icon

#Region " public methods "

    ''' <summary>
    ''' Must run before MainForm, ProductIcon or softwareRegistration are read.
    ''' </summary>
    Public Sub GlobalInitialization(ByVal mainForm As Main.MainForm)

        _mainForm = mainForm

        applicationVersion_gb = SoftwareUpdates.MergeVersionNumberAndEdition(APPLICATION_VERSION)
        softwareRegistration = New SoftwareRegistration()

        softwareRegistration = New SoftwareRegistration

        _productIcon = My.Resources.evalProduct_256x256

    End Sub

    Public ReadOnly Property MainForm() As MainForm
        Get
            Return _mainForm
        End Get
    End Property

    Public ReadOnly Property ProductIcon() As Icon
        Get
            Return _productIcon
        End Get
    End Property

#End Region

#Region " private methods "

    ''' <summary>
    ''' Returns the major version number according to current application assembly.
    ''' </summary>
    Private Function ApplicationMajorVersion() As Integer

        ' So, we don't have to keep calling a function
        If (_applicationMajorVersionHasBeenRead) Then

            Return _applicationMajorVersion

        Else

            ' Reads the version of the process's entry executable rather than of this module's own
            ' assembly.
            Dim myManifestVersion As Version = System.Reflection.Assembly.GetEntryAssembly.GetName().Version
            _applicationMajorVersion = myManifestVersion.Major
            _applicationMajorVersionHasBeenRead = True

            Return _applicationMajorVersion

        End If

    End Function

    ''' <summary>
    ''' Returns the minor version number according to current application assembly.
    ''' </summary>
    Private Function ApplicationMinorVersion() As Integer


        ' So, we don't have to keep calling a function
        If (_applicationMinorVersionHasBeenRead) Then

            Return _applicationMinorVersion

        Else

            Dim myManifestVersion As Version = System.Reflection.Assembly.GetEntryAssembly.GetName().Version
            _applicationMinorVersion = myManifestVersion.Minor
            _applicationMinorVersionHasBeenRead = True

            Return _applicationMinorVersion

        End If

    End Function

    ''' <summary>
    ''' Returns the build version number according to current application assembly.
    ''' </summary>
    Private Function ApplicationBuildVersion() As Integer

        ' So, we don't have to keep calling a function
        If (_applicationBuildVersionHasBeenRead) Then

            Return _applicationBuildVersion

        Else

            Dim myManifestVersion As Version = System.Reflection.Assembly.GetEntryAssembly.GetName().Version
            _applicationBuildVersion = myManifestVersion.Build
            _applicationBuildVersionHasBeenRead = True

            Return _applicationBuildVersion

        End If

    End Function

    'Returns the version number of the current assemblies
    Private Function APPLICATION_VERSION() As String

        ' An empty string means the version has not been built yet.
        If Not String.IsNullOrEmpty(_applicationVersion) Then
            Return _applicationVersion
        End If

        Dim myManifestVersion As Version = System.Reflection.Assembly.GetEntryAssembly.GetName().Version

        _applicationVersion = CStr(ApplicationMajorVersion()) & "." & CStr(ApplicationMinorVersion()) & "." & CStr(ApplicationBuildVersion())

        Return _applicationVersion
    End Function

#End Region

End Module
