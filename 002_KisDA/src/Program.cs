/*
 * Records the program's startup folder in frmMain._appPath, then runs the main window.
 */
using System;
using System.Windows.Forms;

namespace KisDA
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            frmMain._appPath = Application.StartupPath;
            Application.Run(new frmMain());
        }
    }
}
