''' <summary>
''' Zero is the enum default, so an unset level reads as NotMemberOfAnySolratoGroup.
''' </summary>
Public Enum SolratoUserAccessLevels
    NotMemberOfAnySolratoGroup = 0
    User = 1
    Developer = 2
    Administrator = 3
    ' The names the S200 programs use for the same levels (groups BIAuser, BIAdeveloper, BIAadministrator).
    LevelUnknown = NotMemberOfAnySolratoGroup
    BIAuser = User
    [Operator] = User
    BIAdeveloper = Developer
    BIAadministrator = Administrator
    Supervisor = Administrator
    SolratoExpert = Administrator
End Enum
