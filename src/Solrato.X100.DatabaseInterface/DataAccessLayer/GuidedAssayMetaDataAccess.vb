' Stores and reads key/value metadata rows for a guided assay in X100.GUIDEDASSAYMETADATA. Each
' insert takes its id from the X100.SGUIDEDASSAYMETADATAID sequence and keeps it on this instance.
' As a result, GetLatestGuidedAssayMetaDataID called on the same object after
' CreateGuidedAssayMetaData returns that row's id. The create, id and delete methods run on the
' IDatabaseInterface the caller passes in. The lookups by guided assay or by key use the
' instance's own interface from DatabaseInterface.Create.
Namespace DataAccessLayer

    Friend Class GuidedAssayMetaDataAccess

#Region "Variables"
        Private _dbInterface As IDatabaseInterface
        ''' <summary>
        ''' The id CreateGuidedAssayMetaData drew last, returned by GetLatestGuidedAssayMetaDataID.
        ''' </summary>
        Private _lastGuidedAssayMetaDataId As Long
#End Region

#Region "Constructors"

        Public Sub New()
            _dbInterface = DatabaseInterface.Create
        End Sub

#End Region

#Region "Create"

        ''' <summary>
        ''' Both the sequence read and the insert run on the caller's interface. A Nothing value is
        ''' stored as NULL. The key and gaID are passed exactly as given, with no zero-to-NULL
        ''' mapping.
        ''' </summary>
        Friend Sub CreateGuidedAssayMetaData(ByVal gaID As Long, ByVal key As String, ByVal value As String, ByVal dbInterface As IDatabaseInterface)
            Dim sql As String
            ' The id is drawn from the sequence before the insert and kept for
            ' GetLatestGuidedAssayMetaDataID, so it is this row's even while other sessions insert.
            Dim idData As New DataSet
            dbInterface.GetDataNoTransaction(idData, "SGUIDEDASSAYMETADATAID", "SELECT NEXT VALUE FOR X100.SGUIDEDASSAYMETADATAID")
            ' Each call overwrites this field, so after two inserts on this instance only the
            ' second id is kept.
            _lastGuidedAssayMetaDataId = CLng(idData.Tables("SGUIDEDASSAYMETADATAID").Rows(0).Item(0))
            sql = "INSERT INTO X100.GUIDEDASSAYMETADATA (GUIDEDASSAYMETADATAID,GAID,[KEY],VALUE) VALUES(@GuidedAssayMetaDataId,@GAId,@Key,@Value)"

            Dim parameterBuilder As New ParameterBuilder
            parameterBuilder.AddParameter("@GuidedAssayMetaDataId", SqlDbType.BigInt, _lastGuidedAssayMetaDataId)
            parameterBuilder.AddParameter(True, "@GAId", SqlDbType.Int, gaID)
            parameterBuilder.AddParameter("@Key", SqlDbType.NVarChar, key)
            If value Is Nothing Then
                parameterBuilder.AddParameter("@Value", SqlDbType.NVarChar, DBNull.Value)
            Else
                parameterBuilder.AddParameter("@Value", SqlDbType.NVarChar, value)
            End If
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sql, parameterBuilder.Build, -1)
        End Sub

#End Region

#Region "Read"

        Friend Function GetLatestGuidedAssayMetaDataID(ByVal dbInterface As IDatabaseInterface) As Long
            Dim ds As New DataSet
            Dim sql As String
            ' After an insert on this instance, the id that insert drew.
            If _lastGuidedAssayMetaDataId <> 0 Then
                Return _lastGuidedAssayMetaDataId
            End If
            sql = "SELECT Current_Value from sys.sequences Where name= 'SGUIDEDASSAYMETADATAID'"
            dbInterface.GetDataNoTransaction(ds, "SGUIDEDASSAYMETADATAID", sql)
            Return CInt(ds.Tables("SGUIDEDASSAYMETADATAID").Rows(0)(0))
        End Function

        Friend Sub DeleteAllGuidedAssayMetaDataForAGuidedAssayNoTransaction(ByVal gaID As Long, ByVal dbInterface As IDatabaseInterface)
            Dim sql As String
            sql = "DELETE FROM X100.GUIDEDASSAYMETADATA WHERE GAID=@gaId"
            Dim parameterBuilder As New ParameterBuilder
            ' A zero id is sent as NULL. GAID=NULL matches no row under SQL's default null
            ' comparison, so nothing is deleted.
            If gaID = 0 Then
                parameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, DBNull.Value)
            Else
                parameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaID)
            End If
            dbInterface.ExecuteNonQueryWithParametersNoTransaction(sql, parameterBuilder.Build, -1)
        End Sub

        Friend Function GetDistinctValues(ByVal key As String) As ArrayList
            Dim sql As String
            ' GROUP BY returns each distinct value once for the given key, and rows whose value is
            ' NULL are left out.
            sql = "SELECT VALUE FROM X100.GUIDEDASSAYMETADATA WHERE [KEY]=@key And VALUE is not null GROUP BY VALUE"

            Dim parameterBuilder As New ParameterBuilder
            parameterBuilder.AddParameter(True, "@key", SqlDbType.NVarChar, key)

            Return _dbInterface.GetDataDistinctArrayListWithParameters(sql, parameterBuilder.Build)
        End Function

        Friend Function GetMetaDataForGuidedAssay(ByVal gaId As Long) As GuidedAssayMetaDataDataSet
            Dim ds As New GuidedAssayMetaDataDataSet
            Dim sql As String
            sql = "SELECT GUIDEDASSAYMETADATAID,GAID,[KEY],VALUE FROM X100.GUIDEDASSAYMETADATA WHERE GAID=@gaId"
            Dim parameterBuilder As New ParameterBuilder
            ' As in the delete, a zero id becomes NULL, so the returned GUIDEDASSAYMETADATA table
            ' is empty.
            If gaId = 0 Then
                parameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, DBNull.Value)
            Else
                parameterBuilder.AddParameter(True, "@gaId", SqlDbType.Int, gaId)
            End If
            _dbInterface.GetDataWithParameters(CType(ds, DataSet), ds.GUIDEDASSAYMETADATA.TableName, sql, parameterBuilder.Build)
            Return ds
        End Function

#End Region

    End Class

End Namespace
