Imports System.Text
Imports System.Data.SqlClient
Imports Solrato.X100.DatabaseInterface.DataAccessLayer

Namespace DataAccessLayer

#Region "ProjectItemMapAccess"

    ''' <summary>
    ''' Manages the mapping of project items to guided assays
    ''' </summary>
    Friend Class ProjectItemMapAccess

#Region "Fields"

        ''' <summary>
        ''' Used by the overloads without a dbInterface argument. The others run on the caller's
        ''' interface and ignore this field.
        ''' </summary>
        Private _dbInterface As IDatabaseInterface

#End Region

#Region "Constructor"

        Public Sub New()
            _dbInterface = DatabaseInterface.Create()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Sets the flag on an existing link only. If no row has this item and GAID, nothing
        ''' changes and nothing is inserted. Leaving generatedResult out writes False.
        ''' </summary>
        Friend Sub UpdateGeneratedCurrentResultColumn(ByVal gaID As Long,
                                     projectItemId As Long,
                                     ByVal dbInterface As IDatabaseInterface,
                                     Optional ByVal generatedResult As Boolean = False)
            'Creating Query for updating the generated current result of a projectItem in a Guided Assay
            Dim querystring As New StringBuilder


            querystring.Append("UPDATE X100.PROJECTITEMMAP ")
            ' The flag is stored as the number BoolToLong returns. AddProjectItemToGuidedAssay
            ' writes the same form, and the two-argument GetAllProjectItemsGuidedAssayBelongsTo
            ' filters on it.
            querystring.Append("SET GENERATEDCURRENTRESULT = @generatedResult")
            querystring.Append(" WHERE PROJECTITEMID=@projectItemId AND GAID=@gaId")

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(False, "@generatedResult", SqlDbType.BigInt, DatabaseInterfaceUtil.BoolToLong(generatedResult))
            ' Ids in this class go in as SqlDbType.Int although they are Long. A value above
            ' 2,147,483,647 cannot be converted when the command runs.
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)
            paramBuilder.AddParameter(False, "@gaId", SqlDbType.Int, gaID)

            dbInterface.ExecuteNonQueryWithParametersNoTransaction(querystring.ToString, paramBuilder.Build, -1)
        End Sub

#Region "Insert Page"

        ''' <summary>
        ''' Add a projectitem to guided assay
        ''' </summary>
        ''' <param name="projectItemId">Id of the projectitem</param>
        ''' <param name="gaId">Id of the guided assay</param>
        ''' <param name="generatedResult">Was result generated with results</param>
        ''' <param name="dbInterface">Database interface</param>
        Friend Sub AddProjectItemToGuidedAssay(ByVal projectItemId As Long, _
                                               ByVal gaId As Long, _
                                               ByVal dbInterface As IDatabaseInterface, _
                                               Optional ByVal generatedResult As Boolean = False)

            'Creating Query for adding projectItem to Guided Assay

            Dim querystring As New StringBuilder

            ' There is one row per item and guided assay pair. It carries the flag that marks
            ' whether this item produced the current result.
            querystring.Append("INSERT INTO X100.PROJECTITEMMAP ")
            querystring.Append("(GAID,PROJECTITEMID,GENERATEDCURRENTRESULT) ")
            querystring.Append("VALUES(@gaId,@projectItemId,@generatedResult)")

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(False, "@gaId", SqlDbType.Int, gaId)
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)
            paramBuilder.AddParameter(False, "@generatedResult", SqlDbType.BigInt, _
                                      DatabaseInterfaceUtil.BoolToLong(generatedResult))

            ' This runs on the caller's interface, not _dbInterface.
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(querystring.ToString, _
                                                                   paramBuilder.Build, -1)

        End Sub

#End Region

#Region "Remove Page"

        ''' <summary>
        ''' Remove a projectitem from guided assay
        ''' </summary>
        ''' <param name="projectItemId">Id of the Projectitem</param>
        ''' <param name="gaId">Id of the Guided Assay</param>
        Friend Sub RemoveProjectItemFromGuidedAssay(ByVal projectItemId As Long, ByVal gaId As Long)

            Dim querystring As New StringBuilder

            ' Only the link is removed; the item and guided assay rows stay. A pair that is not
            ' linked deletes nothing and raises no error.
            querystring.Append("DELETE FROM X100.PROJECTITEMMAP ")
            querystring.Append("WHERE PROJECTITEMID=@projectItemId AND GAID=@gaId")

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)
            paramBuilder.AddParameter(False, "@gaId", SqlDbType.Int, gaId)

            _dbInterface.ExecuteNonQueryWithParameters(querystring.ToString, _
                                                 paramBuilder.Build)
        End Sub

        ''' <summary>
        ''' Remove a projectitem from all it's guidedassays
        ''' </summary>
        ''' <param name="projectItemId">Id of the Projectitem</param>
        Friend Sub RemoveProjectItemFromAllGuidedAssays(ByVal projectItemId As Long)

            Dim querystring As New StringBuilder

            querystring.Append("DELETE FROM X100.PROJECTITEMMAP ")
            querystring.Append("WHERE PROJECTITEMID=@projectItemId")

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

            _dbInterface.ExecuteNonQueryWithParameters(querystring.ToString, _
                                                paramBuilder.Build)

        End Sub

        ''' <summary>
        ''' Remove a projectitem from all it's guidedassay with no transaction
        ''' </summary>
        ''' <param name="projectItemId">Id of the Projectitem</param>
        ''' <param name="dbInterface">Database interface</param>
        Friend Sub RemoveProjectItemFromAllGuidedAssaysNoTransaction(ByVal projectItemId As Long, _
                                                             ByVal dbInterface As IDatabaseInterface)

            Dim querystring As New StringBuilder

            querystring.Append("DELETE FROM X100.PROJECTITEMMAP ")
            ' This is the same statement as RemoveProjectItemFromAllGuidedAssays; only the
            ' interface and the execute call differ, so keep the two in step.
            querystring.Append("WHERE PROJECTITEMID=@projectItemId")

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

            dbInterface.ExecuteNonQueryWithParametersNoTransaction(querystring.ToString, _
                                                 paramBuilder.Build, -1)

        End Sub

        ''' <summary>
        ''' Remove a guidedassay from all it's projectitems
        ''' </summary>
        ''' <param name="gaId">Id of the guidedassay</param>
        Friend Sub RemoveGuidedAssayFromAllProjectItems(ByVal gaId As Long)

            Dim querystring As New StringBuilder

            querystring.Append("DELETE FROM X100.PROJECTITEMMAP ")
            ' Clears every link of the guided assay in one statement; the project items themselves
            ' stay.
            querystring.Append("WHERE GAID=@gaId")

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(False, "@gaId", SqlDbType.Int, gaId)

            _dbInterface.ExecuteNonQueryWithParameters(querystring.ToString, _
                                                 paramBuilder.Build)

        End Sub

        ''' <summary>
        ''' Remove a guidedassay from all it's projectitems with no transaction.
        ''' </summary>
        ''' <param name="gaId">Id of the guidedassay</param>
        ''' <param name="dbInterface">Database interface.</param>
        Friend Sub RemoveGuidedAssayFromAllProjectItemsNoTransaction(ByVal gaId As Long, _
                                                              ByVal dbInterface As IDatabaseInterface)

            Dim querystring As New StringBuilder

            querystring.Append("DELETE FROM X100.PROJECTITEMMAP ")
            ' This is the same statement as RemoveGuidedAssayFromAllProjectItems, run on the
            ' caller's interface.
            querystring.Append("WHERE GAID=@gaId")

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(False, "@gaId", SqlDbType.Int, gaId)

            dbInterface.ExecuteNonQueryWithParametersNoTransaction(querystring.ToString, _
                                                 paramBuilder.Build, -1)

        End Sub

#End Region

#Region "Get Page"

        ''' <summary>
        ''' Get all guidedassays a projectitem belong to
        ''' </summary>
        ''' <param name="projectItemId">Id of the projectitem</param>
        ''' <returns>The guidedassay of guidedassaysdataset type</returns>
        Friend Function GetAllGuidedAssaysProjectItemsBelongsTo(ByVal projectItemId As Long) As GaDataSet

            Dim gas As New GaDataSet
            Dim querystring As New StringBuilder

            ' Rows go into the GA table of GaDataSet and include PROPERTIES and RESULTS. An item
            ' linked to no guided assay gives an empty table.
            querystring.Append("SELECT u.GAID,u.PROJECTID,u.NAME,u.DESCRIPTION,u.PURPOSE,u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE,u.PROPERTIES,u.RESULTS ")
            querystring.Append("FROM X100.GA u ")
            querystring.Append("JOIN X100.PROJECTITEMMAP g ON g.GAID=u.GAID ")
            querystring.Append("WHERE g.PROJECTITEMID=@projectItemId")

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

            _dbInterface.GetDataWithParameters(gas, _
                                               gas.GA.TableName, _
                                               querystring.ToString, paramBuilder.Build)

            Return gas

        End Function

        ''' <summary>
        ''' Get all projectitems that belongs to a guidedassay
        ''' </summary>
        ''' <param name="gaId">Id of guidedassay</param>
        ''' <returns>projectitemdataset</returns>
        Friend Function GetAllProjectItemsGuidedAssayBelongsTo(ByVal gaId As Long) As ProjectItemDataSetNoLob

            Dim pis As New ProjectItemDataSetNoLob
            Dim querystring As New StringBuilder

            querystring.Append("SELECT u.PROJECTITEMID,u.PROJECTID,u.NAME,u.TYPE,u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE,u.RESULTS,b.FULLNAME as USERFULLNAME ")
            querystring.Append("FROM X100.PROJECTITEM u ")
            querystring.Append("JOIN X100.SOLRATOUSER b ON u.CREATEDBY=b.USERID ")
            ' The inner join on X100.SOLRATOUSER drops items whose creator has no user row.
            querystring.Append("JOIN X100.PROJECTITEMMAP g ON g.PROJECTITEMID=u.PROJECTITEMID ")
            querystring.Append("WHERE g.GAID=@gaId")

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()

            ' A gaId of 0 is sent as NULL, not as 0. Under SQL Server's default ANSI_NULLS
            ' setting, GAID=NULL matches no row, so 0 returns an empty table.
            If gaId = 0 Then
                paramBuilder.AddParameter(True, "@gaId", SqlDbType.Int, DBNull.Value)
            Else
                paramBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If

            'Call the method that will perform the query against the database.
            _dbInterface.GetDataWithParameters(pis, pis.PROJECTITEM.TableName, querystring.ToString, paramBuilder.Build)

            Return pis

        End Function

        ''' <summary>
        ''' Get all projectitems that belongs to a guidedassay
        ''' </summary>
        ''' <param name="gaId">Id of guidedassay</param>
        ''' <param name="onlyForCurrentResult">If True only GA Item with current result will be 
        ''' returned otherwise all GA items are returned</param>
        ''' <returns>projectitemdataset</returns>
        Friend Function GetAllProjectItemsGuidedAssayBelongsTo(ByVal gaId As Long,
                                                               ByVal onlyForCurrentResult As Boolean) As ProjectItemDataSetNoLob

            Dim pis As New ProjectItemDataSetNoLob
            Dim querystring As New StringBuilder

            querystring.Append("SELECT u.PROJECTITEMID,u.PROJECTID,u.NAME,u.TYPE,u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE,u.RESULTS,b.FULLNAME as USERFULLNAME ")
            querystring.Append("FROM X100.PROJECTITEM u ")
            querystring.Append("JOIN X100.SOLRATOUSER b ON u.CREATEDBY=b.USERID ")
            querystring.Append("JOIN X100.PROJECTITEMMAP g ON g.PROJECTITEMID=u.PROJECTITEMID ")
            querystring.Append("WHERE g.GAID=@gaId")
            ' The flag is part of the filter only when onlyForCurrentResult is True, so only links
            ' whose stored value equals BoolToLong(onlyForCurrentResult) come back. False returns
            ' every link.
            If onlyForCurrentResult Then
                querystring.Append(" AND g.GENERATEDCURRENTRESULT=@currentResult")
            End If

            'Build parameters for query
            Dim paramBuilder As New ParameterBuilder()
            paramBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            ' @currentResult goes in as Int while the writes above send BigInt. SQL Server
            ' compares both as the same number.
            paramBuilder.AddParameter(True, "@currentResult", SqlDbType.Int, DatabaseInterfaceUtil.BoolToLong(onlyForCurrentResult))

            'Call the method that will perform the query against the database.
            _dbInterface.GetDataWithParameters(pis, pis.PROJECTITEM.TableName, querystring.ToString, paramBuilder.Build)

            Return pis

        End Function

#End Region

#End Region

    End Class

#End Region

End Namespace
