' Keyword operations sit on top of KeywordsAccess, and every call translates errors the same way.
' A DatabaseInterfaceException is rethrown unchanged. A SqlException goes to
' DatabaseErrors.CheckDatabaseException with a type for the operation. Any other exception is
' wrapped in a DatabaseInterfaceException. CreateKeyword and both delete methods get their own
' IDatabaseInterface from DatabaseInterface.Create, run their writes inside one transaction on it,
' and call RollbackTransaction in every Catch. Reads and UpdateKeyword open no transaction here.
' The delete methods first read the keyword and throw DeleteKeywordFailedKeywordNotExisting when
' no row comes back.
Namespace DataServiceLayer

    Public Class KeywordsService

        ''' <summary>
        ''' One KeywordsAccess is shared by CreateKeyword, the reads and UpdateKeyword. Both delete
        ''' methods build their own instance instead.
        ''' </summary>
        Private _access As DataAccessLayer.KeywordsAccess

        Public Sub New()

            _access = New DataAccessLayer.KeywordsAccess

        End Sub

        Public Function CreateKeyword(ByVal name As String, _
                                      ByVal description As String, _
                                      ByVal createdBy As Long) As Long

            ' A new interface is created on each call, so the transaction is scoped to this call.
            ' The interface is also passed to the access layer, which puts the insert inside that
            ' transaction.
            Dim databaseAccess As DataAccessLayer.IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create()

            ' The creation time comes from the clock of the machine running this code, read once
            ' before the transaction starts.
            Dim creationTime As DateTime = DateTime.Now

            Try

                databaseAccess.BeginTransaction()
                ' The id drawn for the new row, not the sequence's current value, which another
                ' session's insert can move.
                Dim ID As Long = _access.CreateKeyword(name, description, createdBy, creationTime, databaseAccess)
                databaseAccess.CommitTransaction()

                Return ID

            Catch ex As DatabaseInterfaceException

                ' Catch clauses are tried in order, so DatabaseInterfaceException must stay first.
                ' A bare Throw keeps its original stack trace instead of wrapping it a second
                ' time.
                databaseAccess.RollbackTransaction()

                Throw

            Catch ex As SqlClient.SqlException

                databaseAccess.RollbackTransaction()

                ' CreateKeywordFailed is the type that CheckDatabaseException is given for a SQL
                ' failure during the insert.
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.CreateKeywordFailed)

            Catch ex As Exception

                databaseAccess.RollbackTransaction()

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateKeywordFailed, ex)

            End Try

        End Function

        ''' <summary>
        ''' Reads the single keyword with this id straight through the shared access object, with no
        ''' transaction.
        ''' </summary>
        Public Function GetKeyword(ByVal keywordId As Long) As KeywordsDataSet

            Try

                Return _access.GetKeyword(keywordId)

            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetKeywordFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetKeywordFailed, ex)

            End Try

        End Function

        ''' <summary>
        ''' Both GetKeyword overloads report GetKeywordFailed, so callers can't tell from the type
        ''' whether the lookup was by id or by name.
        ''' </summary>
        Public Function GetKeyword(ByVal name As String) As KeywordsDataSet

            Try

                Return _access.GetKeyword(name)

            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetKeywordFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetKeywordFailed, ex)

            End Try

        End Function

        ''' <summary>
        ''' For a DateTime parameter, Nothing means DateTime.MinValue. With the defaults, the
        ''' modified-date range runs from the earliest DateTime to the last second of 9999. All four
        ''' filters are passed on unchanged.
        ''' </summary>
        Public Function GetAllKeywords(Optional ByVal name As String = Nothing, _
                                       Optional ByVal createdBy As Long = -1, _
                                       Optional ByVal fromModifiedDate As DateTime = Nothing, _
                                       Optional ByVal toModifiedDate As DateTime = #12/31/9999 11:59:59 PM#) _
                                       As KeywordsDataSet

            Try
                Return _access.GetAllKeywords(name, createdBy, fromModifiedDate, toModifiedDate)
            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetAllKeywordFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllKeywordFailed, ex)

            End Try

        End Function

        ''' <summary>
        ''' The page size and page number are not checked here. The access layer receives them as
        ''' given, with NameAsc as the default sort and the same filter defaults as GetAllKeywords.
        ''' </summary>
        Public Function GetAllKeywordsPaged(ByVal pageSize As Integer, _
                                            ByVal pageNumber As Integer, _
                                            Optional ByVal selectedSortOrder As Enumerations.SortOrder = Enumerations.SortOrder.NameAsc, _
                                            Optional ByVal name As String = Nothing, _
                                            Optional ByVal createdBy As Long = -1, _
                                            Optional ByVal fromModifiedDate As DateTime = Nothing, _
                                            Optional ByVal toModifiedDate As DateTime = #12/31/9999 11:59:59 PM#) _
                                            As KeywordsDataSet

            Try

                Return _access.GetAllKeywordsPaged(pageSize, pageNumber, selectedSortOrder, name, createdBy, fromModifiedDate, toModifiedDate)

            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetAllKeywordPagedFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllKeywordPagedFailed, ex)

            End Try


        End Function

        Public Sub UpdateKeyword(ByVal data As KeywordsDataSet, _
                                 Optional ByVal updateModifiedDate As Boolean = True)

            Try

                ' Pass False to keep the modified dates already in the rows. Each undeleted row gets
                ' DateTime.Now read at its own loop step. Setting the column also marks an
                ' unchanged row as Modified in the DataSet.
                If updateModifiedDate Then

                    For Each keyword As KeywordsDataSet.KEYWORDSRow In data.KEYWORDS

                        ' Deleted rows are skipped because reading or writing a column of a
                        ' Deleted DataRow throws DeletedRowInaccessibleException.
                        If keyword.RowState <> DataRowState.Deleted Then keyword.MODIFIEDDATE = DateTime.Now

                    Next

                End If

                ' The whole DataSet is passed on, Deleted rows included, so the date stamps above
                ' must already be in place before this call.
                _access.UpdateKeyword(data)

            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlClient.SqlException

                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.UpdateKeywordFailed)

            Catch ex As DBConcurrencyException

                ' ADO.NET raises DBConcurrencyException when a row's update or delete affects no
                ' rows. Its own exception type here lets callers tell a stale row from other
                ' failures. This Catch must stay ahead of Catch ex As Exception.
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateKeywordFailedConcurrencyViolation, ex)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateKeywordFailed, ex)

            End Try

        End Sub

        Public Sub DeleteKeyword(ByVal keywordID As Long)

            ' The transaction is begun only after the existence check. The read at the next step
            ' therefore runs outside the transaction.
            Dim databaseAccess As DataAccessLayer.IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create()
            Dim keywordAccess As New DataAccessLayer.KeywordsAccess
            Dim result As New KeywordsDataSet

            Try

                result = keywordAccess.GetKeyword(keywordID)

                ' For example, an id with no row gives Rows.Count = 0. The not-existing exception
                ' thrown below is then rethrown unchanged by the first Catch.
                If result.KEYWORDS.Rows.Count > 0 Then

                    databaseAccess.BeginTransaction()

                    keywordAccess.DeleteKeyword(keywordID, databaseAccess)

                    databaseAccess.CommitTransaction()

                Else

                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteKeywordFailedKeywordNotExisting)

                End If

            Catch ex As DatabaseInterfaceException
                databaseAccess.RollbackTransaction()

                Throw

            Catch ex As SqlClient.SqlException
                databaseAccess.RollbackTransaction()

                ' DeleteKeywordFailed covers SQL errors from both the existence read and the
                ' delete itself.
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.DeleteKeywordFailed)

            Catch ex As Exception
                databaseAccess.RollbackTransaction()

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteKeywordFailed, ex)

            End Try

        End Sub

        ''' <summary>
        ''' Removes the keyword's links to guided assays and project items, then the keyword itself,
        ''' all under one transaction.
        ''' </summary>
        Public Sub DeleteKeywordAndMapping(ByVal keywordID As Long)

            Dim databaseAccess As DataAccessLayer.IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create()
            Dim keywordAccess As New DataAccessLayer.KeywordsAccess
            Dim guidedAssayKeywordAccess As New DataAccessLayer.GuidedAssayKeywordsAccess
            Dim projectItemKeywordAccess As New DataAccessLayer.ProjectItemKeywordsAccess
            Dim result As New KeywordsDataSet

            Try

                result = keywordAccess.GetKeyword(keywordID)

                If result.KEYWORDS.Rows.Count > 0 Then

                    databaseAccess.BeginTransaction()

                    ' The mapping rows go first and the keyword row last. The NoTransaction
                    ' methods take the caller's databaseAccess, so all three statements share one
                    ' transaction. If any of them fails, RollbackTransaction in the Catch undoes
                    ' the earlier removals.
                    guidedAssayKeywordAccess.RemoveKeywordFromAllGuidedAssayNoTransaction(keywordID, databaseAccess)
                    projectItemKeywordAccess.RemoveKeywordFromAllProjectItemNoTransaction(keywordID, databaseAccess)
                    keywordAccess.DeleteKeyword(keywordID, databaseAccess)

                    databaseAccess.CommitTransaction()

                Else

                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteKeywordFailedKeywordNotExisting)

                End If

            Catch ex As DatabaseInterfaceException
                ' This path also handles DeleteKeywordFailedKeywordNotExisting, which is thrown
                ' before BeginTransaction is reached.
                databaseAccess.RollbackTransaction()

                Throw

            Catch ex As SqlClient.SqlException
                databaseAccess.RollbackTransaction()

                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.DeleteKeywordFailed)

            Catch ex As Exception
                databaseAccess.RollbackTransaction()

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteKeywordFailed, ex)

            End Try

        End Sub

    End Class

End Namespace
