' Creates, searches, pages, updates and deletes rows in X100.KEYWORDS. New keyword ids come from
' the X100.SKEYWORDID sequence and are returned to the caller. Create and delete run on the
' IDatabaseInterface the caller supplies, while the reads and the update use the instance's own
' interface. GetAllKeywords and GetAllKeywordsPaged build the same optional filter: each supplied
' criterion appends a condition ending in "AND ", the last AND is cut out, and the rest becomes
' the WHERE clause. BuildOrderBySql turns a sort choice into ORDER BY text, which the paged query
' uses both to number rows and to order the page.
Namespace DataAccessLayer

    Friend Class KeywordsAccess

#Region "Variables"
        Private _dbInterface As IDatabaseInterface
#End Region

#Region "Constructors"

        Public Sub New()
            _dbInterface = DatabaseInterface.Create
        End Sub

#End Region

#Region "Create"

        Friend Function CreateKeyword(ByVal Name As String, _
                                         ByVal description As String, _
                                         ByVal createdBy As Long, _
                                         ByVal createdDate As DateTime, _
                                         ByVal dbInterface As IDatabaseInterface) _
                                                As Long
            Dim newKeywordId As Long
            Dim sql As New Text.StringBuilder
            Dim idData As New DataSet

            ' KEYWORDID is drawn from the X100.SKEYWORDID sequence before the insert and returned,
            ' so it is this keyword's even while other sessions insert.
            dbInterface.GetDataNoTransaction(idData, "SKEYWORDID", "SELECT NEXT VALUE FOR X100.SKEYWORDID")
            newKeywordId = CLng(idData.Tables("SKEYWORDID").Rows(0)(0))
            sql.Append("INSERT INTO X100.KEYWORDS ")
            sql.Append("(KEYWORDID,NAME,DESCRIPTION,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE)")
            sql.Append(" VALUES(@KeywordId,@Name,@Description,@CreatedBy,@CreatedDate,@ModifiedBy,@ModifiedDate)")

            Dim keywordsParameterBuilder As New ParameterBuilder

            ' Always need to add these parameters
            keywordsParameterBuilder.AddParameter("@KeywordId", SqlDbType.Int, newKeywordId)
            keywordsParameterBuilder.AddParameter("@Name", SqlDbType.NVarChar, Name)
            keywordsParameterBuilder.AddParameter("@Description", SqlDbType.NVarChar, description)
            keywordsParameterBuilder.AddParameter("@CreatedBy", SqlDbType.Int, createdBy)
            keywordsParameterBuilder.AddParameter("@CreatedDate", SqlDbType.DateTime2, createdDate)
            ' A new row starts with modifier and modified date equal to creator and creation date,
            ' so a never-edited keyword still filters and sorts by modified date.
            keywordsParameterBuilder.AddParameter("@ModifiedBy", SqlDbType.Int, createdBy)
            keywordsParameterBuilder.AddParameter("@ModifiedDate", SqlDbType.DateTime2, createdDate)
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sql.ToString, keywordsParameterBuilder.Build, -1)
            Return newKeywordId
        End Function

#End Region

#Region "Read"

        ''' <summary>
        ''' Gets all keywords
        ''' </summary>
        ''' <returns>A collection of keywords</returns>
        ''' <remarks></remarks>
        Friend Function GetAllKeywords(Optional ByVal name As String = Nothing, _
                                        Optional ByVal createdBy As Long = -1, _
                                        Optional ByVal fromModifiedDate As DateTime = Nothing, _
                                        Optional ByVal toModifiedDate As DateTime = #12/31/9999 11:59:59 PM#) _
                                             As KeywordsDataSet
            ' An optional argument left at its default adds no condition. With all defaults the
            ' query returns every keyword, ordered by lowercased name.
            Dim ds As New KeywordsDataSet
            Dim sql As New Text.StringBuilder
            Dim where As New Text.StringBuilder

            ' Get all keywords
            sql.Append("SELECT u.KEYWORDID,u.NAME,u.DESCRIPTION,")
            sql.Append("u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE FROM X100.KEYWORDS u ")

            Dim parameterBuilder As New ParameterBuilder
            ' The name is wrapped in % and both sides are lowercased, so "ab" matches "Tab" or
            ' "ABC" anywhere in the name regardless of case. An empty string is treated like
            ' Nothing.
            If Not name Is Nothing AndAlso name.Length > 0 Then
                where.Append("LOWER(u.NAME) LIKE LOWER(@Name)")
                where.Append(" AND ")
                parameterBuilder.AddParameter("@Name", SqlDbType.NVarChar, "%" + name + "%")
            End If

            ' -1 is the no-filter sentinel, so a creator id of -1 cannot be searched for.
            If createdBy <> -1 Then
                parameterBuilder.AddParameter("@createdBy", SqlDbType.Int, createdBy)
                where.Append("u.CREATEDBY = @createdBy AND ")
            End If

            ' The default Nothing is DateTime.MinValue. The check compares the formatted text of
            ' the two dates, so any value that prints the same as MinValue counts as unset.
            If fromModifiedDate.ToString <> DateTime.MinValue.ToString Then
                parameterBuilder.AddParameter("@fromModifiedDate", SqlDbType.DateTime2, fromModifiedDate)
                where.Append("u.MODIFIEDDATE >= @fromModifiedDate AND ")
            End If

            ' The upper bound is skipped when its text matches that of the DateTime built from
            ' this tick count. ToString's default format omits fractions of a second, so a value
            ' differing only below a second also counts as unset.
            If toModifiedDate.ToString <> New DateTime(3155378975990000000L).ToString Then
                parameterBuilder.AddParameter("@toModifiedDate", SqlDbType.DateTime2, toModifiedDate)
                where.Append("u.MODIFIEDDATE <= @toModifiedDate AND ")
            End If

            'Delete last AND
            Dim iIndexToLastAnd As Integer = -1
            ' Worked example: name "ab" with createdBy 5 gives "LOWER(u.NAME) LIKE LOWER(@Name)
            ' AND u.CREATEDBY = @createdBy AND ". Cutting the last AND leaves the two conditions
            ' joined by one AND. The name itself travels as a parameter, so the search sees only
            ' the condition text.
            iIndexToLastAnd = where.ToString.LastIndexOf("AND")
            If iIndexToLastAnd <> -1 Then
                where.Remove(iIndexToLastAnd, 3)
            End If
            ' A WHERE clause follows only when at least one condition was added; otherwise the
            ' query is unfiltered.
            If where.ToString <> Nothing And where.ToString <> "" Then
                ' Add into the SQL the WHERE clause
                sql.Append(" WHERE ")
                sql.Append(where.ToString)
            End If
            sql.Append(" ORDER BY lower(u.NAME)")


            ' Search for the keywords
            _dbInterface.GetDataWithParameters(CType(ds, DataSet), ds.KEYWORDS.TableName, sql.ToString, parameterBuilder.Build)
            ' Return the keywords
            Return ds
        End Function

        ''' <summary>
        ''' Any value not listed falls back to name ascending, the same as the default. Columns are
        ''' unqualified because the text is used both inside the subquery over KEYWORDS and on the
        ''' outer derived table.
        ''' </summary>
        Private Function BuildOrderBySql(ByVal selectedSortOrder As Enumerations.SortOrder) As String
            Dim orderBySql As String = ""

            Select Case selectedSortOrder
                Case Enumerations.SortOrder.NameAsc
                    orderBySql = " ORDER BY lower(NAME) Asc "

                Case Enumerations.SortOrder.NameDesc
                    orderBySql = " ORDER BY lower(NAME) Desc "

                Case Enumerations.SortOrder.CreatedDateAsc
                    orderBySql = " ORDER BY CREATEDDATE Asc "

                Case Enumerations.SortOrder.CreatedDateDesc
                    orderBySql = " ORDER BY CREATEDDATE Desc "

                Case Enumerations.SortOrder.ModifiedDateAsc
                    orderBySql = " ORDER BY MODIFIEDDATE Asc "

                Case Enumerations.SortOrder.ModifiedDateDesc
                    orderBySql = " ORDER BY MODIFIEDDATE Desc "

                Case Else
                    orderBySql = " ORDER BY lower(NAME) Asc "

            End Select

            Return orderBySql
        End Function

        ''' <summary>
        ''' Gets a specific page result of keywords
        ''' </summary>
        ''' <returns>A collection of keywords</returns>
        Friend Function GetAllKeywordsPaged(ByVal pageSize As Integer, _
                                            ByVal pageNumber As Integer, _
                                            Optional ByVal selectedSortOrder As Enumerations.SortOrder = Enumerations.SortOrder.NameAsc, _
                                            Optional ByVal name As String = Nothing, _
                                            Optional ByVal createdBy As Long = -1, _
                                            Optional ByVal fromModifiedDate As DateTime = Nothing, _
                                            Optional ByVal toModifiedDate As DateTime = #12/31/9999 11:59:59 PM#) As KeywordsDataSet

            Dim ds As New KeywordsDataSet
            Dim sql As New Text.StringBuilder
            Dim where As New Text.StringBuilder


            sql.Append("SELECT KEYWORDID,NAME,DESCRIPTION,")
            sql.Append("CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE ")
            sql.Append("FROM (SELECT u.KEYWORDID,u.NAME,u.DESCRIPTION,")
            sql.Append("u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE, ")
            ' row_number numbers the filtered rows in the chosen order, and the outer query keeps
            ' only one page of these numbers. Rows tied on the sort column may be numbered in
            ' either order.
            sql.Append("row_number() over (" & BuildOrderBySql(selectedSortOrder) & ") as iRow ")

            sql.Append("FROM X100.KEYWORDS u ")

            Dim parameterBuilder As New ParameterBuilder
            If Not name Is Nothing AndAlso name.Length > 0 Then
                where.Append("LOWER(u.NAME) LIKE LOWER(@Name)")
                where.Append(" AND ")
                parameterBuilder.AddParameter("@Name", SqlDbType.NVarChar, "%" + name + "%")

            End If

            If createdBy <> -1 Then
                parameterBuilder.AddParameter("@createdBy", SqlDbType.Int, createdBy)
                where.Append("u.CREATEDBY = @createdBy AND ")
            End If

            If fromModifiedDate.ToString <> DateTime.MinValue.ToString Then
                parameterBuilder.AddParameter("@fromModifiedDate", SqlDbType.DateTime2, fromModifiedDate)
                where.Append("u.MODIFIEDDATE >= @fromModifiedDate AND ")
            End If

            If toModifiedDate.ToString <> New DateTime(3155378975990000000L).ToString Then
                parameterBuilder.AddParameter("@toModifiedDate", SqlDbType.DateTime2, toModifiedDate)
                where.Append("u.MODIFIEDDATE <= @toModifiedDate AND ")
            End If

            'Delete last AND
            Dim iIndexToLastAnd As Integer = -1
            iIndexToLastAnd = where.ToString.LastIndexOf("AND")
            If iIndexToLastAnd <> -1 Then
                where.Remove(iIndexToLastAnd, 3)
            End If
            If where.ToString <> Nothing And where.ToString <> "" Then
                ' Add into the SQL the WHERE clause
                sql.Append(" WHERE ")
                sql.Append(where.ToString)
            End If

            ' The subquery needs an alias to serve as a derived table. The filter sits inside it,
            ' so the numbering counts only matching rows.
            sql.Append(") as innerQuery ")
            ' Page numbers start at 1. Worked example: pageSize 20 and pageNumber 3 keep iRow
            ' above 40 and at most 60, which are the 41st to 60th keywords. Both numbers are
            ' written into the SQL text rather than passed as parameters.
            If pageNumber = 1 Then
                sql.Append("WHERE iRow <=" & pageSize)

            Else
                sql.Append("WHERE iRow >" & pageSize * (pageNumber - 1) & " AND iRow<=" & pageSize * (pageNumber))
            End If

            ' Row numbers alone do not order the result, so the same ORDER BY is applied again to
            ' return the page in sort order.
            sql.Append(BuildOrderBySql(selectedSortOrder))

            ' Search for the keyword
            _dbInterface.GetDataWithParameters(CType(ds, DataSet), ds.KEYWORDS.TableName, sql.ToString, parameterBuilder.Build)
            ' Return the keyword
            Return ds
        End Function

        Friend Function GetKeyword(ByVal keywordId As Long) As KeywordsDataSet
            Dim ds As New KeywordsDataSet
            Dim sql As New Text.StringBuilder

            ' Get the keyword
            sql.Append("SELECT KEYWORDID,NAME,DESCRIPTION,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE ")
            sql.Append("FROM X100.KEYWORDS WHERE ")
            sql.Append("KEYWORDID = @keywordId")
            ' Add the keywordId sql parameter
            Dim keywordsParameterBuilder As New ParameterBuilder
            ' A zero id is sent as NULL, and KEYWORDID = NULL matches no row, so the KEYWORDS
            ' table comes back empty.
            If keywordId = 0 Then
                keywordsParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, DBNull.Value)
            Else
                keywordsParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, keywordId)
            End If
            _dbInterface.GetDataWithParameters(CType(ds, DataSet), ds.KEYWORDS.TableName, sql.ToString, keywordsParameterBuilder.Build)
            ' Return the keyword
            Return ds
        End Function

        Friend Function GetKeyword(ByVal keywordName As String) As KeywordsDataSet
            Dim ds As New KeywordsDataSet
            Dim sql As New Text.StringBuilder

            ' Get the keyword
            sql.Append("SELECT KEYWORDID,NAME,DESCRIPTION,CREATEDBY,CREATEDDATE,MODIFIEDBY,MODIFIEDDATE ")
            sql.Append("FROM X100.KEYWORDS WHERE ")
            ' The whole name must match by equality, unlike the substring search in
            ' GetAllKeywords; whether case matters depends on the column's collation.
            sql.Append("NAME = @keywordName")
            ' Add the keywordName sql parameter
            Dim keywordsParameterBuilder As New ParameterBuilder
            keywordsParameterBuilder.AddParameter(True, "@keywordName", SqlDbType.NVarChar, keywordName)
            _dbInterface.GetDataWithParameters(CType(ds, DataSet), ds.KEYWORDS.TableName, sql.ToString, keywordsParameterBuilder.Build)
            ' Return the keyword
            Return ds
        End Function

#End Region

#Region "Update"

        Friend Sub UpdateKeyword(ByVal data As KeywordsDataSet)
            Dim sql As String
            sql = "SELECT * FROM X100.KEYWORDS"
            ' The select text names every column of X100.KEYWORDS, and SaveData decides how the
            ' dataset's rows are written back.
            _dbInterface.SaveData(data, data.KEYWORDS.TableName, sql)
        End Sub

#End Region

#Region "Delete"

        ''' <summary>
        ''' Runs on the caller's interface, and a zero id becomes NULL and deletes nothing. Only the
        ''' X100.KEYWORDS row is touched here; GuidedAssayKeywordsAccess removes the keyword's links
        ''' in X100.GUIDEDASSAYKEYWORDS.
        ''' </summary>
        Friend Sub DeleteKeyword(ByVal keywordId As Long, ByVal dbInterface As IDatabaseInterface)
            Dim sql As String
            sql = "DELETE FROM X100.KEYWORDS WHERE KEYWORDID=@keywordId"
            Dim keywordsParameterBuilder As New ParameterBuilder
            If keywordId = 0 Then
                keywordsParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, DBNull.Value)
            Else
                keywordsParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, keywordId)
            End If
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sql, keywordsParameterBuilder.Build, -1)
        End Sub

#End Region

    End Class

End Namespace
