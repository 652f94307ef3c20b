''' <summary>
''' Zero is the enum default, so an unset level reads as NotMemberOfAnySolratoGroup.
''' </summary>
Public Enum SolratoUserAccessLevels
    NotMemberOfAnySolratoGroup = 0
    User = 1
    Developer = 2
    Administrator = 3
End Enum
