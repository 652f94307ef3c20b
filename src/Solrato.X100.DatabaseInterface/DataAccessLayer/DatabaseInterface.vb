Imports System.Data.SqlClient

Namespace DataAccessLayer
    ''' <summary>
    ''' Methods without NoTransaction in their name open the connection and close it again, in
    ''' Finally where they use Try. The NoTransaction methods use the connection as they find it,
    ''' normally opened by BeginTransaction and closed by CommitTransaction or RollbackTransaction.
    ''' </summary>
    Public Class DatabaseInterface : Implements IDatabaseInterface

#Region "Fields"
        ''' <summary>
        ''' One connection serves every call on this instance.
        ''' </summary>
        Private _connection As New SqlConnection()
        Private _connectionString As String
        ''' <summary>
        ''' This is set by BeginTransaction. While a transaction is pending, SqlClient rejects
        ''' commands on the connection unless their Transaction is set, so the NoTransaction methods
        ''' pass this field.
        ''' </summary>
        Private _dbTransaction As SqlTransaction
#End Region

#Region "Constructor"
        ''' <summary>
        ''' The constructors are private, so instances come only from Create or CreateFromLogon. The
        ''' connection string is read once, here, at construction.
        ''' </summary>
        Private Sub New()
            _connectionString = ConnectionStringHandler.Instance.ConnectionString
        End Sub

        Private Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub

#End Region

#Region "Properties"

        Public Property Connection() As System.Data.SqlClient.SqlConnection Implements IDatabaseInterface.Connection
            Get
                Return _connection
            End Get

            Set(ByVal value As System.Data.SqlClient.SqlConnection)
            End Set
        End Property

#End Region

#Region "Methods"

        Friend Shared Function Create() As IDatabaseInterface
            Return FactoryDelegate.Invoke()
        End Function

        ''' <summary>
        ''' Assigning this delegate changes what Create returns. By default Create returns a new
        ''' instance using the configured connection string.
        ''' </summary>
        Friend Shared Property FactoryDelegate() As Func(Of IDatabaseInterface) = Function() As IDatabaseInterface
                                                                                      Return New DatabaseInterface
                                                                                  End Function

        'Use this constructor when you have no connection string but want to use your configuration file connection
        Public Shared Function CreateFromLogon() As DatabaseInterface
            Return New DatabaseInterface
        End Function

        'Use this constructor when you want to create a connection from a connection string
        Public Shared Function CreateFromLogon(ByVal connectionString As String) As DatabaseInterface
            Return New DatabaseInterface(connectionString)
        End Function

        Public Sub Connect() Implements IDatabaseInterface.Connect
            Try
                ' Setting ConnectionString on an open connection throws InvalidOperationException.
                ' Connect must therefore not run while a transaction or another call keeps the
                ' connection open; this includes calling the self-opening methods between
                ' BeginTransaction and commit or rollback.
                _connection.ConnectionString = _connectionString
                _connection.Open()
            Catch e As SqlException
                ' The SqlException is rethrown unchanged, whereas Disconnect wraps its failures in
                ' DatabaseInterfaceException.
                Throw
            End Try
        End Sub

        Public Sub Disconnect() Implements IDatabaseInterface.Disconnect
            Try
                ' Closing an already closed SqlConnection does nothing, so Disconnect can run in
                ' every Finally block.
                _connection.Close()
            Catch e As SqlException
                Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DBDisconnectionFailed, e)
            End Try
        End Sub

        ''' <summary>
        ''' This returns False only when the query raises a SqlException. A failure to connect is
        ''' thrown rather than returned as False.
        ''' </summary>
        Public Function TestCurrentConnection() As Boolean Implements IDatabaseInterface.TestCurrentConnection
            Dim result As Boolean
            Dim myCommand As New SqlCommand()
            Dim myReader As SqlDataReader = Nothing
            Dim results As New ArrayList

            Try
                Connect()
            Catch e As Exception
                Throw
            End Try

            ' The query checks that the login can read X100.SOLRATOUSER, not merely that a
            ' connection opens.
            myCommand.CommandText = "select count(*) from X100.SOLRATOUSER"
            myCommand.Connection = _connection

            Try
                myReader = myCommand.ExecuteReader()
                Do While myReader.Read
                    results.Add(myReader.Item(0))
                Loop
                result = True

            Catch sqlExcept As SqlException
                result = False
            Finally
                If (Not myReader Is Nothing) Then
                    myReader.Close()
                End If

                Disconnect()
            End Try
            Return result
        End Function

#Region "Act on Data"
        ''' <summary>
        ''' Returns distinct query result
        ''' </summary>
        ''' <param name="sqlString">SQL string format acepted</param>
        ''' <param name="parameters">Parameters</param>
        ''' <returns>ArrayList with data query result</returns>
        ''' <remarks>Accepted SQL sentence formats:
        '''  SELECT TOP n PARAMETERNAME[, PARAMETERNAME] FROM TABLE [WHERE CONDITIONS]
        '''  SELECT DISTINCT PARAMETERNAME[, PARAMETERNAME] FROM TABLE [WHERE CONDITIONS]
        '''  SELECT PARAMETERNAME[, PARAMETERNAME] FROM TABLE [WHERE CONDITIONS]
        ''' </remarks>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities")> _
        Friend Function GetDataDistinctArrayListWithParameters(ByVal sqlString As String, ByVal parameters As ArrayList) As ArrayList Implements IDatabaseInterface.GetDataDistinctArrayListWithParameters
            ' Distinct results come only from the SQL text. Here only column 0 of each row is
            ' collected, in reader order.
            Dim cmd As New SqlCommand
            Dim param As SqlParameter
            Dim resultSet As SqlDataReader = Nothing
            Dim results As New ArrayList

            Connect()

            cmd.CommandText = sqlString
            cmd.Connection = _connection

            Try
                ' A SqlParameter can belong to one command only. Passing the same built list to a
                ' second call throws ArgumentException.
                For Each param In parameters
                    cmd.Parameters.Add(param)
                Next

                resultSet = cmd.ExecuteReader()
                Do While resultSet.Read
                    results.Add(resultSet.Item(0))
                Loop

                Return results
            Catch ex As SqlException
                Throw
            Finally

                ' The reader is Nothing when ExecuteReader failed.
                If (resultSet IsNot Nothing) Then
                    resultSet.Close()
                End If
                Disconnect()
            End Try
        End Function

        '''<summary>
        ''' Retrieve data for the given data table and string provided
        '''</summary>
        '''<remarks>DataSet size can grow (append) in except for this RefResults or not assign data.</remarks>
        '''<param name="tablename">Data table to be consulted</param>
        '''<param name="sqlString">complete sql sentence format, can't be null ("")</param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities", _
            Justification:="Is called with no user defined variables")> _
        Friend Sub GetData(ByRef data As DataSet, ByVal tablename As String, ByVal sqlString As String) Implements IDatabaseInterface.GetData
            ' Fill appends rows to table tablename in data and creates that table if it is absent.
            ' A table without a primary key therefore gains duplicate rows when it is filled
            ' again.
            Dim comm As New SqlCommand
            Dim dataAdapter As New SqlDataAdapter

            Connect()

            comm.CommandText = sqlString
            comm.Connection = _connection
            dataAdapter.SelectCommand = comm

            Try
                dataAdapter.Fill(data, tablename)
            Catch ex As SqlException
                Throw
            Finally
                Disconnect()
            End Try

        End Sub

        ''' <summary>
        ''' Used as Query Excecution for SELECT sentences
        ''' </summary>
        ''' <param name="tablename">DataTable name</param>
        ''' <param name="sqlString">complete SQL sentence format</param>
        ''' <param name="parameters">tableName and data to be inserted</param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities", _
            Justification:="SQL string holds no user inputs that is not parameters")> _
        Friend Sub GetDataWithParameters(ByRef data As DataSet, ByVal tablename As String, ByVal sqlString As String, ByVal parameters As ArrayList) Implements IDatabaseInterface.GetDataWithParameters
            Dim comm As New SqlCommand
            Dim dataAdapter As New SqlDataAdapter
            Dim param As SqlParameter

            Connect()

            comm.CommandText = sqlString
            comm.Connection = _connection
            dataAdapter.SelectCommand = comm

            Try
                For Each param In parameters
                    comm.Parameters.Add(param)
                Next

                dataAdapter.Fill(data, tablename)
            Catch ex As SqlException
                Throw
            Finally
                Disconnect()
            End Try

        End Sub

        '''<summary>
        ''' Retrieve data for the given data table and string provided
        ''' Does NOT create a transaction and does NOT close / open the connection
        '''</summary>
        '''<remarks>DataSet size can grow (append) in except for this ResultOutput or not assign data.
        '''_connection must be opened in advance.
        '''This routine is typically used in loops and fuctions that needs to vary size (HORIZONTAL/VERTICAL) when
        '''large data sets are to be retrieved ex Detergent Cleaning Function.</remarks>
        '''<param name="tablename">Data table to be consulted</param>
        '''<param name="sqlString">complete sql sentence format, can't be null ("")</param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities", _
            Justification:="Is called with no user defined variables")> _
        Friend Sub GetDataNoTransaction(ByRef data As DataSet, ByVal tablename As String, ByVal sqlString As String) Implements IDatabaseInterface.GetDataNoTransaction
            ' If the connection is closed, Fill opens it and closes it again for this call only.
            Dim comm As New SqlCommand
            Dim dataAdapter As New SqlDataAdapter

            comm.CommandText = sqlString
            ' This is required whenever a transaction is pending on the connection. Nothing is
            ' accepted when none is pending.
            comm.Transaction = _dbTransaction
            comm.Connection = _connection
            dataAdapter.SelectCommand = comm

            Try
                dataAdapter.Fill(data, tablename)
            Catch ex As SqlException
                Throw
            End Try

        End Sub

#Region "Transaction management methods"
        ''' <summary>
        ''' Every BeginTransaction must be paired with CommitTransaction or RollbackTransaction,
        ''' because those close the connection opened here. ReadCommitted means only committed data
        ''' from other sessions is read.
        ''' </summary>
        Friend Sub BeginTransaction() Implements IDatabaseInterface.BeginTransaction
            Connect()
            _dbTransaction = _connection.BeginTransaction(IsolationLevel.ReadCommitted)
        End Sub

        Friend Sub CommitTransaction() Implements IDatabaseInterface.CommitTransaction
            ' This throws if BeginTransaction was not called first.
            _dbTransaction.Commit()
            Disconnect()
        End Sub

        Friend Sub RollbackTransaction() Implements IDatabaseInterface.RollbackTransaction
            ' Without a prior BeginTransaction, this only closes the connection.
            If _dbTransaction IsNot Nothing Then
                Try
                    _dbTransaction.Rollback()
                Catch e As SqlException
                    Throw
                End Try
            End If
            Disconnect()
        End Sub
#End Region

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities", _
            Justification:="SQL string holds no user inputs")> _
        Friend Sub SaveData(ByVal data As DataSet, ByVal tableName As String, ByVal sqlString As String) Implements IDatabaseInterface.SaveData
            ' SqlCommandBuilder derives INSERT, UPDATE and DELETE from sqlString. That query must
            ' select from one table and include its primary key or a unique column, or saving
            ' modified and deleted rows throws. All changes are committed or rolled back together.
            Dim adapter As New SqlDataAdapter
            Dim comm As SqlCommandBuilder = New SqlCommandBuilder
            Dim dbTransaction As SqlTransaction

            Connect()

            dbTransaction = _connection.BeginTransaction
            ' The builder runs this select to read the schema. On a connection with a pending
            ' transaction, it must carry dbTransaction.
            adapter.SelectCommand = New SqlCommand(sqlString, _connection, dbTransaction)
            comm.DataAdapter = adapter

            Try
                ' Update accepts each row as it is saved. Rows saved before a failing row
                ' therefore show as unchanged in data even after the rollback.
                adapter.Update(data, tableName)
                dbTransaction.Commit()
            Catch ex As SqlException
                Try
                    ' If the rollback itself fails, its SqlException replaces the original one.
                    dbTransaction.Rollback()
                Catch e As SqlException
                    Throw
                End Try
                Throw
            Catch ex As Exception
                dbTransaction.Rollback()
                Throw ex
            Finally
                Disconnect()
            End Try

        End Sub

        ''' <summary>
        ''' Saves data to the underlying database
        ''' </summary>
        ''' <param name="data">Data to be saved</param>
        ''' <param name="tablename">Table name to be updated</param>
        ''' <param name="sqlString">Sql string to insert the data to the corresponded table</param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities", _
                    Justification:="SQL string holds no user inputs")> _
        Friend Sub SaveDataNoTransaction(ByVal data As DataSet, ByVal tablename As String, ByVal sqlString As String) Implements IDatabaseInterface.SaveDataNoTransaction
            Dim dataAdapter As New SqlDataAdapter
            Dim commSave As SqlCommandBuilder

            ' This runs inside _dbTransaction and leaves commit or rollback to the caller. If the
            ' connection is closed, Update opens it and closes it for this call only.
            dataAdapter.SelectCommand = New SqlCommand(sqlString, _connection, _dbTransaction)
            commSave = New SqlCommandBuilder(dataAdapter)

            Try
                dataAdapter.Update(data, tablename)
            Catch ex As SqlException
                Throw
            End Try

        End Sub

#End Region

#Region "Act on Data"

        ''' <summary>
        ''' Used for INSERT, UPDATE and DELETE sentences.
        ''' </summary>
        ''' <param name="sqlString">complete SQL sentence format</param>
        ''' <param name="parameters">tableName and data to be inserted</param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities", _
            Justification:="SQL string holds no user inputs that is not parameters")> _
        Friend Sub ExecuteNonQueryWithParameters(ByVal sqlString As String, ByVal parameters As ArrayList) Implements IDatabaseInterface.ExecuteNonQueryWithParameters
            ' Each call runs in its own transaction, committed only if the statement succeeds. The
            ' affected row count is not returned.
            Dim cmd As New SqlCommand
            Dim param As SqlParameter
            Dim dbTransaction As SqlTransaction

            Connect()

            dbTransaction = _connection.BeginTransaction
            Try
                cmd = New SqlCommand(sqlString, _connection, dbTransaction)

                For Each param In parameters
                    cmd.Parameters.Add(param)
                Next
                cmd.ExecuteNonQuery()
                dbTransaction.Commit()
            Catch ex As SqlException
                Try
                    dbTransaction.Rollback()
                Catch e As SqlException
                    Throw
                End Try
                Throw
            Catch ex As Exception
                dbTransaction.Rollback()
                Throw ex
            Finally
                Disconnect()
            End Try
        End Sub


        ''' <summary>
        ''' Used for INSERT, UPDATE and DELETE sentences.
        ''' Does NOT create a transaction and does NOT close / open the connection
        ''' </summary>
        ''' <param name="sqlString">complete SQL sentence format</param>
        ''' <param name="parameters">tableName and data to be inserted</param>
        ''' <param name="arrayBindCount">Array size if provided. If -1 means no array bind needed</param>
        ''' <remarks>_connection must be opened in advance.
        ''' This routine is typically used in loops and fuctions that needs to vary size (HORIZONTAL/VERTICAL) when
        ''' large data sets are to be retrieved ex Detergent Cleaning Function.</remarks>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities", _
            Justification:="SQL string holds no user inputs that is not parameters")> _
        Friend Sub ExecuteNonQueryWithParametersNoTransaction(ByVal sqlString As String, ByRef parameters As ArrayList, Optional ByVal arrayBindCount As Integer = -1) Implements IDatabaseInterface.ExecuteNonQueryWithParametersNoTransaction

            Dim cmd As New SqlCommand
            Dim param As SqlParameter

            ' Unlike Fill and Update, ExecuteNonQuery does not open the connection. A closed
            ' connection makes it throw InvalidOperationException.
            cmd = New SqlCommand(sqlString, _connection, _dbTransaction)
            For Each param In parameters
                cmd.Parameters.Add(param)
            Next

            Try
                cmd.ExecuteNonQuery()
            Catch ex As SqlException
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Used to execute a Store Procedure with result 
        ''' </summary>
        ''' <param name="sqlString">complete SQL sentence format</param>
        ''' <returns>stored procedure exection result</returns>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2100:Review SQL queries for security vulnerabilities", _
            Justification:="SQL string holds no user inputs")> _
        Friend Function ExecuteStoredProcedureWithResult(ByVal sqlString As String) As Object Implements IDatabaseInterface.ExecuteStoredProcedureWithResult

            ' sqlString is the procedure name alone, and no parameters are sent. The result is
            ' column 0 of the first row: Nothing when no row is returned, DBNull.Value for a SQL
            ' NULL.
            Dim storedProcedureCommand As SqlCommand

            Connect()

            Try
                storedProcedureCommand = New SqlCommand(sqlString, _connection)
                storedProcedureCommand.CommandType = CommandType.StoredProcedure
                Return storedProcedureCommand.ExecuteScalar()
            Catch ex As SqlException
                Throw
            Catch ex As Exception
                Throw ex
            Finally
                Disconnect()
            End Try

        End Function

#End Region

#End Region

    End Class
End Namespace
