/*
 * Keeps a list of named database connection settings in memory and mirrors it to an XML file whose
 * path is given at construction. The constructor loads the file once and parses every add element
 * into a DatabaseConnectionSettings. If the file is missing, it first copies a connections.config
 * from the running assembly's folder. AddOrUpdate, a Remove that finds a match, and Clear each
 * rewrite the whole file from the list, and Persist rewrites it without a change. Aliases are
 * compared ordinally, so lookups are case-sensitive.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Linq;

namespace Logon
{
    public class ConnectionsConfigFileHandler : IConnectionsConfigHandler
    {
        public const string ProviderXmlAttributeName = "providerName";
        public const string ConnectionStringXmlAttributeName = "connectionString";
        public const string NameXmlAttributeName = "name";
        public const string AuthenticationTypeXmlAttributeName = "authenticationType";

        /// <summary>
        /// This is the in-memory copy that every query reads and every save writes. AllSettings
        /// hands out this same list, so objects changed through it reach the file only on the next
        /// save.
        /// </summary>
        private readonly List<DatabaseConnectionSettings> _settings;

        private string FilePath { get; }

        public ConnectionsConfigFileHandler(string filePath)
        {
            FilePath = filePath ?? throw new ArgumentNullException(nameof(filePath));
            // Loading happens here and only here, so a later edit to the file by another process
            // is not seen by this instance and is overwritten by its next save.
            _settings = ConnectionsFromFile(filePath);
        }

        public void AddOrUpdate(DatabaseConnectionSettings settings)
        {
            if (settings == null)
            {
                throw new ArgumentNullException(nameof(settings));
            }

            // Removing every entry with the same alias before appending keeps aliases unique and
            // moves an updated entry to the end, so file order follows update order; for example,
            // updating A in [A, B] gives [B, A].
            _settings.RemoveAll(s => string.Equals(settings.Alias, s.Alias, StringComparison.Ordinal));
            _settings.Add(settings);
            SaveToFile();
        }

        public void Remove(string connectionAlias)
        {
            if (connectionAlias == null)
            {
                throw new ArgumentNullException(nameof(connectionAlias));
            }

            if (_settings.RemoveAll(s => string.Equals(connectionAlias, s.Alias, StringComparison.Ordinal)) > 0)
            {
                //If anything was actually removed then we should save the file.
                SaveToFile();
            }
        }

        public bool SettingExists(string connectionAlias)
            => _settings.Any(s => string.Equals(connectionAlias, s.Alias, StringComparison.Ordinal));

        /// <summary>
        /// Tries to get a ConnectionSettings by its alias, as entered in the connection file.
        /// </summary>
        /// <param name="alias"></param>
        /// <returns>The connection setting if a setting with that alias exists in the file, else null.</returns>
        public DatabaseConnectionSettings GetSetting(string alias)
        {
            // The stored alias must match ordinally, so 'Prod' and 'prod' are different entries.
            return _settings.FirstOrDefault(s => s.Alias.Equals(alias, StringComparison.Ordinal));
        }

        public IEnumerable<DatabaseConnectionSettings> AllSettings => _settings;

        public void Clear()
        {
            _settings.Clear();
            SaveToFile();
        }

        /// <summary>
        /// Writes the current list unchanged, for when settings objects obtained from AllSettings
        /// or GetSetting have been changed in place.
        /// </summary>
        public void Persist()
        {
            SaveToFile();
        }

        private void SaveToFile()
        {
            var doc = new XmlDocument();
            // The root element reuses the connectionString name constant; loading ignores the
            // root's name and reads every add descendant, so a save followed by a load still finds
            // the entries.
            doc.AppendChild(doc.CreateElement(ConnectionStringXmlAttributeName));
            try
            {
                foreach (var setting in _settings)
                {
                    doc.DocumentElement?.AppendChild(CreateNewXmlNode(doc, setting));
                }

                // Save replaces the whole file; only XmlException is wrapped below, so IO errors
                // such as a missing directory reach the caller unchanged.
                doc.Save(FilePath);
            }
            catch (XmlException e)
            {
                throw new XmlException("Failed to convert connection settings to a persistent format.", e);
            }
        }

        private static List<DatabaseConnectionSettings> ConnectionsFromFile(string connectionFilePath)
        {
            if (!File.Exists(connectionFilePath))
            {
                // If no default file sits next to the assembly, nothing is copied, and the Load
                // below fails with FileNotFoundException, which is turned into a
                // ConfigurationErrorsException.
                CopyFileOrDefault(connectionFilePath);
            }

            try
            {
                XDocument doc = XDocument.Load(connectionFilePath);

                if (doc.Root == null)
                {
                    throw new ConfigurationErrorsException($"No connection strings in file. {connectionFilePath}");
                }

                // Descendants finds add elements at any depth, not only direct children of the
                // root; an element that lacks a name attribute or a server key makes the settings
                // constructor throw ArgumentNullException.
                return doc.Root.Descendants("add").Select(ParseSettingFromXml).ToList();
            }
            catch (FileNotFoundException e)
            {
                throw new ConfigurationErrorsException(
                    string.Format(CultureInfo.CurrentCulture, $"No configuration file {connectionFilePath} is found. {{0}}{{1}}",
                        Environment.NewLine,
                        e.Message));
            }

            catch (XmlException e)
            {
                // The new exception carries the parser's message in its text rather than as an
                // inner exception.
                throw new XmlException(
                    string.Format(CultureInfo.CurrentCulture,
                        "Configuration file is corrupt, please contact service.{0}{1}", Environment.NewLine,
                        e.Message));
            }
        }

        private static void CopyFileOrDefault(string connectionFilePath)
        {
            // The default file is looked up next to the executing assembly, not in the current
            // working directory.
            string directoryName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            if (directoryName != null)
            {
                string defaultConnectionFilePath = Path.Combine(directoryName, "connections.config");

                if (File.Exists(defaultConnectionFilePath))
                {
                    File.Copy(defaultConnectionFilePath, connectionFilePath);
                }
            }
        }

        /// <summary>
        /// Writes the four attributes that ParseSettingFromXml reads back; the stored connection
        /// string is the one rebuilt by DatabaseConnectionSettings, so additional parameters come
        /// back as trimmed key=value; pairs.
        /// </summary>
        private static XmlNode CreateNewXmlNode(XmlDocument document, DatabaseConnectionSettings setting)
        {
            var addNode = document.CreateElement("add");

            var aliasAttribute = document.CreateAttribute(NameXmlAttributeName);
            aliasAttribute.Value = $"{setting.Alias}";

            var connectionStringAttribute = document.CreateAttribute(ConnectionStringXmlAttributeName);
            connectionStringAttribute.Value = setting.ConnectionString;

            var providerAttribute = document.CreateAttribute(ProviderXmlAttributeName);
            providerAttribute.Value = setting.ProviderName;

            var authenticationTypeAttribute = document.CreateAttribute(AuthenticationTypeXmlAttributeName);
            // The enum name is written, for example SqlAuthentication, and Enum.TryParse on load
            // turns it back into the same value.
            authenticationTypeAttribute.Value = setting.AuthenticationType.ToString();

            addNode.Attributes.Append(aliasAttribute);
            addNode.Attributes.Append(connectionStringAttribute);
            addNode.Attributes.Append(providerAttribute);
            addNode.Attributes.Append(authenticationTypeAttribute);

            return addNode;
        }

        private static DatabaseConnectionSettings ParseSettingFromXml(XElement e)
        {
            //ProviderName may be null when parsing older connections files.
            var providerName = (string)e.Attribute(ProviderXmlAttributeName) ?? "System.Data.SqlClient";
            //AuthenticationType may be missing in older connections files too.
            DatabaseAuthenticationType authenticationType;
            // A missing attribute casts to null and an unknown name fails to parse; both fall back
            // to Windows authentication.
            if (!Enum.TryParse((string)e.Attribute(AuthenticationTypeXmlAttributeName), out authenticationType))
            {
                authenticationType = DatabaseAuthenticationType.WindowsAuthentication;
            }
            return DatabaseConnectionSettings.FromConnectionString(
                (string)e.Attribute(NameXmlAttributeName),
                providerName, authenticationType,
                (string)e.Attribute(ConnectionStringXmlAttributeName));
        }
    }
}
