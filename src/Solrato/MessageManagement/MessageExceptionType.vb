Namespace MessageManagement

#Region " Enums "
    ''' <summary>
    ''' A list of message queuing related enumeration of errors.
    ''' </summary>
    Public Enum MessageExceptionType
        ''' <summary>
        ''' ManagerBusy is value zero and the default for unassigned variables.
        ''' </summary>
        ManagerBusy
        MessageNotFound
    End Enum
#End Region

End Namespace
