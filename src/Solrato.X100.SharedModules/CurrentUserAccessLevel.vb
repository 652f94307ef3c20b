' Works out the current Windows user's access level from membership in three groups qualified with
' this machine's name, and exposes it through shared members. A single private instance is created
' on first access and keeps the level for the life of the process. Level checks compare the enum's
' underlying integers.
Imports System.Security.Principal

Public Class CurrentUserAccessLevel

  Private Shared _instance As CurrentUserAccessLevel
  Private _currentUserLevel As SolratoUserAccessLevels = SolratoUserAccessLevels.NotMemberOfAnySolratoGroup


#Region "Constructors"

    Private Sub New()
        ' The machine-name prefix means only groups of this computer match, e.g.
        ' "MACHINE\BIAuser".
        Dim machinedomain As String = System.Environment.MachineName & "\"
        Dim id As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim p As New WindowsPrincipal(id)
        _currentUserLevel = SolratoUserAccessLevels.NotMemberOfAnySolratoGroup

        'the search is from the highest to the lowest access level
        If p.IsInRole(machinedomain & "BIAuser") Then _currentUserLevel = SolratoUserAccessLevels.User
        ' Each later match overwrites the earlier one. A member of several groups ends up with the
        ' last matching level, Administrator over Developer over User.
        If p.IsInRole(machinedomain & "BIAdeveloper") Then _currentUserLevel = SolratoUserAccessLevels.Developer
        If p.IsInRole(machinedomain & "BIAadministrator") Then _currentUserLevel = SolratoUserAccessLevels.Administrator
    End Sub

#End Region


#Region "Properties"

    Private Shared ReadOnly Property Instance() As CurrentUserAccessLevel
        Get
            If _instance Is Nothing Then _instance = New CurrentUserAccessLevel()
            Return _instance
        End Get
    End Property

    Public Shared ReadOnly Property CurrentUserLevel() As SolratoUserAccessLevels
        Get
            Return Instance._currentUserLevel
        End Get
    End Property

#End Region


#Region "Public methods"

    Public Shared Function HaveAtleastRequiredAccessLevel(ByVal requiredAccessLevel As SolratoUserAccessLevels) As Boolean

        ' Compares the underlying integer values, so a higher enum value counts as more access.
        Return CType(CurrentUserLevel(), Integer) >= CType(requiredAccessLevel, Integer)

    End Function

    Public Shared Function HaveExacltyRequiredAccessLevel(ByVal requiredAccessLevel As SolratoUserAccessLevels) As Boolean

        ' True only for an exact match, so a higher level than the one required returns False.
        Return CurrentUserLevel = requiredAccessLevel

    End Function

#End Region


#Region "Helper functions"

  ''' <summary>
  ''' Overwrites the cached level. Because the instance is kept for the process, every later check
  ''' sees the new level.
  ''' </summary>
  Public Shared Sub SetCurrentUserLevel_DEBUGONLY(ByVal newUserLevel As SolratoUserAccessLevels)
    Instance._currentUserLevel = newUserLevel
  End Sub

#End Region

End Class
