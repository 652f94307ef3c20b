''' <summary> Securitybased access levels </summary>
Public Enum UserAccessLevel
    ''' <summary> User access level </summary>
    User

    ''' <summary>Developer access level </summary>
    Developer

    ''' <summary>Administrator access level</summary>
    Administrator
End Enum
