Namespace DataAccessLayer

    ''' <summary>
    ''' Reads and writes the GUIDEDASSAYKEYWORDS link table, which holds one row per keyword and
    ''' guided assay pair. Methods without a dbInterface argument run on the interface created in
    ''' the constructor. The NoTransaction variants and AddGuidedAssayToKeyword run on the interface
    ''' the caller passes in.
    ''' </summary>
    Friend Class GuidedAssayKeywordsAccess

#Region "Variables"
        Private _dbInterface As IDatabaseInterface
#End Region

#Region "Constructors"

        Public Sub New()
            _dbInterface = DatabaseInterface.Create
        End Sub

#End Region

#Region "Create"

        ''' <summary>
        ''' Adds a Guided Assay to a keyword
        ''' </summary>
        ''' <param name="gaId">The ID of the Guided Assay</param>
        ''' <param name="keywordId">The ID of the keyword</param>
        ''' <param name="dbInterface">The db interface</param>
        ''' <remarks></remarks>
        Friend Sub AddGuidedAssayToKeyword(ByVal gaId As Long, ByVal keywordId As Long, ByVal dbInterface As IDatabaseInterface)
            ' This method does not check for an existing pair. Call IsKeywordAddedToGuidedAssay
            ' first if the same link must not be stored twice.
            Dim sql As New Text.StringBuilder
            sql.Append("INSERT INTO X100.GUIDEDASSAYKEYWORDS ")
            sql.Append("(KEYWORDID,GAID) ")
            sql.Append("VALUES(@keywordId, @gaId)")

            Dim keywordParameterBuilder As New ParameterBuilder
            ' An ID of 0 is sent as NULL rather than 0. The insert then writes NULL into that
            ' column, or fails if the column rejects NULL.
            If keywordId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, keywordId)
            End If

            If gaId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sql.ToString, keywordParameterBuilder.Build, -1)
        End Sub

#End Region

#Region "Delete"

        ''' <summary>
        ''' Deletes only the link for this one pair; the keyword row and the guided assay row stay.
        ''' </summary>
        Friend Sub RemoveGuidedAssayFromKeyword(ByVal gaId As Long, ByVal keywordId As Long)
            Dim sql As New Text.StringBuilder
            sql.Append("DELETE FROM X100.GUIDEDASSAYKEYWORDS ")
            sql.Append("WHERE KEYWORDID=@keywordId AND GAID=@gaId")

            Dim keywordParameterBuilder As New ParameterBuilder
            ' As in the insert, 0 becomes NULL. NULL equals nothing in a SQL comparison, so a 0 ID
            ' deletes no rows.
            If keywordId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, keywordId)
            End If
            If gaId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If
            _dbInterface.ExecuteNonQueryWithParameters(sql.ToString, keywordParameterBuilder.Build)
        End Sub

        ''' <summary>
        ''' Removes a Guided Assay from all keywords
        ''' </summary>
        ''' <param name="gaId">The ID of the guided assay</param>
        ''' <remarks></remarks>
        Friend Sub RemoveGuidedAssaysFromAllKeywords(ByVal gaId As Long)
            ' Removes every link of this guided assay and leaves the keywords themselves in
            ' X100.KEYWORDS. A gaId of 0 becomes NULL and deletes nothing.
            Dim sql As New Text.StringBuilder
            sql.Append("DELETE FROM X100.GUIDEDASSAYKEYWORDS ")
            sql.Append("WHERE GAID=@gaId")

            Dim keywordParameterBuilder As New ParameterBuilder
            If gaId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If
            _dbInterface.ExecuteNonQueryWithParameters(sql.ToString, keywordParameterBuilder.Build)
        End Sub

        ''' <summary>
        ''' Removes a Guided Assay from all keywords
        ''' </summary>
        ''' <param name="gaId">The ID of the guided assay</param>
        ''' <remarks></remarks>
        Friend Sub RemoveGuidedAssaysFromAllKeywordsNoTransaction(ByVal gaId As Long, ByVal dbInterface As IDatabaseInterface)
            ' Same delete as RemoveGuidedAssaysFromAllKeywords, but on the caller's interface, so
            ' it runs alongside the caller's other statements on that interface.
            Dim sql As New Text.StringBuilder
            sql.Append("DELETE FROM X100.GUIDEDASSAYKEYWORDS ")
            sql.Append("WHERE GAID=@gaId")

            Dim keywordParameterBuilder As New ParameterBuilder
            If gaId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sql.ToString, keywordParameterBuilder.Build, -1)
        End Sub

        ''' <summary>
        ''' Removes a keyword from all guided assays
        ''' </summary>
        ''' <param name="keywordId">The ID of the keyword</param>
        ''' <remarks></remarks>
        Friend Sub RemoveKeywordFromAllGuidedAssay(ByVal keywordId As Long)
            ' Removes every link of this keyword and leaves the guided assays in X100.GA. A
            ' keywordId of 0 becomes NULL and deletes nothing.
            Dim sql As New Text.StringBuilder
            sql.Append("DELETE FROM X100.GUIDEDASSAYKEYWORDS ")
            sql.Append("WHERE KEYWORDID=@keywordId")

            Dim keywordParameterBuilder As New ParameterBuilder
            If keywordId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, keywordId)
            End If
            _dbInterface.ExecuteNonQueryWithParameters(sql.ToString, keywordParameterBuilder.Build)
        End Sub

        ''' <summary>
        ''' Removes a keyword from all guided assays
        ''' </summary>
        ''' <param name="keywordId">The ID of the keyword</param>
        ''' <remarks></remarks>
        Friend Sub RemoveKeywordFromAllGuidedAssayNoTransaction(ByVal keywordId As Long, ByVal dbInterface As IDatabaseInterface)
            ' Same delete as RemoveKeywordFromAllGuidedAssay, run on the caller's interface.
            Dim sql As New Text.StringBuilder
            sql.Append("DELETE FROM X100.GUIDEDASSAYKEYWORDS ")
            sql.Append("WHERE KEYWORDID=@keywordId")

            Dim keywordParameterBuilder As New ParameterBuilder
            If keywordId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, keywordId)
            End If
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sql.ToString, keywordParameterBuilder.Build, -1)
        End Sub

#End Region

#Region "Read"

        ''' <summary>
        ''' Gets all Guided Assays a keyword belongs to
        ''' </summary>
        ''' <param name="keywordId">The ID of the keyword</param>
        ''' <returns>A dataset containing the guided assays</returns>
        ''' <remarks></remarks>
        Friend Function GetAllGuidedAssaysKeywordBelongsTo(ByVal keywordId As Long) As GaDataSet
            ' Get all guided assays a keyword belongs to
            Dim ds As New GaDataSet
            Dim sql As New Text.StringBuilder
            ' The join returns one GA row per link, so a pair stored twice lists the same guided
            ' assay twice.
            sql.Append("SELECT u.GAID,u.PROJECTID,u.NAME,u.DESCRIPTION,u.PURPOSE,u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE,u.PROPERTIES,u.RESULTS ")
            sql.Append("FROM X100.GA u ")
            sql.Append("JOIN X100.GUIDEDASSAYKEYWORDS g ON g.GAID=u.GAID ")
            sql.Append("WHERE g.KEYWORDID=@keywordId")

            Dim keywordParameterBuilder As New ParameterBuilder
            ' A 0 ID becomes NULL, so the result is an empty dataset, not an error.
            If keywordId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, keywordId)
            End If
            ' Fills the GA table of the typed dataset, so the selected columns must match that
            ' table's columns.
            _dbInterface.GetDataWithParameters(CType(ds, DataSet), ds.GA.TableName, sql.ToString, keywordParameterBuilder.Build)
            Return ds
        End Function

        ''' <summary>
        ''' Gets all keywrds a guided assay belongs to
        ''' </summary>
        ''' <param name="gaId">The ID of the guided assay</param>
        ''' <returns>A dataset containing the keywords</returns>
        ''' <remarks></remarks>
        Friend Function GetAllKeywordsGuidedAssayBelongsTo(ByVal gaId As Long) As KeywordsDataSet
            ' Get all keywrds a guided assay belongs to
            Dim ds As New KeywordsDataSet
            Dim sql As New Text.StringBuilder
            ' Columns must match the KEYWORDS table of the typed dataset; as above, a 0 gaId gives
            ' no rows.
            sql.Append("SELECT u.KEYWORDID,u.NAME,u.DESCRIPTION,u.CREATEDBY,u.CREATEDDATE,u.MODIFIEDBY,u.MODIFIEDDATE ")
            sql.Append("FROM X100.KEYWORDS u ")
            sql.Append("JOIN X100.GUIDEDASSAYKEYWORDS g ON g.KEYWORDID=u.KEYWORDID ")
            sql.Append("WHERE g.GAID=@gaId")

            Dim keywordParameterBuilder As New ParameterBuilder
            If gaId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If
            _dbInterface.GetDataWithParameters(CType(ds, DataSet), ds.KEYWORDS.TableName, sql.ToString, keywordParameterBuilder.Build)
            Return ds
        End Function

        ''' <summary>
        ''' Determines if a keyword is added to a Guided Assay
        ''' </summary>
        ''' <param name="gaId">The ID of the guided assay</param>
        ''' <param name="keywordId">The ID of the keyword</param>
        ''' <returns>True if the keyword is added to the guided assay, false if not</returns>
        ''' <remarks></remarks>
        Friend Function IsKeywordAddedToGuidedAssay(ByVal gaId As Long, ByVal keywordId As Long) As Boolean
            Dim ds As New DataSet
            Dim sql As New Text.StringBuilder
            sql.Append("SELECT g.KEYWORDID,g.GAID ")
            sql.Append("FROM X100.GUIDEDASSAYKEYWORDS g ")
            sql.Append("WHERE g.KEYWORDID=@keywordId AND g.GAID=@gaId")

            Dim keywordParameterBuilder As New ParameterBuilder
            If keywordId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@keywordId", SqlDbType.Int, keywordId)
            End If
            If gaId = 0 Then
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, DBNull.Value)
            Else
                keywordParameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If
            ' KEYWORDMAP is only the local name of the table filled here; the check below reads it
            ' back by that name.
            _dbInterface.GetDataWithParameters(ds, "KEYWORDMAP", sql.ToString, keywordParameterBuilder.Build)
            ' Check if the KEYWORDMAP table has at least one row
            If ds.Tables("KEYWORDMAP").Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

    End Class

End Namespace
