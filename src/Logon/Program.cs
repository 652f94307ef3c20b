using System;
using System.Windows.Forms;

namespace Logon
{
    static class Program
    {
        /// <summary>
        /// The main entry point of the Logon program. An argument names the program to start after the
        /// logon (Solrato.X100.Control.exe or Solrato.X100.Evaluation.exe); without one, the installed
        /// program beside this one is started.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            var logonView = new LogonView();
            // The view closes itself when the program to start is not found.
            if (!logonView.IsDisposed)
            {
                Application.Run(logonView);
            }
        }
    }
}
