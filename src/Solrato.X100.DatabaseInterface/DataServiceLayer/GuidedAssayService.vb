#Region " Imports "

Imports Solrato.X100.DatabaseInterface.DataAccessLayer
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Collections.Specialized

#End Region

Namespace DataServiceLayer

	''' <summary>
	''' Provides access to Read and Write information about guided assays to the database.
	''' </summary>
	Public Class GuidedAssayService

#Region " Data Members "

        ''' <summary>
        ''' Event raised to update the UI info on import progress
        ''' </summary>
        ''' <param name="currentRow">The Current Row that we are importing</param>
        ''' <param name="numberOfRowsToImport">The total number of rows</param>
        ''' <remarks> </remarks>
        Public Event ImportStatus(ByVal currentRow As Integer, ByVal numberOfRowsToImport As Integer)

		''' <summary>
		''' Data-access object for guided assay rows, shared by the methods below that touch those
		''' rows. Write methods pass it the dbInterface they created, so its inserts, updates and
		''' deletes join that call's transaction.
		''' </summary>
		Private _access As GuidedAssayAccess = New GuidedAssayAccess
		''' <summary>
		''' Data-access object for the key/value metadata rows of a guided assay. Metadata is
		''' written through the same dbInterface as the assay row, so an assay and its metadata
		''' commit or roll back together.
		''' </summary>
		Private _accessMetaData As GuidedAssayMetaDataAccess = New GuidedAssayMetaDataAccess

#End Region

#Region "Methods"

#Region " Read "

        ''' <summary>
        ''' Adds a metadata key and value to a guided assay
        ''' </summary>
        ''' <returns>The ID of the new guided assay metadata</returns>
        ''' <remarks></remarks>
        Public Function AddGuidedAssayMetaData(ByVal gaID As Long, ByVal key As String, ByVal value As String) As Long
            ' Each write method creates its own database interface, so a transaction begun on it
            ' covers only the calls that are handed this object.
            Dim dbInterface As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create

            Try
                ' The new ID comes from a second query rather than from the insert. It is fetched
                ' through the same dbInterface straight after the insert and before the commit, so
                ' both calls must stay in this order and inside this transaction.
                dbInterface.BeginTransaction()

                _accessMetaData.CreateGuidedAssayMetaData(gaID, key, value, dbInterface)

                Dim guidedAssayMetaDataId As Long
                guidedAssayMetaDataId = _accessMetaData.GetLatestGuidedAssayMetaDataID(dbInterface)

                dbInterface.CommitTransaction()
                Return guidedAssayMetaDataId

            Catch ex As DatabaseInterfaceException

                ' The rollback comes before the rethrow so the insert is not left pending. The
                ' original DatabaseInterfaceException then propagates unchanged.
                dbInterface.RollbackTransaction()

                Throw

            Catch ex As SqlException

                dbInterface.RollbackTransaction()

                ' SQL errors are not wrapped here. They are handed to
                ' DatabaseErrors.CheckDatabaseException together with this operation's failure
                ' type.
                Call DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.AddGuidedAssayMetaDataFailed)

            Catch ex As Exception

                dbInterface.RollbackTransaction()

                ' Any other failure is wrapped with AddGuidedAssayMetaDataFailed and keeps the
                ' original as the inner exception, so callers see a single exception type.
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.AddGuidedAssayMetaDataFailed, ex)

            End Try

        End Function


        ''' <summary>
        ''' Gets all the distinct values for a key in the system
        ''' </summary>
        ''' <param name="key">The key to get all values from the metadata table for</param>
        ''' <returns>An arraylist of strings containing unique values for the key passed in</returns>
        ''' <remarks></remarks>
        Public Function GetDestinctMetaDataValues(ByVal key As String) As ArrayList

            Try
                ' No dbInterface is created or passed here, so this query runs outside any
                ' transaction begun by this class.
                Return _accessMetaData.GetDistinctValues(key)

            Catch ex As DatabaseInterfaceException

                ' Already-typed errors pass through untouched. There is no separate SqlException
                ' branch here, so SQL errors reach the general handler and are wrapped with
                ' GetDestinctMetaDataValuesFailed.
                Throw

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetDestinctMetaDataValuesFailed, ex)

            End Try

        End Function

        ''' <summary>
        ''' Returns the metadata rows of one guided assay as a typed dataset, with the same
        ''' three-way error mapping as GetGuidedAssay.
        ''' </summary>
        Public Function GetMetaDataForGuidedAssay(ByVal gaId As Long) As GuidedAssayMetaDataDataSet

            Dim ds As GuidedAssayMetaDataDataSet

            Try
                ' This is a plain read through the metadata access object, with no transaction.
                ds = _accessMetaData.GetMetaDataForGuidedAssay(gaId)

            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlException

                Call DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetMetaDataForGuidedAssayFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetMetaDataForGuidedAssayFailed, ex)

            End Try

            Return ds

        End Function

        ''' <summary>
        ''' Creates a new guided assay based on the parameters.
        ''' </summary>
        ''' <param name="projectId"></param>
        ''' <param name="name"></param>
        ''' <param name="metaDataList"></param>
        ''' <param name="description"></param>
        ''' <param name="purpose"></param>
        ''' <remarks></remarks>
        Public Function CreateGuidedAssay(ByVal projectId As Long, ByVal Name As String, _
            ByVal metaDataList As List(Of Generic.KeyValuePair(Of String, String)), _
            ByVal description As String, ByVal purpose As String, ByVal createdBy As Long, _
            ByVal properties As String, ByVal results As String) As Long

            ' newGaid holds the ID returned for the assay row. Every metadata insert below uses it
            ' as the owning assay.
            Dim newGaid As Long
            Dim dbInterface As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
            ' The modification time is captured once before the transaction and stored as the new
            ' assay's modified date.
            Dim latestModifiedDate As DateTime = DateTime.Now

            Try
                dbInterface.BeginTransaction()
                ' The assay row is created first because its returned ID is needed for every
                ' metadata row inserted after it. All inserts share dbInterface, so a failure on
                ' any metadata pair also undoes the assay row.
                newGaid = _access.CreateGuidedAssay(projectId, Name, description, purpose, createdBy, latestModifiedDate, properties, results, dbInterface)

                ' A Nothing list and an empty list both produce an assay with no metadata.
                ' Duplicate keys in the list are sent as separate inserts, and whether the
                ' database accepts them is decided below this layer.
                If Not metaDataList Is Nothing Then
                    For Each meta In metaDataList
                        _accessMetaData.CreateGuidedAssayMetaData(newGaid, meta.Key, meta.Value, dbInterface)
                    Next
                End If

                ' The commit happens only after every metadata row has been written. The new ID is
                ' returned only on this path.
                dbInterface.CommitTransaction()
                Return newGaid

            Catch ex As DatabaseInterfaceException
                dbInterface.RollbackTransaction()
                Throw

            Catch ex As SqlException
                dbInterface.RollbackTransaction()
                ' SQL failures are reported with CreateGuidedAssayFailed through the shared error
                ' checker after the rollback.
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.CreateGuidedAssayFailed)

            Catch ex As Exception

                dbInterface.RollbackTransaction()
                ' Non-database failures, such as a null key in a metadata pair surfacing from the
                ' access layer, are wrapped with CreateGuidedAssayFailed.
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateGuidedAssayFailed, ex)

            End Try

        End Function


#Region "Delete"

        ''' <summary>
        ''' Deletes a Guided Assay and all associated resources and mappings
        ''' </summary>
        ''' <param name="gaID">ID of the guided assay to delete</param>
        ''' <remarks></remarks>
        Public Sub DeleteGuidedAssay(ByVal gaID As Long)
            ' The existence check below uses _access directly without this interface. The
            ' transaction is begun only once the row is known to exist.
            Dim dbInterface As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
            Dim guidedAssay As New GaDataSet

            Try
                ' First check to see if the guided assay even exists in the DB
                guidedAssay = _access.GetGuidedAssay(gaID)

                ' When no row matches gaID, DeleteGuidedAssayFailedNotExisting is thrown. The
                ' DatabaseInterfaceException handler below catches it and rethrows it as is.
                If guidedAssay.GA.Rows.Count > 0 Then
                    ' Metadata rows are removed before the assay row, both through this
                    ' transaction. Child rows therefore go first, and a failure in either step
                    ' undoes both.
                    dbInterface.BeginTransaction()

                    'Delete guided assay metadata mapping to the guided assay.
                    _accessMetaData.DeleteAllGuidedAssayMetaDataForAGuidedAssayNoTransaction(gaID, dbInterface)

                    'Delete guided assay.
                    _access.DeleteGuidedAssay(gaID, dbInterface)

                    ' The commit happens only after both deletes have succeeded.
                    dbInterface.CommitTransaction()

                Else

                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteGuidedAssayFailedNotExisting)

                End If

            Catch ex As DatabaseInterfaceException
                ' This handler covers both access-layer failures and the not-existing case thrown
                ' above.
                dbInterface.RollbackTransaction()
                Throw

            Catch ex As SqlException
                dbInterface.RollbackTransaction()
                ' SQL errors are reported with DeleteGuidedAssayFailed, not the not-existing type.
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.DeleteGuidedAssayFailed)

            Catch ex As Exception
                dbInterface.RollbackTransaction()
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteGuidedAssayFailed, ex)

            End Try
        End Sub


        ''' <summary>
        ''' Deletes a Guided Assay and its mapping
        ''' </summary>
        ''' <param name="gaID">ID of the guided assay to delete</param>
        ''' <remarks></remarks>
        Public Sub DeleteGuidedAssayAndMapping(ByVal gaID As Long)
            ' Unlike DeleteGuidedAssay, this also clears the assay's keyword links and project
            ' item map entries. The project items themselves are left in place.
            Dim dbInterface As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
            ' The mapping access objects are created per call rather than held as fields.
            Dim guidedAssayKeywordsAccess As GuidedAssayKeywordsAccess = New GuidedAssayKeywordsAccess
            Dim projectItemMapAccess As ProjectItemMapAccess = New ProjectItemMapAccess
            Dim guidedAssay As New GaDataSet

            Try
                ' First check to see if the guided assay even exists in the DB
                guidedAssay = _access.GetGuidedAssay(gaID)

                ' This is the same existence check as in DeleteGuidedAssay. A missing ID throws
                ' DeleteGuidedAssayFailedNotExisting before any transaction starts.
                If guidedAssay.GA.Rows.Count > 0 Then
                    ' Four deletes share one transaction: keyword links, project item map entries,
                    ' metadata, and finally the assay row. The assay row goes last, after every
                    ' row keyed by gaID.
                    dbInterface.BeginTransaction()

                    'Here we should delete all mapping tables related to this guided assay. 
                    guidedAssayKeywordsAccess.RemoveGuidedAssaysFromAllKeywordsNoTransaction(gaID, dbInterface)

                    'Project item map table.
                    projectItemMapAccess.RemoveGuidedAssayFromAllProjectItemsNoTransaction(gaID, dbInterface)

                    'Meta Data for our GA
                    _accessMetaData.DeleteAllGuidedAssayMetaDataForAGuidedAssayNoTransaction(gaID, dbInterface)

                    _access.DeleteGuidedAssay(gaID, dbInterface)

                    ' Committing here makes all four deletes visible at once. A failure in any of
                    ' them rolls back the whole group.
                    dbInterface.CommitTransaction()

                Else

                    Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteGuidedAssayFailedNotExisting)

                End If

            Catch ex As DatabaseInterfaceException
                dbInterface.RollbackTransaction()
                Throw

            Catch ex As SqlException
                dbInterface.RollbackTransaction()
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.DeleteGuidedAssayFailed)

            Catch ex As Exception
                dbInterface.RollbackTransaction()
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteGuidedAssayFailed, ex)

            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Gets the guided assay with the specified ID
        ''' </summary>
        ''' <param name="gaId">A long</param>
        ''' <returns>A GaDataSet</returns>
        ''' <remarks></remarks>
        Public Function GetGuidedAssay(ByVal gaId As Long) As GaDataSet

            Dim ds As GaDataSet

            Try
                ' The delete methods use the same _access.GetGuidedAssay call for their existence
                ' check, but call it directly rather than through this wrapper.
                ds = _access.GetGuidedAssay(gaId)

            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlException

                ' SQL errors are handed to the shared checker with GetGuidedAssayFailed.
                Call DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetGuidedAssayFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetGuidedAssayFailed, ex)

            End Try

            Return ds

        End Function

        ''' <summary>
        ''' Returns an assay together with its project items in the GaWithProjectItems shape.
        ''' ExportGuidedAssayToFile writes this shape, and ImportGuidedAssayFromFile reads it back.
        ''' Errors reuse GetGuidedAssayFailed.
        ''' </summary>
        Public Function GetGuidedAssayWithProjectItems(ByVal gaId As Long) As GaWithProjectItems

            Dim ds As GaWithProjectItems

            Try
                ds = _access.GetGuidedAssayWithProjectItems(gaId)

            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlException

                Call DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetGuidedAssayFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetGuidedAssayFailed, ex)

            End Try

            Return ds

        End Function

        ''' <summary>
        ''' Serializes a GaWithProjectItems dataset to fileName with BinaryFormatter.
        ''' FileMode.Create overwrites any existing file of that name.
        ''' </summary>
        Public Sub ExportGuidedAssayToFile(ByVal gaDS As GaWithProjectItems, ByVal fileName As String)

            Try


                Dim binaryFormatter As BinaryFormatter = New BinaryFormatter()
                Dim serializationStream As Stream = New FileStream(fileName, _
                        FileMode.Create)
                ' Setting RemotingFormat to Xml makes the DataSet write its tables as XML inside
                ' the formatter's binary stream.
                gaDS.RemotingFormat = SerializationFormat.Xml
                binaryFormatter.Serialize(serializationStream, gaDS)
                serializationStream.Close()
            Catch ex As Exception
                ' Every failure, including file-system and serialization errors, becomes
                ' ExportFailed.
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.ExportFailed, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Reads an exported dataset and, inside one transaction, recreates each guided assay and
        ''' its metadata in projectId. Alongside each assay it recreates project items with their
        ''' metadata and map links. All new rows are owned by userId and stamped with the current
        ''' time, and the ID of the last assay created is returned.
        ''' </summary>
        Public Function ImportGuidedAssayFromFile(ByVal fileName As String, ByVal projectId As Long, ByVal userId As Long) As Long

            Dim dbInterface As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create
            Dim guidedAssay As GaWithProjectItems
            Dim result As Long
            Dim newGAID As Long
            Dim newPIID As Long

            Try
                Dim binaryFormatter As BinaryFormatter = New BinaryFormatter()
                ' A custom binder built with the GaWithProjectItems type is attached before
                ' Deserialize, so type resolution during reading goes through it.
                binaryFormatter.Binder = New ExportedDataSetBinder(GetType(GaWithProjectItems))
                guidedAssay = New GaWithProjectItems()
                Dim projectItemAccess As ProjectItemAccess = New ProjectItemAccess
                Dim projectItemMapAccess As ProjectItemMapAccess = New ProjectItemMapAccess
                Dim projectItemMetaDataAccess As ProjectItemMetaDataAccess = New ProjectItemMetaDataAccess
                Dim currentRow As Integer
                Dim totalRows As Integer

                guidedAssay.RemotingFormat = SerializationFormat.Binary
                Using serializationStream As Stream = New FileStream _
                    (fileName, FileMode.Open, FileAccess.Read)
                    ' The cast throws if the file holds another type. That failure reaches the
                    ' general handler and becomes CreateGuidedAssayFailed.
                    guidedAssay = CType(binaryFormatter.Deserialize(serializationStream), GaWithProjectItems)
                End Using

                ' A file with no GA rows skips the transaction entirely and returns newGAID, which
                ' is still 0.
                If guidedAssay.GA.Rows.Count > 0 Then
                    currentRow = 0
                    ' Progress has one step per GA row plus one per PROJECTITEM row. For example,
                    ' one assay with three items gives 4, and ImportStatus reports 1 of 4 after
                    ' the assay, then 2, 3 and 4 after each item.
                    totalRows = guidedAssay.GA.Rows.Count + guidedAssay.PROJECTITEM.Rows.Count
                    dbInterface.BeginTransaction()

                    For Each ga As GaWithProjectItems.GARow In guidedAssay.GA.Rows
                        Dim newGaName As String = ""
                        newGaName = ga.NAME
                        Dim newGaDescription As String = ""
                        ' Null DESCRIPTION, PROPERTIES and RESULTS columns become empty strings
                        ' before the insert.
                        If Not ga.IsDESCRIPTIONNull Then
                            newGaDescription = ga.DESCRIPTION
                        End If
                        Dim newGAproperties As String = ""
                        If Not ga.IsPROPERTIESNull Then
                            newGAproperties = ga.PROPERTIES
                        End If

                        Dim newResults As String = ""
                        If Not ga.IsRESULTSNull Then
                            newResults = ga.RESULTS
                        End If
                        ' The name is made unique within the target project for this user before
                        ' the insert. Importing the same file twice therefore does not reuse a
                        ' name.
                        newGaName = _access.GetUniqueGuidedAssayName(projectId, newGaName, userId)

                        ' The creator and date come from the importing call, not from the file.
                        ' PURPOSE is read without a null check, so a null value there throws and
                        ' aborts the whole import.
                        newGAID = _access.CreateGuidedAssay(projectId, newGaName, newGaDescription, ga.PURPOSE, userId, Date.Now, newGAproperties, newResults, dbInterface)

                        ' Metadata rows are reached through the dataset relation from this GA row.
                        ' A null VALUE is passed as Nothing, not as an empty string.
                        For Each gameta As GaWithProjectItems.GUIDEDASSAYMETADATARow In ga.GetGUIDEDASSAYMETADATARows
                            Dim value As String = Nothing
                            If Not gameta.IsVALUENull Then
                                value = gameta.VALUE
                            End If
                            _accessMetaData.CreateGuidedAssayMetaData(newGAID, gameta.KEY, value, dbInterface)
                        Next

                        currentRow = currentRow + 1
                        ' RaiseEvent runs the handlers synchronously on this thread while the
                        ' transaction is still open.
                        RaiseEvent ImportStatus(currentRow, totalRows)

                        ' This loop walks every PROJECTITEM row in the file, not only the rows
                        ' related to the current GA row.
                        For Each projectitem As GaWithProjectItems.PROJECTITEMRow In guidedAssay.PROJECTITEM.Rows

                            ' Now process those project items that exist in the current project 
                            Dim newPIProjectId As Long
                            ' A non-null PROJECTID is remapped to the target projectId. A null one
                            ' becomes -1, which is passed to CreateProjectItem unchanged.
                            If Not projectitem.IsPROJECTIDNull Then
                                newPIProjectId = projectId
                            Else
                                newPIProjectId = -1
                            End If
                            Dim newPiName As String = ""
                            newPiName = projectitem.NAME
                            Dim newPiData As Byte() = Nothing
                            If Not projectitem.IsDATABLOBNull Then
                                newPiData = projectitem.DATABLOB
                            End If
                            Dim newPIResults As String = ""
                            If Not projectitem.IsRESULTSNull Then
                                newPIResults = projectitem.RESULTS
                            End If
                            ' Name uniqueness is checked against projectId and the item's TYPE,
                            ' even when the item itself is stored with -1.
                            newPiName = projectItemAccess.GetUniqeProjectItemName(projectId, newPiName, projectitem.TYPE, userId)
                            newPIID = projectItemAccess.CreateProjectItem(newPIProjectId, newPiName, newPiData, projectitem.TYPE, userId, Date.Now, newPIResults, dbInterface)
                            For Each piMeta As GaWithProjectItems.PROJECTITEMMETADATARow In projectitem.GetPROJECTITEMMETADATARows
                                Dim value As String = Nothing
                                If Not piMeta.IsVALUENull Then
                                    value = piMeta.VALUE
                                End If
                                projectItemMetaDataAccess.CreateProjectItemMetaData(newPIID, piMeta.KEY, value, dbInterface)
                            Next
                            ' The map row is looked up by the old IDs stored in the file. If none
                            ' matches, Find returns Nothing, reading GENERATEDCURRENTRESULT
                            ' throws, and the import is wrapped as CreateGuidedAssayFailed.
                            Dim generateCurrentResult As Boolean = guidedAssay.PROJECTITEMMAP.FindByGAIDPROJECTITEMID(ga.GAID, projectitem.PROJECTITEMID).GENERATEDCURRENTRESULT
                            ' The link is written with the newly created IDs, keeping the flag
                            ' taken from the file's map row.
                            projectItemMapAccess.AddProjectItemToGuidedAssay(newPIID, newGAID, dbInterface, generateCurrentResult)
                            currentRow = currentRow + 1
                            RaiseEvent ImportStatus(currentRow, totalRows)
                        Next
                    Next
                    ' There is a single commit for every assay, item, metadata row and link. Any
                    ' failure before this point rolls them all back.
                    dbInterface.CommitTransaction()

                End If
                Return newGAID

            Catch ex As DatabaseInterfaceException
                dbInterface.RollbackTransaction()
                Throw

            Catch ex As SqlException
                dbInterface.RollbackTransaction()
                ' Import failures of every kind are reported as CreateGuidedAssayFailed.
                DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.CreateGuidedAssayFailed)

            Catch ex As Exception

                dbInterface.RollbackTransaction()
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateGuidedAssayFailed, ex)

            End Try


            Return result


        End Function

        Public Function GetAllGuidedAssays(Optional ByVal projectIdList As ArrayList = Nothing, _
            Optional ByVal name As String = Nothing, _
            Optional ByVal keywords As StringCollection = Nothing, _
            Optional ByVal metaData As List(Of KeyValuePair(Of String, String)) = Nothing, _
            Optional ByVal purpose As String = Nothing, _
            Optional ByVal createdBy As Long = -1, _
            Optional ByVal fromModifiedDate As DateTime = Nothing, Optional ByVal toModifiedDate As DateTime = #12/31/9999 11:59:59 PM#) As GaDataSetNoLob

            Dim ds As GaDataSetNoLob

            Try
                ' Every filter is forwarded unchanged, so the meaning of a Nothing argument or a
                ' -1 createdBy is decided by the access layer. In VB, the Nothing default for
                ' fromModifiedDate is DateTime.MinValue.
                ds = _access.GetAllGuidedAssays(projectIdList, name, keywords, metaData, purpose, createdBy, fromModifiedDate, toModifiedDate)

            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlException

                Call DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetAllGuidedAssaysFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllGuidedAssaysFailed, ex)

            End Try

            Return ds

        End Function

        ''' <summary>
        ''' Gets all the guided assays in the system by page.
        ''' </summary>
        ''' <returns>A dataset of guide assay data</returns>
        ''' <remarks></remarks>
        Public Function GetAllGuidedAssaysPaged(ByVal pageSize As Integer, _
                                                ByVal pageNumber As Integer, _
                                                Optional ByVal selectedSortOrder As Enumerations.SortOrder = Enumerations.SortOrder.NameAsc, _
                                                Optional ByVal projectIdList As ArrayList = Nothing, _
                                                Optional ByVal keywords As StringCollection = Nothing, _
                                                Optional ByVal metaData As List(Of KeyValuePair(Of String, String)) = Nothing, _
                                                Optional ByVal name As String = Nothing, _
                                                Optional ByVal purpose As String = Nothing, _
                                                Optional ByVal createdBy As Long = -1, _
                                                Optional ByVal fromModifiedDate As DateTime = Nothing, _
                                                Optional ByVal toModifiedDate As DateTime = #12/31/9999 11:59:59 PM#) As GaDataSetNoLob

            Dim ds As GaDataSetNoLob

            Try
                ' This takes the same filters as GetAllGuidedAssays plus page size, page number
                ' and sort order. Keywords and metaData come before name here, unlike in the
                ' unpaged method.
                ds = _access.GetAllGuidedAssaysPaged(pageSize, _
                                                    pageNumber, _
                                                    selectedSortOrder, _
                                                    projectIdList, _
                                                    keywords, _
                                                    metaData, _
                                                    name, _
                                                    purpose, _
                                                    createdBy, _
                                                    fromModifiedDate, _
                                                    toModifiedDate)

            Catch ex As DatabaseInterfaceException

                Throw

            Catch ex As SqlException

                Call DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.GetAllGuidedAssaysPagedFailed)

            Catch ex As Exception

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetAllGuidedAssaysPagedFailed, ex)

            End Try

            Return ds

        End Function

#End Region

#Region " Update "

        ''' <summary>
        ''' Updates an existing guided assay.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub UpdateGuidedAssay(ByVal data As GaDataSet, Optional ByVal updateModifiedDate As Boolean = True)

            Dim dbInterface As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create

            Try

                ' Only rows in the Modified state get a new MODIFIEDDATE; added and unchanged rows
                ' keep their stored value. The stamp is written into the caller's dataset before
                ' the transaction, so it stays there even if the update then fails.
                If updateModifiedDate Then
                    For Each ga As GaDataSet.GARow In data.GA
                        If ga.RowState = DataRowState.Modified Then
                            ga.MODIFIEDDATE = System.DateTime.Now
                        End If
                    Next
                End If

                dbInterface.BeginTransaction()
                ' The whole dataset is handed to the access layer inside one transaction, so its
                ' row changes are committed together.
                _access.UpdateGuidedAssay(data, dbInterface)
                dbInterface.CommitTransaction()

            Catch ex As DatabaseInterfaceException

                dbInterface.RollbackTransaction()

                Throw

            Catch ex As SqlException

                dbInterface.RollbackTransaction()

                Call DatabaseErrors.CheckDatabaseException(ex, DatabaseInterfaceExceptionType.UpdateGuidedAssayFailed)

            Catch ex As DBConcurrencyException

                ' A concurrency failure gets its own UpdateGuidedAssayFailedConcurrencyViolation
                ' type, so callers can tell a stale-row conflict from other update errors. This
                ' handler must stay above the general Exception handler.
                dbInterface.RollbackTransaction()

                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateGuidedAssayFailedConcurrencyViolation, ex)

            Catch ex As Exception

                dbInterface.RollbackTransaction()

                ' Anything else becomes UpdateGuidedAssayFailed after the rollback.
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateGuidedAssayFailed, ex)

            End Try


        End Sub


#End Region

#End Region

    End Class

End Namespace
