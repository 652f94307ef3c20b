Imports System.Text

Namespace DataAccessLayer
''' <summary>
''' Reads and writes X100.SOLRATOUSER. User ids come from the X100.SUSERID sequence.
''' </summary>
Friend Class UserAccess

    ''' <summary>
    ''' Used by the methods that take no dbInterface argument; CreateUser and
    ''' DeleteUserNoTransaction run on the interface the caller passes instead.
    ''' </summary>
    Private _dbInterface As IDatabaseInterface

    ''' <summary>
    ''' Each instance asks DatabaseInterface.Create for its interface once, at construction.
    ''' </summary>
    Sub New()
        _dbInterface = Solrato.X100.DatabaseInterface.DataAccessLayer.DatabaseInterface.Create()
    End Sub

    ''' <summary>
    ''' The new id is fetched before the insert and written explicitly, so the caller gets the row's
    ''' key without reading it back. If the sequence yields 42, the row is stored with USERID 42 and
    ''' 42 is returned. Both statements use the NoTransaction calls on the given interface.
    ''' </summary>
    Friend Function CreateUser(ByVal name As String, ByVal fullName As String, ByVal dbInterface As IDatabaseInterface) As Int64
        Dim userId As Int64

        Dim userIDDS As New DataSet
        dbInterface.GetDataNoTransaction(userIDDS, "SUSERID", "SELECT NEXT VALUE FOR X100.SUSERID")
        ' NEXT VALUE FOR returns a single row, read as Rows(0). Convert.ToInt64 accepts whatever
        ' numeric type that value comes back as.
        userId = Convert.ToInt64(userIDDS.Tables("SUSERID").Rows(0)(0))

        Dim aSQLString As New StringBuilder
        With aSQLString
            .Append("INSERT INTO X100.SOLRATOUSER ")
            .Append("(USERID,NAME,FULLNAME) ")
            .Append("VALUES(@userId,@Name,@FullName)")
        End With

        Dim aParameterBuilder As New ParameterBuilder
        aParameterBuilder.AddParameter(False, "@userId", SqlDbType.Int, userId)
        aParameterBuilder.AddParameter("@Name", SqlDbType.NVarChar, name)
        aParameterBuilder.AddParameter("@FullName", SqlDbType.NVarChar, fullName)

        ' If this insert throws, the sequence number drawn above stays consumed and is not handed
        ' out again.
        dbInterface.ExecuteNonQueryWithParametersNoTransaction(aSQLString.ToString(), aParameterBuilder.Build())

        Return userId
    End Function

    ''' <summary>
    ''' Sorting by the lowered NAME makes the order ignore case.
    ''' </summary>
    Friend Function GetAllUsers() As UserDataSet
        Dim aDataSet As New UserDataSet
        Dim aSQLString As New StringBuilder
        aSQLString.Append("SELECT USERID,NAME,FULLNAME FROM X100.SOLRATOUSER ORDER BY lower(NAME)")
        _dbInterface.GetData(aDataSet, _
                             aDataSet.USER.TableName, _
                             aSQLString.ToString())

        Return aDataSet
    End Function

    ''' <summary>
    ''' Both sides are lowered, so the lookup ignores case, and names that differ only in case all
    ''' come back.
    ''' </summary>
    Friend Function GetUser(ByVal name As String) As UserDataSet
        Dim aDataSet As New UserDataSet
        Dim aSQLString As New StringBuilder

        Dim aParameterBuilder As New ParameterBuilder
        aParameterBuilder.AddParameter("@Name", SqlDbType.NVarChar, name)

        With aSQLString
            .Append("SELECT USERID,NAME,FULLNAME ")
            .Append("FROM X100.SOLRATOUSER WHERE ")
            .Append("LOWER(NAME) = LOWER(@Name)")
        End With

        _dbInterface.GetDataWithParameters(aDataSet, _
                                          aDataSet.USER.TableName, _
                                          aSQLString.ToString(), aParameterBuilder.Build())

        Return aDataSet
    End Function

    ''' <summary>
    ''' Matches on the key alone, so unlike the name lookup no case handling is involved.
    ''' </summary>
    Friend Function GetUser(ByVal userId As System.Int64) As UserDataSet
        Dim aDataSet As New UserDataSet
        Dim aSQLString As New StringBuilder
        With aSQLString
            .Append("SELECT USERID,NAME,FULLNAME ")
            .Append("FROM X100.SOLRATOUSER WHERE ")
            .Append("USERID = @userId")
        End With

        Dim aParameterBuilder As New ParameterBuilder
        aParameterBuilder.AddParameter(False, "@userId", SqlDbType.Int, userId)

        _dbInterface.GetDataWithParameters(aDataSet, _
                                           aDataSet.USER.TableName, _
                                           aSQLString.ToString(), aParameterBuilder.Build)

        Return aDataSet
    End Function

    ''' <summary>
    ''' Once the delete succeeds, this user's events drop out of the GetSystemEvents results,
    ''' because those queries inner-join on SOLRATOUSER.
    ''' </summary>
    Friend Sub DeleteUser(ByVal userId As Int64)
        Dim aSQLString As String
        Dim aParameterBuilder As New ParameterBuilder

        aSQLString = "DELETE FROM X100.SOLRATOUSER WHERE USERID=@userId"

        aParameterBuilder.AddParameter(False, "@userId", SqlDbType.Int, userId)

        ' Runs on this instance's own interface through the transactional call, unlike
        ' DeleteUserNoTransaction.
        _dbInterface.ExecuteNonQueryWithParameters(aSQLString, aParameterBuilder.Build)
    End Sub

    ''' <summary>
    ''' Issues the same DELETE as DeleteUser, but through the caller's interface with the
    ''' NoTransaction call. It can then sit beside other NoTransaction calls, such as CreateUser, on
    ''' that interface.
    ''' </summary>
    Friend Sub DeleteUserNoTransaction(ByVal userId As Int64, ByVal dbInterface As IDatabaseInterface)
        Dim aSQLString As String
        Dim aParameterBuilder As New ParameterBuilder

        aSQLString = "DELETE FROM X100.SOLRATOUSER WHERE USERID=@userId"

        aParameterBuilder.AddParameter(False, "@userId", SqlDbType.Int, userId)

        dbInterface.ExecuteNonQueryWithParametersNoTransaction(aSQLString, aParameterBuilder.Build)
    End Sub

    Friend Sub UpdateUser(ByVal data As UserDataSet)
        Dim aSQLString As String

        aSQLString = "SELECT * FROM X100.SOLRATOUSER"

        _dbInterface.SaveData(data, data.USER.TableName, aSQLString)
    End Sub


    ''' <summary>
    ''' Convert.ToBoolean turns a Nothing result into False, and a DBNull result throws
    ''' InvalidCastException. Any nonzero numeric result counts as True.
    ''' </summary>
    Friend Function IsUserAdministrator() As Boolean

        ' The procedure is called with no parameters, and its single returned value alone decides
        ' the answer.
        Const sqlString As String = "[dbo].[Is_SID_Administrator]"

        Dim result As Object
        result = _dbInterface.ExecuteStoredProcedureWithResult(sqlString)

        Return Convert.ToBoolean(result)

    End Function

End Class
End Namespace
