' Translates SQL Server errors raised through SqlClient into DatabaseInterfaceException values and
' shows those exceptions to the user. Service code catches a SqlException and passes it, with a
' fallback type, to CheckDatabaseException. That method reads the server error number and looks
' for known constraint names in the message text, then throws a typed exception; anything it does
' not recognise is thrown with the fallback type. UI code later hands the typed exception to
' ShowDatabaseInterfaceExceptionDialog. That method shows a short stored message for a fixed set
' of types and sends every other type to the general exception dialog.
Imports Solrato.ExceptionManagement


Public Module DatabaseErrors

    ''' <summary>
    ''' constants to be used for all database common errors
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Enum DatabaseCommonErrors
        ''' <summary>
        ''' Matched against SqlException.Number, the server's error number, and never against the
        ''' message text. Only these three numbers get a specific mapping; every other number goes
        ''' straight to the caller's default type.
        ''' </summary>
        UniqueConstraintViolated = 2627
        ''' <summary>
        ''' This single number is split in two further down by whether the message contains DELETE,
        ''' so one constraint name can map to two different exception types.
        ''' </summary>
        ParentNotfound = 547
        ''' <summary>
        ''' Mapped by number alone to DBfull, with no look at the message and no regard for the
        ''' caller's default.
        ''' </summary>
        DatabaseFull = 1827
    End Enum

    ''' <summary>
    ''' Analyses generic database errors and maps it to a specific database interface exception.
    ''' </summary>
    ''' <param name="ex">Original System.Data.SqlClient.SqlException</param>
    ''' <param name="defaultExeptionType">Specifies a default exception type
    ''' that will be used if no specific error has been found
    ''' </param>
    ''' <remarks></remarks>
    Public Sub CheckDatabaseException(ByVal ex As SqlClient.SqlException, ByVal defaultExeptionType As DatabaseInterfaceExceptionType)

        ' Never returns normally. Each matched case throws, and any other path leaves the Select
        ' and reaches the default throw at the end. This includes a known number whose message
        ' names no listed constraint. Callers' Catch blocks therefore end in this call.
        Select Case ex.Number

            ' DBfull wins whatever default the caller passed, so a full database during CreateUser
            ' surfaces as DBfull, not CreateUserFailed.
            Case DatabaseCommonErrors.DatabaseFull
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DBfull, ex)
            Case DatabaseCommonErrors.UniqueConstraintViolated
                ' Constraint names are found by case-sensitive substring search in the server
                ' message, tested top to bottom, and the first hit wins. A unique constraint not
                ' in this list falls through to the caller's default type.
                If ex.Message.Contains("SOLRATOUSER_UK1") Then
                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateUserFailedNameExists, ex)
                ElseIf ex.Message.Contains("SYSTEMEVENTLOG_UK") Then
                    ' For example, a message naming PROJECTITEM_UK fails the PROJECT_UK test
                    ' below, because the text after PROJECT is ITEM, not an underscore. It
                    ' therefore maps to CreateProjectItemFailedNameExists.
                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateSystemEventLogFailedIndexNotUnique, ex)
                ElseIf ex.Message.Contains("PROJECT_UK") Then
                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateProjectFailedNameExists, ex)
                ElseIf ex.Message.Contains("PROJECTITEM_UK") Then
                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateProjectItemFailedNameExists, ex)
                ElseIf ex.Message.Contains("GA_UK") Then
                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateGuidedAssayFailedNameExists, ex)
                ElseIf ex.Message.Contains("KEYWORDS_UK") Then
                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateKeywordFailedNameExists, ex)
                End If

            ' A message containing DELETE selects the ChildRecord types, values 39 to 58. Any
            ' other message selects the FailedNoExisting types, values 19 to 38. The DELETE test
            ' is itself a case-sensitive substring search over the whole message text.
            Case DatabaseCommonErrors.ParentNotfound
                If ex.Message.Contains("DELETE") Then
                    ' For the USER_ constraints, a trailing 1 maps to a CreatedBy type and a
                    ' trailing 2 to a ModifiedBy type (ModifyBy for keywords). The same holds in
                    ' the non-DELETE branch, though the names are tested there in a different
                    ' order.
                    If ex.Message.Contains("USER_KEYWORDS_FK1") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UserChildRecordKeywordsCreatedBy, ex)
                    ElseIf ex.Message.Contains("USER_KEYWORDS_FK2") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UserChildRecordKeywordsModifyBy, ex)
                    ElseIf ex.Message.Contains("GA_GUIDEDASSAYKEYWORDS_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GuidedAssyKeywordsChildRecordGaId, ex)
                    ElseIf ex.Message.Contains("KEYWORDS_GAKEYWORDS_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GuidedAssyKeywordsChildRecordKeywordsId, ex)
                    ElseIf ex.Message.Contains("PROJECTITEM_PIKEYWORDS_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemKeywordsChildRecordProjectItemId, ex)
                    ElseIf ex.Message.Contains("KEYWORDS_PIKEYWORDS_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemKeywordsChildRecordKeywordsId, ex)
                    ElseIf ex.Message.Contains("PROJECTITEMMETADATA_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemMetaDataChildRecordProjectItemId, ex)
                    ElseIf ex.Message.Contains("GUIDEDASSAYMETADATA_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GuidedAssayMetaDataChildRecordGaId, ex)
                    ElseIf ex.Message.Contains("GA_PROJECTITEMMAP_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemMapChildRecordGuidedAssayGaId, ex)
                    ElseIf ex.Message.Contains("PROJECTITEM_PROJECTITEMMAP_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemMapChildRecordProjectItemId, ex)
                    ElseIf ex.Message.Contains("USER_PROJECT_FK2") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UserChildRecordProjectModifiedBy, ex)
                    ElseIf ex.Message.Contains("USER_PROJECT_FK1") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UserChildRecordProjectCreatedBy, ex)
                    ElseIf ex.Message.Contains("USER_PROJECTITEM_FK2") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UserChildRecordProjectItemModifiedBy, ex)
                    ElseIf ex.Message.Contains("USER_PROJECTITEM_FK1") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UserChildRecordProjectItemCreatedBy, ex)
                    ElseIf ex.Message.Contains("PROJECT_PROJECTITEM_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectChildRecordProjectItemProjectId, ex)
                    ElseIf ex.Message.Contains("USER_GA_FK1") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UserChildRecordGuidedAssayCreatedBy, ex)
                    ElseIf ex.Message.Contains("USER_GA_FK2") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UserChildRecordGuidedAssayModifiedBy, ex)
                    ElseIf ex.Message.Contains("PROJECT_GA_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectChildRecordGuidedAssayProjectId, ex)
                    ElseIf ex.Message.Contains("USER_SYSTEMEVENTLOG_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UserChildRecordSystemeventlogUserId, ex)
                    ElseIf ex.Message.Contains("PROJECTITEM_SYSTEMEVENTLOG_FK") Then
                        ' If no listed name matches, this branch ends without throwing, and the
                        ' default type at the end is used even though the message mentioned
                        ' DELETE.
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemChildSystemeventlogProjectitemId, ex)

                    End If
                Else
                    ' Every constraint name tested in the DELETE branch is tested here too. Each
                    ' maps to the FailedNoExisting counterpart of the type used there.
                    If ex.Message.Contains("GA_PROJECTITEMMAP_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemMapFailedNoExistingGuidedAssay, ex)
                    ElseIf ex.Message.Contains("PROJECTITEM_PROJECTITEMMAP_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemMapFailedNoExistingProjectItem, ex)
                    ElseIf ex.Message.Contains("USER_PROJECT_FK2") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectFailedNoExistingUserModifiedBy, ex)
                    ElseIf ex.Message.Contains("USER_PROJECT_FK1") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectFailedNoExistingUserCreatedBy, ex)
                    ElseIf ex.Message.Contains("USER_PROJECTITEM_FK2") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemFailedNoExistingUserModifiedBy, ex)
                    ElseIf ex.Message.Contains("USER_PROJECTITEM_FK1") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemFailedNoExistingUserCreatedBy, ex)
                    ElseIf ex.Message.Contains("PROJECT_PROJECTITEM_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemFailedNoExistingProject, ex)
                    ElseIf ex.Message.Contains("USER_GA_FK1") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GuidedAssayFailedNoExistingUserCreatedBy, ex)
                    ElseIf ex.Message.Contains("USER_GA_FK2") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GuidedAssayFailedNoExistingUserModifiedBy, ex)
                    ElseIf ex.Message.Contains("PROJECT_GA_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GuidedAssayFailedNoExistingProjectId, ex)
                    ElseIf ex.Message.Contains("USER_SYSTEMEVENTLOG_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.SystemeventlogFailedNoExistingUserId, ex)
                    ElseIf ex.Message.Contains("PROJECTITEM_SYSTEMEVENTLOG_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.SystemeventlogFailedNoExistingProjectItem, ex)
                    ElseIf ex.Message.Contains("USER_KEYWORDS_FK1") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.KeywordsFailedNoExistingUserCreatedBy, ex)
                    ElseIf ex.Message.Contains("USER_KEYWORDS_FK2") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.KeywordsFailedNoExistingUserModifiedBy, ex)
                    ElseIf ex.Message.Contains("GA_GUIDEDASSAYKEYWORDS_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GuidedAssayKeywordsFailedNoExistingGaId, ex)
                    ElseIf ex.Message.Contains("KEYWORDS_GAKEYWORDS_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GuidedAssayKeywordsFailedNoExistingKeywordID, ex)
                    ElseIf ex.Message.Contains("PROJECTITEM_PIKEYWORDS_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemKeywordsFailedNoExistingProjectItemId, ex)
                    ElseIf ex.Message.Contains("KEYWORDS_PIKEYWORDS_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemKeywordsFailedNoExistingKeywordID, ex)
                    ElseIf ex.Message.Contains("PROJECTITEMMETADATA_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemMetadataFailedNoExistingProjectItemID, ex)
                    ElseIf ex.Message.Contains("GUIDEDASSAYMETADATA_FK") Then
                        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GuidedAssayMetadataFailedNoExistingGaID, ex)

                    End If

                End If
        End Select

        ' Reached for any number other than the three constants, and for any of them whose message
        ' names no listed constraint. For example, UserService.CreateUser passes CreateUserFailed,
        ' so an unlisted unique violation there surfaces with that type. The SqlException is
        ' passed along with it.
        Throw New DatabaseInterfaceException(defaultExeptionType, ex)
    End Sub

    ''' <summary>
    ''' Shows the error message for the fiven DatabaseInterfaceException
    ''' </summary>
    ''' <param name="parent">form on which the error message should be displayed modal</param>
    ''' <param name="dbEx"> the database error specified by DatabaseInterfaceException</param>
    ''' <remarks></remarks>
    Public Sub ShowDatabaseInterfaceExceptionDialog(ByVal parent As System.Windows.Forms.Form, ByVal dbEx As DatabaseInterfaceException)
        ' Chooses the display path by dbEx.Type alone. CreateUserFailedNameExists and every
        ' ChildRecord type are absent from this list, so they go to the ExceptionManager dialog.
        ' The only FailedNoExisting type listed is GuidedAssayFailedNoExistingProjectId, so all
        ' the others go there too.
        Select Case dbEx.Type
            Case DatabaseInterfaceExceptionType.CreateProjectItemFailedNameExists, _
                DatabaseInterfaceExceptionType.CreateProjectFailedNameExists, _
                DatabaseInterfaceExceptionType.CreateGuidedAssayFailedNameExists, _
                DatabaseInterfaceExceptionType.CreateKeywordFailedNameExists, _
                DatabaseInterfaceExceptionType.GuidedAssayFailedNoExistingProjectId, _
                DatabaseInterfaceExceptionType.DeleteProjectFailedNotEnoughPriviliges, _
                DatabaseInterfaceExceptionType.UpdateProjectFailedConcurrencyViolation, _
                DatabaseInterfaceExceptionType.UpdateGuidedAssayFailedConcurrencyViolation, _
                DatabaseInterfaceExceptionType.UpdateKeywordFailedConcurrencyViolation, _
                DatabaseInterfaceExceptionType.UpdateProjectItemFailedConcurrencyViolation, _
                DatabaseInterfaceExceptionType.UpdatesystemEventLogFailedConcurrencyViolation, _
                DatabaseInterfaceExceptionType.UpdateUserFailedConcurrencyViolation

                ' Only the type is forwarded, so the message shown cannot carry details from dbEx
                ' or its SqlException.
                MyShowMessage(parent, dbEx.Type)
            Case Else
                ' Receives the whole exception, unlike the short-message path above.
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(parent, dbEx)
        End Select


    End Sub

    ''' <summary>
    ''' Shows a message based on the given messageType
    ''' </summary>
    ''' <param name="parent">form on which the error message should be displayed modal</param>
    ''' <param name="messageType">messagetype base on which the message should be disaplayed modally</param>
    ''' <remarks></remarks>
    Public Sub MyShowMessage(ByVal parent As System.Windows.Forms.Form, ByVal messageType As DatabaseInterfaceExceptionType)
        ' parent must not be Nothing, because its Visible property is read first. A hidden parent
        ' is replaced by the form DialogBoxManager returns from GetTopForm before the dialog is
        ' shown.
        If Not parent.Visible Then
            parent = Windows.Forms.DialogBoxManager.Instance.GetTopForm
        End If
        ' The lookup key is the enum member name produced by ToString, for example
        ' UpdateUserFailedConcurrencyViolation, taken from the DatabaseInterfaceMessages set.
        ' Renaming a member therefore changes its key even though its number stays the same.
        MessageManagement.MessageManager.Instance.ShowDialog(parent, "DatabaseInterfaceMessages", messageType.ToString)
    End Sub

End Module

''' <summary>
''' Types of errors reported by the database interface
''' </summary>
Public Enum DatabaseInterfaceExceptionType
    ''' <summary>
    ''' Every member carries an explicit value. New members go at the end with the next free
    ''' number, 121, and existing values are neither reused nor shifted.
    ''' </summary>
    DBDisconnectionFailed = 0
    DBCouldNotReadConnectionStringValues = 1
    ''' <summary>
    ''' Thrown by CheckDatabaseException for the DatabaseFull number, whatever default the caller
    ''' supplied.
    ''' </summary>
    DBfull = 2
    ProjectItemMapToGuidedAssayFailed = 3
    RemoveGuidedAssayFromAllProjectItemsFailed = 4
    RemoveProjectItemFromAllGuidedAssaysFailed = 5
    RemoveProjectItemFromGuidedAssayFailed = 6
    UpdateGeneratedCurrentResultFailed = 7
    UpdateMultipleGeneratedCurrentResultColumnFailed = 8
    AddGuidedAssayToKeywordFailed = 9
    RemoveGuidedAssaysFromAllKeywordsFailed = 10
    RemoveGuidedAssayFromKeywordFailed = 11
    RemoveKeywordFromAllGuidedAssayFailed = 12
    IsKeywordAddedToGuidedAssayFailed = 13
    AddProjectItemToKeywordFailed = 14
    RemoveProjectItemFromAllKeywordsFailed = 15
    RemoveProjectItemFromKeywordFailed = 16
    RemoveKeywordFromAllProjectItemFailed = 17
    IsKeywordAddedToProjectItemFailed = 18
    ''' <summary>
    ''' Values 19 to 38 are the foreign-key types CheckDatabaseException throws when the server
    ''' message does not contain DELETE.
    ''' </summary>
    ProjectItemMapFailedNoExistingGuidedAssay = 19
    ProjectItemMapFailedNoExistingProjectItem = 20
    ProjectFailedNoExistingUserModifiedBy = 21
    ProjectFailedNoExistingUserCreatedBy = 22
    ProjectItemFailedNoExistingUserModifiedBy = 23
    ProjectItemFailedNoExistingUserCreatedBy = 24
    ProjectItemFailedNoExistingProject = 25
    SystemeventlogFailedNoExistingUserId = 26
    SystemeventlogFailedNoExistingProjectItem = 27
    GuidedAssayFailedNoExistingUserModifiedBy = 28
    GuidedAssayFailedNoExistingUserCreatedBy = 29
    GuidedAssayFailedNoExistingProjectId = 30
    KeywordsFailedNoExistingUserModifiedBy = 31
    KeywordsFailedNoExistingUserCreatedBy = 32
    GuidedAssayKeywordsFailedNoExistingGaId = 33
    GuidedAssayKeywordsFailedNoExistingKeywordID = 34
    ProjectItemKeywordsFailedNoExistingProjectItemId = 35
    ProjectItemKeywordsFailedNoExistingKeywordID = 36
    ProjectItemMetadataFailedNoExistingProjectItemID = 37
    GuidedAssayMetadataFailedNoExistingGaID = 38
    ''' <summary>
    ''' Values 39 to 58 are the foreign-key types thrown when the server message contains DELETE.
    ''' </summary>
    ProjectItemMapChildRecordGuidedAssayGaId = 39
    ProjectItemMapChildRecordProjectItemId = 40
    ProjectChildRecordProjectItemProjectId = 41
    ProjectItemChildSystemeventlogProjectitemId = 42
    UserChildRecordProjectModifiedBy = 43
    UserChildRecordProjectCreatedBy = 44
    UserChildRecordProjectItemModifiedBy = 45
    UserChildRecordProjectItemCreatedBy = 46
    UserChildRecordSystemeventlogUserId = 47
    UserChildRecordGuidedAssayCreatedBy = 48
    UserChildRecordGuidedAssayModifiedBy = 49
    ProjectChildRecordGuidedAssayProjectId = 50
    UserChildRecordKeywordsCreatedBy = 51
    UserChildRecordKeywordsModifyBy = 52
    GuidedAssyKeywordsChildRecordGaId = 53
    GuidedAssyKeywordsChildRecordKeywordsId = 54
    ProjectItemKeywordsChildRecordProjectItemId = 55
    ProjectItemKeywordsChildRecordKeywordsId = 56
    ProjectItemMetaDataChildRecordProjectItemId = 57
    GuidedAssayMetaDataChildRecordGaId = 58
    ''' <summary>
    ''' Values 59 to 64 come from unique-constraint names found in the server message.
    ''' </summary>
    CreateUserFailedNameExists = 59
    CreateSystemEventLogFailedIndexNotUnique = 60
    CreateProjectFailedNameExists = 61
    CreateProjectItemFailedNameExists = 62
    CreateGuidedAssayFailedNameExists = 63
    CreateKeywordFailedNameExists = 64
    ''' <summary>
    ''' Values 65 to 71 are the types UserService throws. It passes them as CheckDatabaseException
    ''' defaults, wraps other exceptions in them, and throws DeleteUserFailedUserNotExisting (70)
    ''' directly. It uses UpdateUserFailedConcurrencyViolation (67) for a DBConcurrencyException.
    ''' </summary>
    CreateUserFailed = 65
    UpdateUserFailed = 66
    UpdateUserFailedConcurrencyViolation = 67
    GetAllUsersFailed = 68
    GetUserFailed = 69
    DeleteUserFailedUserNotExisting = 70
    DeleteUserFailed = 71
    ExportFailed = 72
    ImportFailed = 73
    GetDistinctValuesFailed = 74
    CreateProjectFailed = 75
    GetProjectFailed = 76
    GetAllProjectsFailed = 77
    GetAllProjectsPagedFailed = 78
    UpdateProjectFailed = 79
    UpdateProjectFailedConcurrencyViolation = 80
    DeleteProjectFailed = 81
    DeleteProjectFailedProjectNotExisting = 82
    DeleteProjectFailedNotEnoughPriviliges = 83
    CreateKeywordFailed = 84
    GetKeywordFailed = 85
    GetAllKeywordFailed = 86
    GetAllKeywordPagedFailed = 87
    UpdateKeywordFailed = 88
    UpdateKeywordFailedConcurrencyViolation = 89
    DeleteKeywordFailed = 90
    DeleteKeywordFailedKeywordNotExisting = 91
    CreateProjectItemFailed = 92
    GetProjectItemFailed = 93
    GetAllProjectItemsFailed = 94
    GetAllProjectItemsPagedFailed = 95
    UpdateProjectItemFailed = 96
    UpdateProjectItemFailedConcurrencyViolation = 97
    DeleteProjectItemFailed = 98
    DeleteProjectItemFailedProjectNotExisting = 99
    CreateBfileDirectoryFailed = 100
    AddProjectItemMetaDataFailed = 101
    GetDestinctMetaDataValuesFailed = 102
    GetMetaDataForProjectItemFailed = 103
    CreateGuidedAssayFailed = 104
    DeleteGuidedAssayFailedNotExisting = 105
    DeleteGuidedAssayFailed = 106
    GetGuidedAssayFailed = 107
    GetAllGuidedAssaysFailed = 108
    GetAllGuidedAssaysPagedFailed = 109
    UpdateGuidedAssayFailed = 110
    UpdateGuidedAssayFailedConcurrencyViolation = 111
    AddGuidedAssayMetaDataFailed = 112
    GetMetaDataForGuidedAssayFailed = 113
    GetSystemEventFailed = 114
    CreateSystemEventFailed = 115
    DeleteSystemEventFailed = 116
    RemoveProjectItemsCouplingFailed = 117
    ''' <summary>
    ''' The lower-case s is part of the message key, because MyShowMessage uses the member name and
    ''' ShowDatabaseInterfaceExceptionDialog lists this member.
    ''' </summary>
    UpdatesystemEventLogFailedConcurrencyViolation = 118
    UpdateSystemEventLogFailed = 119
    SignatureNotFound = 120
End Enum
