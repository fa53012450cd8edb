/*
 * A shared test fixture that starts the Python data logger stub on a free loopback port, serving a
 * records file written here, and builds program folders whose setting.xml points at it. Dispose
 * stops the stub. Tests in the assembly run one at a time because they change the static
 * frmMain._appPath and the process PATH.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Configuration;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace KisDA.Tests
{
    // The data logger stand-in (stubs/datalogger.py) serving records made here, and program folders
    // that point at it.
    public class DataLogger : IDisposable
    {
        public static readonly string BinDir = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// Midnight two days back. Records 11 and 12 fall at 07:30 and 23:59:30 that day, and
        /// record 21 falls 36 hours on, at 12:00 yesterday.
        /// </summary>
        public static readonly DateTime TwoDaysAgo = DateTime.Today.AddDays(-2);
        public readonly int Port;
        private readonly Process _server;

        public DataLogger()
        {
            string records = Path.Combine(NewFolder(), "records.csv");
            File.WriteAllLines(records, new[]
            {
                Record(11, TwoDaysAgo.AddHours(7.5), "kg,km/h,m", 5),
                Record(12, TwoDaysAgo.AddSeconds(86370), "lb,mph,in", 2),
                Record(21, TwoDaysAgo.AddHours(36), "kg,km/h,m", 2),
            });
            // Port 0 lets the system pick a free port; the listener stops at once so the stub can
            // bind that port.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            string stub = BinDir;
            // Walks up from the build folder until one holding stubs/datalogger.py is found.
            while (!File.Exists(Path.Combine(stub, "stubs", "datalogger.py")))
                stub = Path.GetDirectoryName(stub);
            _server = Process.Start(new ProcessStartInfo("python3",
                string.Format("\"{0}\" {1} admin admin \"{2}\"", Path.Combine(stub, "stubs", "datalogger.py"), Port, records))
            { UseShellExecute = false });
            // Tries up to 100 times, 100 ms apart, until the stub accepts a connection; after
            // about ten seconds the constructor returns anyway.
            for (int i = 0; i < 100; i++)
            {
                try { new TcpClient("127.0.0.1", Port).Close(); return; }
                catch (SocketException) { Thread.Sleep(100); }
            }
        }

        // one export line: the columns that hourlyProcessing reads, then eight fields an axle
        public static string Record(int id, DateTime time, string units, int axles)
        {
            // The arguments are not in parameter order: {2} is the axle count and {3} the units,
            // which span three fields. With 2 axles the tail is
            // ,1,0,0,0,2500,2400,0,0,2,0,0,0,2500,2400,0,4.
            string s = string.Format("{0},1,1,{0},{1:yyyy-MM-dd HH:mm:ss}.250,2,3,,4,,0,0,0,1,2.5,1.5,0.4,10,10000,0,0,100,0,{2},{3}",
                id, time, axles, units);
            for (int i = 0; i < axles; i++)
                s += string.Format(",{0},0,0,0,2500,2400,0,{1}", i + 1, i == 0 ? 0 : 4);
            return s;
        }

        public static string NewFolder()
        {
            string dir = Path.Combine(Path.GetTempPath(), "kisda-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        // a program folder: the built program, its setting.xml pointed at the stand-in and the folder
        public string NewProgramFolder(string password, string lastArcDate)
        {
            string dir = NewFolder();
            // Copies the libraries, every file whose name contains KisDA.exe, and setting.xml,
            // then overwrites the site, logger address, password, output folder and lastArcDate.
            foreach (string file in Directory.GetFiles(BinDir).Where(f => f.EndsWith(".dll") || f.Contains("KisDA.exe") || f.EndsWith("setting.xml")))
                File.Copy(file, Path.Combine(dir, Path.GetFileName(file)));
            var ini = new XmlConfigFile(Path.Combine(dir, "setting.xml"));
            ini.WriteString("Site", "siteID", "7");
            ini.WriteString("Site", "dlIP", "127.0.0.1:" + Port);
            ini.WriteString("Site", "dlPassword", password);
            ini.WriteString("Path", "rawSiteFolder", dir);
            ini.WriteString("Parameters", "lastArcDate", lastArcDate);
            return dir;
        }

        public void Dispose()
        {
            _server.Kill();
        }
    }
}
