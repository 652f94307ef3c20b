''' <summary>
''' Lists the help subjects for the password, signature and user-management screens.
''' </summary>
Friend Enum HelpTopics
    PasswordProperties
    ChangePassword
    Signature
    ViewAllUsers
    CreateUser
    EditUser
End Enum
