/*
 * Runs the built program under Mono as a separate process in a fresh folder from the shared
 * DataLogger fixture. Each test then checks what the run leaves behind: log.txt, the .kis files
 * and setting.xml. The settings and log viewer tests instead drive the code in this process.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Configuration;
using Xunit;

namespace KisDA.Tests
{
    // One test a job, each through the program as its users start it.
    public class JobTests : IClassFixture<DataLogger>
    {
        private readonly DataLogger _logger;

        public JobTests(DataLogger logger)
        {
            _logger = logger;
        }

        private static Process Start(string dir, string argument)
        {
            // MONO_IOMAP=all lets Mono resolve paths regardless of letter case and backslashes.
            var start = new ProcessStartInfo("mono", "KisDA.exe " + argument) { UseShellExecute = false, WorkingDirectory = dir };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            return Process.Start(start);
        }

        /// <summary>
        /// Fails the test if the program is still running after 120 seconds.
        /// </summary>
        private static void RunToTheEnd(string dir, string argument)
        {
            using (Process program = Start(dir, argument))
                Assert.True(program.WaitForExit(120000), "the program did not quit");
        }

        private static string[] VehicleIds(string kisFile)
        {
            // Takes the first comma field of each line; the header line yields VehID.
            return File.ReadAllLines(kisFile).Select(line => line.Split(',')[0]).ToArray();
        }

        [Fact]
        public void ScheduledRunArchivesEachDayUpToYesterday()
        {
            // With lastArcDate three days back, the run archives two days ago and yesterday.
            // Record 12, at 23:59:30, stays in the earlier day's file, and lastArcDate ends at
            // yesterday.
            string dir = _logger.NewProgramFolder("admin", DataLogger.TwoDaysAgo.AddDays(-1).ToString("d"));
            RunToTheEnd(dir, "-auto");

            Assert.Contains("Scheduled run at", File.ReadAllText(Path.Combine(dir, "log.txt")));
            Assert.Equal(new[] { "VehID", "11", "12" }, VehicleIds(Path.Combine(dir, DataLogger.TwoDaysAgo.ToString("yyyyMMdd") + ".007.kis")));
            Assert.Equal(new[] { "VehID", "21" }, VehicleIds(Path.Combine(dir, DateTime.Today.AddDays(-1).ToString("yyyyMMdd") + ".007.kis")));
            Assert.Equal(DateTime.Today.AddDays(-1).ToString("d"), new XmlConfigFile(Path.Combine(dir, "setting.xml")).GetString("Parameters", "lastArcDate", ""));
        }

        [Fact]
        public void AnUnknownArgumentIsLoggedAndTheProgramQuits()
        {
            string dir = _logger.NewProgramFolder("admin", DataLogger.TwoDaysAgo.AddDays(-1).ToString("d"));
            RunToTheEnd(dir, "-now");

            Assert.Contains("unknown command line argument was received: -now", File.ReadAllText(Path.Combine(dir, "log.txt")));
            Assert.Empty(Directory.GetFiles(dir, "*.kis"));
        }

        [Fact]
        public void ManualStartLogsAndWaitsForTheUser()
        {
            string dir = _logger.NewProgramFolder("admin", "");
            string log = Path.Combine(dir, "log.txt");
            using (Process program = Start(dir, ""))
            {
                // Waits up to 30 s for log.txt. A program still running after that is waiting for
                // the user, so it is killed here.
                for (int i = 0; i < 300 && !File.Exists(log); i++)
                    Thread.Sleep(100);
                Assert.False(program.HasExited);
                program.Kill();
            }
            Assert.StartsWith("Manual run at", File.ReadAllText(log));
        }

        [Fact]
        public void SettingsShowsSettingXmlAndSavesAChange()
        {
            // utility.ini3 finds setting.xml through this static folder, so the form reads and
            // writes the new folder's file. Show raises Load, which fills the grid.
            frmMain._appPath = _logger.NewProgramFolder("admin", "");
            using (var settings = new frmSettings())
            {
                settings.Show();
                var grid = (DataGridView)settings.Controls["dgvSettings"];
                DataGridViewRow siteID = grid.Rows.Cast<DataGridViewRow>().Single(row => (string)row.Cells[1].Value == "siteID");
                Assert.Equal("7", siteID.Cells[2].Value);
                siteID.Cells[2].Value = "12";
                ((Button)settings.Controls["btnSave"]).PerformClick();
            }
            // A fresh XmlConfigFile reads the file from disk, so the saved value is checked there.
            Assert.Equal("12", new XmlConfigFile(Path.Combine(frmMain._appPath, "setting.xml")).GetString("Site", "siteID", ""));
        }

        [Fact]
        public void ViewLogOpensLogTxtInNotepad()
        {
            string notepadDir = DataLogger.NewFolder();
            string notepad = Path.Combine(notepadDir, "notepad.exe");
            // A shell script named notepad.exe, put first on PATH, copies the file it is given to
            // shown.txt beside itself. This makes showLogfile observable.
            File.WriteAllText(notepad, "#!/bin/sh\ncp \"$1\" \"$(dirname \"$0\")/shown.txt\"\n");
            Process.Start("chmod", "+x " + notepad).WaitForExit();
            Environment.SetEnvironmentVariable("PATH", notepadDir + ":" + Environment.GetEnvironmentVariable("PATH"));

            frmMain._appPath = DataLogger.NewFolder();
            utility.logwrite("a line of the log\r\n");
            utility.showLogfile();

            string shown = Path.Combine(notepadDir, "shown.txt");
            // Polls for up to ten seconds. The copy must equal logwrite's text exactly, so
            // logwrite adds nothing to it.
            for (int i = 0; i < 100 && !File.Exists(shown); i++)
                Thread.Sleep(100);
            Assert.Equal("a line of the log\r\n", File.ReadAllText(shown));
        }
    }
}
