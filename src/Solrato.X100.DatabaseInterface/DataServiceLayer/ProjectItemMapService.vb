' Wraps the access layer for the map between project items and guided assays so that callers see a
' single failure type. Every method creates a fresh ProjectItemMapAccess and calls one or two of
' its members with the same arguments. The add and update methods also create an
' IDatabaseInterface, run the access call inside a transaction on it, and roll back on any
' exception. The get and remove methods pass no database interface and open no transaction here.
' Failures follow one pattern: a DatabaseInterfaceException is rethrown untouched, a SqlException
' goes to DatabaseErrors.CheckDatabaseException with a method-specific
' DatabaseInterfaceExceptionType, and anything else is wrapped in a new DatabaseInterfaceException
' of that type.
Imports Solrato.X100.DatabaseInterface.DataAccessLayer

Namespace DataServiceLayer
	''' <summary>
	''' Has no fields, so nothing carries over between calls.
	''' </summary>
	Public Class ProjectItemMapService

		''' <summary>
		''' Moves the generated current result flag for guided assay gaID from one project item to
		''' another in one transaction, so a failure on either update leaves both rows as they were.
		''' The False update runs before the True one, so if both ids are equal, say 5 and 5, the
		''' row for item 5 ends True because the second write wins.
		''' </summary>
		Public Sub UpdateMultipleGeneratedCurrentResultColumn(projectItemIdToSetFalse As Long, projectItemIdToSetTrue As Long, gaID As Long)

			Dim projectItemMapDataTable As New ProjectItemMapAccess
			' This interface instance is handed to both access calls so that they share the
			' transaction begun below.
			Dim di As IDatabaseInterface = DatabaseInterface.DataAccessLayer.DatabaseInterface.Create()
			Try
                di.BeginTransaction()
				' The access method takes gaID first and the project item id second, the reverse
				' of this method's parameters.
				projectItemMapDataTable.UpdateGeneratedCurrentResultColumn(gaID, projectItemIdToSetFalse, di, False)
				projectItemMapDataTable.UpdateGeneratedCurrentResultColumn(gaID, projectItemIdToSetTrue, di, True)
                di.CommitTransaction()

                Catch ex As DatabaseInterfaceException
                    ' Rolls back before rethrowing so the caller never sees a half-applied pair of
                    ' updates; Throw without an argument keeps the original stack trace.
                    di.RollbackTransaction()
                    Throw
                Catch e1 As SqlClient.SqlException
                    di.RollbackTransaction()
                    ' The rollback runs first, so the transaction is closed whatever
                    ' CheckDatabaseException does; the type passed names this operation.
                    DatabaseErrors.CheckDatabaseException(e1, DatabaseInterfaceExceptionType.UpdateMultipleGeneratedCurrentResultColumnFailed)

                Catch e2 As System.Exception
                    di.RollbackTransaction()
                    ' The original exception is kept as the inner exception.
                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateMultipleGeneratedCurrentResultColumnFailed, e2)
            End Try
		End Sub
		''' <summary>
		''' Sets the flag for a single project item in guided assay gaID to generatedResult, using
		''' the same transaction and error pattern as the paired update but its own exception type,
		''' UpdateGeneratedCurrentResultFailed.
		''' </summary>
		Public Sub UpdateGeneratedCurrentResultColumn(projectItemIdTo As Long, gaID As Long, generatedResult As Boolean)

			Dim projectItemMapDataTable As New ProjectItemMapAccess
			Dim di As IDatabaseInterface = DatabaseInterface.DataAccessLayer.DatabaseInterface.Create()
			Try
                di.BeginTransaction()
				projectItemMapDataTable.UpdateGeneratedCurrentResultColumn(gaID, projectItemIdTo, di, generatedResult)
                di.CommitTransaction()

            Catch ex As DatabaseInterfaceException
                di.RollbackTransaction()
                Throw
            Catch e1 As SqlClient.SqlException
                di.RollbackTransaction()
                DatabaseErrors.CheckDatabaseException(e1, DatabaseInterfaceExceptionType.UpdateGeneratedCurrentResultFailed)

            Catch e2 As System.Exception
                di.RollbackTransaction()
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateGeneratedCurrentResultFailed, e2)
            End Try
		End Sub

        ''' <summary>
        ''' Links a project item to guided assay gaID; generatedResult defaults to False when
        ''' omitted and is passed straight to the access layer.
        ''' </summary>
        Public Sub AddProjectItemToGuidedAssay(projectItemID As Long, gaID As Long, Optional generatedResult As Boolean = False)

            Dim projectItemMapDataTable As New ProjectItemMapAccess
            Dim di As IDatabaseInterface = DatabaseInterface.DataAccessLayer.DatabaseInterface.Create()
            Try
                di.BeginTransaction()
                projectItemMapDataTable.AddProjectItemToGuidedAssay(projectItemID, gaID, di, generatedResult)
                di.CommitTransaction()

            Catch ex As DatabaseInterfaceException
                di.RollbackTransaction()
                Throw
            Catch e1 As SqlClient.SqlException
                di.RollbackTransaction()
                DatabaseErrors.CheckDatabaseException(e1, DatabaseInterfaceExceptionType.ProjectItemMapToGuidedAssayFailed)

            Catch e2 As System.Exception
                di.RollbackTransaction()
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ProjectItemMapToGuidedAssayFailed, e2)
            End Try
        End Sub
        ''' <summary>
        ''' Read-only lookup with no transaction. If CheckDatabaseException returns without
        ''' throwing, control leaves the Try block and the function returns Nothing.
        ''' </summary>
        Public Function GetAllGuidedAssaysProjectItemsBelongsTo(projectItemId As Long) As GaDataSet
            Dim projectItemMapDataTable As New ProjectItemMapAccess

            Try
                Return projectItemMapDataTable.GetAllGuidedAssaysProjectItemsBelongsTo(projectItemId)

            Catch ex As DatabaseInterfaceException
                Throw
            Catch e1 As SqlClient.SqlException
                DatabaseErrors.CheckDatabaseException(e1, DatabaseInterfaceExceptionType.GetAllGuidedAssaysFailed)

            Catch e2 As System.Exception
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllGuidedAssaysFailed, e2)
            End Try
        End Function
        ''' <summary>
        ''' Same kind of lookup in the other direction; both overloads report
        ''' GetAllProjectItemsFailed, so the exception type does not tell them apart.
        ''' </summary>
        Public Function GetAllProjectItemsGuidedAssayBelongsTo(gaId As Long) As ProjectItemDataSetNoLob
            Dim projectItemMapDataTable As New ProjectItemMapAccess

            Try
                Return projectItemMapDataTable.GetAllProjectItemsGuidedAssayBelongsTo(gaId)

            Catch ex As DatabaseInterfaceException
                Throw
            Catch e1 As SqlClient.SqlException
                DatabaseErrors.CheckDatabaseException(e1, DatabaseInterfaceExceptionType.GetAllProjectItemsFailed)

            Catch e2 As System.Exception
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllProjectItemsFailed, e2)
            End Try
        End Function

        ''' <summary>
        ''' onlyForCurrentResult is forwarded unchanged to the access layer, which decides what it
        ''' selects.
        ''' </summary>
        Public Function GetAllProjectItemsGuidedAssayBelongsTo(gaId As Long, onlyForCurrentResult As Boolean) As ProjectItemDataSetNoLob
            Dim projectItemMapDataTable As New ProjectItemMapAccess

            Try
				Return projectItemMapDataTable.GetAllProjectItemsGuidedAssayBelongsTo(gaId, onlyForCurrentResult)

            Catch ex As DatabaseInterfaceException
                Throw
            Catch e1 As SqlClient.SqlException
                DatabaseErrors.CheckDatabaseException(e1, DatabaseInterfaceExceptionType.GetAllProjectItemsFailed)

            Catch e2 As System.Exception
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllProjectItemsFailed, e2)
            End Try
        End Function
        ''' <summary>
        ''' Unlike the add and update methods, the removals create no IDatabaseInterface and no
        ''' transaction here, so no rollback is attempted here on failure.
        ''' </summary>
        Public Sub RemoveGuidedAssayFromAllProjectItems(gaId As Long)
            Dim projectItemMapDataTable As New ProjectItemMapAccess

            Try
                projectItemMapDataTable.RemoveGuidedAssayFromAllProjectItems(gaId)

            Catch ex As DatabaseInterfaceException
                Throw
            Catch e1 As SqlClient.SqlException
                DatabaseErrors.CheckDatabaseException(e1, DatabaseInterfaceExceptionType.RemoveGuidedAssayFromAllProjectItemsFailed)

            Catch e2 As System.Exception
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.RemoveGuidedAssayFromAllProjectItemsFailed, e2)
            End Try
        End Sub
        Public Sub RemoveProjectItemFromAllGuidedAssays(projectItemId As Long)
            Dim projectItemMapDataTable As New ProjectItemMapAccess

            Try
                projectItemMapDataTable.RemoveProjectItemFromAllGuidedAssays(projectItemId)

            Catch ex As DatabaseInterfaceException
                Throw
            Catch e1 As SqlClient.SqlException
                DatabaseErrors.CheckDatabaseException(e1, DatabaseInterfaceExceptionType.RemoveProjectItemFromAllGuidedAssaysFailed)

            Catch e2 As System.Exception
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.RemoveProjectItemFromAllGuidedAssaysFailed, e2)
            End Try
        End Sub

        ''' <summary>
        ''' The argument order matches the access method: project item id first, then gaId.
        ''' </summary>
        Public Sub RemoveProjectItemFromGuidedAssay(projectItemId As Long, gaId As Long)
            Dim projectItemMapDataTable As New ProjectItemMapAccess

            Try
                projectItemMapDataTable.RemoveProjectItemFromGuidedAssay(projectItemId, gaId)

            Catch ex As DatabaseInterfaceException
                Throw
            Catch e1 As SqlClient.SqlException
                DatabaseErrors.CheckDatabaseException(e1, DatabaseInterfaceExceptionType.RemoveProjectItemFromGuidedAssayFailed)

            Catch e2 As System.Exception
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.RemoveProjectItemFromGuidedAssayFailed, e2)
            End Try
        End Sub
	End Class
End Namespace
