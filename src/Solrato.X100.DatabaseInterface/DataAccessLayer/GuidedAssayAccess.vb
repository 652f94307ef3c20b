' Reads and writes guided assay rows in X100.GA together with their metadata, keyword, project
' item and map rows, using parameterized SQL through IDatabaseInterface. Create, delete and update
' run on an interface the caller passes in, while the lookups and searches use the instance made
' by DatabaseInterface.Create in the constructor. The two search methods build one WHERE clause
' from optional filters, each ending in " AND " so the trailing one can be stripped at the end;
' the paged variant wraps those filters in a row_number subquery. GetUniqueGuidedAssayName calls
' the unpaged search repeatedly until a candidate name finds no rows.
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Specialized
Imports System.Collections.Generic

Namespace DataAccessLayer
    Friend Class GuidedAssayAccess


#Region " Private Members "
        ''' <summary>
        ''' Interface used by every read method; the write methods ignore it and use their
        ''' dbInterface argument instead.
        ''' </summary>
        Private _dbInterface As IDatabaseInterface
#End Region
        Public Sub New()
            Me._dbInterface = DatabaseInterface.Create()
        End Sub

#Region " Database access methods "

        ''' <summary>
        ''' Returns the new GAID. ModifiedBy and ModifiedDate start equal to the creator and
        ''' creation date, and empty Properties or Results XML is stored as a database null.
        ''' </summary>
        Friend Function CreateGuidedAssay(ByVal projectId As Long, _
                               ByVal Name As String, _
                               ByVal description As String, _
                               ByVal purpose As String, _
                               ByVal createdBy As Long, _
                               ByVal createdDate As Date, _
                               ByVal properties As String, _
                               ByVal results As String, _
                               ByVal dbInterface As IDatabaseInterface) As Long
            Dim result As Long

            ' GAID is drawn from the SGAID sequence before the insert, so the value returned
            ' is the one this call stored.
            Dim ds As New System.Data.DataSet
            ' The sequence value is read into a table named "SGAID" in a throwaway DataSet, and
            ' its first cell becomes the id.
            dbInterface.GetDataNoTransaction(ds, "SGAID", "SELECT NEXT VALUE FOR X100.SGAID")
            result = CType(ds.Tables("SGAID").Rows.Item(0).Item(0), Int64)

            Dim sqlBuilder As New StringBuilder
            sqlBuilder.Append("INSERT INTO X100.GA ")
            sqlBuilder.Append("(GAID,PROJECTID,NAME,DESCRIPTION,PURPOSE,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE,PROPERTIES,RESULTS)")

            ' GAID is the value drawn from the SGAID sequence above, passed in as a parameter.
            sqlBuilder.Append(" VALUES(@GAID,@ProjectID,@Name,@Description,@Purpose,@CreatedBy,@CreatedDate,@ModifiedBy,@ModifiedDate,@Properties,@Results)")
            Dim pBuilder As New ParameterBuilder

            pBuilder.AddParameter("@GAID", SqlDbType.Int, result)

            pBuilder.AddParameter(True, "@ProjectID", SqlDbType.Int, projectId)
            pBuilder.AddParameter("@Name", SqlDbType.NVarChar, Name)
            pBuilder.AddParameter("@Description", SqlDbType.NVarChar, description)
            pBuilder.AddParameter("@Purpose", SqlDbType.NVarChar, purpose)
            pBuilder.AddParameter("@CreatedBy", SqlDbType.Int, createdBy)
            pBuilder.AddParameter("@CreatedDate", SqlDbType.DateTime2, createdDate)
            ' A new row counts as modified by its creator at creation time, so both modified
            ' columns reuse createdBy and createdDate.
            pBuilder.AddParameter("@ModifiedBy", SqlDbType.Int, createdBy)
            pBuilder.AddParameter("@ModifiedDate", SqlDbType.DateTime2, createdDate)

            ' In VB a String compared with Nothing is also equal when empty, so both tests accept
            ' the same inputs; either way the column gets DBNull rather than an empty XML value.
            If properties = Nothing OrElse properties = String.Empty Then
                pBuilder.AddParameter("@Properties", SqlDbType.Xml, Convert.DBNull)
            Else
                pBuilder.AddParameter("@Properties", SqlDbType.Xml, properties)
            End If

            If results = Nothing OrElse results = String.Empty Then
                pBuilder.AddParameter(True, "@Results", SqlDbType.Xml, Convert.DBNull)
            Else
                pBuilder.AddParameter(True, "@Results", SqlDbType.Xml, results)
            End If

            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sqlBuilder.ToString(), pBuilder.Build(), -1)
            Return result

        End Function

        ''' <summary>
        ''' Deletes the GA row only; related metadata, keyword and map rows are not touched here.
        ''' </summary>
        Friend Sub DeleteGuidedAssay(ByVal gaId As Long, ByVal dbInterface As IDatabaseInterface)
            Dim sqlQuery As String = "DELETE FROM X100.GA WHERE GAID=@gaId"

            Dim pBuilder As New ParameterBuilder
            ' For a Long, "= Nothing" means zero, so an id of 0 is sent as a database null instead
            ' of the number 0.
            If gaId = Nothing Then
                pBuilder.AddParameter(True, "@gaId", SqlDbType.Int, Convert.DBNull)
            Else
                pBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sqlQuery, pBuilder.Build(), -1)
        End Sub

        ''' <summary>
        ''' Fills only the GA table of a typed GaDataSet, including the PROPERTIES and RESULTS
        ''' columns; an unknown id leaves that table empty.
        ''' </summary>
        Friend Function GetGuidedAssay(ByVal gaId As Long) As GaDataSet
            Dim data As New GaDataSet()
            Dim sqlBuilder As New StringBuilder()

            sqlBuilder.Append("SELECT GAID,PROJECTID,NAME,DESCRIPTION,PURPOSE,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE,PROPERTIES,RESULTS ")

            sqlBuilder.Append("FROM X100.GA WHERE ")
            sqlBuilder.Append("GAID = @gaId")

            Dim pBuilder As New ParameterBuilder

            If gaId = Nothing Then
                pBuilder.AddParameter(True, "@gaId", SqlDbType.Int, Convert.DBNull)
            Else
                pBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If

            ' The table name comes from the typed dataset, so rows land in its GA table with the
            ' expected schema.
            _dbInterface.GetDataWithParameters(data, data.GA.TableName, sqlBuilder.ToString(), pBuilder.Build())
            Return data

        End Function

        ''' <summary>
        ''' Runs five separate queries for one assay into the same GaWithProjectItems dataset: the
        ''' GA row, its metadata, the project items linked through PROJECTITEMMAP, those items'
        ''' metadata, and the map rows themselves.
        ''' </summary>
        Friend Function GetGuidedAssayWithProjectItems(ByVal gaId As Long) As GaWithProjectItems
            Dim result As New GaWithProjectItems()
            Dim sqlGABuilder As New StringBuilder()
            Dim sqlPROJECTITEMBuilder As New StringBuilder()
            Dim sqlPROJECTITEMMAPBuilder As New StringBuilder()
            Dim sqlGUIDEDASSAYMETADATABuilder As New StringBuilder()
            Dim sqPROJECTITEMMETADATABuilder As New StringBuilder()


            sqlGABuilder.Append("SELECT GAID,PROJECTID,NAME,DESCRIPTION,PURPOSE,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE,PROPERTIES,RESULTS ")

            sqlGABuilder.Append("FROM X100.GA WHERE ")
            sqlGABuilder.Append("GAID = @gaId")

            ' Each query gets a freshly built parameter list, so no SqlParameter object is shared
            ' between two queries.
            _dbInterface.GetDataWithParameters(result, result.GA.TableName, sqlGABuilder.ToString(), CreateParameterList(CreateGaSqlParameter(gaId)))
            sqlGUIDEDASSAYMETADATABuilder.Append("SELECT GUIDEDASSAYMETADATAID,GAID,[KEY],VALUE ")
            sqlGUIDEDASSAYMETADATABuilder.Append("FROM X100.GUIDEDASSAYMETADATA WHERE ")
            sqlGUIDEDASSAYMETADATABuilder.Append("GAID = @gaId")

            _dbInterface.GetDataWithParameters(result, result.GUIDEDASSAYMETADATA.TableName, sqlGUIDEDASSAYMETADATABuilder.ToString(), CreateParameterList(CreateGaSqlParameter(gaId)))

            ' Project items are reached only through PROJECTITEMMAP rows whose GAID matches; items
            ' of the same project that are not mapped to this assay are not loaded.
            sqlPROJECTITEMBuilder.Append("SELECT PI.PROJECTITEMID,PI.PROJECTID,PI.NAME,PI.DATABLOB,PI.TYPE,PI.CREATEDBY,PI.CREATEDDATE,PI.MODIFIEDBY,PI.MODIFIEDDATE,PI.RESULTS ")
            sqlPROJECTITEMBuilder.Append("FROM X100.PROJECTITEM PI, X100.PROJECTITEMMAP PIM WHERE ")
            sqlPROJECTITEMBuilder.Append("PIM.GAID = @gaId AND ")
            sqlPROJECTITEMBuilder.Append("PIM.PROJECTITEMID = PI.PROJECTITEMID")

            _dbInterface.GetDataWithParameters(result, result.PROJECTITEM.TableName, sqlPROJECTITEMBuilder.ToString(), CreateParameterList(CreateGaSqlParameter(gaId)))

            ' Three-way join: map row to project item to item metadata, so only metadata of mapped
            ' items is returned.
            sqPROJECTITEMMETADATABuilder.Append("SELECT PIMETA.PROJECTITEMMETADATAID,PIMETA.PROJECTITEMID,PIMETA.[KEY],PIMETA.VALUE ")
            sqPROJECTITEMMETADATABuilder.Append("FROM X100.PROJECTITEMMETADATA PIMETA, X100.PROJECTITEM PI, X100.PROJECTITEMMAP PIM WHERE ")
            sqPROJECTITEMMETADATABuilder.Append("PIM.GAID = @gaId AND ")
            sqPROJECTITEMMETADATABuilder.Append("PIM.PROJECTITEMID = PI.PROJECTITEMID AND ")
            sqPROJECTITEMMETADATABuilder.Append("PI.PROJECTITEMID = PIMETA.PROJECTITEMID ")

            _dbInterface.GetDataWithParameters(result, result.PROJECTITEMMETADATA.TableName, sqPROJECTITEMMETADATABuilder.ToString(), CreateParameterList(CreateGaSqlParameter(gaId)))

            ' The map rows carry GENERATEDCURRENTRESULT, which the item queries above do not
            ' return.
            sqlPROJECTITEMMAPBuilder.Append("SELECT GAID, PROJECTITEMID, GENERATEDCURRENTRESULT ")
            sqlPROJECTITEMMAPBuilder.Append(" FROM X100.PROJECTITEMMAP WHERE ")
            sqlPROJECTITEMMAPBuilder.Append("GAID = @gaId")

            _dbInterface.GetDataWithParameters(result, result.PROJECTITEMMAP.TableName, sqlPROJECTITEMMAPBuilder.ToString(), CreateParameterList(CreateGaSqlParameter(gaId)))
            Return result

        End Function

        ''' <summary>
        ''' Wraps a single parameter in an ArrayList, the list form GetDataWithParameters is given
        ''' throughout this class.
        ''' </summary>
        Private Function CreateParameterList(ByVal gaIdParameter As SqlParameter) As ArrayList
            Dim parameterList As New ArrayList
            parameterList.Add(gaIdParameter)
            Return parameterList
        End Function

        Private Function CreateGaSqlParameter(ByVal gaId As Long) As SqlParameter
            Dim parameter As New SqlParameter

            With parameter
                .IsNullable = True
                .ParameterName = "@gaId"
                .SqlDbType = SqlDbType.Float
                ' As elsewhere, a zero id becomes DBNull.
                If (gaId = Nothing) Then
                    .Value = Convert.DBNull
                Else
                    .Value = gaId
                End If
            End With

            Return parameter
        End Function

        ''' <summary>
        ''' The SELECT covers every GA column and row and is handed to SaveDataNoTransaction with
        ''' the GA table of data; which rows are written depends on the changes held in that table.
        ''' </summary>
        Friend Sub UpdateGuidedAssay(ByVal data As GaDataSet, ByVal dbInterface As IDatabaseInterface)
            Dim sqlQuery As String = "SELECT * FROM X100.GA"
            dbInterface.SaveDataNoTransaction(data, data.GA.TableName, sqlQuery)
        End Sub

        ''' <summary>
        ''' Searches assays without the RESULTS column, joining the creator's FULLNAME as
        ''' USERFULLNAME. Each optional argument left at its default adds no condition; given
        ''' filters are all ANDed together, and results are ordered by lower-cased name.
        ''' </summary>
        Friend Function GetAllGuidedAssays(Optional ByVal projectIdList As ArrayList = Nothing, Optional ByVal name As String = Nothing, Optional ByVal keywords As StringCollection = Nothing, Optional ByVal metaData As List(Of KeyValuePair(Of String, String)) = Nothing, Optional ByVal purpose As String = Nothing, Optional ByVal createdBy As Long = -1, Optional ByVal fromModifiedDate As Date = Nothing, Optional ByVal toModifiedDate As Date = #12/31/9999 11:59:59 PM#) As GaDataSetNoLob

            Dim result As New GaDataSetNoLob()
            Dim sqlBuilder As New StringBuilder()
            Dim whereClauseBuilder As New StringBuilder()
            sqlBuilder.Append("SELECT u.GAID,u.PROJECTID,u.NAME,u.DESCRIPTION,u.PURPOSE,")
            sqlBuilder.Append("u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE,u.PROPERTIES,b.FULLNAME as USERFULLNAME FROM X100.GA u,X100.SOLRATOUSER b ")

            ' The inner join to SOLRATOUSER drops assays whose creator has no user row. This
            ' condition also means the WHERE clause is never empty.
            whereClauseBuilder.Append("u.CREATEDBY=b.USERID AND ")

            Dim pBuilder As New ParameterBuilder
            ' Each key/value pair opens one nested IN subquery, so an assay must have every pair.
            ' With two pairs the text becomes "u.GAID in (SELECT GAID ... @MetaKey1 And ...
            ' @MetaValue1 AND m.GAID in (SELECT GAID ... @MetaKey2 And ... @MetaValue2" before the
            ' closing parentheses are added.
            If Not metaData Is Nothing AndAlso metaData.Count > 0 Then

                Dim firstPass As Boolean = True
                Dim metaDataCounter As Integer = 1
                For Each data As KeyValuePair(Of String, String) In metaData
                    If firstPass Then
                        whereClauseBuilder.Append("u.GAID in (")
                    Else
                        whereClauseBuilder.Append("m.GAID in (")
                    End If

                    firstPass = False
                    pBuilder.AddParameter("@MetaKey" & metaDataCounter, SqlDbType.NVarChar, data.Key)
                    pBuilder.AddParameter("@MetaValue" & metaDataCounter, SqlDbType.NVarChar, data.Value)
                    whereClauseBuilder.Append("SELECT GAID FROM X100.GUIDEDASSAYMETADATA m WHERE m.[KEY] = @MetaKey" & metaDataCounter & " And m.VALUE = @MetaValue" & metaDataCounter & " AND ")
                    metaDataCounter += 1
                Next
                ' The trailing AND is dropped before closing, or the innermost subquery would end
                ' in a dangling AND.
                DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(whereClauseBuilder, "AND")

                ' One closing parenthesis per pair balances the nested IN clauses opened in the
                ' loop.
                For i As Integer = 1 To metaData.Count
                    whereClauseBuilder.Append(")")
                Next
                whereClauseBuilder.Append(" AND ")

            End If
            ' Each keyword becomes a derived table testN listing assays tagged with it as keyN;
            ' the tables are cross-joined and kept only where key1 equals every other keyN, so an
            ' assay must carry all keywords. For two keywords the filter reads "u.GAID in (SELECT
            ' key1 FROM (...) as test1, (...) as test2 WHERE key1=key2 ) AND ".
            If Not keywords Is Nothing AndAlso keywords.Count > 0 Then
                Dim loopCounter As Integer = 0
                Dim whereClause As New StringBuilder
                whereClause.Append("WHERE ")
                whereClauseBuilder.Append("u.GAID in (SELECT key1 FROM ")
                For Each data As String In keywords
                    loopCounter = 1 + loopCounter
                    pBuilder.AddParameter("@KeyWordValue" & loopCounter, SqlDbType.NVarChar, data)
                    whereClauseBuilder.Append("(SELECT m.GAID as key" & loopCounter & " ")

                    whereClauseBuilder.Append("FROM X100.KEYWORDS k, X100.GUIDEDASSAYKEYWORDS m ")
                    whereClauseBuilder.Append("WHERE k.NAME = @KeyWordValue" & loopCounter & " ")
                    whereClauseBuilder.Append("AND k.KEYWORDID = m.KEYWORDID) as test" & loopCounter & ", ")
                    ' Only keywords after the first add an equality, since key1 is the column
                    ' every other key is compared to.
                    If loopCounter > 1 Then
                        whereClause.Append(" key1=key" & loopCounter & " AND ")
                    End If
                Next
                DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(whereClauseBuilder, ",")
                ' With one keyword the separate WHERE builder holds only "WHERE ", so it is left
                ' out and the subquery is closed directly.
                If keywords.Count > 1 Then
                    DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(whereClause, "AND")
                    whereClauseBuilder.Append(whereClause.ToString() & " ) AND ")
                Else
                    whereClauseBuilder.Append(" ) AND ")
                End If
            End If
            ' Each id gets its own numbered parameter; for three ids the text is "u.PROJECTID
            ' IN(@projectId1,@projectId2,@projectId3) AND ". Every list element must convert to
            ' Long in the For Each.
            If Not projectIdList Is Nothing AndAlso projectIdList.Count > 0 Then
                Dim loopCounter As Integer = 1
                Dim projectIdLocal As New List(Of String)()
                For Each projectId As Long In projectIdList
                    pBuilder.AddParameter("@projectId" & loopCounter, SqlDbType.Int, projectId)
                    projectIdLocal.Add("@projectId" & loopCounter)
                    loopCounter = 1 + loopCounter
                Next
                whereClauseBuilder.Append(("u.PROJECTID IN(" & String.Join(",", projectIdLocal.ToArray()) & ") AND "))
            End If


            ' Because "= Nothing" on a String is also true for an empty string, this applies only
            ' to a non-empty name. The value is escaped and wrapped in % so it matches anywhere in
            ' the name, case-insensitively.
            If Not name = Nothing Or Not name = String.Empty Then
                whereClauseBuilder.Append("LOWER(u.NAME) LIKE LOWER(@Name)")
                whereClauseBuilder.Append(" AND ")
                pBuilder.AddParameter("@Name", SqlDbType.NVarChar, "%" & ProjectItemAccess.EscapeLikeValue(name) & "%")
            End If

            ' Purpose is compared case-insensitively but passed as given, without added %
            ' wildcards.
            If Not purpose = Nothing Or Not purpose = String.Empty Then
                whereClauseBuilder.Append("LOWER(u.PURPOSE) LIKE LOWER(@Purpose)")
                whereClauseBuilder.Append(" AND ")
                pBuilder.AddParameter("@Purpose", SqlDbType.NVarChar, purpose)
            End If

            ' -1 is the default that means no creator filter.
            If createdBy <> -1 Then
                pBuilder.AddParameter("@createdBy", SqlDbType.Int, createdBy)
                whereClauseBuilder.Append("u.CREATEDBY = @createdBy AND ")
            End If

            ' Dates are compared by their text. The default Nothing is Date.MinValue, so an
            ' omitted start date adds no condition.
            If fromModifiedDate.ToString() <> Date.MinValue.ToString() Then
                pBuilder.AddParameter("@fromModifiedDate", SqlDbType.DateTime2, fromModifiedDate)
                whereClauseBuilder.Append("u.MODIFIEDDATE >= @fromModifiedDate AND ")
            End If

            ' The default #12/31/9999 11:59:59 PM# differs from DateTime.MaxValue only by
            ' fractions of a second, which ToString does not print, so the default gives equal
            ' strings and adds no condition.
            If toModifiedDate.ToString() <> DateTime.MaxValue.ToString() Then
                pBuilder.AddParameter("@toModifiedDate", SqlDbType.DateTime2, toModifiedDate)
                whereClauseBuilder.Append("u.MODIFIEDDATE <= @toModifiedDate AND ")
            End If
            DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(whereClauseBuilder, "AND")
            ' The join condition added at the start keeps this text non-empty, so the WHERE is
            ' always written.
            If Not whereClauseBuilder.ToString() = Nothing And Not whereClauseBuilder.ToString() = String.Empty Then
                sqlBuilder.Append(" WHERE ")
                sqlBuilder.Append(whereClauseBuilder.ToString())
            End If

            ' Sorting lower-cased names makes the order case-insensitive.
            sqlBuilder.Append(" ORDER BY lower(u.NAME)")
            _dbInterface.GetDataWithParameters(result, result.GA.TableName, sqlBuilder.ToString(), pBuilder.Build())

            Return result

        End Function

        ''' <summary>
        ''' Same filters as GetAllGuidedAssays, applied inside a subquery that numbers rows by the
        ''' chosen sort order; the outer query keeps one page of those numbers. Note the parameter
        ''' order differs from GetAllGuidedAssays.
        ''' </summary>
        Friend Function GetAllGuidedAssaysPaged(ByVal pageSize As Integer, ByVal pageNumber As Integer, Optional ByVal selectedSortOrder As Enumerations.SortOrder = Enumerations.SortOrder.NameAsc, Optional ByVal projectIdList As ArrayList = Nothing, Optional ByVal keywords As StringCollection = Nothing, Optional ByVal metaData As List(Of KeyValuePair(Of String, String)) = Nothing, Optional ByVal name As String = Nothing, Optional ByVal purpose As String = Nothing, Optional ByVal createdBy As Long = -1, Optional ByVal fromModifiedDate As Date = Nothing, Optional ByVal toModifiedDate As Date = #12/31/9999 11:59:59 PM#) As GaDataSetNoLob

            Dim result As New GaDataSetNoLob()
            Dim sqlBuilder As New StringBuilder()
            Dim whereClauseBuilder As New StringBuilder()
            ' The outer SELECT lists the columns without the u alias, because they are read from
            ' the derived table innerQuery; RESULTS is selected inside but not returned.
            sqlBuilder.Append("SELECT GAID,PROJECTID,NAME,DESCRIPTION,PURPOSE,")
            sqlBuilder.Append("CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE,PROPERTIES,USERFULLNAME ")
            sqlBuilder.Append("FROM (SELECT u.GAID,u.PROJECTID,u.NAME,u.DESCRIPTION,u.PURPOSE,")
            sqlBuilder.Append("u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE,u.PROPERTIES,u.RESULTS,b.FULLNAME as USERFULLNAME, ")
            ' The row number follows the requested sort so pages are cut in that same order.
            sqlBuilder.Append("row_number() over (" & BuildOrderBySql(selectedSortOrder, "u") & ") as iRow ")
            sqlBuilder.Append("FROM X100.GA u, X100.SOLRATOUSER b ")

            whereClauseBuilder.Append("u.CREATEDBY=b.USERID AND ")

            Dim pBuilder As New ParameterBuilder
            If Not metaData Is Nothing AndAlso metaData.Count > 0 Then

                Dim firstPass As Boolean = True
                Dim metaDataCounter As Integer = 1
                For Each data As KeyValuePair(Of String, String) In metaData
                    If firstPass Then
                        whereClauseBuilder.Append("u.GAID in (")
                    Else
                        whereClauseBuilder.Append("m.GAID in (")
                    End If

                    firstPass = False
                    pBuilder.AddParameter("@MetaKey" & metaDataCounter, SqlDbType.NVarChar, data.Key)
                    pBuilder.AddParameter("@MetaValue" & metaDataCounter, SqlDbType.NVarChar, data.Value)
                    whereClauseBuilder.Append("SELECT GAID FROM X100.GUIDEDASSAYMETADATA m WHERE m.[KEY] = @MetaKey" & metaDataCounter & " And m.VALUE = @MetaValue" & metaDataCounter & " AND ")
                    metaDataCounter += 1
                Next
                DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(whereClauseBuilder, "AND")

                For i As Integer = 1 To metaData.Count
                    whereClauseBuilder.Append(")")
                Next
                whereClauseBuilder.Append(" AND ")

            End If

            If Not keywords Is Nothing AndAlso keywords.Count > 0 Then
                Dim loopCounter As Integer = 0
                Dim whereClause As New StringBuilder
                whereClause.Append("WHERE ")
                whereClauseBuilder.Append("u.GAID in (SELECT key1 FROM ")
                For Each data As String In keywords
                    loopCounter = 1 + loopCounter
                    pBuilder.AddParameter("@KeyWordValue" & loopCounter, SqlDbType.NVarChar, data)
                    whereClauseBuilder.Append("(SELECT m.GAID as key" & loopCounter & " ")
                    whereClauseBuilder.Append("FROM X100.KEYWORDS k, X100.GUIDEDASSAYKEYWORDS m ")
                    whereClauseBuilder.Append("WHERE k.NAME = @KeyWordValue" & loopCounter & " ")
                    whereClauseBuilder.Append("AND k.KEYWORDID = m.KEYWORDID) as test" & loopCounter & ", ")
                    If loopCounter > 1 Then
                        whereClause.Append(" key1=key" & loopCounter & " AND ")
                    End If
                Next
                DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(whereClauseBuilder, ",")
                If keywords.Count > 1 Then
                    DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(whereClause, "AND")
                    whereClauseBuilder.Append(whereClause.ToString() & " ) AND ")
                Else
                    whereClauseBuilder.Append(" ) AND ")
                End If
            End If

            If Not projectIdList Is Nothing AndAlso projectIdList.Count > 0 Then
                Dim loopCounter As Integer = 1
                Dim projectIdLocal As New List(Of String)()
                For Each projectId As Long In projectIdList
                    pBuilder.AddParameter("@projectId" & loopCounter, SqlDbType.Int, projectId)
                    projectIdLocal.Add("@projectId" & loopCounter)
                    loopCounter = 1 + loopCounter
                Next
                whereClauseBuilder.Append(("u.PROJECTID IN(" & String.Join(",", projectIdLocal.ToArray()) & ") AND "))
            End If


            If Not name = Nothing Or Not name = String.Empty Then
                whereClauseBuilder.Append("LOWER(u.NAME) LIKE LOWER(@Name)")
                whereClauseBuilder.Append(" AND ")
                pBuilder.AddParameter("@Name", SqlDbType.NVarChar, "%" & ProjectItemAccess.EscapeLikeValue(name) & "%")
            End If

            If Not purpose = Nothing Or Not purpose = String.Empty Then
                whereClauseBuilder.Append("LOWER(u.PURPOSE) LIKE LOWER(@Purpose)")
                whereClauseBuilder.Append(" AND ")
                pBuilder.AddParameter("@Purpose", SqlDbType.NVarChar, purpose)
            End If

            If createdBy <> -1 Then
                pBuilder.AddParameter("@createdBy", SqlDbType.Int, createdBy)
                whereClauseBuilder.Append("u.CREATEDBY = @createdBy AND ")
            End If

            If fromModifiedDate.ToString() <> Date.MinValue.ToString() Then
                pBuilder.AddParameter("@fromModifiedDate", SqlDbType.DateTime2, fromModifiedDate)
                whereClauseBuilder.Append("u.MODIFIEDDATE >= @fromModifiedDate AND ")
            End If

            If toModifiedDate.ToString() <> DateTime.MaxValue.ToString() Then
                pBuilder.AddParameter("@toModifiedDate", SqlDbType.DateTime2, toModifiedDate)
                whereClauseBuilder.Append("u.MODIFIEDDATE <= @toModifiedDate AND ")
            End If

            DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(whereClauseBuilder, "AND")
            If Not whereClauseBuilder.ToString() = Nothing And Not whereClauseBuilder.ToString() = String.Empty Then
                sqlBuilder.Append(" WHERE ")
                sqlBuilder.Append(whereClauseBuilder.ToString())
            End If

            sqlBuilder.Append(") as innerQuery ")
            ' Pages are 1-based. For pageSize 20 and pageNumber 3 the filter is "iRow >40 AND
            ' iRow<=60"; page 1 is "iRow <=20", which is the same range as the general formula.
            If pageNumber = 1 Then
                sqlBuilder.Append("WHERE iRow <=" & pageSize)
            Else
                sqlBuilder.Append("WHERE iRow >" & (pageSize * (pageNumber - 1)) & " AND iRow<=" & (pageSize * pageNumber))
            End If
            ' Rows are filtered by number but returned unordered unless sorted again, so the outer
            ' query repeats the ORDER BY without a table prefix.
            sqlBuilder.Append(BuildOrderBySql(selectedSortOrder, ""))
            _dbInterface.GetDataWithParameters(result, result.GA.TableName, sqlBuilder.ToString(), pBuilder.Build())

            Return result

        End Function

        ''' <summary>
        ''' Starts from the given name and appends " (1)", " (2)" and so on until the search for
        ''' that project and creator returns no rows.
        ''' </summary>
        Friend Function GetUniqueGuidedAssayName(ByVal projectID As Long, ByVal name As String, ByVal createdBy As Long) As String
            Dim result As String
            Dim guidedAssays As GaDataSetNoLob
            Dim counter As Integer
            Dim projectIdList As New ArrayList
            result = name
            projectIdList.Add(projectID)
            guidedAssays = GetAllGuidedAssays(projectIdList, name, Nothing, Nothing, Nothing, createdBy)
            ' The name filter is a case-insensitive substring match, so any existing name
            ' containing the candidate keeps the loop going, not just an exact match. For example,
            ' existing "Assay" and "Assay (1) copy" make "Assay" and "Assay (1)" fail, giving
            ' "Assay (2)".
            Do Until guidedAssays.GA.Rows.Count = 0
                counter += 1
                result = name + " (" & counter & ")"
                ' Candidates longer than 100 characters are replaced by "Imported (n)", which the
                ' following search then checks like any other candidate.
                If result.Length > 100 Then
                    result = "Imported (" & counter & ")"
                End If
                guidedAssays = GetAllGuidedAssays(projectIdList, result, Nothing, Nothing, Nothing, createdBy)
            Loop
            Return result
        End Function


        ''' <summary>
        ''' Returns the ORDER BY text for a sort order, prefixed with a table alias if one is given.
        ''' For CreatedDateDesc and "u" the result is " ORDER BY u.CREATEDDATE Desc ".
        ''' </summary>
        Private Function BuildOrderBySql(ByVal selectedSortOrder As Enumerations.SortOrder, ByVal shortTableName As String) As String
            Dim ordersql As String = ""
            ' A non-zero length converts to True, so only a non-empty alias gets the "." added; ""
            ' leaves the column names bare.
            If shortTableName.Length Then
                shortTableName &= "."
            End If
            Select Case selectedSortOrder

                Case Enumerations.SortOrder.NameAsc
                    ordersql = " ORDER BY lower(" & shortTableName & "NAME) Asc "
                Case Enumerations.SortOrder.NameDesc
                    ordersql = " ORDER BY lower(" & shortTableName & "NAME) Desc "
                Case Enumerations.SortOrder.CreatedDateAsc
                    ordersql = " ORDER BY " & shortTableName & "CREATEDDATE Asc "
                Case Enumerations.SortOrder.CreatedDateDesc
                    ordersql = " ORDER BY " & shortTableName & "CREATEDDATE Desc "
                Case Enumerations.SortOrder.ModifiedDateAsc
                    ordersql = " ORDER BY " & shortTableName & "MODIFIEDDATE Asc "
                Case Enumerations.SortOrder.ModifiedDateDesc
                    ordersql = " ORDER BY " & shortTableName & "MODIFIEDDATE Desc "
                ' Any sort order not listed falls back to name ascending.
                Case Else
                    ordersql = " ORDER BY lower(" & shortTableName & "NAME) Asc "
            End Select
            Return ordersql
        End Function

#End Region
    End Class
End Namespace
