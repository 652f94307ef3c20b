namespace Logon
{
    /// <summary>
    /// How a database connection signs in: with the Windows identity (integrated security) or with a SQL login.
    /// </summary>
    public enum DatabaseAuthenticationType
    {
        WindowsAuthentication,
        SqlAuthentication
    }
}
