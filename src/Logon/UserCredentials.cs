namespace Logon
{
    /// <summary>
    /// A user name and password, as a SQL login puts them into the connection string.
    /// </summary>
    public class UserCredentials
    {
        public UserCredentials(string userName, string cleartextPassword)
        {
            UserName = userName;
            CleartextPassword = cleartextPassword;
        }

        public string UserName { get; }
        public string CleartextPassword { get; }

        /// <summary>
        /// A user name and a password are given; whether they are right only the server can tell.
        /// </summary>
        public bool IsPossiblyValid => !string.IsNullOrEmpty(UserName) && CleartextPassword != null;
    }
}
