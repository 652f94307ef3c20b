namespace Logon
{
    public enum ConnectionResult
    {
        ConnectionOk,
        ConnectionNotOk,
        /// <summary>The logon failed, so the connection was not tried.</summary>
        ConnectionNotTested
    }

    /// <summary>
    /// The outcome of the last connection test, with the alias, server and database it was made for.
    /// </summary>
    public class ConnectionTestResult
    {
        public readonly string _connectionAlias;
        public readonly string _serverName;
        public readonly string _databaseName;
        public readonly ConnectionResult _connectionResult;

        public ConnectionTestResult(string connectionAlias, string serverName, string databaseName, ConnectionResult connectionResult)
        {
            _connectionAlias = connectionAlias;
            _serverName = serverName;
            _databaseName = databaseName;
            _connectionResult = connectionResult;
        }
    }
}
