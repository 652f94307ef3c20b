Imports System.Reflection

Module S200KinSummaryGlobal

#Region " Constants "

	Public Const APPLICATION_FULLNAME As [String] = "Solrato S200 Kinetics Summary Software"
	Public Const APPLICATION_SHORTNAME As [String] = "S200KinSummary"

#End Region

#Region " Public Methods "


	Private _applicationMajorVersion As Integer
	Private _applicationMinorVersion As Integer
	Private _applicationBuildVersion As Integer
	''' <summary>
	''' These flags are separate from the values because a version part can legitimately be 0, so
	''' zero cannot mean "not yet read".
	''' </summary>
	Private _applicationMajorVersionHasBeenRead As Boolean
	Private _applicationMinorVersionHasBeenRead As Boolean
	Private _applicationBuildVersionHasBeenRead As Boolean

	Private _applicationVersion As String = String.Empty
	''' <summary>
	''' Module initializers run in declaration order, so _applicationVersion is already String.Empty
	''' when ApplicationVersion runs here.
	''' </summary>
	Public APPLICATION_VERSION As [String] = ApplicationVersion()
	Private Function ApplicationMajorVersion() As Integer
		If _applicationMajorVersionHasBeenRead Then
			Return _applicationMajorVersion
		Else
			_applicationMajorVersion = Assembly.GetEntryAssembly.GetName.Version.Major
			_applicationMajorVersionHasBeenRead = True
			Return _applicationMajorVersion
		End If
	End Function
	Private Function ApplicationMinorVersion() As Integer
		If _applicationMinorVersionHasBeenRead Then
			Return _applicationMinorVersion
		Else
			_applicationMinorVersion = Assembly.GetEntryAssembly.GetName.Version.Minor
			_applicationMinorVersionHasBeenRead = True
			Return _applicationMinorVersion
		End If
    End Function
    Private Function ApplicationBuildVersion() As Integer
        If _applicationBuildVersionHasBeenRead Then
            Return _applicationBuildVersion
        Else
            _applicationBuildVersion = Assembly.GetEntryAssembly.GetName.Version.Build
            _applicationBuildVersionHasBeenRead = True
            Return _applicationBuildVersion
        End If
    End Function
    Private Function ApplicationVersion() As String
        ' The string cache uses emptiness as its not-read marker. The assembled text always
        ' contains dots, so it is never empty once built.
        If Not String.IsNullOrEmpty(_applicationVersion) Then
            Return _applicationVersion
        Else
            Dim s As Version = Assembly.GetEntryAssembly.GetName.Version
            ' The three parts are joined with "." by string concatenation of their integer values.
            _applicationVersion = ApplicationMajorVersion() & "." & ApplicationMinorVersion() & "." & ApplicationBuildVersion()
            Return _applicationVersion
        End If
    End Function

#End Region

End Module
