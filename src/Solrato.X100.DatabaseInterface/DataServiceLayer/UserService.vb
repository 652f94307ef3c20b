
Namespace DataServiceLayer

    ''' <summary>
    ''' Provides services for User objects.
    ''' </summary>
    Public Class UserService

        ''' <summary>
        ''' One UserAccess per service instance, reused by every call.
        ''' </summary>
        Private _access As DataAccessLayer.UserAccess

        Public Sub New()
            _access = New DataAccessLayer.UserAccess
        End Sub

        ''' <summary>
        ''' Create a new User
        ''' </summary>
        ''' <param name="name"></param>
        ''' <param name="fullName"></param>
        Public Function CreateUser(ByVal name As String, ByVal fullName As String) As Long
            ' A new database interface is created for each call. The transaction begun on it
            ' covers both the insert and the ID look-up.
            Dim dbInterface = DataAccessLayer.DatabaseInterface.Create()
            Dim latestUserID As Long
            Try

                dbInterface.BeginTransaction()
                ' Names are stored upper-cased, so "smith" and "Smith" become the same stored
                ' name.
                ' The id drawn for the new row, not the sequence's current value, which another
                ' session's insert can move.
                latestUserID = _access.CreateUser(UCase(name), fullName, dbInterface)
                dbInterface.CommitTransaction()

                Return latestUserID

            Catch e As DatabaseInterfaceException
                ' Each Catch rolls back before rethrowing, so a failure does not leave the
                ' transaction open.
                dbInterface.RollbackTransaction()
                Throw
            Catch ex As SqlClient.SqlException
                dbInterface.RollbackTransaction()
                ' CheckDatabaseException always throws, so the function never ends here without a
                ' return value.
                CheckDatabaseException(ex, DatabaseInterfaceExceptionType.CreateUserFailed)
            Catch ex As Exception
                dbInterface.RollbackTransaction()
                ' throw a central exception type
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateUserFailed, ex)
            End Try

        End Function

        ''' <summary>
        ''' Gets all users.
        ''' </summary>
        ''' <returns>A user dataset.</returns>
        Public Function GetAllUsers() As UserDataSet


            Dim ds As UserDataSet

            Try
                ds = _access.GetAllUsers()

            Catch e As DatabaseInterfaceException
                Throw
            Catch ex As SqlClient.SqlException
                CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetAllUsersFailed)
            Catch ex As Exception
                ' throw a central exception type
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllUsersFailed, ex)
            End Try

            Return ds

        End Function

        ''' <summary>
        ''' Gets a certain user.
        ''' </summary>
        ''' <returns>A user dataset.</returns>
        Public Function GetOneUser(ByVal userName As String) As UserDataSet

            Dim ds As UserDataSet
            Try
                ds = _access.GetUser(userName)

            Catch e As DatabaseInterfaceException
                Throw
            Catch ex As SqlClient.SqlException
                CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetUserFailed)
            Catch ex As Exception
                ' throw a central exception type
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetUserFailed, ex)
            End Try

            Return ds

        End Function

        ''' <summary>
        ''' Gets a certain user.
        ''' </summary>
        ''' <returns>A user dataset.</returns>
        Public Function GetOneUser(ByVal userId As Long) As UserDataSet

            Dim ds As UserDataSet
            Try
                ds = _access.GetUser(userId)

            Catch e As DatabaseInterfaceException
                Throw
            Catch ex As SqlClient.SqlException
                CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetUserFailed)
            Catch ex As Exception
                ' throw a central exception type
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetUserFailed, ex)
            End Try

            Return ds

        End Function

        ''' <summary>
        ''' Deletes a User.
        ''' </summary>
        ''' <param name="userId">The UserId of the User to delete.</param>
        ''' <remarks>Throws a DatabaseInterfaceException if failed.</remarks>
        Public Sub DeleteUser(ByVal userId As Long)

            Dim UserData As New UserDataSet

            Try

                ' The existence check turns a missing user into DeleteUserFailedUserNotExisting. A
                ' user still referenced by other rows fails in the delete with error 547 and comes
                ' back as one of the UserChildRecord... types.
                If _access.GetUser(userId).USER.Rows.Count > 0 Then
                    _access.DeleteUser(userId)

                Else

                    ' This is thrown inside the Try, so the first Catch rethrows it as is.
                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteUserFailedUserNotExisting)

                End If

            Catch e As DatabaseInterfaceException
                Throw
            Catch ex As SqlClient.SqlException
                CheckDatabaseException(ex, DatabaseInterfaceExceptionType.DeleteUserFailed)
            Catch ex As Exception
                ' throw a central exception type
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteUserFailed, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Updates a User.
        ''' </summary>
        ''' <param name="data"></param>
        ''' <remarks>Throws a DatabaseInterfaceException if failed.</remarks>
        Public Sub UpdateUser(ByVal data As UserDataSet)

            Try
                _access.UpdateUser(data)
            Catch e As DatabaseInterfaceException
                Throw
            Catch ex As SqlClient.SqlException
                CheckDatabaseException(ex, DatabaseInterfaceExceptionType.UpdateUserFailed)
            Catch ex As Data.DBConcurrencyException
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateUserFailedConcurrencyViolation, ex)
            Catch ex As Exception
                ' throw a central exception type
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateUserFailed, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Checks if currently a user with Administrative Rights logged on
        ''' </summary>
        ''' <returns>True, if Admin is logged on.</returns>
        ''' <remarks></remarks>
        Public Function IsUserAdministrator() As Boolean

            Try
                Return _access.IsUserAdministrator()
            Catch e As DatabaseInterfaceException
                Throw
            Catch ex As SqlClient.SqlException
                ' Failures of this check are reported as GetUserFailed; there is no separate type
                ' for it.
                CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetUserFailed)
            Catch ex As Exception
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetUserFailed, ex)
            End Try

        End Function

    End Class

End Namespace
