Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.DatabaseInterface.DataAccessLayer


''' <summary>
''' Holds the user of this session: the operating system user, looked up by name in
''' X100.SOLRATOUSER through the database interface.
''' </summary>
Public Class SecurityManager

    Public Enum ApplicationType
        Evaluation
    End Enum

    Private Shared _instance As SecurityManager
    Private _currentUser As User

    Public Shared ReadOnly Property Instance() As SecurityManager
        Get
            If _instance Is Nothing Then
                _instance = New SecurityManager()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Puts the startup folder first on the PATH of this process, so that the libraries beside
    ''' the executable are found by the processes and libraries it loads.
    ''' </summary>
    Public Shared Sub CheckAndUpdateEnvironmentPaths()
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        If path Is Nothing OrElse Not path.Split(System.IO.Path.PathSeparator).Contains(Application.StartupPath) Then
            Environment.SetEnvironmentVariable("PATH", Application.StartupPath & System.IO.Path.PathSeparator & path)
        End If
    End Sub

    ''' <summary>
    ''' Looks the operating system user up by name; a user met for the first time is added with
    ''' the same name as full name. Database failures are thrown as DatabaseInterfaceException.
    ''' </summary>
    Public Sub CheckUserAndSetCurrentUser(ByVal application As ApplicationType)
        Dim userService As New DataServiceLayer.UserService()
        Dim userName As String = Environment.UserName
        Dim users As UserDataSet = userService.GetOneUser(userName)

        If users.USER.Count = 0 Then
            _currentUser = New User(userService.CreateUser(userName, userName))
        Else
            _currentUser = New User(users.USER(0))
        End If
    End Sub

    Public ReadOnly Property CurrentUser() As User
        Get
            Return _currentUser
        End Get
    End Property

    ''' <summary>
    ''' The name of the connection in use, so that data kept per connection stays apart.
    ''' </summary>
    Public ReadOnly Property CurrentConnectionId() As String
        Get
            Return ConnectionStringHandler.Instance.SelectedConnectionName
        End Get
    End Property

    ''' <summary>
    ''' Asks the database ([dbo].[Is_SID_Administrator]) on each call.
    ''' </summary>
    Public ReadOnly Property IsCurrentUserAdministrator() As Boolean
        Get
            Return New DataServiceLayer.UserService().IsUserAdministrator()
        End Get
    End Property

End Class
