using System.Diagnostics;
using System.IO;

namespace KisDA
{
    public static class utility
    {
        private static Configuration.XmlConfigFile _ini3;

        // setting.xml in the program's folder; opened again only when _appPath changes
        public static Configuration.XmlConfigFile ini3
        {
            get
            {
                string path = Path.Combine(frmMain._appPath, "setting.xml");
                if (_ini3 == null || _ini3.FilePath != path)
                    _ini3 = new Configuration.XmlConfigFile(path);
                return _ini3;
            }
        }

        // the text carries its own line ends
        public static void logwrite(string s)
        {
            File.AppendAllText(Path.Combine(frmMain._appPath, "log.txt"), s);
        }

        public static void showLogfile()
        {
            Process.Start("notepad.exe", Path.Combine(frmMain._appPath, "log.txt"));
        }

        // error code (column 6) and warning code (column 8) as the one ErrWarning field of a .kis line
        public static string getErrorWarnCodeString(string errorCode, string warningCode)
        {
            return errorCode + "/" + warningCode;
        }
    }
}
