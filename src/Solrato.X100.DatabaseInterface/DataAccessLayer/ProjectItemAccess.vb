' Reads and writes project items in the X100.PROJECTITEM table through an IDatabaseInterface,
' building parameterized SQL with ParameterBuilder. The create, update and delete methods run on
' an interface the caller passes in. The read methods use the one the class creates when it is
' constructed. The two search methods build the same filter clause from optional criteria: one
' returns every match, the other returns one sorted page numbered with row_number. Both searches
' share EscapeLikeValue, and the paged one also uses BuildOrderBySql. GetUniqeProjectItemName
' calls the unpaged search repeatedly until it finds a name that is not taken.
Imports System.Text
Imports System.Data.SqlClient
Imports log4net
Imports Solrato.X100.DatabaseInterface.DBReflector.Pattern
Imports Solrato.X100.DatabaseInterface.Base

Namespace DataAccessLayer
  Friend Class ProjectItemAccess

#Region "Members"

    ''' <summary>
    ''' Created once in the constructor and used by the Get methods; the create, update and delete
    ''' methods do not touch it and use their dbInterface argument instead.
    ''' </summary>
    Private _dbInterface As IDatabaseInterface

#End Region

#Region "Constructor"

    Public Sub New()
      MyBase.New()
      ' get the database interface
      Me._dbInterface = DatabaseInterface.Create()
    End Sub

#End Region

#Region " Class Constants "
#End Region

#Region " Class Enumerators "
#End Region

#Region " Class Structures "
#End Region

#Region " Class Properties "
#End Region

#Region " Class Construction and Destruction "
#End Region

#Region " Class Methods "

#Region " Public Methods "

    'create Project Item
    '-------------------
    Friend Function CreateProjectItem(ByVal projectID As Long, _
                ByVal name As String, _
                ByVal dataBlob() As Byte, _
                ByVal type As Enumerations.ProjectItemType, _
                ByVal createdBy As Long, _
                ByVal createdDate As Date, _
                ByVal results As String, _
                ByVal dbInterface As IDatabaseInterface) As Long

      ' The id is drawn from the sequence before the insert and returned, so it is this item's
      ' even while other sessions insert.
      Dim idData As New DataSet
      ' The next sequence value is read first into a table named SPROJECTITEMID. The value in its
      ' first row and column becomes the new item's key, and that same value is both inserted and
      ' returned.
      dbInterface.GetDataNoTransaction(idData, "SPROJECTITEMID", "SELECT NEXT VALUE FOR X100.SPROJECTITEMID")
      Dim projectItemId As Long = CLng(idData.Tables("SPROJECTITEMID").Rows(0).Item(0))

      ' get paramater builder and call stored procedure or sql ststement
      'BIADEV-6500 new field results added
      Dim sql As String = "INSERT INTO X100.PROJECTITEM " & _
          "(PROJECTITEMID,PROJECTID,NAME,DATABLOB,TYPE,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE,RESULTS) " & _
          "VALUES(@ProjectItemId,@ProjectId,@Name,@Datablob,@Type,@CreatedBy,@CreatedDate,@ModifiedBy,@ModifiedDate,@Results)"
      Dim pb As New ParameterBuilder
      pb.AddParameter("@ProjectItemId", SqlDbType.Int, projectItemId)
      pb.AddParameter("@Name", SqlDbType.NVarChar, name)
      ' A projectID of -1 marks "no project" and is stored as NULL rather than as -1.
      If projectID = -1 Then
        pb.AddParameter(True, "@ProjectId", SqlDbType.Int, DBNull.Value)
      Else
        pb.AddParameter(True, "@ProjectId", SqlDbType.Int, projectID)
      End If

      ' A Nothing array and a zero-length array both store NULL, so an empty but non-null blob is
      ' never persisted.
      If dataBlob Is Nothing OrElse dataBlob.Length = 0 Then
        pb.AddParameter(True, "@Datablob", SqlDbType.VarBinary, DBNull.Value)
      Else
        pb.AddParameter(True, "@Datablob", SqlDbType.VarBinary, dataBlob)
      End If
      pb.AddParameter("@Type", SqlDbType.Int, CLng(type))
      pb.AddParameter("@CreatedBy", SqlDbType.Int, createdBy)
      pb.AddParameter("@CreatedDate", SqlDbType.DateTime2, createdDate)
      ' A new item starts with its modified user and date equal to its creator and creation date,
      ' so MODIFIEDDATE range searches find it from the moment it is created.
      pb.AddParameter("@ModifiedBy", SqlDbType.Int, createdBy)
      pb.AddParameter("@ModifiedDate", SqlDbType.DateTime2, createdDate)
      ' VB compares a Nothing string as equal to "", so both null and empty results store NULL in
      ' the XML column; any other text has to be XML the database accepts.
      If results = Nothing OrElse results = "" Then
        pb.AddParameter(True, "@Results", SqlDbType.Xml, DBNull.Value)
      Else
        pb.AddParameter(True, "@Results", SqlDbType.Xml, results)
      End If

      dbInterface.ExecuteNonQueryWithParametersNoTransaction(sql, pb.Build(), -1)
      Return projectItemId
    End Function


    'update ProjectItem with new data file
    '-------------------------------------------
    Friend Sub UpdateProjectItem(ByVal data As ProjectItemDataSet, ByVal dbInterface As IDatabaseInterface)
      ' sql statement definition
      Dim sql As String = "SELECT * FROM X100.PROJECTITEM"
      ' Saving is handed entirely to SaveDataNoTransaction, given the dataset, its PROJECTITEM
      ' table name and an unfiltered select of X100.PROJECTITEM.
      dbInterface.SaveDataNoTransaction(data, data.PROJECTITEM.TableName, sql)
    End Sub

    'get ProjectItem
    '--------------------------------------------
    Friend Function GetProjectItem(ByVal projectItemId As Long) As ProjectItemDataSet
      ' Create the dataset Project data now
      Dim projectItemDS As New ProjectItemDataSet
      ' sql statement definition
      'BIADEV-6500 new field results added
      Dim selectInto As New Text.StringBuilder
      selectInto.Append("SELECT PROJECTITEMID,PROJECTID,NAME,DATABLOB,TYPE,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE,RESULTS ")
      selectInto.Append("FROM X100.PROJECTITEM WHERE ")
      selectInto.Append("PROJECTITEMID = @projectItemId")

      Dim pb As New ParameterBuilder
      ' An id with no matching row leaves the PROJECTITEM table empty; the method returns the
      ' empty dataset rather than failing.
      pb.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

      _dbInterface.GetDataWithParameters(projectItemDS, projectItemDS.PROJECTITEM.TableName, selectInto.ToString(), pb.Build())

      Return projectItemDS

    End Function

    'get ProjectItem
    '--------------------------------------------
    Friend Function GetProjectItemWithMetaData(ByVal projectItemId As Long) As ProjectItemWithMetaDataDataSet

      Dim projectItemDS As New ProjectItemWithMetaDataDataSet

      ' default project item select sql statement
      'BIADEV-6500 new field results added
      Dim selectIntoProjectitem As New Text.StringBuilder
      selectIntoProjectitem.Append("SELECT PROJECTITEMID,PROJECTID,NAME,DATABLOB,TYPE,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE,RESULTS ")
      selectIntoProjectitem.Append("FROM X100.PROJECTITEM WHERE ")
      selectIntoProjectitem.Append("PROJECTITEMID = @projectItemId")

      Dim pbProjectitem As New ParameterBuilder
      pbProjectitem.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

      ' Both queries fill the same dataset object: first the item into its PROJECTITEM table, then
      ' its key/value rows into PROJECTITEMMETADATA. The caller gets item and metadata together
      ' after two round trips.
      _dbInterface.GetDataWithParameters(projectItemDS, projectItemDS.PROJECTITEM.TableName, selectIntoProjectitem.ToString(), pbProjectitem.Build())

      ' default metadata select sql statement
      Dim selectIntoMetadata As New Text.StringBuilder
      ' KEY is bracketed because it is a reserved word in T-SQL.
      selectIntoMetadata.Append("SELECT PROJECTITEMMETADATAID,PROJECTITEMID,[KEY],VALUE ")
      selectIntoMetadata.Append("FROM X100.PROJECTITEMMETADATA WHERE ")
      selectIntoMetadata.Append("PROJECTITEMID = @projectItemId")

      Dim pbMetadata As New ParameterBuilder
      pbMetadata.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

      _dbInterface.GetDataWithParameters(projectItemDS, projectItemDS.PROJECTITEMMETADATA.TableName, selectIntoMetadata.ToString(), pbMetadata.Build())

      Return projectItemDS
    End Function

    'get ProjectItem without LOB data
    '--------------------------------------------
    Friend Function GetProjectItemNoLob(ByVal projectItemId As Long) As ProjectItemDataSetNoLob
      ' Create the dataset Project data now
      Dim projectItemDS As New ProjectItemDataSetNoLob
      ' sql statement definition
      Dim selectInto As New Text.StringBuilder
      'BIADEV-6500 new field results added
      selectInto.Append("SELECT p.PROJECTITEMID,p.PROJECTID,p.NAME,p.TYPE,p.CREATEDBY,p.CREATEDDATE,p.MODIFIEDBY,p.MODIFIEDDATE,p.RESULTS,b.FULLNAME as USERFULLNAME ")
      selectInto.Append("FROM X100.PROJECTITEM p, X100.SOLRATOUSER b WHERE ")
      selectInto.Append("p.PROJECTITEMID = @projectItemId")
      ' This is an inner join on the creator, and DATABLOB is not selected. An item whose
      ' CREATEDBY has no SOLRATOUSER row comes back as an empty table, the same as an unknown id.
      selectInto.Append(" AND p.CREATEDBY=b.USERID")
      Dim pb As New ParameterBuilder
      pb.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

      _dbInterface.GetDataWithParameters(projectItemDS, projectItemDS.PROJECTITEM.TableName, selectInto.ToString(), pb.Build())

      Return projectItemDS
    End Function

    ''' <summary>
    ''' Builds one WHERE clause from the optional filters joined with AND, so an item must satisfy
    ''' every filter given. Sentinel defaults switch a filter off: -1 for projectId and createdBy,
    ''' SearchDefault for type, and Nothing or empty for keywords, metaData and name. For dates,
    ''' Date.MinValue switches off fromModifiedDate and the default end value switches off
    ''' toModifiedDate. Each row also carries the creator's full name and a workflow name.
    ''' </summary>
    Friend Function GetAllProjectItems(Optional ByVal projectId As Long = -1, Optional ByVal type As Enumerations.ProjectItemType = Enumerations.ProjectItemType.SearchDefault, Optional ByVal keywords As Specialized.StringCollection = Nothing, Optional ByVal metaData As List(Of Generic.KeyValuePair(Of String, String)) = Nothing, Optional ByVal name As String = Nothing, Optional ByVal createdBy As Long = -1, Optional ByVal fromModifiedDate As Date = Nothing, Optional ByVal toModifiedDate As Date = #12/31/9999 11:59:59 PM#) As ProjectItemDataSetNoLob
      ' Create the dataset Project data now
      Dim projectItemDS As New ProjectItemDataSetNoLob
      'BIADEV-6500 new field results added
      ' sql statement definition
      Dim sql As Text.StringBuilder = New Text.StringBuilder
      Dim sqlWhereClause As Text.StringBuilder = New Text.StringBuilder()

      sql.Append("SELECT u.PROJECTITEMID,u.PROJECTID,u.NAME,")
      sql.Append("u.TYPE,u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE,u.RESULTS,b.FULLNAME as USERFULLNAME ")
      ' The workflow name comes from a correlated subquery over the item's PROJECTITEMMAP rows.
      ' With several mapped GA rows and no ORDER BY, TOP 1 returns whichever row the server yields
      ' first; with no mapped rows the column is NULL.
      sql.Append(",(select TOP 1 GA.NAME from X100.GA, X100.PROJECTITEMMAP pi where pi.PROJECTITEMID=u.PROJECTITEMID AND pi.GAID=GA.GAID) as WORKFLOWNAME ")
      sql.Append("FROM X100.PROJECTITEM u,X100.SOLRATOUSER b ")
      ' The creator join is the first condition, so every result row has a matching user and its
      ' FULLNAME.
      sqlWhereClause.Append("u.CREATEDBY=b.USERID AND ")


      Dim pb As New ParameterBuilder

      ' add meta data handling
      If Not metaData Is Nothing AndAlso metaData.Count > 0 Then

        ' sql statement definition

        Dim firstTime As Boolean = True
        Dim counter As Integer = 1

        ' Each pair opens an IN subquery nested inside the previous one, so only items carrying
        ' every key/value pair survive. With two pairs the text reads u.PROJECTITEMID in (SELECT
        ' ... m WHERE m.[KEY] = @MetaKey1 And m.VALUE = @MetaValue1 AND m.PROJECTITEMID in (SELECT
        ' ... @MetaKey2 ... @MetaValue2)). That form appears once the trailing AND is dropped and
        ' two brackets are closed. The counter keeps parameter names distinct.
        For Each pair As Generic.KeyValuePair(Of String, String) In metaData

          If firstTime Then
            sqlWhereClause.Append("u.PROJECTITEMID in (")
          Else
            sqlWhereClause.Append("m.PROJECTITEMID in (")
          End If

          firstTime = False

          pb.AddParameter("@MetaKey" & counter, SqlDbType.NVarChar, pair.Key)
          pb.AddParameter("@MetaValue" & counter, SqlDbType.NVarChar, pair.Value)
          ' A filter value of Concentration Analysis also matches rows whose stored value is
          ' Concentration (calibrated), so either stored value satisfies it.
          If (pair.Value.Equals("Concentration Analysis")) Then
            sqlWhereClause.Append("SELECT PROJECTITEMID FROM X100.PROJECTITEMMETADATA m WHERE m.[KEY] = @MetaKey" & counter & " And (m.VALUE = @MetaValue" & counter & " OR m.VALUE = 'Concentration (calibrated)') AND ")
          Else
            sqlWhereClause.Append("SELECT PROJECTITEMID FROM X100.PROJECTITEMMETADATA m WHERE m.[KEY] = @MetaKey" & counter & " And m.VALUE = @MetaValue" & counter & " AND ")
          End If


          counter += 1
        Next

        ' remove last AND 
        DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(sqlWhereClause, "AND")

        ' add ")" as many times as "metaData.Count"
        For n As Integer = 1 To metaData.Count
          ' One bracket per pair closes every subquery the loop opened.
          sqlWhereClause.Append(")")
        Next

        ' append the whole metadata query to the where clause
        sqlWhereClause.Append(" AND ")

      End If

      ' add keyword handling
      If Not keywords Is Nothing AndAlso keywords.Count > 0 Then

        Dim firstTime As Integer = 0
        Dim where As New Text.StringBuilder
        where.Append("WHERE ")
        ' sql statement definition
        sqlWhereClause.Append("u.PROJECTITEMID in (SELECT key1 FROM ")

        ' Each keyword becomes a derived table testN that lists, under column keyN, the ids of
        ' items tagged with it. The tables are cross-joined, and the WHERE built alongside keeps
        ' only ids present in all of them. Three keywords give test1 to test3 and the condition
        ' key1=key2 AND key1=key3.
        For Each keyword As String In keywords
          firstTime = 1 + firstTime

          pb.AddParameter("@KeyWordValue" & firstTime, SqlDbType.NVarChar, keyword)

          sqlWhereClause.Append("(SELECT m.PROJECTITEMID as key" & firstTime & " ")
          sqlWhereClause.Append("FROM X100.KEYWORDS k, X100.PROJECTITEMKEYWORDS m ")
          sqlWhereClause.Append("WHERE k.NAME = @KeyWordValue" & firstTime & " ")
          sqlWhereClause.Append("AND k.KEYWORDID = m.KEYWORDID) test" & firstTime & ", ")
          ' The first keyword adds no condition, because key1 is the column every other key is
          ' compared with.
          If firstTime > 1 Then
            where.Append(" key1=key" & firstTime & " AND ")
          End If


        Next

        DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(sqlWhereClause, ",")
        ' With a single keyword there is nothing to compare, so the bare WHERE prefix is left out
        ' and key1 from test1 is selected directly.
        If keywords.Count > 1 Then
          DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(where, "AND")
          sqlWhereClause.Append(where.ToString() & " ) AND ")
        Else
          sqlWhereClause.Append(" ) AND ")
        End If

      End If

      ' handle the standard parameters
      If projectId <> -1 Then
        pb.AddParameter("@projectId", SqlDbType.Int, projectId)
        sqlWhereClause.Append("u.PROJECTID = @projectId AND ")
      End If

      ' SearchDefault is the no-filter value, so items cannot be searched for by that type.
      If type <> Enumerations.ProjectItemType.SearchDefault Then
        pb.AddParameter("@type", SqlDbType.Int, type)
        sqlWhereClause.Append("u.TYPE = @type AND ")
      End If

      ' Because VB compares a Nothing string as equal to "", this runs only for a non-empty name.
      ' The escaped value is wrapped in %, and both sides are lowered, giving a case-insensitive
      ' contains match: "ab" finds "Lab 1" and "AB".
      If Not name = Nothing Or Not name = "" Then
        sqlWhereClause.Append("LOWER(u.NAME) LIKE LOWER(@Name)")
        sqlWhereClause.Append(" AND ")
        pb.AddParameter("@Name", SqlDbType.NVarChar, "%" & EscapeLikeValue(name) & "%")
      End If

      If createdBy <> -1 Then
        pb.AddParameter("@createdBy", SqlDbType.Int, createdBy)
        sqlWhereClause.Append("u.CREATEDBY = @createdBy AND ")
      End If

      ' Dates are compared by their ToString text, which has whole-second precision. A from date
      ' that prints like Date.MinValue, which is what Nothing gives, switches this filter off.
      If fromModifiedDate.ToString() <> Date.MinValue.ToString() Then
        pb.AddParameter("@fromModifiedDate", SqlDbType.DateTime2, fromModifiedDate)
        sqlWhereClause.Append("u.MODIFIEDDATE >= @fromModifiedDate AND ")
      End If

      ' New Date(DateTime.MaxValue.Ticks) ends in 23:59:59.9999999, and its string form drops the
      ' fraction. It therefore prints the same as the default toModifiedDate, so the default adds
      ' no upper bound, while any earlier end date does.
      If Not toModifiedDate.ToString() = (New Date(DateTime.MaxValue.Ticks)).ToString() Then
        pb.AddParameter("@toModifiedDate", SqlDbType.DateTime2, toModifiedDate)
        sqlWhereClause.Append("u.MODIFIEDDATE <= @toModifiedDate AND ")
      End If

      ' The helper is used to drop the trailing AND left by whichever condition was appended last.
      DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(sqlWhereClause, "AND")

      'only add to the query if we have built up a where clause
      If Not sqlWhereClause.ToString = Nothing And Not sqlWhereClause.ToString = "" Then
        sql.Append(" WHERE ")
        sql.Append(sqlWhereClause.ToString)
      End If
      _dbInterface.GetDataWithParameters(projectItemDS, projectItemDS.PROJECTITEM.TableName, sql.ToString(), pb.Build())

      Return projectItemDS
    End Function

    ' Makes [, % and _ in a LIKE value match literally.
    Friend Shared Function EscapeLikeValue(ByVal value As String) As String
      ' The [ is replaced first so that the brackets added for % and _ are not escaped again. For
      ' example, 50%_a[ becomes 50[%][_]a[[], which LIKE matches character for character.
      Return value.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]")
    End Function

    Private Function BuildOrderBySql(ByVal selectedSortOrder As Enumerations.SortOrder, _
                                    ByVal shortTableName As String _
                                    ) As String


      Dim orderBySql As String = ""
      ' A non-empty alias gets a dot so columns read u.NAME; an empty alias leaves bare names for
      ' the outer query over innerQuery.
      If shortTableName.Length <> 0 Then
        shortTableName = shortTableName & "."
      End If

      ' Names sort through lower(), so the ordering ignores case; any sort order not listed falls
      ' back to name ascending.
      Select Case selectedSortOrder
        Case Enumerations.SortOrder.NameAsc : orderBySql = " ORDER BY lower(" & shortTableName & "NAME" & ") Asc "
        Case Enumerations.SortOrder.NameDesc : orderBySql = " ORDER BY lower(" & shortTableName & "NAME" & ") Desc "
        Case Enumerations.SortOrder.CreatedDateAsc : orderBySql = " ORDER BY " & shortTableName & "CREATEDDATE" & " Asc "
        Case Enumerations.SortOrder.CreatedDateDesc : orderBySql = " ORDER BY " & shortTableName & "CREATEDDATE" & " Desc "
        Case Enumerations.SortOrder.ModifiedDateAsc : orderBySql = " ORDER BY " & shortTableName & "MODIFIEDDATE" & " Asc "
        Case Enumerations.SortOrder.ModifiedDateDesc : orderBySql = " ORDER BY " & shortTableName & "MODIFIEDDATE" & " Desc "
        Case Else : orderBySql = " ORDER BY lower(" & shortTableName & "NAME" & ") Asc "
      End Select

      Return orderBySql

    End Function

    ''' <summary>
    ''' Builds the same filter as GetAllProjectItems inside a derived table and numbers the filtered
    ''' rows with row_number in the chosen order. It then keeps only the rows of the requested page,
    ''' with pageNumber counting from 1.
    ''' </summary>
    Friend Function GetAllProjectItemsPaged(ByVal pageSize As Integer, _
                                            ByVal pageNumber As Integer, _
                                            Optional ByVal selectedSortOrder As Enumerations.SortOrder = Enumerations.SortOrder.NameAsc, _
                                            Optional ByVal projectId As Long = -1, _
                                            Optional ByVal type As Enumerations.ProjectItemType = Enumerations.ProjectItemType.SearchDefault, _
                                            Optional ByVal keywords As Specialized.StringCollection = Nothing, _
                                            Optional ByVal metaData As List(Of Generic.KeyValuePair(Of String, String)) = Nothing, _
                                            Optional ByVal name As String = Nothing, _
                                            Optional ByVal createdBy As Long = -1, _
                                            Optional ByVal fromModifiedDate As Date = Nothing, _
                                            Optional ByVal toModifiedDate As Date = #12/31/9999 11:59:59 PM# _
                                          ) As ProjectItemDataSetNoLob

      ' Create the dataset Project data now
      Dim projectItemDS As New ProjectItemDataSetNoLob
      'BIADEV-6500 new field results added
      ' sql statement definition
      Dim sql As Text.StringBuilder = New Text.StringBuilder
      Dim sqlWhereClause As Text.StringBuilder = New Text.StringBuilder()
      sql.Append("SELECT PROJECTITEMID,PROJECTID,NAME,")
      sql.Append("TYPE,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE,RESULTS,USERFULLNAME,WORKFLOWNAME ")
      sql.Append("FROM (SELECT u.PROJECTITEMID,u.PROJECTID,u.NAME,")
      sql.Append("u.TYPE,u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE,u.RESULTS,b.FULLNAME as USERFULLNAME, ")
      sql.Append("(select TOP 1 GA.NAME from X100.GA, X100.PROJECTITEMMAP pi where pi.PROJECTITEMID=u.PROJECTITEMID AND pi.GAID=GA.GAID) as WORKFLOWNAME, ")
      ' Numbering applies to rows that already passed the WHERE filters, so page boundaries count
      ' only matching items, in the requested order.
      sql.Append("row_number() over (" & BuildOrderBySql(selectedSortOrder, "u") & ") as iRow ")
      sql.Append("FROM X100.PROJECTITEM u, X100.SOLRATOUSER b ")
      sqlWhereClause.Append("u.CREATEDBY=b.USERID AND ")

      Dim pb As New ParameterBuilder

      ' add meta data handling
      If Not metaData Is Nothing AndAlso metaData.Count > 0 Then

        ' sql statement definition

        Dim firstTime As Boolean = True
        Dim counter As Integer = 1

        For Each pair As Generic.KeyValuePair(Of String, String) In metaData

          If firstTime Then
            sqlWhereClause.Append("u.PROJECTITEMID in (")
          Else
            sqlWhereClause.Append("m.PROJECTITEMID in (")
          End If

          firstTime = False

          pb.AddParameter("@MetaKey" & counter, SqlDbType.NVarChar, pair.Key)
          pb.AddParameter("@MetaValue" & counter, SqlDbType.NVarChar, pair.Value)
          If (pair.Value.Equals("Concentration Analysis")) Then
            sqlWhereClause.Append("SELECT PROJECTITEMID FROM X100.PROJECTITEMMETADATA m WHERE m.[KEY] = @MetaKey" & counter & " And (m.VALUE = @MetaValue" & counter & " OR m.VALUE = 'Concentration (calibrated)') AND ")
          Else
            sqlWhereClause.Append("SELECT PROJECTITEMID FROM X100.PROJECTITEMMETADATA m WHERE m.[KEY] = @MetaKey" & counter & " And m.VALUE = @MetaValue" & counter & " AND ")
          End If


          counter += 1
        Next

        ' remove last AND 
        DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(sqlWhereClause, "AND")

        ' add ")" as many times as "metaData.Count"
        For n As Integer = 1 To metaData.Count
          sqlWhereClause.Append(")")
        Next

        ' append the whole metadata query to the where clause
        sqlWhereClause.Append(" AND ")

      End If

      ' add keyword handling
      If Not keywords Is Nothing AndAlso keywords.Count > 0 Then

        Dim firstTime As Integer = 0
        Dim where As New Text.StringBuilder
        where.Append("WHERE ")
        ' sql statement definition
        sqlWhereClause.Append("u.PROJECTITEMID in (SELECT key1 FROM ")

        For Each keyword As String In keywords
          firstTime = 1 + firstTime

          pb.AddParameter("@KeyWordValue" & firstTime, SqlDbType.NVarChar, keyword)

          sqlWhereClause.Append("(SELECT m.PROJECTITEMID as key" & firstTime & " ")
          sqlWhereClause.Append("FROM X100.KEYWORDS k, X100.PROJECTITEMKEYWORDS m ")
          sqlWhereClause.Append("WHERE k.NAME = @KeyWordValue" & firstTime & " ")
          sqlWhereClause.Append("AND k.KEYWORDID = m.KEYWORDID) test" & firstTime & ", ")
          If firstTime > 1 Then
            where.Append(" key1=key" & firstTime & " AND ")
          End If


        Next

        DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(sqlWhereClause, ",")
        If keywords.Count > 1 Then
          DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(where, "AND")
          sqlWhereClause.Append(where.ToString() & " ) AND ")
        Else
          sqlWhereClause.Append(" ) AND ")
        End If

      End If

      ' handle the standard parameters
      If projectId <> -1 Then
        pb.AddParameter("@projectId", SqlDbType.Int, projectId)
        sqlWhereClause.Append("u.PROJECTID = @projectId AND ")
      End If

      If type <> Enumerations.ProjectItemType.SearchDefault Then
        pb.AddParameter("@type", SqlDbType.Int, type)
        sqlWhereClause.Append("u.TYPE = @type AND ")
      End If

      If Not name = Nothing Or Not name = "" Then
        sqlWhereClause.Append("LOWER(u.NAME) LIKE LOWER(@Name)")
        sqlWhereClause.Append(" AND ")
        pb.AddParameter("@Name", SqlDbType.NVarChar, "%" & EscapeLikeValue(name) & "%")
      End If

      If createdBy <> -1 Then
        pb.AddParameter("@createdBy", SqlDbType.Int, createdBy)
        sqlWhereClause.Append("u.CREATEDBY = @createdBy AND ")
      End If

      If fromModifiedDate.ToString() <> Date.MinValue.ToString Then
        pb.AddParameter("@fromModifiedDate", SqlDbType.DateTime2, fromModifiedDate)
        sqlWhereClause.Append("u.MODIFIEDDATE >= @fromModifiedDate AND ")
      End If

      If toModifiedDate.ToString() <> (New Date(DateTime.MaxValue.Ticks)).ToString Then
        pb.AddParameter("@toModifiedDate", SqlDbType.DateTime2, toModifiedDate)
        sqlWhereClause.Append("u.MODIFIEDDATE <= @toModifiedDate AND ")
      End If

      DatabaseInterfaceUtil.RemoveLastOccurensInstringbuilder(sqlWhereClause, "AND")
      'only add to the query if we have built up a where clause
      If Not sqlWhereClause.ToString = Nothing And Not sqlWhereClause.ToString = "" Then
        sql.Append(" WHERE ")
        sql.Append(sqlWhereClause.ToString)
      End If
      sql.Append(") as innerQuery ")
      'handle paging
      If pageNumber = 1 Then
        ' Page n holds rows pageSize*(n-1)+1 through pageSize*n. With pageSize 20, page 1 keeps
        ' iRow <= 20 and page 3 keeps iRow > 40 AND iRow <= 60. A page past the last match returns
        ' an empty table.
        sql.Append("WHERE iRow <=" & pageSize)
      Else
        sql.Append("WHERE iRow >" & pageSize * (pageNumber - 1) & " AND iRow<=" & pageSize * (pageNumber))
      End If

      ' The outer ORDER BY repeats the sort on the unaliased inner columns, because the rows kept
      ' by the iRow filter have no guaranteed order otherwise.
      sql.Append(BuildOrderBySql(selectedSortOrder, ""))

      _dbInterface.GetDataWithParameters(projectItemDS, projectItemDS.PROJECTITEM.TableName, sql.ToString(), pb.Build())

      Return projectItemDS

    End Function

    'Delete project item
    '-------------------
    Friend Sub DeleteProjectItemNoTransaction(ByVal projectItemId As Long, ByVal dbInterface As IDatabaseInterface)
      ' sql statement definition
      Dim sql As String = "DELETE FROM X100.PROJECTITEM WHERE " & _
                      "PROJECTITEMID=@projectItemId"

      Dim pb As New ParameterBuilder
      ' An id with no row simply affects nothing. Like CreateProjectItem, the statement runs on
      ' the caller's interface, not on _dbInterface.
      pb.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)

      dbInterface.ExecuteNonQueryWithParametersNoTransaction(sql, pb.Build(), -1)

    End Sub


    ''' <summary>
    ''' Returns name unchanged when the search finds no item for that project, type and creator;
    ''' otherwise it appends (1), (2) and so on until a candidate finds nothing. The search is
    ''' GetAllProjectItems' case-insensitive contains match, so an existing "Old Run" also counts as
    ''' a clash for "run".
    ''' </summary>
    Friend Function GetUniqeProjectItemName(ByVal projectID As Long, _
                            ByVal name As String, _
                            ByVal type As Enumerations.ProjectItemType, _
                            ByVal createdBy As Long) As String

      Dim returnval As String = name
      ' Date.MinValue and the default end value switch both date filters off, leaving project,
      ' type, name and creator as the only criteria, each still subject to its own sentinel.
      Dim searchunique As ProjectItemDataSetNoLob = GetAllProjectItems(projectID, type, Nothing, Nothing, name, createdBy, Date.MinValue, #12/31/9999 11:59:59 PM#)
      Dim numberedExtension As Integer
      While searchunique.PROJECTITEM.Rows.Count > 0
        numberedExtension += 1
        returnval = name & " (" & numberedExtension & ")"
        ' A name over 100 characters is replaced by Imported (n) from the first numbered attempt
        ' on; a long name that finds no clash is returned as given.
        If name.Length > 100 Then
          returnval = "Imported" & " (" & numberedExtension & ")"
        End If
        ' Each round queries again with the new candidate. If "Run" and "Run (1)" both exist, the
        ' rounds try "Run (1)" and then "Run (2)", returning "Run (2)" once nothing matches it.
        searchunique = GetAllProjectItems(projectID, type, Nothing, Nothing, returnval, createdBy, Date.MinValue, #12/31/9999 11:59:59 PM#)
      End While

      Return returnval


    End Function

#End Region

#End Region


  End Class
End Namespace
