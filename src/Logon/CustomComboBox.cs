using System.Windows.Forms;

namespace Logon
{
    /// <summary>
    /// The database selection box of the login panel.
    /// </summary>
    public class CustomComboBox : ComboBox
    {
    }
}
