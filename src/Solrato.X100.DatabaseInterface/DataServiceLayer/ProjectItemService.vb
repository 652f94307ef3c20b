Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports Solrato.X100.DatabaseInterface.DataAccessLayer
Imports Solrato.Enumerations

Namespace DataServiceLayer
''' <summary>
''' Service over ProjectItemAccess and ProjectItemMetaDataAccess. Each method that writes makes its
''' own IDatabaseInterface, begins a transaction on it, passes that same object into every access
''' call, and commits at the end, so all rows it touches are saved or rolled back together. Read
''' methods call the access layer without a db object. Errors follow one pattern: a
''' DatabaseInterfaceException passes through unchanged, a SqlException goes to
''' DatabaseErrors.CheckDatabaseException with the method's exception type, and any other exception
''' is wrapped in a DatabaseInterfaceException carrying that type.
''' </summary>
Public Class ProjectItemService
    ''' <summary>
    ''' Created once per service instance and reused by every method. Writes pass their per-call db
    ''' into it, so the field itself holds no transaction.
    ''' </summary>
    Private _access As ProjectItemAccess = New ProjectItemAccess
    Private _accessMetaData As ProjectItemMetaDataAccess = New ProjectItemMetaDataAccess

    ''' <summary>
    ''' Inserts one key/value row for an existing project item and returns the new row's ID. Both
    ''' the insert and the ID lookup run inside one transaction on the same db.
    ''' </summary>
    Public Function AddProjectItemMetaData(ByVal projectItemID As Long, ByVal key As String, ByVal value As String) As Long
        Dim projectItemMetaDataID As Long
        Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
        Try
            db.BeginTransaction()
            _accessMetaData.CreateProjectItemMetaData(projectItemID, key, value, db)
            ' The ID is read back on the same db before the commit, while the row just inserted is
            ' still inside this method's transaction.
            projectItemMetaDataID = _accessMetaData.GetLatestProjectItemMetaDataID(db)
            db.CommitTransaction()
            Return projectItemMetaDataID
        Catch ex As DatabaseInterfaceException
            db.RollbackTransaction()
            Throw
        Catch ex As SqlClient.SqlException
            db.RollbackTransaction()
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.AddProjectItemMetaDataFailed)
        Catch ex As Exception
            db.RollbackTransaction()
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.AddProjectItemMetaDataFailed, ex)
        End Try
    End Function

    ''' <summary>
    ''' Only a DatabaseInterfaceException passes through unchanged. Every other error, SQL errors
    ''' included, is wrapped with GetDestinctMetaDataValuesFailed, because there is no separate
    ''' SqlException handler here.
    ''' </summary>
    Public Function GetDestinctMetaDataValues(ByVal key As String) As ArrayList
        Try
            Return _accessMetaData.GetDistinctValues(key)
        Catch ex As DatabaseInterfaceException
            Throw
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetDestinctMetaDataValuesFailed, ex)
        End Try
    End Function

    Public Function GetMetaDataForProjectItem(ByVal projectItemId As Long) As ProjectItemMetaDataDataSet
        Try
            Return _accessMetaData.GetMetaDataForProjectItem(projectItemId)
        Catch ex As DatabaseInterfaceException
            Throw
        Catch ex As SqlClient.SqlException
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetMetaDataForProjectItemFailed)
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetMetaDataForProjectItemFailed, ex)
        End Try
    End Function

    ''' <summary>
    ''' Inserts the item row and then its metadata rows in one transaction, and returns the item ID
    ''' that CreateProjectItem hands back. If any metadata insert fails, the item row is rolled back
    ''' with it.
    ''' </summary>
    Public Function CreateProjectItem(ByVal projectID As Long, ByVal name As String, ByVal metaDataList As List(Of KeyValuePair(Of String, String)), ByVal dataBlob As Byte(), ByVal type As ProjectItemType, ByVal createdBy As Long, ByVal results As String) As Long
        Dim projectItemID As Long
        Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
        Try
            ' The time is taken once, before the transaction starts, and that single value is
            ' passed as the creation date.
            Dim dat As Date = Date.Now
            db.BeginTransaction()
            projectItemID = _access.CreateProjectItem(projectID, name, dataBlob, type, createdBy, dat, results, db)

            ' Passing Nothing creates the item with no metadata. Otherwise each pair is inserted
            ' in list order under the new item ID, duplicate keys included. For example, a list of
            ' two pairs gives one item row plus two metadata rows.
            If Not metaDataList Is Nothing Then
                For Each metaDataItem As KeyValuePair(Of String, String) In metaDataList
                    _accessMetaData.CreateProjectItemMetaData(projectItemID, metaDataItem.Key, metaDataItem.Value, db)
                Next
            End If

            db.CommitTransaction()
            Return projectItemID
        Catch ex As DatabaseInterfaceException
            db.RollbackTransaction()
            Throw
        Catch ex As SqlClient.SqlException
            db.RollbackTransaction()
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.CreateProjectItemFailed)
        Catch ex As Exception
            db.RollbackTransaction()
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateProjectItemFailed, ex)
        End Try
    End Function

    Public Function GetProjectItem(ByVal projectItemId As Long) As ProjectItemDataSet
        Try
            Return _access.GetProjectItem(projectItemId)
        Catch ex As DatabaseInterfaceException
            Throw
        Catch ex As SqlClient.SqlException
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetProjectItemFailed)
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetProjectItemFailed, ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same GetProjectItemFailed type as GetProjectItem and GetProjectItemNoLob, so a
    ''' caller cannot tell from the type which of the three reads failed.
    ''' </summary>
    Public Function GetProjectItemWithMetaData(ByVal projectItemId As Long) As ProjectItemWithMetaDataDataSet
        Try
            Return _access.GetProjectItemWithMetaData(projectItemId)
        Catch ex As DatabaseInterfaceException
            Throw
        Catch ex As SqlClient.SqlException
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetProjectItemFailed)
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetProjectItemFailed, ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes the data set to a file with BinaryFormatter. ImportProjectItemFromFile reads this
    ''' back.
    ''' </summary>
    Public Sub ExportProjectItemToFile(ByVal projectItemDS As ProjectItemDataSet, ByVal fileName As String)
        Try
            Dim formatter As BinaryFormatter = New BinaryFormatter()
            ' FileMode.Create replaces any existing file of that name.
            Dim stream As Stream = New FileStream(fileName, FileMode.Create)
            ' This changes the caller's data set, which keeps RemotingFormat Xml after the call.
            ' ExportedDataSetBinder relies on this format when the file is read back.
            projectItemDS.RemotingFormat = SerializationFormat.Xml
            formatter.Serialize(stream, projectItemDS)
            stream.Close()
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ExportFailed, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as ExportProjectItemToFile, but for the data set that also holds metadata rows. Its
    ''' file is read back by ImportProjectItemWithMetaDataFromFile.
    ''' </summary>
    Public Sub ExportProjectItemWithMetaDataToFile(ByVal projectItemWithMetaDataDS As ProjectItemWithMetaDataDataSet, ByVal fileName As String)
        Try
            Dim formatter As BinaryFormatter = New BinaryFormatter()
            Dim stream As Stream = New FileStream(fileName, FileMode.Create)
            projectItemWithMetaDataDS.RemotingFormat = SerializationFormat.Xml
            formatter.Serialize(stream, projectItemWithMetaDataDS)
            stream.Close()
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ExportFailed, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a file written by ExportProjectItemToFile and inserts each PROJECTITEM row as a new
    ''' item in projectId. The IDs, creator and dates stored in the file are not reused. It returns
    ''' the ID of the last item created.
    ''' </summary>
    Public Function ImportProjectItemFromFile(ByVal fileName As String, ByVal projectId As Long, ByVal userId As Long) As Long
        Dim projectItemID As Long

        Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
        Try
            Dim formatter As BinaryFormatter = New BinaryFormatter()
            ' The binder is set before Deserialize, so each type name in the file is checked
            ' before any object of that type is made. A file from
            ' ExportProjectItemWithMetaDataToFile names ProjectItemWithMetaDataDataSet instead, so
            ' reading it here fails with a SerializationException, which ends up as ImportFailed.
            formatter.Binder = New ExportedDataSetBinder(GetType(ProjectItemDataSet))
            Dim tempProjectItemDs As ProjectItemDataSet = New ProjectItemDataSet()
            tempProjectItemDs.RemotingFormat = SerializationFormat.Binary
            Using stream As Stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' The deserialized object replaces the empty data set created above.
                tempProjectItemDs = CType(formatter.Deserialize(stream), ProjectItemDataSet)
            End Using

            ' If the file has no rows, no transaction is started and the method returns 0, the
            ' default value of projectItemID.
            If tempProjectItemDs.PROJECTITEM.Rows.Count > 0 Then
                db.BeginTransaction()

                For Each row As ProjectItemDataSet.PROJECTITEMRow In tempProjectItemDs.PROJECTITEM.Rows
                    Dim name As String = ""
                    name = row.NAME
                    Dim databloc As Byte() = Nothing
                    ' A null DATABLOB is passed on as Nothing. A null RESULTS is passed on as an
                    ' empty string instead.
                    If Not row.IsDATABLOBNull Then
                        databloc = row.DATABLOB
                    End If
                    Dim results As String = ""
                    If Not row.IsRESULTSNull Then
                        results = row.RESULTS
                    End If

                    ' The name from the file is replaced by whatever GetUniqeProjectItemName
                    ' returns for this project, type and importing user. Each item is then created
                    ' with the caller's userId and the current time.
                    name = _access.GetUniqeProjectItemName(projectId, name, CType(row.TYPE, ProjectItemType), userId)
                    ' projectItemID is overwritten on every pass. With three rows in the file,
                    ' three items are created in one transaction and only the third ID is
                    ' returned.
                    projectItemID = _access.CreateProjectItem(projectId, name, databloc, CType(row.TYPE, ProjectItemType), userId, Date.Now, results, db)
                Next
                db.CommitTransaction()
            End If
            Return projectItemID
        Catch ex As DatabaseInterfaceException
            db.RollbackTransaction()
            Throw
        Catch ex As SqlClient.SqlException
            db.RollbackTransaction()
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.ImportFailed)
        Catch ex As Exception
            db.RollbackTransaction()
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ImportFailed, ex)
        End Try
    End Function

    ''' <summary>
    ''' Works like ImportProjectItemFromFile, but also copies each item's child metadata rows onto
    ''' the new item, all inside the same transaction.
    ''' </summary>
    Public Function ImportProjectItemWithMetaDataFromFile(ByVal fileName As String, ByVal projectId As Long, ByVal userId As Long) As Long
        Dim projectItemID As Long

        Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
        Try
            Dim formatter As BinaryFormatter = New BinaryFormatter()
            ' This binder allows only ProjectItemWithMetaDataDataSet, so a file from
            ' ExportProjectItemToFile is refused here.
            formatter.Binder = New ExportedDataSetBinder(GetType(ProjectItemWithMetaDataDataSet))
            Dim tempProjectItemDS As ProjectItemWithMetaDataDataSet = New ProjectItemWithMetaDataDataSet()
            tempProjectItemDS.RemotingFormat = SerializationFormat.Binary
            Using stream As Stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                tempProjectItemDS = CType(formatter.Deserialize(stream), ProjectItemWithMetaDataDataSet)
            End Using

            If tempProjectItemDS.PROJECTITEM.Rows.Count > 0 Then
                db.BeginTransaction()

                For Each row As ProjectItemWithMetaDataDataSet.PROJECTITEMRow In tempProjectItemDS.PROJECTITEM.Rows
                    Dim name As String = ""
                    name = row.NAME
                    Dim databloc As Byte() = Nothing
                    If Not row.IsDATABLOBNull Then
                        databloc = row.DATABLOB
                    End If
                    Dim results As String = ""
                    If Not row.IsRESULTSNull Then
                        results = row.RESULTS
                    End If

                    name = _access.GetUniqeProjectItemName(projectId, name, CType(row.TYPE, ProjectItemType), userId)
                    projectItemID = _access.CreateProjectItem(projectId, name, databloc, CType(row.TYPE, ProjectItemType), userId, Date.Now, results, db)
                    ' The child rows are found through the data set relation from this PROJECTITEM
                    ' row. Their keys are kept, but they are stored under the newly created item
                    ' ID rather than any ID held in the file.
                    For Each metaDataRow As ProjectItemWithMetaDataDataSet.PROJECTITEMMETADATARow In row.GetPROJECTITEMMETADATARows
                        Dim value As String = Nothing
                        ' A null VALUE is passed on as Nothing, unlike a null RESULTS above, which
                        ' becomes an empty string.
                        If Not metaDataRow.IsVALUENull Then
                            value = metaDataRow.VALUE
                        End If
                        _accessMetaData.CreateProjectItemMetaData(projectItemID, metaDataRow.KEY, value, db)
                    Next
                Next
                db.CommitTransaction()
            End If
            Return projectItemID
        Catch ex As DatabaseInterfaceException
            db.RollbackTransaction()
            Throw
        Catch ex As SqlClient.SqlException
            db.RollbackTransaction()
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.ImportFailed)
        Catch ex As Exception
            db.RollbackTransaction()
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ImportFailed, ex)
        End Try
    End Function

    Public Function GetProjectItemNoLob(ByVal projectItemId As Long) As ProjectItemDataSetNoLob
        Try
            Return _access.GetProjectItemNoLob(projectItemId)
        Catch ex As DatabaseInterfaceException
            Throw
        Catch ex As SqlClient.SqlException
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetProjectItemFailed)
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetProjectItemFailed, ex)
        End Try
    End Function

    ''' <summary>
    ''' Every filter is passed unchanged to the access layer. A Date parameter left at Nothing holds
    ''' Date.MinValue, so by default the modified-date range runs from Date.MinValue to the last
    ''' second of 9999.
    ''' </summary>
    Public Function GetAllProjectItems(Optional ByVal projectId As Long = -1, _
                            Optional ByVal type As ProjectItemType = ProjectItemType.SearchDefault, _
                            Optional ByVal keywords As Specialized.StringCollection = Nothing, _
                            Optional ByVal metaData As List(Of KeyValuePair(Of String, String)) = Nothing, _
                            Optional ByVal name As String = Nothing, _
                            Optional ByVal createdBy As Long = -1, _
                            Optional ByVal fromModifiedDate As Date = Nothing, _
                            Optional ByVal toModifiedDate As Date = #12/31/9999 11:59:59 PM#) As ProjectItemDataSetNoLob
        Try
            Return _access.GetAllProjectItems(projectId, type, keywords, metaData, name, createdBy, fromModifiedDate, toModifiedDate)
        Catch ex As DatabaseInterfaceException
            Throw
        Catch ex As SqlClient.SqlException
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetAllProjectItemsFailed)
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllProjectItemsFailed, ex)
        End Try
    End Function

    ''' <summary>
    ''' Passes the paging values, the sort order (NameAsc by default) and the same filters as
    ''' GetAllProjectItems straight through, using a separate failure type.
    ''' </summary>
    Public Function GetAllProjectItemsPaged(ByVal pageSize As Integer, _
                            ByVal pageNumber As Integer, _
                            Optional ByVal selectedSortOrder As SortOrder = SortOrder.NameAsc, _
                            Optional ByVal projectId As Long = -1, _
                            Optional ByVal type As ProjectItemType = ProjectItemType.SearchDefault, _
                            Optional ByVal keywords As Specialized.StringCollection = Nothing, _
                            Optional ByVal metaData As List(Of KeyValuePair(Of String, String)) = Nothing, _
                            Optional ByVal name As String = Nothing, _
                            Optional ByVal createdBy As Long = -1, _
                            Optional ByVal fromModifiedDate As Date = Nothing, _
                            Optional ByVal toModifiedDate As Date = #12/31/9999 11:59:59 PM#) As ProjectItemDataSetNoLob
        Try
            Return _access.GetAllProjectItemsPaged(pageSize, pageNumber, selectedSortOrder, projectId, type, keywords, metaData, name, createdBy, fromModifiedDate, toModifiedDate)
        Catch ex As DatabaseInterfaceException
            Throw
        Catch ex As SqlClient.SqlException
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetAllProjectItemsPagedFailed)
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllProjectItemsPagedFailed, ex)
        End Try
    End Function

    ''' <summary>
    ''' Saves the changes held in the data set within one transaction. By default it first stamps
    ''' MODIFIEDDATE on every row the caller has edited.
    ''' </summary>
    Public Sub UpdateProjectItem(ByVal data As ProjectItemDataSet, Optional ByVal updateModifiedDate As Boolean = True)
        Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
        Try
            If updateModifiedDate = True Then
                For Each row As ProjectItemDataSet.PROJECTITEMRow In data.PROJECTITEM
                    ' Only rows in the Modified state get the new time. Added, deleted and
                    ' unchanged rows keep their values. Setting the date on a Modified row leaves
                    ' it in that state. With updateModifiedDate False, the dates are saved as the
                    ' caller set them.
                    If row.RowState = DataRowState.Modified Then
                        row.MODIFIEDDATE = Date.Now
                    End If
                Next
            End If
            db.BeginTransaction()
            _access.UpdateProjectItem(data, db)
            db.CommitTransaction()
        Catch ex As DatabaseInterfaceException
            db.RollbackTransaction()
            Throw
        Catch ex As SqlClient.SqlException
            db.RollbackTransaction()
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.UpdateProjectItemFailed)
        Catch ex As DBConcurrencyException
            db.RollbackTransaction()
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateProjectItemFailedConcurrencyViolation, ex)
        Catch ex As Exception
            db.RollbackTransaction()
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateProjectItemFailed, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one item and its metadata, or throws DeleteProjectItemFailedProjectNotExisting when
    ''' the item is not found.
    ''' </summary>
    Public Sub DeleteProjectItem(ByVal projectItemId As Long)
        Dim dsProjectItems As New ProjectItemDataSet
        Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create

        Try
            dsProjectItems = _access.GetProjectItem(projectItemId)
            ' The existence check runs before the transaction starts, using the access layer
            ' without this method's db.
            If dsProjectItems.PROJECTITEM.Rows.Count > 0 Then
                'Projectitem exists so we proceed
                db.BeginTransaction()
                'Delete MetaData
                _accessMetaData.DeleteAllProjectItemMetaDataForAProjectItemNoTransaction(projectItemId, db)
                'Delete ProjectItem
                _access.DeleteProjectItemNoTransaction(projectItemId, db)
            Else
                'ProjectItem does not exist so we raise appropriate exception
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectItemFailedProjectNotExisting)
            End If
            ' Reached only on the path where the item was found. The not-found exception thrown
            ' above goes out through the DatabaseInterfaceException handler unchanged.
            db.CommitTransaction()
        Catch ex As DatabaseInterfaceException
            db.RollbackTransaction()
            Throw
        Catch ex As SqlClient.SqlException
            db.RollbackTransaction()
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.DeleteProjectItemFailed)
        Catch ex As Exception
            db.RollbackTransaction()
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectItemFailed, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes container and projectitem, including all existing mappings.
    ''' </summary>
    ''' <param name="projectItemId"></param>
    ''' <remarks></remarks>
    Public Sub DeleteProjectItemAndMapping(ByVal projectItemId As Long)
        Dim dsProjectItems As New ProjectItemDataSet
        Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
        ' These access objects are created on each call rather than held as fields, and each one
        ' receives this method's db.
        Dim projectItemMapAccess As New ProjectItemMapAccess
        Dim keywordAccess As New ProjectItemKeywordsAccess
        Dim eventLog As New SystemEventLogAccess

        Try
            dsProjectItems = _access.GetProjectItem(projectItemId)
            ' The steps run on one db in this order: keywords, guided assay mappings, event log
            ' couplings, metadata, and then the item row last. A failure at any step rolls back
            ' all of the earlier ones.
            If dsProjectItems.PROJECTITEM.Rows.Count > 0 Then
                'Projectitem exists so we proceed
                db.BeginTransaction()
                'remove all keywords
                keywordAccess.RemoveProjectItemFromAllKeywordsNoTransaction(projectItemId, db)
                'Delete all guidedassay mappings
                projectItemMapAccess.RemoveProjectItemFromAllGuidedAssaysNoTransaction(projectItemId, db)
                'Remove all mappings
                eventLog.RemoveProjectItemsCouplingNoTransaction(projectItemId, db)
                'Delete MetaData
                _accessMetaData.DeleteAllProjectItemMetaDataForAProjectItemNoTransaction(projectItemId, db)
                'Delete ProjectItem
                _access.DeleteProjectItemNoTransaction(projectItemId, db)
            Else
                'ProjectItem does not exist so we raise appropriate exception
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectItemFailedProjectNotExisting)
            End If
            ' As in DeleteProjectItem, a missing item skips this commit and leaves through the
            ' DatabaseInterfaceException handler unchanged.
            db.CommitTransaction()
        Catch ex As DatabaseInterfaceException
            db.RollbackTransaction()
            Throw
        Catch ex As SqlClient.SqlException
            db.RollbackTransaction()
            DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.DeleteProjectItemFailed)
        Catch ex As Exception
            db.RollbackTransaction()
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteProjectItemFailed, ex)
        End Try
    End Sub

End Class

''' <summary>
''' Lets an import file make only what the export writes: the data set (written with
''' RemotingFormat Xml, so its tables come as XML strings) and the System.Version the data set
''' adds. Any other type in the file stops the import before an object of it is made.
''' </summary>
Friend Class ExportedDataSetBinder
    Inherits SerializationBinder

    ''' <summary>
    ''' The one data set type this binder accepts. It is set by the import method that creates the
    ''' binder.
    ''' </summary>
    Private ReadOnly _dataSetType As Type

    Public Sub New(ByVal dataSetType As Type)
        _dataSetType = dataSetType
    End Sub

    ''' <summary>
    ''' Only the type name is compared; assemblyName is ignored. A matching name therefore maps to
    ''' the allowed type whichever assembly the file names.
    ''' </summary>
    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        If typeName = _dataSetType.FullName Then Return _dataSetType
        If typeName = GetType(System.Version).FullName Then Return GetType(System.Version)
        ' The SerializationException is not a DatabaseInterfaceException or a SqlException, so the
        ' import methods wrap it as ImportFailed and roll back.
        Throw New SerializationException(typeName & " is not part of an exported file.")
    End Function
End Class
End Namespace
