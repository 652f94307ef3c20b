using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Solrato.X100.DatabaseInterface.DataAccessLayer;

namespace Logon
{
    /// <summary>
    /// Signs the user in to the Windows domain, tests a database connection with the typed credentials and
    /// starts the X100 program with the selected connection alias.
    /// </summary>
    public static class LogonHandler
    {
        private const int LOGON32_LOGON_INTERACTIVE = 2;
        private const int LOGON32_PROVIDER_DEFAULT = 0;

        private static ConnectionTestResult _connectionTestResult;

        [DllImport("advapi32.dll", CharSet = CharSet.Ansi, SetLastError = true)]
        private static extern bool LogonUser(string lpszUsername, string lpszDomain, string lpszPassword,
            int dwLogonType, int dwLogonProvider, out IntPtr phToken);

        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern bool CloseHandle(IntPtr hObject);

        /// <summary>
        /// Checks the user's domain logon, then opens a connection to the given server and database; the
        /// outcome is kept for GetConnectionTestResult. Returns whether the logon succeeded.
        /// </summary>
        public static bool TryToVerifyLogon(string userDomain, string userName, string password, string connectionAlias,
            string serverName, string databaseName, string connectionString)
        {
            bool logonSuccessful = VerifyLogon(userDomain, userName, password);
            var connectionResult = ConnectionResult.ConnectionNotTested;
            if (logonSuccessful)
            {
                // A stored alias keeps its provider, parameters and authentication type; a new one is
                // tested with the connection string the dialog built.
                var storedSettings = new ConnectionsConfigFileHandler(ConnectionStringHandler.GetFilePathFor("connections.config")).GetSetting(connectionAlias);
                var settings = (storedSettings == null)
                    ? DatabaseConnectionSettings.FromConnectionString(connectionAlias, DatabaseConnectionSettings.SqlClientProvider,
                        DatabaseAuthenticationType.WindowsAuthentication, connectionString)
                    : new DatabaseConnectionSettings(connectionAlias, serverName, databaseName, storedSettings.ProviderName,
                        storedSettings.AdditionalParameters, storedSettings.AuthenticationType);
                connectionResult = TestConnection(settings, new UserCredentials(userName, password));
            }
            _connectionTestResult = new ConnectionTestResult(connectionAlias, serverName, databaseName, connectionResult);
            return logonSuccessful;
        }

        /// <summary>
        /// Checks the user's domain logon and starts the program with "-alias connectionAlias" in its own
        /// folder. A refused logon or a failed start is reported to the user and returns false.
        /// </summary>
        public static bool TryToVerifyLogonAndStartApplication(string userDomain, string userName, string password,
            string connectionAlias, string pathToExecutable)
        {
            if (!VerifyLogon(userDomain, userName, password))
            {
                MessageBox.Show("Logon failed: unknown user name or wrong password.", "Logon", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            var startInfo = new ProcessStartInfo(pathToExecutable, ConnectionStringHandler.ConnectionNameFlag + " \"" + connectionAlias + "\"")
            {
                UseShellExecute = false,
                WorkingDirectory = Path.GetDirectoryName(pathToExecutable)
            };
            try
            {
                Process.Start(startInfo);
            }
            catch (Exception e)
            {
                MessageBox.Show("Failed to start " + pathToExecutable + ". " + e.Message, "Logon", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            return true;
        }

        public static ConnectionTestResult GetConnectionTestResult()
        {
            return _connectionTestResult;
        }

        /// <summary>
        /// The connection the database interface uses: the selected alias, else the first in connections.config.
        /// </summary>
        public static string GetSelectedConnectionName()
        {
            return ConnectionStringHandler.Instance.SelectedConnectionName;
        }

        public static Version ApplicationToOpenVersion(string pathToExecutable)
        {
            return AssemblyName.GetAssemblyName(pathToExecutable).Version;
        }

        private static bool VerifyLogon(string userDomain, string userName, string password)
        {
            IntPtr token;
            if (!LogonUser(userName, userDomain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, out token))
            {
                return false;
            }
            CloseHandle(token);
            return true;
        }

        /// <summary>
        /// Settings that make no valid connection string count as a failed connection.
        /// </summary>
        private static ConnectionResult TestConnection(DatabaseConnectionSettings settings, UserCredentials credentials)
        {
            try
            {
                string connectionString = settings.BuildConnectionStringSettingsWithCredentials(credentials).ConnectionString;
                // Unpooled, so that each test reaches the server: a pool keeps its connections and, after a
                // failure, answers with that failure for a while.
                using (var connection = new SqlConnection(new SqlConnectionStringBuilder(connectionString) { Pooling = false }.ConnectionString))
                {
                    connection.Open();
                }
                return ConnectionResult.ConnectionOk;
            }
            catch (Exception)
            {
                return ConnectionResult.ConnectionNotOk;
            }
        }
    }
}
