/*
 * Describes one named database connection as a server, an optional database, a provider, an
 * authentication type and a string of further key=value parameters, and turns it back into a
 * connection string. FromConnectionString splits a stored string with a regex, lifting out server
 * and database keys and keeping the rest as additional parameters, and the ConnectionString
 * property reassembles them. BuildConnectionStringSettingsWithCredentials adds quoted user id and
 * password for SQL authentication and wraps the result in a ConnectionStringSettings. Equality and
 * hashing cover all six stored members.
 */
using System;
using System.Configuration;
using System.Text;
using System.Text.RegularExpressions;

namespace Logon
{
    public class DatabaseConnectionSettings : IEquatable<DatabaseConnectionSettings>
    {
        public const string SqlClientProvider = "System.Data.SqlClient";
        public const string DefaultWindowsAuthenticationAdditionalConnectionSettings =
            "Integrated Security=true;MultipleActiveResultSets=True;Encrypt=True;";
        public const string DefaultSqlAuthenticationAdditionalConnectionSettings =
            "Integrated Security=false;MultipleActiveResultSets=True;Encrypt=True;";
        /// <summary>
        /// Each match is one key=value part: group 1 is the text up to '=', group 2 the text up to
        /// the next ';', and a part starts only at the beginning of the string or after a ';'. For
        /// 'Data Source=srv; Encrypt=True' it yields (Data Source, srv) and (Encrypt, True).
        /// </summary>
        private static Regex ConnectionStringPartRegex { get; } =
            new Regex("(?:^|;)\\s*([^=]*)=\\s*([^;]*)", RegexOptions.Compiled);

        /// <summary>
        /// Chooses default extra parameters by authentication type: SqlAuthentication gets
        /// Integrated Security=false and any other type Integrated Security=true, while both add
        /// MultipleActiveResultSets and Encrypt.
        /// </summary>
        public DatabaseConnectionSettings(string alias, string serverName, string databaseName, string provider,
            DatabaseAuthenticationType authenticationType)
            : this(alias, serverName, databaseName, provider,
                authenticationType == DatabaseAuthenticationType.SqlAuthentication
                    ? DefaultSqlAuthenticationAdditionalConnectionSettings
                    : DefaultWindowsAuthenticationAdditionalConnectionSettings, authenticationType) { }

        public DatabaseConnectionSettings(string alias, string serverName, string databaseName, string providerName,
            string additionalParameters, DatabaseAuthenticationType authenticationType)
        {
            AuthenticationType = authenticationType;

            Alias = alias ?? throw new ArgumentNullException(nameof(alias));
            ServerName = serverName ?? throw new ArgumentNullException(nameof(serverName));
            // A null database becomes empty, which makes ConnectionString leave out Initial
            // Catalog; every other argument is required.
            DatabaseName = databaseName ?? "";
            ProviderName = providerName ?? throw new ArgumentNullException(nameof(providerName));
            AdditionalParameters = additionalParameters ??
                                   throw new ArgumentNullException(nameof(additionalParameters));
        }

        /// <summary>
        /// A ';' in the server or database name would end its value early and start a new key in
        /// the built string, so it marks the object invalid, as does a null server name; for
        /// example, server 'srv;x' is invalid.
        /// </summary>
        public bool IsValid => !(ServerName?.Contains(";") ?? true) && !(DatabaseName?.Contains(";") ?? true);

        public string Alias { get; set; }
        public string ServerName { get; set; }
        public string DatabaseName { get; set; }
        public string ProviderName { get; }
        public DatabaseAuthenticationType AuthenticationType { get; }
        public string AdditionalParameters { get; }

        /// <summary>
        /// With server srv, database db and the Windows defaults this gives 'Data
        /// Source=srv;Initial Catalog=db;Integrated
        /// Security=true;MultipleActiveResultSets=True;Encrypt=True;', and with an empty database
        /// the Initial Catalog part is dropped.
        /// </summary>
        public string ConnectionString
            => $"Data Source={ServerName};" +
               (string.IsNullOrEmpty(DatabaseName) ? "" : $"Initial Catalog={DatabaseName};") +
               $"{AdditionalParameters}";

        public ConnectionStringSettings BuildConnectionStringSettingsWithCredentials(UserCredentials credentials)
        {
            // Checked first, so a name containing ';' is rejected before any string is handed to
            // the provider.
            if (!IsValid)
            {
                throw new InvalidOperationException(
                    "Cannot build a connection string since this Database Connection Settings object is invalid.");
            }

            string connectionString;
            switch (AuthenticationType)
            {
                case DatabaseAuthenticationType.WindowsAuthentication:
                    // Windows authentication uses the stored string as is, and the credentials
                    // argument is not read on this path.
                    connectionString = ConnectionString;
                    break;

                case DatabaseAuthenticationType.SqlAuthentication:
                    // Only this branch reads the credentials. Trailing spaces and semicolons are
                    // trimmed from ConnectionString below so that exactly one ';' comes before
                    // User id.
                    if (!credentials.IsPossiblyValid)
                    {
                        throw new ArgumentException("If SQL authentication is used, you must provide credentials.");
                    }

                    // Values are single-quoted with embedded quotes doubled, so a password like
                    // a'b becomes 'a''b'; credentials come after the rest so they take precedence
                    // over any user id or password already in the additional parameters.
                    connectionString =
                        $"{ConnectionString.TrimEnd().TrimEnd(';')};User id='{credentials.UserName?.Replace("'", "''")}';Password='{credentials.CleartextPassword.Replace("'", "''")}';";
                    break;

                default:
                    // Any enum value other than the two handled cases ends here.
                    throw new
                        ArgumentOutOfRangeException(
                            "Could not process the given DatabaseAuthenticationType {AuthenticationType}.");
            }

            // The alias becomes the ConnectionStringSettings name and ProviderName its provider.
            return new ConnectionStringSettings(Alias, connectionString, ProviderName);
        }

        public static DatabaseConnectionSettings FromConnectionString(string alias, string provider,
            DatabaseAuthenticationType authenticationType,
            string fullConnectionString)
        {
            var matches = ConnectionStringPartRegex.Matches(fullConnectionString);
            var stringBuilder = new StringBuilder();

            string serverName = null;
            string databaseName = null;
            foreach (Match match in matches)
            {
                // Keys are matched case-insensitively after trimming, as SqlConnectionStringBuilder
                // reads them; "server=" is a server key.
                string key = match.Groups[1].Value.Trim();
                string value = match.Groups[2].Value.Trim();

                // When a key repeats, the last one wins: 'server=a;Data Source=b' gives server b,
                // and 'database=x;Initial Catalog=y' gives database y.
                switch (key.ToLowerInvariant())
                {
                    case "data source":
                    case "server":
                    case "address":
                    case "addr":
                    case "network address":
                        serverName = value;
                        break;
                    case "initial catalog":
                    case "database":
                        databaseName = value;
                        break;
                    default:
                        // Other parts are rebuilt with whitespace trimmed and the key spelling
                        // kept, so 'Encrypt = True' is stored as 'Encrypt=True;'.
                        stringBuilder.Append($"{key}={value};");
                        break;
                }
            }

            //The remaining connection parameters, minus data source and initial catalog.
            string additionalConnSettings = stringBuilder.ToString().Trim();
            // A string with no server key leaves serverName null, and the constructor throws
            // ArgumentNullException; a missing database becomes empty.
            return new DatabaseConnectionSettings(alias, serverName, databaseName, provider, additionalConnSettings,
                authenticationType);
        }

        #region Equality

        public bool Equals(DatabaseConnectionSettings other)
        {
            if (other == null)
            {
                return false;
            }

            if (ReferenceEquals(this, other))
            {
                return true;
            }

            // string.Equals compares ordinally, so aliases that differ only in case are unequal,
            // which matches the ordinal alias checks in ConnectionsConfigFileHandler.
            return string.Equals(Alias, other.Alias) && string.Equals(ServerName, other.ServerName) &&
                   string.Equals(DatabaseName, other.DatabaseName) &&
                   string.Equals(ProviderName, other.ProviderName) && AuthenticationType == other.AuthenticationType &&
                   string.Equals(AdditionalParameters, other.AdditionalParameters);
        }

        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }

            if (ReferenceEquals(this, obj))
            {
                return true;
            }

            // An object of a different runtime type, including a subclass, is unequal here before
            // the typed comparison runs.
            if (obj.GetType() != GetType())
            {
                return false;
            }

            return Equals((DatabaseConnectionSettings)obj);
        }

        public override int GetHashCode()
        {
            // Each member's hash is folded in by multiplying the running value by 397 and XOR-ing,
            // and unchecked lets the multiplication wrap on overflow instead of throwing. The hash
            // follows Alias, ServerName and DatabaseName, which have setters, so it changes when
            // they are assigned.
            unchecked
            {
                int hashCode = Alias != null ? Alias.GetHashCode() : 0;
                hashCode = (hashCode * 397) ^ (ServerName != null ? ServerName.GetHashCode() : 0);
                hashCode = (hashCode * 397) ^ (DatabaseName != null ? DatabaseName.GetHashCode() : 0);
                hashCode = (hashCode * 397) ^ (ProviderName != null ? ProviderName.GetHashCode() : 0);
                hashCode = (hashCode * 397) ^ (int)AuthenticationType;
                hashCode = (hashCode * 397) ^ (AdditionalParameters != null ? AdditionalParameters.GetHashCode() : 0);
                return hashCode;
            }
        }

        #endregion
    }

}
