Imports Solrato.X100.DatabaseInterface.DataAccessLayer

Namespace DataAccessLayer
#Region "ProjectItemMetaDataAccess Class"

    ''' <summary>
    ''' Manages metadata and data
    ''' </summary>
    Friend Class ProjectItemMetaDataAccess

#Region "Fields"

        ''' <summary>
        ''' Used by the methods without a dbInterface argument. The others run on the caller's
        ''' interface.
        ''' </summary>
        Private _dbInterface As IDatabaseInterface

        ''' <summary>
        ''' The id CreateProjectItemMetaData drew last, returned by GetLatestProjectItemMetaDataID.
        ''' </summary>
        Private _lastProjectItemMetaDataId As Long

#End Region

#Region "Constructor"

        Public Sub New()
            _dbInterface = DatabaseInterface.Create()
        End Sub

#End Region

#Region "Methods"

#Region "Insert Page"


        ''' <summary>
        ''' Create a new projectitemmetadata for a projectitem
        ''' </summary>
        ''' <param name="key">Key of the projectitemmetadata</param>
        ''' <param name="value">Value of the projectitemmetadata</param>
        ''' <param name="projectItemID">Id of the projectitem</param>
        ''' <param name="dbInterface">Database interface</param>
        Friend Sub CreateProjectItemMetaData(ByVal projectItemID As Long, ByVal key As String, ByVal value As String, ByVal dbInterface As IDatabaseInterface)

            ' The id is drawn from the sequence X100.SPROJECTITEMMETADATAID before the insert and kept
            ' for GetLatestProjectItemMetaDataID, so callers never supply it and get this row's id even
            ' while other sessions insert. KEY is bracketed because it is a reserved word in T-SQL.
            Dim idData As New DataSet
            dbInterface.GetDataNoTransaction(idData, "SPROJECTITEMMETADATAID", "SELECT NEXT VALUE FOR X100.SPROJECTITEMMETADATAID")
            _lastProjectItemMetaDataId = CLng(idData.Tables("SPROJECTITEMMETADATAID").Rows(0).Item(0))
            Dim sqlString As String = "INSERT INTO X100.PROJECTITEMMETADATA (PROJECTITEMMETADATAID,PROJECTITEMID,[KEY],VALUE) VALUES(@ProjectItemMetaDataId,@ProjectItemId,@Key,@Value)"

            Dim paramBuilder As New ParameterBuilder()

            paramBuilder.AddParameter("@ProjectItemMetaDataId", SqlDbType.BigInt, _lastProjectItemMetaDataId)
            paramBuilder.AddParameter(True, "@ProjectItemId", SqlDbType.Int, projectItemID)
            paramBuilder.AddParameter("@Key", SqlDbType.NVarChar, key)

            ' ADO.NET treats a parameter whose Value is Nothing as not supplied, so a missing
            ' value must be sent as DBNull to store NULL.
            If value Is Nothing Then
                paramBuilder.AddParameter("@Value", SqlDbType.NVarChar, DBNull.Value)
            Else
                paramBuilder.AddParameter("@Value", SqlDbType.NVarChar, value)
            End If
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sqlString, paramBuilder.Build, -1)

        End Sub

        ''' <summary>
        ''' Get latest project item metadata id that was used in an
        ''' insert. This method need to run within the same transaction
        ''' that was used when inserting project item metadata.
        ''' </summary>
        ''' <param name="dbInterface">Database Interface</param>
        ''' <returns>The latest project item metadata id</returns>
        Friend Function GetLatestProjectItemMetaDataID(ByVal dbInterface As IDatabaseInterface) As Long
            Dim ds As New DataSet

            ' After an insert on this instance, the id that insert drew.
            If _lastProjectItemMetaDataId <> 0 Then
                Return _lastProjectItemMetaDataId
            End If

            ' The sequence row is matched in sys.sequences by name only.
            Dim sqlString As String = "SELECT Current_Value from sys.sequences Where name= 'SPROJECTITEMMETADATAID'"
            dbInterface.GetDataNoTransaction(ds, "SPROJECTITEMMETADATAID", sqlString)
            ' Rows(0) throws if no sequence row comes back. CInt narrows to Integer first, so a
            ' value above 2,147,483,647 raises OverflowException even though the function returns
            ' Long. The name here differs in case from the one used above; DataTableCollection
            ' still finds it because it falls back to a case-insensitive match when only one table
            ' fits.
            Return CInt(ds.Tables("sPROJECTITEMMETADATAID").Rows(0)(0))
        End Function


#End Region

#Region "Remove Page"

        ''' <summary>
        ''' Delete all projectitemmetadata for a projectitem
        ''' </summary>
        ''' <param name="projectItemId">Id of the projectitem</param>
        Friend Sub DeleteAllProjectItemMetaDataForAProjectItem(ByVal projectItemId As Long)

            ' Removes every key/value pair of the item. An item with none deletes nothing and
            ' raises no error.
            Dim sqlString As String = "DELETE FROM X100.PROJECTITEMMETADATA WHERE PROJECTITEMID=@projectItemId"

            Dim paramBuilder As New ParameterBuilder
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

            _dbInterface.ExecuteNonQueryWithParameters(sqlString, paramBuilder.Build)

        End Sub

        ''' <summary>
        ''' Delete all projectitemmetadata for a projectitem with no
        ''' transaction.
        ''' </summary>
        ''' <param name="projectItemId">Id of the projectitem</param>
        ''' <param name="dbInterface">Database interface.</param>
        Friend Sub DeleteAllProjectItemMetaDataForAProjectItemNoTransaction(ByVal projectItemId As Long, _
                                                                     ByVal dbInterface As IDatabaseInterface)

            ' This is the same statement as DeleteAllProjectItemMetaDataForAProjectItem, run on
            ' the caller's interface.
            Dim sqlString As String = "DELETE FROM X100.PROJECTITEMMETADATA WHERE PROJECTITEMID=@projectItemId"

            Dim paramBuilder As New ParameterBuilder
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sqlString, paramBuilder.Build, -1)

        End Sub

#End Region

#Region "Get Page"


        ''' <summary>
        ''' Returns each non-null VALUE stored under the key once; GROUP BY VALUE acts as DISTINCT
        ''' here.
        ''' </summary>
        Friend Function GetDistinctValues(ByVal key As String) As ArrayList

            Dim sqlString As String = "SELECT VALUE FROM X100.PROJECTITEMMETADATA WHERE [KEY]=@key And VALUE is not null GROUP BY VALUE"

            Dim paramBuilder As New ParameterBuilder
            paramBuilder.AddParameter(False, "@key", SqlDbType.NVarChar, key)

            Return _dbInterface.GetDataDistinctArrayListWithParameters(sqlString, paramBuilder.Build)

        End Function

        ''' <summary>
        ''' Returns all key/value rows of one item in the PROJECTITEMMETADATA table. An item with no
        ''' metadata gives an empty table.
        ''' </summary>
        Friend Function GetMetaDataForProjectItem(ByVal projectItemId As Long) As ProjectItemMetaDataDataSet

            Dim sqlString As String
            Dim pimds As New ProjectItemMetaDataDataSet

            sqlString = "SELECT PROJECTITEMMETADATAID,PROJECTITEMID,[KEY],VALUE FROM X100.PROJECTITEMMETADATA WHERE PROJECTITEMID=@projectItemId"

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

            'Call the method that will perform the query against the database.
            _dbInterface.GetDataWithParameters(pimds, pimds.PROJECTITEMMETADATA.TableName, sqlString, paramBuilder.Build)

            Return pimds

        End Function

#End Region

#End Region

    End Class

#End Region

End Namespace
