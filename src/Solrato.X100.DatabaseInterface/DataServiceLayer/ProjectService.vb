Imports Solrato.X100.DatabaseInterface.DataAccessLayer

Namespace DataServiceLayer
  ''' <summary>
  ''' provides Creation und modification of projects on the database.
  ''' </summary>
  Public Class ProjectService

    ''' <summary>
    ''' This instance is shared by the create, get and update methods; both delete methods create
    ''' their own ProjectAccess instead.
    ''' </summary>
    Private _access As New ProjectAccess

#Region "Creates"
    ''' <summary>
    ''' Creates a new Project on Database and returns the corresponding AutoNumber assigned from the database.
    ''' </summary>
    Public Function CreateProject(ByVal name As String, ByVal description As String, ByVal createdBy As Long) As Long
      ' Each call creates its own database interface, so this transaction covers only this insert
      ' and the ID lookup that follows it.
      Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create()
      ' The creation time is read once, from local time, before the transaction starts.
      Dim time As DateTime = DateTime.Now
      Try
        db.BeginTransaction()
        _access.CreateProject(name, description, createdBy, time, db)
        ' The same db is passed while the transaction is still open, so the latest ID is read
        ' inside the transaction that inserted the row.
        Dim projectId = _access.GetLatestProjectID(db)
        db.CommitTransaction()
        Return projectId
      Catch dbEx As DatabaseInterfaceException
        db.RollbackTransaction()
        Throw
      Catch sqlEx As SqlClient.SqlException
        db.RollbackTransaction()
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.CreateProjectFailed)
      Catch ex As Exception
        db.RollbackTransaction()
        ' This clause must stay last, because Catch blocks are tried in order and a general
        ' Exception clause placed earlier would also catch the two specific types above.
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateProjectFailed, ex)
      End Try
    End Function
#End Region

#Region "Gets"
    ''' <summary>
    ''' Gets the Project Information.
    ''' </summary>
    Public Function GetProject(ByVal projectId As Long) As ProjectDataSet
      Try
        Return _access.GetProject(projectId)
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.GetProjectFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetProjectFailed, ex)
      End Try
    End Function
    ''' <summary>
    ''' Gets the Project Information.
    ''' </summary>
    Public Function GetProject(ByVal projectName As String) As ProjectDataSet
      Try
        Return _access.GetProject(projectName)
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.GetProjectFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetProjectFailed, ex)
      End Try
    End Function
    ''' <summary>
    ''' Get all Projects from database
    ''' </summary>
    ''' <returns>All Projects</returns>
    ''' <remarks>all Criterias could be set to Nothing or a specific value.
    ''' If they are all set to nothing the complete project list is returned
    ''' If there are any criterias set this criterias are concatenated by AND</remarks>
    Public Function GetAllProjects(Optional ByVal name As String = Nothing, Optional ByVal createdBy As Long = -1, _
                                   Optional ByVal fromModifiedDate As DateTime = Nothing, Optional ByVal toModifiedDate As DateTime = #12/31/9999 11:59:59 PM#) As ProjectDataSet
      Try
        ' Nothing for a DateTime parameter is DateTime.MinValue, not null, so by default the
        ' modified-date range runs from 1/1/0001 to 12/31/9999 23:59:59. These defaults and
        ' createdBy -1 are passed on as they are.
        Return _access.GetAllProjects(name, createdBy, fromModifiedDate, toModifiedDate)
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.GetAllProjectsFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllProjectsFailed, ex)
      End Try
    End Function

    ''' <summary>
    ''' Get all Projects paged from database
    ''' </summary>
    ''' <param name="pageSize">The page size.</param>
    ''' <param name="pageNumber">The requested page.</param>
    ''' <param name="selectedSortOrder">The property name to sort by.</param>
    ''' <returns>All Projects for the specified page</returns>
    ''' <remarks>all Criterias could be set to Nothing or a specific value.
    ''' If they are all set to nothing the complete project list is returned
    ''' If there are any criterias set this criterias are concatenated by AND</remarks>
    Public Function GetAllProjectsPaged(ByVal pageSize As Integer, ByVal pageNumber As Integer, _
                                        Optional ByVal selectedSortOrder As Enumerations.SortOrder = Enumerations.SortOrder.NameAsc, _
                                        Optional ByVal name As String = Nothing, Optional ByVal createdBy As Long = -1, _
                                        Optional ByVal fromModifiedDate As DateTime = Nothing, Optional ByVal toModifiedDate As DateTime = #12/31/9999 11:59:59 PM#) As ProjectDataSet
      Try
        ' pageSize and pageNumber are not checked here, so zero or negative values reach
        ' ProjectAccess unchanged.
        Return _access.GetAllProjectsPaged(pageSize, pageNumber, selectedSortOrder, name, createdBy, fromModifiedDate, toModifiedDate)
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.GetAllProjectsPagedFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllProjectsPagedFailed, ex)
      End Try
    End Function
#End Region

#Region "Updates"
    ''' <summary>
    ''' updates a Project
    ''' </summary>
    Public Sub UpdateProject(ByVal data As ProjectDataSet, Optional ByVal updateModifiedDate As Boolean = True)
      Try
        If (updateModifiedDate = True) Then
          ' Assigning MODIFIEDDATE changes Unchanged rows to Modified, so every row in the table
          ' that is not deleted is stamped. DateTime.Now is read once per row, so rows can differ by a few ticks.
          For Each r As ProjectDataSet.PROJECTRow In data.PROJECT
            If r.RowState <> System.Data.DataRowState.Deleted Then
              r.MODIFIEDDATE = DateTime.Now
            End If
          Next
        End If

        _access.UpdateProject(data)
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.UpdateProjectFailed)
      Catch ex As Data.DBConcurrencyException
        ' DBConcurrencyException is raised by ADO.NET when an update affects no rows. It gets its
        ' own type so that callers can tell a stale row apart from other failures.
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateProjectFailedConcurrencyViolation, ex)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateProjectFailed, ex)

      End Try
    End Sub
#End Region

#Region "Deletes"
    ''' <summary>
    ''' Unlike DeleteProjectAndAllDependingObjects, this makes no ownership check and removes no
    ''' dependent rows itself.
    ''' </summary>
    Public Sub DeleteProject(ByVal projectID As Long)
      Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create()
      Dim projectAccess As New ProjectAccess
      Dim projectDS As New ProjectDataSet
      Try
        'check if project exists
        projectDS = projectAccess.GetProject(projectID)
        ' A missing project raises DeleteProjectFailedProjectNotExisting and is not silently
        ' ignored.
        If projectDS.PROJECT.Rows.Count > 0 Then
          db.BeginTransaction()
          projectAccess.DeleteProject(projectID, db)
          db.CommitTransaction()
        Else
          Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectFailedProjectNotExisting)
        End If
      Catch dbEx As DatabaseInterfaceException
        db.RollbackTransaction()
        Throw
      Catch sqlEx As SqlClient.SqlException
        db.RollbackTransaction()
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.DeleteProjectFailed)
      Catch ex As Exception
        db.RollbackTransaction()
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectFailed, ex)
      End Try
    End Sub

    ''' <summary>
    ''' Deletes the project together with its guided assays and project items in one transaction. A
    ''' non-administrator must be the creator of the project and of every guided assay and project
    ''' item in it. The first mismatch throws before anything is deleted. Administrators skip all
    ''' ownership checks.
    ''' </summary>
    Public Sub DeleteProjectAndAllDependingObjects(ByVal projectID As Long, ByVal currentUserId As Long, ByVal isAdministrator As Boolean)
      Dim projectAccess As New ProjectAccess
      Dim projectItemAccess As New ProjectItemAccess
      Dim projectItemKeywordsAccess As New ProjectItemKeywordsAccess
      Dim systemEventLogAccess As New SystemEventLogAccess
      Dim guidedAssayAccess As New GuidedAssayAccess
      Dim projectItemMapAccess As New ProjectItemMapAccess
      Dim guidedAssayKeywordsAccess As New GuidedAssayKeywordsAccess
      Dim projectItemMetaDataAccess As New ProjectItemMetaDataAccess
      Dim guidedAssayMetaDataAccess As New GuidedAssayMetaDataAccess
      Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create()
      Dim projectDS As ProjectDataSet
      Dim projectItemDS As ProjectItemDataSetNoLob
      Dim projectItemDR As ProjectItemDataSetNoLob.PROJECTITEMRow
      Dim guidedAssayDS As GaDataSetNoLob
      Dim guidedAssayDR As GaDataSetNoLob.GARow
      Dim projectIDList As ArrayList


      Try
        db.BeginTransaction()
        projectDS = projectAccess.GetProject(projectID)
        'check if projects exists
        If projectDS.PROJECT.Rows.Count > 0 Then
          projectIDList = New ArrayList
          ' GetAllGuidedAssays takes a list of project IDs, so the single ID is wrapped in a
          ' one-element list.
          projectIDList.Add(projectID)

          'check if currentUserId is equal to Owner of the project and the GAs inside the project
          If isAdministrator = False Then
            'check Project
            If projectDS.PROJECT(0).CREATEDBY <> currentUserId Then
              Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectFailedNotEnoughPriviliges)
            End If
            'Check guidedAssays
            For Each guidedAssayDR In guidedAssayAccess.GetAllGuidedAssays(projectIDList).GA.Rows
              If guidedAssayDR.CREATEDBY <> currentUserId Then
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectFailedNotEnoughPriviliges)
              End If
            Next
            'Check Projectitems
            For Each projectItemDR In projectItemAccess.GetAllProjectItems(projectID).PROJECTITEM.Rows
              If projectItemDR.CREATEDBY <> currentUserId Then
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectFailedNotEnoughPriviliges)
              End If
            Next
          End If

          'Delete projectItems
          projectItemDS = projectItemAccess.GetAllProjectItems(projectID)

          'Delete guidedAssays
          guidedAssayDS = guidedAssayAccess.GetAllGuidedAssays(projectIDList)
          ' Keep this order. Keywords, project item maps and metadata go before their guided
          ' assay, guided assays go before project items, and the project row is deleted last. The
          ' project item list was read before any guided assay was deleted.
          For Each guidedAssayDR In guidedAssayDS.GA.Rows
            'delete keywords of the guided assay
            guidedAssayKeywordsAccess.RemoveGuidedAssaysFromAllKeywordsNoTransaction(guidedAssayDR.GAID, db)
            'delete projectitem maps of the guided assay
            projectItemMapAccess.RemoveGuidedAssayFromAllProjectItemsNoTransaction(guidedAssayDR.GAID, db)
            'delete all metadata of the guided assay
            guidedAssayMetaDataAccess.DeleteAllGuidedAssayMetaDataForAGuidedAssayNoTransaction(guidedAssayDR.GAID, db)
            'delete the guided assay
            guidedAssayAccess.DeleteGuidedAssay(guidedAssayDR.GAID, db)
          Next

          For Each projectItemDR In projectItemDS.PROJECTITEM.Rows
            'delete keywords of the projectitem
            projectItemKeywordsAccess.RemoveProjectItemFromAllKeywordsNoTransaction(projectItemDR.PROJECTITEMID, db)
            'delete systemeventlog
            systemEventLogAccess.RemoveProjectItemsCouplingNoTransaction(projectItemDR.PROJECTITEMID, db)
            'delete metadata of projectitem
            projectItemMetaDataAccess.DeleteAllProjectItemMetaDataForAProjectItemNoTransaction(projectItemDR.PROJECTITEMID, db)
            'delete the projectItem
            projectItemAccess.DeleteProjectItemNoTransaction(projectItemDR.PROJECTITEMID, db)
          Next

          'delete project
          projectAccess.DeleteProject(projectID, db)

          'Commit
          db.CommitTransaction()
        Else
          Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectFailedProjectNotExisting)
        End If
      Catch dbEx As DatabaseInterfaceException
        ' Every delete above runs on db, so this rollback undoes any guided assays or items
        ' already removed when a later step or an ownership check fails.
        db.RollbackTransaction()
        Throw
      Catch sqlEx As SqlClient.SqlException
        db.RollbackTransaction()
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.DeleteProjectFailed)
      Catch ex As Exception
        db.RollbackTransaction()
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectFailed, ex)
      End Try
    End Sub
#End Region

  End Class
End Namespace
