' Declares three values visible only inside this assembly: no is 0, yes 1, always 2.
Namespace ExceptionManagement
    Friend Enum ShowDetailedMessage
        no
        yes
        always
    End Enum
End Namespace
