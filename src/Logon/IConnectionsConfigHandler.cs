/*
 * Declares a contract for a collection of DatabaseConnectionSettings keyed by alias: callers add
 * or replace, remove, test for, fetch and enumerate entries, clear them all, and persist them.
 */
using System.Collections.Generic;

namespace Logon
{
    /// <summary>
    /// The stored database connections, by alias.
    /// </summary>
    public interface IConnectionsConfigHandler
    {
        void AddOrUpdate(DatabaseConnectionSettings settings);
        void Remove(string connectionAlias);
        bool SettingExists(string connectionAlias);
        DatabaseConnectionSettings GetSetting(string alias);
        IEnumerable<DatabaseConnectionSettings> AllSettings { get; }
        void Clear();
        void Persist();
    }
}
