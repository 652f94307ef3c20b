Imports System.Data.SqlClient
Imports System.Collections
Namespace DataAccessLayer

    ''' <summary>
    ''' Common interface for all types of database access.
    ''' </summary>
    ''' <remarks>Use inherited classes for specific database types. For example
    ''' DatabaseInterface.Create() will return an instance ConcreteDatabaseInterface depending
    ''' on the databasetype set in the configuration file. </remarks>
    Friend Interface IDatabaseInterface

        ''' <summary>
        ''' ADO.NET transactions belong to one connection. Work that must share a transaction has to
        ''' go through the same IDatabaseInterface instance, as UserService.CreateUser does.
        ''' </summary>
        Property Connection() As SqlConnection

        ''' <summary>
        ''' connect to database. Don't forget to disconnect!
        ''' </summary>
        ''' <remarks>
        ''' It is safe to call Connect() several times; will only connect once.
        ''' </remarks>
        Sub Connect()

        ''' <summary>
        ''' disconnect from the database
        ''' </summary>
        ''' <remarks>
        ''' It is safe to call Disconnect several times.
        ''' </remarks>
        Sub Disconnect()

        ''' <summary>
        ''' test, if database connection is active
        ''' </summary>
        ''' <returns>True if active</returns>
        ''' <remarks></remarks>
        Function TestCurrentConnection() As Boolean

        ''' <summary>
        ''' Execute a sql-statement with parameters and returns an ArrayList with Values of a single Column for distinct Values.
        ''' </summary>
        ''' <param name="sqlString">sql-Statement to execute. This can be a SELECT clasue only that queries Values of a single column.</param>
        ''' <param name="parameters">Arraylist containing System.Data.SqlClient.SqlParameter Elements</param>
        ''' <returns>ArrayLitst with destinct Values</returns>
        ''' <remarks>Cast the objects of returned ArrayList to the correct datatype
        ''' </remarks>
        Function GetDataDistinctArrayListWithParameters(ByVal sqlString As String, ByVal parameters As ArrayList) As ArrayList

        ''' <summary>
        ''' Begin a new Transaction. Disconnect if already connected. Connect if necessary.
        ''' </summary>
        ''' <remarks>
        ''' After calling this, begin increasing Me.TransactionCount
        ''' </remarks>
        Sub BeginTransaction()

        ''' <summary>
        ''' Commit the current Transaction. Throw exception if not connected to db.
        ''' </summary>
        ''' <remarks></remarks>
        Sub CommitTransaction()

        ''' <summary>
        ''' Rollback the current Transaction. Throw exception if not connected to db.
        ''' </summary>
        ''' <remarks>After calling this, we try to decrease the TransactionCount but
        ''' we'll never let it fall below 0</remarks>
        Sub RollbackTransaction()

        ''' <summary>
        ''' Save Data. It's done this way so that rollback is possible!
        ''' </summary>
        ''' <param name="data">System.DataSet containing the data to save</param>
        ''' <param name="tableName">Name of the database table to save data in.</param>
        ''' <param name="sqlString">sql-Statement to use for saving the data.</param>
        ''' <remarks>Test connection, start another transaction</remarks>
        Sub SaveData(ByVal data As DataSet, ByVal tableName As String, ByVal sqlString As String)

        Sub SaveDataNoTransaction(ByVal data As DataSet, ByVal tablename As String, ByVal sqlString As String)

        ''' <summary>
        ''' Execute a sql-statement with parameters (no result).
        ''' </summary>
        ''' <param name="sqlString">sql-Statement to execute</param>
        ''' <param name="parameters">Arraylist containing System.Data.SqlClient.SqlParameter Elements</param>
        ''' <remarks>Use this for Statements, whitout a the return of a result (Update, Insert, Select in frage</remarks>
        Sub ExecuteNonQueryWithParameters(ByVal sqlString As String, ByVal parameters As ArrayList)


        ''' <summary>
        ''' Only one string is taken, so the procedure name and any arguments must all be inside
        ''' sqlString. The Object result has to be cast by the caller.
        ''' </summary>
        Function ExecuteStoredProcedureWithResult(ByVal sqlString As String) As Object

        Sub GetData(ByRef data As DataSet, ByVal tablename As String, ByVal sqlString As String)
        Sub GetDataWithParameters(ByRef data As DataSet, ByVal tablename As String, ByVal sqlString As String, ByVal parameters As ArrayList)
        Sub GetDataNoTransaction(ByRef data As DataSet, ByVal tablename As String, ByVal sqlString As String)
        Sub ExecuteNonQueryWithParametersNoTransaction(ByVal sqlString As String, ByRef parameters As ArrayList, Optional ByVal arrayBindCount As Integer = -1)

    End Interface

End Namespace
