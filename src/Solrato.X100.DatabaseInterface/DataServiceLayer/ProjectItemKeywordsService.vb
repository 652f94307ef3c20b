Namespace DataServiceLayer

    ''' <summary>
    ''' Manages links between project items and keywords. Each method creates its own
    ''' ProjectItemKeywordsAccess, so no state is kept between calls.
    ''' </summary>
    Public Class ProjectItemKeywordsService

        Public Sub AddProjectItemToKeyword(ByVal projectItemID As Long, _
                                           ByVal keywordId As Long)
            ' A new access object is created per call. Only this method hands databaseAccess to
            ' its access call; the other methods here call the access object without it.
            Dim access As New DataAccessLayer.ProjectItemKeywordsAccess
            ' This is created before the Try so every Catch can roll back on it. A failure inside
            ' Create itself is therefore not caught here and leaves the method unwrapped.
            Dim databaseAccess As DataAccessLayer.IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create()

            Try

                ' Only this method opens a transaction in this class. The remove methods below
                ' pass no databaseAccess and open none here.
                databaseAccess.BeginTransaction()
                ' Passing databaseAccess makes the insert part of the transaction opened on the
                ' line above.
                access.AddProjectItemToKeyword(projectItemID, keywordId, databaseAccess)
                ' The commit is reached only if the insert returned normally, so a failed insert
                ' is never committed.
                databaseAccess.CommitTransaction()

            Catch ex As Solrato.X100.DatabaseInterface.DatabaseInterfaceException

                ' Exceptions already of this library's own type are rolled back and rethrown with
                ' a bare Throw. This keeps their type and stack trace instead of wrapping them a
                ' second time.
                databaseAccess.RollbackTransaction()

                Throw

            Catch ex As SqlClient.SqlException

                ' The rollback comes before the SqlException is handed on, so the transaction is
                ' closed whatever CheckDatabaseException then does.
                databaseAccess.RollbackTransaction()

                ' If CheckDatabaseException returns instead of throwing, the Sub ends normally
                ' after the rollback.
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.AddProjectItemToKeywordFailed)

            Catch ex As Exception

                ' VB tries Catch clauses in order, so only exceptions matching neither earlier
                ' clause reach this rollback.
                databaseAccess.RollbackTransaction()

                ' The original exception becomes the inner exception, under the same failure code
                ' the SqlException path uses.
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.AddProjectItemToKeywordFailed, ex)

            End Try


        End Sub

        ''' <summary>
        ''' Returns the NoLob variant of the project item data set.
        ''' </summary>
        Public Function GetAllProjectItemsKeywordBelongsTo(ByVal keywordId As Long) As ProjectItemDataSetNoLob
            Dim access As New DataAccessLayer.ProjectItemKeywordsAccess

            Try

                ' This read uses no transaction, and the access object's result is returned as is.
                Return access.GetAllProjectItemsKeywordBelongsTo(keywordId)

            Catch ex As Solrato.X100.DatabaseInterface.DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                ' If CheckDatabaseException returns instead of throwing, control leaves the Try
                ' without a Return and the function yields Nothing.
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetAllProjectItemsFailed)

            Catch ex As Exception

                ' Any other failure is wrapped with the same GetAllProjectItemsFailed code,
                ' keeping the cause as the inner exception.
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllProjectItemsFailed, ex)

            End Try


        End Function

        Public Function GetAllKeywordsProjectItemBelongsTo(ByVal projectItemId As Long) As KeywordsDataSet
            Dim access As New DataAccessLayer.ProjectItemKeywordsAccess

            Try

                ' This read uses no transaction and returns the access object's KeywordsDataSet
                ' unchanged.
                Return access.GetAllKeywordsProjectItemBelongsTo(projectItemId)

            Catch ex As Solrato.X100.DatabaseInterface.DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                ' Failures use the same GetAllKeywordFailed code as
                ' KeywordsService.GetAllKeywords.
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetAllKeywordFailed)

            Catch ex As Exception

                ' Non-SQL failures get the same GetAllKeywordFailed code, with the cause kept as
                ' the inner exception.
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllKeywordFailed, ex)

            End Try


        End Function

        ''' <summary>
        ''' Clears every keyword link of one project item. The keyword rows themselves are not
        ''' touched.
        ''' </summary>
        Public Sub RemoveProjectItemFromAllKeywords(ByVal projectItemID As Long)
            Dim access As New DataAccessLayer.ProjectItemKeywordsAccess

            Try

                ' This is called without databaseAccess, so the delete runs outside any
                ' transaction opened by this class. Through this service it cannot be grouped with
                ' AddProjectItemToKeyword in one transaction.
                access.RemoveProjectItemFromAllKeywords(projectItemID)

            Catch ex As Solrato.X100.DatabaseInterface.DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.RemoveProjectItemFromAllKeywordsFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.RemoveProjectItemFromAllKeywordsFailed, ex)

            End Try

        End Sub

        ''' <summary>
        ''' Only the links are removed and the keyword row stays.
        ''' KeywordsService.DeleteKeywordAndMapping removes both inside one transaction.
        ''' </summary>
        Public Sub RemoveKeywordFromAllProjectItem(ByVal keywordId As Long)
            Dim access As New DataAccessLayer.ProjectItemKeywordsAccess

            Try

                ' This follows the same pattern as RemoveProjectItemFromAllKeywords, keyed on
                ' keywordId instead of projectItemID.
                access.RemoveKeywordFromAllProjectItem(keywordId)

            Catch ex As Solrato.X100.DatabaseInterface.DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.RemoveKeywordFromAllProjectItemFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.RemoveKeywordFromAllProjectItemFailed, ex)

            End Try

        End Sub

        ''' <summary>
        ''' Removes a single link, identified by both IDs.
        ''' </summary>
        Public Sub RemoveProjectItemFromKeyword(ByVal projectItemID As Long, _
                                                ByVal keywordId As Long)
            Dim access As New DataAccessLayer.ProjectItemKeywordsAccess

            Try

                ' The arguments go in the order projectItemID, then keywordId, matching
                ' AddProjectItemToKeyword.
                access.RemoveProjectItemFromKeyword(projectItemID, keywordId)

            Catch ex As Solrato.X100.DatabaseInterface.DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.RemoveProjectItemFromKeywordFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.RemoveProjectItemFromKeywordFailed, ex)

            End Try

        End Sub


        ''' <summary>
        ''' Takes projectItemId first and keywordId second, the same order as
        ''' AddProjectItemToKeyword.
        ''' </summary>
        Public Function IsKeywordAddedToProjectItem(ByVal projectItemId As Long, _
                                                      ByVal keywordId As Long) As Boolean
            Dim access As New DataAccessLayer.ProjectItemKeywordsAccess

            Try
                ' If the SqlException path below returns without throwing, the function falls
                ' through and returns the Boolean default False.
                Return access.IsKeywordAddedToProjectItem(projectItemId, keywordId)

            Catch ex As Solrato.X100.DatabaseInterface.DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                ' Each method passes its own failure code, so the code reported shows which
                ' operation failed.
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.IsKeywordAddedToProjectItemFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.IsKeywordAddedToProjectItemFailed, ex)

            End Try

        End Function

    End Class

End Namespace
