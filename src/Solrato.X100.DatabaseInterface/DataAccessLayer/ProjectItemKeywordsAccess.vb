' Reads and writes rows of X100.PROJECTITEMKEYWORDS, each row linking one keyword id to one
' project item id. Methods that take an IDatabaseInterface argument run their statement through
' ExecuteNonQueryWithParametersNoTransaction on that caller's interface, while the others use the
' instance's own interface made in the constructor. Every id reaches the SQL as a named parameter
' and is never spliced into the text. Both delete-by-keyword methods share GetSqlString, which
' builds the statement and fills the caller's parameter list. The readers fill typed datasets
' through GetDataWithParameters, and IsKeywordAddedToProjectItem reduces a lookup to a Boolean.
Imports System.Text
Imports System.Data.SqlClient
Imports Solrato.X100.DatabaseInterface.DataAccessLayer

Namespace DataAccessLayer
#Region "ProjectItemKeywordsAccess Class"

    ''' <summary>
    ''' Manages the keywords of project items
    ''' </summary>
    Friend Class ProjectItemKeywordsAccess

#Region "Fields"

        ''' <summary>
        ''' Interface used by every method that has no IDatabaseInterface parameter; it is set once
        ''' per instance and never replaced.
        ''' </summary>
        Private _dbInterface As IDatabaseInterface

#End Region

#Region "Constructor"

        Public Sub New()
            ' Each new instance asks the factory for its own interface, so two instances of this
            ' class do not share this field.
            _dbInterface = DatabaseInterface.Create()
        End Sub

#End Region

#Region "Methods"

#Region "Insert Page"

        ''' <summary>
        ''' Add a projectitem to keyword
        ''' </summary>
        ''' <param name="projectItemId">Id of the projectitem</param>
        ''' <param name="keywordId">Id of the keyword</param>
        ''' <param name="dbInterface">Database interface</param>
        Friend Sub AddProjectItemToKeyword(ByVal projectItemId As Long, ByVal keywordId As Long, _
                                            ByVal dbInterface As IDatabaseInterface)
            ' No existence check happens before the insert, so the same pair can be sent twice;
            ' IsKeywordAddedToProjectItem can test the pair first.
            Dim sqlString As New System.Text.StringBuilder
            Dim paramProjectItemID As New SqlParameter
            Dim paramKeywordID As New SqlParameter
            Dim parameters As New ArrayList

            sqlString.Append("INSERT INTO X100.PROJECTITEMKEYWORDS ")
            sqlString.Append("(KEYWORDID,PROJECTITEMID) ")
            sqlString.Append("VALUES(@keywordId, @projectItemId)")

            ' ParameterName must match the placeholder in the SQL text exactly, including the @
            ' sign, or the statement has an unbound variable.
            With paramKeywordID
                .IsNullable = False
                .ParameterName = "@keywordId"
                .SqlDbType = SqlDbType.Float
                .Value = keywordId
            End With

            With paramProjectItemID
                .IsNullable = False
                .ParameterName = "@projectItemId"
                .SqlDbType = SqlDbType.Float
                .Value = projectItemId
            End With

            With parameters
                .Add(paramKeywordID)
                .Add(paramProjectItemID)
            End With

            ' The caller's interface is used here, not _dbInterface, so the insert runs on
            ' whatever that interface holds; the final -1 is passed through unchanged.
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sqlString.ToString, parameters, -1)
        End Sub


#End Region

#Region "Remove Page"

        ''' <summary>
        ''' Removes a projectitem from keyword
        ''' </summary>
        ''' <param name="projectItemId">Id of the projectitem</param>
        ''' <param name="keywordId">Id of the keyword</param>
        Friend Sub RemoveProjectItemFromKeyword(ByVal projectItemId As Long, ByVal keywordId As Long)

            ' Only the row matching both ids is deleted; if none matches, the DELETE touches zero
            ' rows and the method returns normally, since it reports no count.
            Dim sqlString As New System.Text.StringBuilder
            Dim paramProjectItemID As New SqlParameter
            Dim paramKeywordID As New SqlParameter
            Dim parameters As New ArrayList

            sqlString.Append("DELETE FROM X100.PROJECTITEMKEYWORDS ")
            sqlString.Append("WHERE KEYWORDID=@keywordId AND PROJECTITEMID=@projectItemId")

            With paramKeywordID
                .IsNullable = False
                .ParameterName = "@keywordId"
                .SqlDbType = SqlDbType.Float
                .Value = keywordId
            End With

            With paramProjectItemID
                .IsNullable = False
                .ParameterName = "@projectItemId"
                .SqlDbType = SqlDbType.Float
                .Value = projectItemId
            End With

            With parameters
                .Add(paramKeywordID)
                .Add(paramProjectItemID)
            End With

            ' Runs on the instance interface through ExecuteNonQueryWithParameters, unlike the
            ' variants that take an interface and call the NoTransaction method.
            _dbInterface.ExecuteNonQueryWithParameters(sqlString.ToString, parameters)

        End Sub

        ''' <summary>
        ''' Remove a projectitem from all it's keywords
        ''' </summary>
        ''' <param name="projectItemId">Id of the Projectitem</param>
        Friend Sub RemoveProjectItemFromAllKeywords(ByVal projectItemId As Long)

            ' Deletes every keyword link of one item; the keywords themselves stay in
            ' X100.KEYWORDS, and an item with no links deletes nothing.
            Dim sqlString As New System.Text.StringBuilder
            Dim paramProjectItemID As New SqlParameter
            Dim parameters As New ArrayList

            sqlString.Append("DELETE FROM X100.PROJECTITEMKEYWORDS ")
            sqlString.Append("WHERE PROJECTITEMID=@projectItemId")

            With paramProjectItemID
                .IsNullable = False
                .ParameterName = "@projectItemId"
                .SqlDbType = SqlDbType.Float
                .Value = projectItemId
            End With

            With parameters
                .Add(paramProjectItemID)
            End With

            _dbInterface.ExecuteNonQueryWithParameters(sqlString.ToString, parameters)

        End Sub

        ''' <summary>
        ''' Remove a projectitem from all it's keywords with no transaction
        ''' </summary>
        ''' <param name="projectItemId">Id of the Projectitem</param>
        ''' <param name="dbInterface">Database interface</param>
        Friend Sub RemoveProjectItemFromAllKeywordsNoTransaction(ByVal projectItemId As Long, ByVal dbInterface As IDatabaseInterface)

            ' Same DELETE as RemoveProjectItemFromAllKeywords, sent through the caller's interface
            ' so it can run alongside that caller's other NoTransaction statements.
            Dim sqlString As New System.Text.StringBuilder
            Dim paramProjectItemID As New SqlParameter
            Dim parameters As New ArrayList

            sqlString.Append("DELETE FROM X100.PROJECTITEMKEYWORDS ")
            sqlString.Append("WHERE PROJECTITEMID=@projectItemId")

            With paramProjectItemID
                .IsNullable = False
                .ParameterName = "@projectItemId"
                .SqlDbType = SqlDbType.Float
                .Value = projectItemId
            End With

            With parameters
                .Add(paramProjectItemID)
            End With

            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sqlString.ToString, parameters, -1)

        End Sub

        ''' <summary>
        ''' Remove a keyword from all it's projectitems
        ''' </summary>
        ''' <param name="keywordId">Id of the keyword</param>
        Friend Sub RemoveKeywordFromAllProjectItem(ByVal keywordId As Long)

            ' Left as Nothing on purpose; GetSqlString assigns a new list to it through its ByRef
            ' parameter before the execute call reads it.
            Dim parameters As ArrayList = Nothing

            Dim sqlString As StringBuilder = GetSqlString(keywordId, parameters)

            _dbInterface.ExecuteNonQueryWithParameters(sqlString.ToString, parameters)

        End Sub

        Private Function GetSqlString(ByVal keywordId As Long, ByRef parameters As ArrayList) As StringBuilder

            Dim sqlString As New StringBuilder
            Dim paramKeywordID As New SqlParameter

            ' A fresh list replaces whatever the caller passed in, so entries from an earlier call
            ' are never sent again.
            parameters = New ArrayList

            sqlString.Append("DELETE FROM X100.PROJECTITEMKEYWORDS ")
            sqlString.Append("WHERE KEYWORDID=@keywordId")

            With paramKeywordID
                .IsNullable = False
                .ParameterName = "@keywordId"
                .SqlDbType = SqlDbType.Float
                .Value = keywordId
            End With

            With parameters
                .Add(paramKeywordID)
            End With

            Return sqlString

        End Function

        ''' <summary>
        ''' Remove a keyword from all it's projectitems
        ''' </summary>
        ''' <param name="keywordId">Id of the keyword</param>
        ''' <param name="dbInterface">Database interface</param>
        Friend Sub RemoveKeywordFromAllProjectItemNoTransaction(ByVal keywordId As Long, ByVal dbInterface As IDatabaseInterface)

            ' Filled by GetSqlString; the statement is identical to
            ' RemoveKeywordFromAllProjectItem and only the executing interface differs.
            Dim parameters As ArrayList = Nothing
            Dim sqlString As StringBuilder

            sqlString = GetSqlString(keywordId, parameters)

            ' Goes through the caller's interface with -1, as the other NoTransaction methods here
            ' do.
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sqlString.ToString, parameters, -1)
        End Sub
#End Region

#Region "Get Page"

        ''' <summary>
        ''' Get all projectitems that belongs to a keyword
        ''' </summary>
        ''' <param name="keywordId">Id of keyword</param>
        ''' <returns>projectitemdataset</returns>
        Friend Function GetAllProjectItemsKeywordBelongsTo(ByVal keywordId As Long) As ProjectItemDataSetNoLob

            ' Returns one row per item linked to the keyword, with the creator's FULLNAME added as
            ' USERFULLNAME.
            Dim sqlString As New System.Text.StringBuilder
            Dim paramKeywordID As New SqlParameter
            Dim parameters As New ArrayList
            Dim projectItems As New ProjectItemDataSetNoLob

            ' The inner join on X100.SOLRATOUSER leaves out items whose CREATEDBY has no user
            ' row. The row count can therefore be lower than the number of links.
            sqlString.Append("SELECT u.PROJECTITEMID,u.PROJECTID,u.NAME,u.TYPE,u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE,u.RESULTS,b.FULLNAME as USERFULLNAME ")
            ' Items come from PROJECTITEM aliased u; b and g are the user and link tables joined
            ' below.
            sqlString.Append("FROM X100.PROJECTITEM u ")
            sqlString.Append("JOIN X100.SOLRATOUSER b ON u.CREATEDBY=b.USERID ")
            sqlString.Append("JOIN X100.PROJECTITEMKEYWORDS g ON g.PROJECTITEMID=u.PROJECTITEMID ")
            sqlString.Append("WHERE g.KEYWORDID=@keywordId")

            With paramKeywordID
                .IsNullable = False
                .ParameterName = "@keywordId"
                .SqlDbType = SqlDbType.Float
                .Value = keywordId
            End With

            parameters.Add(paramKeywordID)

            ' Rows land in the dataset's PROJECTITEM table; a keyword with no links gives a
            ' dataset whose table is empty, not Nothing.
            _dbInterface.GetDataWithParameters(projectItems, projectItems.PROJECTITEM.TableName, sqlString.ToString, parameters)

            Return projectItems

        End Function

        ''' <summary>
        ''' Get all keywords that a projectitem belong to
        ''' </summary>
        ''' <param name="projectItemId">Id of projectitem</param>
        ''' <returns>keywordsdataset</returns>
        Friend Function GetAllKeywordsProjectItemBelongsTo(ByVal projectItemId As Long) As KeywordsDataSet

            ' Plain inner join with the link table, so each link of the item yields one keyword
            ' row and an item with no links yields an empty KEYWORDS table.
            Dim sqlString As New System.Text.StringBuilder
            Dim paramProjectItemID As New SqlParameter
            Dim parameters As New ArrayList
            Dim kwds As New KeywordsDataSet

            sqlString.Append("SELECT u.KEYWORDID,u.NAME,u.DESCRIPTION,u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE ")
            sqlString.Append("FROM X100.KEYWORDS u ")
            sqlString.Append("JOIN X100.PROJECTITEMKEYWORDS g ON g.KEYWORDID=u.KEYWORDID ")
            sqlString.Append("WHERE g.PROJECTITEMID=@projectItemId")

            With paramProjectItemID
                .IsNullable = False
                .ParameterName = "@projectItemId"
                .SqlDbType = SqlDbType.Float
                .Value = projectItemId
            End With

            parameters.Add(paramProjectItemID)

            ' The table name comes from the typed dataset itself, so the filled table is the one
            ' callers read as kwds.KEYWORDS.
            _dbInterface.GetDataWithParameters(kwds, kwds.KEYWORDS.TableName, sqlString.ToString, parameters)

            Return kwds

        End Function

        ''' <summary>
        ''' Find out if a keyword is added to a project item
        ''' </summary>
        ''' <param name="projectItemId">Id of project item </param>
        ''' <param name="keywordId">Id of the keyword</param>
        ''' <returns>True or False</returns>
        Friend Function IsKeywordAddedToProjectItem(ByVal projectItemId As Long, ByVal keywordId As Long) As Boolean
            ' An untyped DataSet is enough here because only the row count is read afterwards.
            Dim ds As New DataSet
            Dim sqlString As New System.Text.StringBuilder

            sqlString.Append("SELECT g.PROJECTITEMID,g.KEYWORDID ")
            sqlString.Append("FROM X100.PROJECTITEMKEYWORDS g ")
            sqlString.Append("WHERE g.PROJECTITEMID=@projectItemId AND g.KEYWORDID=@keywordId")

            Dim paramBuilder As New ParameterBuilder

            'Add parameters
            paramBuilder.AddParameter(False, "@projectItemId", SqlDbType.Int, projectItemId)
            ' Parameters are built by ParameterBuilder here instead of hand-made SqlParameter
            ' objects; the first argument False is the same not-nullable flag the other methods
            ' set.
            paramBuilder.AddParameter(False, "@keywordId", SqlDbType.Int, keywordId)

            ' The table name "KEYWORDMAP" must match the one read on the next step, or the Tables
            ' lookup finds no table.
            _dbInterface.GetDataWithParameters(ds, "KEYWORDMAP", sqlString.ToString, paramBuilder.Build)

            ' Any row count above zero means linked; if the pair were stored twice the count would
            ' be 2 and the result still True.
            If ds.Tables("KEYWORDMAP").Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

#End Region

    End Class

#End Region

End Namespace
